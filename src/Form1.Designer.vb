Partial Class Form1
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer

#Region " Windows フォーム デザイナで生成されたコード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents UserId As System.Windows.Forms.TextBox
    Friend WithEvents Passwd As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents AucPrice As System.Windows.Forms.Label
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Public WithEvents AucId As System.Windows.Forms.TextBox
    Friend WithEvents AucTime As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AucExt As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Warning As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Times As System.Windows.Forms.Label
    Friend WithEvents Times2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents MaxMoney As System.Windows.Forms.TextBox
    Friend WithEvents Quan As System.Windows.Forms.ComboBox
    Friend WithEvents Quanchk As System.Windows.Forms.CheckBox
    Friend WithEvents BeforeTime As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents UrlBox As System.Windows.Forms.TextBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents AxWebBrowser2 As AxSHDocVw.AxWebBrowser
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.UserId = New System.Windows.Forms.TextBox
        Me.Passwd = New System.Windows.Forms.TextBox
        Me.AucId = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.AucPrice = New System.Windows.Forms.Label
        Me.AucTime = New System.Windows.Forms.Label
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.AucExt = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button8 = New System.Windows.Forms.Button
        Me.BeforeTime = New System.Windows.Forms.TextBox
        Me.MaxMoney = New System.Windows.Forms.TextBox
        Me.Quan = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Times2 = New System.Windows.Forms.Label
        Me.Times = New System.Windows.Forms.Label
        Me.Quanchk = New System.Windows.Forms.CheckBox
        Me.Warning = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.UrlBox = New System.Windows.Forms.TextBox
        Me.NextButton = New System.Windows.Forms.Button
        Me.BackButton = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.AxWebBrowser2 = New AxSHDocVw.AxWebBrowser
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxWebBrowser2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserId
        '
        Me.UserId.Location = New System.Drawing.Point(88, 16)
        Me.UserId.MaxLength = 31
        Me.UserId.Name = "UserId"
        Me.UserId.TabIndex = 0
        Me.UserId.Text = ""
        '
        'Passwd
        '
        Me.Passwd.Location = New System.Drawing.Point(88, 42)
        Me.Passwd.MaxLength = 32
        Me.Passwd.Name = "Passwd"
        Me.Passwd.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        Me.Passwd.TabIndex = 1
        Me.Passwd.Text = ""
        '
        'AucId
        '
        Me.AucId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AucId.Location = New System.Drawing.Point(88, 16)
        Me.AucId.MaxLength = 11
        Me.AucId.Name = "AucId"
        Me.AucId.Size = New System.Drawing.Size(80, 19)
        Me.AucId.TabIndex = 0
        Me.AucId.Text = ""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(208, 32)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "商品情報取得(更新)"
        '
        'AucPrice
        '
        Me.AucPrice.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AucPrice.Location = New System.Drawing.Point(84, 40)
        Me.AucPrice.Name = "AucPrice"
        Me.AucPrice.Size = New System.Drawing.Size(104, 16)
        Me.AucPrice.TabIndex = 5
        Me.AucPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AucTime
        '
        Me.AucTime.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AucTime.Location = New System.Drawing.Point(83, 58)
        Me.AucTime.Name = "AucTime"
        Me.AucTime.Size = New System.Drawing.Size(135, 16)
        Me.AucTime.TabIndex = 5
        Me.AucTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AxWebBrowser1
        '
        Me.AxWebBrowser1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.AxWebBrowser1.Enabled = True
        Me.AxWebBrowser1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AxWebBrowser1.Location = New System.Drawing.Point(9, 203)
        Me.AxWebBrowser1.OcxState = CType(resources.GetObject("AxWebBrowser1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWebBrowser1.Size = New System.Drawing.Size(848, 311)
        Me.AxWebBrowser1.TabIndex = 6
        Me.AxWebBrowser1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.UserId)
        Me.GroupBox1.Controls.Add(Me.Passwd)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button9)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button11)
        Me.GroupBox1.Location = New System.Drawing.Point(88, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(216, 136)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ユーザー設定"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "パスワード"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "ユーザーID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 71)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "ログイン"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(8, 103)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(56, 24)
        Me.Button9.TabIndex = 3
        Me.Button9.Text = "ポータル"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(136, 71)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "右クリ登録"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(72, 103)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(72, 24)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "ウォッチリスト"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(152, 103)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(56, 24)
        Me.Button11.TabIndex = 3
        Me.Button11.Text = "入札中"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox2.Controls.Add(Me.AucPrice)
        Me.GroupBox2.Controls.Add(Me.AucTime)
        Me.GroupBox2.Controls.Add(Me.AucId)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.AucExt)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Location = New System.Drawing.Point(314, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(224, 136)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "商品情報"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "オークションID"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "終了日時"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(13, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "現在の価格"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "自動延長"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AucExt
        '
        Me.AucExt.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AucExt.Location = New System.Drawing.Point(88, 76)
        Me.AucExt.Name = "AucExt"
        Me.AucExt.Size = New System.Drawing.Size(48, 16)
        Me.AucExt.TabIndex = 5
        Me.AucExt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button3.Location = New System.Drawing.Point(173, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(42, 22)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "リスト"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox3.Controls.Add(Me.Button8)
        Me.GroupBox3.Controls.Add(Me.BeforeTime)
        Me.GroupBox3.Controls.Add(Me.MaxMoney)
        Me.GroupBox3.Controls.Add(Me.Quan)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Times2)
        Me.GroupBox3.Controls.Add(Me.Times)
        Me.GroupBox3.Controls.Add(Me.Quanchk)
        Me.GroupBox3.Location = New System.Drawing.Point(542, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(224, 136)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "入札設定"
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button8.Location = New System.Drawing.Point(142, 98)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(72, 28)
        Me.Button8.TabIndex = 7
        Me.Button8.Text = "今すぐ入札"
        '
        'BeforeTime
        '
        Me.BeforeTime.Location = New System.Drawing.Point(72, 58)
        Me.BeforeTime.MaxLength = 6
        Me.BeforeTime.Name = "BeforeTime"
        Me.BeforeTime.Size = New System.Drawing.Size(56, 19)
        Me.BeforeTime.TabIndex = 3
        Me.BeforeTime.Text = ""
        Me.BeforeTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxMoney
        '
        Me.MaxMoney.Location = New System.Drawing.Point(72, 16)
        Me.MaxMoney.MaxLength = 9
        Me.MaxMoney.Name = "MaxMoney"
        Me.MaxMoney.Size = New System.Drawing.Size(64, 19)
        Me.MaxMoney.TabIndex = 0
        Me.MaxMoney.Text = ""
        Me.MaxMoney.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quan
        '
        Me.Quan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Quan.Items.AddRange(New Object() {"1"})
        Me.Quan.Location = New System.Drawing.Point(72, 37)
        Me.Quan.MaxLength = 100
        Me.Quan.Name = "Quan"
        Me.Quan.Size = New System.Drawing.Size(40, 20)
        Me.Quan.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "入札金額"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button6
        '
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Location = New System.Drawing.Point(10, 98)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(64, 28)
        Me.Button6.TabIndex = 4
        Me.Button6.Text = "入札予約"
        '
        'Button7
        '
        Me.Button7.Enabled = False
        Me.Button7.Location = New System.Drawing.Point(80, 98)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(56, 28)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "取り消し"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 55)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 24)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "入札時刻"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 35)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 24)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "入札個数"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 24)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "残り時間"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(109, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 24)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "個"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(136, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 18)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "円"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(128, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 16)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "秒前"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Times2
        '
        Me.Times2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Times2.Location = New System.Drawing.Point(132, 80)
        Me.Times2.Name = "Times2"
        Me.Times2.Size = New System.Drawing.Size(87, 16)
        Me.Times2.TabIndex = 6
        Me.Times2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Times
        '
        Me.Times.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Times.Location = New System.Drawing.Point(68, 80)
        Me.Times.Name = "Times"
        Me.Times.Size = New System.Drawing.Size(64, 16)
        Me.Times.TabIndex = 6
        Me.Times.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Quanchk
        '
        Me.Quanchk.Checked = True
        Me.Quanchk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Quanchk.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Quanchk.Location = New System.Drawing.Point(140, 26)
        Me.Quanchk.Name = "Quanchk"
        Me.Quanchk.Size = New System.Drawing.Size(76, 44)
        Me.Quanchk.TabIndex = 2
        Me.Quanchk.Text = "希望数に満たなくても落札。"
        Me.Quanchk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Quanchk.Visible = False
        '
        'Warning
        '
        Me.Warning.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Warning.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Warning.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Warning.ForeColor = System.Drawing.Color.Red
        Me.Warning.Location = New System.Drawing.Point(18, 211)
        Me.Warning.Name = "Warning"
        Me.Warning.Size = New System.Drawing.Size(296, 64)
        Me.Warning.TabIndex = 11
        Me.Warning.Text = "入札予約中!!"
        Me.Warning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Warning.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.GroupBox4.Controls.Add(Me.UrlBox)
        Me.GroupBox4.Controls.Add(Me.NextButton)
        Me.GroupBox4.Controls.Add(Me.BackButton)
        Me.GroupBox4.Controls.Add(Me.Button10)
        Me.GroupBox4.Location = New System.Drawing.Point(88, 143)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(680, 54)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'UrlBox
        '
        Me.UrlBox.Location = New System.Drawing.Point(96, 20)
        Me.UrlBox.Name = "UrlBox"
        Me.UrlBox.Size = New System.Drawing.Size(520, 19)
        Me.UrlBox.TabIndex = 2
        Me.UrlBox.Text = "http://"
        '
        'NextButton
        '
        Me.NextButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NextButton.Image = CType(resources.GetObject("NextButton.Image"), System.Drawing.Image)
        Me.NextButton.Location = New System.Drawing.Point(47, 9)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(41, 40)
        Me.NextButton.TabIndex = 1
        '
        'BackButton
        '
        Me.BackButton.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BackButton.Image = CType(resources.GetObject("BackButton.Image"), System.Drawing.Image)
        Me.BackButton.Location = New System.Drawing.Point(6, 9)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(41, 40)
        Me.BackButton.TabIndex = 0
        '
        'Button10
        '
        Me.Button10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.Location = New System.Drawing.Point(632, 9)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(41, 40)
        Me.Button10.TabIndex = 3
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 521)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(865, 23)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 13
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Width = 715
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.MinWidth = 150
        Me.StatusBarPanel2.Width = 150
        '
        'AxWebBrowser2
        '
        Me.AxWebBrowser2.Enabled = True
        Me.AxWebBrowser2.Location = New System.Drawing.Point(288, 376)
        Me.AxWebBrowser2.OcxState = CType(resources.GetObject("AxWebBrowser2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWebBrowser2.Size = New System.Drawing.Size(0, 0)
        Me.AxWebBrowser2.TabIndex = 14
        Me.AxWebBrowser2.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(865, 544)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Warning)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.AxWebBrowser1)
        Me.Controls.Add(Me.AxWebBrowser2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 205)
        Me.Name = "Form1"
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxWebBrowser2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
