' Locates a ruled grid in the picture box image and reads which of its cells are filled in.
' get_angle scans the four borders with chk_line and hands 101 sample points per border to
' kaiki_line through the shared kaiki_x/kaiki_y arrays. The fitted lines in aa/bb are intersected
' into corner_x/corner_y, per-cell step vectors are derived from the corners, and only then is
' get_angle_flg set. mark_cell and cell_chk position a cell from those corners and end the program
' if get_angle_flg is not set, so get_angle must run first and again after rotate_, which clears
' the flag. cell_chk counts the sample points in the middle of a cell for which chk_cell_point
' returns True and compares that share with the percentage in TextBox5; get_def_black can fill
' that box, the threshold def_black and the scan density in TextBox7 from the image itself.
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form
    Public def_white As Integer

    ''' <summary>
    ''' Besides its get_angle role, di is overwritten by cell_chk with the orange outline thickness,
    ''' so after a marked cell it no longer holds a sample spacing.
    ''' </summary>
    Dim di As Double, dj As Double 'get_angleループと変える間隔

    Dim get_angle_er As Boolean '角度計算を間違ってしまいやり直すときTrue
    Dim chk_flg As Boolean '背景色にあった値を使っているかを確認する時出力する

    Dim chk_line_err_flg As Boolean 'chk_line()にてエラーがあればtrue 例）ゴミ盤面

#Region " 自動生成の Windows フォーム デザイナ対応コード "

    ''' <summary>
    ''' TextBox5 holds the mark percentage that cell_chk compares against, and TextBox6 the darkness
    ''' percentage used when CheckBox1 is unchecked; get_def_black writes both boxes when CheckBox1
    ''' is checked.
    ''' </summary>
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents CheckBox1 As CheckBox
#End Region
    ''' <summary>
    ''' Draws a green rectangle on bmp over one cell, sized at 90% of a cell, using the corners and
    ''' step vectors from get_angle; a missing get_angle and errors after the handler is set both
    ''' end the program.
    ''' </summary>
    Private Sub mark_cell(ByVal cell_x As Integer, ByVal cell_y As Integer)
        'セルの位置を印する。
        Dim pen_ As New Pen(Color.Green)
        Dim x As Double, y As Double, j As Double
        Dim k As Double, m As Double, n As Double
        Dim wx As Integer, wy As Integer
        On Error GoTo ErrorHandler2
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)

        ' k is the share of the cell the rectangle covers and m the margin before it; with ux+vx =
        ' 50 the rectangle is 45 wide and starts 5 in, plus the 5.4 shift d below.
        k = 0.9
        m = 1 - k


        If get_angle_flg = False Then
            MsgBox("２　関数呼び出しエラー！(get_angle_new()が先です。")
            GoTo L1
        End If
        j = cell_x 'j>0という条件で定義される。
        n = 1
        ' Picks the corner to measure from by quadrant: with hyou_yoko_su = 10 and hyou_tate_su =
        ' 20, cell (3, 15) is left and lower so n = 2, while (5, 5) is not left of 5 and is above
        ' 10 so n = 4. A column exactly on the middle counts as the right half.
        If cell_x < hyou_yoko_su / 2 Then
            If cell_y > hyou_tate_su / 2 Then
                n = 2
            End If
        Else
            If cell_y < hyou_tate_su / 2 Then
                n = 4
            Else
                n = 3
            End If
        End If
        Select Case n
            Case 1
                ' x starts from the column position pos_x and y from the chosen corner; each
                ' quadrant adds column and row steps counted from that corner toward the cell.
                x = pos_x(cell_x) - (hyou_tate_su - cell_y) * vvx(1)
                y = corner_y(1) + (cell_x - 1) * uuy(1) + (cell_y - 1) * vvy(1)
            Case 2
                x = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                y = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
            Case 4
                x = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                y = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
            Case 3
                x = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                y = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
        End Select
        pctSource.Image = bmp
        'オフセット分を加える。
        x = x + m * (ux + vx)
        y = y + m * (uy + vy)

        Dim d As Double
        d = k * (ux + vx) * 0.12 '右下
        ' cell_x and cell_y are reused as the pixel position; Int(0.5 + v) rounds a positive v to
        ' the nearest integer.
        cell_x = Int(0.5 + x + d)
        cell_y = Int(0.5 + y)
        '幅と高さを小さくする
        wx = Int(k * (ux + vx))
        wy = Int(k * (uy + vy))
        '指定された長方形を描きます。
        pen_.Width = 4
        g.DrawRectangle(pen_, cell_x, cell_y, wx, wy)
        pen_.Dispose()
        g.Dispose()
        Exit Sub
ErrorHandler2:
        MsgBox("mark_cell でエラーです")
' Reached both when get_angle has not run and after an error; End stops the whole application
' instead of returning.
L1:
        End
    End Sub
    ''' <summary>
    ''' Fits a straight line to the 101 points in kaiki_x/kaiki_y (indices 0 to 100), storing the
    ''' slope in aa(place) and the intercept in bb(place). Places 1 and 3 hold (x, y) pairs, so the
    ''' line is y = aa·x + bb; get_angle stores places 2 and 4 with the coordinates swapped, giving
    ''' x = aa·y + bb. The arrays are reordered in place.
    ''' </summary>
    Private Sub kaiki_line(ByVal place As Integer)
        'placeは端の値（図形上から順に、１，３，２，４とする）
        Dim g As Graphics = pctSource.CreateGraphics
        Dim cnt As Integer, ng_cnt As Integer
        Dim i As Integer, j As Integer
        Dim ss As Double, tt As Double, uu As Double, vv As Double, ww As Double
        Dim xx As Double, yy As Double, temp As Double
        ss = 0
        tt = 0
        uu = 0
        vv = 0
        ww = 0
        Select Case place
            Case 1
                '大きい順に並び変える
                For i = 0 To 99
                    For j = i + 1 To 100
                        ' Swaps pairs so that after both loops kaiki_y descends, each x moving
                        ' together with its y.
                        If kaiki_y(j) > kaiki_y(i) Then
                            temp = kaiki_y(j)
                            kaiki_y(j) = kaiki_y(i)
                            kaiki_y(i) = temp
                            temp = kaiki_x(j)
                            kaiki_x(j) = kaiki_x(i)
                            kaiki_x(i) = temp
                        End If
                    Next
                Next
                ' Ranks 0–19 and 81–100 are dropped, so only the 61 middle values of the sorted
                ' coordinate enter the fit; up to 20 scans at each end that found no border sort
                ' there and are excluded.
                For i = 20 To 80
                    ss = ss + kaiki_x(i)
                    tt = tt + kaiki_y(i)
                    uu = uu + kaiki_x(i) * kaiki_x(i)
                    vv = vv + kaiki_y(i) * kaiki_y(i)
                    ww = ww + kaiki_x(i) * kaiki_y(i)
                Next
                ss = ss / 61
                tt = tt / 61
                uu = uu / 61
                vv = vv / 61
                ww = ww / 61
                ' Least squares from means: slope = (mean xy − mean x·mean y)/(mean x² − (mean
                ' x)²). Points (0,1), (1,3), (2,5) give ss 1, tt 3, uu 5/3, ww 13/3, so slope 2
                ' and intercept 1. If all kept x are equal the denominator is 0 and Double
                ' division yields Infinity or NaN rather than raising.
                yy = (uu * tt - ss * ww) / (uu - ss * ss)
                xx = (ww - ss * tt) / (uu - ss * ss)
                aa(1) = xx
                bb(1) = yy
                ' ux, uy become the unit vector along (1, slope); slope 0.75 gives (0.8, 0.6).
                ' get_angle later replaces them with corner-based values.
                ux = 1
                uy = xx
                ux = 1 / Math.Sqrt(ux * ux + uy * uy)
                uy = uy * ux
            Case 2
                '２）大きい順に並び変える
                For i = 0 To 99
                    For j = i + 1 To 100
                        If kaiki_y(j) > kaiki_y(i) Then
                            temp = kaiki_y(j)
                            kaiki_y(j) = kaiki_y(i)
                            kaiki_y(i) = temp
                            temp = kaiki_x(j)
                            kaiki_x(j) = kaiki_x(i)
                            kaiki_x(i) = temp
                        End If
                    Next
                Next
                For i = 20 To 80
                    ss = ss + kaiki_x(i)
                    tt = tt + kaiki_y(i)
                    uu = uu + kaiki_x(i) * kaiki_x(i)
                    vv = vv + kaiki_y(i) * kaiki_y(i)
                    ww = ww + kaiki_x(i) * kaiki_y(i)
                Next
                ss = ss / 61
                tt = tt / 61
                uu = uu / 61
                vv = vv / 61
                ww = ww / 61
                yy = (uu * tt - ss * ww) / (uu - ss * ss)
                xx = (ww - ss * tt) / (uu - ss * ss)
                aa(2) = xx
                bb(2) = yy
                ' vx, vy likewise become the unit vector along the fitted x = slope·y line, i.e.
                ' (slope, 1) normalised.
                vx = xx
                vy = 1
                vx = (xx) / Math.Sqrt(xx * xx + 1)
                vy = (1) / Math.Sqrt(xx * xx + 1)
            Case 3
                'まず碁盤を検定する。
                For i = 0 To 100
                    If kaiki_y(i) < 400 Then
                        cnt = cnt + 1
                    End If
                Next
                If ng_cnt = 2 Then End
                '１）大きい順に並び変える
                For i = 0 To 99
                    For j = i + 1 To 100
                        If kaiki_y(j) > kaiki_y(i) Then
                            temp = kaiki_y(j)
                            kaiki_y(j) = kaiki_y(i)
                            kaiki_y(i) = temp
                            temp = kaiki_x(j)
                            kaiki_x(j) = kaiki_x(i)
                            kaiki_x(i) = temp
                        End If
                    Next
                Next
                For i = 20 To 80
                    ss = ss + kaiki_x(i)
                    tt = tt + kaiki_y(i)
                    uu = uu + kaiki_x(i) * kaiki_x(i)
                    vv = vv + kaiki_y(i) * kaiki_y(i)
                    ww = ww + kaiki_x(i) * kaiki_y(i)
                Next
                ss = ss / 61
                tt = tt / 61
                uu = uu / 61
                vv = vv / 61
                ww = ww / 61
                yy = (uu * tt - ss * ww) / (uu - ss * ss)
                xx = (ww - ss * tt) / (uu - ss * ss)
                aa(3) = xx
                bb(3) = yy
            Case 4
                '1）大きい順に並び変える
                For i = 0 To 99
                    For j = i + 1 To 100
                        If kaiki_y(j) > kaiki_y(i) Then
                            temp = kaiki_y(j)
                            kaiki_y(j) = kaiki_y(i)
                            kaiki_y(i) = temp
                            temp = kaiki_x(j)
                            kaiki_x(j) = kaiki_x(i)
                            kaiki_x(i) = temp
                        End If
                    Next
                Next
                For i = 20 To 80
                    ss = ss + kaiki_x(i)
                    tt = tt + kaiki_y(i)
                    uu = uu + kaiki_x(i) * kaiki_x(i)
                    vv = vv + kaiki_y(i) * kaiki_y(i)
                    ww = ww + kaiki_x(i) * kaiki_y(i)
                Next
                ss = ss / 61
                tt = tt / 61
                uu = uu / 61
                vv = vv / 61
                ww = ww / 61
                yy = (uu * tt - ss * ww) / (uu - ss * ss)
                xx = (ww - ss * tt) / (uu - ss * ss)
                aa(4) = xx
                bb(4) = yy
        End Select
        g.Dispose()
    End Sub
    ''' <summary>
    ''' True when, on the last row, columns 1, 3 and 4 read as marked and column 2 does not; the
    ''' result is also stored in seichi_flg. The third argument 1 converts to True, and And
    ''' evaluates all four calls, so every one of the four cells is checked and outlined if marked.
    ''' </summary>
    Private Function seichi_hantei() As Boolean
        'すべての石が正しい場所に置かれていればTRUE
        If cell_chk(1, hyou_tate_su, 1) = True And cell_chk(2, hyou_tate_su, 1) = False And cell_chk(3, hyou_tate_su, 1) = True And cell_chk(4, hyou_tate_su, 1) = True Then
            seichi_flg = True
        Else
            seichi_flg = False
        End If
        Return seichi_flg
    End Function
    ''' <summary>
    ''' Decides whether a cell is marked by sampling the window between 25% and 75% of the cell
    ''' diagonal from the cell origin and counting points for which chk_cell_point returns True.
    ''' Returns True when that count reaches the TextBox5 percentage of the expected sample count,
    ''' optionally outlining the window in orange on bmp.
    ''' </summary>
    Private Function cell_chk(ByVal cell_x As Integer, ByVal cell_y As Integer, ByVal mark_flg As Boolean) As Boolean
        'mark_flg=1のとき印を入れる
        'まず色を検定する。線までの色を７５％と２５％位置で検定する。
        Dim x As Double, y As Double
        Dim gx As Double, gy As Double
        Dim i As Double, j As Double, k As Double, m As Double, n As Double
        Dim scan_dx As Double, scan_dy As Double, scan_width As Double
        Dim w(4) As Double
        Dim mark_percent As Double
        Dim dark_count As Double

        ' The bottom-right cell is reported as marked without any sampling.
        If cell_x = hyou_yoko_su And cell_y = hyou_tate_su Then
            cell_chk = True
            Exit Function
        End If

        ' Samples per axis come from TextBox7 as value/3 + 1, clamped to 10–30; 45 gives 16, 90
        ' gives 31 and then 30.
        scan_dx = Val(TextBox7.Text) / 3 + 1
        If scan_dx < 10 Then
            scan_dx = 10
            TextBox7.Text = "10"
        End If
        If scan_dx > 30 Then
            scan_dx = 30
            TextBox7.Text = "100"
        End If

        '一般化のためm=0.75とし、n=1-mとする。
        m = 0.75
        n = 1 - m

        cell_chk = False

        If get_angle_flg = False Then
            MsgBox("３　関数呼び出しエラー！(get_angle_new()が先です。")
            End
        End If
        'x,y座標の１単位当たりのx,y方向のそれぞれの成分は、uuy,uux,vvy,vvxで表される。
        j = cell_x 'j>0という条件で定義される。
        k = 1
        If cell_x < hyou_yoko_su / 2 Then
            If cell_y > hyou_tate_su / 2 Then
                k = 2
            End If
        Else
            If cell_y < hyou_tate_su / 2 Then
                k = 4
            Else
                k = 3
            End If
        End If
        'cell_xとcell_yに対して、xとyの値を求める。
        Select Case k
            Case 1
                x = pos_x(cell_x) + (hyou_tate_su - cell_y) * vvx(2)
                y = corner_y(1) + (cell_x - 1) * uuy(2) - (cell_y - 1) * vvy(2)
            Case 2
                x = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                y = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
            Case 4
                x = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                y = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
            Case 3
                x = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                y = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
        End Select

        'オフセット分を加える。
        gx = x + m * (ux + vx)
        gy = y + m * (uy + vy)
        x = x + n * (ux + vx)
        y = y + n * (uy + vy)
        dark_count = 0
        scan_width = 1
        ' The step widens only when the window is larger than scan_dx pixels, keeping samples per
        ' axis near scan_dx; a 40-pixel window with scan_dx 20 uses step 2, while a 15-pixel one
        ' uses every pixel.
        If gx - x > scan_dx Then
            scan_width = (gx - x) / scan_dx
        End If
        scan_dy = 1
        If gy - y > scan_dx Then
            scan_dy = (gy - y) / scan_dx
        End If

        x = Int(0.5 + x)
        gx = Int(0.5 + gx)
        y = Int(0.5 + y)
        gy = Int(0.5 + gy)


        ' For bounds and step are evaluated once and are inclusive, so 120 to 160 step 2 visits 21
        ' columns.
        For j = x To gx Step scan_width
            For i = y To gy Step scan_dy
                'chk_cell_point(xが何列目,yが何行目)の順に渡す。
                If chk_cell_point(j, i) = True Then
                    dark_count = dark_count + 1
                Else
                End If

            Next
        Next
        mark_percent = Val(TextBox5.Text)

        ' w(1) becomes the expected sample count, window size over step on each axis: 40/2 × 40/2
        ' = 400. A zero-size window gives 0, so the test below then passes with any count.
        scan_width = (gx - x) / scan_width
        scan_dy = (gy - y) / scan_dy
        w(1) = scan_width * scan_dy

        ' With TextBox5 at 55 and w(1) = 400, the cell is marked once dark_count reaches 220.
        If 100 * dark_count >= w(1) * mark_percent Then
            cell_chk = True
            If mark_flg = True Then
                ' Outline thickness grows with how far bmp is scaled down in pctSource so it stays
                ' visible: a 2000-pixel image shown 500 wide gives di = 5. m and n are reused as
                ' loop counters here.
                di = 1 + Int(bmp.Width / pctSource.Width)
                For m = x - 1 To gx + 1
                    For n = 1 To di
                        bmp.SetPixel(m + 1, y + n - 1, Drawing.Color.Orange)
                        bmp.SetPixel(m + 1, gy + n - 1, Drawing.Color.Orange)

                    Next
                Next
                For m = y - 1 To gy + 1
                    For n = 1 To di
                        bmp.SetPixel(gx + n - 1, m, Drawing.Color.Orange)
                        bmp.SetPixel(x + n - 1, m, Drawing.Color.Orange)
                    Next
                Next

            End If
        Else
            Exit Function
        End If
        Exit Function
    End Function
    ''' <summary>
    ''' GDI+ cannot create a Graphics for an indexed pixel format, so any image not already 24bpp
    ''' RGB is drawn onto a new 24bpp bitmap of the same size, which replaces the displayed image.
    ''' </summary>
    Private Sub index_to_bmp()
        'もともと24bppのbitmapであれば、何もしない。もし、jpeg, gifがあればそれを
        'bitmapとする。
        Dim imageSrc As Image
        Dim bmp1 As Bitmap
        Dim pic As Graphics
        bmp1 = pctSource.Image
        Dim needs_redraw As Boolean
        Dim pixel_format As System.Drawing.Imaging.PixelFormat
        pixel_format = bmp1.PixelFormat
        needs_redraw = True
        If pixel_format = System.Drawing.Imaging.PixelFormat.Format24bppRgb Then needs_redraw = False
        If needs_redraw Then
            imageSrc = pctSource.Image
            Dim rectF As New System.Drawing.RectangleF(0, 0, imageSrc.Width, imageSrc.Height)
            Dim bmp2 As New Bitmap(imageSrc.Width, imageSrc.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            pic = Graphics.FromImage(bmp2)
            pic.DrawImage(imageSrc, rectF)
            pic.Dispose()
            pctSource.Image = bmp2
            'pictureboxに表示
            pctSource.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Finds the grid's four borders and derives what cell positioning needs. Each border is
    ''' scanned along 101 parallel lines from the quarter mark at spacing di or dj, starting at the
    ''' margin percentage in TextBox1–TextBox4 and moving inward up to a third of the image from
    ''' that edge; the first point where chk_line returns True is taken as the border. On any error
    ''' get_angle_er is set and get_angle_flg is not set.
    ''' </summary>
    Private Sub get_angle(ByVal col_val_flg As Boolean)
        Dim j As Integer, k As Integer
        Dim i As Integer, m As Integer, n As Integer
        Dim e As Boolean, f As Integer, g As Integer '　盤面の当たり判定用
        On Error GoTo ERR_H
        get_angle_er = False
        ux = 0
        vx = 0
        uy = 0
        vy = 0
        bmp = New Bitmap(pctSource.Image)
        flg = True '画像がbmpに変換されたかを知る
        chk_flg = True
        ' Width 1000 gives g 250, k 750 and di 5, so the 101 scan columns run from 250 to 750; di
        ' is at least 1.
        g = bmp.Width / 4
        k = bmp.Width * 3 / 4
        di = Int((k - g) / 100)
        If di <= 1 Then
            di = 1
        End If
        For f = 0 To 100
            k = f * di + g
            j = Int(Val(TextBox1.Text) * bmp.Height / 100)
            m = Int(bmp.Height / 3) '最初の探索終了位置(画面/3まで)
            ' A scan with no hit leaves i at m + 1 after the For loop, so such samples sort to an
            ' extreme and are trimmed by kaiki_line. chk_line_err_flg aborts only this first scan.
            For i = j To m
                If chk_line(k, i) = True Then
                    Exit For
                ElseIf chk_line_err_flg = True Then
                    GoTo ERR_H
                End If
            Next
            kaiki_x(f) = k
            kaiki_y(f) = i
        Next
        chk_flg = False
        kaiki_line(1) 'まず直線を求める
        '２３
        g = bmp.Width / 4
        k = bmp.Width * 3 / 4
        di = Int((k - g) / 100)
        If di <= 1 Then
            di = 1
        End If
        For f = 0 To 100
            k = f * di + g
            j = Int((100 - Val(TextBox2.Text)) * bmp.Height / 100)
            m = Int(2 * bmp.Height / 3) '　最初の探索終了位置
            ' Scans upward from the bottom margin; a scan with no hit leaves i at m − 1.
            For i = j To m Step -1
                If chk_line(k, i) = True Then
                    Exit For
                End If
            Next
            kaiki_x(f) = k
            kaiki_y(f) = i
        Next
        kaiki_line(3) '　次に直線を求める
        '３４
        j = bmp.Height / 4
        m = bmp.Height * 3 / 4
        dj = Int((m - j) / 100)
        If dj <= 1 Then
            dj = 1
        End If
        For f = 0 To 100
            i = f * dj + j
            g = Int(Val(TextBox3.Text) * bmp.Width / 100)
            k = Int(bmp.Width / 3)
            For n = g To k
                If chk_line(n, i) = True Then
                    Exit For
                End If
            Next
            ' Vertical borders are stored swapped, kaiki_y getting the column found and kaiki_x
            ' the row, so kaiki_line fits x as a function of y.
            kaiki_y(f) = n
            kaiki_x(f) = i
        Next
        kaiki_line(2) ' まず直線を求める
        '２１
        m = 3 * bmp.Height / 4
        j = bmp.Height / 4
        dj = Int((m - j) / 100)
        If dj <= 1 Then
            dj = 1
        End If
        For f = 0 To 100
            i = f * dj + j
            g = Int((100 - Val(TextBox4.Text)) * bmp.Width / 100)
            k = Int(2 * bmp.Width / 3) '　最初の探索終了位置
            For n = g To k Step -1
                If chk_line(n, i) = True Then
                    Exit For
                End If
            Next
            kaiki_y(f) = n
            kaiki_x(f) = i
        Next
        kaiki_line(4) '　次に直線を求める
        ' Corner 1 is where top (y = aa1·x + bb1) meets left (x = aa2·y + bb2); substituting gives
        ' x(1 − aa1·aa2) = aa2·bb1 + bb2. Corners 2, 3 and 4 pair bottom–left, bottom–right and
        ' top–right the same way.
        corner_x(1) = (aa(2) * bb(1) + bb(2)) / (1 - aa(1) * aa(2))
        corner_y(1) = aa(1) * corner_x(1) + bb(1)
        corner_x(2) = (aa(2) * bb(3) + bb(2)) / (1 - aa(3) * aa(2))
        corner_y(2) = aa(3) * corner_x(2) + bb(3)
        corner_x(3) = (aa(4) * bb(3) + bb(4)) / (1 - aa(3) * aa(4)) - 2
        corner_y(3) = aa(3) * corner_x(3) + bb(3)
        corner_x(4) = (aa(4) * bb(1) + bb(4)) / (1 - aa(1) * aa(4))
        corner_y(4) = aa(1) * corner_x(4) + bb(1)
        '次のステップは単位ベクトルをもとめ、次に求める矩形座標の間隔を決める
        uux(1) = (corner_x(4) - corner_x(1)) / hyou_yoko_su
        uuy(1) = (corner_y(4) - corner_y(1)) / hyou_yoko_su
        vvx(1) = (corner_x(2) - corner_x(1)) / hyou_tate_su
        vvy(1) = (corner_y(2) - corner_y(1)) / hyou_tate_su
        uux(2) = (corner_x(3) - corner_x(2)) / hyou_yoko_su
        uuy(2) = (corner_y(3) - corner_y(2)) / hyou_yoko_su
        vvx(2) = (corner_x(1) - corner_x(2)) / hyou_tate_su
        vvy(2) = (corner_y(1) - corner_y(2)) / hyou_tate_su
        uux(3) = (corner_x(2) - corner_x(3)) / hyou_yoko_su
        uuy(3) = (corner_y(2) - corner_y(3)) / hyou_yoko_su
        vvx(3) = (corner_x(4) - corner_x(3)) / hyou_tate_su
        vvy(3) = (corner_y(4) - corner_y(3)) / hyou_tate_su
        uux(4) = (corner_x(1) - corner_x(4)) / hyou_yoko_su
        uuy(4) = (corner_y(1) - corner_y(4)) / hyou_yoko_su
        vvx(4) = (corner_x(3) - corner_x(4)) / hyou_tate_su
        vvy(4) = (corner_y(3) - corner_y(4)) / hyou_tate_su
        ' ux..vy instead divide the top and left edges by TextBox9 and TextBox8, setting the cell
        ' size used for offsets and window sizes in mark_cell and cell_chk.
        ux = (corner_x(4) - corner_x(1)) / Val(TextBox9.Text)
        uy = (corner_y(4) - corner_y(1)) / Val(TextBox9.Text)
        vx = (corner_x(2) - corner_x(1)) / Val(TextBox8.Text)
        vy = (corner_y(2) - corner_y(1)) / Val(TextBox8.Text)
        ' angle is the top edge's tilt in radians from the sine of its rise: a rise of 20 over a
        ' run of 800 gives about 0.025.
        angle = ((corner_y(4) - corner_y(1)) / Math.Sqrt((corner_x(4) - corner_x(1)) ^ 2 + (corner_y(4) - corner_y(1)) ^ 2))
        angle = Math.Asin(angle)
        '盤面上に１～４の印をつける
        e = True 'デバッグ用指示
        disp_seikai_set(True)

        If e = True Then
            For f = 1 To 4
                For g = 0 To 8
                    For k = -8 To 8
                        ' Draws a 9 by 17 pixel green block at each corner, skipping pixels
                        ' outside the bitmap.
                        If corner_x(f) + g > 0 And corner_y(f) + k > 0 And corner_x(f) + g < bmp.Width And corner_y(f) + k < bmp.Height Then
                            bmp.SetPixel(corner_x(f) + g, corner_y(f) + k, Drawing.Color.Green)
                        End If
                    Next
                Next
            Next
        End If
        pctSource.Image = bmp
        get_angle_flg = True
L1:
        Exit Sub
ERR_H:
        get_angle_er = True
        Resume L1
    End Sub
    ''' <summary>
    ''' Rotates bmp a quarter turn and shows it, clearing get_angle_flg and draw_lbl_flg because the
    ''' corners no longer match the image. The return value is never assigned, so it is always
    ''' False.
    ''' </summary>
    Private Function rotate_() As Boolean
        'イメージを90度回転させる

        get_angle_flg = False
        draw_lbl_flg = False

        bmp.RotateFlip(System.Drawing.RotateFlipType.Rotate270FlipNone)
        pctSource.Image = bmp

    End Function
    ''' <summary>
    ''' Chooses the brightness def_black and fills col_balance with a brightness histogram along the
    ''' image diagonal. With CheckBox1 checked the level comes from sampled white and darkest
    ''' values, which also set TextBox5, TextBox6 and TextBox7; otherwise it comes from TextBox6.
    ''' Returns def_black, or 0 when seikaifilenam is empty or an error occurs.
    ''' </summary>
    Private Function get_def_black() As Integer
        Dim x As Integer, y As Integer
        Dim i As Integer, n As Integer, sen_th As Double
        Dim j As Integer, k As Integer
        Dim R As Double, G As Double, b As Double
        Dim bit(200) As Integer
        Dim gg As Double, t1 As Integer
        Dim w As Double
        Dim h As Double

        '１）初めは表の白い色を検出して変換の基準とする

        get_def_black = 0
        If seikaifilenam = "" Then
            GoTo L1
        End If

        On Error GoTo L1
        If CheckBox1.Checked = True Then
            auto_black_ok = True
        Else
            auto_black_ok = False
        End If
        For i = 0 To 255
            col_balance(i) = 0
        Next
        If auto_black_ok Then
            For i = 1 To 200
                bit(i) = 0
            Next
            For i = 1 To 100
                ' Brightness is the mean of R, G and B; 100 samples across a row just below the
                ' TextBox1 margin go to bit(1..100), and 100 down a column near the left edge go
                ' to bit(101..200).
                x = (i + 2) * bmp.Width / 108 '108
                y = Int(0.5 + bmp.Height * (0.008 + 0.01 * Val(TextBox1.Text)))
                Dim c As Color
                c = bmp.GetPixel(x, y)
                R = Int(c.R)
                b = Int(c.B)
                G = Int(c.G)
                j = Int((R + G + b) / 3.0)
                bit(i) = j
            Next
            For i = 1 To 100
                x = Int(0.5 + 0.009 * pctSource.Width)
                y = (i + 2) * bmp.Height / 108 + bmp.Height * 0.01 * Val(TextBox1.Text)
                Dim c As Color = bmp.GetPixel(x, y)
                R = Int(c.R)
                b = Int(c.B)
                G = Int(c.G)
                j = Int((R + G + b) / 3.0)
                bit(100 + i) = j
            Next
            ' Only bit(1..100) are sorted and averaged, so the column samples do not affect
            ' def_white.
            For i = 1 To 100
                For j = i + 1 To 100
                    k = bit(i)
                    If k < bit(j) Then
                        bit(i) = bit(j)
                        bit(j) = k
                    End If
                Next

            Next
            '↑おおきい順に並べる
            k = 0
            ' def_white is the mean of bit(1) to bit(80), the 80 lightest row samples.
            For i = 1 To 80
                k = k + bit(i)
            Next
            k = k / 80
            def_white = k

            ' w becomes the darkest brightness over 10 columns spaced 4.8% of the width from the
            ' quarter mark, each scanned from the TextBox1 margin down to a quarter of the height.
            x = bmp.Width * 0.25
            y = bmp.Width * 0.048
            n = bmp.Height * 0.25
            w = 255
            For i = 1 To 10
                j = bmp.Height * 0.01 * Val(TextBox1.Text)
                ' For bounds are evaluated once, so reusing j for brightness inside does not
                ' change the range; j is recomputed for each column.
                For k = j To n
                    Dim c As Color = bmp.GetPixel(x + i * y, k)
                    R = Int(c.R)
                    b = Int(c.B)
                    G = Int(c.G)
                    j = Int((R + G + b) / 3.0)
                    If j < w Then
                        w = j
                    End If
                Next
            Next

            ' def_black lies 62.5% of the way from w to def_white: white 240 and darkest 40 give
            ' 40 + 0.625 × 200 = 165.
            def_black = 6.25 * (def_white - w) / 10 + w

            Label39.Text = def_white
            Label40.Text = def_black

            ' TextBox6 is def_black as a darkness percentage, 165 giving 35; the manual branch
            ' inverts this, 35 giving 165.75.
            j = Int(0.5 + 100 * (255 - def_black) / 255)
            If j > 100 Then
                j = 100
            End If
            TextBox6.Text = j

            x = bmp.Width
            y = bmp.Height
            sen_th = x * x + y * y
            sen_th = Math.Sqrt(sen_th)
            ' The mark percentage falls with a larger diagonal and larger contrast, then is
            ' clamped to 50–62: diagonal 1000 and contrast 210 give 1.2 × 75 + 5 = 95, clamped to
            ' 62.
            j = Int(0.5 + (1.2 - 0.000175 * (sen_th - 1000)) * (75 - 3 * (def_white - w - 210) / 8)) + 5
            If j < 50 Then
                j = 50
            End If
            If j >= 62 Then
                j = 62
            End If
            TextBox5.Text = j
            ' TextBox7 is 100 at a diagonal of 1000 and drops 10 per further 1000; cell_chk turns
            ' 90 into 90/3 + 1 = 31, clamped to 30 samples per axis.
            TextBox7.Text = Int(0.5 + 100 * (1 - 0.0001 * (sen_th - 1000)))

        Else
            sen_th = (255 * (100 - Val(TextBox6.Text))) / 100
            def_black = sen_th
        End If
        x = bmp.Width
        y = bmp.Height
        sen_th = x * x + y * y
        gg = Math.Sqrt(sen_th)

        ' w and h are the diagonal's direction cosines, so step i lands i pixels along the
        ' diagonal from the top-left; each step adds one count at its brightness.
        h = y / gg
        w = x / gg
        t1 = Int(gg - 1)
        For i = 0 To t1
            x = i * w
            y = i * h
            Dim c As Color = bmp.GetPixel(x, y)
            R = Int(c.R)
            b = Int(c.B)
            G = Int(c.G)
            k = Int((R + G + b) / 3.0)
            col_balance(k) = col_balance(k) + 1
        Next
        ' draw_lbl_flg is set only on this successful path, before PictureBox1 is repainted.
        get_def_black = def_black
        draw_lbl_flg = True

        PictureBox1.Refresh()

        Exit Function
' Errors land here and clear the handler; the function returns 0, while def_white and def_black
' keep whatever had been computed.
L1:
        On Error GoTo 0

    End Function

End Class
