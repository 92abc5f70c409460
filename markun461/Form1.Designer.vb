Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents MarkunV40についてMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ライセンスキーについてLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel10 As System.Windows.Forms.LinkLabel
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents LinkLabel9 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel11 As System.Windows.Forms.LinkLabel
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel14 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ファイルFToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了EToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnrainnherupuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents マーくんVer44についてToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ファイルFToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了EToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents オンラインマニュアルMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents マーくんVer44についてAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ライセンスキーについてLToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ファイルFToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了EToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents オンラインマニュアルMToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents マーくんVer44についてAToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ライセンスキーについてLToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip

    Friend WithEvents Button2 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents Label15 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents 終了EToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 保存設定OToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents dlgSave As SaveFileDialog
    Friend WithEvents Process1 As Process

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TabPage1 As New TabPage("読み取り設定")
        Dim TabPage2 As New TabPage("保存設定")
        Me.PictureBox5 = New PictureBox()
        Me.Label15 = New Label()
        Me.Label17 = New Label()
        Me.GroupBox16 = New GroupBox()
        Me.RadioButton10 = New RadioButton()
        Me.RadioButton11 = New RadioButton()
        Me.GroupBox14 = New GroupBox()
        Me.ComboBox3 = New ComboBox()
        Me.Label31 = New Label()
        Me.TextBox14 = New TextBox()
        Me.Label33 = New Label()
        Me.TextBox15 = New TextBox()
        Me.Label37 = New Label()
        Me.GroupBox11 = New GroupBox()
        Me.LinkLabel1 = New LinkLabel()
        Me.LinkLabel3 = New LinkLabel()
        Me.LinkLabel13 = New LinkLabel()
        Me.LinkLabel4 = New LinkLabel()
        Me.LinkLabel11 = New LinkLabel()
        Me.PictureBox3 = New PictureBox()
        Me.GroupBox12 = New GroupBox()
        Me.LinkLabel15 = New LinkLabel()
        Me.LinkLabel8 = New LinkLabel()
        Me.PictureBox4 = New PictureBox()
        Me.GroupBox13 = New GroupBox()
        Me.LinkLabel17 = New LinkLabel()
        Me.LinkLabel18 = New LinkLabel()
        Me.Panel7 = New Panel()
        Me.LinkLabel6 = New LinkLabel()
        Me.LinkLabel7 = New LinkLabel()
        Me.LinkLabel9 = New LinkLabel()
        Me.LinkLabel5 = New LinkLabel()
        Me.LinkLabel14 = New LinkLabel()
        Me.LinkLabel10 = New LinkLabel()
        Me.LinkLabel21 = New LinkLabel()
        Me.LinkLabel20 = New LinkLabel()
        Me.LinkLabel19 = New LinkLabel()
        Me.LinkLabel24 = New LinkLabel()
        Me.LinkLabel16 = New LinkLabel()
        Me.LinkLabel12 = New LinkLabel()
        Me.LinkLabel22 = New LinkLabel()
        Me.LinkLabel23 = New LinkLabel()
        Me.PictureBox6 = New PictureBox()
        Me.GroupBox15 = New GroupBox()
        Me.ListBox3 = New ListBox()
        Me.Button13 = New Button()
        Me.Label28 = New Label()
        Me.Label21 = New Label()
        Me.LinkLabel2 = New LinkLabel()
        Me.PictureBox7 = New PictureBox()
        Me.ProgressBar1 = New ProgressBar()
        Me.Panel1 = New Panel()
        Me.pctSource = New PictureBox()
        Me.PictureBox2 = New PictureBox()
        Me.VScrollBar1 = New VScrollBar()
        Me.HScrollBar1 = New HScrollBar()
        Me.Button3 = New Button()
        Me.Button6 = New Button()
        Me.Label24 = New Label()
        Me.Panel9 = New Panel()
        Me.Label22 = New Label()
        Me.Label25 = New Label()
        Me.Button7 = New Button()
        Me.Button8 = New Button()
        Me.Button9 = New Button()
        Me.TabControl1 = New TabControl()
        Me.GroupBox3 = New GroupBox()
        Me.ComboBox1 = New ComboBox()
        Me.Label18 = New Label()
        Me.TextBox9 = New TextBox()
        Me.Label19 = New Label()
        Me.TextBox8 = New TextBox()
        Me.Label20 = New Label()
        Me.GroupBox2 = New GroupBox()
        Me.Label1 = New Label()
        Me.TextBox1 = New TextBox()
        Me.Label2 = New Label()
        Me.TextBox2 = New TextBox()
        Me.Label3 = New Label()
        Me.TextBox3 = New TextBox()
        Me.Label4 = New Label()
        Me.TextBox4 = New TextBox()
        Me.Label5 = New Label()
        Me.TextBox5 = New TextBox()
        Me.Label6 = New Label()
        Me.TextBox6 = New TextBox()
        Me.Label7 = New Label()
        Me.TextBox7 = New TextBox()
        Me.CheckBox1 = New CheckBox()
        Me.Label8 = New Label()
        Me.Label39 = New Label()
        Me.Label10 = New Label()
        Me.Label40 = New Label()
        Me.Button1 = New Button()
        Me.PictureBox1 = New PictureBox()
        Me.GroupBox1 = New GroupBox()
        Me.RadioButton12 = New RadioButton()
        Me.RadioButton2 = New RadioButton()
        Me.RadioButton1 = New RadioButton()
        Me.GroupBox6 = New GroupBox()
        Me.RadioButton13 = New RadioButton()
        Me.RadioButton14 = New RadioButton()
        Me.GroupBox18 = New GroupBox()
        Me.RadioButton8 = New RadioButton()
        Me.RadioButton7 = New RadioButton()
        Me.Button2 = New Button()
        Me.GroupBox9 = New GroupBox()
        Me.RadioButton18 = New RadioButton()
        Me.RadioButton15 = New RadioButton()
        Me.GroupBox20 = New GroupBox()
        Me.RadioButton6 = New RadioButton()
        Me.RadioButton5 = New RadioButton()
        Me.GroupBox21 = New GroupBox()
        Me.RadioButton21 = New RadioButton()
        Me.RadioButton20 = New RadioButton()
        Me.GroupBox8 = New GroupBox()
        Me.RadioButton16 = New RadioButton()
        Me.RadioButton17 = New RadioButton()
        Me.GroupBox19 = New GroupBox()
        Me.RadioButton19 = New RadioButton()
        Me.RadioButton9 = New RadioButton()
        Me.GroupBox23 = New GroupBox()
        Me.RadioButton23 = New RadioButton()
        Me.RadioButton22 = New RadioButton()
        Me.GroupBox22 = New GroupBox()
        Me.ComboBox2 = New ComboBox()
        Me.Label34 = New Label()
        Me.TextBox12 = New TextBox()
        Me.Label35 = New Label()
        Me.TextBox13 = New TextBox()
        Me.Label36 = New Label()
        Me.Label38 = New Label()
        Me.TextBox10 = New TextBox()
        Me.Button5 = New Button()
        Me.CheckBox2 = New CheckBox()
        Me.Button4 = New Button()
        Me.ListBox1 = New ListBox()
        Me.ListBox2 = New ListBox()
        Me.ListBox4 = New ListBox()
        Me.ListBox5 = New ListBox()
        Me.ListBox6 = New ListBox()
        Me.ListBox8 = New ListBox()
        Me.ファイルFToolStripMenuItem6 = New ToolStripMenuItem("ファイル(&F)")
        Me.ToolStripMenuItem1 = New ToolStripMenuItem("正解データの保存(&S)")
        Me.保存設定OToolStripMenuItem = New ToolStripMenuItem("保存設定(&O)")
        Me.終了EToolStripMenuItem6 = New ToolStripMenuItem("終了(&X)")
        Me.ヘルプHToolStripMenuItem4 = New ToolStripMenuItem("ヘルプ(&H)")
        Me.オンラインマニュアルMToolStripMenuItem2 = New ToolStripMenuItem("オンラインマニュアル(&M)")
        Me.オンラインヘルプOToolStripMenuItem = New ToolStripMenuItem("オンラインヘルプ(&O)")
        Me.ToolStripSeparator7 = New ToolStripSeparator()
        Me.マーくんVer44についてAToolStripMenuItem2 = New ToolStripMenuItem("バージョン情報(&A)")
        Me.ライセンスキーについてLToolStripMenuItem3 = New ToolStripMenuItem("ライセンスキーについて(&L)")
        Me.終了EToolStripMenuItem = New ToolStripMenuItem()
        Me.終了EToolStripMenuItem1 = New ToolStripMenuItem()
        Me.MarkunV40についてMToolStripMenuItem = New ToolStripMenuItem()
        Me.ライセンスキーについてLToolStripMenuItem = New ToolStripMenuItem()
        Me.MenuStrip1 = New MenuStrip()
        Me.Timer1 = New Timer(Me.components)
        Me.dlgOpen = New OpenFileDialog()
        Me.dlgSave = New SaveFileDialog()
        Me.Process1 = New Process()
        Me.SuspendLayout()
        Me.ファイルFToolStripMenuItem6.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem1, Me.保存設定OToolStripMenuItem, Me.終了EToolStripMenuItem6})
        Me.ヘルプHToolStripMenuItem4.DropDownItems.AddRange(New ToolStripItem() {Me.オンラインマニュアルMToolStripMenuItem2, Me.オンラインヘルプOToolStripMenuItem, Me.ToolStripSeparator7, Me.マーくんVer44についてAToolStripMenuItem2, Me.ライセンスキーについてLToolStripMenuItem3})
        Me.MenuStrip1.Items.AddRange(New ToolStripItem() {Me.ファイルFToolStripMenuItem6, Me.ヘルプHToolStripMenuItem4})
        Me.PictureBox5.SetBounds(375, 525, 330, 76)
        Me.Controls.Add(Me.PictureBox5)
        Me.Label15.SetBounds(10, 32, 690, 36)
        Me.Label15.AutoSize = False
        Me.Controls.Add(Me.Label15)
        Me.Label17.SetBounds(10, 70, 690, 20)
        Me.Label17.Text = "用途とマークシートの種類を選び、上から順に作業してください。"
        Me.Label17.AutoSize = False
        Me.Controls.Add(Me.Label17)
        Me.GroupBox16.SetBounds(10, 95, 300, 55)
        Me.GroupBox16.Text = "用途"
        Me.Controls.Add(Me.GroupBox16)
        Me.RadioButton10.SetBounds(10, 22, 130, 24)
        Me.RadioButton10.Text = "テストの採点"
        Me.RadioButton10.Checked = True
        Me.GroupBox16.Controls.Add(Me.RadioButton10)
        Me.RadioButton11.SetBounds(150, 22, 140, 24)
        Me.RadioButton11.Text = "アンケートの集計"
        Me.GroupBox16.Controls.Add(Me.RadioButton11)
        Me.GroupBox14.SetBounds(320, 95, 380, 55)
        Me.GroupBox14.Text = "マークシートの種類"
        Me.Controls.Add(Me.GroupBox14)
        Me.ComboBox3.SetBounds(10, 22, 150, 24)
        Me.ComboBox3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.GroupBox14.Controls.Add(Me.ComboBox3)
        Me.Label31.SetBounds(170, 25, 30, 20)
        Me.Label31.Text = "横"
        Me.GroupBox14.Controls.Add(Me.Label31)
        Me.TextBox14.SetBounds(200, 22, 40, 24)
        Me.TextBox14.ReadOnly = True
        Me.GroupBox14.Controls.Add(Me.TextBox14)
        Me.Label33.SetBounds(250, 25, 30, 20)
        Me.Label33.Text = "縦"
        Me.GroupBox14.Controls.Add(Me.Label33)
        Me.TextBox15.SetBounds(280, 22, 40, 24)
        Me.TextBox15.ReadOnly = True
        Me.GroupBox14.Controls.Add(Me.TextBox15)
        Me.Label37.SetBounds(325, 25, 45, 20)
        Me.Label37.Text = "マス"
        Me.GroupBox14.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Panel7)
        Me.GroupBox11.SetBounds(10, 160, 330, 165)
        Me.GroupBox11.Text = "1. 正解と配点"
        Me.Controls.Add(Me.GroupBox11)
        Me.LinkLabel1.SetBounds(15, 25, 300, 22)
        Me.LinkLabel1.Text = "正解用紙の画像を読み取る"
        Me.GroupBox11.Controls.Add(Me.LinkLabel1)
        Me.LinkLabel3.SetBounds(15, 52, 300, 22)
        Me.LinkLabel3.Text = "保存した正解データを読み込む"
        Me.GroupBox11.Controls.Add(Me.LinkLabel3)
        Me.LinkLabel13.SetBounds(15, 79, 300, 22)
        Me.LinkLabel13.Text = "配点を設定する"
        Me.GroupBox11.Controls.Add(Me.LinkLabel13)
        Me.LinkLabel4.SetBounds(15, 106, 300, 22)
        Me.LinkLabel4.Text = "正解と配点を保存する"
        Me.GroupBox11.Controls.Add(Me.LinkLabel4)
        Me.LinkLabel11.SetBounds(15, 133, 300, 22)
        Me.LinkLabel11.Text = "マークの色を指定する"
        Me.GroupBox11.Controls.Add(Me.LinkLabel11)
        Me.PictureBox3.SetBounds(345, 160, 20, 165)
        Me.Controls.Add(Me.PictureBox3)
        Me.GroupBox12.SetBounds(10, 335, 330, 85)
        Me.GroupBox12.Text = "2. 採点"
        Me.Controls.Add(Me.GroupBox12)
        Me.LinkLabel15.SetBounds(15, 25, 300, 22)
        Me.LinkLabel15.Text = "答案の画像を採点する"
        Me.GroupBox12.Controls.Add(Me.LinkLabel15)
        Me.LinkLabel8.SetBounds(15, 52, 300, 22)
        Me.LinkLabel8.Text = "読み取れなかった答案を見る"
        Me.LinkLabel8.Visible = False
        Me.GroupBox12.Controls.Add(Me.LinkLabel8)
        Me.PictureBox4.SetBounds(345, 335, 20, 85)
        Me.Controls.Add(Me.PictureBox4)
        Me.GroupBox13.SetBounds(10, 430, 330, 85)
        Me.GroupBox13.Text = "3. 結果"
        Me.Controls.Add(Me.GroupBox13)
        Me.LinkLabel17.SetBounds(15, 25, 300, 22)
        Me.LinkLabel17.Text = "採点した画像を見る・印刷する"
        Me.GroupBox13.Controls.Add(Me.LinkLabel17)
        Me.LinkLabel18.SetBounds(15, 52, 300, 22)
        Me.LinkLabel18.Text = "採点結果の表を見る・保存する"
        Me.GroupBox13.Controls.Add(Me.LinkLabel18)
        Me.Panel7.SetBounds(10, 160, 330, 355)
        Me.Panel7.Visible = False
        Me.Panel7.BorderStyle = BorderStyle.FixedSingle
        Me.LinkLabel6.SetBounds(10, 10, 310, 22)
        Me.LinkLabel6.Text = "1. アンケート用紙の画像を読み取る"
        Me.Panel7.Controls.Add(Me.LinkLabel6)
        Me.LinkLabel7.SetBounds(10, 43, 310, 22)
        Me.LinkLabel7.Text = "   保存した読取箇所を読み込む"
        Me.Panel7.Controls.Add(Me.LinkLabel7)
        Me.LinkLabel9.SetBounds(10, 76, 310, 22)
        Me.LinkLabel9.Text = "   読取箇所を編集する"
        Me.Panel7.Controls.Add(Me.LinkLabel9)
        Me.LinkLabel5.SetBounds(10, 109, 310, 22)
        Me.LinkLabel5.Text = "   読取箇所を保存する"
        Me.Panel7.Controls.Add(Me.LinkLabel5)
        Me.LinkLabel14.SetBounds(10, 142, 310, 22)
        Me.LinkLabel14.Text = "   マークの色を指定する"
        Me.Panel7.Controls.Add(Me.LinkLabel14)
        Me.LinkLabel10.SetBounds(10, 175, 310, 22)
        Me.LinkLabel10.Text = "2. アンケートを集計する"
        Me.Panel7.Controls.Add(Me.LinkLabel10)
        Me.LinkLabel21.SetBounds(10, 208, 310, 22)
        Me.LinkLabel21.Text = "   読み取れなかった用紙を見る"
        Me.LinkLabel21.Visible = False
        Me.Panel7.Controls.Add(Me.LinkLabel21)
        Me.LinkLabel20.SetBounds(10, 241, 310, 22)
        Me.LinkLabel20.Text = "3. 集計した画像を見る・印刷する"
        Me.Panel7.Controls.Add(Me.LinkLabel20)
        Me.LinkLabel19.SetBounds(10, 274, 310, 22)
        Me.LinkLabel19.Text = "   集計結果の表を見る・保存する"
        Me.Panel7.Controls.Add(Me.LinkLabel19)
        Me.LinkLabel24.SetBounds(10, 307, 310, 22)
        Me.LinkLabel24.Text = "その他の設定"
        Me.Panel7.Controls.Add(Me.LinkLabel24)
        Me.LinkLabel16.SetBounds(10, 525, 150, 22)
        Me.LinkLabel16.Text = "その他の設定"
        Me.Controls.Add(Me.LinkLabel16)
        Me.LinkLabel12.SetBounds(170, 525, 100, 22)
        Me.LinkLabel12.Text = "終了"
        Me.Controls.Add(Me.LinkLabel12)
        Me.LinkLabel22.SetBounds(10, 552, 330, 22)
        Me.LinkLabel22.Text = "マークの文字を変えるには（ヘルプ）"
        Me.Controls.Add(Me.LinkLabel22)
        Me.LinkLabel23.SetBounds(10, 579, 330, 22)
        Me.LinkLabel23.Text = "結果の表について（ヘルプ）"
        Me.Controls.Add(Me.LinkLabel23)
        Me.PictureBox6.SetBounds(375, 160, 330, 355)
        Me.Controls.Add(Me.GroupBox15)
        Me.Controls.Add(Me.PictureBox6)
        Me.GroupBox15.SetBounds(375, 160, 330, 355)
        Me.GroupBox15.Text = "読み取れなかった答案"
        Me.GroupBox15.Visible = False
        Me.ListBox3.SetBounds(10, 22, 310, 280)
        Me.ListBox3.HorizontalScrollbar = True
        Me.GroupBox15.Controls.Add(Me.ListBox3)
        Me.Button13.SetBounds(220, 315, 100, 28)
        Me.Button13.Text = "閉じる"
        Me.GroupBox15.Controls.Add(Me.Button13)
        Me.Label28.SetBounds(375, 525, 330, 22)
        Me.Label28.Text = "処理中です。しばらくお待ちください。"
        Me.Label28.Visible = False
        Me.Label28.ForeColor = Color.Red
        Me.Controls.Add(Me.Label28)
        Me.Label21.SetBounds(720, 30, 80, 22)
        Me.Label21.Text = "試用版"
        Me.Label21.ForeColor = Color.Red
        Me.Controls.Add(Me.Label21)
        Me.LinkLabel2.SetBounds(800, 30, 200, 22)
        Me.LinkLabel2.Text = "ライセンスキーを入力する"
        Me.Controls.Add(Me.LinkLabel2)
        Me.PictureBox7.SetBounds(0, 24, 1200, 806)
        Me.PictureBox7.BackColor = Color.White
        Me.Controls.Add(Me.PictureBox7)
        Me.ProgressBar1.SetBounds(5, 30, 700, 12)
        Me.ProgressBar1.Visible = False
        Me.Controls.Add(Me.ProgressBar1)
        Me.Panel1.SetBounds(5, 45, 700, 730)
        Me.Panel1.Visible = False
        Me.Controls.Add(Me.Panel1)
        Me.pctSource.SetBounds(0, 0, 683, 713)
        Me.pctSource.Visible = False
        Me.pctSource.SizeMode = PictureBoxSizeMode.StretchImage
        Me.Panel1.Controls.Add(Me.pctSource)
        Me.PictureBox2.SetBounds(0, 0, 683, 713)
        Me.PictureBox2.Visible = False
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.VScrollBar1.SetBounds(683, 0, 17, 713)
        Me.Panel1.Controls.Add(Me.VScrollBar1)
        Me.HScrollBar1.SetBounds(5, 758, 683, 17)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Button3.SetBounds(5, 785, 80, 28)
        Me.Button3.Text = "拡大"
        Me.Button3.Visible = False
        Me.Controls.Add(Me.Button3)
        Me.Button6.SetBounds(90, 785, 80, 28)
        Me.Button6.Text = "縮小"
        Me.Button6.Visible = False
        Me.Controls.Add(Me.Button6)
        Me.Label24.SetBounds(180, 790, 500, 20)
        Me.Label24.Text = "傾きを補正しています。しばらくお待ちください。"
        Me.Label24.Visible = False
        Me.Label24.ForeColor = Color.Red
        Me.Controls.Add(Me.Label24)
        Me.Panel9.SetBounds(720, 60, 300, 170)
        Me.Panel9.Visible = False
        Me.Panel9.BorderStyle = BorderStyle.FixedSingle
        Me.Controls.Add(Me.Panel9)
        Me.Label22.SetBounds(5, 5, 290, 40)
        Me.Label22.Text = "画像の中のマーク（楕円）の線をクリックして色を取り出してください。"
        Me.Label22.AutoSize = False
        Me.Panel9.Controls.Add(Me.Label22)
        Me.Label25.SetBounds(5, 50, 290, 40)
        Me.Label25.Text = "■■■■■"
        Me.Label25.AutoSize = False
        Me.Label25.Font = New Font("MS UI Gothic", 20.0!)
        ' No mark colour picked: white, as set_ini's col_r/col_g/col_b (save_seikai_data writes this colour).
        Me.Label25.ForeColor = Color.White
        Me.Panel9.Controls.Add(Me.Label25)
        Me.Button7.SetBounds(5, 100, 90, 28)
        Me.Button7.Text = "決定"
        Me.Button7.Visible = False
        Me.Panel9.Controls.Add(Me.Button7)
        Me.Button8.SetBounds(100, 100, 90, 28)
        Me.Button8.Text = "キャンセル"
        Me.Button8.Visible = False
        Me.Panel9.Controls.Add(Me.Button8)
        Me.Button9.SetBounds(195, 100, 95, 28)
        Me.Button9.Text = "元に戻す"
        Me.Panel9.Controls.Add(Me.Button9)
        Me.TabControl1.SetBounds(720, 0, 470, 780)
        Me.TabControl1.Visible = False
        Me.TabControl1.Enabled = False
        Me.Controls.Add(Me.TabControl1)
        Me.GroupBox3.SetBounds(5, 5, 450, 55)
        Me.GroupBox3.Text = "用紙"
        TabPage1.Controls.Add(Me.GroupBox3)
        Me.ComboBox1.SetBounds(10, 22, 150, 24)
        Me.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.Label18.SetBounds(170, 25, 60, 20)
        Me.Label18.Text = "横(列)"
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.TextBox9.SetBounds(230, 22, 50, 24)
        Me.TextBox9.Text = "74"
        Me.TextBox9.ReadOnly = True
        Me.GroupBox3.Controls.Add(Me.TextBox9)
        Me.Label19.SetBounds(290, 25, 60, 20)
        Me.Label19.Text = "縦(行)"
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.TextBox8.SetBounds(350, 22, 50, 24)
        Me.TextBox8.Text = "33"
        Me.TextBox8.ReadOnly = True
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.Label20.SetBounds(405, 25, 40, 20)
        Me.Label20.Text = "マス"
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox2.SetBounds(5, 65, 450, 215)
        Me.GroupBox2.Text = "読み取り"
        TabPage1.Controls.Add(Me.GroupBox2)
        Me.Label1.SetBounds(10, 25, 150, 20)
        Me.Label1.Text = "上端の余白(%)"
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.TextBox1.SetBounds(165, 22, 50, 24)
        Me.TextBox1.Text = "2"
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.Label2.SetBounds(10, 55, 150, 20)
        Me.Label2.Text = "下端の余白(%)"
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.TextBox2.SetBounds(165, 52, 50, 24)
        Me.TextBox2.Text = "2"
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.Label3.SetBounds(10, 85, 150, 20)
        Me.Label3.Text = "左端の余白(%)"
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.TextBox3.SetBounds(165, 82, 50, 24)
        Me.TextBox3.Text = "2"
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.Label4.SetBounds(10, 115, 150, 20)
        Me.Label4.Text = "右端の余白(%)"
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.TextBox4.SetBounds(165, 112, 50, 24)
        Me.TextBox4.Text = "2"
        Me.GroupBox2.Controls.Add(Me.TextBox4)
        Me.Label5.SetBounds(230, 25, 150, 20)
        Me.Label5.Text = "マークとみなす割合(%)"
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.TextBox5.SetBounds(385, 22, 50, 24)
        Me.TextBox5.Text = "55"
        Me.GroupBox2.Controls.Add(Me.TextBox5)
        Me.Label6.SetBounds(230, 55, 150, 20)
        Me.Label6.Text = "黒レベル(%)"
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.TextBox6.SetBounds(385, 52, 50, 24)
        Me.TextBox6.Text = "30"
        Me.GroupBox2.Controls.Add(Me.TextBox6)
        Me.Label7.SetBounds(230, 85, 150, 20)
        Me.Label7.Text = "読み取り密度"
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.TextBox7.SetBounds(385, 82, 50, 24)
        Me.TextBox7.Text = "60"
        Me.GroupBox2.Controls.Add(Me.TextBox7)
        Me.CheckBox1.SetBounds(230, 112, 210, 24)
        Me.CheckBox1.Text = "黒レベルを自動で決める"
        Me.CheckBox1.Checked = True
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.Label8.SetBounds(10, 145, 40, 20)
        Me.Label8.Text = "白"
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.Label39.SetBounds(50, 145, 60, 20)
        Me.Label39.Text = ""
        Me.GroupBox2.Controls.Add(Me.Label39)
        Me.Label10.SetBounds(120, 145, 40, 20)
        Me.Label10.Text = "黒"
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.Label40.SetBounds(160, 145, 60, 20)
        Me.Label40.Text = ""
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.Button1.SetBounds(230, 175, 210, 28)
        Me.Button1.Text = "この設定で正解を読み直す"
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.PictureBox1.SetBounds(5, 285, 270, 140)
        Me.PictureBox1.BackColor = Color.White
        TabPage1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.SetBounds(5, 430, 450, 80)
        Me.GroupBox1.Text = "傾きの補正"
        TabPage1.Controls.Add(Me.GroupBox1)
        Me.RadioButton12.SetBounds(10, 20, 200, 24)
        Me.RadioButton12.Text = "確認せずに補正する"
        Me.GroupBox1.Controls.Add(Me.RadioButton12)
        Me.RadioButton2.SetBounds(220, 20, 200, 24)
        Me.RadioButton2.Text = "確認してから補正する"
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.RadioButton1.SetBounds(10, 48, 200, 24)
        Me.RadioButton1.Text = "補正しない"
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox6.SetBounds(5, 515, 450, 55)
        Me.GroupBox6.Text = "正解の読み取り箇所"
        TabPage1.Controls.Add(Me.GroupBox6)
        Me.RadioButton13.SetBounds(10, 22, 200, 24)
        Me.RadioButton13.Text = "画像に表示する"
        Me.GroupBox6.Controls.Add(Me.RadioButton13)
        Me.RadioButton14.SetBounds(220, 22, 200, 24)
        Me.RadioButton14.Text = "表示しない"
        Me.RadioButton14.Checked = True
        Me.GroupBox6.Controls.Add(Me.RadioButton14)
        Me.GroupBox18.SetBounds(5, 575, 450, 55)
        Me.GroupBox18.Text = "大きな画像"
        TabPage1.Controls.Add(Me.GroupBox18)
        Me.RadioButton8.SetBounds(10, 22, 200, 24)
        Me.RadioButton8.Text = "縮小して読み取る"
        Me.GroupBox18.Controls.Add(Me.RadioButton8)
        Me.RadioButton7.SetBounds(220, 22, 200, 24)
        Me.RadioButton7.Text = "そのまま読み取る"
        Me.RadioButton7.Checked = True
        Me.GroupBox18.Controls.Add(Me.RadioButton7)
        Me.Button2.SetBounds(355, 640, 100, 28)
        Me.Button2.Text = "閉じる"
        TabPage1.Controls.Add(Me.Button2)
        Me.GroupBox9.SetBounds(5, 5, 450, 55)
        Me.GroupBox9.Text = "採点した画像"
        TabPage2.Controls.Add(Me.GroupBox9)
        Me.RadioButton18.SetBounds(10, 22, 200, 24)
        Me.RadioButton18.Text = "保存する"
        Me.RadioButton18.Checked = True
        Me.GroupBox9.Controls.Add(Me.RadioButton18)
        Me.RadioButton15.SetBounds(220, 22, 200, 24)
        Me.RadioButton15.Text = "保存しない"
        Me.GroupBox9.Controls.Add(Me.RadioButton15)
        Me.GroupBox20.SetBounds(5, 65, 450, 55)
        Me.GroupBox20.Text = "採点した画像の○×"
        TabPage2.Controls.Add(Me.GroupBox20)
        Me.RadioButton6.SetBounds(10, 22, 200, 24)
        Me.RadioButton6.Text = "書き込む"
        Me.RadioButton6.Checked = True
        Me.GroupBox20.Controls.Add(Me.RadioButton6)
        Me.RadioButton5.SetBounds(220, 22, 200, 24)
        Me.RadioButton5.Text = "書き込まない"
        Me.GroupBox20.Controls.Add(Me.RadioButton5)
        Me.GroupBox21.SetBounds(5, 125, 450, 55)
        Me.GroupBox21.Text = "採点した画像の読み取り結果"
        TabPage2.Controls.Add(Me.GroupBox21)
        Me.RadioButton21.SetBounds(10, 22, 200, 24)
        Me.RadioButton21.Text = "書き込む"
        Me.RadioButton21.Checked = True
        Me.GroupBox21.Controls.Add(Me.RadioButton21)
        Me.RadioButton20.SetBounds(220, 22, 200, 24)
        Me.RadioButton20.Text = "書き込まない"
        Me.GroupBox21.Controls.Add(Me.RadioButton20)
        Me.GroupBox8.SetBounds(5, 185, 450, 55)
        Me.GroupBox8.Text = "用紙の情報が得られないとき"
        TabPage2.Controls.Add(Me.GroupBox8)
        Me.RadioButton16.SetBounds(10, 22, 200, 24)
        Me.RadioButton16.Text = "メッセージを出す"
        Me.GroupBox8.Controls.Add(Me.RadioButton16)
        Me.RadioButton17.SetBounds(220, 22, 200, 24)
        Me.RadioButton17.Text = "メッセージを出さない"
        Me.GroupBox8.Controls.Add(Me.RadioButton17)
        Me.GroupBox19.SetBounds(5, 245, 450, 55)
        Me.GroupBox19.Text = "複数行の設問"
        TabPage2.Controls.Add(Me.GroupBox19)
        Me.RadioButton19.SetBounds(10, 22, 200, 24)
        Me.RadioButton19.Text = "誤りの行で打ち切る"
        Me.GroupBox19.Controls.Add(Me.RadioButton19)
        Me.RadioButton9.SetBounds(220, 22, 200, 24)
        Me.RadioButton9.Text = "すべての行を読む"
        Me.RadioButton9.Checked = True
        Me.GroupBox19.Controls.Add(Me.RadioButton9)
        Me.GroupBox23.SetBounds(5, 305, 450, 55)
        Me.GroupBox23.Text = "予備"
        TabPage2.Controls.Add(Me.GroupBox23)
        Me.RadioButton23.SetBounds(10, 22, 200, 24)
        Me.RadioButton23.Text = "する"
        Me.GroupBox23.Controls.Add(Me.RadioButton23)
        Me.RadioButton22.SetBounds(220, 22, 200, 24)
        Me.RadioButton22.Text = "しない"
        Me.RadioButton22.Checked = True
        Me.GroupBox23.Controls.Add(Me.RadioButton22)
        Me.GroupBox22.SetBounds(5, 365, 450, 55)
        Me.GroupBox22.Text = "マークシートの種類"
        TabPage2.Controls.Add(Me.GroupBox22)
        Me.ComboBox2.SetBounds(10, 22, 150, 24)
        Me.ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.GroupBox22.Controls.Add(Me.ComboBox2)
        Me.Label34.SetBounds(170, 25, 30, 20)
        Me.Label34.Text = "横"
        Me.GroupBox22.Controls.Add(Me.Label34)
        Me.TextBox12.SetBounds(200, 22, 50, 24)
        Me.TextBox12.ReadOnly = True
        Me.GroupBox22.Controls.Add(Me.TextBox12)
        Me.Label35.SetBounds(260, 25, 30, 20)
        Me.Label35.Text = "縦"
        Me.GroupBox22.Controls.Add(Me.Label35)
        Me.TextBox13.SetBounds(290, 22, 50, 24)
        Me.TextBox13.ReadOnly = True
        Me.GroupBox22.Controls.Add(Me.TextBox13)
        Me.Label36.SetBounds(345, 25, 45, 20)
        Me.Label36.Text = "マス"
        Me.GroupBox22.Controls.Add(Me.Label36)
        Me.Label38.SetBounds(5, 430, 200, 20)
        Me.Label38.Text = "結果の保存場所"
        TabPage2.Controls.Add(Me.Label38)
        Me.TextBox10.SetBounds(5, 452, 450, 24)
        Me.TextBox10.ReadOnly = True
        TabPage2.Controls.Add(Me.TextBox10)
        Me.Button5.SetBounds(5, 482, 150, 28)
        Me.Button5.Text = "保存場所の変更"
        TabPage2.Controls.Add(Me.Button5)
        Me.CheckBox2.SetBounds(5, 515, 450, 24)
        Me.CheckBox2.Text = "起動時に保存場所の設定を表示しない"
        TabPage2.Controls.Add(Me.CheckBox2)
        Me.Button4.SetBounds(355, 640, 100, 28)
        Me.Button4.Text = "閉じる"
        TabPage2.Controls.Add(Me.Button4)
        Me.ListBox1.SetBounds(0, 0, 10, 10)
        Me.ListBox1.Visible = False
        Me.Controls.Add(Me.ListBox1)
        Me.ListBox2.SetBounds(0, 0, 10, 10)
        Me.ListBox2.Visible = False
        Me.Controls.Add(Me.ListBox2)
        Me.ListBox4.SetBounds(0, 0, 10, 10)
        Me.ListBox4.Visible = False
        Me.Controls.Add(Me.ListBox4)
        Me.ListBox5.SetBounds(0, 0, 10, 10)
        Me.ListBox5.Visible = False
        Me.Controls.Add(Me.ListBox5)
        Me.ListBox6.SetBounds(0, 0, 10, 10)
        Me.ListBox6.Visible = False
        Me.Controls.Add(Me.ListBox6)
        Me.ListBox8.SetBounds(0, 0, 10, 10)
        Me.ListBox8.Visible = False
        Me.Controls.Add(Me.ListBox8)
        Dim sheet_types() As Object = {"74列x33行", "59列x30行", "50列x23行", "36列x33行"}
        Me.ComboBox1.Items.AddRange(sheet_types)
        Me.ComboBox2.Items.AddRange(sheet_types)
        Me.ComboBox3.Items.AddRange(sheet_types)
        Me.TabControl1.TabPages.AddRange(New TabPage() {TabPage1, TabPage2})
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.HScrollBar1, 0)
        Me.Controls.SetChildIndex(Me.PictureBox7, 0)
        Me.Timer1.Interval = 1500
        Me.dlgOpen.Filter = "画像ファイル|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.tif;*.tiff|すべてのファイル|*.*"
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.ClientSize = New Size(1200, 830)
        Me.Text = "マークシート採点"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
