' Declares the arrays and counters that the rest of the partial Form1 shares, and builds and
' disposes the form along with its designer component container.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VB array bounds are upper indices, so (4) gives five elements (0 to 4).
    ''' </summary>
    Public corner_x(4), corner_y(4) As Double
    Dim col_balance(256) As Double
    Dim uux(4), vvx(4), uuy(4), vvy(4), aa(4), bb(4) As Double
    Public border_x(75, 2) As Integer
    ''' <summary>
    ''' Sized (1500, 25), which holds 1501 by 26 elements.
    ''' </summary>
    Dim b_or_w(1500, 25) As Short

    Public groupe(1500, 3) As Short

    Dim bmp_set_flg As Boolean = False

    Dim kaiki_x(100), kaiki_y(100) As Integer
    Dim get_pos_cnt As Integer = 0

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base form must be constructed before InitializeComponent adds the designer's
        ' controls.
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The component container is released only on explicit disposal; the base Dispose runs
        ' either way.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

End Class
