<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.btnEnter = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        Me.btnMail = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.btnNet = New System.Windows.Forms.Button()
        Me.btnPower = New System.Windows.Forms.Button()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.btnURL = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblButtonCenter = New System.Windows.Forms.Label()
        Me.lblButtonUp = New System.Windows.Forms.Label()
        Me.lblButtonRight = New System.Windows.Forms.Label()
        Me.lblButtonLeft = New System.Windows.Forms.Label()
        Me.txtNewBody = New System.Windows.Forms.TextBox()
        Me.lblNewBody = New System.Windows.Forms.Label()
        Me.txtNewSubject = New System.Windows.Forms.TextBox()
        Me.lblNewSubject = New System.Windows.Forms.Label()
        Me.lblNewAddress = New System.Windows.Forms.Label()
        Me.ComboBoxMail = New System.Windows.Forms.ComboBox()
        Me.lblMailBody = New System.Windows.Forms.Label()
        Me.lblMailDate = New System.Windows.Forms.Label()
        Me.lblMailAddress = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.lblMailTitle = New System.Windows.Forms.Label()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblMailSend = New System.Windows.Forms.Label()
        Me.cboDevice = New System.Windows.Forms.ComboBox()
        Me.picVideo = New System.Windows.Forms.PictureBox()
        Me.pnlCamera = New System.Windows.Forms.Panel()
        Me.lblCamera3 = New System.Windows.Forms.Label()
        Me.lblCamera2 = New System.Windows.Forms.Label()
        Me.lblCamera = New System.Windows.Forms.Label()
        Me.picCapture = New System.Windows.Forms.PictureBox()
        Me.picMail = New System.Windows.Forms.PictureBox()
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picVideo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCamera.SuspendLayout()
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(29, 91)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(280, 420)
        Me.WebBrowser1.TabIndex = 0
        '
        'txtURL
        '
        Me.txtURL.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtURL.Location = New System.Drawing.Point(39, 137)
        Me.txtURL.Multiline = True
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(254, 142)
        Me.txtURL.TabIndex = 1
        Me.txtURL.TabStop = False
        Me.txtURL.Text = "http://192.168.1.17/wwwdoc/index.php"
        '
        'btnEnter
        '
        Me.btnEnter.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnEnter.CausesValidation = False
        Me.btnEnter.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnter.Location = New System.Drawing.Point(127, 579)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(85, 36)
        Me.btnEnter.TabIndex = 2
        Me.btnEnter.TabStop = False
        Me.btnEnter.Text = "表示"
        Me.btnEnter.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(29, 52)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(280, 38)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.FloralWhite
        Me.btnUp.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUp.Location = New System.Drawing.Point(127, 539)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(85, 36)
        Me.btnUp.TabIndex = 4
        Me.btnUp.TabStop = False
        Me.btnUp.Text = "↑"
        Me.btnUp.UseVisualStyleBackColor = False
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.FloralWhite
        Me.btnDown.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDown.Location = New System.Drawing.Point(127, 619)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(85, 36)
        Me.btnDown.TabIndex = 5
        Me.btnDown.TabStop = False
        Me.btnDown.Text = "↓"
        Me.btnDown.UseVisualStyleBackColor = False
        '
        'btnLeft
        '
        Me.btnLeft.BackColor = System.Drawing.Color.FloralWhite
        Me.btnLeft.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLeft.Location = New System.Drawing.Point(81, 563)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(40, 66)
        Me.btnLeft.TabIndex = 6
        Me.btnLeft.TabStop = False
        Me.btnLeft.Text = "←"
        Me.btnLeft.UseVisualStyleBackColor = False
        '
        'btnRight
        '
        Me.btnRight.BackColor = System.Drawing.Color.FloralWhite
        Me.btnRight.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRight.Location = New System.Drawing.Point(218, 563)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(40, 66)
        Me.btnRight.TabIndex = 7
        Me.btnRight.TabStop = False
        Me.btnRight.Text = "→"
        Me.btnRight.UseVisualStyleBackColor = False
        '
        'btnMail
        '
        Me.btnMail.BackColor = System.Drawing.Color.LightCyan
        Me.btnMail.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMail.Location = New System.Drawing.Point(28, 525)
        Me.btnMail.Name = "btnMail"
        Me.btnMail.Size = New System.Drawing.Size(60, 36)
        Me.btnMail.TabIndex = 8
        Me.btnMail.TabStop = False
        Me.btnMail.Text = "Mail"
        Me.btnMail.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.DimGray
        Me.CheckBox1.Location = New System.Drawing.Point(218, 24)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(90, 17)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.TabStop = False
        Me.CheckBox1.Text = "ｽｸﾛｰﾙﾊﾞｰ"
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'btnNet
        '
        Me.btnNet.BackColor = System.Drawing.Color.LightCyan
        Me.btnNet.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNet.Location = New System.Drawing.Point(251, 525)
        Me.btnNet.Name = "btnNet"
        Me.btnNet.Size = New System.Drawing.Size(57, 36)
        Me.btnNet.TabIndex = 12
        Me.btnNet.TabStop = False
        Me.btnNet.Text = "i-net"
        Me.btnNet.UseVisualStyleBackColor = False
        '
        'btnPower
        '
        Me.btnPower.BackColor = System.Drawing.Color.LightPink
        Me.btnPower.CausesValidation = False
        Me.btnPower.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPower.Location = New System.Drawing.Point(251, 641)
        Me.btnPower.Name = "btnPower"
        Me.btnPower.Size = New System.Drawing.Size(57, 36)
        Me.btnPower.TabIndex = 13
        Me.btnPower.TabStop = False
        Me.btnPower.Text = "Power"
        Me.btnPower.UseVisualStyleBackColor = False
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.BackColor = System.Drawing.Color.Transparent
        Me.lblURL.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblURL.Location = New System.Drawing.Point(36, 106)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(120, 16)
        Me.lblURL.TabIndex = 14
        Me.lblURL.Text = "アドレスを入力"
        '
        'btnURL
        '
        Me.btnURL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnURL.ForeColor = System.Drawing.Color.Black
        Me.btnURL.Location = New System.Drawing.Point(90, 310)
        Me.btnURL.Name = "btnURL"
        Me.btnURL.Size = New System.Drawing.Size(159, 35)
        Me.btnURL.TabIndex = 15
        Me.btnURL.Text = "Webページを表示する"
        Me.btnURL.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel1.Controls.Add(Me.lblButtonCenter)
        Me.Panel1.Controls.Add(Me.lblButtonUp)
        Me.Panel1.Controls.Add(Me.lblButtonRight)
        Me.Panel1.Controls.Add(Me.lblButtonLeft)
        Me.Panel1.Controls.Add(Me.txtNewBody)
        Me.Panel1.Controls.Add(Me.lblNewBody)
        Me.Panel1.Controls.Add(Me.txtNewSubject)
        Me.Panel1.Controls.Add(Me.lblNewSubject)
        Me.Panel1.Controls.Add(Me.lblNewAddress)
        Me.Panel1.Controls.Add(Me.ComboBoxMail)
        Me.Panel1.Controls.Add(Me.lblMailBody)
        Me.Panel1.Controls.Add(Me.lblMailDate)
        Me.Panel1.Controls.Add(Me.lblMailAddress)
        Me.Panel1.Controls.Add(Me.ListBox1)
        Me.Panel1.Controls.Add(Me.lblMailTitle)
        Me.Panel1.Controls.Add(Me.WebBrowser2)
        Me.Panel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel1.Location = New System.Drawing.Point(29, 91)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 420)
        Me.Panel1.TabIndex = 16
        '
        'lblButtonCenter
        '
        Me.lblButtonCenter.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.lblButtonCenter.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonCenter.ForeColor = System.Drawing.Color.White
        Me.lblButtonCenter.Location = New System.Drawing.Point(101, 400)
        Me.lblButtonCenter.Name = "lblButtonCenter"
        Me.lblButtonCenter.Size = New System.Drawing.Size(78, 15)
        Me.lblButtonCenter.TabIndex = 19
        Me.lblButtonCenter.Text = "表示"
        Me.lblButtonCenter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonUp
        '
        Me.lblButtonUp.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.lblButtonUp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonUp.ForeColor = System.Drawing.Color.White
        Me.lblButtonUp.Location = New System.Drawing.Point(101, 380)
        Me.lblButtonUp.Name = "lblButtonUp"
        Me.lblButtonUp.Size = New System.Drawing.Size(78, 15)
        Me.lblButtonUp.TabIndex = 18
        Me.lblButtonUp.Text = "削除"
        Me.lblButtonUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonRight
        '
        Me.lblButtonRight.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.lblButtonRight.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonRight.ForeColor = System.Drawing.Color.White
        Me.lblButtonRight.Location = New System.Drawing.Point(195, 380)
        Me.lblButtonRight.Name = "lblButtonRight"
        Me.lblButtonRight.Size = New System.Drawing.Size(81, 23)
        Me.lblButtonRight.TabIndex = 13
        Me.lblButtonRight.Text = "もどる"
        Me.lblButtonRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblButtonLeft
        '
        Me.lblButtonLeft.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.lblButtonLeft.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblButtonLeft.ForeColor = System.Drawing.Color.White
        Me.lblButtonLeft.Location = New System.Drawing.Point(6, 380)
        Me.lblButtonLeft.Name = "lblButtonLeft"
        Me.lblButtonLeft.Size = New System.Drawing.Size(78, 23)
        Me.lblButtonLeft.TabIndex = 12
        Me.lblButtonLeft.Text = "送信"
        Me.lblButtonLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNewBody
        '
        Me.txtNewBody.Location = New System.Drawing.Point(5, 184)
        Me.txtNewBody.Multiline = True
        Me.txtNewBody.Name = "txtNewBody"
        Me.txtNewBody.Size = New System.Drawing.Size(270, 187)
        Me.txtNewBody.TabIndex = 11
        '
        'lblNewBody
        '
        Me.lblNewBody.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblNewBody.Location = New System.Drawing.Point(5, 154)
        Me.lblNewBody.Name = "lblNewBody"
        Me.lblNewBody.Size = New System.Drawing.Size(271, 33)
        Me.lblNewBody.TabIndex = 10
        Me.lblNewBody.Text = "本文"
        Me.lblNewBody.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewSubject
        '
        Me.txtNewSubject.Location = New System.Drawing.Point(5, 130)
        Me.txtNewSubject.Name = "txtNewSubject"
        Me.txtNewSubject.Size = New System.Drawing.Size(270, 26)
        Me.txtNewSubject.TabIndex = 9
        '
        'lblNewSubject
        '
        Me.lblNewSubject.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblNewSubject.Location = New System.Drawing.Point(5, 94)
        Me.lblNewSubject.Name = "lblNewSubject"
        Me.lblNewSubject.Size = New System.Drawing.Size(271, 33)
        Me.lblNewSubject.TabIndex = 8
        Me.lblNewSubject.Text = "題名"
        Me.lblNewSubject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNewAddress
        '
        Me.lblNewAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblNewAddress.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNewAddress.Location = New System.Drawing.Point(4, 36)
        Me.lblNewAddress.Name = "lblNewAddress"
        Me.lblNewAddress.Size = New System.Drawing.Size(271, 33)
        Me.lblNewAddress.TabIndex = 7
        Me.lblNewAddress.Text = "アドレス"
        Me.lblNewAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxMail
        '
        Me.ComboBoxMail.FormattingEnabled = True
        Me.ComboBoxMail.Location = New System.Drawing.Point(5, 66)
        Me.ComboBoxMail.Name = "ComboBoxMail"
        Me.ComboBoxMail.Size = New System.Drawing.Size(270, 27)
        Me.ComboBoxMail.TabIndex = 6
        '
        'lblMailBody
        '
        Me.lblMailBody.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblMailBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMailBody.Location = New System.Drawing.Point(5, 189)
        Me.lblMailBody.Name = "lblMailBody"
        Me.lblMailBody.Size = New System.Drawing.Size(271, 187)
        Me.lblMailBody.TabIndex = 5
        '
        'lblMailDate
        '
        Me.lblMailDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblMailDate.Location = New System.Drawing.Point(5, 162)
        Me.lblMailDate.Name = "lblMailDate"
        Me.lblMailDate.Size = New System.Drawing.Size(271, 23)
        Me.lblMailDate.TabIndex = 4
        Me.lblMailDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMailAddress
        '
        Me.lblMailAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblMailAddress.Location = New System.Drawing.Point(5, 135)
        Me.lblMailAddress.Name = "lblMailAddress"
        Me.lblMailAddress.Size = New System.Drawing.Size(271, 23)
        Me.lblMailAddress.TabIndex = 3
        Me.lblMailAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 19
        Me.ListBox1.Location = New System.Drawing.Point(5, 34)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(271, 99)
        Me.ListBox1.TabIndex = 2
        '
        'lblMailTitle
        '
        Me.lblMailTitle.BackColor = System.Drawing.Color.Aquamarine
        Me.lblMailTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblMailTitle.Name = "lblMailTitle"
        Me.lblMailTitle.Size = New System.Drawing.Size(282, 31)
        Me.lblMailTitle.TabIndex = 1
        Me.lblMailTitle.Text = "メール"
        Me.lblMailTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Location = New System.Drawing.Point(2, 63)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(268, 239)
        Me.WebBrowser2.TabIndex = 17
        Me.WebBrowser2.Visible = False
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'Timer3
        '
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.DarkGray
        Me.lblCopyright.Location = New System.Drawing.Point(59, 380)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(214, 86)
        Me.lblCopyright.TabIndex = 17
        Me.lblCopyright.Text = vbCrLf & Global.Microsoft.VisualBasic.ChrW(12288) & "「スタモバ」専用" & vbCrLf & Global.Microsoft.VisualBasic.ChrW(12288) & "携帯電話指導用ブラウザ" & vbCrLf & _
            Global.Microsoft.VisualBasic.ChrW(12288) & Global.Microsoft.VisualBasic.ChrW(12288) & "and USBカメラ対応メーラ" & vbCrLf & Global.Microsoft.VisualBasic.ChrW(12288) & Global.Microsoft.VisualBasic.ChrW(12288) & " 「melsator919」" & vbCrLf & vbCrLf & Global.Microsoft.VisualBasic.ChrW(12288) & "2009" & Global.Microsoft.VisualBasic.ChrW(12288) & "サンプル学習研究所"
        '
        'lblMailSend
        '
        Me.lblMailSend.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblMailSend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMailSend.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailSend.Location = New System.Drawing.Point(32, 280)
        Me.lblMailSend.Name = "lblMailSend"
        Me.lblMailSend.Size = New System.Drawing.Size(272, 46)
        Me.lblMailSend.TabIndex = 20
        Me.lblMailSend.Text = "メール送信中"
        Me.lblMailSend.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboDevice
        '
        Me.cboDevice.FormattingEnabled = True
        Me.cboDevice.Location = New System.Drawing.Point(15, 41)
        Me.cboDevice.Name = "cboDevice"
        Me.cboDevice.Size = New System.Drawing.Size(89, 20)
        Me.cboDevice.TabIndex = 24
        Me.cboDevice.Visible = False
        '
        'picVideo
        '
        Me.picVideo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picVideo.Location = New System.Drawing.Point(32, 19)
        Me.picVideo.Name = "picVideo"
        Me.picVideo.Size = New System.Drawing.Size(23, 19)
        Me.picVideo.TabIndex = 21
        Me.picVideo.TabStop = False
        '
        'pnlCamera
        '
        Me.pnlCamera.BackColor = System.Drawing.Color.Thistle
        Me.pnlCamera.Controls.Add(Me.lblCamera3)
        Me.pnlCamera.Controls.Add(Me.lblCamera2)
        Me.pnlCamera.Controls.Add(Me.lblCamera)
        Me.pnlCamera.Controls.Add(Me.picVideo)
        Me.pnlCamera.Controls.Add(Me.cboDevice)
        Me.pnlCamera.Controls.Add(Me.picCapture)
        Me.pnlCamera.Location = New System.Drawing.Point(377, 135)
        Me.pnlCamera.Name = "pnlCamera"
        Me.pnlCamera.Size = New System.Drawing.Size(270, 327)
        Me.pnlCamera.TabIndex = 25
        '
        'lblCamera3
        '
        Me.lblCamera3.AutoSize = True
        Me.lblCamera3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCamera3.Location = New System.Drawing.Point(41, 44)
        Me.lblCamera3.Name = "lblCamera3"
        Me.lblCamera3.Size = New System.Drawing.Size(232, 16)
        Me.lblCamera3.TabIndex = 28
        Me.lblCamera3.Text = "カメラ起動に約３秒かかります"
        '
        'lblCamera2
        '
        Me.lblCamera2.AutoSize = True
        Me.lblCamera2.Location = New System.Drawing.Point(132, 299)
        Me.lblCamera2.Name = "lblCamera2"
        Me.lblCamera2.Size = New System.Drawing.Size(113, 12)
        Me.lblCamera2.TabIndex = 26
        Me.lblCamera2.Text = "↓シャッターボタン"
        '
        'lblCamera
        '
        Me.lblCamera.AutoSize = True
        Me.lblCamera.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCamera.Location = New System.Drawing.Point(61, 14)
        Me.lblCamera.Name = "lblCamera"
        Me.lblCamera.Size = New System.Drawing.Size(160, 24)
        Me.lblCamera.TabIndex = 25
        Me.lblCamera.Text = "カメラ作動中"
        '
        'picCapture
        '
        Me.picCapture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCapture.Location = New System.Drawing.Point(32, 90)
        Me.picCapture.Name = "picCapture"
        Me.picCapture.Size = New System.Drawing.Size(200, 150)
        Me.picCapture.TabIndex = 22
        Me.picCapture.TabStop = False
        '
        'picMail
        '
        Me.picMail.Location = New System.Drawing.Point(400, 342)
        Me.picMail.Name = "picMail"
        Me.picMail.Size = New System.Drawing.Size(160, 120)
        Me.picMail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMail.TabIndex = 26
        Me.picMail.TabStop = False
        '
        'Timer4
        '
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.BackgroundImage = My.Resources.Resources.melsator907R
        Me.ClientSize = New System.Drawing.Size(340, 730)
        Me.Controls.Add(Me.picMail)
        Me.Controls.Add(Me.pnlCamera)
        Me.Controls.Add(Me.lblMailSend)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnURL)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.btnPower)
        Me.Controls.Add(Me.btnNet)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.btnMail)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.btnLeft)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.lblCopyright)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "携帯電話指導用ブラウザ＆メーラ"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picVideo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCamera.ResumeLayout(False)
        Me.pnlCamera.PerformLayout()
        CType(Me.picCapture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnMail As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnNet As System.Windows.Forms.Button
    Friend WithEvents btnPower As System.Windows.Forms.Button
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents btnURL As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblMailTitle As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents lblMailBody As System.Windows.Forms.Label
    Friend WithEvents lblMailDate As System.Windows.Forms.Label
    Friend WithEvents lblMailAddress As System.Windows.Forms.Label
    Friend WithEvents lblNewSubject As System.Windows.Forms.Label
    Friend WithEvents lblNewAddress As System.Windows.Forms.Label
    Friend WithEvents ComboBoxMail As System.Windows.Forms.ComboBox
    Friend WithEvents txtNewBody As System.Windows.Forms.TextBox
    Friend WithEvents lblNewBody As System.Windows.Forms.Label
    Friend WithEvents txtNewSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblButtonLeft As System.Windows.Forms.Label
    Friend WithEvents lblButtonRight As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblMailSend As System.Windows.Forms.Label
    Friend WithEvents lblButtonUp As System.Windows.Forms.Label
    Friend WithEvents lblButtonCenter As System.Windows.Forms.Label
    ''''''''''写真機能
    Friend WithEvents cboDevice As System.Windows.Forms.ComboBox
    Friend WithEvents picVideo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCamera As System.Windows.Forms.Panel
    Friend WithEvents lblCamera As System.Windows.Forms.Label
    Friend WithEvents lblCamera2 As System.Windows.Forms.Label
    Friend WithEvents picMail As System.Windows.Forms.PictureBox
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents lblCamera3 As System.Windows.Forms.Label
    Friend WithEvents picCapture As System.Windows.Forms.PictureBox
End Class
