' Resets the form's working state and handles a few start-up file tasks. set_ini gives the
' grouping, border and flag fields their starting values, and records the form caption, the
' open-dialog settings and the current folder. pass_ope shows the key dialog and, on the first OK,
' passes the typed text to set_infofile. set_infofile rewrites a notice file in a markuninfo
' folder at the root of the current drive. del_result_dir removes empty folders below the
' Documents results folder, and dir_exists reports a folder's existence as 1 or 0.
Imports System.IO

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in the class can attach event handlers to these
    ''' controls and shapes.
    ''' </summary>
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pctSource As System.Windows.Forms.PictureBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents RadioButton22 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton23 As System.Windows.Forms.RadioButton
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Private WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Private WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape5 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape6 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape7 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents LineShape8 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ListBox8 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents ListBox6 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox7 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel16 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label

    Private fnam As String
    Private tit As String                                       'コントロールテキスト
    Private grid_flg As Boolean
    Private b_flg As Boolean
    Public groupe_count As Integer
    Private color_h As Integer                                  '未使用
    Private color_s As Integer                                  '未使用
    Private color_v As Integer                                  '未使用
    Private hyou_yoko_su As Integer                             '採点表横並数
    Private hyou_tate_su As Integer                             '採点表縦並数
    Private def_black As Double                                 '未使用
    Private auto_black_ok As Boolean                            '未使用
    Private draw_lbl_flg As Boolean                             '未使用
    Private read_end As Boolean
    Private t_f_flg As Boolean                                  '採点レーンヘッダーステータスバー関係
    Public kekka_su As Integer
    Public groupe_cng As Boolean
    Private seikaifilenam As String
    Private def_drv As String
    Private flg As Boolean
    Public border_count As Integer
    ''' <summary>
    ''' Upper bound of the reset loops in set_ini: b_or_w is reset for indexes 0 to 1500, and groupe
    ''' for 1 to 1500.
    ''' </summary>
    Public Const Max_groupe_count As Integer = 1500                         '背景と判断したデータ座標を記録しておく（最大記録数）
    Private org_f_0 As String
    Private org_f_1 As String
    Public haiten_ok As Boolean
    Private pctsource_size As Integer
    Private col_r As Integer
    Private col_g As Integer
    Private col_b As Integer
    Private kinji_flg As Boolean                                 '20230311
    ''' <summary>
    ''' Puts the form back to its starting state. Row 1 column of every b_or_w entry gets -1, and
    ''' every groupe row starts as its own group. The first 75 rows of border_x are zeroed, and the
    ''' counters groupe_count and border_count return to 0.
    ''' </summary>
    Public Sub set_ini()
        kinji_flg = False
        grid_flg = False
        pctsource_size = 0                                  '20211111
        ListBox1.Items.Clear()                              '20211104
        color_h = 255                                       '未使用
        color_s = 255                                       '未使用
        color_v = 255                                       '未使用
        col_r = 255                                         'ダイアログボックスでの色変更時に使われる
        col_g = 255                                         'ダイアログボックスでの色変更時に使われる
        col_b = 255                                         'ダイアログボックスでの色変更時に使われる
        t_f_flg = True
        tit = Me.Text
        kekka_su = 0
        groupe_cng = False
        auto_black_ok = True                                             '未使用
        def_black = Int(178.5)                                           '未使用
        ' Val reads only the leading number in the text box, so "4 cols" gives 4 and a blank or
        ' non-numeric box gives 0. The Double result is then converted to Integer.
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
        haiten_ok = False
        fnam = ""
        For i = 0 To Max_groupe_count
            b_or_w(i, 1) = -1
        Next
        For i = 1 To Max_groupe_count
            ' For example, row 7 becomes (7, 7, 0), so before any merging each of the 1500 entries
            ' belongs to a group of its own.
            groupe(i, 1) = i
            groupe(i, 2) = i                    'グループ番号の初期化（とりあえず？）
            groupe(i, 3) = 0
        Next
        ListBox1.Items.Clear()
        groupe_count = 0
        For i = 1 To 75                                                '仮に75行として計算　75行ならオーケー。500枚前後とかになった場合は、追加する可能性アリ（解像度によって変わる可能性）
            border_x(i, 1) = 0
            border_x(i, 2) = 0
        Next
        border_count = 0
        haiten_ok = False
        b_flg = False
        seikaifilenam = ""
        ' The open dialog's filter and file name are kept as they stand at reset time, so later
        ' code can still read these starting values after the dialog has been changed.
        org_f_0 = dlgOpen.Filter
        org_f_1 = dlgOpen.FileName
        pctSource.Top = 0
        Call disp_seikai_set(False)
        read_end = False
        flg = False
        draw_lbl_flg = False
        ' def_drv holds the full current folder path at reset time, not only the drive letter.
        def_drv = CurDir()
        LinkLabel15.Enabled = False
        LinkLabel4.Enabled = False
        LinkLabel9.Enabled = False
    End Sub
    ''' <summary>
    ''' Writes the entered key into a fixed notice file. The first two characters of the current
    ''' folder give the drive: "D:\work" becomes "D:", then "D:\". The file is therefore always
    ''' D:\markuninfo\markunlog.txt for that drive, and the folder is created on first use.
    ''' </summary>
    Private Sub set_infofile(pass As String)                           '変更20200912
        Dim pth As String
        Dim s As String

        s = CurDir()
        If s.Length >= 2 Then
            s = s.Substring(0, 2)
        End If

        ' File number 1 is closed first so that FileOpen below can reuse it if an earlier routine
        ' left it open.
        FileClose(1%)
        pth = s
        If pth.Substring(Len(pth) - 1, 1) <> "\" Then
            pth = pth & "\"
        End If
        If Directory.Exists((pth & "markuninfo")) = True Then
            'フォルダーが存在するとき何もしない
        Else
            System.IO.Directory.CreateDirectory(pth & "markuninfo")             'フォルダーが存在しないときに作成
        End If
        pth = pth & "markuninfo\markunlog.txt"
        ' Dir$ returns the bare file name when the file exists, so an existing log is deleted
        ' before it is recreated. Output mode then writes the file from empty.
        If Dir$(pth) = "markunlog.txt" Then
            Kill(pth)
        End If
        FileOpen(1%, pth, OpenMode.Output)
        PrintLine(1%, "★★★ご注意★★★　　     Copy Right 2021.3.02  サンプル工房")                              '20210430 変更　10行目のコメントを入れる
        PrintLine(1%, "-------------------------------------------------------------------")
        PrintLine(1%, "　このファイルおよびこのファイルがあるフォルダーを削除・移動・変更しないでください。")           '20200917
        PrintLine(1%, "　(現在の設定は「読み出し専用」のはずです。)")                                                  '20200917
        PrintLine(1%, "　削除・移動または変更などを行った場合は、次回「マーくん」起動時に認証キー(ライセンス")          '20200917
        PrintLine(1%, "　の入力が再度必要となります。")                                                             '20200917
        PrintLine(1%, "-------------------------------------------------------------------")
        PrintLine(1%, "[認証番号]" & pass)
        PrintLine(1%, "-------------------------------------------------------------------")
        FileClose(1%)
    End Sub
    ''' <summary>
    ''' Shows the key dialog on every call. Only an OK while passformdispflg is False sets the flag
    ''' and saves the text of Dialog4.TextBox1 through set_infofile; after that, the dialog result
    ''' is not used. Cancel leaves the flag False, so the next call tries to save again.
    ''' </summary>
    Private Sub pass_ope()
        Dim x As Integer
        If passformdispflg = False Then                                 '一回だけ認証画面を表示する
            passformdispflg = False
            x = Dialog4.ShowDialog()
            If x = DialogResult.OK Then
                passformdispflg = True
                Call set_infofile(Dialog4.TextBox1.Text)                         'infoログファイルにパスを記憶する
            End If
        Else
            x = Dialog4.ShowDialog()
        End If
    End Sub
    Private Sub del_result_dir()
        Dim dp As String
        Dim k As Integer
        Dim ct As Integer
        ' For example, "C:\Users\name\Documents" becomes "C:\Users\name\Documents\markunresults",
        ' the results' root that Form1_Load sets. That folder must exist, because GetDirectories
        ' throws DirectoryNotFoundException otherwise.
        Dim fn As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        If fn.Substring((Len(fn) - 1), 1) <> "\" Then
            fn = fn & "\"
        End If
        fn = fn & "markunresults"
        ' AllDirectories returns every folder at any depth, not just the first level. The paths
        ' are appended to ListBox4, which then serves as the list the loop walks.
        Dim dirList As String() = System.IO.Directory.GetDirectories(fn, _
        "*.*", SearchOption.AllDirectories)                                     '20201228変更　フォルダー内すべて取得できるようにする
        ListBox4.Items.AddRange(dirList)
        If ListBox4.Items.Count < 1 Then Exit Sub                                        '20200212
        For k = 0 To ListBox4.Items.Count - 1
            dp = ListBox4.Items(k)
            ct = Directory.GetFileSystemEntries(dp).Length
            ' Only folders with no files and no subfolders are deleted, and the False argument
            ' keeps Delete non-recursive. A folder whose only entry is an empty subfolder still
            ' counts 1 if it is checked before that subfolder, so it stays in place until a later
            ' run.
            If ct = 0 Then
                Directory.Delete(dp, False)
            End If
        Next
    End Sub
    Private Function naming_save_folder(dirname As String) As String

    End Function
    ''' <summary>
    ''' Returns 1 when the folder exists and 0 otherwise, so callers compare an Integer rather than
    ''' a Boolean.
    ''' </summary>
    Private Function dir_exists(dir_nam As String) As Integer
        If Directory.Exists(dir_nam) = True Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
