' Event handlers for the main window: menu items, links and buttons here open dialogs, toggle
' panels, and hand off to scoring, reading and saving routines held elsewhere in the class. The
' code also builds an ID string from marked grid cells, writes answer and score settings to a text
' file, and lets the user pick a mark colour by clicking the scanned image. That colour-picking
' path runs in order: mark_col snapshots the current colour into col_r2/col_g2/col_b2 and shows
' Panel9. Each click on pctSource then sets col_r/col_g/col_b, and rgb2hsv turns them into
' color_h/color_s/color_v. Button7 keeps the result, Button8 sets the HSV values to 255, and
' Button9 goes back to the snapshot. File number 1 is shared by the save and read routines, so
' each of them closes it before reopening.
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one character per ID column, columns 2 through id_keta + 1, by scanning rows 4 to 13,
    ''' with row 4 standing for digit 0. A column with one True cell_chk result gives that digit,
    ''' more than one gives "P", and none gives "B". For example, id_keta = 3 with column 2 marked
    ''' only at row 7, column 3 at rows 5 and 9, and column 4 empty returns "'3PB". The result
    ''' always starts with a single quote.
    ''' </summary>
    Private Function get_id() As String
        Dim chk_cnt As Integer
        Dim id_str As String = ""
        Dim get_str As String
        Dim org_x, org_y As Integer
        For org_x = 2 To id_keta + 1
            chk_cnt = 0
            get_str = ""
            For org_y = 4 To 13
                If cell_chk(org_x, org_y, True) Then
                    ' Str puts a leading space before non-negative numbers, so the trims reduce
                    ' the value to the bare digit.
                    get_str = RTrim(LTrim(Str(org_y - 4)))
                    chk_cnt = chk_cnt + 1
                    If chk_cnt > 1 Then
                        get_str = "P"
                        ' A second mark settles the column as "P", so the remaining rows are not
                        ' checked.
                        Exit For
                    End If
                End If
            Next
            If get_str = "" Then get_str = "B"
            id_str = id_str & get_str
        Next
        Return "'" + id_str
    End Function
    Private Sub LinkLabel11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Disables this window while Form5 is open; Button1_Click_1 sets Me.Enabled back to True.
        Me.Enabled = False
        Form5.Show()
    End Sub

    Private Sub LinkLabel13_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel13.LinkClicked
        Panel7.Visible = False
        set_groupe_data()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TabControl1.Hide()
        TabControl1.Enabled = False
        ' panel_close records that the settings tab was closed by a button rather than by the
        ' LinkLabel16 toggle.
        panel_close = True
        ' Resets the toggle link to the caption LinkLabel16_LinkClicked_1 uses for the hidden
        ' state, so the next click shows the panel again.
        LinkLabel16.Text = "その他の設定"
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        TabControl1.Hide()
        TabControl1.Enabled = False
        panel_close = True
        LinkLabel16.Text = "その他の設定"
        disp_seikai_set(False)
    End Sub
    ''' <summary>
    ''' Compares the storage folder text in Form3 before and after showing Form3. If the trimmed
    ''' text differs, the old folder is removed when it exists, and the trimmed text is written back
    ''' to the box.
    ''' </summary>
    Private Sub hozon_basho()
        Dim lbl1_str As String

        lbl1_str = Form3.TextBox2.Text
        ' Show is modeless and returns at once, so the new value is read immediately after the
        ' form appears.
        Form3.Show()
        Dim lbl1_str_new As String
        lbl1_str_new = RTrim(LTrim(Form3.TextBox2.Text))
        ' Releases file number 1 before any directory is removed.
        FileClose(1)

        Dim DirExists As Integer
        If lbl1_str <> lbl1_str_new And DirExists = False Then
            If IO.Directory.Exists(lbl1_str) Then
                RmDir(lbl1_str)
            End If
        End If
        Form3.TextBox2.Text = lbl1_str_new
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        hozon_basho()
    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        ' Val yields 0 for non-numeric text, so only a value of exactly -30 switches on automatic
        ' mark detection.
        If Val(TextBox6.Text) = -30 Then
            auto_black_ok = True       'マーク自動検出
            ' Checking the box also runs CheckBox1_CheckedChanged, which disables the three manual
            ' threshold boxes.
            CheckBox1.Checked = True
            get_def_black()
        Else
            If auto_black_ok = False Then
                ' With automatic detection off, each edit recomputes the default black level from
                ' the new text.
                get_def_black()
            End If

        End If
    End Sub

    Private Sub 終了EToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了EToolStripMenuItem.Click
        '旧終了ルーチン
        On Error Resume Next
        pctSource.Image.Dispose()
        PictureBox2.Image.Dispose()

        If kaitou_org_tmp > "" Then
            ' The file is deleted only when Dir finds it under the expected temporary name.
            If Dir(kaitou_org_tmp) = "kaitou_org_tmp.jpg" Then
                Kill(kaitou_org_tmp)
            End If
        End If

        Me.Close()
        End
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim str_wk As String
        Dim str_wk_bool As Boolean


        ' set_ini and cler_groupe run between this save and the restore below, so the answer file
        ' name and read flag survive the reset.
        str_wk = seikaifilenam
        str_wk_bool = read_end

        set_ini()
        cler_groupe()

        seikaifilenam = str_wk
        read_end = str_wk_bool

        If kaitou_org_tmp > "" Then
            If Dir(kaitou_org_tmp) = "kaitou_org_tmp.jpg" Then
                pctSource.Image = Image.FromFile(kaitou_org_tmp)
                ' Both picture boxes share the same Image object loaded from the temporary answer
                ' image.
                PictureBox2.Image = pctSource.Image
                seikaifilenam = kaitou_org_tmp
                get_def_black()
            End If
        End If

        ' read_end is forced True before read_seikai runs, whatever value was restored above.
        read_end = True
        read_seikai()
        Me.Enabled = True

        set_seikai_id()

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Automatic detection and the three manual threshold boxes are mutually exclusive: when
        ' one is on, the other is off.
        If CheckBox1.Checked Then           'マーク自動検出
            auto_black_ok = True
            TextBox5.Enabled = False
            TextBox6.Enabled = False
            TextBox7.Enabled = False

        Else
            auto_black_ok = False
            TextBox5.Enabled = True
            TextBox6.Enabled = True
            TextBox7.Enabled = True
        End If
    End Sub

    Private Sub LinkLabel17_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        save_seikai_data()
    End Sub

    ''' <summary>
    ''' Writes a plain text file, one value per line, in this order: id_keta, border_count, two
    ''' border_x values per border, the ListBox1 item count and items, groupe_count, three groupe
    ''' values per group, the literal "hsv", then the R, G and B of Label25's colour. For example, 2
    ''' borders, 3 list items and 1 group give 18 lines.
    ''' </summary>
    Private Sub save_seikai_data()
        Dim save_oksw As DialogResult

        Dim put_file_path As String
        Dim str_wk, str_wk_2, str_wk_3 As String

        ' The dialog's name, filter and folder are saved here and restored at put_back on both the
        ' cancel and the success path.
        str_wk = dlgSave.FileName
        str_wk_2 = dlgSave.Filter
        str_wk_3 = dlgSave.InitialDirectory

        dlgSave.FileName = "*.mrkn"
        dlgSave.Filter = "正解情報(*.mrkn)|*.mrkn"

        ' An unusable folder text in Form3.Label1 is ignored, so the dialog opens in its previous
        ' folder instead of failing.
        On Error Resume Next
        dlgSave.InitialDirectory = RTrim(LTrim(Form3.Label1.Text))
        On Error GoTo 0

        save_oksw = dlgSave.ShowDialog()

        If save_oksw = DialogResult.Cancel Then
            GoTo put_back
        End If

        put_file_path = dlgSave.FileName

        FileClose(1)
        FileOpen(1, put_file_path, OpenMode.Output)

        PrintLine(1, id_keta)
        PrintLine(1, border_count)


        Dim i_wk, i_wk_2 As Integer
        For i_wk = 1 To border_count
            i_wk_2 = 1
            Do While i_wk_2 <= 2
                PrintLine(1, Str(border_x(i_wk, i_wk_2)))
                i_wk_2 = i_wk_2 + 1
            Loop
        Next

        PrintLine(1, Str(ListBox1.Items.Count))
        For i_wk = 1 To ListBox1.Items.Count
            PrintLine(1, ListBox1.Items(i_wk - 1))
        Next


        PrintLine(1, Str(groupe_count))
        For i_wk = 1 To groupe_count
            PrintLine(1, Str(groupe(i_wk, 1)))
            PrintLine(1, Str(groupe(i_wk, 2)))
            PrintLine(1, Str(groupe(i_wk, 3)))
        Next i_wk

        PrintLine(1, "hsv")
        ' Also updates the shared col_r/col_g/col_b from Label25 as a side effect of saving.
        col_r = Label25.ForeColor.R
        col_g = Label25.ForeColor.G
        col_b = Label25.ForeColor.B
        PrintLine(1, Str(col_r))
        PrintLine(1, Str(col_g))
        PrintLine(1, Str(col_b))

        FileClose(1)

        LinkLabel5.LinkVisited = True

        MsgBox("正解・配点情報を " + put_file_path + "　に保存しました", , "正解・配点情報保存終了")

put_back:
        dlgSave.FileName = str_wk
        dlgSave.Filter = str_wk_2
        dlgSave.InitialDirectory = str_wk_3

    End Sub

    ''' <summary>
    ''' Reads comma- or line-separated triples of x, y and width into groupe, counting them in
    ''' groupe_count. A triple with width 0 or less is dropped by taking the count back down, so
    ''' (10,20,5),(0,0,0) leaves groupe_count at 1.
    ''' </summary>
    Private Sub LinkLabel18_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)  '正解読込み
        Dim str_formnam As String
        Dim orgin_x, orgin_y, orgin_wide As Integer

        Dim oksw As DialogResult
        oksw = dlgOpen.ShowDialog()

        If oksw = DialogResult.Cancel Then Exit Sub

        str_formnam = dlgOpen.FileName
        str_formnam = RTrim(LTrim(str_formnam))

        If str_formnam = "" Then
            MsgBox("ファイル " + str_formnam + " はありません。", MsgBoxStyle.YesNo, "エラー")
            Exit Sub
        End If

        FileOpen(1, str_formnam, OpenMode.Input)
        groupe_count = 0

        Do While EOF(1) = False  'データ個数カウント
            groupe_count = groupe_count + 1
            ' More than 300 kept rows ends the whole program rather than overrunning groupe.
            If groupe_count > 300 Then
                MsgBox("採点対象行が大きすぎます、続行不可能です。")
                Me.Close()
                End
            End If

            Input(1, orgin_x)
            Input(1, orgin_y)
            Input(1, orgin_wide)

            If orgin_wide > 0 Then
                groupe(groupe_count, 1) = orgin_x
                groupe(groupe_count, 2) = orgin_y
                groupe(groupe_count, 3) = orgin_wide
            Else
                groupe_count = groupe_count - 1
            End If

        Loop
        ' FileClose with no argument closes every open file number, not just 1.
        FileClose()


    End Sub

    Private Sub 保存設定OToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存設定OToolStripMenuItem.Click
        TabControl1.SelectedIndex = 1
        TabControl1.Show()
        TabControl1.Enabled = True
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Call save_seikai_data()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Form5.RadioButton2.Checked = True
    End Sub

    Private Sub Panel3_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub LinkLabel5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked  '正解保存
        Call save_seikai_data()

    End Sub
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim okDialog As DialogResult

        okDialog = Dialog4.ShowDialog
        ' The flag is cleared before the dialog result is checked, so it is True only after an OK.
        passformdispflg = False
        If okDialog = Windows.Forms.DialogResult.OK Then
            passformdispflg = True
            LinkLabel2.Hide()
            Label21.Hide()
        End If
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Form5.RadioButton2.Checked = False
    End Sub
    ''' <summary>
    ''' Converts col_r/col_g/col_b into color_h/color_s/color_v on this program's own scale.
    ''' Brightness is the rounded mean of the three channels, saturation is 255*(max-min)/max
    ''' rounded, and hue comes from whichever channel is largest. Red-based hues start at 0,
    ''' green-based at 240 and blue-based at 120.
    ''' </summary>
    Private Sub rgb2hsv()
        Dim col_min, col_max, col_max_pos, col_h As Integer
        Dim col_r_wk As Integer
        Dim col_g_wk As Integer
        Dim col_b_wk As Integer

        col_r_wk = col_r
        col_g_wk = col_g
        col_b_wk = col_b

        On Error GoTo 0
        ' Raising each channel to at least 1 keeps col_max above zero for the saturation division.
        If col_r_wk < 1 Then col_r_wk = 1
        If col_g_wk < 1 Then col_g_wk = 1
        If col_b_wk < 1 Then col_b_wk = 1

        ' Channels above 255 give all three outputs 255, the same values Button8 uses to clear the
        ' colour.
        If col_r_wk < 0 Or col_r_wk > 255 Or col_g_wk < 0 Or col_g_wk > 255 Or col_b_wk < 0 Or col_b_wk > 255 Then
            color_h = 255
            color_s = 255
            color_v = 255
            Exit Sub
        End If

        col_max_pos = 1
        col_max = -1000
        ' The comparisons are strict, so on a tie the earlier channel in R, G, B order becomes the
        ' maximum. For example, R = G = 200 picks red.
        If col_r_wk > col_max Then
            col_max = col_r_wk
            col_max_pos = 1
        End If
        If col_g_wk > col_max Then
            col_max = col_g_wk
            col_max_pos = 2
        End If
        If col_b_wk > col_max Then
            col_max = col_b_wk
            col_max_pos = 3
        End If

        col_min = 100000
        If col_r_wk < col_min Then col_min = col_r_wk
        If col_g_wk < col_min Then col_min = col_g_wk
        If col_b_wk < col_min Then col_min = col_b_wk

        ' Example: R=200, G=100, B=50 gives V = Int(0.5 + 350/3) = 117 and S = Int(0.5 +
        ' 255*150/200) = 191.
        color_v = Int(0.5 + (col_r_wk + col_g_wk + col_b_wk) / 3)
        color_s = Int(0.5 + 255 * (col_max - col_min) / col_max)

        Select Case col_max_pos
            Case 1
                If col_g_wk = col_b_wk Then
                    col_h = 0
                ElseIf col_max = col_min Then
                    col_h = 900
                Else
                    ' Continuing the example: 60*((50-100)/150) = -20, which becomes 340 after the
                    ' wrap below.
                    col_h = 60 * ((col_b_wk - col_g_wk) / (col_max - col_min))
                End If
            Case 2
                If col_r_wk = col_b_wk Then
                    col_h = 240
                ElseIf col_max = col_min Then
                    col_h = 900
                Else
                    ' Example: R=50, G=200, B=100 gives 60*(50-100)/150 + 240 = 220.
                    col_h = 60 * (col_r_wk - col_b_wk) / (col_max - col_min) + 240
                End If
            Case 3
                If col_r_wk = col_g_wk Then
                    col_h = 120
                ElseIf col_max = col_min Then
                    col_h = 900
                Else
                    col_h = 60 * (col_g_wk - col_r_wk) / (col_max - col_min) + 120
                End If

        End Select

        ' Negative hues wrap into 0 to 359 by adding 360.
        If col_h < 0 Then col_h = 360 + col_h
        color_h = col_h

    End Sub
    ''' <summary>
    ''' Samples a pixel colour from the answer image, but only while the colour panel Panel9 is
    ''' shown.
    ''' </summary>
    Private Sub pctSource_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctSource.MouseClick
        Dim org_x2, org_y2 As Integer
        Dim set_bit As Bitmap
        Dim getcol As Color
        If Panel9.Visible = True Then
            ' Any error jumps to L0, which skips the rest of the sampling and leaves the earlier
            ' colour values as they were.
            On Error GoTo L0
            pctSource.Image.Dispose()
            ' Reloads the image from seikaifilenam on every click, so the pixel is read from the
            ' file on disk.
            pctSource.Image = Image.FromFile(seikaifilenam)

            ' Maps the click from control coordinates to the image pixel under it. For example, a
            ' 2000-pixel-wide image in a 500-wide box clicked at x = 100 gives pixel 400.
            org_x2 = Int(e.X * pctSource.Image.Width / pctSource.Width)
            org_y2 = Int(e.Y * pctSource.Image.Height / pctSource.Height)

            ' GetPixel needs a Bitmap, so a copy of the loaded image is made and disposed after
            ' sampling.
            set_bit = New Bitmap(pctSource.Image)
            getcol = set_bit.GetPixel(org_x2, org_y2)
            Label25.ForeColor = Color.FromArgb(getcol.R, getcol.G, getcol.B)
            col_r = getcol.R
            col_g = getcol.G
            col_b = getcol.B

            rgb2hsv()
            set_bit.Dispose()
            ' Button9 becomes available once a colour has been sampled, so the user can revert to
            ' the snapshot.
            Button9.Show()
        Else
            Exit Sub
        End If
L0:
        On Error GoTo 0

    End Sub
    Private Sub pctSource_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctSource.MouseDown

    End Sub
    Private Sub 終了EToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了EToolStripMenuItem1.Click
        End_()
    End Sub

    Private Sub オンラインヘルプOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles オンラインヘルプOToolStripMenuItem.Click
        ' Process.Start does not wait for the browser, so the window is hidden only briefly before
        ' Show runs.
        Me.Visible = False
        Process1.StartInfo.Arguments = "https://www.sample-koubou.example/index.html"
        Process1.StartInfo.FileName = "iexplore.exe"
        Process1.EnableRaisingEvents = True
        Process1.Start()
        Me.Show()
    End Sub

    Private Sub MarkunV40についてMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkunV40についてMToolStripMenuItem.Click
        Dim help_msg(13) As String
        Dim disp_msg As String = ""
        Dim disp_i As Integer

        help_msg(1) = "1.本プログラムはマークシートをイメージスキャナで読み取った画像を採点の対象とするものです。"
        help_msg(2) = "　採点処理には別にイメージスキャナが必要となります。"
        help_msg(3) = "2.イメージスキャナによって読み取られた画像の質によっては不正確な採点結果が生じることがあります。"
        help_msg(4) = "　用紙のしわや汚れによっても同様です。"
        help_msg(5) = "3.本プログラムを使用した結果パソコンや採点結果に何らかの不具合が生じたとしても、その責任は本プログラムの"
        help_msg(6) = "　使用者にあり、製作者(サンプル工房)にはありません。あらかじめご了承の上お使いください。"
        help_msg(7) = "4.《ご注意》本プログラム1本に付き、インストール先のPCは1台のみとしてください。ただし別途「使用許諾書」で定める場合は除きます。"
        help_msg(8) = ""
        help_msg(9) = ""
        help_msg(10) = "◆お問合せ(e-mail)  toiawase@sample-koubou.example"
        help_msg(11) = ""
        help_msg(12) = ""
        help_msg(13) = "Copyright (C) 2010 サンプル工房 All Rights Reserved."
        For disp_i = 1 To 13
            disp_msg = disp_msg & help_msg(disp_i) & vbNewLine
        Next disp_i

        AboutBox1.TextBoxDescription.Text = disp_msg
        AboutBox1.Show()
    End Sub

    Private Sub ライセンスキーについてLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ライセンスキーについてLToolStripMenuItem.Click
        Call pass_ope()
    End Sub

    Private Sub RadioButton11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged
        ' Panel7 is aligned with GroupBox11 before its visibility is set. Form5's radio buttons
        ' are set to match the choice made here.
        Panel7.Top = GroupBox11.Top
        If RadioButton11.Checked Then
            Panel7.Visible = True
            Form5.RadioButton2.Checked = True
        Else
            Panel7.Visible = False
            Form5.RadioButton1.Checked = True
        End If

    End Sub

    Private Sub LinkLabel6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
        read_sheet()
    End Sub

    Private Sub LinkLabel7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel7.LinkClicked  '正解読込み
        Call read_kaitou_data()
    End Sub

    Private Sub LinkLabel10_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel10.LinkClicked
        Panel7.Visible = False
        saiten_2(False)
    End Sub

    Private Sub RadioButton10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged

        If RadioButton10.Checked Then
            Panel7.Visible = False
        Else
            Panel7.Visible = True
        End If
    End Sub

    Private Sub LinkLabel9_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel9.LinkClicked
        set_groupe_data()
    End Sub

    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Call save_seikai_data()
    End Sub
    ''' <summary>
    ''' Opens the colour-picking mode: shows the zoom and revert buttons and places Panel9 near the
    ''' top right. It also saves Label25's current colour into col_r2/col_g2/col_b2 as the point
    ''' Button9 goes back to.
    ''' </summary>
    Private Sub mark_col()
        disp_seikai_set(True)

        Button3.Visible = True
        Button3.Enabled = True
        Button9.Visible = True
        Button9.Enabled = True
        Button6.Visible = True

        Panel9.Top = 40
        ' Leaves a margin of 0.2 panel widths on the right. For example, a form width of 1000 and
        ' a panel width of 200 give Left = 760.
        Panel9.Left = Me.Width - Panel9.Width * 1.2
        Label22.Visible = True

        Dim col_wk As Color
        col_wk = Label25.ForeColor
        col_r2 = col_wk.R
        col_g2 = col_wk.G
        col_b2 = col_wk.B

        Panel9.Show()

    End Sub
    Private Sub LinkLabel11_LinkClicked_2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel11.LinkClicked  'マークの色指定
        Call mark_col()
    End Sub
    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Zoom level runs from 0 to 8, and the image scales to 1 + 0.3 × level times Panel1. Level
        ' 8 with a 600-wide Panel1 and a 17-wide scrollbar gives a width of 3.4*600-17 = 2023.
        pctsource_size = pctsource_size + 1
        If pctsource_size = 8 Then Button3.Enabled = False

        pctSource.Width = (pctsource_size * 0.3 + 1) * Panel1.Width - VScrollBar1.Width
        pctSource.Height = (pctsource_size * 0.3 + 1) * Panel1.Height
        Button6.Enabled = True

    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        pctsource_size = pctsource_size - 1
        ' At level 0 the factor is 1, so the image fits Panel1 less the scrollbar width, and
        ' zooming out is disabled.
        If pctsource_size = 0 Then Button6.Enabled = False
        pctSource.Width = (pctsource_size * 0.3 + 1) * Panel1.Width - VScrollBar1.Width
        pctSource.Height = (pctsource_size * 0.3 + 1) * Panel1.Height
        Button3.Enabled = True
    End Sub
    Private Sub LinkLabel16_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel16.LinkClicked
        ' Toggles the settings tab; the link caption shows the action the next click will take.
        If TabControl1.Visible = False Then
            TabControl1.Show()
            TabControl1.Enabled = True
            LinkLabel16.Text = "パネルを表示しない"
        Else
            TabControl1.Hide()
            LinkLabel16.Text = "その他の設定"
            TabControl1.Enabled = False
        End If
    End Sub
    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
    End Sub
    Private Sub ListBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox8.SelectedIndexChanged

    End Sub
    Private Sub MenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        MsgBox("マーク（楕円）の色を設定しました。この近似色を鉛筆の色と区別してマークシートを読み取ります。" & vbNewLine & "確認のため、１～２枚程度の答案（アンケート）をこのプログラムで採点（分析）してください。")
        Label22.Hide()
        ' Confirming the colour resets zoom, scroll and position, then stores Label25's colour as
        ' the new snapshot. The HSV values already set by the last click stay in force, and
        ' kinji_flg is set to True.
        pctsource_size = 0
        VScrollBar1.Value = 0
        HScrollBar1.Value = 0
        pctSource.Width = (pctsource_size * 0.3 + 1) * Panel1.Width - VScrollBar1.Width
        pctSource.Height = (pctsource_size * 0.3 + 1) * Panel1.Height
        pctSource.Top = 0
        pctSource.Left = 0
        Panel9.Hide()
        col_r2 = Label25.ForeColor.R
        col_b2 = Label25.ForeColor.B
        col_g2 = Label25.ForeColor.G

        disp_seikai_set(False)
        kinji_flg = True
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click  'mark色キャンセル
        ' Cancelling sets the HSV values to 255 and clears kinji_flg, but Label25 keeps whatever
        ' colour was last sampled.
        color_h = 255
        color_s = 255
        color_v = 255
        kinji_flg = False
        Button3.Visible = False
        pctsource_size = 0
        VScrollBar1.Value = 0
        HScrollBar1.Value = 0
        pctSource.Width = (pctsource_size * 0.3 + 1) * Panel1.Width - VScrollBar1.Width
        pctSource.Height = (pctsource_size * 0.3 + 1) * Panel1.Height
        pctSource.Top = 0
        pctSource.Left = 0
        Panel9.Hide()
        disp_seikai_set(False)


    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Button3.Visible = False
        ' Restores the colour saved by mark_col and recomputes the HSV values from it before
        ' leaving the picking view.
        Label25.ForeColor = Color.FromArgb(col_r2, col_g2, col_b2)
        col_r = col_r2
        col_g = col_g2
        col_b = col_b2

        rgb2hsv()

        pctsource_size = 0
        VScrollBar1.Value = 0
        HScrollBar1.Value = 0
        pctSource.Width = (pctsource_size * 0.3 + 1) * Panel1.Width - VScrollBar1.Width
        pctSource.Height = (pctsource_size * 0.3 + 1) * Panel1.Height
        pctSource.Top = 0
        pctSource.Left = 0
        Panel9.Hide()
        disp_seikai_set(False)


    End Sub

    Private Sub LinkLabel14_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel14.LinkClicked 'さらにマークの色を細かく指定する
        Call mark_col()
    End Sub

    Private Sub 終了EToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了EToolStripMenuItem6.Click
        End_()
    End Sub

    Private Sub オンラインマニュアルMToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles オンラインマニュアルMToolStripMenuItem2.Click
        Process.Start("https://www.sample-koubou.example/markunv4/markun46hlp/frame.htm")
    End Sub

    Private Sub マーくんVer44についてAToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles マーくんVer44についてAToolStripMenuItem2.Click
        Dim help_msg(13) As String
        Dim disp_msg As String = ""
        Dim disp_i As Integer

        help_msg(1) = "1.本プログラムはマークシートをイメージスキャナで読み取った画像を採点の対象とするものです。"
        help_msg(2) = "　採点処理には別にイメージスキャナが必要となります。"
        help_msg(3) = "2.イメージスキャナによって読み取られた画像の質によっては不正確な採点結果が生じることがあります。"
        help_msg(4) = "　用紙のしわや汚れによっても同様です。"
        help_msg(5) = "3.本プログラムを使用した結果パソコンや採点結果に何らかの不具合が生じたとしても、その責任は本プログラムの使用者にあり、製作者(サンプル工房)にはありません。あらかじめご了承の上お使いください。"
        help_msg(7) = "4.《ご注意》本プログラム1本に付き、インストール先のPCは1台のみとしてください。ただし別途「使用許諾書」で定める場合は除きます。"
        help_msg(8) = ""
        help_msg(9) = ""
        help_msg(10) = "◆お問合せ(e-mail)  toiawase@sample-koubou.example"
        help_msg(11) = ""
        help_msg(12) = ""
        help_msg(13) = "Copyright (C) 2010 サンプル工房 All Rights Reserved."
        For disp_i = 1 To 13
            ' Element 6 is never assigned and is skipped here, so the notice ends up on a single
            ' line.
            If disp_i <> 6 Then disp_msg = disp_msg & help_msg(disp_i) & vbNewLine
        Next disp_i

        AboutBox1.TextBoxDescription.Text = disp_msg
        AboutBox1.Show()
    End Sub

    Private Sub ライセンスキーについてLToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ライセンスキーについてLToolStripMenuItem3.Click
        Call pass_ope()
    End Sub
    Private Sub LinkLabel17_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel17.LinkClicked
        disp_result()

    End Sub

    Private Sub LinkLabel18_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel18.LinkClicked


        ' Minimizes this window and opens Form5 with its radio choice matching RadioButton11; the
        ' link then takes its visited colour.
        Me.WindowState = FormWindowState.Minimized

        Form5.Activate()

        If RadioButton11.Checked = True Then
            Form5.RadioButton2.Checked = True
        Else
            Form5.RadioButton1.Checked = True
        End If
        Form5.Show()
        LinkLabel18.LinkColor = LinkLabel18.VisitedLinkColor

    End Sub
    Private Sub LinkLabel15_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel15.LinkClicked
        GroupBox13.Visible = False
        ' Hides GroupBox13 and runs saiten_2 with True, where LinkLabel10 runs it with False.
        saiten_2(True)
    End Sub

    Private Sub LinkLabel12_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel12.LinkClicked
        End_()
    End Sub

End Class
