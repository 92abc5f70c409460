' Loads a saved answer-key definition (.mrkn) and a scanned sheet image, draws the key onto the
' image and saves the result as a JPEG. read_seikai_data_file parses the text file into border_x,
' ListBox1/ListBox2 and groupe, then calls draw_seikai_img9, which paints the sheet's black guide
' cells with paint_black_1_cell and overlays the row strings from ListBox1. load_seikai puts an
' image into pctSource and bmp, then hands off to read_seikai. read_seikai rotates bmp by 270
' degrees until seichi_flg is set after a get_angle_new call, corrects skew and marks the four
' corners. get_zahyou maps a grid cell to pixel coordinates and refuses to run until get_angle_flg
' is True; chk_cell_point tests one pixel of bmp against def_black.
Imports System.IO

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Skew in radians, read in read_seikai; only values beyond one degree trigger correct_arg.
    ''' </summary>
    Dim angle As Double
    ''' <summary>
    ''' Digit count read from the key file, kept within 4..15 (default 5); draw_seikai_img9 paints
    ''' column id_keta+1 of the last row black.
    ''' </summary>
    Dim id_keta As Integer
    Dim const_borderflg As Boolean
    ''' <summary>
    ''' Working bitmap, normally the same object as pctSource.Image; code that replaces the image
    ''' disposes bmp only when it is not the displayed image.
    ''' </summary>
    Dim bmp As Bitmap
    ''' <summary>
    ''' Outputs of get_zahyou; both are set to 0 when it is called too early.
    ''' </summary>
    Dim x_zahyou As Double
    Dim y_zahyou As Double
    ''' <summary>
    ''' Per-cell step vectors fixed by set_const_border for each sheet type; with all four types uy
    ''' and vx are 0.
    ''' </summary>
    Public ux, vx, uy, vy As Double
    Dim get_angle_flg As Boolean

    ''' <summary>
    ''' Set to "/////" while a key file is being chosen, then to the path of the saved JPEG.
    ''' </summary>
    Public parameter As String 'パラメーター
    ''' <summary>
    ''' Reference colour that chk_cell_point compares a pixel against, channel by channel, when
    ''' kinji_flg is set.
    ''' </summary>
    Dim col_r2 As Integer
    Dim col_g2 As Integer
    Dim col_b2 As Integer
    ''' <summary>
    ''' Set by read_seikai when get_angle_new returns a negative result.
    ''' </summary>
    Dim err_log_flg As Boolean
    ''' <summary>
    ''' Ends read_seikai's rotation loop once it is True.
    ''' </summary>
    Dim seichi_flg As Boolean
    ''' <summary>
    ''' Base x position for each grid column, indexed by column number in get_zahyou.
    ''' </summary>
    Dim pos_x() As Double

    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel13 As System.Windows.Forms.LinkLabel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel

    Private Sub read_seikai_data_file()
        Dim fnam_org As String
        Dim cur_path_org, ff, ftyp_org As String
        Dim i, j, k, l, ii, jj As Integer
        Dim ret_val As DialogResult

        ' The dialog's name, filter and folder are saved so they can be restored once the key file
        ' has been read.
        fnam_org = dlgOpen.FileName
        ftyp_org = dlgOpen.Filter
        cur_path_org = dlgOpen.InitialDirectory
        dlgOpen.FileName = "*.mrkn"
        dlgOpen.Filter = "正解情報(*.mrkn)|*.mrkn"

        ' The folder comes from another form's text box, so failures in assigning it are ignored
        ' and do not stop the load.
        On Error Resume Next
        dlgOpen.InitialDirectory = RTrim(LTrim(Form3.TextBox2.Text))
        ' From here on any read error jumps to L0, which closes file 1 and reports the failure.
        On Error GoTo L0
        parameter = "/////"

        ret_val = dlgOpen.ShowDialog
        If ret_val = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        LinkLabel7.LinkColor = LinkLabel7.VisitedLinkColor
        ff = dlgOpen.FileName

        ' Closing channel 1 first means a handle left open by an earlier read cannot make FileOpen
        ' fail.
        FileClose(1)
        FileOpen(1, ff, OpenMode.Input)
        Dim x As String = ""
        Input(1, x)
        ' A leading ★ or an out-of-range value falls back to 5; for example "7" gives 7 and "20"
        ' gives 5.
        If Strings.Left(x, 1) = "★" Then
            id_keta = 5
        Else
            id_keta = Val(x)
            If id_keta < 4 Or id_keta > 15 Then
                id_keta = 5
            End If
        End If
        Input(1, border_count)
        ' More than 11 borders or a negative count aborts the load. Each border then supplies two
        ' column numbers, stored in border_x(i, 1) and border_x(i, 2).
        If border_count < 0 Or border_count > 11 Then
            MsgBox("ファイルに誤りがあります。続行できません。")
            GoTo L0
        End If
        For i = 1 To border_count
            For j = 1 To 2
                Input(1, border_x(i, j))
            Next
        Next
        ' 設問ID読み込み
        Input(1, l)
        ' l row strings follow; each goes into both list boxes, and the drawing code treats every
        ' "1" character as a filled cell.
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        For i = 1 To l
            Input(1, x)
            ListBox1.Items.Add(x)
            ListBox2.Items.Add(x)
        Next

        ' 問題ID読み込み
        Input(1, groupe_count)
        ' Group records come as triples. Only those whose third value is positive are kept, packed
        ' from index 1, and groupe_count shrinks to the kept count: (1,3,2),(4,5,0),(6,8,1) leave
        ' two rows, (1,3,2) and (6,8,1).
        k = 0
        For j = 1 To groupe_count
            Input(1, ii)
            Input(1, jj)
            Input(1, i)
            If i > 0 Then
                k = k + 1
                groupe(k, 1) = ii
                groupe(k, 2) = jj
                groupe(k, 3) = i
            End If
        Next

        groupe_count = k
        ' The colour defaults to white. An optional trailing "hsv" tag is followed by R, G and B
        ' values, which rgb2hsv turns into color_h/s/v; a file that ends after the groups keeps
        ' white.
        color_h = 255
        color_s = 255
        color_v = 255
        col_r = 255
        col_g = 255
        col_b = 255
        x = ""
        If Not EOF(1) Then Input(1, x)
        If x = "hsv" Then
            Input(1, x)
            col_r = Val(x)
            Input(1, x)
            col_g = Val(x)
            Input(1, x)
            col_b = Val(x)
            rgb2hsv()
        End If

        FileClose(1)

        LinkLabel5.LinkVisited = True
        dlgOpen.FileName = fnam_org
        dlgOpen.Filter = ftyp_org
        dlgOpen.InitialDirectory = cur_path_org
        ' draw_seikai_img9 depends on border_x, id_keta and ListBox1 having been filled above.
        const_borderflg = True
        draw_seikai_img9(ff)
        LinkLabel9.LinkVisited = True
        LinkLabel9.Enabled = True
        LinkLabel3.LinkVisited = True

        LinkLabel13.LinkVisited = True : LinkLabel13.Enabled = True

        LinkLabel11.Enabled = True
        LinkLabel14.Enabled = True
        LinkLabel5.Enabled = True
        LinkLabel10.Enabled = True
        set_seikai_id()
        ' With read_end True, a later read_seikai asks for confirmation before reloading.
        read_end = True
        Exit Sub
L0:
        FileClose(1)
        MsgBox("ファイルが読めませんでした")

        On Error GoTo 0
        Exit Sub

    End Sub


    ''' <summary>
    ''' If the chosen file is the one already named by fnam, the current pctSource image is reused;
    ''' otherwise the file is loaded, converted with index_to_bmp, shrunk and mirrored in
    ''' PictureBox2. bmp then takes over pctSource.Image.
    ''' </summary>
    Private Sub load_seikai()
        Dim ret_val As DialogResult

        dlgOpen.Multiselect = False
        ret_val = dlgOpen.ShowDialog
        ' These are reset before the cancel check, so cancelling still leaves seikaifilenam empty
        ' and the angle and label flags cleared.
        seikaifilenam = ""
        get_angle_flg = False
        draw_lbl_flg = False
        PictureBox1.Enabled = False
        If ret_val = DialogResult.Cancel Then Exit Sub

        If fnam = dlgOpen.FileName Then
        Else
            pctSource.Image = System.Drawing.Image.FromFile(dlgOpen.FileName)
            index_to_bmp()
            shrink_image(dlgOpen.FileName)
            PictureBox2.Image = pctSource.Image
            PictureBox2.Refresh()
        End If
        seikaifilenam = dlgOpen.FileName

        ' The old bmp is disposed only when it is not the image now displayed, because the
        ' PictureBox still draws that object.
        If bmp_set_flg And Not bmp Is pctSource.Image Then
            bmp.Dispose()
        End If
        bmp = pctSource.Image
        bmp_set_flg = True
        get_def_black()

        ' read_end False makes read_seikai skip its reload prompt and work on the image just set.
        read_end = False
        bmp_set_flg = True
        ProgressBar1.Value = 0
        read_seikai()
    End Sub

    ''' <summary>
    ''' Zeroes every groupe row up to Max_groupe_count and empties the list boxes; groupe_count
    ''' itself is left as it was.
    ''' </summary>
    Private Sub all_clear()

        Dim m As Integer

        For m = 1 To Max_groupe_count
            groupe(m, 1) = 0
            groupe(m, 2) = 0
            groupe(m, 3) = 0
        Next
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox5.Items.Clear()
    End Sub

    ''' <summary>
    ''' Expands each group's range groupe(m,1)..groupe(m,2) into one row per index, with the third
    ''' column set to 0. Groups (1,3) and (5,6) become rows (1,1),(2,2),(3,3),(5,5),(6,6). The
    ''' expanded total has to fit in Max_groupe_count entries.
    ''' </summary>
    Private Sub cler_groupe()

        Dim m, i, k As Integer
        Dim t_body(Max_groupe_count) As Integer

        For m = 0 To Max_groupe_count
            t_body(m) = 0
        Next

        k = 0
        For m = 1 To groupe_count '設問回数
            For i = groupe(m, 1) To groupe(m, 2)  ' 選択端子数
                k = k + 1
                t_body(k) = i
            Next
        Next

        groupe_count = 0

        For m = 1 To Max_groupe_count
            groupe(m, 1) = t_body(m)
            groupe(m, 2) = t_body(m)
            groupe(m, 3) = 0
        Next

        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()
        ListBox5.Items.Clear()
        ListBox6.Items.Clear()
        ListBox8.Items.Clear()

    End Sub
    ''' <summary>
    ''' Sets a fixed corner rectangle and cell step for sheet types 0..3; any other value changes
    ''' nothing. Corners run top-left, bottom-left, bottom-right, top-right, so type 0 spans 740 by
    ''' 462 pixels.
    ''' </summary>
    Private Sub set_const_border(p_no As Integer)

        Select Case p_no
            Case 0
                corner_x(1) = 40
                corner_x(2) = 40
                corner_x(3) = 780
                corner_x(4) = 780
                corner_y(1) = 28
                corner_y(2) = 490
                corner_y(3) = 490
                corner_y(4) = 28
                ux = 10
                uy = 0
                vx = 0
                vy = 14

            Case 1
                corner_x(1) = 56
                corner_x(2) = 56
                corner_x(3) = 882
                corner_x(4) = 882
                corner_y(1) = 36
                corner_y(2) = 576
                corner_y(3) = 576
                corner_y(4) = 36
                ux = 14
                uy = 0
                vx = 0
                vy = 18

            Case 2
                corner_x(1) = 60
                corner_x(2) = 60
                corner_x(3) = 810
                corner_x(4) = 810
                corner_y(1) = 42
                corner_y(2) = 525
                corner_y(3) = 525
                corner_y(4) = 42
                ux = 15
                uy = 0
                vx = 0
                vy = 21

            Case 3
                corner_x(1) = 52
                corner_x(2) = 52
                corner_x(3) = 520
                corner_x(4) = 520
                corner_y(1) = 32
                corner_y(2) = 560
                corner_y(3) = 560
                corner_y(4) = 32
                ux = 13
                uy = 0
                vx = 0
                vy = 16
        End Select
    End Sub

    ''' <summary>
    ''' Draws border cells in a strip below the grid at (TextBox8 rows + 1) * yy, then overlays
    ''' ListBox1's row strings starting at each block's border column, and saves the result as a
    ''' JPEG.
    ''' </summary>
    Private Sub draw_seikai_img(f As String)
        Dim imsg As Bitmap
        Dim g As Graphics
        Dim i, j, k, px As Integer
        Dim xx, yy As Double
        Dim ii, jj As Integer
        Dim ww, hh As Integer
        Dim row_str As String
        Dim pp As New Font("ＭＳ ゴシック", 8)
        Dim jpg_fn() As String = {"\mksheet00.jpg", "\mksheet01.jpg", "\mksheet02.jpg", "\mksheet03.jpg"}
        Dim t_no As Integer = ComboBox3.SelectedIndex
        If border_count < 1 Then
            Exit Sub
        End If

        pctSource.Refresh()
        disp_seikai_set(False)
        imsg = New Bitmap(pctSource.Width, pctSource.Height)
        imsg.Dispose()
        imsg = pctSource.Image
        g = System.Drawing.Graphics.FromImage(pctSource.Image)
        disp_seikai_set(True)

        ' Cell size is the corner span divided by the column count (TextBox9) and row count
        ' (TextBox8); ww and hh round it to whole pixels.
        xx = (corner_x(4) - corner_x(1)) / Val(TextBox9.Text)
        yy = (corner_y(2) - corner_y(1)) / Val(TextBox8.Text)
        ii = corner_x(1)
        jj = corner_y(1)

        ww = Int(0.5 + xx)
        hh = Int(0.5 + yy)

        k = (Val(TextBox8.Text) + 1) * yy
        For i = 1 To border_count
            If border_x(i, 1) >= Val(TextBox9.Text) Then
                Exit For
            End If
            j = border_x(i, 1) * xx
            g.FillRectangle(Brushes.Black, j, k, ww, hh)

            If border_x(i, 2) >= Val(TextBox9.Text) Then
                Exit For
            End If
            j = border_x(i, 2) * xx
            g.FillRectangle(Brushes.Black, j, k, ww, hh)
        Next

        For i = 1 To ListBox1.Items.Count 'i=row(設問)
            ' Rows are split into blocks of hyou_tate_su-3, and ii picks the border pair for the
            ' block. With hyou_tate_su=23, row 21 gives ii=2 and k=yy*4; the +3 skips the top
            ' rows.
            ii = Int((i - 1) / (hyou_tate_su - 3)) + 1
            row_str = ListBox1.Items(i - 1)
            k = yy * (i - (ii - 1) * (hyou_tate_su - 3) + 3)

            For j = 1 To Len(row_str)
                If border_x(ii, 1) >= Val(TextBox9.Text) Then
                    Exit For
                End If
                px = border_x(ii, 1) * xx + (j - 1) * xx

                If Mid(row_str, j, 1) = "1" Then
                    g.FillRectangle(Brushes.DeepSkyBlue, px, k, ww, hh)
                Else
                    g.DrawRectangle(Pens.LightGray, px, k, ww, hh)
                End If

            Next
        Next

        k = corner_x(3)
        j = corner_y(1)
        hh = corner_y(3)
        g.DrawLine(Pens.Black, k, j, k, hh)
        pctSource.Image = imsg

        ' The output folder from Form3 is created if missing, and any previous JPEG of the same
        ' name is deleted before the save.
        If Dir(Form3.Label1.Text, vbDirectory) = "" Then
            Directory.CreateDirectory(Form3.Label1.Text)
        End If
        fnam = Form3.Label1.Text & "\(分析済み)正解画像.jpg"
        If Dir(fnam) = "(分析済み)正解画像.jpg" Then
            Kill(fnam)
        End If
        pctSource.Image.Save(fnam, System.Drawing.Imaging.ImageFormat.Jpeg)
        parameter = fnam
        seikaifilenam = fnam
        pctSource.Refresh()
        g.Dispose()
        If Not imsg Is pctSource.Image Then imsg.Dispose()
    End Sub
    ''' <summary>
    ''' Fills grid cell (column i, row j, both 1-based) black pixel by pixel. The cell size is the
    ''' corner span divided by the grid size, rounded to Integer. The loops run 0..dot inclusive, so
    ''' a 20-pixel cell paints 21 pixels.
    ''' </summary>
    Private Sub paint_black_1_cell(i As Integer, j As Integer)
        Dim x, y, dot_x, dot_y As Integer
        Dim img As Bitmap = pctSource.Image

        dot_x = (corner_x(3) - corner_x(2)) / hyou_yoko_su
        dot_y = (corner_y(2) - corner_y(1)) / hyou_tate_su
        For x = 0 To dot_x
            For y = 0 To dot_y
                img.SetPixel((i - 1) * dot_x + corner_x(2) + x, (j - 1) * dot_y + corner_y(1) + y, Color.Black)
            Next
        Next
        pctSource.Image = img
    End Sub

    ''' <summary>
    ''' Paints the black guide cells into the bottom two grid rows (the id cell, columns 1, 3 and 4,
    ''' and every border column), then overlays ListBox1's rows shifted three columns right of each
    ''' border. It numbers each row and saves the result as a JPEG. get_angle_new runs with False
    ''' before the painting and with True after the save.
    ''' </summary>
    Private Sub draw_seikai_img9(f As String)
        Dim imsg As Bitmap
        Dim pp As New Font("Arial", 7)
        Dim g As Graphics
        Dim i, j, k, l As Integer
        Dim xx, yy As Double
        Dim ii, jj As Integer
        Dim ww, hh As Integer
        Dim row_str As String
        Dim q_no As Integer = 1
        If border_count < 1 Then
            Exit Sub
        End If

        pctSource.Refresh()
        disp_seikai_set(False)
        imsg = New Bitmap(pctSource.Width, pctSource.Height)
        get_angle_new(False)
        paint_black_1_cell(1, hyou_tate_su - 1)
        paint_black_1_cell(id_keta + 1, hyou_tate_su)
        paint_black_1_cell(1, hyou_tate_su)
        paint_black_1_cell(3, hyou_tate_su)
        paint_black_1_cell(4, hyou_tate_su)
        For i = 1 To border_count
            paint_black_1_cell(border_x(i, 1), hyou_tate_su)
            paint_black_1_cell(border_x(i, 2), hyou_tate_su)
        Next
        imsg.Dispose()
        imsg = pctSource.Image
        g = System.Drawing.Graphics.FromImage(pctSource.Image)
        disp_seikai_set(True)

        xx = (corner_x(4) - corner_x(1)) / Val(TextBox9.Text)
        yy = (corner_y(2) - corner_y(1)) / Val(TextBox8.Text)
        ii = corner_x(1)
        jj = corner_y(1)

        ww = Int(0.5 + xx)
        hh = Int(0.5 + yy)


        For i = 1 To ListBox1.Items.Count 'i=row(設問)
            ii = Int((i - 1) / (hyou_tate_su - 3)) + 1
            row_str = ListBox1.Items(i - 1)
            k = (border_x(ii, 1) + 3) * xx
            l = yy * (i - (ii - 1) * (hyou_tate_su - 3) + 3)
            ' Only rows whose numeric value is nonzero get a number, so "0100", "0000", "1000" are
            ' labelled 1, none, 2.
            If Val(row_str) <> 0 Then
                g.DrawString(Str(q_no), pp, Brushes.Black, k - 1.9 * ww, l + xx / 5)
                q_no = q_no + 1
            End If

            For j = 1 To Len(row_str)
                If border_x(ii, 1) >= Val(TextBox9.Text) Then
                    Exit For
                End If
                k = (border_x(ii, 1) + 3) * xx + (j - 1) * xx
                If Mid(row_str, j, 1) = "1" Then
                    g.FillRectangle(Brushes.DeepSkyBlue, k, l, ww, hh)
                Else
                    g.DrawRectangle(Pens.LightGray, k, l, ww, hh)
                End If
            Next
        Next

        k = corner_x(3)
        l = corner_y(1)
        hh = corner_y(3)
        g.DrawLine(Pens.Black, k, l, k, hh)
        pctSource.Image = imsg

        If Dir(Form3.Label1.Text, vbDirectory) = "" Then
            Directory.CreateDirectory(Form3.Label1.Text)
        End If
        fnam = Form3.Label1.Text & "\(分析済み)正解画像.jpg"
        If Dir(fnam) = "(分析済み)正解画像.jpg" Then
            Kill(fnam)
        End If
        pctSource.Image.Save(fnam, System.Drawing.Imaging.ImageFormat.Jpeg)
        get_angle_new(True)
        parameter = fnam
        seikaifilenam = fnam
        pctSource.Refresh()
        g.Dispose()
        If Not imsg Is pctSource.Image Then imsg.Dispose()
    End Sub
    ''' <summary>
    ''' Disables the form while working. When read_end is already True, it asks before reloading the
    ''' image from seikaifilenam and clearing all previous key state.
    ''' </summary>
    Private Sub read_seikai()
        Dim i, j, k, x, y As Integer

        Me.Enabled = False
        draw_lbl_flg = False
        pctSource.Visible = True

        disp_seikai_set(True)
        Select Case read_end
            Case True
                i = MsgBox("読み取った正解(アンケート定義)画像の編集を中断し,同じ画像を再読み込みします。よろしいですか。...Y/N", vbYesNo)
                If i = vbNo Then
                    Me.Enabled = True
                    Exit Sub
                End If
                all_clear()
                LinkLabel13.LinkVisited = False
                LinkLabel5.LinkVisited = False
                LinkLabel13.Enabled = False
                LinkLabel5.Enabled = False
                LinkLabel15.Enabled = False
                LinkLabel4.Enabled = False
                LinkLabel9.Enabled = False
                ListBox5.Items.Clear()
                LinkLabel14.Enabled = False
                LinkLabel11.Enabled = False
                LinkLabel14.Enabled = False
                get_angle_flg = False
                draw_lbl_flg = False
                If pctSource.Image Is Nothing Then
                Else
                    bmp.Dispose()
                    pctSource.Image.Dispose()
                    pctSource.Image = Nothing
                End If
                pctSource.Image = System.Drawing.Image.FromFile(seikaifilenam)
                index_to_bmp()
                pctSource.Enabled = True
                bmp = pctSource.Image
                get_def_black()
        End Select
        ProgressBar1.Value = 0
00:
        j = 1

        ' Orientation is checked at 0, 270, 180 and 90 degrees, then again after a full turn. If
        ' none is upright, or get_angle_new returns a negative value, the user is asked to check
        ' the sheet type and the method exits.
        Do
            k = get_angle_new(True)
            If k < 0 Then
                err_log_flg = True
                j = 5
            Else
                If seichi_flg Then
                    Exit Do
                End If
                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                pctSource.Image = bmp
                get_def_black()
                GC.Collect()
                Application.DoEvents()
                bmp = pctSource.Image
                pctSource.Enabled = True
            End If
            If j = 5 Then
                MsgBox("用紙の情報が正しく得られません。" & vbCrLf & "マークシートタイプは" + ComboBox3.Items(ComboBox3.SelectedIndex) + " ですか?")
                disp_seikai_set(False)
                TabControl1.Enabled = True
                Me.Enabled = True
                Exit Sub
            End If
            j = j + 1
        Loop

        ' The threshold is one degree in radians. After correct_arg, get_angle_new runs again so
        ' the corners match the rotated image.
        If Math.Abs(angle) > 3.141592 / 180 Then
            correct_arg(angle, True)
            pctSource.Refresh()

            get_angle_new(True)
        End If
        ' Draws a 6×6 red marker at each corner, covering corner-1 to corner+4 on both axes.
        k = 6
        If k >= 1 Then
            For j = 1 To 4
                For x = 1 To k
                    For y = 1 To k
                        bmp.SetPixel(corner_x(j) + x - 2, y + corner_y(j) - 2, Color.Red)
                    Next
                Next
            Next
        End If
        ' bmp is shown before chk_seikai and then taken back, in case chk_seikai replaces
        ' pctSource.Image.
        pctSource.Image = bmp
        chk_seikai()
        bmp = pctSource.Image
        Button1.Enabled = True
        read_end = True
        pctSource.Enabled = True
        LinkLabel10.Enabled = True
    End Sub

    Private Sub get_zahyou(cell_x As Integer, cell_y As Integer)
        Dim seg, kk As Double

        ' kk comes from TextBox7 and is held to 1..33; when it is clamped, TextBox7 is reset to 1
        ' or 100.
        kk = Val(TextBox7.Text / 3) + 1
        If kk < 1 Then
            kk = 1
            TextBox7.Text = 1
        End If
        If kk > 33 Then
            kk = 33
            TextBox7.Text = 100
        End If

        If get_angle_flg = False Then
            MsgBox("１　関数呼び出しエラー！(get_angle_new()が先です。")

            x_zahyou = 0
            y_zahyou = 0
            Exit Sub
        End If

        ' Picks the quadrant: top-left 1, bottom-left 2, top-right 4, bottom-right 3. A column
        ' exactly at the midpoint counts as right. With a 40×30 grid, cell (25,10) falls in 4.
        seg = 1
        If cell_x < (hyou_yoko_su / 2) Then
            If cell_y > hyou_tate_su / 2 Then
                seg = 2
            End If
        Else
            If cell_y < hyou_tate_su / 2 Then
                seg = 4
            Else
                seg = 3
            End If

        End If

        ' Each quadrant measures y from its own corner_y. Quadrants 3 and 4 count columns from the
        ' right edge, and quadrants 2 and 3 count rows up from the bottom.
        Select Case seg
            Case 1
                x_zahyou = pos_x(cell_x) - (hyou_tate_su - cell_y) * vvx(1)
                y_zahyou = corner_y(1) + (cell_x - 1) * uuy(1) + (cell_y - 1) * vvy(1)
            Case 2
                x_zahyou = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                y_zahyou = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
            Case 4
                x_zahyou = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                y_zahyou = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
            Case 3
                x_zahyou = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                y_zahyou = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
        End Select

    End Sub

    ''' <summary>
    ''' A pixel counts as dark when the mean of R, G and B is below def_black. For example
    ''' (60,60,90) averages 70, so it is dark when def_black is above 70.
    ''' </summary>
    Private Function chk_cell_point(x As Integer, y As Integer) As Boolean

        On Error GoTo L1

        Dim c As Color
        Dim t_col, t_col2 As Integer

        chk_cell_point = False
        c = bmp.GetPixel(x, y)
        t_col = ((Int(c.R) + Int(c.G) + Int(c.B)) / 3)

        If kinji_flg Then
            pctSource.Visible = True
            t_col2 = Math.Abs(col_r2 - c.R) + Math.Abs(col_g2 - c.G) + Math.Abs(col_b2 - c.B)
        End If

        If t_col < def_black Then
            Return True
        End If
L0:
        Exit Function

L1:
        ' The handler is switched off first so an error here is not caught again. Out-of-bounds
        ' coordinates quietly return False; any other error is reported with the coordinates.
        On Error GoTo 0
        If (y < 0) Or (y >= bmp.Height) Or (x < 0) Or (x >= bmp.Width) Then
            Resume L0
        End If
        MsgBox("chk_cell_point でエラーです..." & Str(x) & "   " & Str(y) & "   " & Str(bmp.Height))
        Resume L0

    End Function
End Class
