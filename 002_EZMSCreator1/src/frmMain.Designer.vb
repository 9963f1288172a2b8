Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.ButtonBCC = New System.Windows.Forms.Button
        Me.txtBCC = New System.Windows.Forms.TextBox
        Me.lstBCC = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.txtCC = New System.Windows.Forms.TextBox
        Me.lstCC = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.lstTO = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtAltMessage = New System.Windows.Forms.TextBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmbSSL = New System.Windows.Forms.ComboBox
        Me.numPort = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbSMTPAuth = New System.Windows.Forms.CheckBox
        Me.txtSMTP = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbPrepend = New System.Windows.Forms.CheckBox
        Me.txtHeaders = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.cbRemote = New System.Windows.Forms.CheckBox
        Me.cbIMG = New System.Windows.Forms.CheckBox
        Me.cbLogFile = New System.Windows.Forms.ComboBox
        Me.cbPlain = New System.Windows.Forms.CheckBox
        Me.cbHTML = New System.Windows.Forms.CheckBox
        Me.cbQuiet = New System.Windows.Forms.CheckBox
        Me.cbLogAppend = New System.Windows.Forms.CheckBox
        Me.Button6 = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.cbEnv = New System.Windows.Forms.CheckBox
        Me.cmbPriority = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.txtAttach = New System.Windows.Forms.TextBox
        Me.lstAttach = New System.Windows.Forms.ListBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cbNoHeader = New System.Windows.Forms.CheckBox
        Me.cbAltEmbed = New System.Windows.Forms.CheckBox
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.txtEmbed = New System.Windows.Forms.TextBox
        Me.lstEmbed = New System.Windows.Forms.ListBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Button10 = New System.Windows.Forms.Button
        Me.Open3 = New System.Windows.Forms.SaveFileDialog
        Me.Open1 = New System.Windows.Forms.SaveFileDialog
        Me.Open2 = New System.Windows.Forms.SaveFileDialog
        Me.Save1 = New System.Windows.Forms.SaveFileDialog
        Me.Save2 = New System.Windows.Forms.SaveFileDialog
        Me.Open4 = New System.Windows.Forms.OpenFileDialog
        Me.Open5 = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.ButtonBCC)
        Me.GroupBox1.Controls.Add(Me.txtBCC)
        Me.GroupBox1.Controls.Add(Me.lstBCC)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.txtCC)
        Me.GroupBox1.Controls.Add(Me.lstCC)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.txtTo)
        Me.GroupBox1.Controls.Add(Me.lstTO)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 437)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Recipients"
        'Button5
        Me.Button5.Location = New System.Drawing.Point(103, 400)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(113, 23)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Remove Selected"
        Me.Button5.UseVisualStyleBackColor = True
        'ButtonBCC
        Me.ButtonBCC.Location = New System.Drawing.Point(194, 297)
        Me.ButtonBCC.Name = "ButtonBCC"
        Me.ButtonBCC.Size = New System.Drawing.Size(23, 23)
        Me.ButtonBCC.TabIndex = 10
        Me.ButtonBCC.Text = "+"
        Me.ButtonBCC.UseVisualStyleBackColor = True
        'txtBCC
        Me.txtBCC.Location = New System.Drawing.Point(39, 298)
        Me.txtBCC.Name = "txtBCC"
        Me.txtBCC.Size = New System.Drawing.Size(152, 21)
        Me.txtBCC.TabIndex = 9
        'lstBCC
        Me.lstBCC.FormattingEnabled = True
        Me.lstBCC.Location = New System.Drawing.Point(15, 325)
        Me.lstBCC.Name = "lstBCC"
        Me.lstBCC.Size = New System.Drawing.Size(201, 69)
        Me.lstBCC.TabIndex = 11
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 301)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "BCC:"
        'Button3
        Me.Button3.Location = New System.Drawing.Point(103, 262)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(113, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Remove Selected"
        Me.Button3.UseVisualStyleBackColor = True
        'Button4
        Me.Button4.Location = New System.Drawing.Point(194, 159)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(23, 23)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "+"
        Me.Button4.UseVisualStyleBackColor = True
        'txtCC
        Me.txtCC.Location = New System.Drawing.Point(39, 160)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(152, 21)
        Me.txtCC.TabIndex = 5
        'lstCC
        Me.lstCC.FormattingEnabled = True
        Me.lstCC.Location = New System.Drawing.Point(15, 187)
        Me.lstCC.Name = "lstCC"
        Me.lstCC.Size = New System.Drawing.Size(201, 69)
        Me.lstCC.TabIndex = 7
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "CC:"
        'Button2
        Me.Button2.Location = New System.Drawing.Point(104, 123)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(113, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Remove Selected"
        Me.Button2.UseVisualStyleBackColor = True
        'Button1
        Me.Button1.Location = New System.Drawing.Point(194, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(23, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "+"
        Me.Button1.UseVisualStyleBackColor = True
        'txtTo
        Me.txtTo.Location = New System.Drawing.Point(39, 21)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(152, 21)
        Me.txtTo.TabIndex = 0
        'lstTO
        Me.lstTO.FormattingEnabled = True
        Me.lstTO.Location = New System.Drawing.Point(15, 48)
        Me.lstTO.Name = "lstTO"
        Me.lstTO.Size = New System.Drawing.Size(201, 69)
        Me.lstTO.TabIndex = 2
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "To:"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.TabControl1)
        Me.GroupBox2.Controls.Add(Me.txtSubject)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(252, 180)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(442, 162)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Message"
        'TabControl1
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(14, 47)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(413, 109)
        Me.TabControl1.TabIndex = 15
        'TabPage1
        Me.TabPage1.Controls.Add(Me.txtMessage)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(405, 83)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Message"
        Me.TabPage1.UseVisualStyleBackColor = True
        'txtMessage
        Me.txtMessage.Location = New System.Drawing.Point(0, 0)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(405, 83)
        Me.txtMessage.TabIndex = 14
        'TabPage2
        Me.TabPage2.Controls.Add(Me.txtAltMessage)
        Me.TabPage2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(405, 83)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Alternate Plain Text Message"
        Me.TabPage2.UseVisualStyleBackColor = True
        'txtAltMessage
        Me.txtAltMessage.Location = New System.Drawing.Point(0, 0)
        Me.txtAltMessage.Multiline = True
        Me.txtAltMessage.Name = "txtAltMessage"
        Me.txtAltMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAltMessage.Size = New System.Drawing.Size(405, 83)
        Me.txtAltMessage.TabIndex = 16
        'txtSubject
        Me.txtSubject.Location = New System.Drawing.Point(65, 20)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(362, 21)
        Me.txtSubject.TabIndex = 13
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Subject:"
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.cmbSSL)
        Me.GroupBox3.Controls.Add(Me.numPort)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txtPass)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtUser)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.cbSMTPAuth)
        Me.GroupBox3.Controls.Add(Me.txtSMTP)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.txtFrom)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(252, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(276, 164)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sender && Server"
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(207, 112)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(49, 13)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Use SSL:"
        'cmbSSL
        Me.cmbSSL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSSL.FormattingEnabled = True
        Me.cmbSSL.Items.AddRange(New Object() {"(none)", "Yes", "No"})
        Me.cmbSSL.Location = New System.Drawing.Point(207, 128)
        Me.cmbSSL.Name = "cmbSSL"
        Me.cmbSSL.Size = New System.Drawing.Size(60, 21)
        Me.cmbSSL.TabIndex = 34
        'numPort
        Me.numPort.Location = New System.Drawing.Point(201, 60)
        Me.numPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.numPort.Name = "numPort"
        Me.numPort.Size = New System.Drawing.Size(61, 21)
        Me.numPort.TabIndex = 22
        Me.numPort.Value = New Decimal(New Integer() {25, 0, 0, 0})
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(170, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Port:"
        'txtPass
        Me.txtPass.Enabled = False
        Me.txtPass.Location = New System.Drawing.Point(52, 134)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Size = New System.Drawing.Size(149, 21)
        Me.txtPass.TabIndex = 20
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 137)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Pass:"
        'txtUser
        Me.txtUser.Enabled = False
        Me.txtUser.Location = New System.Drawing.Point(52, 109)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(149, 21)
        Me.txtUser.TabIndex = 19
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "User:"
        'cbSMTPAuth
        Me.cbSMTPAuth.AutoSize = True
        Me.cbSMTPAuth.Enabled = False
        Me.cbSMTPAuth.Location = New System.Drawing.Point(14, 87)
        Me.cbSMTPAuth.Name = "cbSMTPAuth"
        Me.cbSMTPAuth.Size = New System.Drawing.Size(199, 17)
        Me.cbSMTPAuth.TabIndex = 18
        Me.cbSMTPAuth.Text = "SMTP Server Requires Authorization"
        Me.cbSMTPAuth.UseVisualStyleBackColor = True
        'txtSMTP
        Me.txtSMTP.Location = New System.Drawing.Point(13, 60)
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(151, 21)
        Me.txtSMTP.TabIndex = 17
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "SMTP Server:"
        'txtFrom
        Me.txtFrom.Location = New System.Drawing.Point(48, 20)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(214, 21)
        Me.txtFrom.TabIndex = 4
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "From:"
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.cbPrepend)
        Me.GroupBox4.Controls.Add(Me.txtHeaders)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.cbRemote)
        Me.GroupBox4.Controls.Add(Me.cbIMG)
        Me.GroupBox4.Controls.Add(Me.cbLogFile)
        Me.GroupBox4.Controls.Add(Me.cbPlain)
        Me.GroupBox4.Controls.Add(Me.cbHTML)
        Me.GroupBox4.Controls.Add(Me.cbQuiet)
        Me.GroupBox4.Controls.Add(Me.cbLogAppend)
        Me.GroupBox4.Controls.Add(Me.Button6)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.cbEnv)
        Me.GroupBox4.Controls.Add(Me.cmbPriority)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Location = New System.Drawing.Point(253, 348)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(441, 140)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Other Options"
        'cbPrepend
        Me.cbPrepend.AutoSize = True
        Me.cbPrepend.Enabled = False
        Me.cbPrepend.Location = New System.Drawing.Point(232, 114)
        Me.cbPrepend.Name = "cbPrepend"
        Me.cbPrepend.Size = New System.Drawing.Size(87, 17)
        Me.cbPrepend.TabIndex = 45
        Me.cbPrepend.Text = "Prepend ""X-"""
        Me.cbPrepend.UseVisualStyleBackColor = True
        'txtHeaders
        Me.txtHeaders.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtHeaders.Location = New System.Drawing.Point(12, 112)
        Me.txtHeaders.Name = "txtHeaders"
        Me.txtHeaders.Size = New System.Drawing.Size(214, 21)
        Me.txtHeaders.TabIndex = 44
        Me.txtHeaders.Text = "header1=value;header2=value2"
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(160, 13)
        Me.Label15.TabIndex = 43
        Me.Label15.Text = "Headers (semicolon separated):"
        'cbRemote
        Me.cbRemote.AutoSize = True
        Me.cbRemote.Enabled = False
        Me.cbRemote.Location = New System.Drawing.Point(338, 99)
        Me.cbRemote.Name = "cbRemote"
        Me.cbRemote.Size = New System.Drawing.Size(101, 17)
        Me.cbRemote.TabIndex = 42
        Me.cbRemote.Text = "Include Remote"
        Me.cbRemote.UseVisualStyleBackColor = True
        'cbIMG
        Me.cbIMG.AutoSize = True
        Me.cbIMG.Enabled = False
        Me.cbIMG.Location = New System.Drawing.Point(338, 76)
        Me.cbIMG.Name = "cbIMG"
        Me.cbIMG.Size = New System.Drawing.Size(90, 17)
        Me.cbIMG.TabIndex = 41
        Me.cbIMG.Text = "Inline Images"
        Me.cbIMG.UseVisualStyleBackColor = True
        'cbLogFile
        Me.cbLogFile.FormattingEnabled = True
        Me.cbLogFile.Items.AddRange(New Object() {"EZMailSend.log"})
        Me.cbLogFile.Location = New System.Drawing.Point(58, 47)
        Me.cbLogFile.Name = "cbLogFile"
        Me.cbLogFile.Size = New System.Drawing.Size(203, 21)
        Me.cbLogFile.TabIndex = 34
        'cbPlain
        Me.cbPlain.AutoSize = True
        Me.cbPlain.Enabled = False
        Me.cbPlain.Location = New System.Drawing.Point(221, 76)
        Me.cbPlain.Name = "cbPlain"
        Me.cbPlain.Size = New System.Drawing.Size(111, 17)
        Me.cbPlain.TabIndex = 40
        Me.cbPlain.Text = "Include Plain Text"
        Me.cbPlain.UseVisualStyleBackColor = True
        'cbHTML
        Me.cbHTML.AutoSize = True
        Me.cbHTML.Location = New System.Drawing.Point(99, 76)
        Me.cbHTML.Name = "cbHTML"
        Me.cbHTML.Size = New System.Drawing.Size(116, 17)
        Me.cbHTML.TabIndex = 39
        Me.cbHTML.Text = "Enable HTML Mode"
        Me.cbHTML.UseVisualStyleBackColor = True
        'cbQuiet
        Me.cbQuiet.AutoSize = True
        Me.cbQuiet.Location = New System.Drawing.Point(12, 76)
        Me.cbQuiet.Name = "cbQuiet"
        Me.cbQuiet.Size = New System.Drawing.Size(81, 17)
        Me.cbQuiet.TabIndex = 38
        Me.cbQuiet.Text = "Quiet mode"
        Me.cbQuiet.UseVisualStyleBackColor = True
        'cbLogAppend
        Me.cbLogAppend.AutoSize = True
        Me.cbLogAppend.Location = New System.Drawing.Point(298, 49)
        Me.cbLogAppend.Name = "cbLogAppend"
        Me.cbLogAppend.Size = New System.Drawing.Size(136, 17)
        Me.cbLogAppend.TabIndex = 36
        Me.cbLogAppend.Text = "Append to Existing Log"
        Me.cbLogAppend.UseVisualStyleBackColor = True
        'Button6
        Me.Button6.Location = New System.Drawing.Point(265, 46)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(27, 23)
        Me.Button6.TabIndex = 35
        Me.Button6.Text = "..."
        Me.Button6.UseVisualStyleBackColor = True
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Log File:"
        'cbEnv
        Me.cbEnv.AutoSize = True
        Me.cbEnv.BackColor = System.Drawing.SystemColors.Control
        Me.cbEnv.Location = New System.Drawing.Point(183, 23)
        Me.cbEnv.Name = "cbEnv"
        Me.cbEnv.Size = New System.Drawing.Size(243, 17)
        Me.cbEnv.TabIndex = 37
        Me.cbEnv.Text = "Process Environment Variables (%variable%)"
        Me.cbEnv.UseVisualStyleBackColor = False
        'cmbPriority
        Me.cmbPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPriority.FormattingEnabled = True
        Me.cmbPriority.Items.AddRange(New Object() {"High", "Normal", "Low"})
        Me.cmbPriority.Location = New System.Drawing.Point(58, 20)
        Me.cmbPriority.Name = "cmbPriority"
        Me.cmbPriority.Size = New System.Drawing.Size(105, 21)
        Me.cmbPriority.TabIndex = 33
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Priority:"
        'Button7
        Me.Button7.Location = New System.Drawing.Point(546, 16)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(144, 33)
        Me.Button7.TabIndex = 41
        Me.Button7.Text = "Import EZMS File"
        Me.Button7.UseVisualStyleBackColor = True
        'Button8
        Me.Button8.Location = New System.Drawing.Point(546, 52)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(144, 33)
        Me.Button8.TabIndex = 42
        Me.Button8.Text = "Export EZMS File"
        Me.Button8.UseVisualStyleBackColor = True
        'Button9
        Me.Button9.Location = New System.Drawing.Point(546, 141)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(144, 33)
        Me.Button9.TabIndex = 44
        Me.Button9.Text = "Export to Batch File"
        Me.Button9.UseVisualStyleBackColor = True
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.Button13)
        Me.GroupBox6.Controls.Add(Me.Button11)
        Me.GroupBox6.Controls.Add(Me.Button12)
        Me.GroupBox6.Controls.Add(Me.txtAttach)
        Me.GroupBox6.Controls.Add(Me.lstAttach)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Location = New System.Drawing.Point(22, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(309, 164)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Attach to E-Mail"
        'Button13
        Me.Button13.Location = New System.Drawing.Point(243, 19)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(27, 23)
        Me.Button13.TabIndex = 22
        Me.Button13.Text = "..."
        Me.Button13.UseVisualStyleBackColor = True
        'Button11
        Me.Button11.Location = New System.Drawing.Point(181, 132)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(113, 23)
        Me.Button11.TabIndex = 25
        Me.Button11.Text = "Remove Selected"
        Me.Button11.UseVisualStyleBackColor = True
        'Button12
        Me.Button12.Location = New System.Drawing.Point(271, 19)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(23, 23)
        Me.Button12.TabIndex = 23
        Me.Button12.Text = "+"
        Me.Button12.UseVisualStyleBackColor = True
        'txtAttach
        Me.txtAttach.Location = New System.Drawing.Point(44, 20)
        Me.txtAttach.Name = "txtAttach"
        Me.txtAttach.Size = New System.Drawing.Size(193, 21)
        Me.txtAttach.TabIndex = 21
        'lstAttach
        Me.lstAttach.FormattingEnabled = True
        Me.lstAttach.Location = New System.Drawing.Point(20, 57)
        Me.lstAttach.Name = "lstAttach"
        Me.lstAttach.Size = New System.Drawing.Size(274, 69)
        Me.lstAttach.TabIndex = 24
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "File:"
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.cbNoHeader)
        Me.GroupBox7.Controls.Add(Me.cbAltEmbed)
        Me.GroupBox7.Controls.Add(Me.Button14)
        Me.GroupBox7.Controls.Add(Me.Button15)
        Me.GroupBox7.Controls.Add(Me.Button16)
        Me.GroupBox7.Controls.Add(Me.txtEmbed)
        Me.GroupBox7.Controls.Add(Me.lstEmbed)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Location = New System.Drawing.Point(351, 19)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(309, 164)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Embed In message"
        'cbNoHeader
        Me.cbNoHeader.AutoSize = True
        Me.cbNoHeader.Location = New System.Drawing.Point(20, 132)
        Me.cbNoHeader.Name = "cbNoHeader"
        Me.cbNoHeader.Size = New System.Drawing.Size(148, 17)
        Me.cbNoHeader.TabIndex = 32
        Me.cbNoHeader.Text = "Disable Filename Headers"
        Me.cbNoHeader.UseVisualStyleBackColor = True
        'cbAltEmbed
        Me.cbAltEmbed.AutoSize = True
        Me.cbAltEmbed.Enabled = False
        Me.cbAltEmbed.Location = New System.Drawing.Point(44, 47)
        Me.cbAltEmbed.Name = "cbAltEmbed"
        Me.cbAltEmbed.Size = New System.Drawing.Size(165, 17)
        Me.cbAltEmbed.TabIndex = 28
        Me.cbAltEmbed.Text = "Add as Plain Text Alternative"
        Me.cbAltEmbed.UseVisualStyleBackColor = True
        'Button14
        Me.Button14.Location = New System.Drawing.Point(243, 19)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(27, 23)
        Me.Button14.TabIndex = 27
        Me.Button14.Text = "..."
        Me.Button14.UseVisualStyleBackColor = True
        'Button15
        Me.Button15.Location = New System.Drawing.Point(181, 132)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(113, 23)
        Me.Button15.TabIndex = 31
        Me.Button15.Text = "Remove Selected"
        Me.Button15.UseVisualStyleBackColor = True
        'Button16
        Me.Button16.Location = New System.Drawing.Point(271, 19)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(23, 23)
        Me.Button16.TabIndex = 29
        Me.Button16.Text = "+"
        Me.Button16.UseVisualStyleBackColor = True
        'txtEmbed
        Me.txtEmbed.Location = New System.Drawing.Point(44, 20)
        Me.txtEmbed.Name = "txtEmbed"
        Me.txtEmbed.Size = New System.Drawing.Size(193, 21)
        Me.txtEmbed.TabIndex = 26
        'lstEmbed
        Me.lstEmbed.FormattingEnabled = True
        Me.lstEmbed.Location = New System.Drawing.Point(20, 70)
        Me.lstEmbed.Name = "lstEmbed"
        Me.lstEmbed.Size = New System.Drawing.Size(274, 56)
        Me.lstEmbed.TabIndex = 30
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(17, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "File:"
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.GroupBox7)
        Me.GroupBox5.Controls.Add(Me.GroupBox6)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 494)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(682, 195)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Files"
        'Button10
        Me.Button10.Location = New System.Drawing.Point(546, 102)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(144, 33)
        Me.Button10.TabIndex = 43
        Me.Button10.Text = "Import Batch File"
        Me.Button10.UseVisualStyleBackColor = True
        'Open4
        Me.Open4.FileName = "OpenFileDialog1"
        'Open5
        Me.Open5.FileName = "OpenFileDialog2"
        'frmMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(705, 681)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EZMailSend Configuration File Creator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
