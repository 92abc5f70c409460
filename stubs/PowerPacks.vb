' Stand-in for Microsoft.VisualBasic.PowerPacks (Shape, LineShape, ShapeContainer), which is not
' to be had on this machine. Only the members the program's designers use: a container control
' that draws its line shapes.
Namespace Global.Microsoft.VisualBasic.PowerPacks

    ''' <summary>
    ''' Always drawn with a one-pixel solid pen here; the real Shape also has BorderWidth and
    ''' BorderStyle, which this stub lacks.
    ''' </summary>
    Public MustInherit Class Shape
        Public Property Name As String
        Public Property BorderColor As Color = SystemColors.WindowText
        Friend MustOverride Sub Draw(g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Draw(g As Graphics)
            Using p As New Pen(BorderColor)
                g.DrawLine(p, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    Public Class ShapeContainer
        Inherits UserControl
        Public ReadOnly Property Shapes As New ShapeCollection(Me)

        Public Sub New()
            Dock = DockStyle.Fill
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                s.Draw(e.Graphics)
            Next
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits List(Of Shape)
        Private ReadOnly owner As ShapeContainer

        Public Sub New(owner As ShapeContainer)
            Me.owner = owner
        End Sub

        Public Overloads Sub AddRange(shapes As Shape())
            MyBase.AddRange(shapes)
            owner.Invalidate()
        End Sub
    End Class

End Namespace
