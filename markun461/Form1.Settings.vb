' Saves and restores the settings of this form and Form3 in a text file under
' Documents\markuninfo, runs the startup sequence, and prepares the answer-key view and the
' per-row mark tables. At load, Form1_Load checks for a second instance, makes sure the settings
' file exists, and loads it through folder_set and markuninfo_file_read. It then checks the
' license code with chk_pass and builds the timestamped results path with make_saving_folder.
' markuninfo_file_set and markuninfo_file_read share file number 1 and must list the same fields
' in the same order, because the reader assigns values purely by position.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Environment
Partial Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes one value per CRLF-terminated line: Form3's folder text, a "()" placeholder,
    ''' Form3.ComboBox3's index, then every checkbox and radio button as "1" or "0" and the text
    ''' boxes. The order here is the order markuninfo_file_read expects. OpenMode.Output replaces
    ''' any earlier content.
    ''' </summary>
    Private Sub markuninfo_file_set()
        Dim valu2 As String

        On Error GoTo Err_handle
        markunifofile_name = doc_folder + "\markuninfo\markuninfo.txt"
        FileClose(1)
        FileOpen(1, markunifofile_name, OpenMode.Output) '書き込みモードでファイルを開く
        Print(1, Form3.TextBox2.Text)
        Print(1, vbCrLf)
        Print(1, "()")
        Print(1, vbCrLf)
        ' Str gives a leading space for non-negative numbers, so the trims leave just the digits;
        ' an index of -1 is written as "-1".
        valu2 = RTrim(LTrim(Str(Form3.ComboBox3.SelectedIndex)))
        Print(1, valu2)
        Print(1, vbCrLf)
        If Form3.CheckBox2.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton1.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton2.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton12.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton17.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton16.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        Print(1, TextBox1.Text)
        Print(1, vbCrLf)
        Print(1, TextBox2.Text)
        Print(1, vbCrLf)
        Print(1, TextBox3.Text)
        Print(1, vbCrLf)
        Print(1, TextBox4.Text)
        Print(1, vbCrLf)
        If CheckBox1.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        Print(1, TextBox5.Text)
        Print(1, vbCrLf)
        Print(1, TextBox6.Text)
        Print(1, vbCrLf)
        Print(1, TextBox7.Text)
        Print(1, vbCrLf)
        If RadioButton18.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton15.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton6.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton5.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton13.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton14.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton19.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton9.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton8.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton7.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton23.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        If RadioButton21.Checked = True Then
            valu2 = "1"
        Else
            valu2 = "0"
        End If
        Print(1, valu2)
        Print(1, vbCrLf)
        GoTo Exit_jmp
' Any failure closes all open files, shows a message saying the information file could not be
' written (aborting), and closes this form. Execution then falls through to Exit_jmp.
Err_handle:
        FileClose()
        On Error GoTo 0
        MsgBox("インフォメーションファイルへの書き込みができませんでした。" + vbCrLf + "（中断します)")
        Close()
Exit_jmp:
        FileClose()


    End Sub
    ''' <summary>
    ''' Reads the fields back in the order markuninfo_file_set writes them. Each flag goes through
    ''' chksub, which maps 0 to False and 1 to True.
    ''' </summary>
    Private Sub markuninfo_file_read()
        Dim buf As String
        Dim vard As Integer
        ' Indexed by the stored flag: chksub(0)=False, chksub(1)=True. Any other stored number is
        ' out of range and raises an error, which jumps to Err_handle.
        Dim chksub(1) As Boolean
        chksub(1) = True
        chksub(0) = False


        On Error GoTo Err_handle

        FileClose(1)
        FileOpen(1, doc_folder + "\markuninfo\markuninfo.txt", OpenMode.Input)
        buf = ""

        ' The folder path is read with LineInput so the whole first line is taken as it stands.
        ' The later fields are read with Input, one delimited field at a time.
        buf = LineInput(1)
        buf = RTrim(LTrim(buf))
        Form3.TextBox2.Text = buf
        ' This Input consumes the "()" placeholder line, and the value is discarded.
        Input(1, buf)
        Input(1, buf)
        vard = Val(buf)
        Form3.ComboBox3.SelectedIndex = vard

        Input(1, buf)
        vard = Val(buf)
        ' The stored flag drives both Form3.CheckBox2 and this form's CheckBox2.
        Form3.CheckBox2.Checked = chksub(vard)
        CheckBox2.Checked = chksub(vard)

        Input(1, buf)
        vard = Val(buf)
        RadioButton1.Checked = chksub(vard)
        Input(1, buf)
        vard = Val(buf)
        RadioButton2.Checked = chksub(vard)
        Input(1, buf)
        vard = Val(buf)
        RadioButton12.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton17.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton16.Checked = chksub(vard)
        Input(1, buf)
        TextBox1.Text = buf
        Input(1, buf)
        TextBox2.Text = buf
        Input(1, buf)
        TextBox3.Text = buf
        Input(1, buf)
        TextBox4.Text = buf
        Input(1, buf) : vard = Val(buf)
        CheckBox1.Checked = chksub(vard)
        Input(1, buf)
        TextBox5.Text = buf
        Input(1, buf)
        TextBox6.Text = buf
        Input(1, buf)
        TextBox7.Text = buf
        Input(1, buf) : vard = Val(buf)
        RadioButton18.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton15.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton6.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton5.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton13.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton14.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton19.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton9.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton8.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton7.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)
        RadioButton23.Checked = chksub(vard)
        Input(1, buf) : vard = Val(buf)

        RadioButton21.Checked = chksub(vard)
        ' RadioButton20 gets the opposite of RadioButton21. For example, a stored 1 checks
        ' RadioButton21 and unchecks RadioButton20 (chksub(0)).
        RadioButton20.Checked = chksub(1 - vard)
        GoTo exit_fn

' On any error, such as a missing file, too few lines, or a flag other than 0 or 1, the file is
' rewritten from the controls' current state. Controls assigned before the failure keep the values
' already read, so the rewritten file holds that mix.
Err_handle:
        FileClose()
        markuninfo_file_set()
        Resume exit_fn
exit_fn:
        FileClose(1)

    End Sub

    ''' <summary>
    ''' markunifofile_name is set before the existence check, so markuninfo_file_set writes to the
    ''' same path. A missing file is created from the current control state before it is read back.
    ''' </summary>
    Private Sub folder_set() ' 作業保存経路の決定

        markunifofile_name = doc_folder + "\markuninfo\markuninfo.txt"
        If File.Exists(markunifofile_name) = False Then
            markuninfo_file_set()
        End If


        FileClose(1)
        On Error GoTo 0
        markuninfo_file_read() ' markuninfoから読み込み
    End Sub

    ''' <summary>
    ''' Returns "空" for an existing empty folder, "空でない" for an existing non-empty one, and "無い"
    ''' when the folder does not exist. Both subfolders and files count as content.
    ''' </summary>
    Private Function markun_result_chk(folder_name As String) As String
        Dim folder_buffer As String

        markun_result_chk = "不明"
        folder_buffer = folder_name
        If Directory.Exists(folder_buffer) = True Then
            If Directory.GetDirectories(folder_buffer).Length + Directory.GetFiles(folder_buffer).Length = 0 Then
                markun_result_chk = "空"
            Else
                markun_result_chk = "空でない"
            End If
        Else
            markun_result_chk = "無い"
        End If
    End Function

    ''' <summary>
    ''' Only the base folder from Form3.TextBox2 is created here. The timestamped subfolder is just
    ''' composed as a path and shown in Form3.Label1 and TextBox10.
    ''' </summary>
    Private Sub make_saving_folder()
        Dim folder_name As String
        Dim folder_status As String
        Dim TimeInfo As Date = Date.Now
        Dim w_date As String

        folder_name = RTrim(LTrim(Form3.TextBox2.Text))
        folder_status = markun_result_chk(folder_name)
        If folder_status = "無い" Then
            Directory.CreateDirectory(folder_name)
        End If
        ' The format gives the date as year-month-day with the hour, minute and second in
        ' brackets. This string is also kept alone in Form3.Label6.
        w_date = TimeInfo.ToString("yyyy-MM-dd[HHmmss]")
        ' A trailing backslash is ensured so that the timestamp becomes a child folder name, not a
        ' suffix of the base folder's name.
        If folder_name.Substring(Len(folder_name) - 1, 1) <> "\" Then
            folder_name = folder_name + "\"
        End If
        Form3.Label6.Text = w_date
        Form3.Label1.Text = folder_name + w_date
        TextBox10.Text = Form3.Label1.Text
        ' Form1_Load disables the form again right after this call when Form3 is about to be
        ' shown.
        Me.Enabled = True

    End Sub

    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim path_buf_data As String
        Dim buf As String
        Dim resultInfo As DialogResult
        Dim dgbuf As Integer
        Dim sf1 As StreamReader
        Dim i0 As Integer

        doc_folder = GetFolderPath(SpecialFolder.MyDocuments)
        ' GetProcessesByName returns every process with this program's name, this one included. An
        ' upper bound above 0 means at least two are running, so the program shows a message and
        ' ends.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            MsgBox("このプログラムの二重起動はできません。", MsgBoxStyle.OkOnly, "Markun Ver4.61 二重起動")
            End
        End If
        cmbo_path = False
        cmbo_path2 = False
        pctsource_visible = True
        naming_pass = False
        ComboBox2.SelectedIndex = 0
        ComboBox3.SelectedIndex = 0
        ComboBox1.SelectedIndex = 0

        RadioButton12.Checked = True
        RadioButton17.Checked = True


        ' The settings folder and file under Documents are created before folder_set reads them,
        ' so the read normally finds a file.
        If Directory.Exists(doc_folder + "\markuninfo") = False Then
            Directory.CreateDirectory(doc_folder + "\markuninfo")
        End If
        If File.Exists(doc_folder + "\markuninfo\markuninfo.txt") = False Then
            markuninfo_file_set()
        End If
        Timer1.Enabled = True


        ' Keeps only the first two characters of the current directory, for example "C:" from
        ' "C:\work". The license log then sits in a markuninfo folder on that drive.
        def_drv = CurDir()
        If def_drv.Length >= 2 Then
            def_drv = def_drv.Substring(0, 2)
        End If
        If Directory.Exists(def_drv + "\markuninfo") = False Then
            Directory.CreateDirectory(def_drv + "\markuninfo")
        End If
        If File.Exists(def_drv + "\markuninfo\markunlog.txt") = False Then
            set_infofile("未認証")
        End If

        prg_data_folder = def_drv + "\markuninfo\markunlog.txt"

        ' st_flg stays True for the rest of the load and is cleared at the end of this handler.
        st_flg = True
        ' Sizes Dialog4 to 1.2 times Label4's extent past its left and top offsets.
        Dialog4.Width = CType(Dialog4.Label4.Left + Dialog4.Label4.Width * 1.2, Integer)
        Dialog4.Height = CType(Dialog4.Label4.Top + Dialog4.Label4.Height * 1.2, Integer)
        Form3.ComboBox3.SelectedIndex = 0

        Dim buf_2 As String = ""
        Dim buf_0 As String = ""


        all_count = 0 ' 採点した答案の枚数(試用版は合計10枚まで)
        Form5.DataGridView1.ReadOnly = True
        Form5.DataGridView2.ReadOnly = True
        Label15.Left = GroupBox13.Left
        Form5.Label2.Text = "0"
        err_log_flg = False
        flg = False
        buf = ""
        panel_close = False
        kinji_flg = False
        const_borderflg = False
        markuninfopathcreate = False
        buf = "下記のそれぞれのリンクテキストをクリックして作業を進めてください"
        Label15.Text = buf

        org_f_0 = dlgOpen.Filter
        org_f_1 = dlgOpen.FileName
        set_ini()
        Panel7.Visible = False

        passformdispflg = False
        ' Deriving inst_drv from Form3.Label1.Text can throw, for example when the label is empty.
        ' The handler resumes past the assignment, and inst_drv keeps its previous value.
        On Error GoTo Err_handle
        buf_0 = Form3.Label1.Text
        inst_drv = System.IO.Directory.GetParent(buf_0).ToString()
        GoTo Further_step
Err_handle:
        Resume Further_step
Further_step:


        On Error GoTo 0

        FileClose(1)
        folder_set()
        path_buf_data = prg_data_folder
        ' Dir returns the file name only when the log exists. Otherwise the else branch records
        ' "未認証" (unauthenticated) and asks for a key.
        If Dir(path_buf_data) = "markunlog.txt" Then
            sf1 = New StreamReader(path_buf_data, System.Text.Encoding.Default)

            ' Only the eighth line is kept, because buf holds the last line read. At end of file
            ' ReadLine gives Nothing, whose length 0 fails the length-12 test.
            For dgbuf = 1 To 8
                buf = sf1.ReadLine()
            Next
            sf1.Close()
            ' A line that is still the unauthenticated marker, or that is not exactly 12
            ' characters, sends the user to Dialog4. An OK result saves whatever was typed through
            ' set_infofile.
            If buf = "[認証番号]未認証" Or Len(buf) <> 12 Then
                passformdispflg = False
                resultInfo = Dialog4.ShowDialog()
                If resultInfo = System.Windows.Forms.DialogResult.OK Then
                    passformdispflg = True
                    set_infofile(Dialog4.TextBox1.Text)
                End If
            Else
                i0 = Val((buf.Substring(Len(buf) - 6, 6)))
                ' The license code is the last six characters of the 12-character line.
                buf = buf.Substring(Len(buf) - 6, 6)
                LinkLabel2.Hide()
                Label21.Hide()
                ' On a valid code, Dialog4 is reconfigured to display the stored key read-only
                ' without a cancel button. It is not shown here.
                If chk_pass(buf) = True Then
                    LinkLabel2.Hide()
                    Label21.Hide()
                    passformdispflg = True
                    Dialog4.Cancel_Button.Hide()
                    Dialog4.Text = "Markun V4.61 ライセンスキー"
                    Dialog4.Label2.Hide()
                    Dialog4.Label3.Text = "お買い上げありがとうございました。" + vbCrLf + "ライセンスキーは下記のとおりです。"
                    Dialog4.TextBox1.PasswordChar = ""
                    Dialog4.TextBox1.Text = buf
                    Dialog4.TextBox1.ReadOnly = True
                Else
                    resultInfo = Dialog4.ShowDialog()
                    passformdispflg = False
                    If resultInfo = System.Windows.Forms.DialogResult.OK Then
                        passformdispflg = True
                        set_infofile(Dialog4.TextBox1.Text)

                    End If
                End If
            End If
        Else
            passformdispflg = False
            set_infofile("未認証")
            resultInfo = Dialog4.ShowDialog()


            If resultInfo = System.Windows.Forms.DialogResult.OK Then
                passformdispflg = True
                set_infofile(Dialog4.TextBox1.Text)
            End If
        End If
        ' Label21 and LinkLabel2 stay visible only when no valid key was accepted during this
        ' load.
        If passformdispflg = False Then
            Label21.Visible = True
            LinkLabel2.Visible = True
        Else
            Label21.Visible = False
            LinkLabel2.Visible = False
        End If
        buf_2 = RTrim(LTrim(Form3.TextBox2.Text))
        ' "未設定" (not set) stands for no saved results folder. It is replaced with
        ' Documents\markunresults, which is created if missing.
        If buf_2 = "未設定" Then
            Form3.TextBox2.Text = doc_folder + "\markunresults"
            If Directory.Exists(Form3.TextBox2.Text) = False Then
                Directory.CreateDirectory(Form3.TextBox2.Text)
            End If
            buf_2 = doc_folder
        End If
        ' When Form3.CheckBox2 is unchecked, the results path is composed and Form3 is shown
        ' non-modally. Form3's top-left corner is placed at this form's centre, and this form
        ' stays disabled.
        If Form3.CheckBox2.Checked = False Then
            make_saving_folder()
            Me.Enabled = False
            Form3.Top = CType(Me.Top + Me.Height / 2, Integer)
            Form3.Left = CType(Me.Left + Me.Width / 2, Integer)
            Form3.Show()
        Else
            make_saving_folder()
        End If
        ComboBox3.SelectedIndex = ComboBox2.SelectedIndex
        st_flg = False

    End Sub
    Public Shared Function IsEmptyDirectory(dir As String) As Boolean
        'ディレクトリが存在しない時はFalse
        If Not Directory.Exists(dir) Then
            Return False
        End If
        ' Any exception while listing entries, such as access being denied, also yields False. So
        ' False covers a missing, unreadable or non-empty folder.
        Try
            'ディレクトリ下のファイルとディレクトリを取得
            Dim files As String() = Directory.GetFileSystemEntries(dir)

            'ファイルとディレクトリがない場合はTrue
            Return (files.Length = 0)
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Despite the parameter name, path is a license code. Only a six-character code can pass. Each
    ''' character's Val is multiplied by the weight in w1 at the same position, and the code is
    ''' accepted when the total is 181 or 205.
    ''' </summary>
    Friend Function chk_pass(path As String) As Boolean
        Dim pass_buf As String
        Dim w1(6) As Integer
        Dim resultInfo As DialogResult
        Dim w2 As Integer
        Dim w3 As Integer
        Dim w4 As Integer
        Dim w5 As String
        Dim w6 As String

        w6 = "499237"
        Dialog4.Label5.Text = w6 '開発用
        w1(1) = 8
        w1(2) = 5
        w1(3) = 3
        w1(4) = 7
        w1(5) = 2
        w1(6) = 9
        chk_pass = False
        w2 = 0 '結果
        w5 = path '認証番号
        w3 = 0
        If Len(w5) = 6 Then
            For w4 = 1 To 6
                ' Worked example: "123456" gives 8*1+5*2+3*3+7*4+2*5+9*6 = 119, which is rejected.
                ' Non-digit characters count as 0.
                w3 = w3 + w1(w4) * Val(Mid(w5, w4, 1))
            Next
        End If
        If w3 = 181 Or w3 = 205 Then
            chk_pass = True
        End If
        Return chk_pass
    End Function

    ''' <summary>
    ''' When parameter equals "/////" or names a missing file, the link visited marks are reset and
    ''' nothing loads. Otherwise the image is loaded, the border or angle setup runs, the view
    ''' switches, and Form6 is shown.
    ''' </summary>
    Private Sub set_groupe_data()

        If parameter = "/////" Then
            LinkLabel13.LinkVisited = False
            LinkLabel9.LinkVisited = False
        Else
            If File.Exists(parameter) = False Then
                MsgBox("正解ファイルの読み取りができません。")
                LinkLabel13.LinkVisited = False
                LinkLabel9.LinkVisited = False
            Else
                ' The previous image is disposed before the new one replaces it. Image.FromFile
                ' keeps its source file open until the image is disposed.
                pctSource.Image.Dispose()
                pctSource.Image = Image.FromFile(parameter)
                index_to_bmp()
                ' With const_borderflg set, the border is rebuilt from ComboBox1's index;
                ' otherwise get_angle_new(True) runs.
                If const_borderflg = True Then
                    set_const_border(ComboBox1.SelectedIndex) '前回の作業境界線の設定
                Else
                    get_angle_new(True)
                End If
                disp_seikai_set(False)
                ' Form6's picture box is sized to match pctSource before Form6 is shown.
                Form6.pctSource00.Height = pctSource.Height
                Form6.pctSource00.Width = pctSource.Width
                Form6.Label14.Text = groupe_count
                Form6.Show()

            End If
        End If
    End Sub
    ''' <summary>
    ''' True shows the image view: the picture, progress bar and buttons. False shows the
    ''' instruction view with the links, group boxes and pictures. Panel7 appears only in the
    ''' instruction view and only when RadioButton11 is checked.
    ''' </summary>
    Private Sub disp_seikai_set(show_image_view As Boolean)
        Panel1.Visible = show_image_view
        Panel7.Visible = (Not show_image_view) And RadioButton11.Checked
        PictureBox5.Visible = Not show_image_view
        PictureBox6.Visible = Not show_image_view
        pctSource.Visible = show_image_view
        ProgressBar1.Visible = show_image_view
        Label17.Visible = Not show_image_view
        Label15.Visible = Not show_image_view
        LinkLabel12.Visible = Not show_image_view
        LinkLabel15.Visible = Not show_image_view
        LinkLabel12.Visible = Not show_image_view
        GroupBox13.Visible = Not show_image_view
        GroupBox12.Visible = Not show_image_view
        GroupBox11.Visible = Not show_image_view
        PictureBox3.Visible = Not show_image_view
        PictureBox4.Visible = Not show_image_view
        Button3.Visible = show_image_view
        Button8.Visible = show_image_view
        Button6.Visible = show_image_view
        Button7.Visible = show_image_view
        LinkLabel16.Visible = Not show_image_view
    End Sub
    ''' <summary>
    ''' For each ListBox1 line, up to 20 characters, b_or_w(row, ...) is turned into a permutation
    ''' of 1..20 whose first entries are the positions holding "1", in order. A row with no "1" gets
    ''' -1 in slot 1.
    ''' </summary>
    Private Sub set_seikai_id()
        Dim item_cnt As Integer
        Dim j As Integer
        Dim rs_cnt As Integer
        Dim str_len As Integer
        Dim wrk_cnt As Integer
        Dim b_w_buf As Integer
        Dim k As Integer
        Dim cmbo_buf As String
        Dim gikou_flg As Integer

        item_cnt = ListBox1.Items.Count
        For rs_cnt = 1 To item_cnt
            '------------------seikai設定-------------
            For j = 1 To 20
                b_or_w(rs_cnt, j) = j
            Next j
            wrk_cnt = 1
            cmbo_buf = CType(ListBox1.Items(rs_cnt - 1), String)
            cmbo_buf = RTrim(LTrim(cmbo_buf))
            ' The "終端" (terminator) line ends processing, and rows after it are left untouched.
            If cmbo_buf = "終端" Then
                Exit For
            End If
            str_len = Len(cmbo_buf)
            If str_len > 20 Then
                str_len = 20
            End If
            gikou_flg = -1
            For j = 1 To str_len
                ' A character counts as marked only when its Val is exactly 1; other digits and
                ' non-digits are ignored.
                k = Val(Mid((cmbo_buf), j, 1))
                If k = 1 Then
                    gikou_flg = 1
                    ' Swap trace for "0101": at j=2 the row becomes 2,1,3,4; at j=4 it becomes
                    ' 2,4,3,1. The marked positions 2 and 4 are now at the front.
                    b_w_buf = b_or_w(rs_cnt, wrk_cnt)
                    b_or_w(rs_cnt, wrk_cnt) = CType(j, Short)
                    b_or_w(rs_cnt, j) = CType(b_w_buf, Short)
                    wrk_cnt = wrk_cnt + 1
                End If
            Next j
            If gikou_flg = -1 Then
                b_or_w(rs_cnt, 1) = -1
            End If
            '-----------------------------------------
        Next rs_cnt
        ' The flags and links are set even when ListBox1 is empty.
        haiten_ok = True
        LinkLabel15.Enabled = True
        LinkLabel4.Enabled = True
        LinkLabel9.Enabled = True

    End Sub
End Class
