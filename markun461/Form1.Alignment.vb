' Handles the main form's settings panels and paper-size choice, and locates the answer grid in a
' scanned sheet image. Three paper-size combo boxes and a combo box on Form3 are kept on one
' index, which picks the column and row counts stored in hyou_yoko_su and hyou_tate_su. The
' cmbo_path flag marks a change made by code, so the handler that receives it returns without
' prompting. get_angle_new fits four border lines to the image in bmp and derives the grid
' corners, per-cell step vectors and tilt. It then calls get_pos_x, which scans a strip one row
' high along the bottom edge for dark runs and turns them into column positions in pos_x. Both
' functions report through shared flags such as get_angle_flg and seichi_flg as well as through
' their return values.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the panel opened by LinkLabel8 or LinkLabel21 and re-enables the three groups they
    ''' disabled.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        '　設定を隠す
        GroupBox11.Enabled = True
        GroupBox12.Enabled = True
        GroupBox13.Enabled = True
        GroupBox15.Hide()

    End Sub

    ''' <summary>
    ''' Shows GroupBox15 while the rest of the form is disabled; Button13 undoes both steps.
    ''' </summary>
    Private Sub LinkLabel8_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked

        '　設定初期値
        GroupBox11.Enabled = False
        GroupBox12.Enabled = False
        GroupBox13.Enabled = False
        GroupBox15.Show()

    End Sub

    Private Sub LinkLabel16_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)


    End Sub

    ''' <summary>
    ''' Minimizes Form1 so that Form5 comes to the front; RadioButton11 decides which of Form5's two
    ''' modes starts selected.
    ''' </summary>
    Private Sub LinkLabel19_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel19.LinkClicked

        Me.WindowState = FormWindowState.Minimized

        '　Form5が最小化されていたら元に戻す
        Form5.Activate()

        '　Form5でコメントを選択し、テキストボックスを編集出来るようにする
        If RadioButton11.Checked Then
            '　Form5の「コメント追加」をチェックする
            Form5.RadioButton2.Checked = True
        Else
            '　Form5の「設問から選択」をチェックする
            Form5.RadioButton1.Checked = True
        End If

        Form5.Show()

        ' Marks the link as visited by copying its visited colour.
        LinkLabel19.LinkColor = LinkLabel19.VisitedLinkColor

    End Sub


    Private Sub LinkLabel20_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel20.LinkClicked
        Call disp_result()

    End Sub

    Private Sub LinkLabel21_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel21.LinkClicked

        '　設定状況
        GroupBox11.Enabled = False
        GroupBox12.Enabled = False
        GroupBox13.Enabled = False
        GroupBox15.Show()

    End Sub

    Private Sub LinkLabel22_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel22.LinkClicked
        ' Opens the help page in the default browser through the shell.
        System.Diagnostics.Process.Start("http://help.example/markunv4/markunv45hlp/p3.html#custom")
    End Sub

    Private Sub LinkLabel23_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel23.LinkClicked
        System.Diagnostics.Process.Start("http://help.example/markunv4/markunv45hlp/p5.html")
    End Sub

    Private Sub LinkLabel24_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel24.LinkClicked

        ' Toggles the settings tab panel. LinkLabel16's text changes to describe what the next
        ' click will do, and the panel is moved to the top and enabled only while it is shown.
        If TabControl1.Visible = False Then
            TabControl1.Show()
            TabControl1.Top = 0
            TabControl1.Enabled = True
            LinkLabel16.Text = "パネルを表示しない"
        Else
            TabControl1.Hide()
            LinkLabel16.Text = "その他の設定"
            TabControl1.Enabled = False
        End If

    End Sub

    Private Sub LinkLabel25_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    End Sub


    Private Sub Form1_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin

    End Sub


    ''' <summary>
    ''' Maps the paper-size index to grid counts. Example: index 1 writes 59 columns and 30 rows
    ''' into TextBox9/TextBox8, TextBox12/13 and TextBox14/15, and from there into hyou_yoko_su and
    ''' hyou_tate_su.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        Dim i_yoko(3) As Integer
        Dim i_tate(3) As Integer
        Dim ms As Integer

        '　読み取る用紙幅サイズ
        i_yoko(0) = 74
        i_yoko(1) = 59
        i_yoko(2) = 50
        i_yoko(3) = 36

        '　読み取る用紙高サイズ
        i_tate(0) = 33
        i_tate(1) = 30
        i_tate(2) = 23
        i_tate(3) = 33

        ' When set, this event was raised by another handler's assignment; clearing the flag here
        ' lets the next user change be handled normally.
        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If

        '　ライセンスファイル生成関数のロード関数のコンボボックス3からの共通ルーチンの場合は、以下コード処理を行わない
        If paper_size_index <> ComboBox1.SelectedIndex Then
            ms = MsgBox("読み取る用紙のサイズが変更されました。" & Chr(13) & Chr(10) & _
                        "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            If ms = vbNo Then
                ComboBox1.SelectedIndex = paper_size_index
                GoTo L0
            End If
        End If
        paper_size_index = ComboBox1.SelectedIndex

        TextBox9.Text = i_yoko(paper_size_index)
        TextBox8.Text = i_tate(paper_size_index)

        TextBox12.Text = i_yoko(paper_size_index)
        TextBox13.Text = i_tate(paper_size_index)

        TextBox14.Text = i_yoko(paper_size_index)
        TextBox15.Text = i_tate(paper_size_index)

        '　生成したライセンスで、読み取れる用紙サイズ
        '　以下の処理があるので、必ずコンボボックス2とコンボボックス3をコンボボックス1に連動させる

        cmbo_path = True
        ' The flag is raised before each assignment so that the handler of the box being changed,
        ' as ComboBox3's does, exits at once instead of prompting or syncing back.
        ComboBox2.SelectedIndex = ComboBox1.SelectedIndex

        cmbo_path = True
        ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
        Form3.ComboBox3.SelectedIndex = ComboBox1.SelectedIndex
L0:
        ' Runs on every path, including after a refusal, so the counts always follow the text
        ' boxes.
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)

        ' Putting back an unchanged index raises no event to clear the flag, so it is cleared here.
        cmbo_path = False

    End Sub


    ''' <summary>
    ''' Mirrors the ComboBox1 handler, but the warning appears only when cmbo_path2 is False and
    ''' Form5's grid has more than one row; otherwise the size changes silently.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged

        Dim i_yoko(3) As Integer
        Dim i_tate(3) As Integer
        Dim ms As Integer

        '　読み取る用紙幅サイズ
        i_yoko(0) = 74
        i_yoko(1) = 59
        i_yoko(2) = 50
        i_yoko(3) = 36

        '　読み取る用紙高サイズ
        i_tate(0) = 33
        i_tate(1) = 30
        i_tate(2) = 23
        i_tate(3) = 33

        If cmbo_path = True Then
            cmbo_path = False
            Exit Sub
        End If

        If cmbo_path2 = False And paper_size_index <> ComboBox3.SelectedIndex And (Form5.DataGridView1.Rows.Count > 1) Then
            ms = MsgBox("読み取る用紙のサイズが変更されました。" & Chr(13) & Chr(10) & _
                        "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            If ms = vbNo Then
                ComboBox3.SelectedIndex = paper_size_index
                GoTo L0
            Else
                cmbo_path2 = False
            End If
        End If
        paper_size_index = ComboBox3.SelectedIndex

        TextBox9.Text = i_yoko(paper_size_index)
        TextBox8.Text = i_tate(paper_size_index)

        TextBox14.Text = i_yoko(paper_size_index)
        TextBox15.Text = i_tate(paper_size_index)

        TextBox12.Text = i_yoko(paper_size_index)
        TextBox13.Text = i_tate(paper_size_index)

        cmbo_path = True
        ' With the flag raised, ComboBox1's handler clears it and returns, so there is no second
        ' prompt and no loop back into this handler.
        ComboBox1.SelectedIndex = ComboBox3.SelectedIndex

        cmbo_path = True
        ComboBox2.SelectedIndex = ComboBox3.SelectedIndex

        Form3.ComboBox3.SelectedIndex = ComboBox3.SelectedIndex

L0:
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)

        cmbo_path = False

    End Sub

    ''' <summary>
    ''' Acts once: the first tick disposes the picture box and stops the timer.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        PictureBox7.Visible = False
        PictureBox7.Dispose()
        Timer1.Enabled = False

    End Sub


    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        ' Copies the check state onto Form3's box; only this direction is handled here.
        Form3.CheckBox2.Checked = CheckBox2.Checked
    End Sub

    ''' <summary>
    ''' With True, also checks the marker cells at the left of the bottom row and fills column
    ''' positions. It returns 1 on success. When a marker cell fails, it exits with get_angle_flg
    ''' False and the function's default value of 0.
    ''' </summary>
    Private Function get_angle_new(ByVal seikai_gazou_or_not As Boolean) As Integer

        Dim i As Integer
        Dim new_x As Integer

        Dim w1, w2, w3, w4 As Integer

        Dim yazirusi_haba As Double
        Dim yazirusi_tate As Double
        Dim m_x, m_y As Double
        Dim d1 As Double
        Dim k, k2 As Integer
        Dim w_new As Integer
        Dim work_sum As Double

        ' Any runtime error jumps to L2, which clears get_angle_flg.
        On Error GoTo L2

        '　点座標初期化
        ux = 0
        uy = 0
        vx = 0
        vy = 0

        '　読み取った画像のコピー
        bmp = New Bitmap(pctSource.Image)

        '　マルクンの検知処理状況
        flg = True
        chk_flg = True

        '　画像の交点を探すための探索線の幅
        w3 = bmp.Width / 4
        w4 = bmp.Width * 3 / 4
        ' Samples 101 columns across the middle half of the width, di apart and at least 1.
        ' Example: a width of 2000 gives w3 = 500, w4 = 1500 and di = 10.
        di = Int((w4 - w3) / 100)
        If di <= 1 Then di = 1

        '　回帰処理で得られた点の配列
        For k = 0 To 100

            new_x = k * di + w3

            '　読み取った画像の下部から上部に向かって走査
            '　走査開始線
            w_new = Int(Val(TextBox1.Text) * bmp.Height / 100)

            '　走査終了線
            w2 = Int(bmp.Height / 3)
            ' Rows climb from TextBox1's percentage of the height to one third of the height and
            ' stop at the first row chk_line accepts. If none is accepted, the loop leaves i at w2
            ' + 1 and that value is stored.
            For i = w_new To w2
                If chk_line(new_x, i) = True Then Exit For
                ' Only this first scan checks chk_line_err_flg.
                If chk_line_err_flg = True Then
                    get_angle_new = -1
                    GoTo L2
                End If
            Next
            ' The 101 pairs feed kaiki_line(1); each later scan overwrites the same arrays.
            kaiki_x(k) = new_x
            kaiki_y(k) = i
        Next
        chk_flg = False

        '　右上　上向き
        Call kaiki_line(1)

        '　画像の交点を探すための探索線の幅
        w3 = bmp.Width / 4
        w4 = bmp.Width * 3 / 4
        di = Int((w4 - w3) / 100)
        If di <= 1 Then di = 1

        '　回帰処理で得られた点の配列
        For k = 0 To 100
            new_x = k * di + w3
            '　読み取った画像の上部から下部に向かって走査
            '　スタートライン
            w_new = Int((100 - Val(TextBox2.Text)) * bmp.Height / 100)

            '　終了ライン
            w2 = Int(bmp.Height * 2 / 3)
            ' Scans upward from (100 - TextBox2)% of the height to two thirds of the height.
            ' Example: TextBox2 = 5 and a height of 3000 give rows 2850 down to 2000.
            For i = w_new To w2 Step -1
                If chk_line(new_x, i) = True Then Exit For
            Next

            kaiki_x(k) = new_x
            kaiki_y(k) = i
        Next

        '　右下　下向き
        Call kaiki_line(3)

        ' The side scans sample rows instead of columns, across the middle half of the height, dj
        ' apart.
        w3 = bmp.Height / 4
        w4 = bmp.Height * 3 / 4
        dj = Int((w4 - w3) / 100)
        If dj <= 1 Then dj = 1
        '　回帰処理で得られた点の配列
        For k = 0 To 100

            i = k * dj + w3

            '　読み取った画像の左側から右側に向かって走査
            '　スタートライン
            w1 = Int(Val(TextBox3.Text) * bmp.Width / 100)

            '　終了ライン
            w2 = Int(bmp.Width / 3)
            For new_x = w1 To w2
                If chk_line(new_x, i) = True Then Exit For
            Next
            kaiki_y(k) = new_x
            kaiki_x(k) = i
        Next
        '　左上　左向き
        Call kaiki_line(2)

        w4 = 3 * bmp.Height / 4
        w3 = bmp.Height / 4
        dj = Int((w4 - w3) / 100)
        If dj <= 1 Then dj = 1
        '　回帰処理で得られた点の配列
        For k = 0 To 100
            i = k * dj + w3

            '　読み取った画像の右側から左側に向かって走査
            '　スタートライン
            w1 = Int((100 - Val(TextBox4.Text)) * bmp.Width / 100)

            '　終了ライン
            w2 = Int(2 * bmp.Width / 3)
            ' Mirror of the left scan: runs leftward from (100 - TextBox4)% of the width to two
            ' thirds of the width.
            For new_x = w1 To w2 Step -1
                If chk_line(new_x, i) = True Then Exit For
            Next
            kaiki_y(k) = new_x
            kaiki_x(k) = i
        Next
        '　左下　右向き
        Call kaiki_line(4)
        '　回帰モードで求めたX座標
        corner_x(1) = (aa(2) * bb(1) + bb(2)) / (1 - aa(1) * aa(2))

        '　回帰モードで求めたY座標
        corner_y(1) = aa(1) * corner_x(1) + bb(1)

        '　回帰モードで求めたX座標， 三角関数モードの時はcornerの値は得られない
        corner_x(2) = (aa(2) * bb(3) + bb(2)) / (1 - aa(3) * aa(2))

        '　回帰モードで求めたY座標
        corner_y(2) = aa(3) * corner_x(2) + bb(3)

        '　回帰モードで求めたX座標
        corner_x(3) = (aa(4) * bb(3) + bb(4)) / (1 - aa(3) * aa(4))
        '　回帰モードで求めたY座標
        corner_y(3) = aa(3) * corner_x(3) + bb(3)
        '　回帰モードで求めたX座標
        corner_x(4) = (aa(4) * bb(1) + bb(4)) / (1 - aa(1) * aa(4))
        '　回帰モードで求めたY座標
        corner_y(4) = aa(1) * corner_x(4) + bb(1)
        uux(1) = (corner_x(4) - corner_x(1)) / hyou_yoko_su
        uuy(1) = (corner_y(4) - corner_y(1)) / hyou_yoko_su
        vvx(1) = (corner_x(2) - corner_x(1)) / hyou_tate_su
        vvy(1) = (corner_y(2) - corner_y(1)) / hyou_tate_su
        ' Each corner gets a one-cell step toward its neighbours, along the columns (uux/uuy) and
        ' along the rows (vvx/vvy). Example: a side 1180 pixels long with 59 columns gives a
        ' 20-pixel step.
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
        ' Repeats corner 1's steps, but divides by the text box values that the combo box handlers
        ' copy into hyou_yoko_su and hyou_tate_su.
        ux = (corner_x(4) - corner_x(1)) / Val(TextBox9.Text)
        uy = (corner_y(4) - corner_y(1)) / Val(TextBox9.Text)
        vx = (corner_x(2) - corner_x(1)) / Val(TextBox8.Text)
        vy = (corner_y(2) - corner_y(1)) / Val(TextBox8.Text)
        ' The tilt is asin(dy / length) of the edge from corner 1 to corner 4. Example: (100, 200)
        ' to (1100, 210) gives 10 / 1000.05, about 0.01 radians.
        angle = (corner_y(4) - corner_y(1)) / Math.Sqrt((corner_x(4) - corner_x(1)) ^ 2 + _
                                        (corner_y(4) - corner_y(1)) ^ 2)
        angle = Math.Asin(angle)

        Call disp_seikai_set(True)

        ' On this path get_pos_x alone decides the result. A negative value clears get_angle_flg
        ' and seichi_flg and returns -999; otherwise both flags are set and 999 is returned.
        If seikai_gazou_or_not = False Then
            new_x = get_pos_x(False)
            If new_x = 9898 Then
                get_angle_flg = True
                seichi_flg = True
                Return 9898
            ElseIf new_x < 0 Then
                seichi_flg = False
                get_angle_flg = False
                Return -999
            End If
            get_angle_flg = True
            seichi_flg = True
            Return 999
        End If

        ReDim seikai_saikadan_mark_or_not(0 To hyou_yoko_su + 1)

        ' One row height measured on the left edge and one column width measured on the bottom
        ' edge; these size the marker cells probed next.
        yazirusi_tate = (corner_y(2) - corner_y(1)) / hyou_tate_su
        yazirusi_haba = (corner_x(3) - corner_x(2)) / hyou_yoko_su
        For k = 1 To hyou_yoko_su + 1
            seikai_saikadan_mark_or_not(k) = False
        Next

        For k = 1 To hyou_yoko_su
            For k2 = 1 To 2
                border_x(k, k2) = 0
            Next
        Next

        border_count = 0

        ' Each marker cell is probed along four lines at 0.25, 0.45, 0.65 and 0.85 of a row height
        ' above the bottom edge, following the edge's tilt through uuy(2)/yazirusi_haba. The cell
        ' counts as marked when chk_cell_point hits reach 2.1 times the cell width; with a width
        ' of 20, that is 42 of 84 samples.
        k = 1
        work_sum = 0
        For k2 = 0 To 3
            d1 = corner_x(2) + (k - 1) * yazirusi_haba
            For m_x = d1 To d1 + yazirusi_haba
                m_y = corner_y(2) + (m_x - corner_x(2)) * uuy(2) / yazirusi_haba - yazirusi_tate * ((k2 + 1.25) / 5)
                If chk_cell_point(m_x, m_y) = True Then
                    work_sum = work_sum + 1
                End If
            Next
        Next

        ' Cell 1 must be marked, or the sheet is rejected.
        If work_sum >= 0.7 * yazirusi_haba * 3 Then
            seikai_saikadan_mark_or_not(k) = True
        Else
            get_angle_flg = False
            Exit Function
        End If

        k = 2
        work_sum = 0
        For k2 = 0 To 3
            d1 = corner_x(2) + (k - 1) * yazirusi_haba
            For m_x = d1 To d1 + yazirusi_haba
                m_y = corner_y(2) + (m_x - corner_x(2)) * uuy(2) / yazirusi_haba - yazirusi_tate * ((k2 + 1.25) / 5)
                If chk_cell_point(m_x, m_y) = True Then
                    work_sum = work_sum + 1
                End If
            Next
        Next

        ' Cell 2 must be blank; a mark here rejects the sheet.
        If work_sum >= 0.7 * yazirusi_haba * 3 Then
            get_angle_flg = False
            Exit Function
        End If


        ' Cells 3 and 4 must both be marked, giving the pattern marked, blank, marked, marked that
        ' get_pos_x checks again.
        For k = 3 To 4
            work_sum = 0
            For k2 = 0 To 3
                d1 = corner_x(2) + (k - 1) * yazirusi_haba
                For m_x = d1 To d1 + yazirusi_haba
                    m_y = corner_y(2) + (m_x - corner_x(2)) * uuy(2) / yazirusi_haba - yazirusi_tate * ((k2 + 1.25) / 5)
                    If chk_cell_point(m_x, m_y) = True Then
                        work_sum = work_sum + 1
                    End If
                Next
            Next
            pctSource.Image = bmp
            If work_sum >= 0.7 * yazirusi_haba * 3 Then
                seikai_saikadan_mark_or_not(k) = True
            Else
                get_angle_flg = False
                Exit Function
            End If
        Next

        seichi_flg = True

        ' The same probe one row higher, over the first cell only, sets
        ' seikai_saikadan_no_ue_hidarihasi, which get_pos_x uses to place id_keta. Failing this
        ' probe is not fatal.
        seikai_saikadan_no_ue_hidarihasi = False
        work_sum = 0
        For k2 = 0 To 3
            d1 = corner_x(2)
            For m_x = d1 To d1 + yazirusi_haba
                m_y = corner_y(2) + (m_x - corner_x(2)) * uuy(2) / yazirusi_haba - yazirusi_tate * ((k2 + 1.25) / 5) - yazirusi_tate
                If chk_cell_point(m_x, m_y) = True Then
                    work_sum = work_sum + 1
                End If
            Next
        Next
        If work_sum >= 0.7 * yazirusi_haba * 3 Then
            seikai_saikadan_no_ue_hidarihasi = True
        End If

        '　回答欄の位置を求める
        get_pos_x(True)

        ' get_pos_x's return value is ignored on this path.
        get_angle_flg = True
        pctSource.Image = bmp

        get_angle_new = 1
        get_angle_flg = True
L0:
        Exit Function

L2:
        get_angle_flg = False
        Resume L0

    End Function

    ''' <summary>
    ''' Records dark runs at least half a column wide as column numbers and pixel positions in
    ''' ListBox5, ListBox6 and ListBox8, then in pos_x. Returns 1 when the runs begin with the
    ''' marker pattern, -9898 otherwise, and -1 on noise left of the grid or on an error.
    ''' </summary>
    Private Function get_pos_x(ByVal seikai_or_not As Boolean) As Integer

        Dim nn(hyou_yoko_su + 1) As Integer
        Dim mark_or_not(hyou_yoko_su + 1) As Integer
        Dim k2, w1, w2 As Double
        Dim a1, a2, d1, d2 As Double
        Dim n_w As Integer

        Dim work_count As Integer
        Dim s_color As System.Drawing.Color
        Dim i_r As Integer
        Dim i_g As Integer
        Dim i_b As Integer
        Dim sum As Integer

        Dim t_ax As Double
        Dim t_ay As Double
        Dim t_bx As Double
        Dim t_by As Double
        Dim t_lx As Double

        d2 = (corner_y(2) - corner_y(1)) / hyou_tate_su
        t_lx = (corner_x(3) - corner_x(2)) / hyou_yoko_su

        Dim dark_threshold As Double

        ' A pixel's darkness is 765 - (R + G + B): 0 for white, 765 for black. The threshold of d2
        ' * 255 is an average of one third dark per sample. Example: d2 = 30 gives 7650, which 10
        ' black pixels already exceed.
        dark_threshold = d2 * 255


        On Error GoTo L1
        get_pos_x = 0
        ListBox6.Items.Clear()
        ListBox5.Items.Clear()
        ListBox8.Items.Clear()
        get_pos_cnt = get_pos_cnt + 1

        work_count = 0
        ' The first sample column lies 0.3 of a column width left of corner 2, outside the grid;
        ' darkness there aborts with -1.
        a1 = corner_x(2) - 0.3 * t_lx

        t_ax = a1 - corner_x(2)
        ' Each sample column starts one pixel off the bottom edge line at x = a1 and takes d2
        ' steps of vvy(2)/d2, which adds up to one row height.
        t_ay = t_ax * uuy(2) / t_lx + corner_y(2) + 1
        sum = 0
        For k2 = 1 To d2
            t_bx = a1
            t_by = t_ay + k2 * vvy(2) / d2
            s_color = bmp.GetPixel(t_bx, t_by)
            i_r = s_color.R
            i_g = s_color.G
            i_b = s_color.B
            sum += 765 - (i_r + i_g + i_b)
        Next
        If sum > dark_threshold Then
            MsgBox("左下欄外にノイズがあります。")
            Return -1
        End If

        sum = 0

        ' Alternates two scans to the right: across light columns until a dark one (w1), then
        ' across dark columns until light returns (w2). Both stop a third of a column past corner
        ' 3, and the outer loop ends once a light scan reaches corner 3.
        Do
            Do While sum <= dark_threshold And a1 < corner_x(3) + t_lx / 3
                a1 = a1 + 1
                t_ax = a1 - corner_x(2)
                t_ay = t_ax * uuy(2) / t_lx + corner_y(2) + 1
                sum = 0
                For k2 = 1 To d2
                    t_bx = a1
                    t_by = t_ay + k2 * vvy(2) / d2
                    s_color = bmp.GetPixel(t_bx, t_by)
                    i_r = s_color.R
                    i_g = s_color.G
                    i_b = s_color.B
                    sum += 765 - (i_r + i_g + i_b)
                Next
            Loop

            If a1 >= corner_x(3) Then Exit Do

            w1 = a1

            Do While sum > dark_threshold And a1 < corner_x(3) + t_lx / 3

                a1 = a1 + 1
                t_ax = a1 - corner_x(2)
                t_ay = t_ax * uuy(2) / t_lx + corner_y(2) + 1
                sum = 0
                For k2 = 1 To d2
                    t_bx = a1
                    t_by = t_ay + k2 * vvy(2) / d2
                    s_color = bmp.GetPixel(t_bx, t_by)
                    i_r = s_color.R
                    i_g = s_color.G
                    i_b = s_color.B
                    sum += 765 - (i_r + i_g + i_b)
                Next
            Loop

            If (a1 >= corner_x(3)) And (sum > dark_threshold) Then
                MsgBox("左下欄外にノイズがあります。")
                Exit Do
            End If

            w2 = a1

            ' Runs narrower than half a column are skipped.
            If w2 - w1 < t_lx * 0.5 Then Continue Do

            ' Pixel positions become 1-based column numbers by rounding. Example: corner_x(2) =
            ' 100, t_lx = 20 and w1 = 142 give Int(0.5 + 2.1) + 1 = 3, and w2 = 181 gives 5.
            ' ListBox5 holds start/end pairs, ListBox6 the matching pixels with the end minus one,
            ' and ListBox8 the starts only.
            ListBox5.Items.Add(Int(0.5 + (w1 - corner_x(2)) / t_lx) + 1)
            ListBox8.Items.Add(Int(0.5 + (w1 - corner_x(2)) / t_lx) + 1)
            ListBox5.Items.Add(Int(0.5 + (w2 - corner_x(2)) / t_lx) + 1)

            ListBox6.Items.Add(w1)
            ListBox6.Items.Add(w2 - 1)

        Loop

        If ListBox5.Items.Count < 2 Then
        Else

            For k2 = 0 To hyou_yoko_su + 1
                nn(k2) = 0
            Next

            ' nn puts 1 at each run start and -1 at each run end, and the running sum sets
            ' mark_or_not to 1 for the covered columns. Example: the pair 3, 5 marks columns 3 and
            ' 4.
            For k2 = 0 To ListBox5.Items.Count - 2 Step 2
                nn(Val(ListBox5.Items.Item(k2))) = 1
                nn(Val(ListBox5.Items.Item(k2 + 1))) = -1
            Next

            n_w = 0
            For k2 = 0 To hyou_yoko_su + 1
                n_w = n_w + nn(k2)
                mark_or_not(k2) = n_w
            Next

            ' id_keta defaults to 5. When the upper probe was marked, it becomes one less than the
            ' first marked column from 5 to 15, and column id_keta + 1 is then forced to count as
            ' marked.
            id_keta = 5
            If seikai_saikadan_no_ue_hidarihasi = True Then

                For k2 = 5 To 15
                    If mark_or_not(k2) = 1 Then
                        id_keta = k2 - 1
                        Exit For
                    End If
                Next
            End If
            mark_or_not(id_keta + 1) = 1

            work_count = 0
            For k2 = 1 To hyou_yoko_su
                If mark_or_not(k2) = 1 Then
                    work_count = work_count + 1
                End If
            Next

            ' An odd count of marked columns is padded with two entries at the last column and at
            ' corner 3.
            If (work_count Mod 2) = 1 Then
                ListBox5.Items.Add(hyou_yoko_su)
                ListBox6.Items.Add(corner_x(3))
                ListBox5.Items.Add(hyou_yoko_su)
                ListBox6.Items.Add(corner_x(3))
            End If

            If seikai_or_not = True Then


                For k2 = 1 To hyou_yoko_su
                    border_x(k2, 1) = 0
                    border_x(k2, 2) = 0
                Next

                border_count = 0

                work_count = 0

                ' Marked columns after id_keta + 1 alternately open and close a border. Example:
                ' id_keta = 5 with marks at 8, 12 and 15 gives (8, 12) and (15, 0), and the check
                ' below turns that 0 into hyou_yoko_su.
                For k2 = id_keta + 2 To hyou_yoko_su
                    If mark_or_not(k2) = 1 Then
                        border_count = border_count + (1 - work_count)
                        border_x(border_count, work_count + 1) = k2
                        work_count = 1 - work_count
                    End If
                Next
            End If

            If border_x(border_count, 2) = 0 Then
                border_x(border_count, 2) = hyou_yoko_su
            End If

            ' pos_x holds a pixel x for each column, 0 where unknown.
            ReDim pos_x(0 To hyou_yoko_su + 1)

            For k2 = 0 To hyou_yoko_su + 1
                pos_x(k2) = 0
            Next

            If ListBox6.Items.Count > 4 Then
                pos_x(Val(ListBox5.Items.Item(4))) = Val(ListBox6.Items.Item(4))
            End If

            ' Consecutive (column, pixel) entries, including the gap between one run and the next,
            ' are joined linearly for columns a1 to a2 - 1. Example: (3, 142) and (5, 180) give
            ' pos_x(3) = 142 and pos_x(4) = 161. Equal columns fill nothing, so no division by
            ' zero occurs.
            For k2 = 0 To ListBox5.Items.Count - 2
                a1 = Val(ListBox5.Items.Item(k2))
                a2 = Val(ListBox5.Items.Item(k2 + 1))
                d1 = Val(ListBox6.Items.Item(k2))
                d2 = Val(ListBox6.Items.Item(k2 + 1))

                For work_count = a1 To a2 - 1
                    pos_x(work_count) = (d2 - d1) / (a2 - a1) * (work_count - a1) + d1
                Next
            Next

            ' When the last entry reaches the final column, that column is placed one column width
            ' left of corner 3.
            If a2 = hyou_yoko_su Then

                pos_x(hyou_yoko_su) = corner_x(3) - t_lx
            End If

            If ListBox5.Items.Item(ListBox5.Items.Count - 1) < hyou_yoko_su Then
                For k2 = ListBox5.Items.Item(ListBox5.Items.Count - 1) + 1 To hyou_yoko_su
                    pos_x(k2) = 0
                Next
            End If

            ' id_keta is kept only when the upper probe was marked; otherwise it goes back to 5.
            If seikai_saikadan_no_ue_hidarihasi = True Then
                GoTo L2
            End If

            id_keta = 5

        End If
L2:

        ' Success needs at least four entries: starts 1, 2, 3, then an end past column 4. That is,
        ' column 1 is marked, column 2 is blank, and columns 3 and 4 are marked.
        If ListBox5.Items.Count < 4 Then
            Return -9898
        ElseIf (ListBox5.Items.Item(0) = 1 And ListBox5.Items.Item(1) = 2 And _
            ListBox5.Items.Item(2) = 3 And ListBox5.Items.Item(3) > 4) Then
            Return 1
        Else
            Return -9898
        End If

' Any runtime error in the scan shows its message and returns -1.
L1:
        MsgBox(ErrorToString())
        Return -1

    End Function
End Class
