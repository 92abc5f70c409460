Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' When False, disp_result lists at most ten of the chosen files.
    ''' </summary>
    Private passformdispflg As Boolean
    ''' <summary>
    ''' Set True just before code changes a combo's SelectedIndex. That combo's handler then returns
    ''' at once and clears it.
    ''' </summary>
    Public cmbo_path As Boolean
    Public cmbo_path2 As Boolean
    ''' <summary>
    ''' This is the last accepted combo index. It is compared to detect a real change and used to
    ''' roll back a refused one.
    ''' </summary>
    Private paper_size_index As Integer

    Private Sub disp_result()
        Dim test As Integer
        Dim org_title As String
        Dim load_index As Integer = 0
        dlgOpen.Multiselect = True
        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1
        dlgOpen.InitialDirectory = TextBox10.Text
        ' The title saved here is put back at l4.
        org_title = dlgOpen.Title
        dlgOpen.Title = "表示または印刷の対象画像を全て指定してください。"
        Form2.Button3.Text = "全選択"
        ' Cancel or an empty selection leaves before Form2's list is touched.
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.Cancel Or dlgOpen.FileNames.Length = 0 Then
            Exit Sub
        End If
        LinkLabel17.LinkColor = LinkLabel17.VisitedLinkColor
        Form2.ListBox1.Items.Clear()
        test = dlgOpen.FileNames.Length - 1
        ' test is the last index, so 9 means ten files: picking 15 lists files 0 to 9. The notice
        ' also appears when exactly ten are picked.
        If test >= 9 And passformdispflg = False Then
            test = 9
            MsgBox("試用版につき、表示ファイル数は10以下となります。", , "試用版告知")
        End If
        Dim i As Integer
        For i = 0 To test
            Form2.ListBox1.Items.Add(dlgOpen.FileNames(i))
        Next i
        Me.Enabled = False
        ' For example, a form width of 1000 and a list width of 200 give Left 740.
        Form2.ListBox1.Left = Me.Width - Form2.ListBox1.Width * 1.3
        Form2.PictureBox1.Width = pctSource.Width
        Form2.PictureBox1.Height = pctSource.Height
        ' Files are tried in list order. load_index ends as the index of the first one that loads, and
        ' that entry is selected at l3.
        On Error GoTo l1
l0:
        Form2.PictureBox1.Image = System.Drawing.Image.FromFile(dlgOpen.FileNames(load_index))
        GoTo l3
l1:
        load_index = load_index + 1
        If load_index < Form2.ListBox1.Items.Count Then
            ' Resume, not GoTo, is needed to try the next file. It ends the handler, so a failure
            ' on that file is trapped again instead of being raised.
            Resume l0
        End If
        load_index = 0
        Form2.ListBox1.Items.Clear()
        Me.Enabled = True
        MsgBox("指定されたファイルはすべて表示できません。", , "エラー")
        ' Resume also ends the handler here. The list is now empty, so l3 jumps on to l4, Form2 is
        ' not shown and this form stays enabled.
        Resume l3
l3:
        On Error GoTo 0
        If Form2.ListBox1.Items.Count <= 0 Then GoTo l4
        Form2.ListBox1.SelectedIndex = load_index
        ' With the Win32 meanings, -1 makes Form2 topmost and moves it to 0,0 while keeping its
        ' size. -2 takes this form out of topmost, and &H2 keeps its position.
        SetWindowPos(Form2.Handle.ToInt32, -1, 0, 0, 0, 0, 1)
        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 1 Or &H2 Or &H40)
        Me.WindowState = FormWindowState.Minimized
        Form2.Show()
        LinkLabel20.LinkColor = LinkLabel20.VisitedLinkColor
l4:
        dlgOpen.Title = org_title
    End Sub

End Class
