' Grades scanned answer-sheet images against the expected mark strings in ListBox1, one group of
' rows (groupe) at a time, and writes the results to two CSV files in the folder named by
' Form3.Label1 and to Form5's two grids. saiten_2 drives the run: it picks unused CSV names, asks
' for the images, then for each image loads and straightens it, reads each group's rows through
' chk_gyou, scores them by the weight code in groupe(k, 3), draws marks onto a bitmap copy, and
' appends one row to each CSV and each grid. Grid columns are resized through set_columns and rows
' are appended through add_row. State lives in form fields such as groupe, groupe_count, bmp, flg,
' kekka_su, grid_flg and groupe_cng, so header rows go into the grids only while grid_flg is still
' False or when groupe_cng is set.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports markun461.CommonModule
Imports System.Security.Cryptography
Imports System.IO
Imports markun461.Form1

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grades every selected sheet. It appends one line per sheet to the result CSV and to the mark
    ''' CSV, adds a row to both grids, and when draw_analysis is True draws the analysis overlay.
    ''' RadioButton5/6 are always restored to their state on entry.
    ''' </summary>
    Private Sub saiten_2(ByVal draw_analysis As Boolean)   '分析結果画像を作成するかどうか
        Dim temp, i, j, l, k, pos, su, m_, n_, sen_x2, sen_y, kakko_x, gyou2, gyounum, moji_size, bai As Integer
        ' Row buffer for one sheet: index 0 gets the grid row number, 1 the value from get_id, k+1
        ' group k's verdict, groupe_count+3 the file name and groupe_count+4 the score; add_row
        ' cuts the 1501 slots down to the grid width.
        Dim result_char(1500) As String
        ' Same layout as result_char, but each group slot holds the read marks converted by dmcnv,
        ' and there is no score slot.
        Dim result_mark(1500) As String
        ' Reused for the header rows that describe the columns, not for sheet results.
        Dim result_mark_text(1500) As String
        Dim seikai, str_file, test_file As String
        Dim retsu, tokuten, manten As Single
        Dim haba, tate_haba As Integer
        Dim haiten_flg As Boolean
        Dim ver_id As Integer

        ' Only slots 0 to 2 are used: one per row of a three-row group, holding Val of the
        ' expected and of the read mark strings.
        Dim sort_num_first(3) As Double
        Dim sort_num_last(3) As Double
        Dim idx1, idx2 As Integer
        Dim err_log_file, kotae, result_char_num, kotae2, mark_chars, bunseki_csv_file, moji_list, out_dir As String
        Dim seikai_flg As Boolean
        Dim str_angle As Integer
        Dim blue_pen As New Pen(Color.Blue)
        Dim g As Graphics
        Dim org_img As Image
        Dim myFont As New Font("ＭＳ ゴシック", 75)
        Dim mojiFont As New Font("ＭＳ ゴシック", 50)
        Dim seikaiFont As New Font("ＭＳ ゴシック", 50)
        Dim suuji_Font As New Font("ＭＳ ゴシック", 20)

        Dim truecsvfile1, truecsvfile2, hyouka_csv_file, truecsvfile3 As String
        Dim dy, sen_han As Integer
        ' Indexed by 1-based ListBox1 row, not by group: True for rows inside a zero-weight group,
        ' which are left unmarked in the analysis image.
        Dim mark_sum(1500) As Boolean
        Dim msg_str As String
        Dim sw As Double
        Dim moji_x, moji_y As Single

        ' This handler covers every sheet of the run. ver_id records the last step reached so the
        ' message can name it.
        On Error GoTo ERR_

        ' ver_id records the last step reached; ERR_ uses it to choose the message.
        ver_id = 0
        ' Header labels for mark columns: a group whose first row's expected string has n
        ' characters is labelled with the first n characters.
        moji_list = "123456789ABCDEFGHIJKLMNOPQRSTU"
        ' The RadioButton5 state is saved so that both RadioButton5 and RadioButton6 can be
        ' restored on cancel and at Label_end2.
        haiten_flg = RadioButton5.Checked

        ' Every ○/× DrawString below checks RadioButton6, so turning it off here keeps verdicts
        ' off the image when no analysis image is wanted.
        If draw_analysis = False Then
            RadioButton5.Checked = True
            RadioButton6.Checked = False
        End If

        truecsvfile2 = ""

        hyouka_csv_file = "採点結果.csv"
        ' Clear the flags before they are rebuilt from the current groups.
        For i = 1 To Max_groupe_count
            mark_sum(i) = False
        Next

        ' Example: a group covering rows 5 to 7 with weight 0 sets mark_sum(5), mark_sum(6) and
        ' mark_sum(7) to True.
        For k = 1 To groupe_count
            su = groupe(k, 3)
            For i = groupe(k, 1) To groupe(k, 2)
                If su = 0 Then
                    mark_sum(i) = True
                End If
            Next
        Next

        ' Dir returns the bare name only when the file exists, so "N_" is prefixed until the name
        ' is free: if 採点結果.csv and N_採点結果.csv both exist, N_N_採点結果.csv is used.
        Do
            If Strings.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                truecsvfile1 = Form3.Label1.Text + hyouka_csv_file
            Else
                truecsvfile1 = Form3.Label1.Text + "\" + hyouka_csv_file
            End If
            If Dir(truecsvfile1, 0) = hyouka_csv_file Then
                hyouka_csv_file = "N_" + hyouka_csv_file
            Else
                Exit Do
            End If
        Loop

        ver_id = 1
        ' Same free-name search for the mark (analysis) CSV, done once per run so that all sheets
        ' of the run append to the same two files.
        bunseki_csv_file = "分析データ.csv"
        Do
            If Strings.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                truecsvfile2 = Form3.Label1.Text + bunseki_csv_file
            Else
                truecsvfile2 = Form3.Label1.Text + "\" + bunseki_csv_file
            End If
            If Dir(truecsvfile2, 0) = bunseki_csv_file Then
                bunseki_csv_file = "N_" + bunseki_csv_file
            Else
                Exit Do
            End If
        Loop

        ver_id = 2
        ' With Multiselect on, the sheets are processed in the order of dlgOpen.FileNames.
        dlgOpen.Multiselect = True
        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1

        ' disp_seikai_set(True) is undone by disp_seikai_set(False) both on cancel and at
        ' Label_end2.
        disp_seikai_set(True)
        ' Cancelling leaves without touching any file, grid or counter.
        If (dlgOpen.ShowDialog() = DialogResult.Cancel) Then
            disp_seikai_set(False)
            RadioButton5.Checked = haiten_flg
            RadioButton6.Checked = Not haiten_flg
            Exit Sub
        End If
        LinkLabel10.LinkColor = LinkLabel10.VisitedLinkColor
        LinkLabel15.LinkColor = LinkLabel15.VisitedLinkColor
        ver_id = 3
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = groupe_count
        Form5.DataGridView1.ColumnHeadersHeight = 20

        '採点対象行
        If (groupe_count <= 0 Or haiten_ok = False) Then
            groupe_count = 0
            For i = 1 To ListBox1.Items.Count
                test_file = ListBox1.Items.Item(i - 1)
                test_file = RTrim(LTrim(test_file))
                If test_file = "終端" Then
                    Exit For
                End If
                If InStr(test_file, "1", CompareMethod.Binary) > 0 Then
                    groupe_count = groupe_count + 1
                    ' groupe holds at most 300 groups here; going past that closes the form and
                    ' ends the program.
                    If groupe_count > 300 Then
                        MsgBox("採点対象行が大きすぎます、続行不可能です。")
                        Me.Close()
                        End
                    End If
                    ' Group layout: column 1 is the first row, column 2 the last row (both 1-based
                    ' ListBox1 rows) and column 3 the weight code.
                    groupe(groupe_count, 1) = i
                    groupe(groupe_count, 2) = i
                    groupe(groupe_count, 3) = 1
                End If
            Next

            haiten_ok = True
            LinkLabel15.Enabled = True
            LinkLabel4.Enabled = True
            LinkLabel9.Enabled = True
        End If
        ver_id = 4
        ' The form stays disabled for the whole run and is re-enabled at Label_end2, which the
        ' error path also reaches.
        Me.Enabled = False
        ' One step per group; the bar is set to Maximum once all groups of a sheet are scored.
        ProgressBar1.Maximum = groupe_count + 1
        ProgressBar1.Minimum = 0


        gyounum = dlgOpen.FileNames.Length
        ' While Label21 is visible, the total across runs is capped at 10: with all_count 7 and 5
        ' files chosen, only 3 are graded, and with all_count 10 none are.
        If Label21.Visible = True And all_count + gyounum > 10 Then
            MsgBox("試用版なので合計１０枚まで採点します。")
            gyounum = 10 - all_count
            If gyounum < 1 Then
                gyounum = 0
            End If
        End If
        ver_id = 5
        ' all_count counts sheets as started, including ones that later prove unreadable.
        all_count = all_count + gyounum
        Me.Cursor = Cursors.WaitCursor
        For i = 0 To gyounum - 1
            ' Each sheet loads and copies full-size bitmaps, so collection is forced before the
            ' next one.
            GC.Collect()

            get_angle_flg = False
            draw_lbl_flg = False

            str_file = dlgOpen.FileNames(i)
            Me.Text = tit + "          ★★★答案画像ファイル[" + str_file + "]処理中（他のプログラムを操作しないでください。)★★★" + "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　"
            org_img = Bitmap.FromFile(str_file)
            pctSource.Image = org_img
            index_to_bmp()
            shrink_image(str_file)
            ProgressBar1.Value = 0
            ' flg True means bmp still holds the previous sheet's bitmap, which is disposed before
            ' being replaced.
            If flg Then
                bmp.Dispose()
            End If
            bmp = New Bitmap(Me.pctSource.Image)
            flg = True
            g = Graphics.FromImage(bmp)
            pctSource.Refresh()

            get_def_black()   '黒点設定
            ver_id = 6
            pctSource.Refresh()

            ProgressBar1.Value = 0
            j = 1
            ' Rotation is retried while seichi_flg stays False; the j counter lets rotate_ run at
            ' most five times before the sheet is given up.
            str_angle = get_angle_new(False)
            Do While Not seichi_flg
                rotate_()
                str_angle = get_angle_new(False)

                GC.Collect()
                Application.DoEvents()

                pctSource.Refresh()
                pctSource.Enabled = True
                ' On the fifth failed attempt the file is listed in ListBox3, the error links are
                ' shown and the name is appended to err_log.csv in the output folder.
                If j >= 5 Then
                    err_log_flg = True
                    ListBox3.Items.Add(str_file)
                    LinkLabel8.Visible = True
                    LinkLabel8.Enabled = True
                    LinkLabel21.Visible = True
                    LinkLabel21.Enabled = True
                    If RadioButton17.Checked = False Then
                        MsgBox("用紙の情報が正しく得られません。" + vbCrLf + "マークシートタイプは" + ComboBox3.Items.Item(ComboBox3.SelectedIndex) + " ですか?")
                    End If
                    If Strings.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                        err_log_file = Form3.Label1.Text + "err_log.csv"
                    Else
                        err_log_file = Form3.Label1.Text + "\" + "err_log.csv"
                    End If
                    err_log_flg = True
                    If Dir(Form3.Label1.Text, FileAttribute.Directory) = "" Then
                        MkDir(Form3.Label1.Text)
                    End If
                    FileOpen(2, err_log_file, OpenMode.Append)
                    PrintLine(2, str_file + " が読み取れません")
                    FileClose(2)
                    ' Jumping to Label_end skips scoring, CSV and grid output for this sheet;
                    ' kekka_su is not incremented for it.
                    GoTo Label_end

                End If
                j = j + 1
            Loop

            If RadioButton1.Checked = False Then
                ' 3.141592 / 180 is one degree in radians, so skew below one degree is left
                ' uncorrected, and none is corrected when RadioButton1 is checked.
                If Math.Abs(angle) >= 3.141592 / 180 Then
                    correct_arg(angle, RadioButton12.Checked)
                    pctSource.Refresh()
                    str_angle = get_angle_new(False)
                End If
            End If

            ' Cell size in pixels from the corner points: a span of 1200 over 30 columns gives
            ' haba 40; the Integer assignment rounds.
            haba = (corner_x(4) - corner_x(1)) / hyou_yoko_su
            tate_haba = (corner_y(2) - corner_y(1)) / hyou_tate_su

            ' Scales the font so glyphs fit a cell: with tate_haba 40 and a 50-point font of
            ' Height 67, 1.3*50*40/67 = 38.8 gives 39; the verdict font is then Int(1.6*39) = 62
            ' and myFont 1.5*62 = 93. Later sheets start from the already resized mojiFont.
            moji_size = Int(1.3 * mojiFont.Size * tate_haba / mojiFont.Height + 0.5)
            mojiFont.Dispose()
            mojiFont = New Font("ＭＳ ゴシック", moji_size, FontStyle.Bold)
            moji_size = Int(1.6 * moji_size)
            seikaiFont.Dispose()
            seikaiFont = New Font("ＭＳ ゴシック", moji_size, FontStyle.Bold)

            myFont.Dispose()

            moji_size = 1.5 * moji_size
            myFont = New Font("ＭＳ ゴシック", moji_size, FontStyle.Bold)

            seikai = ""
            ' The bitmap shown so far (the one bmp was measured on) is replaced by its copy.
            g.Dispose()
            bmp = New Bitmap(Me.pctSource.Image)
            pctSource.Image.Dispose()
            pctSource.Image = bmp
            flg = True
            g = Graphics.FromImage(bmp)
            ' kekka_su counts scored sheets across runs and sets the grid row count on the first
            ' grid setup.
            kekka_su = kekka_su + 1
            ver_id = 7
            ' ver_id 9000+k names the group being read if an error occurs.
            For k = 1 To groupe_count
                ver_id = 9000 + k
                ProgressBar1.Value = k
                If groupe(k, 3) > 0 Then
                    result_char_num = ""
                    ' seikai restarts empty for each group; once a row fails it stays "×", so a
                    ' plain group is "○" only if every row matches.
                    seikai = ""
                    For l = groupe(k, 1) To groupe(k, 2)

                        '①答の出し方
                        If Val(ListBox1.Items.Item(l - 1)) = 0 Then
                            kotae = ListBox1.Items.Item(l - 1)
                        Else
                            seikai_flg = RadioButton13.Checked
                            kotae = chk_gyou(l, seikai_flg)
                        End If

                        '②答の正否
                        If ListBox1.Items.Item(l - 1) = kotae And seikai <> "×" Then
                            seikai = "○"
                        Else
                            seikai = "×"
                        End If

                        '③答のマーク文字
                        mark_chars = ""
                        ' Mark characters come from row 0, column k+1 of DataGridView2 when that
                        ' column exists.
                        If k < (Form5.DataGridView2.ColumnCount - 1) Then
                            mark_chars = Form5.DataGridView2.Item(k + 1, 0).Value
                            mark_chars = RTrim(LTrim(mark_chars))
                        End If
                        ' Empty gives the 30-character default; 1 to 19 characters are padded with
                        ' spaces to exactly 20 ("ABCD" gains 16 spaces); 20 or more are kept as
                        ' they are.
                        If Len(mark_chars) < 20 Then
                            If Len(mark_chars) = 0 Then
                                mark_chars = "123456789ABCDEFGHIJKLMNOPQRSTU"
                            Else
                                mark_chars = mark_chars + "                   "
                                mark_chars = mark_chars.Substring(0, 20)
                            End If

                        End If
                        ' Later rows of a group add their converted marks after a "･" separator,
                        ' but only when their expected string contains a "1".
                        If l > groupe(k, 1) Then
                            If InStr(CStr(ListBox1.Items.Item(l - 1)), "1", CompareMethod.Binary) > 0 Then
                                result_char_num = result_char_num + "･" + dmcnv(kotae, mark_chars)
                            End If
                        Else
                            result_char_num = dmcnv(kotae, mark_chars)
                        End If
                    Next

                    '得点計算
                    If groupe(k, 3) >= 10000 Then   '複数行得点計算
                        If groupe(k, 3) < 20000 Then  '2点配点
                            l = groupe(k, 1)
                            kotae = chk_gyou(l, False)
                            kotae2 = chk_gyou(groupe(k, 2), False)
                            ' Both rows right in either order give "○○"; either row matching
                            ' either answer gives "○"; otherwise "×".
                            If (ListBox1.Items.Item(l - 1) = kotae And ListBox1.Items.Item(groupe(k, 2) - 1) = kotae2) Or (ListBox1.Items.Item(l - 1) = kotae2 And ListBox1.Items.Item(groupe(k, 2) - 1) = kotae) Then
                                seikai = "○○"
                            Else
                                If (ListBox1.Items.Item(l - 1) = kotae Or ListBox1.Items.Item(l - 1) = kotae2) Or (ListBox1.Items.Item(groupe(k, 2) - 1) = kotae2 Or ListBox1.Items.Item(groupe(k, 2) - 1) = kotae) Then
                                    seikai = "○"
                                Else
                                    seikai = "×"
                                End If
                            End If

                        ElseIf groupe(k, 3) >= 22000 Then    '♫~~標準と2αの計算ロジック----------------------------
                            ' When the first and last rows fall in the same column block of
                            ' hyou_tate_su-3 rows, the three consecutive rows are taken.
                            If Int((groupe(k, 1) - 1) / (hyou_tate_su - 3)) = Int((groupe(k, 2) - 1) / (hyou_tate_su - 3)) Then
                                For idx1 = 0 To 2
                                    sort_num_first(idx1) = Val(ListBox1.Items.Item(groupe(k, 1) + idx1 - 1))
                                    sort_num_last(idx1) = Val(chk_gyou(groupe(k, 1) + idx1, False))
                                Next
                            Else
                                ' A group that spans two column blocks uses the first row, then
                                ' the row after it unless its expected value is 0 (then the row
                                ' before the last), then the last row.
                                sort_num_first(0) = Val(ListBox1.Items.Item(groupe(k, 1) - 1))
                                sort_num_last(0) = Val(chk_gyou(groupe(k, 1), False))
                                idx2 = 1
                                If Val(ListBox1.Items.Item(groupe(k, 1))) = 0 Then
                                    sort_num_first(1) = Val(ListBox1.Items.Item(groupe(k, 2) - 2))
                                    sort_num_last(1) = Val(chk_gyou(groupe(k, 2) - 1, False))
                                Else
                                    sort_num_first(1) = Val(ListBox1.Items.Item(groupe(k, 1)))
                                    sort_num_last(1) = Val(chk_gyou(groupe(k, 1) + 1, False))
                                End If

                                sort_num_first(2) = Val(ListBox1.Items.Item(groupe(k, 2) - 1))
                                sort_num_last(2) = Val(chk_gyou(groupe(k, 2), False))
                            End If
                            ' Both triples are sorted in descending order so each expected value
                            ' can be looked up among the read values.
                            For idx1 = 0 To 1
                                For idx2 = idx1 + 1 To 2
                                    If sort_num_first(idx1) < sort_num_first(idx2) Then
                                        sw = sort_num_first(idx2)
                                        sort_num_first(idx2) = sort_num_first(idx1)
                                        sort_num_first(idx1) = sw
                                    End If
                                    If sort_num_last(idx1) < sort_num_last(idx2) Then
                                        sw = sort_num_last(idx2)
                                        sort_num_last(idx2) = sort_num_last(idx1)
                                        sort_num_last(idx1) = sw
                                    End If
                                Next
                            Next
                            ' Each match sets the read value to -999 so it counts once: expected
                            ' {3,1,2} and read {2,3,5} match 3 and 2, so idx2 = 2.
                            idx2 = 0
                            For idx1 = 0 To 2
                                For sw = 0 To 2
                                    If sort_num_first(idx1) = sort_num_last(sw) Then
                                        sort_num_last(sw) = -999
                                        idx2 = idx2 + 1
                                        Exit For
                                    End If
                                Next
                            Next
                            ' 22000–23999 turns the match count into that many "○" (none gives
                            ' "×"); 24000 and up needs all three matches for a single "○".
                            If groupe(k, 3) < 24000 Then    '2α配点
                                If idx2 = 3 Then
                                    seikai = "○○○"
                                End If
                                If idx2 = 2 Then
                                    seikai = "○○"
                                End If
                                If idx2 = 1 Then
                                    seikai = "○"
                                End If
                                If idx2 = 0 Then
                                    seikai = "×"
                                End If
                            Else    '単に一致
                                If idx2 = 3 Then
                                    seikai = "○"
                                Else
                                    seikai = "×"
                                End If
                            End If
                        Else    '♫~~標準のロジック----------------------------
                            ' 20000–21999: both rows must match, in either order, for one "○".
                            l = groupe(k, 1)
                            gyou2 = groupe(k, 2)
                            kotae = chk_gyou(l, False)
                            kotae2 = chk_gyou(gyou2, False)

                            If (ListBox1.Items.Item(l - 1) = kotae And ListBox1.Items.Item(gyou2 - 1) = kotae2) Or (ListBox1.Items.Item(l - 1) = kotae2 And ListBox1.Items.Item(gyou2 - 1) = kotae) Then
                                seikai = "○"
                            Else
                                seikai = "×"
                            End If
                        End If
                    End If
                Else
                    seikai = ""
                    result_char_num = ""
                End If
                ' Verdicts and mark text go one slot to the right of the group number, leaving
                ' slot 1 for the ID.
                result_char(k + 1) = seikai
                result_mark(k + 1) = result_char_num
                Application.DoEvents()
            Next

            ' After the loop k equals groupe_count+1, so the file name lands at slot
            ' groupe_count+3, matching the "ファイル名" column.
            result_char(k + 2) = str_file
            result_mark(k + 2) = str_file
            ProgressBar1.Value = ProgressBar1.Maximum
            tokuten = 0
            manten = 0
            temp = 0
            For k = 1 To groupe_count
                ver_id = 20000 + k
                ' The weight is the code minus its range base; bai multiplies it for the maximum:
                ' 22005 gives 5 with bai 3 (15 possible), 10004 gives 4 with bai 2 (8 possible),
                ' and 24003 gives 3 with bai 1.
                bai = 1
                temp = groupe(k, 3)
                If temp > 0 Then
                    If temp >= 10000 Then
                        If temp >= 24000 Then
                            temp = temp - 24000
                        ElseIf temp >= 22000 Then
                            temp = temp - 22000
                            bai = 3
                        ElseIf temp >= 20000 Then
                            temp = temp - 20000
                        Else
                            temp = temp - 10000
                            bai = 2
                        End If
                    End If
                    manten = manten + temp * bai
                    l = groupe(k, 1)
                    ' Locates the group's first row: with hyou_tate_su 28 the block is 25 rows, so
                    ' row 30 gives block 1, n_ = 30-25+2 = 7, and m_ becomes 2 before border_x.
                    m_ = Int((l - 1) / (hyou_tate_su - 3))
                    n_ = l - (hyou_tate_su - 3) * m_ + 2
                    m_ = m_ + 1
                    m_ = border_x(m_, 1)
                    retsu = m_ - 2
                    get_zahyou(retsu, n_)
                    ' The verdict is drawn 0.4 of a cell left of and 0.1 of a cell above the point
                    ' read from x_zahyou and y_zahyou after get_zahyou.
                    x_zahyou = x_zahyou - haba * 0.4
                    y_zahyou = y_zahyou - tate_haba * 0.1

                    seikai = RTrim(LTrim((result_char(k + 1))))
                    ' Score gain: "○" adds the weight, "○○" twice it, "×" nothing.
                    If seikai = "○" Then
                        tokuten = tokuten + temp
                        If RadioButton6.Checked = True Then
                            g.DrawString(seikai, mojiFont, Brushes.Red, x_zahyou, y_zahyou)
                        End If
                    ElseIf seikai = "×" Then
                        If RadioButton6.Checked = True Then
                            g.DrawString(seikai, mojiFont, Brushes.Red, x_zahyou, y_zahyou)
                        End If
                    ElseIf seikai = "○○" Then
                        If RadioButton6.Checked = True Then
                            g.DrawString("○", mojiFont, Brushes.Red, x_zahyou, y_zahyou)
                            g.DrawString("○", mojiFont, Brushes.Red, x_zahyou, y_zahyou + tate_haba)
                        End If
                        tokuten = tokuten + temp * 2
                    Else
                        ' The remaining verdict here is "○○○": three marks one cell apart and
                        ' three times the weight.
                        If RadioButton6.Checked = True Then
                            g.DrawString("○", mojiFont, Brushes.Red, x_zahyou, y_zahyou)
                            g.DrawString("○", mojiFont, Brushes.Red, x_zahyou, y_zahyou + tate_haba)
                            g.DrawString("○", mojiFont, Brushes.Red, x_zahyou, y_zahyou + tate_haba + tate_haba)
                        End If
                        tokuten = tokuten + temp * 3
                    End If

                    ' Multi-row groups get a blue marker left of the verdict, sized to three cell
                    ' heights (2.5 cells to the left) for three-row codes and to two cell heights
                    ' (1.7 cells to the left) otherwise.
                    If groupe(k, 3) >= 10000 Then
                        myFont.Dispose()
                        If groupe(k, 3) >= 22000 Then
                            moji_size = Int(3 * mojiFont.Size * tate_haba / mojiFont.Height + 0.5)
                            kakko_x = x_zahyou - 2.5 * haba
                            myFont = New Font("ＭＳ ゴシック", moji_size, FontStyle.Bold)
                        Else
                            moji_size = Int(2 * mojiFont.Size * tate_haba / mojiFont.Height + 0.5)
                            kakko_x = x_zahyou - 1.7 * haba
                            myFont = New Font("ＭＳ ゴシック", moji_size, FontStyle.Bold)
                        End If
                        If groupe(k, 3) >= 2500 Then
                            g.DrawString("↓", myFont, Brushes.Blue, kakko_x, y_zahyou + 1)
                        Else
                            g.DrawString("{", seikaiFont, Brushes.Blue, kakko_x, y_zahyou + 1)
                        End If
                        myFont.Dispose()

                    End If
                    If draw_analysis Then
                        ' The analysis bar starts just right of the column border_x(...,1)-1, one
                        ' row index past the group's last row in that row's block, and ends 90% of
                        ' the way to the border_x(...,2) column.
                        l = groupe(k, 2) + 1
                        m_ = Int((l - 2) / (hyou_tate_su - 3))
                        n_ = l - (hyou_tate_su - 3) * m_ + 2
                        m_ = m_ + 1
                        m_ = border_x(m_, 1)
                        retsu = m_ - 1
                        get_zahyou(retsu, n_)
                        moji_x = x_zahyou + haba * 0.2
                        moji_y = y_zahyou
                        l = groupe(k, 2)
                        m_ = Int((l - 1) / (hyou_tate_su - 3))
                        n_ = l - (hyou_tate_su - 3) * m_ + 2
                        m_ = m_ + 1
                        m_ = border_x(m_, 2) '右側３列目（採点欄）境界
                        retsu = m_
                        get_zahyou(retsu, n_)
                        sen_x2 = moji_x + (x_zahyou - moji_x) * 0.9
                        '横線を引く
                        sen_han = Int(tate_haba / 12)
                        ' The bar is 2*sen_han+1 one-pixel lines thick: tate_haba 40 gives sen_han
                        ' 3 and 7 lines.
                        For dy = -sen_han To sen_han
                            sen_y = moji_y + dy
                            g.DrawLine(Pens.Blue, moji_x, sen_y, sen_x2, sen_y)
                        Next
                    End If
                End If
            Next
            ' The total is placed near the top-left, two font heights in and half a height down.
            x_zahyou = 2 * mojiFont.Height
            y_zahyou = mojiFont.Height / 2
            ' kotae is reused for the "score/max" text; Str gives a leading space to non-negative
            ' numbers, so 7 of 10 reads " 7/10".
            kotae = Str(tokuten) + "/" + RTrim(LTrim(Str(manten)))
            result_char(groupe_count + 4) = Str(tokuten)
            ' get_id supplies slot 1 of both rows, so each CSV line and grid row starts with the
            ' same ID.
            result_char(1) = get_id()
            result_mark(1) = result_char(1)

            result_char(0) = ""
            result_mark(0) = ""


            ' File number 1 is closed first so the FileOpen below does not fail on a handle left
            ' open.
            FileClose(1)
            out_dir = Form3.Label1.Text   'ファイル名を含まないパス
            ' The output folder is created if missing, since FileOpen in Append mode does not
            ' create directories.
            If Dir(out_dir, FileAttribute.Directory) = "" Then
                MkDir(out_dir)
            End If
            FileOpen(1, truecsvfile1, OpenMode.Append)
            ' The weight header is written only while the file is still empty. The file name was
            ' made unique at the start, so each result file gets one header.
            If LOF(1) = 0 Then
                ' The header lists the raw weight codes (22005, not 5), unlike the grid header,
                ' which shows decoded weights.
                Print(1, " ,配点→,")
                For l = 1 To groupe_count
                    Print(1, Str(groupe(l, 3)) & ",")
                Next
                Print(1, vbCrLf)
            End If
            ' Each line: the sheet's position in this run (1-based), slots 1 to groupe_count+3,
            ' then the score.
            Print(1, Str(i + 1) & ",")
            For l = 1 To groupe_count + 3
                Print(1, result_char(l) + ",")

            Next
            PrintLine(1, Str(tokuten))
            FileClose(1)
            FileClose(2)
            ' The mark CSV gets no header and no sheet number; its lines start with the ID.
            FileOpen(2, truecsvfile2, OpenMode.Append)
            For l = 1 To groupe_count + 3
                Print(2, result_mark(l) + ",")
            Next
            PrintLine(2, "")
            FileClose(2)
            If draw_analysis Then
                ' When get_angle_new returned 9898, a warning is written below corner 2 and the
                ' value is cleared.
                If str_angle = 9898 Then
                    g.DrawString("下端のノイズのために、正確に読み取れなかった可能性があります。", suuji_Font, Brushes.Red, corner_x(2), corner_y(2) + 10)
                    str_angle = 0
                End If
                ' The total is drawn unless RadioButton20 is checked.
                If RadioButton20.Checked = False Then
                    g.DrawString(kotae, seikaiFont, Brushes.Red, x_zahyou, y_zahyou)
                End If

                ' Marks every "1" of each expected string, stopping at the "[終端]" row and skipping
                ' rows flagged in mark_sum.
                For l = 0 To ListBox1.Items.Count - 1
                    kotae = ListBox1.Items.Item(l)
                    If kotae = "[終端]" Then
                        Exit For
                    End If
                    If mark_sum(l + 1) = False Then
                        For pos = 1 To Len(kotae)
                            If Val(Mid(kotae, pos, 1)) = 1 Then
                                ' Here l is 0-based, hence +3 instead of +2: with a 25-row block,
                                ' row index 0 with "0100" marks n_ 3 at column border_x(1, 1)+1.
                                m_ = Int(l / (hyou_tate_su - 3))
                                n_ = l - (hyou_tate_su - 3) * m_ + 3
                                m_ = m_ + 1
                                m_ = border_x(m_, 1) + pos - 1

                                Call mark_cell(m_, n_)
                            End If
                        Next
                    End If
                Next
            End If
            ' First grid setup: columns 0 to groupe_count+4, rows preset to kekka_su, then a
            ' weight row and a mark-label row.
            If groupe_cng = False And grid_flg = False Then

                set_columns(Form5.DataGridView1, groupe_count + 5)
                Form5.DataGridView1.RowCount = kekka_su
                set_columns(Form5.DataGridView2, groupe_count + 5)
                Form5.DataGridView2.RowCount = kekka_su
                For j = 1 To groupe_count
                    seikai = RTrim(LTrim(Str(groupe(j, 3))))
                    bai = groupe(j, 3)
                    ' Displayed weights: 20000 and up show the last three digits (22005 → 5);
                    ' 10000–19999 show twice the weight (10004 → 8); plain codes show as they are.
                    If bai >= 10000 Then
                        If bai >= 20000 Then
                            seikai = Str(bai - 1000 * Int(bai / 1000))
                        Else
                            seikai = RTrim(LTrim(Str(2 * (bai - 10000))))
                        End If
                    End If

                    result_mark_text(j + 1) = seikai
                Next
                result_mark_text(1) = "配点→"
                result_mark_text(0) = ""
                For j = 1 To groupe_count
                    Form5.DataGridView1.Columns(j + 1).HeaderText = RTrim(LTrim(Str(j)))
                    Form5.DataGridView2.Columns(j + 1).HeaderText = RTrim(LTrim(Str(j)))
                Next
                add_row(Form5.DataGridView1, result_mark_text)
                Form5.DataGridView1.Columns(groupe_count + 3).HeaderText = "ファイル名"
                Form5.DataGridView1.Columns(groupe_count + 4).HeaderText = "得点"

                result_mark_text(1) = "ﾏｰｸ文字列→"
                result_mark_text(0) = ""
                For j = 1 To groupe_count
                    ' Labels a group with as many moji_list characters as its first row's expected
                    ' string has, so "0100" gives "1234".
                    result_mark_text(j + 1) = moji_list.Substring(0, Len(ListBox1.Items.Item(groupe(j, 1) - 1)))
                Next
                add_row(Form5.DataGridView2, result_mark_text)
                Form5.DataGridView2.Columns(groupe_count + 3).HeaderText = "ファイル名"
                Form5.DataGridView2.Columns(groupe_count + 4).HeaderText = "得点"

                ' grid_flg stops the headers from being added again for later sheets.
                grid_flg = True
                groupe_cng = False

            End If
            su = Form5.DataGridView1.ColumnCount

            ' After a weight change a "/" separator row, a column-number row and the new weight
            ' row are added; columns are widened only when too few.
            If groupe_cng Then
                If su < groupe_count + 5 Then
                    set_columns(Form5.DataGridView1, groupe_count + 5)
                    set_columns(Form5.DataGridView2, groupe_count + 5)
                End If
                For j = 0 To groupe_count + 4
                    result_mark_text(j) = "/"
                Next
                add_row(Form5.DataGridView1, result_mark_text)
                add_row(Form5.DataGridView2, result_mark_text)

                For j = 1 To groupe_count
                    result_mark_text(j + 1) = RTrim(LTrim(Str(j)))
                Next
                result_mark_text(groupe_count + 3) = "ファイル名"
                result_mark_text(groupe_count + 4) = "得点"
                result_mark_text(1) = "(配点変更)"
                result_mark_text(0) = ""
                add_row(Form5.DataGridView1, result_mark_text)
                add_row(Form5.DataGridView2, result_mark_text)
                For j = 1 To groupe_count
                    seikai = RTrim(LTrim(Str(groupe(j, 3))))
                    bai = groupe(j, 3)
                    If bai >= 10000 Then
                        If bai >= 20000 Then
                            seikai = bai - 1000 * Int(bai / 1000)
                        Else
                            seikai = RTrim(LTrim(Str(2 * (bai - 10000))))
                        End If
                    End If
                    result_mark_text(j + 1) = seikai
                Next
                result_mark_text(groupe_count + 3) = ""
                result_mark_text(groupe_count + 4) = ""
                add_row(Form5.DataGridView1, result_mark_text)
                add_row(Form5.DataGridView2, result_mark_text)

            End If
            groupe_cng = False

            ' The row number is the grid's RowCount minus one, taken before the row is added.
            result_char(0) = Form5.DataGridView1.RowCount - 1
            add_row(Form5.DataGridView1, result_char)
            result_mark(0) = Form5.DataGridView2.RowCount - 1
            add_row(Form5.DataGridView2, result_mark)

            grid_flg = True


            pctSource.Image = bmp
            pctSource.Refresh()

            ' With RadioButton18 checked the annotated image is saved as JPEG next to the CSVs.
            If RadioButton18.Checked Then
                test_file = str_file
                pos = Len(test_file)
                For l = pos To 1 Step -1
                    ' Keeps the text after the last separator or ":" and then drops the last
                    ' extension: "C:\scans\s01.png" becomes "s01".
                    If Mid(test_file, l, 1) = IO.Path.DirectorySeparatorChar Or Mid(test_file, l, 1) = ":" Then
                        test_file = Strings.Right(test_file, pos - l)
                        Exit For
                    End If
                Next
                pos = Len(test_file)
                For l = pos To 1 Step -1
                    If Mid(test_file, l, 1) = "." Then
                        test_file = Strings.Left(test_file, l - 1)
                        Exit For
                    End If
                Next
                ' Reusing hyouka_csv_file for the image name leaves truecsvfile1, fixed before the
                ' loop, unchanged; the same "N_" search keeps existing images.
                hyouka_csv_file = "a_result_of_" + test_file + ".jpg"
                Do
                    If Strings.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                        truecsvfile3 = Form3.Label1.Text + hyouka_csv_file
                    Else
                        truecsvfile3 = Form3.Label1.Text + "\" + hyouka_csv_file
                    End If
                    If Dir(truecsvfile3, 0) = hyouka_csv_file Then
                        hyouka_csv_file = "N_" + hyouka_csv_file
                    Else
                        Exit Do
                    End If
                Loop
                pctSource.Image.Save(truecsvfile3, ImageFormat.Jpeg)
            End If
Label_end:
            ' Both finished and unreadable sheets come here, so this sheet's Graphics and loaded
            ' image are disposed before the next file.
            g.Dispose()
            org_img.Dispose()
        Next
        Label28.Visible = True
        Me.Cursor = Cursors.Default
        Label28.Visible = False
        ' RadioButton11 only changes the wording; both messages give the two CSV paths and add the
        ' err_log.csv note when err_log_flg is set.
        If RadioButton11.Checked Then
            msg_str = "指定したアンケート集計が終了しました。"
            msg_str = msg_str + vbCrLf + vbCrLf + "採点/分析結果は、" + truecsvfile1 + " および " + truecsvfile2 + " に保存されました."
            If err_log_flg Then
                msg_str = msg_str + vbCrLf + vbCrLf + " ※※読み取れない用紙がありました。ファイル名を err_log.csv に記録しました。"
            End If
            MsgBox(msg_str, , "集計終了")
        Else
            msg_str = "指定した答案の採点が終了しました。"
            msg_str = msg_str + vbCrLf + vbCrLf + "採点/分析結果は、" + truecsvfile1 + " および " + truecsvfile2 + " に保存されました."
            If err_log_flg Then
                msg_str = msg_str + vbCrLf + vbCrLf + " ※※読み取れない用紙がありました。ファイル名を err_log.csv に記録しました。"
            End If
            Label28.Visible = False
            MsgBox(msg_str, , "採点終了")
        End If
' Common exit for normal completion and for errors resumed from ERR_.
Label_end2:
        Me.Cursor = Cursors.Default
        Me.Text = tit
        disp_seikai_set(False)
        Me.Enabled = True
        blue_pen.Dispose()
        mojiFont.Dispose()
        seikaiFont.Dispose()
        g = Graphics.FromImage(bmp)
        g.Dispose()

        ' Restores the radios changed at entry for the analysis option.
        RadioButton5.Checked = haiten_flg
        RadioButton6.Checked = Not haiten_flg
        If RadioButton11.Checked Then
            Panel7.Visible = True
        End If
        Exit Sub
ERR_:
        ' FileClose with no arguments closes every open file number, including a CSV or
        ' err_log.csv left open by the failure.
        FileClose()
        ' ver_id 5 or 6 gives the image message; any other value is shown as a number.
        If ver_id = 5 Or ver_id = 6 Then
            MsgBox("画像ファイルが大きすぎるなどの問題で読み取ることができませんでした。")
        Else
            MsgBox(Str(ver_id) + "....でエラーです(中断します）")
        End If
        On Error GoTo 0
        ' Resuming at Label_end2 abandons the remaining files but still re-enables the form and
        ' restores the radios.
        Resume Label_end2

    End Sub

    ''' <summary>
    ''' Sets the column count of a Form5 grid. Mono's DataGridView (unlike .NET's) throws when a column
    ''' is added while AutoSizeColumnsMode is AllCells and the grid holds a row (the new row counts),
    ''' so the columns are added unsized and then sized again as Form5's designer asks.
    ''' </summary>
    Private Sub set_columns(ByVal grid As DataGridView, ByVal count As Integer)
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        grid.ColumnCount = count
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    ''' <summary>
    ''' Adds a row to a Form5 grid from the first values, one a column. .NET ignores values past the
    ''' last column; Mono's Rows.Add does not (it throws or gives the row cells without a column).
    ''' </summary>
    Private Sub add_row(ByVal grid As DataGridView, ByVal values As String())
        ' Arrays longer than the grid are cut: with 10 groups the grid has 15 columns, so only
        ' values 0 to 14 of the 1501 are passed.
        grid.Rows.Add(values.Take(grid.ColumnCount).ToArray())
    End Sub
End Class
