Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pctSource As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox

    Private hyou_yoko_su As Integer
    Private hyou_tate_su As Integer
    ''' <summary>
    ''' When False, disp_result lists at most ten of the chosen files.
    ''' </summary>
    Private passformdispflg As Boolean
    Private org_f_0 As String
    Private org_f_1 As String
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
        Dim bbb_org As String
        Dim aa As Integer = 0
        dlgOpen.Multiselect = True
        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1
        dlgOpen.InitialDirectory = TextBox10.Text
        ' The title saved here is put back at l4.
        bbb_org = dlgOpen.Title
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
        ' Files are tried in list order. aa ends as the index of the first one that loads, and
        ' that entry is selected at l3.
        On Error GoTo l1
l0:
        Form2.PictureBox1.Image = System.Drawing.Image.FromFile(dlgOpen.FileNames(aa))
        GoTo l3
l1:
        aa = aa + 1
        If aa < Form2.ListBox1.Items.Count Then
            ' Resume, not GoTo, is needed to try the next file. It ends the handler, so a failure
            ' on that file is trapped again instead of being raised.
            Resume l0
        End If
        aa = 0
        Form2.ListBox1.Items.Clear()
        MsgBox("指定されたファイルはすべて表示できません。", , "エラー")
        ' Resume also ends the handler here. The list is now empty, so l3 jumps on to l4 and Form2
        ' is not shown.
        Resume l3
l3:
        On Error GoTo 0
        If Form2.ListBox1.Items.Count <= 0 Then GoTo l4
        Form2.ListBox1.SelectedIndex = aa
        ' With the Win32 meanings, -1 makes Form2 topmost and moves it to 0,0 while keeping its
        ' size. -2 takes this form out of topmost, and &H2 keeps its position.
        SetWindowPos(Form2.Handle.ToInt32, -1, 0, 0, 0, 0, 1)
        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 1 Or &H2 Or &H40)
        Me.WindowState = FormWindowState.Minimized
        Form2.Show()
        LinkLabel20.LinkColor = LinkLabel20.VisitedLinkColor
l4:
        dlgOpen.Title = bbb_org
    End Sub

    Private Sub LinkLabel17_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel17.LinkClicked
        disp_result()
    End Sub

    Private Sub LinkLabel18_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel18.LinkClicked

        Dim hairetsu As String
        hairetsu = "123456789ABCDEFGHIJK"
        Me.WindowState = FormWindowState.Minimized
        Form5.Activate()
        ' This parses as (Checked = True) = True, which is just Checked. Form5 gets RadioButton2
        ' when RadioButton11 is on, otherwise RadioButton1.
        If RadioButton11.Checked = True = True Then
            Form5.RadioButton2.Checked = True
        Else
            Form5.RadioButton1.Checked = True
        End If
        Form5.Show()
        LinkLabel18.LinkColor = LinkLabel18.VisitedLinkColor
    End Sub

    Private Sub LinkLabel15_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel15.LinkClicked
        GroupBox13.Visible = False
        saiten(True)
    End Sub

    Private Sub LinkLabel12_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel12.LinkClicked
        end_()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        GroupBox10.Enabled = True : GroupBox11.Enabled = True : GroupBox12.Enabled = True : GroupBox13.Enabled = True
        GroupBox15.Hide()
    End Sub

    Private Sub LinkLabel8_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
        ' The four groups stay disabled while GroupBox15 is shown. Button13 enables them and hides
        ' it again.
        GroupBox10.Enabled = False : GroupBox11.Enabled = False : GroupBox12.Enabled = False : GroupBox13.Enabled = False
        GroupBox15.Show()
    End Sub

    Private Sub LinkLabel16_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel16.LinkClicked
        If TabControl1.Visible = False Then
            TabControl1.Show() : TabControl1.Enabled = True
            LinkLabel16.Text = "パネルを表示しない"
        Else
            TabControl1.Hide()
            LinkLabel16.Text = "その他の設定"
            TabControl1.Enabled = False
        End If
    End Sub

    Private Sub LinkLabel19_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel19.LinkClicked
        Dim hairetsu As String
        hairetsu = "123456789ABCDEFGHIJK"
        Me.WindowState = FormWindowState.Minimized
        Form5.Activate()
        If RadioButton11.Checked = True = True Then
            Form5.RadioButton2.Checked = True
        Else
            Form5.RadioButton1.Checked = True
        End If
        Form5.Show()
        LinkLabel19.LinkColor = LinkLabel19.VisitedLinkColor
    End Sub

    Private Sub LinkLabel20_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel20.LinkClicked
        disp_result()

    End Sub

    Private Sub LinkLabel21_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel21.LinkClicked
        GroupBox10.Enabled = False : GroupBox11.Enabled = False : GroupBox12.Enabled = False : GroupBox13.Enabled = False
        GroupBox15.Show()
    End Sub

    Private Sub LinkLabel22_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel22.LinkClicked
        System.Diagnostics.Process.Start("http://www.help.example/markunv4/markun443hlp/p3.html#custom")
    End Sub

    Private Sub LinkLabel23_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel23.LinkClicked
        System.Diagnostics.Process.Start("http://www.help.example/markunv4/markun443hlp/p5.html")
    End Sub

    Private Sub LinkLabel24_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel24.LinkClicked
        If TabControl1.Visible = False Then
            ' Unlike LinkLabel16, this link also moves the panel to the top. It writes
            ' LinkLabel16's caption so that link stays in step with the panel.
            TabControl1.Show() : TabControl1.Top = 0 : TabControl1.Enabled = True
            LinkLabel16.Text = "パネルを表示しない"
        Else
            TabControl1.Hide()
            LinkLabel16.Text = "その他の設定"
            TabControl1.Enabled = False
        End If
    End Sub

    Private Sub LinkLabel25_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    End Sub

    Private Sub Form1_ResizeBegin(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim aa As Integer
        ' The same table appears in all three handlers and must stay identical. It is indexed by
        ' SelectedIndex, so only 0 to 3 work; -1 or anything higher throws. For example, index 1
        ' puts 59 in TextBox9 and 30 in TextBox8.
        Dim paper_size_y() As Integer = {74, 59, 50, 36}
        Dim paper_size_x() As Integer = {33, 30, 23, 33}
        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If
        If paper_size_index <> ComboBox1.SelectedIndex Then
            aa = MsgBox("読み取る用紙のサイズが変更されました。" & vbCrLf & "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            ' Yes falls through and applies the new size.
            If aa = MsgBoxResult.Yes Then
            Else
                ' Setting the index back raises this handler again. It now equals
                ' paper_size_index, so there is no prompt and the old sizes are applied again.
                ComboBox1.SelectedIndex = paper_size_index
                GoTo l0
            End If
        End If
        paper_size_index = ComboBox1.SelectedIndex
        TextBox9.Text = paper_size_y(paper_size_index)
        TextBox8.Text = paper_size_x(paper_size_index)
        TextBox12.Text = paper_size_y(paper_size_index) : TextBox13.Text = paper_size_x(paper_size_index)
        TextBox14.Text = paper_size_y(paper_size_index) : TextBox15.Text = paper_size_x(paper_size_index)
        ' The flag is set before each sync so the other combo's handler returns at once and clears
        ' it. It must be set again before the second sync because the first handler used it up.
        cmbo_path = True : ComboBox2.SelectedIndex = ComboBox1.SelectedIndex
        cmbo_path = True : ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
l0:
        ' hyou_yoko_su takes the paper_size_y value and hyou_tate_su the paper_size_x value. Val
        ' gives 0 for a blank or non-numeric box.
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim aa As Integer
        Dim paper_size_y() As Integer = {74, 59, 50, 36}
        Dim paper_size_x() As Integer = {33, 30, 23, 33}
        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If
        If paper_size_index <> ComboBox2.SelectedIndex Then
            aa = MsgBox("読み取る用紙のサイズが変更されました。" & vbCrLf & "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            If aa = MsgBoxResult.Yes Then
            Else
                ComboBox2.SelectedIndex = paper_size_index
                GoTo l0
            End If
        End If
        paper_size_index = ComboBox2.SelectedIndex
        TextBox9.Text = paper_size_y(paper_size_index)
        TextBox8.Text = paper_size_x(paper_size_index)
        TextBox14.Text = paper_size_y(paper_size_index) : TextBox15.Text = paper_size_x(paper_size_index)
        TextBox12.Text = paper_size_y(paper_size_index) : TextBox13.Text = paper_size_x(paper_size_index)
        cmbo_path = True : ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
        cmbo_path = True : ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
l0:
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim aa As Integer
        Dim paper_size_y() As Integer = {74, 59, 50, 36}
        Dim paper_size_x() As Integer = {33, 30, 23, 33}
        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If
        ' While cmbo_path2 is True, the new size is applied without asking.
        If (cmbo_path2 = False And paper_size_index <> ComboBox3.SelectedIndex) Then
            aa = MsgBox("読み取る用紙のサイズが変更されました。" & vbCrLf & "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            If aa = MsgBoxResult.Yes Then
            Else
                ComboBox3.SelectedIndex = paper_size_index
                GoTo l0
            End If
            cmbo_path2 = False
        End If
        paper_size_index = ComboBox3.SelectedIndex
        TextBox9.Text = paper_size_y(paper_size_index)
        TextBox8.Text = paper_size_x(paper_size_index)
        TextBox14.Text = paper_size_y(paper_size_index) : TextBox15.Text = paper_size_x(paper_size_index)
        TextBox12.Text = paper_size_y(paper_size_index) : TextBox13.Text = paper_size_x(paper_size_index)
        cmbo_path = True : ComboBox1.SelectedIndex = ComboBox3.SelectedIndex
        cmbo_path = True : ComboBox2.SelectedIndex = ComboBox3.SelectedIndex
l0:
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
        ' A synced combo that already had the index raises no event and leaves the flag set.
        ' Clearing it here keeps the next user change from being skipped.
        cmbo_path = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PictureBox7.Visible = False
        ' Disabling the timer makes this one-shot, so no later tick reaches the disposed
        ' PictureBox7.
        PictureBox7.Dispose()
        Timer1.Enabled = False
    End Sub
End Class
