''' <summary>
''' Lets the user group answer rows on a scanned answer-sheet image, give each group a score code,
''' and write the scored groups back to Form1. The working list l_groupe holds a first row, a last
''' row and a score code for each group. Form6_Load fills it from Form1.groupe, or from the active
''' rows of Form1.ListBox1. The mouse handlers and buttons edit it, and end_ or Button10_Click
''' copies it back. The mouse handlers map pixel positions to grid cells, then to answer numbers and
''' groups, and set paint_flg plus groupe01/groupe02 so that pctSource00_Paint overlays the live
''' selection; disp_groupe redraws every scored group into a fresh bitmap after each committed
''' change, and set_sum recomputes the point total shown in Label6 and Label8.
''' </summary>
Public Class Form6
    ''' <summary>
    ''' Pixel position of a grid cell corner in the source image, as returned by get_bit_zahyou;
    ''' (0,0) means the cell was out of range.
    ''' </summary>
    Structure bit_zahyou
        Dim b_x As Integer
        Dim b_y As Integer
    End Structure

    ''' <summary>
    ''' Image-pixel box of a group: (g_x0,g_y0) is the top-left of its first answer row and
    ''' (g_x1,g_y1) the bottom-right of its last; all zero for an invalid group number.
    ''' </summary>
    Structure groupe_rect
        Dim g_x0 As Integer
        Dim g_x1 As Integer
        Dim g_y0 As Integer
        Dim g_y1 As Integer
    End Structure

    ''' <summary>
    ''' Grid cell index: cell_i counts along Form1's u vector (ux,uy) and cell_j along its v vector
    ''' (vx,vy), both starting at 1.
    ''' </summary>
    Structure cell_poit
        Dim cell_i As Integer
        Dim cell_j As Integer
    End Structure
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Long) As Integer   'VB2005からは、戻り値が Int32 に

    ''' <summary>
    ''' A negative return (high bit set) means the key is down at the moment of the call; the mouse
    ''' handlers use this to detect Shift and Ctrl.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As System.Windows.Forms.Keys) As Short

    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Const HWND_NOTOPMOST As Short = -2S
    Const HWND_TOPMOST As Short = -1S
    Const SWP_NOSIZE As Short = 1S
    Const SWP_NOMOVE As Short = 2S
    Const SWP_SHOWWINDOW As Short = &H40S
    ''' <summary>
    ''' Set to 1 by the first disp_groupe call, which halves the outline width only on that call.
    ''' </summary>
    Dim disp_groupe_done As Integer
    ''' <summary>
    ''' When 1, MouseUp skips Dialog1 and assigns a score of 1 directly; Form6_Load sets it to 0.
    ''' </summary>
    Dim shft_count As Integer
    ''' <summary>
    ''' Zoom factor applied to pic_w and pic_h; 1 means unzoomed, changed in 0.2 steps by Button3
    ''' and Button6.
    ''' </summary>
    Dim sc_bar As Double
    ''' <summary>
    ''' groupe01 and groupe02 are the first and last groups that pctSource00_Paint outlines; a value
    ''' of 0 gives an all-zero rectangle from get_g_rect.
    ''' </summary>
    Dim groupe01 As Integer
    Dim groupe02 As Integer
    ''' <summary>
    ''' Paint mode for pctSource00_Paint: 0 no overlay, 1 red box from groupe01 to groupe02, 2 lime
    ''' box for the first click of a Shift/Ctrl selection, 3 both halves of a selection that runs
    ''' into the next block.
    ''' </summary>
    Dim paint_flg As Integer
    Dim start_cell As cell_poit
    Dim end_cell As cell_poit
    ''' <summary>
    ''' Working groups at indexes 1..l_groupe_count: column 1 is the first answer number, column 2
    ''' the last answer number, column 3 the score code (0 means unscored; 10000 and above are
    ''' combined codes decoded by set_sum).
    ''' </summary>
    Dim l_groupe(333, 3) As Integer
    Dim l_groupe_count As Integer
    Dim pic_w As Integer
    Dim pic_h As Integer
    ''' <summary>
    ''' Snapshot that do_quit copies back into l_groupe when the edits are discarded.
    ''' </summary>
    Dim groupe_org(304, 3) As Integer
    Dim groupe_count_org As Integer
    Dim mouse_down As Boolean
    ''' <summary>
    ''' groupe_handle1 is the group where the drag started, groupe_handle2 the group under the
    ''' pointer or at the release point; 0 means none, and MouseUp sets both to -999 after a
    ''' committed merge.
    ''' </summary>
    Dim groupe_handle1 As Integer
    Dim groupe_handle2 As Integer
    Dim no_groupe_handle2 As cell_poit
    ''' <summary>
    ''' Per-row text used by set_sheet_dat and set_groupe: a score string on a group's first row,
    ''' ":" on its following rows, two spaces on rows outside any scored group.
    ''' </summary>
    Dim sheet_dat(333) As String
    ''' <summary>
    ''' True while disp_groupe is rebuilding the bitmap, so pctSource00_Paint draws nothing until
    ''' the new image is in place.
    ''' </summary>
    Dim flg As Boolean
    ''' <summary>
    ''' Bitmap shown in pctSource00 after the first disp_groupe call; disp_groupe disposes the
    ''' previous one before making the next.
    ''' </summary>
    Dim bmp As Bitmap
    Dim haiten_place As groupe_rect
    ''' <summary>
    ''' First group of a two-click Shift/Ctrl selection, kept between the two MouseDown events.
    ''' </summary>
    Dim tmp_groupe_handle As Integer
    ''' <summary>
    ''' The value "CCCCCC" asks the next Paint to clear groupe01 and groupe02 once, after a
    ''' cancelled selection.
    ''' </summary>
    Dim c_flg As String
    ''' <summary>
    ''' Confirms and commits. When answers have already been marked (Form1.kekka_su &gt; 0), the
    ''' user must accept with OK; otherwise do_quit discards the edits. Scored groups are then
    ''' packed in order into Form1.groupe, the slots after them up to 333 are zeroed, and Form1's
    ''' controls are re-enabled as this form closes. Unscored groups are dropped, so five groups
    ''' scored 2, 0, 3, 0, 1 become three entries.
    ''' </summary>
    Private Sub end_()
        Dim msgg As String
        Dim ret As Integer
        Dim ix As Integer
        Dim li As Integer
        Dim gno As Integer

        msgg = "答案（" & Str(Form1.kekka_su) & "枚)の採点が終わっています。" & Chr(13) & Chr(10) & "配点変更されたので再び採点しなおすことが必要と思われます。"
        msgg = msgg & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "※配点変更を確定する場合ＯＫをクリックしてください。"
        msgg = msgg & Chr(13) & Chr(10) & "※キャンセルをクリックすると変更が無効になります。"
        If Form1.kekka_su > 0 Then
            ' Style 1 shows OK and Cancel; a return of 2 is Cancel.
            ret = MsgBox(msgg, 1)
            If ret = 2 Then
                Form1.Panel7.Enabled = True
                do_quit()
                Exit Sub
            End If

            ' Tells Form1 that the grouping changed after marking had already been done.
            Form1.groupe_cng = True

        End If
        gno = 0
        For li = 1 To l_groupe_count
            If l_groupe(li, 3) > 0 Then

                gno = gno + 1

                For ix = 1 To 3
                    Form1.groupe(gno, ix) = l_groupe(li, ix)
                Next ix
            End If

        Next li
        ' Form1 gets the packed count before l_groupe_count itself is shrunk to it.
        Form1.groupe_count = gno
        l_groupe_count = gno
        If l_groupe_count < 333 Then
            For li = l_groupe_count + 1 To 333
                For ix = 1 To 3
                    Form1.groupe(li, ix) = 0
                Next ix
            Next li
        End If



        Form1.Enabled = True
        Form1.haiten_ok = True

        Form1.LinkLabel13.Enabled = True
        Form1.LinkLabel5.Enabled = True
        Form1.LinkLabel15.Enabled = True
        Me.Close()
        Form1.WindowState = FormWindowState.Maximized
        Form1.Show()
        Form1.Panel7.Visible = False
        Form1.Panel7.Enabled = True
        Form1.LinkLabel9.Enabled = True

    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        end_()
    End Sub

    ''' <summary>
    ''' Order matters here: the group list and panel sizes are set before set_sum and disp_groupe,
    ''' and the image is loaded before disp_groupe, because disp_groupe disposes the image it
    ''' replaces.
    ''' </summary>
    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim ix As Integer
        Dim gx As Integer
        Dim gino As Integer
        Dim gx_start As Integer
        Dim lx As Integer
        Dim groupe_flg As Boolean = False
        paint_flg = 0
        disp_groupe_done = 0
        shft_count = 0
        c_flg = ""
        VScrollBar1.Hide()
        HScrollBar1.Hide()


        flg = False
        ' With no groups from Form1, a fresh list is built below; in the RadioButton11 mode it is
        ' later replaced by one 1-point group per row.
        l_groupe_count = Form1.groupe_count
        If l_groupe_count < 1 Then
            groupe_flg = True
        End If
        ' RadioButton11 selects the mode without scores: disp_groupe hides plain score labels
        ' because GroupBox3 is visible, and Dialog1 is reduced to its RadioButton5/6 row.
        If Form1.RadioButton11.Checked = True Then
            GroupBox4.Hide()
            GroupBox3.Visible = True
            GroupBox1.Visible = False
            Panel2.Visible = True
            Dialog1.RadioButton5.Enabled = True
            Dialog1.RadioButton5.Visible = True
            Dialog1.GroupBox1.Visible = False
            Dialog1.Width = 295
            Dialog1.Height = 120
            Dialog1.RadioButton5.Top = 30
            Dialog1.RadioButton6.Top = 30
            Text = "アンケート回答欄の指定"
        Else

            GroupBox1.Left = GroupBox3.Left
            GroupBox4.Left = Panel2.Left
            GroupBox1.Visible = True
            GroupBox3.Visible = False
            Panel2.Height = Me.Height
            Panel2.Visible = True
            Dialog1.RadioButton5.Enabled = False
            Dialog1.RadioButton5.Visible = False
            Dialog1.GroupBox1.Visible = True
            Dialog1.Width = 295
            Dialog1.Height = 272

            Text = "配点"
            GroupBox4.Visible = True
            ' Steps GroupBox4 one pixel at a time to a final Left of about Me.Width minus 1.1
            ' times its own width; only the end position remains.
            gx_start = GroupBox4.Left
            For gx = gx_start To Me.Width - GroupBox4.Width * 1.1
                GroupBox4.Left = gx
            Next gx

        End If
        ' Existing groups are copied from Form1. Otherwise each row of Form1.ListBox1 whose flag
        ' string contains a "1" becomes its own unscored one-row group, numbered from 1 by list
        ' position.
        If l_groupe_count > 0 Then
            For gino = 1 To l_groupe_count
                For ix = 1 To 3
                    l_groupe(gino, ix) = Form1.groupe(gino, ix)
                Next ix
            Next gino
        Else
            l_groupe_count = 0
            If Form1.ListBox1.Items.Count > 0 Then
                For lx = 0 To Form1.ListBox1.Items.Count - 1
                    If InStr(Form1.ListBox1.Items(lx), "1") > 0 Then
                        l_groupe_count = l_groupe_count + 1
                        l_groupe(l_groupe_count, 1) = lx + 1
                        l_groupe(l_groupe_count, 2) = lx + 1
                        l_groupe(l_groupe_count, 3) = 0
                    End If
                Next lx
            End If
        End If
        Label10.Text = l_groupe_count

        Panel1.Width = Form1.pctSource.Width
        Panel1.Height = Form1.pctSource.Height
        VScrollBar1.Height = Panel1.Height - HScrollBar1.Height
        HScrollBar1.Width = Panel1.Width - VScrollBar1.Width

        ' Panel2 sits just right of the image panel, 1% of its width away.
        Panel2.Left = Panel1.Left + (Panel1.Width * 1.01)
        GroupBox2.Left = Panel2.Left
        groupe_handle1 = 0
        groupe_handle2 = 0
        set_sum()

        ' The file image is shown only until disp_groupe swaps in Form1.pctSource's image and
        ' disposes this one.
        pctSource00.Image = Image.FromFile(Form1.parameter)
        ' Unzoomed size, the base for sc_bar scaling.
        pic_w = pctSource00.Width
        pic_h = pctSource00.Height
        sc_bar = 1
        disp_groupe_done = 0
        If groupe_flg And Form1.RadioButton11.Checked = True Then
            set_a_point_for_all()
            set_a_line_for_all()

        End If
        disp_groupe()

    End Sub
    ''' <summary>
    ''' Turns a cell position into an answer number the same way get_kaitouran_no does, but it finds
    ''' the block by comparing x1 with Form1.border_x and does not range-check y1; it returns 0 when
    ''' x1 lies in no block. Example: with TextBox8 = 28 (25 answers per block), x1 in block 2 and
    ''' y1 = 5 give 1*25 + 5 - 2 = 28.
    ''' </summary>
    Private Function haiten_ban(ByVal x1 As Integer, ByVal y1 As Integer) As Integer
        Dim in1 As Integer

        For in1 = 1 To Form1.border_count
            If x1 >= Form1.border_x(in1, 1) And x1 <= Form1.border_x(in1, 2) Then
                Exit For
            End If
        Next in1
        If in1 > Form1.border_count Then

            Return (0)
        End If

        Return ((in1 - 1) * (Val(Form1.TextBox8.Text) - 3) + y1 - 2)


    End Function

    ''' <summary>
    ''' Writes l_groupe into sheet_dat rows 1..300. A scored group spanning rows 4..6 with score 3
    ''' gives "3", ":", ":" there, and unscored groups leave two spaces.
    ''' </summary>
    Private Sub set_sheet_dat()
        Dim gi As Integer
        Dim gl As Integer
        Dim gx1 As Integer
        Dim gx2 As Integer
        Dim ix As Integer

        For gi = 1 To 300
            Me.sheet_dat(gi) = "  "
        Next gi
        ' Finds the first scored group; when there is none, every row stays blank.
        For gi = 1 To Me.l_groupe_count
            If Me.l_groupe(gi, 3) > 0 Then
                Exit For
            End If
        Next gi
        If gi > Me.l_groupe_count Then
        Else
            For gl = gi To Me.l_groupe_count
                If Me.l_groupe(gl, 3) > 0 Then
                    gx1 = Me.l_groupe(gl, 1)
                    Me.sheet_dat(gx1) = LTrim(Str(Me.l_groupe(gl, 3)))
                    gx2 = Me.l_groupe(gl, 2)
                    If gx2 - gx1 > 0 Then
                        For ix = gx1 + 1 To gx2
                            Me.sheet_dat(ix) = ":"
                        Next ix
                    End If
                End If
            Next gl

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds l_groupe from sheet_dat, the reverse of set_sheet_dat. Each group starts at a row
    ''' whose value is non-zero and runs up to the row before the next positive value or blank row.
    ''' Rows holding ":" have value 0, so they extend the group. Start rows are searched only in
    ''' rows 1..100.
    ''' </summary>
    Private Sub set_groupe(ByVal v As String)

        Dim gi As Integer
        Dim gx1 As Integer
        Dim gx2 As Integer
        Dim sg As String

        Me.l_groupe_count = 0

        For gi = 1 To 300
            For gx1 = 1 To 3
                Me.l_groupe(gi, gx1) = 0
            Next gx1
        Next gi
        gx1 = 1
10:
        ' Label 10 restarts the scan at gx1, the row after the group just closed.
        For gi = gx1 To 100
            If Val(Me.sheet_dat(gi)) <> 0 Then
                Exit For
            End If
        Next
        If gi > 100 Then
            Exit Sub
        End If
        gx2 = gi + 1
        If gx2 > 300 Then
            Me.l_groupe_count = Me.l_groupe_count + 1
            Me.l_groupe(Me.l_groupe_count, 1) = gi
            Me.l_groupe(Me.l_groupe_count, 2) = 300
            Me.l_groupe(Me.l_groupe_count, 3) = Val(v)
            Exit Sub
        End If
        Do
            sg = LTrim(RTrim(Me.sheet_dat(gx2)))

            ' A blank row or another score ends the current group; the score string is converted
            ' to Integer on assignment.
            If Val(sg) > 0 Or sg = "" Then
                Me.l_groupe_count = Me.l_groupe_count + 1
                Me.l_groupe(Me.l_groupe_count, 1) = gi
                Me.l_groupe(Me.l_groupe_count, 2) = gx2 - 1
                Me.l_groupe(Me.l_groupe_count, 3) = Me.sheet_dat(gi)
                gx1 = gx2

                GoTo 10
            End If
            gx2 = gx2 + 1
            ' Running past row 300 closes the last group at row 300.
            If gx2 > 300 Then
                Me.l_groupe_count = Me.l_groupe_count + 1
                Me.l_groupe(Me.l_groupe_count, 1) = gi
                Me.l_groupe(Me.l_groupe_count, 2) = 300
                Me.l_groupe(Me.l_groupe_count, 3) = Me.sheet_dat(gi)
                Exit Do
            End If

        Loop

    End Sub
    ''' <summary>
    ''' Maps a mouse position on pctSource00 to a grid cell by inverting the grid's two basis
    ''' vectors. The point is scaled to image pixels and made relative to corner 1. It is then
    ''' solved with the 2x2 inverse whose determinant is matome; Int floors the fractional cell, and
    ''' the +1 makes indexes start at 1. Example: u = (20,0), v = (0,30) and an offset of (45,70)
    ''' give matome 600, i = Int(1 + 45*30/600) = 3 and j = Int(1 + 70*20/600) = 3.
    ''' </summary>
    Private Function get_no_of_cell(ByVal x As Integer, ByVal y As Integer) As cell_poit
        Dim pict_x As Integer  ' ピクチャー上の座標に変換
        Dim pict_y As Integer  ' ピクチャー上の座標に変換

        ' Scales control coordinates to image pixels, which differ once the zoom buttons resize
        ' the control; the result is rounded to Integer.
        pict_x = x * pctSource00.Image.Width / pctSource00.Width
        pict_y = y * pctSource00.Image.Height / pctSource00.Height

        Dim i As Integer
        Dim j As Integer

        Dim matome As Double
        matome = Form1.ux * Form1.vy - Form1.vx * Form1.uy

        Dim c_x As Integer
        Dim c_y As Integer


        c_x = pict_x - Form1.corner_x(1)
        c_y = pict_y - Form1.corner_y(1)


        i = Int(1 + ((c_x * Form1.vy - c_y * Form1.vx) / matome))
        j = Int(1 + ((-c_x * Form1.uy + c_y * Form1.ux) / matome))

        get_no_of_cell.cell_i = i
        get_no_of_cell.cell_j = j

    End Function
    ''' <summary>
    ''' Forward map from a cell to the pixel of its top-left corner: corner 1 + u*(i-1) + v*(j-1).
    ''' Cells outside 1..1+TextBox9 across or 1..TextBox8 down return (0,0). Allowing one column
    ''' past TextBox9 lets get_kaitou_ran_bit_r_zahyou address the right edge of a block's last
    ''' column.
    ''' </summary>
    Private Function get_bit_zahyou(ByVal cell As cell_poit) As bit_zahyou
        get_bit_zahyou.b_x = 0
        get_bit_zahyou.b_y = 0


        If cell.cell_i < 1 Or _
          cell.cell_j < 1 Or _
          cell.cell_i > 1 + Val(Form1.TextBox9.Text) Or _
          cell.cell_j > Val(Form1.TextBox8.Text) Then
            Exit Function
        End If


        get_bit_zahyou.b_x = Form1.corner_x(1) + Form1.ux * (cell.cell_i - 1) + Form1.vx * (cell.cell_j - 1)
        get_bit_zahyou.b_y = Form1.corner_y(1) + Form1.uy * (cell.cell_i - 1) + Form1.vy * (cell.cell_j - 1)

    End Function
    ''' <summary>
    ''' Returns the first group whose row range holds the answer number under the cell, or 0 when
    ''' the cell is on no answer row or no group covers it.
    ''' </summary>
    Private Function get_g_no(ByVal cp As cell_poit) As Integer
        Dim kono As Integer
        Dim ic As Integer
        get_g_no = 0

        kono = get_kaitouran_no(cp)

        If kono = 0 Then
            Exit Function
        End If
        For ic = 1 To l_groupe_count
            If kono >= l_groupe(ic, 1) And kono <= l_groupe(ic, 2) Then
                GoTo 10
            End If
        Next ic

        Exit Function
10:

        get_g_no = ic

    End Function
    ''' <summary>
    ''' Top-left pixel of an answer row. The block is Int((n-1)/(TextBox8-3))+1, the column is that
    ''' block's left border, and the row is the position within the block plus 2, skipping the first
    ''' two grid rows. Example with 25 answers per block: n = 28 is block 2, position 3, so the cell
    ''' is (border_x(2,1), 5).
    ''' </summary>
    Private Function get_kaitou_ran_bit_zahyou(ByVal kaitou_no As Integer) As bit_zahyou
        Dim x_1 As cell_poit
        Dim ix As Integer
        Dim iy As Integer
        Dim ic As Integer

        ix = kaitou_no
        ic = Int((ix - 1) / (Val(Form1.TextBox8.Text) - 3)) + 1
        ix = Form1.border_x(ic, 1)
        iy = kaitou_no - ((ic - 1) * (Val(Form1.TextBox8.Text) - 3))

        x_1.cell_i = ix
        x_1.cell_j = iy + 2

        get_kaitou_ran_bit_zahyou = get_bit_zahyou(x_1)

    End Function
    ''' <summary>
    ''' Bottom-right pixel of an answer row: one column past the block's right border and one row
    ''' below the answer, so a box from get_kaitou_ran_bit_zahyou to this point covers the whole
    ''' row. The block is chosen from kaitou_no before the +1, so a block's last answer stays in
    ''' that block.
    ''' </summary>
    Private Function get_kaitou_ran_bit_r_zahyou(ByVal kaitou_no As Integer) As bit_zahyou
        Dim x_1 As cell_poit
        Dim ix As Integer
        Dim iy As Integer
        Dim ic As Integer

        ix = kaitou_no
        ic = Int((ix - 1) / (Val(Form1.TextBox8.Text) - 3)) + 1

        ix = Form1.border_x(ic, 2) + 1
        iy = kaitou_no - ((ic - 1) * (Val(Form1.TextBox8.Text) - 3)) + 1

        x_1.cell_i = ix
        x_1.cell_j = iy + 2

        get_kaitou_ran_bit_r_zahyou = get_bit_zahyou(x_1)

    End Function
    ''' <summary>
    ''' Bounding box of group gn, from the top-left of its first row to the bottom-right of its last
    ''' row. When those rows lie in different blocks, the corners come from different columns, which
    ''' is why disp_groupe draws such groups in two parts.
    ''' </summary>
    Private Function get_g_rect(ByVal gn As Integer) As groupe_rect

        Dim k1 As Integer
        Dim b1 As bit_zahyou
        Dim b2 As bit_zahyou
        get_g_rect.g_x0 = 0
        get_g_rect.g_x1 = 0
        get_g_rect.g_y0 = 0
        get_g_rect.g_y1 = 0

        If gn <= 0 Or gn > l_groupe_count Then
            Exit Function
        End If

        k1 = l_groupe(gn, 1)  ' リクエストされたグループの 1番目の解答欄ナンバー

        b1 = get_kaitou_ran_bit_zahyou(k1)

        k1 = l_groupe(gn, 2)  '　グループの最後のナンバー

        b2 = get_kaitou_ran_bit_r_zahyou(k1)

        get_g_rect.g_x0 = b1.b_x
        get_g_rect.g_x1 = b2.b_x
        get_g_rect.g_y0 = b1.b_y
        get_g_rect.g_y1 = b2.b_y
    End Function
    ''' <summary>
    ''' Answer number of a cell. Rows 3..TextBox8-1 of each block are answer rows, so with TextBox8
    ''' = 28 a block holds 25 answers and cell j = 3 in block 2 is answer 26. Cells outside any
    ''' block or on other rows give 0.
    ''' </summary>
    Private Function get_kaitouran_no(ByVal cell As cell_poit) As Integer
        Dim i As Integer
        Dim knsu As Integer
        knsu = Val(Form1.TextBox8.Text)
        get_kaitouran_no = 0


        If cell.cell_j <= 2 Or cell.cell_j >= knsu Then
            Exit Function
        End If

        knsu = knsu - 3

        For i = 1 To Form1.border_count
            If Form1.border_x(i, 1) <= cell.cell_i And cell.cell_i <= Form1.border_x(i, 2) Then
                GoTo okok
            End If
        Next i
        Exit Function
okok:

        get_kaitouran_no = ((i - 1) * knsu) + cell.cell_j - 2

    End Function

    Private Sub pctSource00_Disposed(sender As Object, e As EventArgs) Handles pctSource00.Disposed

    End Sub

    Private Sub pctSource00_DragLeave(sender As Object, e As EventArgs) Handles pctSource00.DragLeave

    End Sub

    ''' <summary>
    ''' Starts a selection on the group under the pointer. Without Shift or Ctrl, it becomes a
    ''' one-group red box (paint_flg 1) that MouseMove extends. With Shift or Ctrl held, the first
    ''' click marks the group (paint_flg 2) and returns. The next such click sets paint_flg 3, with
    ''' the first group kept in tmp_groupe_handle, for a selection that continues into the next
    ''' block.
    ''' </summary>
    Private Sub pctSource_MouseDown(sender As Object, e As MouseEventArgs) Handles pctSource00.MouseDown
        Dim sd As Short
        Dim sd_r As Short
        Dim cd As Short
        Dim cd_r As Short
        haiten_place.g_x0 = 0
        haiten_place.g_x1 = 0
        haiten_place.g_y0 = 0
        haiten_place.g_y1 = 0
        mouse_down = True
        If e.Button = Windows.Forms.MouseButtons.Left Then    ' 連続読み取り対象場所指定
            sd = GetAsyncKeyState(Keys.LShiftKey)
            sd_r = GetAsyncKeyState(Keys.RShiftKey)
            cd = GetAsyncKeyState(Keys.LControlKey)
            cd_r = GetAsyncKeyState(Keys.RControlKey)



            start_cell = get_no_of_cell(e.X, e.Y)
            end_cell = start_cell

            groupe_handle1 = get_g_no(start_cell)

            If groupe_handle1 > 0 Then


                groupe_handle2 = groupe_handle1
                groupe01 = groupe_handle1
                groupe02 = groupe_handle2
                ' All four states non-negative means no Shift or Ctrl key is down.
                If sd >= 0 And sd_r >= 0 And cd >= 0 And cd_r >= 0 Then
                    paint_flg = 1
                    pctSource00.Refresh()



                Else
                    ' paint_flg below 2 means this is the first modified click of the pair.
                    If paint_flg < 2 Then
                        paint_flg = 2
                        groupe01 = groupe_handle1
                        groupe02 = groupe_handle2
                        tmp_groupe_handle = groupe01
                        pctSource00.Refresh()

                        Exit Sub

                    End If
                    paint_flg = 3
                    groupe01 = tmp_groupe_handle
                    groupe02 = groupe_handle1
                    pctSource00.Refresh()
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Extends a plain drag. While the left button is down and no modifier is held, groupe_handle2
    ''' follows the group under the pointer, and Paint draws the red box from groupe_handle1 to it.
    ''' Holding Shift or Ctrl, or moving with the button up, clears both handles.
    ''' </summary>
    Private Sub pctSource00_MouseMove(sender As Object, e As MouseEventArgs) Handles pctSource00.MouseMove
        Dim sd As Short
        Dim sd_r As Short
        Dim cd As Short
        Dim cd_r As Short
        Dim gx1 As Integer
        Dim g1 As Integer
        Dim g2 As Integer

        sd = GetAsyncKeyState(Keys.LShiftKey)
        sd_r = GetAsyncKeyState(Keys.RShiftKey)
        cd = GetAsyncKeyState(Keys.LControlKey)
        cd_r = GetAsyncKeyState(Keys.RControlKey)
        If sd < 0 Or sd_r < 0 Or cd < 0 Or cd_r < 0 Then
            Me.groupe_handle2 = 0
            Me.groupe_handle1 = 0
            Exit Sub
        End If
        If Me.mouse_down = False Then
            Me.groupe_handle2 = 0
            Me.groupe_handle1 = 0
            Exit Sub
        End If
        Me.haiten_place.g_x0 = 0
        Me.haiten_place.g_x1 = 0
        Me.haiten_place.g_y0 = 0
        Me.haiten_place.g_y1 = 0
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.start_cell = Me.get_no_of_cell(e.X, e.Y)
            Me.end_cell = Me.start_cell
            Me.groupe_handle2 = Me.get_g_no(Me.start_cell)
        End If

        ' Off any group, the current cell is kept in no_groupe_handle2.
        If Me.groupe_handle2 = 0 Then
            Me.start_cell = Me.get_no_of_cell(e.X, e.Y)
            Me.end_cell = Me.start_cell

            Me.no_groupe_handle2 = Me.end_cell

        End If
        paint_flg = 1
        Me.groupe01 = Me.groupe_handle1
        Me.groupe02 = Me.groupe_handle2

        ' A plain drag may not cross blocks. The block index of the start group's first row is
        ' compared with that of the end group's last row; with 25 rows per block, rows 24 and 27
        ' give 0 and 1. In that case both handles are cleared and the red box collapses to zero
        ' size.
        gx1 = Val(Form1.TextBox15.Text) - 3
        g1 = Int((Me.l_groupe(Me.groupe_handle1, 1) - 1) / gx1)
        g2 = Int((Me.l_groupe(Me.groupe_handle2, 2) - 1) / gx1)
        If g1 <> g2 Then
            Me.groupe_handle1 = 0
            Me.groupe_handle2 = 0
            Me.groupe01 = Me.groupe_handle1
            Me.groupe02 = Me.groupe_handle2
        End If
        Me.pctSource00.Refresh()

    End Sub
    ''' <summary>
    ''' Redraws all scored groups onto a copy of Form1.pctSource's image and shows it in
    ''' pctSource00. A group within one block gets a green outline. A group whose rows run into the
    ''' next block gets two lime outlines, one for the active rows at the end of the first block and
    ''' one for the active rows at the start of its last block, joined by a line. Each group's score
    ''' code is then written as a label at x_g0, y_g0.
    ''' </summary>
    Private Sub disp_groupe()
        Dim iz As groupe_rect
        Dim i As Integer
        Dim zahyou As Integer
        Dim y As Single
        Dim x As Single
        Dim h As Single
        Dim w As Single
        Dim x_g As Integer

        Dim x_g0 As Integer
        Dim y_g0 As Integer
        Dim x_g1 As Single
        Dim y_g1 As Single
        Dim group_row_bera_0 As Integer
        Dim group_row_bera_1 As Integer
        Dim haiten_no_0 As Integer
        Dim haiten_no_1 As Integer
        Dim tmp_0 As Integer
        Dim tmp_1 As Integer
        Dim first_row_org As Integer
        Dim ii As Integer
        Dim dd As String
        Dim c_height As Integer

        With Form1
            Dim p_1 As New Pen(Drawing.Color.Green)
            Dim p_2 As New Pen(Drawing.Color.Lime)
            Dim p_3 As New Pen(Drawing.Color.OrangeRed)
            Dim Km_hei As Double
            Dim Km_wid As Double
            Dim gr As Graphics
            Dim f As New Font("ＭＳ ゴシック", 9, FontStyle.Bold)

            Me.paint_flg = 0

            p_2.Width = 4
            p_1.Width = 4
            p_3.Width = 4
            Dim loaded As Image = Me.pctSource00.Image
            ' Form1's image is swapped in before the old image is disposed, so pctSource00 never
            ' holds a disposed image.
            Me.pctSource00.Image = Form1.pctSource.Image
            ' The image shown until now goes: before the first bitmap, the one Form6_Load read from the file.
            If bmp Is Nothing Then
                loaded.Dispose()
            Else
                bmp.Dispose()
            End If
            ' New Bitmap copies Form1's image, so drawing on it leaves Form1.pctSource unchanged.
            bmp = New Bitmap(Me.pctSource00.Image)
            flg = True
            gr = Graphics.FromImage(bmp)
            x_g0 = 0


            ' Km_hei and Km_wid are one cell's height and width in image pixels, used for insets,
            ' label offsets and font size.
            Km_hei = (.corner_y(2) - .corner_y(1)) / Val(.TextBox8.Text)

            Km_wid = (.corner_x(4) - .corner_x(1)) / Val(.TextBox9.Text)
            ' Scales the 9-point font so its height follows the cell height: a 30-pixel cell and a
            ' 12-pixel font height give Int(9*2.5 + 0.5) = 23 points.
            c_height = Int(9 * (Km_hei / f.Height) + 0.5)
            f.Dispose()
            f = New System.Drawing.Font("ＭＳ ゴシック", c_height, FontStyle.Bold)
            zahyou = 0 ' 配点設定値


            ' Keeps the outline about 3.5 screen pixels wide whatever the ratio of image size to
            ' control size.
            p_1.Width = Int(3.5 * bmp.Width / Me.pctSource00.Width + 0.5)
            If Me.disp_groupe_done = 0 Then
                Me.disp_groupe_done = 1
                p_1.Width = p_1.Width / 2
            End If

            x_g = Val(Form1.TextBox15.Text) - 3
            For i = 1 To Me.l_groupe_count
                If Me.l_groupe(i, 3) <= 0 Then
                    Continue For
                End If
                iz = get_g_rect(i)
                y = Int(iz.g_y0)
                x = Int(iz.g_x0 + 0.2 * Km_wid)
                h = Int(iz.g_y1 - iz.g_y0)
                w = Int(iz.g_x1 - iz.g_x0 - 0.2 * Km_wid)

                ' bera_0 is the last answer number of the first row's block, and bera_1 the last
                ' answer of the block before the last row's block. bera_0 <= bera_1 means the
                ' group runs into a later block; with 25 per block, rows 23..27 give 25 and 25.
                group_row_bera_0 = x_g + (x_g * Int((Me.l_groupe(i, 1) - 1) / x_g))
                group_row_bera_1 = x_g * Int((Me.l_groupe(i, 2) - 1) / x_g)

                If group_row_bera_0 <= group_row_bera_1 Then
                    haiten_no_0 = Me.l_groupe(i, 1)

                    tmp_0 = x_g + Int((haiten_no_0 - 1) / x_g) * x_g
                    haiten_no_1 = Me.l_groupe(i, 2)


                    ' First part: walk from the first row to the end of its block and outline the
                    ' rows up to the first one without a "1" flag, or up to the block end. ii
                    ' keeps the last row drawn, and x_g1,y_g1 keep the top-right corner for the
                    ' joining line. l_groupe(i,2) is changed so that get_g_rect covers just this
                    ' part.
                    For tmp_1 = haiten_no_0 To tmp_0

                        dd = Form1.ListBox1.Items.Item(tmp_1 - 1)
                        If InStr(dd, "1") = 0 Then
                            Me.l_groupe(i, 2) = tmp_1 - 1
                            ii = tmp_1 - 1
                            iz = get_g_rect(i)
                            y = Int(iz.g_y0)
                            x = Int(iz.g_x0 + 0.2 * Km_wid)
                            x_g0 = x + Km_wid / 2
                            y_g0 = y + 1

                            h = Int(iz.g_y1 - iz.g_y0) - p_2.Width / 2
                            w = Int(iz.g_x1 - iz.g_x0 - 0.2 * Km_wid)


                            p_2.Color = Drawing.Color.Lime

                            p_2.Width = p_1.Width
                            x_g1 = x + w
                            y_g1 = y
                            y = y + p_2.Width / 2
                            gr.DrawRectangle(p_2, x, y, w, h)

                            Exit For
                        Else
                            If tmp_1 = tmp_0 Then

                                Me.l_groupe(i, 2) = tmp_1
                                iz = get_g_rect(i)
                                y = Int(iz.g_y0)
                                x = Int(iz.g_x0 + 0.2 * Km_wid)
                                h = Int(iz.g_y1 - iz.g_y0)
                                w = Int(iz.g_x1 - iz.g_x0 - 0.2 * Km_wid)


                                p_2.Color = Drawing.Color.Lime

                                p_2.Width = p_1.Width
                                x_g1 = x + w
                                y_g1 = y
                                y = y + p_2.Width / 2
                                h = h - p_2.Width / 2
                                gr.DrawRectangle(p_2, x, y, w, h)
                                ii = tmp_1
                                x_g0 = x + Km_wid / 2
                                y_g0 = y + 1
                                Exit For
                            End If
                        End If


                    Next

                    ' Second part: restore the true last row, then, starting at the first row of
                    ' the last row's block, find the first active row and the run of active rows
                    ' after it.
                    Me.l_groupe(i, 2) = haiten_no_1

                    first_row_org = Me.l_groupe(i, 1)
                    tmp_0 = 1 + x_g * Int((haiten_no_1 - 1) / x_g)

                    Me.l_groupe(i, 1) = tmp_0
                    For tmp_1 = tmp_0 To haiten_no_1
                        dd = Form1.ListBox1.Items.Item(tmp_1 - 1)
                        If InStr(dd, "1") > 0 Then
                            Exit For
                        End If
                    Next

                    ' With no active row in the last block, the group is left covering
                    ' first_row_org..ii, the rows drawn in the first part.
                    If tmp_1 = haiten_no_1 + 1 Then

                        Me.l_groupe(i, 1) = first_row_org
                        Me.l_groupe(i, 2) = ii


                    Else


                        Me.l_groupe(i, 1) = tmp_1

                        For tmp_0 = tmp_1 To haiten_no_1

                            dd = Form1.ListBox1.Items.Item(tmp_0 - 1)

                            If InStr(dd, "1") = 0 Then
                                Exit For
                            End If
                        Next


                        ' The run ends at haiten_no_1 when every row up to it is active, otherwise
                        ' at the row before the first inactive one.
                        If tmp_0 = haiten_no_1 + 1 Then

                            Me.l_groupe(i, 2) = haiten_no_1
                        Else
                            Me.l_groupe(i, 2) = tmp_0 - 1

                        End If


                    End If

                    iz = get_g_rect(i)
                    y = Int(iz.g_y0)
                    x = Int(iz.g_x0 + 0.2 * Km_wid)

                    h = Int(iz.g_y1 - iz.g_y0)
                    w = Int(iz.g_x1 - iz.g_x0 - 0.2 * Km_wid)


                    p_2.Width = p_1.Width

                    y = y + p_2.Width / 2
                    h = h - p_2.Width / 2
                    gr.DrawRectangle(p_2, x, y, w, h)
                    Me.paint_flg = 0
                    ' Only the first row is restored; l_groupe(i,2) keeps the end of the drawn
                    ' run, so later calls and the commit see that value.
                    Me.l_groupe(i, 1) = first_row_org
                    gr.DrawLine(p_2, x_g1, y_g1, x, y)

                Else

                    iz = get_g_rect(i)
                    y = Int(iz.g_y0)
                    x = Int(iz.g_x0 + 0.2 * Km_wid)
                    h = Int(iz.g_y1 - iz.g_y0)
                    w = Int(iz.g_x1 - iz.g_x0 - 0.2 * Km_wid)

                    ' Single-block group: the label origin is half a cell right of the outline's
                    ' left edge.
                    x_g0 = x + Km_wid / 2
                    y_g0 = y + 2

                    y = y + p_2.Width / 2
                    h = h - p_2.Width / 2

                    gr.DrawRectangle(p_1, x, y, w, h)
                    x = x + w * 0.5
                    y = y + p_1.Width
                End If
                zahyou = Me.l_groupe(i, 3)

                ' Codes from 10000 get a two-line label instead of a plain number. The amount
                ' shown is the code minus its base, so 10003 shows 3, and the second line sits 0.8
                ' of a cell lower.
                If zahyou >= 10000 And zahyou < 22000 Then

                    If zahyou < 20000 Then
                        gr.DrawString("★交換可", f, Brushes.Blue, x_g0, y_g0)
                        gr.DrawString("それぞれ" & RTrim(LTrim(Str(zahyou - 10000))), f, Brushes.Red, x_g0, y_g0 + (0.8 * Km_hei))
                    Else

                        gr.DrawString("★交換可", f, Brushes.Blue, x_g0, y_g0)
                        gr.DrawString(" 両方で" & RTrim(LTrim(Str(zahyou - 20000))), f, Brushes.Red, x_g0, y_g0 + (0.8 * Km_hei))


                    End If


                    Continue For

                End If

                If zahyou >= 22000 Then
                    If zahyou >= 24000 Then
                        gr.DrawString("◆交換可", f, Brushes.Blue, x_g0, y_g0)
                        gr.DrawString("３つで" & RTrim(LTrim(Str(zahyou - 24000))), f, Brushes.Red, x_g0, y_g0 + (0.8 * Km_hei))

                    Else

                        gr.DrawString("◆交換可", f, Brushes.Blue, x_g0, y_g0)
                        gr.DrawString("それぞれ" & RTrim(LTrim(Str(zahyou - 22000))), f, Brushes.Red, x_g0, y_g0 + (0.8 * Km_hei))
                    End If

                    Continue For
                End If
                ' In the RadioButton11 mode GroupBox3 is visible, and plain scores are not drawn.
                If GroupBox3.Visible = True Then
                    Continue For
                End If
                gr.DrawString(RTrim(LTrim(Str(zahyou))), f, Brushes.Red, x_g0, y_g0)


            Next i

            c_height = Int(10.2 * (Km_hei / f.Height) + 0.5)
            f.Dispose()
            f = New System.Drawing.Font("ＭＳ ゴシック", c_height, FontStyle.Bold)
            ' gr is released before bmp is shown, and flg turns false only once the new image is
            ' in place, so Paint resumes on it.
            gr.Dispose()
            Me.pctSource00.Image = bmp
            flg = False

            p_1.Dispose()
            p_2.Dispose()
            p_3.Dispose()
            f.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Finishes a selection and asks for its score. The group under the release point becomes the
    ''' end, and the two are swapped if needed. Excluded rows inside the range can be restored from
    ''' Form1.ListBox2, and Dialog1 then supplies a value. -999 and -7777 split the range into one
    ''' unscored group per row; any other value merges the selected groups into one group with that
    ''' score code.
    ''' </summary>
    Private Sub pctSource00_MouseUp(sender As Object, e As MouseEventArgs) Handles pctSource00.MouseUp
        Dim g1 As Integer
        Dim g2 As Integer
        Dim g3 As Integer
        Dim grupe_jikken(333, 3) As Integer
        Dim iz_giv As Integer
        Dim line_count As Integer
        Dim ii As Integer
        Dim dd As String
        Dim msss As DialogResult
        Dim gx1 As Integer
        Dim d As Integer
        Dim ll As Integer
        Dim ix As Integer

        ' Block size from Form1.TextBox15, as in MouseMove.
        gx1 = Val(Form1.TextBox15.Text) - 3

        Me.mouse_down = False

        If Me.groupe_handle1 = 0 Then
            Exit Sub
        End If


        Dialog1.RadioButton5.Checked = True


        ' A two-click selection is accepted only when the second group starts in the block right
        ' after the first group's block; otherwise the form falls back to paint mode 1 and nothing
        ' changes.
        If Me.paint_flg = 3 Then
            Me.groupe_handle1 = Me.groupe01
            Me.groupe_handle2 = Me.groupe02
            g1 = Me.l_groupe(Me.groupe01, 1)
            g2 = Me.l_groupe(Me.groupe02, 1)
            If gx1 + Int((g1 - 1) / gx1) * gx1 <> gx1 * Int((g2 - 1) / gx1) Then
                Me.paint_flg = 1
                Exit Sub
            End If
        End If

        Me.haiten_place.g_x0 = 0
        Me.haiten_place.g_x1 = 0
        Me.haiten_place.g_y0 = 0
        Me.haiten_place.g_y1 = 0
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.start_cell = Me.get_no_of_cell(e.X, e.Y)
            Me.end_cell = Me.start_cell

            Me.groupe_handle2 = Me.get_g_no(Me.start_cell)
            ' A drag up to an earlier group selects the same groups as a drag down to it.
            If Me.groupe_handle2 > 0 And Me.groupe_handle2 < Me.groupe_handle1 Then
                g3 = Me.groupe_handle1
                Me.groupe_handle1 = Me.groupe_handle2
                Me.groupe_handle2 = g3
            End If

            For ll = Me.l_groupe(Me.groupe_handle1, 1) To Me.l_groupe(Me.groupe_handle2, 2)
10:
                ' An all-zero flag string has Val 0, which marks the row as excluded.
                dd = Form1.ListBox1.Items.Item(ll - 1)
                If Val(dd) = 0 Then
                    ' When the selection spans two blocks, an excluded row prompts only if some
                    ' later row up to the end of its block is active; excluded rows trailing a
                    ' block are passed over.
                    If gx1 + gx1 * Int((Me.l_groupe(Me.groupe_handle1, 1) - 1) / gx1) <> gx1 + gx1 * Int((Me.l_groupe(Me.groupe_handle2, 2) - 1) / gx1) Then
                        g2 = gx1 + gx1 * Int((ll - 1) / gx1)
                        For ix = ll To g2
                            dd = Form1.ListBox1.Items.Item(ix - 1)
                            If Val(dd) > 0 Then
                                d = MsgBox("配点箇所から除外(消去)されています。" & Chr(13) & Chr(10) & "設定を元に戻し、配点できるようにしますか?　戻すなら「はい」をクリックしてください。", MsgBoxStyle.YesNo)
                                If d = MsgBoxResult.Yes Then
                                    ' Yes copies the row's ListBox2 entry into ListBox1 and jumps
                                    ' back to label 10 to re-test the same row.
                                    Form1.ListBox1.Items.Item(ll - 1) = Form1.ListBox2.Items.Item(ll - 1)
                                    GoTo 10
                                Else
                                    ' No cancels the whole selection, and c_flg makes the next
                                    ' Paint drop the highlight.
                                    Me.groupe_handle2 = 0
                                    Me.paint_flg = 1
                                    Me.c_flg = "CCCCCC"
                                    set_sum()
                                    Me.pctSource00.Refresh()
                                    Exit Sub

                                End If

                            End If

                        Next ix
                    Else
                        d = MsgBox("配点箇所から除外(消去)されています。" & Chr(13) & Chr(10) & "設定を元に戻し、配点できるようにしますか?　戻すなら「はい」をクリックしてください。", MsgBoxStyle.YesNo)
                        If d = MsgBoxResult.Yes Then
                            Form1.ListBox1.Items.Item(ll - 1) = Form1.ListBox2.Items.Item(ll - 1)
                            GoTo 10
                        Else
                            Me.groupe_handle2 = 0
                            Me.paint_flg = 1
                            Me.c_flg = "CCCCCC"
                            set_sum()
                            Me.pctSource00.Refresh()
                            Exit Sub

                        End If

                    End If
                End If
            Next ll
            ' The first click of a Shift/Ctrl selection only marks its start; the dialog opens
            ' after the second click.
            If Me.paint_flg = 2 Then
                Exit Sub

            End If

            If Me.groupe_handle2 > 0 Then


                line_count = 0
                ' Counts the active rows; exactly 2 or 3 enables Dialog1's combined options and
                ' labels them with the count.
                For ii = Me.l_groupe(Me.groupe_handle1, 1) To Me.l_groupe(Me.groupe_handle2, 2)
                    If InStr(1, Form1.ListBox1.Items.Item(ii - 1), "1") > 0 Then
                        line_count = line_count + 1
                    End If

                Next ii
                If line_count = 2 Or line_count = 3 Then
                    Dialog1.RadioButton3.Enabled = True
                    Dialog1.RadioButton4.Enabled = True
                    Dialog1.TextBox2.Enabled = True
                    Dialog1.TextBox3.Enabled = True
                    Dialog1.RadioButton4.Text = "(OR配点) " & RTrim(LTrim(Str(line_count))) & "つ正解で配点→"
                    Dialog1.Label5.Text = "×" & RTrim(LTrim(Str(line_count)))

                Else
                    Dialog1.RadioButton3.Enabled = False
                    Dialog1.RadioButton4.Enabled = False
                    Dialog1.TextBox2.Enabled = False
                    Dialog1.TextBox3.Enabled = False

                End If
                Me.pctSource00.Refresh()
                Dialog1.RadioButton1.Checked = True
                Dialog1.TextBox1.Text = ""
                Dialog1.TextBox2.Text = ""
                Dialog1.TextBox1.Focus()
                Dialog1.TextBox1.SelectAll()
                If Me.shft_count <> 1 Then
                    msss = Dialog1.ShowDialog
                Else
                    Dialog1.TextBox1.Text = "1"
                    msss = DialogResult.OK

                End If
                If msss = DialogResult.Cancel Then
                    Me.groupe_handle2 = 0
                    Me.paint_flg = 1
                    Me.c_flg = "CCCCCC"
                    set_sum()
                    Me.pctSource00.Refresh()
                    Exit Sub

                End If
                Me.c_flg = ""
                ' TextBox1 is read as the code: a plain score, -999, -7777, or a base of 10000,
                ' 20000, 22000 or 24000, to which the amount from TextBox2 or TextBox3 is added
                ' below.
                msss = Val(Dialog1.TextBox1.Text)

                ' -7777 marks the rows as not read by writing an all-zero flag string, then falls
                ' through to the -999 split.
                If msss = -7777 Then
                    For ii = Me.l_groupe(Me.groupe_handle1, 1) To Me.l_groupe(Me.groupe_handle2, 2)
                        Form1.ListBox1.Items.Item(ii - 1) = "0000000000"
                    Next ii
                    msss = -999
                End If

                If msss = -999 Then


                    ' grupe_jikken is rebuilt in three parts: the groups before handle1 unchanged,
                    ' then one unscored group per row of the selected range, then the groups after
                    ' handle2. Copying stops at 333 entries.
                    For ix = 1 To 333
                        grupe_jikken(ix, 1) = 0
                        grupe_jikken(ix, 2) = 0
                        grupe_jikken(ix, 3) = 0
                    Next ix
                    If Me.groupe_handle1 > 1 Then
                        For ix = 1 To Me.groupe_handle1 - 1
                            grupe_jikken(ix, 1) = Me.l_groupe(ix, 1)

                            grupe_jikken(ix, 2) = Me.l_groupe(ix, 2)
                            grupe_jikken(ix, 3) = Me.l_groupe(ix, 3)

                        Next ix

                    End If
                    iz_giv = Me.groupe_handle1
                    For ix = Me.l_groupe(Me.groupe_handle1, 1) To Me.l_groupe(Me.groupe_handle2, 2)
                        grupe_jikken(iz_giv, 1) = ix
                        grupe_jikken(iz_giv, 2) = ix
                        grupe_jikken(iz_giv, 3) = 0

                        iz_giv = iz_giv + 1
                        ' Passing 333 entries skips the remaining rows.
                        If iz_giv > 333 Then


                            GoTo step_1
                        End If


                    Next ix

step_1:
                    ' Groups after handle2 are appended from iz_giv on; entries read past
                    ' l_groupe_count are zeros.
                    If Me.groupe_handle2 < 333 Then

                        g3 = Me.groupe_handle2 + 1

                        For ix = iz_giv To 333

                            grupe_jikken(ix, 1) = Me.l_groupe(g3, 1)
                            grupe_jikken(ix, 2) = Me.l_groupe(g3, 2)
                            grupe_jikken(ix, 3) = Me.l_groupe(g3, 3)
                            g3 = g3 + 1
                            If g3 > 333 Then

                                GoTo step_2
                            End If

                        Next ix
                    End If

step_2:
                    ' New count = old count - selected groups + selected rows. Example: 10 groups,
                    ' with handles 3..4 covering rows 5..9, give 10 + 9 - 5 - 4 + 3 = 13.
                    Me.l_groupe_count = Me.l_groupe_count + Me.l_groupe(Me.groupe_handle2, 2) - Me.l_groupe(Me.groupe_handle1, 1) - Me.groupe_handle2 + Me.groupe_handle1
                    For ix = 1 To 333
                        Me.l_groupe(ix, 1) = grupe_jikken(ix, 1)
                        Me.l_groupe(ix, 2) = grupe_jikken(ix, 2)
                        Me.l_groupe(ix, 3) = grupe_jikken(ix, 3)
                    Next ix
                    set_sum()
                    Me.groupe_handle1 = 0
                    Me.groupe_handle2 = 0
                    Me.mouse_down = False
                    Me.disp_groupe()
                    Me.pctSource00.Refresh()
                    Exit Sub

                End If
                If msss >= 10000 Then

                    ' Example: code 10000 with TextBox2 = 3 becomes 10003, which set_sum counts as
                    ' 6 points.
                    If msss = 10000 Then
                        msss = 10000 + Val(Dialog1.TextBox2.Text)
                    End If
                    If msss = 20000 Then
                        msss = 20000 + Val(Dialog1.TextBox3.Text)
                    End If

                    If msss = 22000 Then
                        msss = 22000 + Val(Dialog1.TextBox2.Text)
                    End If
                    If msss = 24000 Then
                        msss = 24000 + Val(Dialog1.TextBox3.Text)
                    End If
                End If

                ' msss = 配点値
                g3 = Me.l_groupe_count - (Me.groupe_handle2 - Me.groupe_handle1)
                ' g3 削除した後の残った合計数
                g1 = Me.groupe_handle2 - Me.groupe_handle1
                ' g1 削除した数
                Me.l_groupe(Me.groupe_handle1, 3) = msss
                ' The first selected group absorbs the rest: it ends where handle2 ended, and the
                ' groups after handle2 slide down by g1. Example: 10 groups with handles 3..5
                ' leave 8, with old groups 6..10 moved to 4..8.
                Me.l_groupe(Me.groupe_handle1, 2) = Me.l_groupe(Me.groupe_handle2, 2)

                For ix = Me.groupe_handle1 + 1 To g3
                    Me.l_groupe(ix, 1) = Me.l_groupe(ix + g1, 1)
                    Me.l_groupe(ix, 2) = Me.l_groupe(ix + g1, 2)
                    Me.l_groupe(ix, 3) = Me.l_groupe(ix + g1, 3)
                Next ix
                For ix = g3 + 1 To 333
                    Me.l_groupe(ix, 1) = 0
                    Me.l_groupe(ix, 2) = 0
                    Me.l_groupe(ix, 3) = 0
                Next ix
                Me.l_groupe_count = g3

                Me.disp_groupe()
                ' -999 marks the selection as finished until the next MouseDown or MouseMove
                ' resets the handles.
                Me.groupe_handle1 = -999
                Me.groupe_handle2 = -999
            End If


        End If

        Me.mouse_down = False
        set_sum()
        Me.pctSource00.Refresh()
    End Sub
    ''' <summary>
    ''' Adds up the points of all groups, decoding combined codes: 24000+n counts n, 22000+n counts
    ''' 3n, 20000+n counts n and 10000+n counts 2n. Example: groups scored 2, 10003 and 22004 total
    ''' 2 + 6 + 12 = 20.
    ''' </summary>
    Private Sub set_sum()
        Dim gi As Integer
        Dim kei As Integer
        Dim gg As Integer


        kei = 0

        For gi = 1 To l_groupe_count
            gg = l_groupe(gi, 3)
            If gg >= 10000 Then
                If gg >= 24000 Then
                    gg = gg - 24000
                Else
                    If gg >= 22000 Then
                        gg = 3 * (gg - 22000)
                    Else
                        If gg >= 20000 Then
                            gg = gg - 20000
                        Else
                            gg = (gg - 10000) * 2
                        End If
                    End If
                End If
            End If
            kei = kei + gg
        Next
        Label6.Text = kei
        Label8.Text = kei

    End Sub


    ''' <summary>
    ''' Overlays the live selection on pctSource00 according to paint_flg, scaling the image-pixel
    ''' boxes from get_g_rect by img_r and img_l into control coordinates. Nothing is drawn while
    ''' disp_groupe is rebuilding the image (flg) or in mode 0.
    ''' </summary>
    Private Sub pctSource00_Paint(sender As Object, e As PaintEventArgs) Handles pctSource00.Paint
        Dim g1 As Integer
        Dim g2 As Integer
        Dim gx As System.Drawing.Graphics
        Dim g_r1 As groupe_rect
        Dim g_r2 As groupe_rect
        Dim soubi As Integer
        Dim ix1 As Integer
        Dim ix2 As Integer
        Dim ix As Integer
        Dim hight As Single
        Dim wide As Single
        Dim img_r As Double
        Dim img_l As Double
        Dim w1 As Single
        Dim w2 As Single
        Dim h1 As Single
        Dim h2 As Single
        Dim row_flags As String
        Dim xc As Single
        Dim ya As Single


        ' The pens and font are disposed when the handler leaves, including on the early Exit Sub
        ' paths.
        Using f4 As New System.Drawing.Font("ＭＳ ゴシック", 16), p1 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(255, 0, 100, 200)), p2 As New System.Drawing.Pen(System.Drawing.Color.Lime)
        soubi = Val(Form1.TextBox15.Text) - 3


        If Me.flg = True Then
            Exit Sub
        End If

        gx = e.Graphics
        If Me.c_flg = "CCCCCC" Then
            Me.groupe01 = 0
            Me.groupe02 = 0
            Me.c_flg = ""
        End If

        ' Control-to-image ratios, the reverse of the scaling in get_no_of_cell.
        img_r = Me.pctSource00.Width / Me.pctSource00.Image.Width
        img_l = Me.pctSource00.Height / Me.pctSource00.Image.Height

        hight = (Form1.corner_y(2) - Form1.corner_y(1)) / Val(Form1.TextBox8.Text)

        wide = (Form1.corner_x(4) - Form1.corner_x(1)) / Val(Form1.TextBox9.Text)

        Select Case paint_flg
            Case 0

            Case 1
                ' With wide at 0, the inset terms vanish and the red box runs from groupe01's
                ' top-left to groupe02's bottom-right.
                wide = 0
                g_r1 = get_g_rect(groupe01)  '　特別グル−プの始点
                g_r2 = get_g_rect(groupe02)  '　特別グル−プの終点

                h1 = Int(img_l * g_r1.g_y0)
                w1 = Int(img_r * (g_r1.g_x0 - wide)) - 0.15 * wide
                w2 = Int(img_r * (g_r2.g_x1 - g_r1.g_x0)) + 0.15 * wide

                h2 = Int(img_l * (g_r2.g_y1 - g_r1.g_y0))
                p1.Width = 3
                p1.Color = Drawing.Color.Red


                gx.DrawRectangle(p1, w1, h1, w2, h2)

                Exit Sub

            Case 2
                g1 = Me.l_groupe(Me.groupe01, 1)

                g2 = Me.l_groupe(Me.groupe02, 1)
                ' ix1 is the last answer of the block holding groupe01's first row; the lime box
                ' covers rows g1..ix1, so g1 = 20 with 25 per block gives 6 rows.
                ix1 = soubi + soubi * Int((g1 - 1) / soubi)
                g_r1 = get_g_rect(groupe01)  '　特別グル−プの始点

                h1 = Int(img_l * g_r1.g_y0)
                w1 = Int(img_r * g_r1.g_x0)
                w2 = Int(img_r * (g_r1.g_x1 - g_r1.g_x0))

                h2 = Int(img_l * (ix1 - g1 + 1) * hight)
                p2.Color = Drawing.Color.Lime
                p2.Width = 4

                gx.DrawRectangle(p2, w1, h1, w2, h2)

                Exit Sub
            Case 3
                g1 = Me.l_groupe(Me.groupe01, 1)

                g2 = Me.l_groupe(Me.groupe02, 2)

                If g1 > g2 Then

                    Exit Sub
                End If
                ix1 = soubi + soubi * Int((g1 - 1) / soubi)
                ' ix2 is the last answer of the block before g2's block; equal values mean g2 lies
                ' in the next block, the only case that is drawn.
                ix2 = soubi * Int((g2 - 1) / soubi)

                If ix1 <> ix2 Then
                    Exit Sub
                End If

                g_r1 = get_g_rect(groupe01)  '　斜め取り消し特別グル−プの始点
                h1 = Int(img_l * g_r1.g_y0)
                w1 = Int(img_r * g_r1.g_x0)
                w2 = Int(img_r * (g_r1.g_x1 - g_r1.g_x0))

                h2 = Int(img_l * (ix1 - g1 + 1) * hight)


                p2.Width = 4

                gx.DrawRectangle(p2, w1, h1, w2, h2)

                xc = (w2 + w1)
                ya = h1 + (h2 / 2)
                ix2 = ix2 + 1
                ' Finds the first active row of the next block. The second box runs from it to g2,
                ' and a line joins that box's left middle to the first box's right middle.
                For ix = ix2 To g2
                    row_flags = Form1.ListBox1.Items.Item(ix - 1)
                    If InStr(1, row_flags, "1", CompareMethod.Text) > 0 Then
                        Exit For

                    End If
                Next ix

                If ix > g2 Then
                    Exit Sub
                End If

                g_r2 = get_g_rect(groupe02)  '　斜め取り消し線位置設定
                ' The top is placed ix - g2 rows from the top of groupe02's rectangle.
                h1 = Int(img_l * (g_r2.g_y0 + (0 - g2 + ix) * hight))
                w1 = Int(img_r * g_r2.g_x0)
                w2 = Int(img_r * (g_r2.g_x1 - g_r2.g_x0))
                h2 = Int(img_l * ((g2 - ix) + 1) * hight)

                p2.Width = 4
                p2.Color = Drawing.Color.Lime
                gx.DrawRectangle(p2, w1, h1, w2, h2)
                h1 = h1 + h2 / 2
                gx.DrawLine(p2, w1, h1, xc, ya)

        End Select
        End Using

    End Sub

    ''' <summary>
    ''' Repeats the layout from Form6_Load so the panels follow Form1.pctSource's size.
    ''' </summary>
    Private Sub Form6_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        Panel1.Width = Form1.pctSource.Width
        Panel1.Height = Form1.pctSource.Height
        VScrollBar1.Height = Panel1.Height - HScrollBar1.Height
        HScrollBar1.Width = Panel1.Width - VScrollBar1.Width

        Panel2.Left = Panel1.Left + (Panel1.Width * 1.01)
        GroupBox2.Left = Panel2.Left
        GroupBox1.Top = 0
        GroupBox3.Top = 0
        GroupBox4.Left = Panel2.Left

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        do_quit()
    End Sub
    ''' <summary>
    ''' Discards the edits by copying groupe_org back into l_groupe, then closes; Form1.groupe is
    ''' not written. Changes already made to Form1.ListBox1 remain, including restored rows, the
    ''' -7777 code and set_a_line_for_all.
    ''' </summary>
    Private Sub do_quit()
        Dim iz As Integer
        Dim iz2 As Integer
        l_groupe_count = groupe_count_org

        For iz = 1 To l_groupe_count
            For iz2 = 1 To 3
                l_groupe(iz, iz2) = groupe_org(iz, iz2)
            Next iz2
        Next iz
        Form1.Enabled = True
        Me.Close()

        Form1.TabControl1.Enabled = True
        Form1.Show()
    End Sub
    ''' <summary>
    ''' Removes all scores and merges: every group is expanded into one unscored group per row it
    ''' covered, in the same order, so groups 1..3 and 4 become four one-row groups. disp_groupe
    ''' then draws nothing, since it draws only scored groups.
    ''' </summary>
    Private Sub clear_all()
        Dim ix As Integer
        Dim gg(333) As Integer
        Dim gx As Integer
        Dim d_g_count As Integer
        Dim s_g_min As Integer
        Dim s_g_max As Integer
        Dim li As Integer
        Dim ii As Integer

        For ix = 1 To 333
            gg(ix) = 0
        Next ix
        d_g_count = 0
        For li = 1 To l_groupe_count

            s_g_min = l_groupe(li, 1)
            s_g_max = l_groupe(li, 2)
            For gx = s_g_min To s_g_max
                d_g_count = d_g_count + 1
                gg(d_g_count) = gx

            Next gx
        Next li
        l_groupe_count = d_g_count
        For ii = 1 To d_g_count
            l_groupe(ii, 1) = gg(ii)
            l_groupe(ii, 2) = gg(ii)

            l_groupe(ii, 3) = 0
        Next ii

        Call disp_groupe()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        clear_all()


    End Sub

    ''' <summary>
    ''' Makes each active row of Form1.ListBox1 its own group with the same score: 1 in the
    ''' RadioButton11 mode, otherwise the value in TextBox1. Label6 gets the total, the score times
    ''' the number of active rows. With an empty ListBox1, the groups are left as they were.
    ''' </summary>
    Private Sub set_a_point_for_all()
        Dim j As Integer
        Dim d_g_count As Integer
        Dim lx As Integer
        Dim dd As String
        Dim tensuu As Integer
        d_g_count = 0
        If Form1.RadioButton11.Checked = True Then
            tensuu = 1
        Else

            tensuu = Val(TextBox1.Text)

            GroupBox1.Visible = True
        End If
        j = 0


        If Form1.ListBox1.Items.Count > 0 Then
            For lx = 1 To Form1.ListBox1.Items.Count


                dd = RTrim(LTrim(Form1.ListBox1.Items.Item(lx - 1)))
                If InStr(dd, "1") > 0 Then
                    d_g_count = d_g_count + 1
                    l_groupe(d_g_count, 1) = lx
                    l_groupe(d_g_count, 2) = lx
                    l_groupe(d_g_count, 3) = tensuu

                    j = j + tensuu
                End If

            Next lx

            l_groupe_count = d_g_count

            Label6.Text = j
            Call disp_groupe()
        End If
        TextBox1.Text = ""
        Label8.Text = Label6.Text
    End Sub

    ''' <summary>
    ''' Turns every non-blank row of Form1.ListBox1 into an active, 1-point, one-row group. Blank
    ''' rows are removed from the list, so the row numbers after them shift up. A row without a "1"
    ''' gets one prepended and is cut back to its length, so "0000" becomes "1000".
    ''' </summary>
    Private Sub set_a_line_for_all()
        Dim lx As Integer
        ' Holds at most 401 rows.
        Dim in_line(400) As String
        Dim line As String
        Dim out_count As Integer
        Dim in_count As Integer
        Dim l_max As Integer

        out_count = 0
        in_count = 0

        For lx = 1 To Form1.ListBox1.Items.Count
            line = RTrim(LTrim(Form1.ListBox1.Items.Item(lx - 1)))
            If Len(line) > 0 Then

                in_line(out_count) = line
                out_count = out_count + 1
            End If
        Next lx
        in_count = out_count

        Form1.ListBox1.Items.Clear()
        If in_count > 0 Then

            For lx = 1 To in_count
                line = in_line(lx - 1)
                l_max = Len(line)
                If InStr(line, "1") < 1 Then
                    line = Strings.Left("1" & line, l_max)

                End If

                l_groupe(lx, 1) = lx
                l_groupe(lx, 2) = lx

                l_groupe(lx, 3) = 1

                Form1.ListBox1.Items.Add(line)
            Next
            l_groupe_count = in_count
            Label8.Text = in_count

            Call disp_groupe()
        End If
        TextBox1.Text = ""
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call set_a_point_for_all()
    End Sub

    ''' <summary>
    ''' Zooms in by 0.2 per click until sc_bar exceeds 1.8. Each scroll range is 1.3 times the
    ''' picture's overflow beyond Panel1, with a page step of a fifth of that.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If sc_bar > 1.8 Then
            Exit Sub
        End If
        sc_bar = sc_bar + 0.2

        pctSource00.Width = pic_w * sc_bar

        pctSource00.Height = pic_h * sc_bar
        VScrollBar1.Show()
        HScrollBar1.Show()

        VScrollBar1.Maximum = 1.3 * (pctSource00.Height - Panel1.Height)
        HScrollBar1.Maximum = 1.3 * (pctSource00.Width - Panel1.Width)
        VScrollBar1.LargeChange = VScrollBar1.Maximum * 0.2
        HScrollBar1.LargeChange = HScrollBar1.Maximum * 0.2
        VScrollBar1.Left = Panel1.Width - VScrollBar1.Width
        HScrollBar1.Top = Panel1.Height - HScrollBar1.Height

    End Sub

    ''' <summary>
    ''' The picture moves opposite to the bar value inside Panel1.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        pctSource00.Top = 0 - VScrollBar1.Value
    End Sub

    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
        Me.pctSource00.Left = 0 - Me.HScrollBar1.Value
    End Sub

    ''' <summary>
    ''' Zooms out by 0.2 per click; below 1.1 the scale snaps to 1 and the scroll bars are hidden.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If sc_bar < 1.1 Then
            Exit Sub
        End If
        sc_bar = sc_bar - 0.2
        If sc_bar < 1.1 Then
            sc_bar = 1
            VScrollBar1.Hide()
            HScrollBar1.Hide()
        End If
        pctSource00.Width = pic_w * sc_bar

        pctSource00.Height = pic_h * sc_bar
        ' Scales the scroll offset by half the remaining zoom, and at scale 1 it becomes 0.
        ' Example: after a step down to 1.4, Left = -100 becomes -100*0.4*0.5 = -20.
        pctSource00.Left = pctSource00.Left * (sc_bar - 1.0) * 0.5
        pctSource00.Top = pctSource00.Top * (sc_bar - 1.0) * 0.5

        VScrollBar1.Maximum = 1.3 * (pctSource00.Height - Panel1.Height)
        HScrollBar1.Maximum = 1.3 * (pctSource00.Width - Panel1.Width)
        VScrollBar1.LargeChange = VScrollBar1.Maximum * 0.2
        HScrollBar1.LargeChange = HScrollBar1.Maximum * 0.2
        VScrollBar1.Left = Panel1.Width - VScrollBar1.Width
        HScrollBar1.Top = Panel1.Height - HScrollBar1.Height

    End Sub

    ''' <summary>
    ''' Commits like end_, with the same confirmation. It also marks LinkLabel13 visited, enables
    ''' LinkLabel4, and sets Form1.groupe_count from the packed count.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        Dim msgg As String
        Dim ret As Integer
        Dim ix As Integer
        Dim li As Integer
        Dim gno As Integer

        msgg = "答案（" & Str(Form1.kekka_su) & "枚)の採点が終わっています。" & Chr(13) & Chr(10) & "配点変更されたので再び採点しなおすことが必要と思われます。"
        msgg = msgg & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "※配点変更を確定する場合ＯＫをクリックしてください。"
        msgg = msgg & Chr(13) & Chr(10) & "※キャンセルをクリックすると変更が無効になります。"
        If Form1.kekka_su > 0 Then
            ret = MsgBox(msgg, 1)
            If ret = 2 Then
                do_quit()
                Exit Sub
            End If
            Form1.groupe_cng = True

        End If
        gno = 0
        For li = 1 To l_groupe_count
            If l_groupe(li, 3) > 0 Then
                gno = gno + 1
                For ix = 1 To 3
                    Form1.groupe(gno, ix) = l_groupe(li, ix)
                Next ix
            End If

        Next li
        l_groupe_count = gno
        If l_groupe_count < 333 Then
            For li = l_groupe_count + 1 To 333
                For ix = 1 To 3
                    Form1.groupe(li, ix) = 0
                Next ix
            Next li
        End If

        Form1.Enabled = True
        Form1.haiten_ok = True
        Form1.LinkLabel13.LinkVisited = True
        Form1.LinkLabel13.Enabled = True
        Form1.LinkLabel5.Enabled = True
        Form1.LinkLabel15.Enabled = True
        Form1.LinkLabel4.Enabled = True
        Form1.groupe_count = l_groupe_count
        Me.Close()
        Form1.WindowState = FormWindowState.Maximized
        Form1.Show()

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        do_quit()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Call clear_all()

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        set_a_line_for_all()
    End Sub

    Private Sub pctSource00_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles pctSource00.MouseDoubleClick

    End Sub
End Class
