<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pctSource = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LinkLabel13 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel15 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.ListBox5 = New System.Windows.Forms.ListBox()
        Me.ListBox6 = New System.Windows.Forms.ListBox()
        Me.ListBox8 = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButton18 = New System.Windows.Forms.RadioButton()
        Me.RadioButton19 = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RadioButton21 = New System.Windows.Forms.RadioButton()
        Me.RadioButton20 = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.RadioButton17 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ListBox9 = New System.Windows.Forms.ListBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(5, 4)
        Me.PictureBox6.Size = New System.Drawing.Size(40, 22)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabIndex = 0
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(50, 4)
        Me.Button10.Size = New System.Drawing.Size(120, 23)
        Me.Button10.Text = "採点中止"
        Me.Button10.Visible = False
        Me.Button10.Name = "Button10"
        Me.Button10.TabIndex = 1
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(180, 9)
        Me.Label28.AutoSize = True
        Me.Label28.Text = "採点結果を集計しています…"
        Me.Label28.Visible = False
        Me.Label28.Name = "Label28"
        Me.Label28.TabIndex = 2
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(5, 30)
        Me.ProgressBar1.Size = New System.Drawing.Size(900, 16)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.TabIndex = 3
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(930, 20)
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Text = "試用版で動作しています。採点できる答案は合計10枚までです。"
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 4
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(930, 45)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Text = "ライセンスキーについて"
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.TabIndex = 5
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(930, 70)
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Text = "画像の傾きを補正しています…"
        Me.Label25.Visible = False
        Me.Label25.Name = "Label25"
        Me.Label25.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pctSource)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.VScrollBar1)
        Me.Panel1.Location = New System.Drawing.Point(5, 50)
        Me.Panel1.Size = New System.Drawing.Size(900, 680)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.TabIndex = 7
        '
        'pctSource
        '
        Me.pctSource.Location = New System.Drawing.Point(0, 0)
        Me.pctSource.Size = New System.Drawing.Size(883, 663)
        Me.pctSource.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pctSource.BackColor = System.Drawing.Color.White
        Me.pctSource.Name = "pctSource"
        Me.pctSource.TabIndex = 8
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Size = New System.Drawing.Size(883, 663)
        Me.PictureBox2.Visible = False
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabIndex = 9
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(883, 0)
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 663)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.TabIndex = 10
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(5, 713)
        Me.HScrollBar1.Size = New System.Drawing.Size(883, 17)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.TabIndex = 11
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(930, 0)
        Me.TabControl1.Size = New System.Drawing.Size(340, 730)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.LinkLabel1)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.LinkLabel13)
        Me.TabPage1.Controls.Add(Me.LinkLabel5)
        Me.TabPage1.Controls.Add(Me.LinkLabel3)
        Me.TabPage1.Controls.Add(Me.LinkLabel15)
        Me.TabPage1.Controls.Add(Me.LinkLabel8)
        Me.TabPage1.Controls.Add(Me.ListBox3)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.ComboBox1)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.LinkLabel4)
        Me.TabPage1.Text = "メニュー"
        Me.TabPage1.Size = New System.Drawing.Size(332, 704)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.TabIndex = 13
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.ComboBox2)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.TextBox9)
        Me.TabPage2.Controls.Add(Me.TextBox8)
        Me.TabPage2.Controls.Add(Me.TextBox12)
        Me.TabPage2.Controls.Add(Me.TextBox13)
        Me.TabPage2.Controls.Add(Me.CheckBox4)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.TextBox1)
        Me.TabPage2.Controls.Add(Me.TextBox2)
        Me.TabPage2.Controls.Add(Me.TextBox3)
        Me.TabPage2.Controls.Add(Me.TextBox4)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.TextBox5)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TextBox7)
        Me.TabPage2.Controls.Add(Me.CheckBox1)
        Me.TabPage2.Controls.Add(Me.TrackBar1)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.TextBox6)
        Me.TabPage2.Controls.Add(Me.Label39)
        Me.TabPage2.Controls.Add(Me.Label40)
        Me.TabPage2.Controls.Add(Me.PictureBox1)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.ListBox5)
        Me.TabPage2.Controls.Add(Me.ListBox6)
        Me.TabPage2.Controls.Add(Me.ListBox8)
        Me.TabPage2.Text = "読取設定"
        Me.TabPage2.Size = New System.Drawing.Size(332, 704)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.TabIndex = 14
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.GroupBox8)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.TextBox10)
        Me.TabPage3.Text = "採点設定"
        Me.TabPage3.Size = New System.Drawing.Size(332, 704)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.TabPage3.TabIndex = 15
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.ListBox1)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.ListBox2)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.ListBox9)
        Me.TabPage4.Text = "リスト"
        Me.TabPage4.Size = New System.Drawing.Size(332, 704)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.TabPage4.TabIndex = 16
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.CheckBox2)
        Me.TabPage5.Controls.Add(Me.GroupBox14)
        Me.TabPage5.Text = "設定"
        Me.TabPage5.Size = New System.Drawing.Size(332, 704)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        Me.TabPage5.TabIndex = 17
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 95)
        Me.Label15.Size = New System.Drawing.Size(310, 30)
        Me.Label15.Text = ""
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 18
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(8, 130)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Text = "① 正解をマークした画像を読み込む"
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabIndex = 19
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 158)
        Me.Button1.Size = New System.Drawing.Size(220, 26)
        Me.Button1.Text = "② 正解を読み取る"
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 20
        Me.Button1.UseVisualStyleBackColor = True
        '
        'LinkLabel13
        '
        Me.LinkLabel13.Location = New System.Drawing.Point(8, 195)
        Me.LinkLabel13.AutoSize = True
        Me.LinkLabel13.Text = "③ 配点を登録する"
        Me.LinkLabel13.Enabled = False
        Me.LinkLabel13.Name = "LinkLabel13"
        Me.LinkLabel13.TabIndex = 21
        '
        'LinkLabel5
        '
        Me.LinkLabel5.Location = New System.Drawing.Point(8, 220)
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Text = "正解の画像をもう一度読み取る"
        Me.LinkLabel5.Enabled = False
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.TabIndex = 22
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Location = New System.Drawing.Point(8, 250)
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Text = "保存した正解データを読み込む"
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.TabIndex = 23
        '
        'LinkLabel15
        '
        Me.LinkLabel15.Location = New System.Drawing.Point(8, 285)
        Me.LinkLabel15.AutoSize = True
        Me.LinkLabel15.Text = "④ 答案を採点する"
        Me.LinkLabel15.Enabled = False
        Me.LinkLabel15.Name = "LinkLabel15"
        Me.LinkLabel15.TabIndex = 24
        '
        'LinkLabel8
        '
        Me.LinkLabel8.Location = New System.Drawing.Point(8, 315)
        Me.LinkLabel8.AutoSize = True
        Me.LinkLabel8.Text = "読み取れなかった答案"
        Me.LinkLabel8.Visible = False
        Me.LinkLabel8.Name = "LinkLabel8"
        Me.LinkLabel8.TabIndex = 25
        '
        'ListBox3
        '
        Me.ListBox3.Location = New System.Drawing.Point(8, 335)
        Me.ListBox3.Size = New System.Drawing.Size(310, 88)
        Me.ListBox3.Visible = False
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 433)
        Me.Label5.AutoSize = True
        Me.Label5.Text = "用紙タイプ"
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 27
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(90, 430)
        Me.ComboBox1.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"74x33", "59x30", "50x23", "36x33"})
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 28
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 470)
        Me.Button2.Size = New System.Drawing.Size(150, 23)
        Me.Button2.Text = "メニューを隠す"
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 29
        Me.Button2.UseVisualStyleBackColor = True
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Location = New System.Drawing.Point(8, 510)
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Text = "終了"
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 95)
        Me.Label6.AutoSize = True
        Me.Label6.Text = "用紙タイプ(列×行)"
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 31
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(130, 92)
        Me.ComboBox2.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Items.AddRange(New Object() {"74x33", "59x30", "50x23", "36x33"})
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.TabIndex = 32
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 125)
        Me.Label7.AutoSize = True
        Me.Label7.Text = "列数・行数"
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 33
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(130, 122)
        Me.TextBox9.Size = New System.Drawing.Size(40, 19)
        Me.TextBox9.Text = "74"
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.TabIndex = 34
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(180, 122)
        Me.TextBox8.Size = New System.Drawing.Size(40, 19)
        Me.TextBox8.Text = "33"
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.TabIndex = 35
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(230, 122)
        Me.TextBox12.Size = New System.Drawing.Size(40, 19)
        Me.TextBox12.ReadOnly = True
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.TabIndex = 36
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(280, 122)
        Me.TextBox13.Size = New System.Drawing.Size(40, 19)
        Me.TextBox13.ReadOnly = True
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.TabIndex = 37
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(8, 150)
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Text = "用紙タイプを自動で判定する"
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 180)
        Me.Label1.AutoSize = True
        Me.Label1.Text = "枠の探索開始(上・下・左・右 %)"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 39
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 198)
        Me.TextBox1.Size = New System.Drawing.Size(40, 19)
        Me.TextBox1.Text = "1"
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.TabIndex = 40
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(58, 198)
        Me.TextBox2.Size = New System.Drawing.Size(40, 19)
        Me.TextBox2.Text = "1"
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.TabIndex = 41
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(108, 198)
        Me.TextBox3.Size = New System.Drawing.Size(40, 19)
        Me.TextBox3.Text = "1"
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.TabIndex = 42
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(158, 198)
        Me.TextBox4.Size = New System.Drawing.Size(40, 19)
        Me.TextBox4.Text = "1"
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 228)
        Me.Label2.AutoSize = True
        Me.Label2.Text = "マーク判定(%)"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 44
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(130, 225)
        Me.TextBox5.Size = New System.Drawing.Size(40, 19)
        Me.TextBox5.Text = "55"
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.TabIndex = 45
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(180, 228)
        Me.Label3.AutoSize = True
        Me.Label3.Text = "サイズ比"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 46
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(250, 225)
        Me.TextBox7.Size = New System.Drawing.Size(40, 19)
        Me.TextBox7.Text = "100"
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.TabIndex = 47
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 255)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Text = "黒の境界を自動で決める"
        Me.CheckBox1.Checked = True
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 48
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(8, 275)
        Me.TrackBar1.Size = New System.Drawing.Size(200, 45)
        Me.TrackBar1.Maximum = 100
        Me.TrackBar1.Value = 50
        Me.TrackBar1.TickFrequency = 10
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.TabIndex = 49
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(215, 280)
        Me.Label8.AutoSize = True
        Me.Label8.Text = "黒(%)"
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 50
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(260, 277)
        Me.TextBox6.Size = New System.Drawing.Size(40, 19)
        Me.TextBox6.Text = "50"
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.TabIndex = 51
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(8, 325)
        Me.Label39.AutoSize = True
        Me.Label39.Text = "0"
        Me.Label39.Name = "Label39"
        Me.Label39.TabIndex = 52
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(80, 325)
        Me.Label40.AutoSize = True
        Me.Label40.Text = "0"
        Me.Label40.Name = "Label40"
        Me.Label40.TabIndex = 53
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 345)
        Me.PictureBox1.Size = New System.Drawing.Size(260, 110)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 54
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton8)
        Me.GroupBox1.Controls.Add(Me.RadioButton7)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 462)
        Me.GroupBox1.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox1.Text = "大きい画像"
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 55
        '
        'RadioButton8
        '
        Me.RadioButton8.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Text = "縮小する"
        Me.RadioButton8.Checked = True
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabIndex = 56
        '
        'RadioButton7
        '
        Me.RadioButton7.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Text = "縮小しない"
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.TabIndex = 57
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton9)
        Me.GroupBox2.Controls.Add(Me.RadioButton10)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 512)
        Me.GroupBox2.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox2.Text = "マークの位置の枠"
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 58
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Text = "表示する"
        Me.RadioButton9.Checked = True
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabIndex = 59
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Text = "表示しない"
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.TabIndex = 60
        '
        'ListBox5
        '
        Me.ListBox5.Location = New System.Drawing.Point(8, 565)
        Me.ListBox5.Size = New System.Drawing.Size(100, 88)
        Me.ListBox5.Visible = False
        Me.ListBox5.Name = "ListBox5"
        Me.ListBox5.TabIndex = 61
        '
        'ListBox6
        '
        Me.ListBox6.Location = New System.Drawing.Point(113, 565)
        Me.ListBox6.Size = New System.Drawing.Size(100, 88)
        Me.ListBox6.Visible = False
        Me.ListBox6.Name = "ListBox6"
        Me.ListBox6.TabIndex = 62
        '
        'ListBox8
        '
        Me.ListBox8.Location = New System.Drawing.Point(218, 565)
        Me.ListBox8.Size = New System.Drawing.Size(100, 88)
        Me.ListBox8.Visible = False
        Me.ListBox8.Name = "ListBox8"
        Me.ListBox8.TabIndex = 63
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton6)
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 95)
        Me.GroupBox3.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox3.Text = "○×"
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabIndex = 64
        '
        'RadioButton6
        '
        Me.RadioButton6.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Text = "書き込む"
        Me.RadioButton6.Checked = True
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 65
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Text = "書き込まない"
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 66
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton18)
        Me.GroupBox4.Controls.Add(Me.RadioButton19)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 147)
        Me.GroupBox4.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox4.Text = "採点した答案の画像"
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabIndex = 67
        '
        'RadioButton18
        '
        Me.RadioButton18.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton18.AutoSize = True
        Me.RadioButton18.Text = "保存する"
        Me.RadioButton18.Checked = True
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.TabIndex = 68
        '
        'RadioButton19
        '
        Me.RadioButton19.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton19.AutoSize = True
        Me.RadioButton19.Text = "保存しない"
        Me.RadioButton19.Name = "RadioButton19"
        Me.RadioButton19.TabIndex = 69
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButton21)
        Me.GroupBox5.Controls.Add(Me.RadioButton20)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 199)
        Me.GroupBox5.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox5.Text = "得点"
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabIndex = 70
        '
        'RadioButton21
        '
        Me.RadioButton21.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton21.AutoSize = True
        Me.RadioButton21.Text = "書き込む"
        Me.RadioButton21.Checked = True
        Me.RadioButton21.Name = "RadioButton21"
        Me.RadioButton21.TabIndex = 71
        '
        'RadioButton20
        '
        Me.RadioButton20.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton20.AutoSize = True
        Me.RadioButton20.Text = "書き込まない"
        Me.RadioButton20.Name = "RadioButton20"
        Me.RadioButton20.TabIndex = 72
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton13)
        Me.GroupBox6.Controls.Add(Me.RadioButton14)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 251)
        Me.GroupBox6.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox6.Text = "読み取ったマーク"
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabIndex = 73
        '
        'RadioButton13
        '
        Me.RadioButton13.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Text = "枠で示す"
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.TabIndex = 74
        '
        'RadioButton14
        '
        Me.RadioButton14.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Text = "示さない"
        Me.RadioButton14.Checked = True
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.TabIndex = 75
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.RadioButton2)
        Me.GroupBox7.Controls.Add(Me.RadioButton1)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 303)
        Me.GroupBox7.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox7.Text = "答案の傾き"
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabIndex = 76
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Text = "補正する"
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 77
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Text = "補正しない"
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 78
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RadioButton12)
        Me.GroupBox8.Controls.Add(Me.RadioButton11)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 355)
        Me.GroupBox8.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox8.Text = "傾きの補正"
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabIndex = 79
        '
        'RadioButton12
        '
        Me.RadioButton12.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Text = "確認せずに行う"
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.TabIndex = 80
        '
        'RadioButton11
        '
        Me.RadioButton11.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Text = "確認してから行う"
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.TabIndex = 81
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.RadioButton16)
        Me.GroupBox9.Controls.Add(Me.RadioButton17)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 407)
        Me.GroupBox9.Size = New System.Drawing.Size(310, 45)
        Me.GroupBox9.Text = "読み取れない答案"
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabIndex = 82
        '
        'RadioButton16
        '
        Me.RadioButton16.Location = New System.Drawing.Point(8, 18)
        Me.RadioButton16.AutoSize = True
        Me.RadioButton16.Text = "知らせる"
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.TabIndex = 83
        '
        'RadioButton17
        '
        Me.RadioButton17.Location = New System.Drawing.Point(150, 18)
        Me.RadioButton17.AutoSize = True
        Me.RadioButton17.Text = "知らせない"
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.TabIndex = 84
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 462)
        Me.Label4.AutoSize = True
        Me.Label4.Text = "メモ"
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 85
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(60, 459)
        Me.TextBox10.Size = New System.Drawing.Size(250, 19)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.TabIndex = 86
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 95)
        Me.Label9.AutoSize = True
        Me.Label9.Text = "正解"
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 87
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(8, 113)
        Me.ListBox1.Size = New System.Drawing.Size(310, 196)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.TabIndex = 88
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 315)
        Me.Label10.AutoSize = True
        Me.Label10.Text = "読み取った行"
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 89
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(8, 333)
        Me.ListBox2.Size = New System.Drawing.Size(310, 148)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.TabIndex = 90
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 487)
        Me.Label11.AutoSize = True
        Me.Label11.Text = "別解"
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 91
        '
        'ListBox9
        '
        Me.ListBox9.Location = New System.Drawing.Point(8, 505)
        Me.ListBox9.Size = New System.Drawing.Size(310, 148)
        Me.ListBox9.Name = "ListBox9"
        Me.ListBox9.TabIndex = 92
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(8, 95)
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Text = "起動時に設定画面を表示しない"
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 93
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.TextBox14)
        Me.GroupBox14.Controls.Add(Me.Button6)
        Me.GroupBox14.Controls.Add(Me.Button7)
        Me.GroupBox14.Location = New System.Drawing.Point(8, 125)
        Me.GroupBox14.Size = New System.Drawing.Size(310, 80)
        Me.GroupBox14.Text = "ライセンスキー"
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabIndex = 94
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(8, 20)
        Me.TextBox14.Size = New System.Drawing.Size(150, 19)
        Me.TextBox14.ReadOnly = True
        Me.TextBox14.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.TabIndex = 95
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(165, 18)
        Me.Button6.Size = New System.Drawing.Size(60, 23)
        Me.Button6.Text = "表示"
        Me.Button6.Name = "Button6"
        Me.Button6.TabIndex = 96
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(235, 18)
        Me.Button7.Size = New System.Drawing.Size(60, 23)
        Me.Button7.Text = "閉じる"
        Me.Button7.Name = "Button7"
        Me.Button7.TabIndex = 97
        Me.Button7.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "画像・PDF・ZIP(*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff;*.pdf;*.zip)|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff;*.pdf;*.zip|すべてのファイル(*.*)|*.*"
        Me.dlgOpen.FileName = ""
        Me.dlgOpen.RestoreDirectory = True
        '
        'Form1
        '
        ' No scaling: Form1_Resize lays the window out from these sizes.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1280, 740)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form1"
        Me.Text = "マークシート採点"
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label28 As Label
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents LinkLabel3 As LinkLabel
    Friend WithEvents LinkLabel8 As LinkLabel
    Friend WithEvents ListBox3 As ListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents LinkLabel4 As LinkLabel
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents TextBox13 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton9 As RadioButton
    Friend WithEvents ListBox6 As ListBox
    Friend WithEvents ListBox8 As ListBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton18 As RadioButton
    Friend WithEvents RadioButton19 As RadioButton
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents RadioButton21 As RadioButton
    Friend WithEvents RadioButton20 As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents RadioButton13 As RadioButton
    Friend WithEvents RadioButton14 As RadioButton
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents RadioButton11 As RadioButton
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents RadioButton16 As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Button7 As Button
End Class
