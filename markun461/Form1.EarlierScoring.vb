' Grades scanned answer sheets against a key held in ListBox1. The key has one item per sheet row,
' and the rows are gathered into scoring groups in the groupe table as start row, end row and
' points code. For each page of each selected image file, the code straightens the page and reads
' each group's rows through chk_gyou. It then judges each group against the key, sums the points
' and draws marks onto a copy of the page. Each page appends one line to a results CSV and one to
' an analysis CSV, adds a row to each grid on Form5, and may be saved as a JPEG. The form is
' disabled during the run, and both the normal end and the error handler leave through one label
' that restores the form's state.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grades every page of the selected images against the key in ListBox1. Each page is
    ''' appended to both CSV files and both result grids. draw_analysis also draws group bars, the total
    ''' and the key overlay.
    ''' </summary>
    Private Sub saiten(ByVal draw_analysis As Boolean)
        Dim bibm_flg As Boolean
        Dim PP1 As Integer
        Dim rb5_moto As Boolean
        Dim xs As Single
        Dim ERROOO As Integer
        Dim mark_moji As String
        Dim bibmf As Boolean
        Dim y1, y2, mark_chars, raw_answer As String
        Dim esan_font, small_font, large_font As Font
        Dim moji As String
        Dim hyousu_yoko, hyousu_tate As Integer
        Dim ipic As Integer
        Dim infilename, result_csv, x_savefname, jpg_fname, err_fname, ret, ret2 As String
        Dim grade_font_size As Integer
        Dim cnt, mm, frcntr, jj, syusei, xx, dy, m, kk, kk2, sen_han, m2 As Integer
        ' kaito_sc and kaito_raw each hold one grid row: index 0 is the row number, 1 the ID, 2 to
        ' groupe_count + 1 the group results, and groupe_count + 3 the file name. For kaito_sc,
        ' groupe_count + 4 holds the score. kaito_sc holds circle/cross judgements and kaito_raw
        ' the marks read, as labels.
        Dim kaito_sc(333), kaito_raw(333) As String
        Dim answer As String
        Dim gara_r As Pen
        ' sum_hidden flags key rows that belong to zero-point groups, so the key overlay drawn at
        ' the end skips them.
        Dim sum_hidden() As Boolean
        Dim sss, hhh As Single
        Dim rimage As Image
        Dim all_count2 As Integer
        Dim group_points As Integer
        Dim bepyo_kaito(333) As String
        ' naname holds the three key values of a three-answer group and settigi the three values
        ' read from the sheet, both taken as Val of the row strings.
        Dim naname(3), settigi(3) As Double
        Dim MM1, yy, ny, j, page_count As Integer
        Dim naname2 As Double
        Dim start_x, start_y As Single
        gara_r = New Pen(Color.Blue)

        ' These starting sizes matter only as the ratio used to rescale each font to the cell
        ' height of each page.
        large_font = New Font("ＭＳ ゴシック", 75)
        esan_font = New Font("ＭＳ ゴシック", 50)
        small_font = New Font("ＭＳ ゴシック", 50)
        '
        ReDim sum_hidden(333)
        '

        On Error GoTo EEON
        ' ERROOO records the stage reached so the error handler can report where it stopped.
        ' During grading it becomes 9000 plus the group number, and during scoring 20000 plus the
        ' group number.
        ERROOO = 0
        ' mark_moji supplies the column labels for the header row of DataGridView2, one character
        ' per mark position.
        mark_moji = "123456789ABCDEFGHIJK"
        rb5_moto = RadioButton5.Checked

        ' Without draw_analysis, RadioButton5 is forced so no circles or crosses are drawn on the
        ' sheet. The previous choice is restored on cancel and at the end.
        If draw_analysis = False Then
            RadioButton5.Checked = True
            RadioButton6.Checked = False
        End If
        x_savefname = ""
        ret = "採点結果.csv"
        ' 
        For cnt = 1 To 333
            sum_hidden(cnt) = False
        Next


        ' Groups are taken as they stand on entry; every row of a group whose points code is 0 is
        ' hidden from the overlay.
        For jj = 1 To groupe_count
            kk = groupe(jj, 3)
            For cnt = groupe(jj, 1) To groupe(jj, 2)
                If kk = 0 Then sum_hidden(cnt) = True
            Next
        Next

        ' If a results file of this name exists in the output folder, "N_" is prefixed and the
        ' check repeats, so a new file is started instead of extending an earlier one. For
        ' example, if the name and N_ plus the name both exist, N_N_ plus the name is used.
        Do
            ' The trailing backslash test avoids doubling the separator when the folder path
            ' already ends with one.
            If Microsoft.VisualBasic.Right(RTrim(LTrim(TextBox10.Text)), 1) = "\" Then
                result_csv = TextBox10.Text + ret
            Else
                result_csv = TextBox10.Text + "\" + ret
            End If
            If Dir(result_csv) = ret Then
                ret = "N_" + ret
            Else
                Exit Do
            End If
        Loop
        '
        ERROOO = 1
        ret2 = "分析データ.csv"
        ' The analysis CSV gets the same unique-name treatment as the results file.
        Do
            If Microsoft.VisualBasic.Right(RTrim(LTrim(TextBox10.Text)), 1) = "\" Then
                x_savefname = TextBox10.Text + ret2
            Else
                x_savefname = TextBox10.Text + "\" + ret2
            End If
            If Dir(x_savefname) = ret2 Then
                ret2 = "N_" + ret2
            Else
                Exit Do
            End If
        Loop
        '
        ERROOO = 2
        dlgOpen.Multiselect = True
        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1
        ' The key display is switched on while the file dialog is open and switched off again on
        ' cancel and at the common exit.
        disp_seikai_set(True)

        ' On cancel, the saved choice of mark drawing is restored before leaving, since nothing
        ' else has been changed yet.
        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            disp_seikai_set(False)
            RadioButton5.Checked = rb5_moto
            RadioButton6.Checked = Not rb5_moto
            Exit Sub
        End If

        LinkLabel10.LinkColor = LinkLabel10.VisitedLinkColor
        LinkLabel15.LinkColor = LinkLabel15.VisitedLinkColor

        ERROOO = 3
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = groupe_count
        Form5.DataGridView1.ColumnHeadersHeight = 20


        ' Without a prepared points table, each key row containing a "1" becomes its own one-point
        ' group, scanning ListBox1 until the end-marker item. Rows without a "1" get no group and
        ' are not graded.
        If groupe_count <= 0 Or haiten_ok = False Then
            groupe_count = 0
            For mm = 1 To ListBox1.Items.Count
                moji = ListBox1.Items(mm - 1)
                moji = RTrim(LTrim(moji))
                If moji = "終端" Then Exit For
                If InStr(moji, "1") > 0 Then
                    groupe_count = groupe_count + 1
                    ' More than 300 groups ends the whole program after a message instead of
                    ' continuing.
                    If groupe_count > 300 Then
                        MsgBox("採点対象行が大きすぎます、続行不可能です。")
                        Me.Close()
                        End
                    End If

                    groupe(groupe_count, 1) = mm
                    groupe(groupe_count, 2) = mm
                    groupe(groupe_count, 3) = 1

                End If
            Next mm
            ' haiten_ok is set so the next run keeps these groups, and three links are enabled.
            haiten_ok = True
            LinkLabel15.Enabled = True
            LinkLabel4.Enabled = True
            LinkLabel9.Enabled = True
        End If


        ERROOO = 4
        ' The form stays disabled until the common exit label, which is reached after errors too.
        Me.Enabled = False

        ' The bar runs from 0 to groupe_count + 1 and is set again here because the groups may
        ' have just been rebuilt. Each group advances it by one, and it is filled after grading.
        ProgressBar1.Maximum = groupe_count + 1
        ProgressBar1.Minimum = 0
        '
        all_count2 = dlgOpen.FileNames.Length
        ' When Label21 is visible, the number of files is capped so that all_count before this run
        ' plus the files graded reaches at most 10. With all_count 7 and 5 files chosen, only 3
        ' files are graded; with all_count 10 or more, none are. all_count grows by pages, but
        ' this cap limits files.
        If Label21.Visible And all_count + all_count2 > 10 Then
            MsgBox("試用版なので合計１０枚まで採点します。")
            all_count2 = 10 - all_count
            If all_count2 < 1 Then all_count2 = 0
        End If
        '
        ERROOO = 5
        Me.Cursor = Cursors.WaitCursor

        Dim G1 As Graphics
        G1 = pctSource.CreateGraphics

        ' A file may hold several frames, such as a multi-page TIFF, and each frame is graded as
        ' its own page.
        For ipic = 0 To all_count2 - 1
            GC.Collect()
            infilename = dlgOpen.FileNames(ipic)
            Me.Text = tit + "          ★★★答案画像ファイル[" + infilename + "]処理中（他のプログラムを操作しないでください。)★★★　　　　　　　　　　　　　　　　　　　　　　　　　　　　　"
            rimage = Image.FromFile(infilename)
            Dim frame As New Imaging.FrameDimension(rimage.FrameDimensionsList(0))
            Dim frameCount As Integer = rimage.GetFrameCount(frame)
            ' all_count grows by every page of the file, whether or not the page is read
            ' successfully later.
            all_count = all_count + frameCount
            pctSource.SizeMode = PictureBoxSizeMode.StretchImage
            pctSource.Hide()
            '
            For frcntr = 0 To frameCount - 1
                rimage.SelectActiveFrame(frame, frcntr)
                G1.DrawImage(rimage, 0, 0, rimage.Width, rimage.Height)
                pctSource.Image = rimage
                get_angle_flg = False
                draw_lbl_flg = False
                index_to_bmp()
                shrink_image(infilename)

                ProgressBar1.Value = 0

                ' bmp from the previous page is disposed before a fresh copy of the current image
                ' is made; flg says whether bmp already holds a bitmap.
                If flg = True Then bmp.Dispose()
                bmp = New Bitmap(pctSource.Image)
                flg = True
                '
                G1.Dispose()
                ' 使用するイメージが保持されるGraphicsオブジェクトを作成する
                G1 = Graphics.FromImage(bmp)


                pctSource.Refresh()
                pctSource.Hide()
                '
                get_def_black()
                ' get_angle(True) measures the page and sets get_angle_er when the sheet cannot be
                ' measured; such a page goes straight to the failure block.
                get_angle(True)
                '
                If get_angle_er = True Then
                    err_log_flg = True
                    syusei = 5
                    GoTo 卒業
                End If

                ERROOO = 6
                pctSource.Refresh()
                ProgressBar1.Value = 0
                bibm_flg = False
                syusei = 1
                ' rotate_ is called until it returns True, and the angle is measured again after
                ' each call. A measuring failure at any step sends the page to the failure block,
                ' and syusei is set to 5 only to signal that failure.
                Do While bibm_flg = False
                    bibm_flg = rotate_()
                    GC.Collect()

                    Application.DoEvents()
                    pctSource.Refresh()
                    pctSource.Enabled = True

                    If get_angle_er = True Then
                        syusei = 5
                        GoTo 卒業
                    End If
                    get_angle(True)
                    If get_angle_er = True Then
                        syusei = 5
                        GoTo 卒業
                    End If
卒業:
                    ' A failed page is listed in ListBox3, and its file name is appended to
                    ' err_log.csv in the output folder, which is created if missing. Continue For
                    ' then moves on to the next frame, so the page is not written to either CSV,
                    ' does not reach the grids and does not advance page_count.
                    If syusei = 5 Then
                        err_log_flg = True
                        ListBox3.Items.Add(infilename)
                        LinkLabel8.Visible = True
                        LinkLabel8.Enabled = True
                        LinkLabel21.Visible = True
                        LinkLabel21.Enabled = True
                        ' The question about the sheet type is shown unless RadioButton17 is
                        ' checked.
                        If RadioButton17.Checked = False Then
                            MsgBox("用紙の情報が正しく得られません。" + vbCrLf + "マークシートタイプは" + ComboBox3.Items(ComboBox3.SelectedIndex) + " ですか?")
                        End If

                        If Microsoft.VisualBasic.Right(RTrim(LTrim(TextBox10.Text)), 1) = "\" Then
                            err_fname = TextBox10.Text + "err_log.csv"
                        Else
                            err_fname = TextBox10.Text + "\err_log.csv"
                        End If
                        err_log_flg = True
                        If Dir(TextBox10.Text, vbDirectory) = "" Then
                            MkDir(TextBox10.Text)
                        End If
                        FileOpen(2, err_fname, OpenMode.Append)
                        PrintLine(2, infilename + " が読み取れません")
                        FileClose(2)
                        Continue For
                    End If

                    syusei = syusei + 1
                Loop

                '
                If Me.RadioButton1.Checked = False Then
                    ' The threshold is one degree in radians, about 0.01745, and smaller tilts are
                    ' left alone. After a correction the corners are measured again because the
                    ' layout math below uses them. When RadioButton1 is checked, no correction is
                    ' made.
                    If Math.Abs(angle) >= 1 * (3.141592 / 180) Then
                        correct_arg(angle, Me.RadioButton12.Checked)
                        pctSource.Refresh()
                        get_angle(True)
                    End If
                End If


                ' Cell width and height in pixels are the distance between two measured corners
                ' divided by the number of cells; corners 1000 pixels apart over 25 cells give 40.
                hyousu_yoko = (corner_x(4) - corner_x(1)) / hyou_yoko_su
                hyousu_tate = (corner_y(2) - corner_y(1)) / hyou_tate_su
                ' The mark font is scaled so its line height is about 1.3 cell heights. With a
                ' 50-point font whose Height were 67 pixels and 40-pixel cells, 1.3 × 50 × 40 / 67
                ' ≈ 38.8, rounded to 39 points. The total font is then Int(1.6 × 39) = 62 points
                ' and the large font 1.5 × 62 = 93 points.
                grade_font_size = Int(1.3 * esan_font.Size * hyousu_tate / esan_font.Height + 0.5)
                esan_font.Dispose()
                esan_font = New Font("ＭＳ ゴシック", grade_font_size, FontStyle.Bold)
                grade_font_size = Int(1.6 * grade_font_size)
                small_font.Dispose()
                small_font = New Font("ＭＳ ゴシック", grade_font_size, FontStyle.Bold)
                large_font.Dispose()
                grade_font_size = 1.5 * grade_font_size
                large_font = New Font("ＭＳ ゴシック", grade_font_size, FontStyle.Bold)
                answer = ""


                ' The bitmap shown so far (the one bmp was measured on) is replaced by its copy.
                G1.Dispose()
                bmp = New Bitmap(pctSource.Image)
                pctSource.Image.Dispose()
                ' From here G1 draws on the same bitmap that pctSource displays, so the marks
                ' below appear both on screen and in the saved JPEG.
                pctSource.Image = bmp
                flg = True
                '
                ' 使用するイメージが保持されるGraphicsオブジェクトを作成する
                G1 = Graphics.FromImage(bmp)

                ' kekka_su counts graded pages across runs and sets the grid row count when the
                ' grids are first set up.
                kekka_su = kekka_su + 1

                ERROOO = 7
                ' In groupe(jj, 3), a code of 0 or less is not graded, and below 10000 means plain
                ' points with every row required to match. 10000 to 19999 means two answers in
                ' either order with partial credit, and 20000 to 21999 means two answers in either
                ' order, all or nothing. 22000 to 23999 means three answers with one circle per
                ' matched value, and 24000 and up means three answers, all or nothing.
                For jj = 1 To groupe_count
                    ERROOO = 9000 + jj
                    ProgressBar1.Value = jj
                    ' Ungraded groups leave empty cells in both rows.
                    If groupe(jj, 3) <= 0 Then
                        answer = ""
                        raw_answer = ""
                        GoTo 飛んでけ
                    End If

                    raw_answer = ""
                    answer = ""
                    For kk = groupe(jj, 1) To groupe(jj, 2)
                        ' A key row whose Val is 0, for instance all zeros, is not read from the
                        ' sheet; the key itself is used, so that row always matches.
                        If Val(ListBox1.Items(kk - 1)) = 0 Then
                            y1 = ListBox1.Items(kk - 1)
                        Else
                            ' RadioButton13 chooses the reading mode passed to chk_gyou here; the
                            ' multi-answer checks below read with False.
                            bibmf = RadioButton13.Checked
                            y1 = chk_gyou(kk, bibmf)
                        End If


                        ' With RadioButton19 checked, the row loop stops at the first wrong row,
                        ' so raw_answer holds only the rows up to that one. Otherwise every row is
                        ' read, and one wrong row keeps the group at a cross. In both modes a
                        ' plain group is correct only when all its rows match the key.
                        If RadioButton19.Checked = True Then

                            If ListBox1.Items(kk - 1) = y1 Then
                                answer = "○"
                            Else
                                answer = "×"
                            End If
                            mark_chars = ""
                            ' The labels for this group's mark positions come from the header row
                            ' of DataGridView2 when that column exists. An empty label string
                            ' falls back to "123456789ABCDEFGHIJK", and a shorter one is padded
                            ' with spaces to 20 characters.
                            If jj < (Form5.DataGridView2.ColumnCount - 1) Then
                                mark_chars = Form5.DataGridView2.Item(jj + 1, 0).Value
                                mark_chars = RTrim(LTrim(mark_chars))
                            End If
                            If Len(mark_chars) < 20 Then
                                If Len(mark_chars) = 0 Then
                                    mark_chars = "123456789ABCDEFGHIJK"
                                Else
                                    mark_chars = mark_chars + "                   "
                                    mark_chars = mark_chars.Substring(0, 20)
                                End If
                            End If


                            ' The group's first row sets raw_answer; later rows are appended after
                            ' a "･" only when their key row contains a "1".
                            If kk > groupe(jj, 1) Then
                                If InStr(ListBox1.Items(kk - 1), "1") > 0 Then
                                    raw_answer = raw_answer + "･" + dmcnv(y1, mark_chars)
                                End If
                            Else
                                raw_answer = dmcnv(y1, mark_chars)
                            End If

                            If answer = "×" Then
                                Exit For
                            End If

                        Else
                            '
                            If ListBox1.Items(kk - 1) = y1 And answer <> "×" Then
                                answer = "○"
                            Else
                                answer = "×"
                            End If
                            mark_chars = ""
                            If jj < (Form5.DataGridView2.ColumnCount - 1) Then
                                mark_chars = Form5.DataGridView2.Item(jj + 1, 0).Value
                                mark_chars = RTrim(LTrim(mark_chars))
                            End If
                            If Len(mark_chars) < 20 Then
                                If Len(mark_chars) = 0 Then
                                    mark_chars = "123456789ABCDEFGHIJK"
                                Else
                                    mark_chars = mark_chars + "                   "
                                    mark_chars = mark_chars.Substring(0, 20)
                                End If
                            End If



                            If kk > groupe(jj, 1) Then
                                If InStr(ListBox1.Items(kk - 1), "1") > 0 Then
                                    raw_answer = raw_answer + "･" + dmcnv(y1, mark_chars)
                                End If
                            Else
                                raw_answer = dmcnv(y1, mark_chars)
                            End If
                        End If

                    Next kk

                    ' Multi-answer groups are judged again as a whole, overwriting the row-by-row
                    ' result above.
                    If groupe(jj, 3) >= 10000 Then

                        If groupe(jj, 3) < 20000 Then

                            ' Both rows matching the key in either order give "○○", and any read
                            ' value matching either key row gives "○"; otherwise the result is
                            ' "×". For example, key rows A and B read as B and C give one circle
                            ' because B matches.
                            kk = groupe(jj, 1)
                            y1 = chk_gyou(kk, False)
                            y2 = chk_gyou(groupe(jj, 2), False)

                            If ListBox1.Items(kk - 1) = y1 And ListBox1.Items(groupe(jj, 2) - 1) = y2 Or _
                                    ListBox1.Items(kk - 1) = y2 And ListBox1.Items(groupe(jj, 2) - 1) = y1 Then
                                answer = "○○"
                            ElseIf (ListBox1.Items(kk - 1) = y1 Or ListBox1.Items(kk - 1) = y2) Or _
                                    (ListBox1.Items(groupe(jj, 2) - 1) = y2 Or ListBox1.Items(groupe(jj, 2) - 1) = y1) Then
                                answer = "○"
                            Else
                                answer = "×"
                            End If
                        Else
                            '
                            If groupe(jj, 3) >= 22000 Then

                                ' When the first and last rows lie in the same block of
                                ' hyou_tate_su − 3 rows, the three rows are taken as consecutive
                                ' from the first. With 25 rows per block, rows 24 and 26 fall in
                                ' blocks Int(23 / 25) = 0 and Int(25 / 25) = 1, so they take the
                                ' other branch.
                                If Int((groupe(jj, 1) - 1) / (hyou_tate_su - 3)) = Int((groupe(jj, 2) - 1) / (hyou_tate_su - 3)) Then
                                    For m = 0 To 2
                                        naname(m) = Val(ListBox1.Items(groupe(jj, 1) + m - 1))
                                        settigi(m) = Val(chk_gyou(groupe(jj, 1) + m, False))

                                    Next m
                                Else
                                    ' Across a block boundary, the first and last rows are used.
                                    ' The middle row is the row after the first, unless that row's
                                    ' key Val is 0, in which case the row before the last is used.
                                    naname(0) = Val(ListBox1.Items(groupe(jj, 1) - 1))
                                    settigi(0) = Val(chk_gyou(groupe(jj, 1), False))
                                    m2 = 1
                                    If Val(ListBox1.Items(groupe(jj, 1))) = 0 Then
                                        naname(1) = Val(ListBox1.Items(groupe(jj, 2) - 2))
                                        settigi(1) = Val(chk_gyou(groupe(jj, 2) - 1, False))

                                    Else
                                        naname(1) = Val(ListBox1.Items(groupe(jj, 1)))
                                        settigi(1) = Val(chk_gyou(groupe(jj, 1) + 1, False))

                                    End If
                                    naname(2) = Val(ListBox1.Items(groupe(jj, 2) - 1))
                                    settigi(2) = Val(chk_gyou(groupe(jj, 2), False))

                                End If
                                ' Both triples are sorted into descending order by pairwise swaps.
                                For m = 0 To 1
                                    For m2 = m + 1 To 2
                                        If naname(m) < naname(m2) Then
                                            naname2 = naname(m2)
                                            naname(m2) = naname(m)
                                            naname(m) = naname2
                                        End If
                                        If settigi(m) < settigi(m2) Then
                                            naname2 = settigi(m2)
                                            settigi(m2) = settigi(m)
                                            settigi(m) = naname2
                                        End If
                                    Next m2
                                Next m
                                ' Each key value consumes at most one equal read value, which is
                                ' then set to −999, so duplicates count once each. Key 100, 100, 1
                                ' against reads 100, 10, 1 gives m2 = 2.
                                m2 = 0
                                For m = 0 To 2
                                    naname2 = 0
                                    Do
                                        If naname(m) = settigi(CInt(naname2)) Then
                                            settigi(CInt(naname2)) = -999
                                            m2 = m2 + 1
                                            Exit Do
                                        End If
                                        naname2 = naname2 + 1
                                    Loop While naname2 <= 2
                                Next m
                                ' Below 24000, each matched value earns one circle; from 24000,
                                ' only three matches earn a single circle.
                                If groupe(jj, 3) < 24000 Then
                                    If m2 = 3 Then answer = "○○○"
                                    If m2 = 2 Then answer = "○○"
                                    If m2 = 1 Then answer = "○"
                                    If m2 = 0 Then answer = "×"
                                Else
                                    If m2 = 3 Then
                                        answer = "○"
                                    Else
                                        answer = "×"
                                    End If
                                End If

                            Else

                                ' For codes from 20000 to 21999, both answers must match, in
                                ' either order, for one circle.
                                kk = groupe(jj, 1)
                                kk2 = groupe(jj, 2)
                                y1 = chk_gyou(kk, False)
                                y2 = chk_gyou(kk2, False)

                                If ListBox1.Items(kk - 1) = y1 And ListBox1.Items(kk2 - 1) = y2 Or _
                                        ListBox1.Items(kk - 1) = y2 And ListBox1.Items(kk2 - 1) = y1 Then
                                    answer = "○"
                                Else
                                    answer = "×"
                                End If
                            End If
                        End If
                    End If
飛んでけ:
                    ' Results are stored at jj + 1, leaving index 1 for the ID. After the loop jj
                    ' equals groupe_count + 1, so the file name lands at groupe_count + 3, the
                    ' column later headed as the file name.
                    kaito_sc(jj + 1) = answer
                    kaito_raw(jj + 1) = raw_answer
                    Application.DoEvents()
                Next jj
                kaito_sc(jj + 2) = infilename
                kaito_raw(jj + 2) = infilename
                '

                ProgressBar1.Value = ProgressBar1.Maximum

                sss = 0
                hhh = 0
                group_points = 0

                ' In the scoring pass, the points code is reduced to points per circle and PP1,
                ' the number of circles possible. hhh gets the maximum and sss the points earned.
                For jj = 1 To groupe_count
                    ERROOO = 20000 + jj

                    PP1 = 1
                    group_points = groupe(jj, 3)
                    If group_points <= 0 Then Continue For
                    ' Code 10003 gives 3 points with PP1 = 2, adding 6 to the maximum; "○○" then
                    ' earns 6 and "○" earns 3. Code 22002 gives 2 points with PP1 = 3. The 20000
                    ' and 24000 ranges keep PP1 = 1.
                    If group_points >= 10000 Then
                        If group_points >= 24000 Then
                            group_points = group_points - 24000
                        ElseIf group_points >= 22000 Then
                            group_points = group_points - 22000
                            PP1 = 3
                        Else
                            If group_points >= 20000 Then
                                group_points = group_points - 20000

                            Else
                                group_points = group_points - 10000
                                PP1 = 2
                            End If
                        End If
                    End If
                    hhh = hhh + group_points * PP1
                    kk = groupe(jj, 1)
                    ' A key row maps to a column block and a sheet row. With hyou_tate_su 28 there
                    ' are 25 rows per block, so row 30 gives block Int(29 / 25) = 1 and sheet row
                    ' 30 − 25 + 2 = 7, and block number 2 is passed to border_x.
                    MM1 = Int((kk - 1) / (hyou_tate_su - 3))
                    kk2 = kk - (hyou_tate_su - 3) * MM1 + 2
                    MM1 = MM1 + 1
                    MM1 = border_x(MM1, 1)


                    xs = MM1 - 1
                    Call get_zahyou(xs, kk2)
                    ' The mark is shifted 0.4 cell left and 0.1 cell up from the position
                    ' get_zahyou returns.
                    x_zahyou = x_zahyou - hyousu_yoko * 0.4
                    y_zahyou = y_zahyou - hyousu_tate * 0.1
                    answer = RTrim(LTrim(kaito_sc(jj + 1)))
                    ' Marks are drawn only when RadioButton6 is checked, but points are added
                    ' either way. The last branch covers "○○○", stacking three circles one cell
                    ' apart and adding three times the points.
                    If answer = "○" Then
                        sss = sss + group_points
                        If RadioButton6.Checked Then
                            G1.DrawString(answer, esan_font, Brushes.Red, x_zahyou, y_zahyou)
                        End If
                    ElseIf answer = "×" Then
                        If RadioButton6.Checked Then
                            G1.DrawString(answer, esan_font, Brushes.Red, x_zahyou, y_zahyou)
                        End If
                    ElseIf answer = "○○" Then
                        If RadioButton6.Checked Then
                            G1.DrawString("○", esan_font, Brushes.Red, x_zahyou, y_zahyou)
                            G1.DrawString("○", esan_font, Brushes.Red, x_zahyou, y_zahyou + hyousu_tate)
                        End If
                        sss = sss + group_points * 2
                    Else
                        If RadioButton6.Checked Then
                            G1.DrawString("○", esan_font, Brushes.Red, x_zahyou, y_zahyou)
                            G1.DrawString("○", esan_font, Brushes.Red, x_zahyou, y_zahyou + hyousu_tate)
                            G1.DrawString("○", esan_font, Brushes.Red, x_zahyou, y_zahyou + hyousu_tate + hyousu_tate)
                        End If
                        sss = sss + group_points * 3
                    End If

                    ' Multi-answer groups get a blue sign left of their rows, sized to span three
                    ' cells for three-answer groups and two otherwise. The sign uses a temporary
                    ' font that is disposed right after drawing.
                    If groupe(jj, 3) >= 10000 Then
                        large_font.Dispose()
                        If groupe(jj, 3) >= 22000 Then
                            grade_font_size = Int(3 * esan_font.Size * hyousu_tate / esan_font.Height + 0.5)
                            xx = x_zahyou - 2.5 * hyousu_yoko
                            large_font = New Font("ＭＳ ゴシック", grade_font_size, FontStyle.Bold)
                        Else

                            grade_font_size = Int(2 * esan_font.Size * hyousu_tate / esan_font.Height + 0.5)
                            xx = x_zahyou - 1.7 * hyousu_yoko

                            large_font = New Font("ＭＳ ゴシック", grade_font_size, FontStyle.Bold)
                        End If
                        If groupe(jj, 3) >= 2500 Then
                            G1.DrawString("↓", large_font, Brushes.Blue, xx, y_zahyou + 1)
                        Else
                            G1.DrawString("{", small_font, Brushes.Blue, xx, y_zahyou + 1)
                        End If
                        large_font.Dispose()
                    End If
                    '


                    '-------------------------------------------------
                    If draw_analysis = True Then
                        ' The bar's left end and vertical position come from the row after the
                        ' group's last row, computed within the last row's block. Its right end
                        ' comes from border_x(…, 2) for the last row.
                        kk = groupe(jj, 2) + 1
                        MM1 = Int((kk - 2) / (hyou_tate_su - 3))
                        kk2 = kk - (hyou_tate_su - 3) * MM1 + 2
                        MM1 = MM1 + 1
                        MM1 = border_x(MM1, 1)


                        xs = MM1 - 1
                        Call get_zahyou(xs, kk2)
                        start_x = x_zahyou + hyousu_yoko * 0.2
                        start_y = y_zahyou
                        kk = groupe(jj, 2)
                        MM1 = Int((kk - 1) / (hyou_tate_su - 3))
                        kk2 = kk - (hyou_tate_su - 3) * MM1 + 2
                        MM1 = MM1 + 1
                        MM1 = border_x(MM1, 2)
                        xs = MM1
                        Call get_zahyou(xs, kk2)
                        ' The bar is drawn as one-pixel lines from -sen_han to +sen_han, so it
                        ' is 2 × sen_han + 1 pixels thick. It stops at 90% of the way to the
                        ' right border.
                        yy = start_x + (x_zahyou - start_x) * 0.9
                        sen_han = Int(hyousu_tate / 12)
                        For dy = -sen_han To sen_han
                            ny = start_y + dy
                            G1.DrawLine(Pens.Blue, start_x, ny, yy, ny)
                        Next dy
                    End If
                Next jj
                ' The total is printed near the top left, as earned/maximum. Str puts a leading
                ' space before positive numbers, so 7 of 10 reads " 7/10".
                x_zahyou = 2 * esan_font.Height
                y_zahyou = esan_font.Height / 2
                y1 = Str(sss) + "/" + RTrim(LTrim(Str(hhh)))

                kaito_sc(groupe_count + 4) = Str(sss)
                ' get_id supplies the ID placed in column 1 of both rows.
                kaito_sc(1) = get_id()
                kaito_raw(1) = kaito_sc(1)

                kaito_sc(0) = ""
                kaito_raw(0) = ""

                ' File number 1 is closed first so the append below always opens a free handle.
                FileClose(1)

                Dim texx As String
                texx = TextBox10.Text
                If Dir(texx, vbDirectory) = "" Then
                    MkDir(texx)
                End If
                FileOpen(1, result_csv, OpenMode.Append)

                ' page_count counts the pages written so far in this run, over all files. The points
                ' header row is written only before the first of them.
                If page_count = 0 Then
                    ' The header row holds the raw points codes, not the decoded points.
                    Print(1, " ,配点→,")
                    For j = 1 To groupe_count
                        Print(1, Str(groupe(j, 3)) + ",")
                    Next j
                    Print(1, vbCrLf)
                End If

                ' Each line holds the page number, the ID, the group results, an empty cell, the
                ' file name and then the score.
                Print(1, Str(page_count + 1) + ",")
                '
                For j = 1 To groupe_count + 3
                    Print(1, kaito_sc(j) + ",")
                Next j
                PrintLine(1, Str(sss))
                '
                FileClose(1)

                FileClose(2)
                ' The analysis CSV gets the same layout with labels instead of judgements, but
                ' with no header, no page number and no score.
                FileOpen(2, x_savefname, OpenMode.Append)

                For j = 1 To groupe_count + 3
                    Print(2, kaito_raw(j) + ",")
                Next j
                PrintLine(2, "")

                FileClose(2)

                ' With draw_analysis, the total is drawn, and each "1" in each key row that is not
                ' hidden is marked on its cell through mark_cell. jj is 0-based here, so + 3 gives
                ' the same sheet row as + 2 does for 1-based rows.
                If draw_analysis = True Then
                    G1.DrawString(y1, small_font, Brushes.Red, x_zahyou, y_zahyou)

                    For jj = 0 To ListBox1.Items.Count - 1
                        y1 = ListBox1.Items(jj)
                        If y1 = "[終端]" Then Exit For
                        If sum_hidden(jj + 1) = False Then
                            For kk = 1 To Len(y1)
                                If Val(Mid(y1, kk, 1)) = 1 Then
                                    MM1 = Int(jj / (hyou_tate_su - 3))
                                    kk2 = jj - (hyou_tate_su - 3) * MM1 + 3
                                    MM1 = MM1 + 1
                                    MM1 = border_x(MM1, 1) + kk - 1
                                    mark_cell(MM1, kk2)
                                End If
                            Next kk
                        End If

                    Next jj
                End If

                '-----------------
                If groupe_cng = False And grid_flg = False Then
                    Form5.DataGridView1.ColumnCount = groupe_count + 5
                    Form5.DataGridView1.RowCount = kekka_su
                    Form5.DataGridView2.ColumnCount = groupe_count + 5
                    Form5.DataGridView2.RowCount = kekka_su
                    For jj = 1 To groupe_count
                        answer = RTrim(LTrim(Str(groupe(jj, 3))))
                        group_points = groupe(jj, 3)
                        ' For display, codes from 20000 keep only their last three digits, so
                        ' 22002 shows 2, while codes from 10000 show twice the points, so 10003
                        ' shows 6.
                        If group_points >= 10000 Then
                            If group_points >= 20000 Then
                                answer = Str(group_points - 1000 * Int(group_points / 1000))
                            Else
                                answer = RTrim(LTrim(Str(2 * (group_points - 10000))))
                            End If
                        End If
                        bepyo_kaito(jj + 1) = answer
                    Next jj
                    bepyo_kaito(1) = "配点→"
                    bepyo_kaito(0) = ""

                    For j = 1 To groupe_count
                        Form5.DataGridView1.Columns(j + 1).HeaderText = RTrim(LTrim(Str(j)))
                        Form5.DataGridView2.Columns(j + 1).HeaderText = RTrim(LTrim(Str(j)))
                    Next j


                    Form5.DataGridView1.Rows.Add(bepyo_kaito)
                    Form5.DataGridView1.Columns(groupe_count + 3).HeaderText = "ファイル名"
                    Form5.DataGridView1.Columns(groupe_count + 4).HeaderText = "得点"

                    bepyo_kaito(1) = "ID"
                    bepyo_kaito(0) = ""

                    For j = 1 To groupe_count
                        bepyo_kaito(j + 1) = mark_moji.Substring(0, Len(ListBox1.Items(groupe(j, 1) - 1)))
                    Next j
                    Form5.DataGridView2.Rows.Add(bepyo_kaito)
                    Form5.DataGridView2.Columns(groupe_count + 3).HeaderText = "ファイル名"
                    Form5.DataGridView2.Columns(groupe_count + 4).HeaderText = "得点"
                    grid_flg = True
                    groupe_cng = False
                End If

                kk = Form5.DataGridView1.ColumnCount
                ' When the groups have changed, both grids get a separator row of "/", a header
                ' row of group numbers and a row of the new points before any new results.
                If groupe_cng = True Then
                    If kk < groupe_count + 5 Then
                        Form5.DataGridView1.ColumnCount = groupe_count + 5
                        Form5.DataGridView2.ColumnCount = groupe_count + 5
                    End If
                    '
                    For j = 0 To groupe_count + 4
                        bepyo_kaito(j) = "/"
                    Next
                    '
                    Form5.DataGridView1.Rows.Add(bepyo_kaito)

                    Form5.DataGridView2.Rows.Add(bepyo_kaito)
                    For j = 1 To groupe_count
                        bepyo_kaito(j + 1) = RTrim(LTrim(Str(j)))
                    Next j

                    bepyo_kaito(groupe_count + 3) = "ファイル名"
                    bepyo_kaito(groupe_count + 4) = "得点"

                    bepyo_kaito(1) = "(配点変更)"
                    bepyo_kaito(0) = ""
                    Form5.DataGridView1.Rows.Add(bepyo_kaito)
                    Form5.DataGridView2.Rows.Add(bepyo_kaito)

                    Form5.DataGridView2.CurrentCell = Form5.DataGridView2.Item(0, 0)
                    Form5.DataGridView2.CurrentCell.Style.BackColor = Color.Red

                    '
                    For j = 1 To groupe_count
                        answer = RTrim(LTrim(Str(groupe(j, 3))))
                        group_points = groupe(j, 3)
                        If group_points >= 10000 Then
                            If group_points >= 20000 Then
                                answer = group_points - 1000 * Int(group_points / 1000)
                            Else
                                answer = RTrim(LTrim(Str(2 * (group_points - 10000))))
                            End If
                        End If
                        bepyo_kaito(j + 1) = answer
                    Next j

                    bepyo_kaito(groupe_count + 3) = ""
                    bepyo_kaito(groupe_count + 4) = ""

                    Form5.DataGridView1.Rows.Add(bepyo_kaito)
                    Form5.DataGridView2.Rows.Add(bepyo_kaito)
                End If
                ' The change flag is cleared so these header rows are not repeated for later
                ' pages.
                groupe_cng = False

                ' The row number is the grid's row count minus one, taken just before the row is
                ' added.
                kaito_sc(0) = Form5.DataGridView1.RowCount - 1

                Form5.DataGridView1.Rows.Add(kaito_sc)

                kaito_raw(0) = Form5.DataGridView2.RowCount - 1

                Form5.DataGridView2.Rows.Add(kaito_raw)

                grid_flg = True
                pctSource.Image = bmp
                pctSource.Refresh()

                ' With RadioButton18 checked, the marked page is saved as a JPEG named after the
                ' input file. The path up to the last "\" or ":" and the extension from the last
                ' "." are cut, a bracketed frame number is added for multi-frame files, and
                ' "a_result_of_" is prefixed. For example, frame 1 of a multi-frame scan.tif
                ' becomes a_result_of_scan(1).jpg, with "N_" prefixed if that name exists.
                If RadioButton18.Checked Then

                    answer = infilename
                    mm = Len(answer)
                    For jj = mm To 1 Step -1
                        If Mid(answer, jj, 1) = "\" Or Mid(answer, jj, 1) = ":" Then
                            answer = Microsoft.VisualBasic.Right(answer, mm - jj)
                            Exit For
                        End If
                    Next jj
                    mm = Len(answer)
                    For jj = mm To 1 Step -1
                        If Mid(answer, jj, 1) = "." Then
                            answer = Microsoft.VisualBasic.Left(answer, jj - 1)
                            Exit For
                        End If
                    Next jj
                    If frameCount > 1 Then

                        answer = answer + "(" + RTrim(LTrim(Str(frcntr))) + ")"
                    End If
                    '
                    ret = "a_result_of_" + answer + ".jpg"
                    '
                    Do
                        If Microsoft.VisualBasic.Right(RTrim(LTrim(TextBox10.Text)), 1) = "\" Then
                            jpg_fname = TextBox10.Text + ret
                        Else
                            jpg_fname = TextBox10.Text + "\" + ret
                        End If
                        If Dir(jpg_fname) = ret Then
                            ret = "N_" + ret
                        Else
                            Exit Do
                        End If
                    Loop

                    pctSource.Image.Save(jpg_fname, System.Drawing.Imaging.ImageFormat.Jpeg)

                End If
                ' page_count counts only the pages that got this far.
                page_count = page_count + 1
            Next frcntr
            ' A page that get_angle could not measure may still be shown from the file.
            If pctSource.Image IsNot rimage Then rimage.Dispose()
        Next ipic
        Label28.Visible = True
        Me.Cursor = Cursors.Default
        Label28.Visible = False
        ' RadioButton11 selects the survey wording for the final message and, after the form is
        ' restored, shows Panel7.
        If RadioButton11.Checked = True Then
            answer = "指定したアンケート集計が終了しました。"
            answer = answer + vbCrLf + vbCrLf + "採点/分析結果は、" + result_csv + " および " + x_savefname + " に保存されました."
            If err_log_flg = True Then
                answer = answer + vbCrLf + vbCrLf + " ※※読み取れない用紙がありました。ファイル名を err_log.csv に記録しました。"
            End If
            MsgBox(answer, MsgBoxStyle.OkOnly, "集計終了")
        Else
            answer = "指定した答案の採点が終了しました。"
            answer = answer + vbCrLf + vbCrLf + "採点/分析結果は、" + result_csv + " および " + x_savefname + " に保存されました."
            If err_log_flg = True Then
                answer = answer + vbCrLf + vbCrLf + " ※※読み取れない用紙がありました。ファイル名を err_log.csv に記録しました。"
            End If
            Label28.Visible = False
            MsgBox(answer, MsgBoxStyle.OkOnly, "採点終了")
        End If
終了の合図:
        ' This exit is shared by the normal end and the error handler. The form is re-enabled, and
        ' the mark-drawing choice saved at the start is restored.
        Me.Cursor = Cursors.Default
        Me.Text = tit
        disp_seikai_set(False)
        Me.Enabled = True
        '
        gara_r.Dispose()
        esan_font.Dispose()
        small_font.Dispose()
        G1 = Graphics.FromImage(bmp)
        G1.Dispose()
        RadioButton5.Checked = rb5_moto
        RadioButton6.Checked = Not rb5_moto

        If Me.RadioButton11.Checked = True Then
            Me.Panel7.Visible = True
        End If

        '
        Exit Sub
        '
EEON:
        ' FileClose with no argument closes every open file number, so neither CSV stays open
        ' after a failure. Stages 5 and 6 cover loading and straightening images; any other stage
        ' is reported by its ERROOO number.
        FileClose()
        If ERROOO = 5 Or ERROOO = 6 Then
            MsgBox("画像ファイルが大きすぎるなどの問題で読み取ることができませんでした。")
        Else
            MsgBox(Str(ERROOO) + "....でエラーです(中断します）")
        End If

        On Error GoTo 0
        ' Resuming at the label restores the form, cursor, fonts and radio buttons even after
        ' an error.
        Resume 終了の合図
    End Sub

End Class
