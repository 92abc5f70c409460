' Reads the scanned answer-key or questionnaire-definition sheet in pctSource row by row into
' strings of 0 and 1, saves an analyzed copy, and then goes to scoring, settings or discard
' according to a follow-up dialog. chk_seikai drives the read: for each serial row it calls
' chk_gyou, which maps the serial number onto a frame and a sheet row and asks cell_chk about each
' column; chk_line is the per-pixel darkness and colour test. open_seikai, read_sheet and
' read_kaitou_data reset shared state (bmp, flg, parameter, group data) before a new sheet is
' loaded. correct_arg, shrink_image, DrawPage and the resize handler prepare and display the
' image. Most state is held in form fields shared with the rest of Form1, such as bmp, parameter,
' seikaifilenam and the HSV working fields.
Imports System.IO
Imports System.Runtime.InteropServices


Partial Friend Class Form1
    Inherits System.Windows.Forms.Form
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Path of a temporary image; end_ deletes it only when the file it names is exactly
    ''' kaitou_org_tmp.jpg.
    ''' </summary>
    Private kaitou_org_tmp As String
    '--------------------------------------------
    ' マーク表の枠情報
    '--------------------------------------------

    Private open_seika_flg As Boolean
    ' SetWindowPosを利用する宣言
    ' --------------------------------------------------------
    <DllImport("user32", EntryPoint:="SetWindowPos", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    End Function
    ''' <summary>
    ''' gyou_total is the number of answer rows per frame (hyou_tate_su minus three) times the
    ''' number of frames. For example, 25 rows and 2 frames give 44 row reads. Each row string is
    ''' added to both list boxes. The image is then saved under a unique name and Dialog3 decides
    ''' what happens next.
    ''' </summary>
    Private Sub chk_seikai()

        '==============================
        '     マーク表の解析①
        '==============================
        Dim i As Integer
        Dim gyou_total As Integer
        Dim sep_pos As Integer

        ' The GoTo skips past the handler block. Any runtime error below lands at errck, which
        ' re-enables the form and resumes at Exit_, so nothing after the failing line runs.
        On Error GoTo errck
        GoTo no_errck
errck:
        MsgBox("認識できない画像です。001")
        TabControl1.Enabled = True
        Me.Enabled = True
        Resume Exit_

no_errck:

        ' border_count is the number of detected frames; with none, gyou_total would be zero or
        ' negative and there would be nothing to read.
        If border_count <= 0 Then
            MsgBox("認識できない画像です。002")
            TabControl1.Enabled = True
            Me.Enabled = True
            Exit Sub
        End If
        gyou_total = (hyou_tate_su - 3) * border_count
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()

        ProgressBar1.Maximum = gyou_total
        For i = 1 To gyou_total
            Dim buf As String = chk_gyou(i, True) '１行分の読込
            ListBox1.Items.Add(buf)
            ListBox2.Items.Add(buf)

            ProgressBar1.Value = i
            If buf = "[終端]" Then      'マーク表の終わり
                ProgressBar1.Value = gyou_total
                Exit For
            End If
            ' chk_gyou has already shown why the row could not be read.
            If buf = "[初期設定異常]" Or buf = "[枠外指定]" Then
                TabControl1.Enabled = True
                Me.Enabled = True
                Exit Sub
            End If
            ' The form stays disabled while rows are read, and DoEvents keeps it repainting. Each
            ' exit path below sets Me.Enabled back to True.
            Me.Enabled = False       '処理中は入力を受付けない
            Application.DoEvents()   '処理中でも ui スレッドが動くように
        Next i

        fnam = seikaifilenam
cut_folder:

        ' Cuts everything up to the last path separator, leaving only the file name.
        sep_pos = InStr(fnam, IO.Path.DirectorySeparatorChar)
        ' InStr finds the first separator, so one folder level is cut per pass: C:\scan\key.jpg
        ' becomes scan\key.jpg, then key.jpg.
        If sep_pos > 0 Then
            fnam = Mid(fnam, sep_pos + 1)
            GoTo cut_folder
        End If

        Dim prefix As String = ""
find_free_name:

        ' The prefix grows by one underscore for each existing file, so an earlier analysis is not
        ' overwritten. If (分析済み)key.jpg exists, _(分析済み)key.jpg is tried, then __(分析済み)key.jpg.
        If File.Exists(Form3.Label1.Text & "\" & prefix & "(分析済み)" & fnam) = True Then
            prefix = prefix & "_"
            GoTo find_free_name
        End If

        fnam = Form3.Label1.Text & "\" & prefix & "(分析済み)" & fnam
        ' Dir with the Directory attribute returns an empty string when the folder is missing, and
        ' the Save below needs the folder to exist.
        If Dir(Form3.Label1.Text, FileAttribute.Directory) = "" Then
            ' ディレクトリ作成
            Directory.CreateDirectory(Form3.Label1.Text)
        End If

        ' 画像を保存
        pctSource.Image.Save(fnam, System.Drawing.Imaging.ImageFormat.Jpeg)


        ' parameter holds the saved copy's path; open_seikai and read_kaitou_data delete that file
        ' when the sheet is discarded.
        parameter = fnam

        Dim msgg As String

        ' RadioButton11 selects questionnaire-definition mode. Only the message wording, the
        ' dialog title and the OK button caption differ between the two branches.
        If RadioButton11.Checked = True Then

            msgg = "アンケート定義画像を  " & vbCrLf & fnam & vbCrLf & " に保存しました。" & vbCrLf

            msgg = msgg & vbCrLf & vbCrLf
            msgg = vbCrLf & msgg & "読み取り設定を変更し再読み取りする場合「設定」" & vbCrLf & vbCrLf

            Dialog3.OK_Button.Text = "読取箇所編集"
            Dialog3.Text = "アンケート定義画像読取終了"

        Else
            msgg = "正解の分析画像を " & vbCrLf & fnam & vbCrLf & " に保存しました。" & vbCrLf
            msgg = msgg & vbCrLf & "引き続き配点を入力する場合は「配点」" & vbCrLf & vbCrLf
            msgg = vbCrLf & msgg & "読み取り設定を変更し再読み取りする場合「設定」" & vbCrLf & vbCrLf

            Dialog3.OK_Button.Text = "配点"
            Dialog3.Text = "正解画像読取終了"

        End If

        msgg = vbCrLf & msgg & "読取った画像が不要なら「破棄」をクリックしてください。"
        Dialog3.Label1.Text = msgg

        LinkLabel13.Enabled = True
        LinkLabel11.Enabled = True
        LinkLabel14.Enabled = True

        ' -2 is HWND_NOTOPMOST and &H3 combines SWP_NOSIZE with SWP_NOMOVE. The form leaves the
        ' topmost band without moving or resizing before the modal dialog opens.
        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, &H3)

        ' bmp is re-pointed at the image now shown; chk_line reads its pixels from bmp.
        bmp = pctSource.Image
        pctSource.Refresh()

        Dim ret As DialogResult
        ret = Dialog3.ShowDialog
        ' Cancel leaves without building group data. Retry re-enables the edit links and returns
        ' to tab 0. Any other result falls through to set_groupe_data.
        If ret = System.Windows.Forms.DialogResult.Cancel Then
            Me.Enabled = True
            LinkLabel1.LinkVisited = False
            disp_seikai_set(False)
            Exit Sub
        End If
        If ret = System.Windows.Forms.DialogResult.Retry Then
            Me.Enabled = True
            LinkLabel1.LinkVisited = False
            LinkLabel13.Enabled = True
            LinkLabel5.Enabled = True
            LinkLabel11.Enabled = True
            LinkLabel14.Enabled = True

            disp_seikai_set(False)

        End If


        parameter = fnam


        TabControl1.Enabled = True
        Me.Enabled = True
        If ret = System.Windows.Forms.DialogResult.Retry Then
            TabControl1.SelectedIndex = 0

            TabControl1.Show()
            TabControl1.Enabled = True
            Exit Sub
        End If


        set_groupe_data()
        LinkLabel1.LinkVisited = True


Exit_:
        On Error GoTo 0
    End Sub
    '====================================================
    '    行の読込み(chk_gyou() )から呼ばれ
    '    マークの有無の判定
    '====================================================
    Private Function chk_line(ByVal x As Integer, ByVal y As Integer) As Boolean

        ' Returns True only for a pixel that is darker than def_black and whose HSV colour is not
        ' within 30 of the reference in color_h, color_s and color_v on all three axes. rgb2hsv
        ' works through the shared col_r/g/b and color_h/s/v fields, so the reference is copied
        ' into cr, cv and cs first and written back on both paths.
        chk_line_err_flg = False
        ' An exception, such as a coordinate outside the bitmap, returns False with
        ' chk_line_err_flg set, which separates a failed read from a blank pixel.
        On Error GoTo no_chk
        chk_line = False
        Dim bi As Color = bmp.GetPixel(x, y)
        ' Example: R=90, G=60, B=30 average to 60.
        Dim gr As Integer = (Int((bi.R)) + Int((bi.G)) + Int((bi.B))) / 3

        If gr >= def_black Then Exit Function    '濃い色 では白ならば
        '----------------------
        '  灰色のメモが入っている
        '　シートで対応
        '----------------------
        Dim cr As Integer = color_h
        Dim cv As Integer = color_v
        Dim cs As Integer = color_s
        ' --------------------------------------------
        ' 項目名を表すセル内の画像のうちのディフォルトの色
        ' h:53° v:245 s:117 r:207 g:203 b:101'灰色
        ' h:67° v:220 s:237 r:236 g:225 b:13 '黄色
        ' h:27° v:197 s:253 r:243 g:150 b:3 　'だいだい
        ' --------------------------------------------
        col_r = bi.R
        col_g = bi.G
        col_b = bi.B
        Call rgb2hsv()
        ' cr holds the hue. A pixel with h 60, s 120, v 240 against a reference of 53, 117, 245
        ' differs by 7, 3 and 5, so it counts as the reference colour and gives False.
        If Math.Abs(color_h - cr) < 30 And Math.Abs(color_s - cs) < 30 And Math.Abs(color_v - cv) < 30 Then
            color_v = cv : color_h = cr : color_s = cs
            Exit Function
        End If

        color_v = cv : color_h = cr : color_s = cs

        Return True   ' 文字画像
no_chk:
        On Error GoTo 0
        chk_line = False
        chk_line_err_flg = True

    End Function

    ''' <summary>
    ''' On Error Resume Next covers the whole routine, so a failing Kill, Dispose or load does not
    ''' stop the later steps. When a key is already loaded, Yes deletes the saved copy, resets
    ''' settings, disposes the images, clears groups and loads again; No leaves everything as it
    ''' was.
    ''' </summary>
    Private Sub open_seikai()
        Dim i As Integer

        On Error Resume Next

        'OpenFileDialog プロパティ設定
        dlgOpen.Multiselect = False

        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1
        open_seika_flg = True


        If seikaifilenam = "" Then
            load_seikai()
            If seikaifilenam = "" Then
                disp_seikai_set(False)
            End If
        Else
            '   正解シートを既に入力中に正解定義シートを開いた場合
            '   正解定義シートの読込から始める
            '   入力中の正解シートを初期化する
            '*********************************
            i = MsgBox("読み取り済みの正解(アンケート定義)画像情報を破棄します。", vbYesNo)

            If i = vbNo Then
                open_seika_flg = False
                TabControl1.Enabled = True
                disp_seikai_set(False)
                Exit Sub
            End If
            If parameter <> "" Then Kill(parameter)
            Call set_ini()

            If flg = True Then
                bmp.Dispose()
            End If
            const_borderflg = False

            pctSource.Image.Dispose()

            If flg = True Then bmp.Dispose() : flg = False
            seikaifilenam = ""
            Call cler_groupe()
            Call load_seikai()
            If seikaifilenam = "" Then
                disp_seikai_set(False)
                LinkLabel15.Enabled = False
                LinkLabel4.Enabled = False
                LinkLabel9.Enabled = False
                open_seika_flg = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' open_seikai must run first because it sets open_seika_flg and seikaifilenam, which decide
    ''' whether set_seikai_id runs and whether the tab control is re-enabled.
    ''' </summary>
    Private Sub read_sheet()

        open_seikai()


        seichi_flg = False

        If open_seika_flg = False Then Exit Sub

        set_seikai_id()

        If seikaifilenam = "" Then TabControl1.Enabled = True

        disp_seikai_set(False)


    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        GroupBox13.Hide()
        Call read_sheet()
    End Sub
    ''' <summary>
    ''' tosi_no counts rows across all frames from 1. With hyou_tate_su 25, gyou_su is 22: tosi_no
    ''' 22 gives frame 1, row 24, and tosi_no 23 gives frame 2, row 3. The result holds one
    ''' character per column from border_x(x,1) to border_x(x,2). For example, columns 5 to 8 with
    ''' only 6 marked give "0100". The result can also be one of the bracketed status strings.
    ''' </summary>
    Private Function chk_gyou(ByVal tosi_no As Integer, ByVal dip_flg As Boolean) As String
        ' -------------------------------------------------------------------------
        ' 行の読込みをしてさて読み込んだものを返す
        ' tosi_noは通し番号
        ' border_count;   枠の数
        ' border_x(n, x)
        ' -------------------------------------------------------------------------
        Dim x As Integer        ' 行 横位置
        Dim yy As Integer        ' 行 縦位置
        Dim y As Integer
        Dim e1 As Integer
        Dim e2 As Integer
        Dim gyou_no As Integer
        Dim gyou As String
        Dim gyou_su As Integer
        gyou = ""
        ' --------------------------------
        '  マークシート基本設定
        ' --------------------------------

        gyou_su = hyou_tate_su
        y = hyou_yoko_su
        ' Only 20 to 35 rows and 13 to 74 columns pass. Anything else, including zero from an
        ' unset value, is refused before gyou_su is used as a divisor.
        If gyou_su < 20 Or gyou_su > 35 Or y < 13 Or y > 74 Then
            MsgBox("マークシートの設定が異常です。")
            Return "[初期設定異常]"
        End If

        gyou_su = gyou_su - 3
        ' --------------------------------
        '  読む行を求める
        ' --------------------------------

        x = Int((tosi_no - 1) / gyou_su)

        ' Sheet rows run from 3 to gyou_su + 2 in every frame. The first two rows and one more are
        ' left out of the count.
        gyou_no = tosi_no - gyou_su * x + 2    '見掛け上の行　

        x = x + 1         '実質上の行　

        If x > border_count Then Return "[終端]"  'マーク表の終わり

        e1 = border_x(x, 1)     '実質上の行の見掛け列
        e2 = border_x(x, 2)

        gyou = ""
        ' TextBox9 and TextBox8 are the limits that TextBox8_TextChanged clamps to 14–81 and
        ' 14–41. A frame starting beyond the first, or a row beyond the second, aborts the read.
        If e1 > Val(TextBox9.Text) Or gyou_no > Val(TextBox8.Text) Then   'TextBox9,TextBox8
            MsgBox(Str(e1) & " " & " " & " " & TextBox9.Text & " のエラーです")
            Return "[枠外指定]"
        End If

        For yy = e1 To e2
            If cell_chk(yy, gyou_no, dip_flg) = True Then
                gyou = gyou & "1"
            Else
                gyou = gyou & "0"
            End If
        Next yy
        Return gyou      '読み取った１行

    End Function
    '----------------------------------
    '横軸のスケール(バランサー)を描く
    '----------------------------------

    Sub DrawPage(ByVal g As Graphics)
        Dim y As Integer
        Dim x As Integer
        Dim i0 As Integer
        Dim i1 As Integer
        Dim i As Integer
        Dim s1 As String
        Dim s2 As String
        Dim sf As Font
        Dim sf2 As Font
        Dim brush As SolidBrush
        Dim rate As Double
        s1 = "↓"
        s2 = "｢黒｣判定境界"
        sf = New Font("Arial", 10)
        sf2 = New Font("Arial", 7.5)

        brush = New SolidBrush(Color.Red)
        ' rate is TextBox6 read as a percentage of the box width. For example, 40 on a 300-pixel
        ' box puts the arrow at x 115 and the label at x 120.
        rate = Val(TextBox6.Text) / 100

        i = PictureBox1.Width * rate
        g.DrawString(s1, sf, brush, i - 5, 24)
        g.DrawString(s2, sf2, System.Drawing.Brushes.Chocolate, i, 20)

        i1 = PictureBox1.Height - 15
        i = PictureBox1.Width * rate

        g.DrawString("|", sf2, brush, i - 3, i1)


        'Pen(色),座標(始点x,始点y,終点x,終点y)
        x = 0

        ' One vertical bar is drawn per col_balance entry 0 to 255, mirrored so entry 0 sits at x
        ' 257 and entry 255 at x 2. Heights are capped at Height-22, so bar tops range from
        ' Height-22 for a zero count up to 0, and each bar reaches down to i1.
        Do
            y = col_balance(x)
            If y > PictureBox1.Height - 22 Then y = PictureBox1.Height - 22
            y = PictureBox1.Height - y - 22
            i0 = 255 - x
            g.DrawLine(Pens.Black, i0 + 2, y, i0 + 2, i1)
            x = x + 1
        Loop While x <= 255
        sf.Dispose()
        sf2.Dispose()
        brush.Dispose()

    End Sub
    ''' <summary>
    ''' Clamps the form to the primary screen, then lays out the controls. Panel1 fills the width
    ''' left of the tab control, and pctSource fills Panel1 minus both scroll bars.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim hMem As Integer
        Dim wMem As Integer
        '***********************************
        '画面の自動変更
        '***********************************
        hMem = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        wMem = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width

        If Me.Width >= wMem Then Me.Width = wMem
        If Me.Height >= hMem Then Me.Height = hMem - 20

        Panel1.Top = CInt(ProgressBar1.Top + 1.2 * ProgressBar1.Height)
        Panel1.Left = 5
        Panel1.Width = CInt(Me.Width - TabControl1.Width * 1.1 - 5)
        Panel1.Height = Me.Height - ProgressBar1.Top - ProgressBar1.Height * 8

        ' --------------------------------------------
        ' 画像を表示する領域
        ' --------------------------------------------
        pctSource.Top = 0
        pctSource.Left = 0

        pctSource.Width = Panel1.Width - VScrollBar1.Width

        pctSource.Height = Panel1.Height - HScrollBar1.Height

        VScrollBar1.Top = 0
        VScrollBar1.Left = Panel1.Width - VScrollBar1.Width

        HScrollBar1.Top = Panel1.Top + Panel1.Height - HScrollBar1.Height

        PictureBox2.Width = pctSource.Width
        PictureBox2.Height = pctSource.Height

        ' --------------------------------------------
        '  「切り替え」 TabControlの设定
        ' --------------------------------------------
        If Me.Width - TabControl1.Width * 1.1 - 5 <= PictureBox6.Left + PictureBox6.Width Then
            TabControl1.Left = PictureBox6.Left + PictureBox6.Width
        Else
            TabControl1.Left = Me.Width - TabControl1.Width * 1.1 - 5
        End If
        ' --------------------------------------------
        ' TabControlそのもの
        ' --------------------------------------------
        TabControl1.Height = Me.Height - 50
        TabControl1.Top = 0

        ' --------------------------------------------
        '  PictureBox1の下の青い帯部分
        '  読込率　横軸
        ' --------------------------------------------
        ProgressBar1.Width = pctSource.Width - 1
        ProgressBar1.Left = 5

        Label21.Top = Label21.Height
        Label21.Left = TabControl1.Left

        LinkLabel2.Top = Label21.Top + Label21.Height - LinkLabel2.Height
        LinkLabel2.Left = Label21.Left + Label21.Width * 1.05
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs)
        ' Draws only while the box is visible; PictureBox1_Paint1 below draws without this check.
        If PictureBox1.Visible = True Then
            DrawPage(e.Graphics)
        End If
    End Sub

    ''' <summary>
    ''' markuninfo_file_set runs before the confirmation, so it happens even when the user cancels.
    ''' After Close, End stops the whole process.
    ''' </summary>
    Private Sub end_()
        ' 終了ボタン クリック
        Dim i As Integer
        On Error GoTo del_result_done
        markuninfo_file_set()
        i = MsgBox("プログラムを終了します。", vbOKCancel)
        If i = vbCancel Then Exit Sub

        ' --------------------------------------------
        ' 分析結果保存場所 = Form3.Label1.Text
        ' --------------------------------------------
        del_result_dir()
        GoTo del_result_done
del_result_error:
        Resume del_temp_file
del_result_done:
        On Error GoTo del_result_error


del_temp_file:
        If kaitou_org_tmp > "" Then
            On Error GoTo del_temp_error
            ' Dir returns just the file name, so the Kill runs only when the path names an
            ' existing kaitou_org_tmp.jpg.
            If Dir(kaitou_org_tmp, vbNormal) = "kaitou_org_tmp.jpg" Then Kill(kaitou_org_tmp)

        End If
        GoTo close_form
del_temp_error:
        Resume close_form
close_form:
        Me.Close()
        End
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs)
        ' Val reads non-numeric text as 0, so "abc" becomes 14; likewise 90 in TextBox9 becomes
        ' 81.
        If Val(TextBox8.Text) < 14 Then TextBox8.Text = 14
        If Val(TextBox8.Text) > 41 Then TextBox8.Text = 41

        If Val(TextBox9.Text) < 14 Then TextBox9.Text = 14
        If Val(TextBox9.Text) > 81 Then TextBox9.Text = 81
    End Sub

    '---------------------------------
    '正解の読込とメニュー表示切替
    '---------------------------------

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        ' The menu is reset first. Then either a key is loaded, or, when one exists, the scoring
        ' input starts.
        disp_seikai_set(False)
        If seikaifilenam = "" Then
            ' /正解未取得なら読込み
            Call open_seikai()
        Else
            '  '正解取得済みなら配点処理の入力へ
            Call read_seikai()
            Me.Enabled = True
        End If
    End Sub

    '---------------------------------------------
    '　バランサーの描写
    '---------------------------------------------
    Private Sub PictureBox1_Paint1(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        DrawPage(e.Graphics)
    End Sub

    '------------------------------------
    '　切替により配点に移る
    '------------------------------------
    Private Sub LinkLabel10_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        TabControl1.SelectedIndex = 0

        TabControl1.Show()
        TabControl1.Enabled = True
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        TabControl1.Hide()
    End Sub
    ''' <summary>
    ''' Loads one of four sample sheets from the program folder, chosen by ComboBox3. When read_end
    ''' is set, it asks first, then clears groups, disposes the images, deletes the saved copy and
    ''' resets settings.
    ''' </summary>
    Private Sub read_kaitou_data()
        Dim i As Integer
        Dim i2 As Integer

        Dim fn() As String = New String(3) {"\mksheet00.jpg", "\mksheet01.jpg", "\mksheet02.jpg", "\mksheet03.jpg"}

        ' -----------------------------------------------------
        '   読込サンプル選択

        i = ComboBox3.SelectedIndex

        If read_end = True Then
            i2 = MsgBox("現在処理中の正解データを破棄し、新たなデータを読み込みます。よろしいですか。...Y/N", vbYesNo)

            If i2 = vbNo Then
                Me.Enabled = True
                Exit Sub
            End If

            Call cler_groupe()

            pctSource.Image.Dispose()

            If flg Then bmp.Dispose() : flg = False

            If parameter <> "" Then
                ' A Kill failure, such as an already deleted file, is ignored.
                On Error Resume Next
                Kill(parameter)

                On Error GoTo 0
            End If

            Call set_ini()
            '**************************************************

        End If

        GoTo load_template
template_error:
        MsgBox("指定したファイルがないか他のプログラムで使用中のため、開くことができません。")
        On Error GoTo 0
        Exit Sub

load_template:

        ' 選択した項目により読込み
        On Error GoTo template_error
        ' With no selection, the index is -1, so the array lookup fails and lands in
        ' template_error, as a missing or locked file does.
        pctSource.Image = Drawing.Image.FromFile(Application.StartupPath & fn(i))
        On Error GoTo 0

        ' The image is loaded first; index_to_bmp, the data file read and set_groupe_data follow
        ' in that order.
        index_to_bmp()
        Call read_seikai_data_file()
        Me.Enabled = True
        set_groupe_data()


    End Sub
    Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        read_kaitou_data()
    End Sub


    ''' <summary>
    ''' Rotates the shown image about the centre of bmp by the angle field. msg_flg True skips the
    ''' prompt; Cancel leaves the image unchanged.
    ''' </summary>
    Private Sub correct_arg(ByVal arg As Double, ByVal msg_flg As Boolean)
        Dim i As Double
        Dim j As Double
        Dim nx As Double
        Dim ny As Double

        Dim org_bmp As Bitmap
        Dim dst_bmp As Bitmap
        Dim pi As Color
        Dim gr As Integer
        Dim msg As String
        Dim x_min As Integer
        Dim y_min As Integer
        Dim x_max As Integer
        Dim y_max As Integer
        Dim buf As DialogResult
        Dim g As System.Drawing.Graphics

        msg = "読み込んだ画像が1度以上傾いています。角度補正をすると誤読は少なくなります。" & vbCrLf & vbCrLf
        msg = msg & "この作業には時間(数十秒から～1分程度)かかります。よろしいですか？"
        msg = msg & vbCrLf & vbCrLf & "キャンセル　を選択すると角度の補正は行わず、作業は継続します。"
        If msg_flg = False Then
            buf = MsgBox(msg, vbOKCancel)
            If buf = vbCancel Then Exit Sub
        End If

        Label24.Visible = True
        ' On Error Resume Next here means a failing pixel step is skipped and the loops go on.
        On Error Resume Next
        PictureBox2.Image = pctSource.Image
        Me.Enabled = False


        org_bmp = New Bitmap(PictureBox2.Image)
        dst_bmp = New Bitmap(pctSource.Image)
        g = Graphics.FromImage(dst_bmp)

        g.FillRectangle(Brushes.White, 0, 0, dst_bmp.Width, dst_bmp.Height)

        ProgressBar1.ForeColor = Color.Red
        ProgressBar1.Maximum = org_bmp.Width
        ProgressBar1.Minimum = 0

        Cursor = Windows.Forms.Cursors.WaitCursor

        ' TextBox3, TextBox1, TextBox4 and TextBox2 are the left, top, right and bottom margins in
        ' percent. A width of 1000 with 5 and 5 gives an x window of 50 to 950.
        x_min = org_bmp.Width * Val(TextBox3.Text) / 100
        y_min = org_bmp.Height * Val(TextBox1.Text) / 100
        x_max = org_bmp.Width * (1 - Val(TextBox4.Text) / 100)
        y_max = org_bmp.Height * (1 - Val(TextBox2.Text) / 100)

        nx = bmp.Width / 2

        ny = bmp.Height / 2
        '画像の幅、高さの分だけまわす

        For i = 0 To org_bmp.Width - 1

            ProgressBar1.Value = i

            For j = 0 To org_bmp.Height - 1

                '回転後の座標を求める
                Dim ii As Double = (i - nx) * Math.Cos(angle) + (j - ny) * Math.Sin(angle) + nx
                Dim jj As Double = -(i - nx) * Math.Sin(angle) + (j - ny) * Math.Cos(angle) + ny


                '範囲外なら描画しない
                If ii < 0 Or ii >= dst_bmp.Width Or j < 0 Or j >= dst_bmp.Height Then
                    Continue For

                End If
                ' Only pixels whose target lies inside the margins are taken, and of those only
                ' ones darker than def_black are written. The result is dark marks on the white
                ' canvas filled above.
                If ii > x_min And ii < x_max And jj > y_min And jj < y_max Then
                    pi = org_bmp.GetPixel(Int(i), Int(j))
                Else
                    pi = Color.White
                End If

                gr = (Int((pi.R)) + Int((pi.G)) + Int((pi.B))) / 3
                If gr < def_black Then
                    dst_bmp.SetPixel(Int(ii), Int(jj), pi)
                End If
            Next
            System.Windows.Forms.Application.DoEvents()
        Next


        ProgressBar1.Value = ProgressBar1.Maximum
        pctSource.Image = dst_bmp

        g.Dispose()
        org_bmp.Dispose()

        On Error GoTo 0

        ProgressBar1.ForeColor = Color.Yellow

        Cursor = Windows.Forms.Cursors.Default
        Me.Enabled = True

        Label24.Visible = False
    End Sub

    ''' <summary>
    ''' Example: dm "0101" with ttle_ "ABCD" gives "B･D". An empty dm returns an empty string, and
    ''' ttle_ must be at least as long as dm.
    ''' </summary>
    Private Function dmcnv(ByVal dm As String, ByVal ttle_ As String) As String
        '    表示データ｢1｣の位置のttleを出力
        Dim i As Integer
        Dim cnt As Integer
        Dim nx As Integer
        Dim buf As String
        Dim s2 As String
        dmcnv = ""
        nx = Len(dm) - 1
        If nx < 0 Then Exit Function
        cnt = 0

        s2 = ""

        For i = 0 To nx
            buf = dm.Substring(i, 1)

            If buf = "1" Then
                cnt = cnt + 1
                If cnt > 1 Then

                    s2 = "･"
                End If
                dmcnv = dmcnv & s2 & ttle_.Substring(i, 1)
            End If
        Next
    End Function

    ''' <summary>
    ''' Works only when RadioButton8 is checked and returns 0 otherwise; in that mode it returns the
    ''' original width. Images wider than 2000 are scaled to width 2000 with the same aspect, so
    ''' 3000x1800 becomes 2000x1200.
    ''' </summary>
    Private Function shrink_image(ByVal filenam As String) As Long
        Dim i As Long
        Dim g As System.Drawing.Graphics
        Dim bmpMain As Bitmap
        Dim bmpNew As Bitmap
        Dim dblRatio As Double
        Dim rectfSize As RectangleF
        If RadioButton8.Checked Then
        Else
            Return 0

        End If

        i = pctSource.Image.Width

        If i <= 2000 Then

            Return i
        End If


        dblRatio = 2000 / i

        bmpMain = pctSource.Image
        bmpNew = New Bitmap(2000, dblRatio * bmpMain.Height, bmpMain.PixelFormat)
        '画像変更後のBitmapオブジェクトを作成
        g = Graphics.FromImage(bmpNew)
        '再描画
        rectfSize = New RectangleF(0, 0, dblRatio * bmpMain.Width, dblRatio *
         bmpMain.Height)
        g.DrawImage(bmpMain, rectfSize)
        g.Dispose()
        '新しいイメージを元のPictureBoxに表示
        pctSource.Image = bmpNew
        ' The old image is disposed only after pctSource holds the new one.
        bmpMain.Dispose()

        Return i


    End Function
End Class
