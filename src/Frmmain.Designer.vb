<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmmain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frmmain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.CmdReboot = New System.Windows.Forms.Button
        Me.Label34 = New System.Windows.Forms.Label
        Me.CmdFullO = New System.Windows.Forms.Button
        Me.TxtATCport = New System.Windows.Forms.TextBox
        Me.TxtATCip = New System.Windows.Forms.TextBox
        Me.CmdSearchCom = New System.Windows.Forms.Button
        Me.CmdBoot = New System.Windows.Forms.Button
        Me.CmdExit = New System.Windows.Forms.Button
        Me.CmbPort = New System.Windows.Forms.ComboBox
        Me.CmdStart = New System.Windows.Forms.Button
        Me.TxtSerial = New System.Windows.Forms.RichTextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.CmdAll = New System.Windows.Forms.Button
        Me.TxtStatus14 = New System.Windows.Forms.RichTextBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Chk512 = New System.Windows.Forms.CheckBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.CmdRead = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TxtHelp = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.CmdReadMac = New System.Windows.Forms.Button
        Me.CmdReadSubm = New System.Windows.Forms.Button
        Me.CmdReadServer = New System.Windows.Forms.Button
        Me.CmdReadGate = New System.Windows.Forms.Button
        Me.CmdReadip = New System.Windows.Forms.Button
        Me.CmdMac = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        Me.TxtMac = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtSubmask = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TxtServerip = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtGateway = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtIp = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPageRecovery = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.ChkUSBrecovery = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.TxtStatus = New System.Windows.Forms.RichTextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.CmdInstall = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CmdCustom = New System.Windows.Forms.Button
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.ChkCustom = New System.Windows.Forms.CheckBox
        Me.CmdBootdesc = New System.Windows.Forms.Button
        Me.ChkSata = New System.Windows.Forms.CheckBox
        Me.CmdSaveBootargs = New System.Windows.Forms.Button
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.TxtMenuTimeout = New System.Windows.Forms.TextBox
        Me.CmdSetBoottimeout = New System.Windows.Forms.Button
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.RadioButton10 = New System.Windows.Forms.RadioButton
        Me.CmdDefault = New System.Windows.Forms.Button
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.RdMini = New System.Windows.Forms.RadioButton
        Me.RdOriginal = New System.Windows.Forms.RadioButton
        Me.RdMaxi = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.TxtStatus1 = New System.Windows.Forms.RichTextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.CmdMiniInstall = New System.Windows.Forms.Button
        Me.TxtStatus2 = New System.Windows.Forms.RichTextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.ChkUSBmaxi = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.CmdMaxiInstall = New System.Windows.Forms.Button
        Me.TxtStatus3 = New System.Windows.Forms.RichTextBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.ChkUSBorg = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.CmdUrecover = New System.Windows.Forms.Button
        Me.TxtStatus4 = New System.Windows.Forms.RichTextBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.ChkUSBflashE2 = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.TxtStatus11 = New System.Windows.Forms.RichTextBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Button7 = New System.Windows.Forms.Button
        Me.CmdSelFullO = New System.Windows.Forms.Button
        Me.TxtFullO = New System.Windows.Forms.TextBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.CmdSelFullO1 = New System.Windows.Forms.Button
        Me.TxtFullO1 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.TxtStatus12 = New System.Windows.Forms.RichTextBox
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.TxtCLoader = New System.Windows.Forms.TextBox
        Me.TxtCReseller = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.CmdSetreseller = New System.Windows.Forms.Button
        Me.Label32 = New System.Windows.Forms.Label
        Me.CmbReseller = New System.Windows.Forms.ComboBox
        Me.ChkManual = New System.Windows.Forms.CheckBox
        Me.TxtLoader = New System.Windows.Forms.TextBox
        Me.TxtReseller = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.TxtStatus13 = New System.Windows.Forms.RichTextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        Me.TabPageRecovery.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.CmdReboot)
        Me.GroupBox1.Controls.Add(Me.Label34)
        Me.GroupBox1.Controls.Add(Me.CmdFullO)
        Me.GroupBox1.Controls.Add(Me.TxtATCport)
        Me.GroupBox1.Controls.Add(Me.TxtATCip)
        Me.GroupBox1.Controls.Add(Me.CmdSearchCom)
        Me.GroupBox1.Controls.Add(Me.CmdBoot)
        Me.GroupBox1.Controls.Add(Me.CmdExit)
        Me.GroupBox1.Controls.Add(Me.CmbPort)
        Me.GroupBox1.Controls.Add(Me.CmdStart)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 498)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(728, 58)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(130, 12)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(74, 13)
        Me.Label35.TabIndex = 48
        Me.Label35.Text = "ATC1000 Port"
        Me.Label35.Visible = False
        '
        'CmdReboot
        '
        Me.CmdReboot.Enabled = False
        Me.CmdReboot.Location = New System.Drawing.Point(433, 19)
        Me.CmdReboot.Name = "CmdReboot"
        Me.CmdReboot.Size = New System.Drawing.Size(75, 23)
        Me.CmdReboot.TabIndex = 39
        Me.CmdReboot.Text = "Reboot"
        Me.CmdReboot.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(10, 11)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(99, 13)
        Me.Label34.TabIndex = 47
        Me.Label34.Text = "ATC1000 IP-adress"
        Me.Label34.Visible = False
        '
        'CmdFullO
        '
        Me.CmdFullO.Enabled = False
        Me.CmdFullO.Location = New System.Drawing.Point(259, 19)
        Me.CmdFullO.Name = "CmdFullO"
        Me.CmdFullO.Size = New System.Drawing.Size(75, 23)
        Me.CmdFullO.TabIndex = 38
        Me.CmdFullO.Text = "Flash E2"
        Me.CmdFullO.UseVisualStyleBackColor = True
        '
        'TxtATCport
        '
        Me.TxtATCport.Location = New System.Drawing.Point(130, 27)
        Me.TxtATCport.Name = "TxtATCport"
        Me.TxtATCport.Size = New System.Drawing.Size(74, 20)
        Me.TxtATCport.TabIndex = 46
        Me.TxtATCport.Visible = False
        '
        'TxtATCip
        '
        Me.TxtATCip.Location = New System.Drawing.Point(9, 27)
        Me.TxtATCip.Name = "TxtATCip"
        Me.TxtATCip.Size = New System.Drawing.Size(100, 20)
        Me.TxtATCip.TabIndex = 45
        Me.TxtATCip.Visible = False
        '
        'CmdSearchCom
        '
        Me.CmdSearchCom.Location = New System.Drawing.Point(112, 19)
        Me.CmdSearchCom.Name = "CmdSearchCom"
        Me.CmdSearchCom.Size = New System.Drawing.Size(97, 23)
        Me.CmdSearchCom.TabIndex = 4
        Me.CmdSearchCom.Text = "Search Comports"
        Me.CmdSearchCom.UseVisualStyleBackColor = True
        '
        'CmdBoot
        '
        Me.CmdBoot.Enabled = False
        Me.CmdBoot.Location = New System.Drawing.Point(346, 19)
        Me.CmdBoot.Name = "CmdBoot"
        Me.CmdBoot.Size = New System.Drawing.Size(75, 23)
        Me.CmdBoot.TabIndex = 3
        Me.CmdBoot.Text = "Boot"
        Me.CmdBoot.UseVisualStyleBackColor = True
        '
        'CmdExit
        '
        Me.CmdExit.Location = New System.Drawing.Point(640, 19)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(75, 23)
        Me.CmdExit.TabIndex = 2
        Me.CmdExit.Text = "Exit"
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmbPort
        '
        Me.CmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.CmbPort.FormattingEnabled = True
        Me.CmbPort.Location = New System.Drawing.Point(6, 21)
        Me.CmbPort.Name = "CmbPort"
        Me.CmbPort.Size = New System.Drawing.Size(94, 21)
        Me.CmbPort.TabIndex = 1
        '
        'CmdStart
        '
        Me.CmdStart.Location = New System.Drawing.Point(520, 19)
        Me.CmdStart.Name = "CmdStart"
        Me.CmdStart.Size = New System.Drawing.Size(75, 23)
        Me.CmdStart.TabIndex = 0
        Me.CmdStart.Text = "Connect"
        Me.CmdStart.UseVisualStyleBackColor = True
        '
        'TxtSerial
        '
        Me.TxtSerial.BackColor = System.Drawing.SystemColors.Window
        Me.TxtSerial.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSerial.Location = New System.Drawing.Point(12, 570)
        Me.TxtSerial.Name = "TxtSerial"
        Me.TxtSerial.ReadOnly = True
        Me.TxtSerial.Size = New System.Drawing.Size(728, 151)
        Me.TxtSerial.TabIndex = 1
        Me.TxtSerial.Text = ""
        Me.TxtSerial.WordWrap = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPageRecovery)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Location = New System.Drawing.Point(15, 101)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(731, 393)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(723, 367)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.CmdAll)
        Me.GroupBox8.Controls.Add(Me.TxtStatus14)
        Me.GroupBox8.Controls.Add(Me.PictureBox2)
        Me.GroupBox8.Controls.Add(Me.Chk512)
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.TxtHelp)
        Me.GroupBox8.Controls.Add(Me.Label8)
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.CmdReadMac)
        Me.GroupBox8.Controls.Add(Me.CmdReadSubm)
        Me.GroupBox8.Controls.Add(Me.CmdReadServer)
        Me.GroupBox8.Controls.Add(Me.CmdReadGate)
        Me.GroupBox8.Controls.Add(Me.CmdReadip)
        Me.GroupBox8.Controls.Add(Me.CmdMac)
        Me.GroupBox8.Controls.Add(Me.CmdSave)
        Me.GroupBox8.Controls.Add(Me.TxtMac)
        Me.GroupBox8.Controls.Add(Me.Label5)
        Me.GroupBox8.Controls.Add(Me.TxtSubmask)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.TxtServerip)
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.TxtGateway)
        Me.GroupBox8.Controls.Add(Me.Label2)
        Me.GroupBox8.Controls.Add(Me.TxtIp)
        Me.GroupBox8.Controls.Add(Me.Label1)
        Me.GroupBox8.Location = New System.Drawing.Point(1, 0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(716, 361)
        Me.GroupBox8.TabIndex = 20
        Me.GroupBox8.TabStop = False
        '
        'CmdAll
        '
        Me.CmdAll.Enabled = False
        Me.CmdAll.Location = New System.Drawing.Point(26, 11)
        Me.CmdAll.Name = "CmdAll"
        Me.CmdAll.Size = New System.Drawing.Size(110, 23)
        Me.CmdAll.TabIndex = 44
        Me.CmdAll.Text = "Write to ..."
        Me.CmdAll.UseVisualStyleBackColor = True
        '
        'TxtStatus14
        '
        Me.TxtStatus14.Location = New System.Drawing.Point(26, 175)
        Me.TxtStatus14.Name = "TxtStatus14"
        Me.TxtStatus14.ReadOnly = True
        Me.TxtStatus14.Size = New System.Drawing.Size(548, 178)
        Me.TxtStatus14.TabIndex = 43
        Me.TxtStatus14.Text = ""
        Me.TxtStatus14.Visible = False
        Me.TxtStatus14.WordWrap = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.av_7000_off
        Me.PictureBox2.Location = New System.Drawing.Point(341, 228)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(350, 70)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'Chk512
        '
        Me.Chk512.AutoSize = True
        Me.Chk512.Location = New System.Drawing.Point(609, 192)
        Me.Chk512.Name = "Chk512"
        Me.Chk512.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Chk512.Size = New System.Drawing.Size(93, 30)
        Me.Chk512.TabIndex = 41
        Me.Chk512.Text = "Tftp package " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "size 512" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Chk512.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Chk512.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.CmdRead)
        Me.GroupBox9.Controls.Add(Me.TextBox1)
        Me.GroupBox9.Controls.Add(Me.TextBox2)
        Me.GroupBox9.Controls.Add(Me.TextBox3)
        Me.GroupBox9.Controls.Add(Me.TextBox4)
        Me.GroupBox9.Controls.Add(Me.TextBox5)
        Me.GroupBox9.Location = New System.Drawing.Point(480, 11)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(230, 155)
        Me.GroupBox9.TabIndex = 40
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Current Settings"
        '
        'CmdRead
        '
        Me.CmdRead.Enabled = False
        Me.CmdRead.Location = New System.Drawing.Point(136, 120)
        Me.CmdRead.Name = "CmdRead"
        Me.CmdRead.Size = New System.Drawing.Size(75, 23)
        Me.CmdRead.TabIndex = 35
        Me.CmdRead.Text = "Read"
        Me.CmdRead.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(13, 122)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 34
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(13, 96)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 33
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(13, 70)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(100, 20)
        Me.TextBox3.TabIndex = 32
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(13, 44)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(100, 20)
        Me.TextBox4.TabIndex = 31
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(13, 18)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(100, 20)
        Me.TextBox5.TabIndex = 30
        '
        'TxtHelp
        '
        Me.TxtHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtHelp.Location = New System.Drawing.Point(26, 172)
        Me.TxtHelp.Multiline = True
        Me.TxtHelp.Name = "TxtHelp"
        Me.TxtHelp.ReadOnly = True
        Me.TxtHelp.Size = New System.Drawing.Size(548, 181)
        Me.TxtHelp.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(313, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "<= This PC"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(313, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "<= UFS910/AT7000"
        '
        'CmdReadMac
        '
        Me.CmdReadMac.Enabled = False
        Me.CmdReadMac.Location = New System.Drawing.Point(26, 141)
        Me.CmdReadMac.Name = "CmdReadMac"
        Me.CmdReadMac.Size = New System.Drawing.Size(110, 23)
        Me.CmdReadMac.TabIndex = 36
        Me.CmdReadMac.Text = "Write to ..."
        Me.CmdReadMac.UseVisualStyleBackColor = True
        '
        'CmdReadSubm
        '
        Me.CmdReadSubm.Enabled = False
        Me.CmdReadSubm.Location = New System.Drawing.Point(26, 115)
        Me.CmdReadSubm.Name = "CmdReadSubm"
        Me.CmdReadSubm.Size = New System.Drawing.Size(110, 23)
        Me.CmdReadSubm.TabIndex = 35
        Me.CmdReadSubm.Text = "Write to ..."
        Me.CmdReadSubm.UseVisualStyleBackColor = True
        '
        'CmdReadServer
        '
        Me.CmdReadServer.Enabled = False
        Me.CmdReadServer.Location = New System.Drawing.Point(26, 89)
        Me.CmdReadServer.Name = "CmdReadServer"
        Me.CmdReadServer.Size = New System.Drawing.Size(110, 23)
        Me.CmdReadServer.TabIndex = 34
        Me.CmdReadServer.Text = "Write to ..."
        Me.CmdReadServer.UseVisualStyleBackColor = True
        '
        'CmdReadGate
        '
        Me.CmdReadGate.Enabled = False
        Me.CmdReadGate.Location = New System.Drawing.Point(26, 63)
        Me.CmdReadGate.Name = "CmdReadGate"
        Me.CmdReadGate.Size = New System.Drawing.Size(110, 23)
        Me.CmdReadGate.TabIndex = 33
        Me.CmdReadGate.Text = "Write to ..."
        Me.CmdReadGate.UseVisualStyleBackColor = True
        '
        'CmdReadip
        '
        Me.CmdReadip.Enabled = False
        Me.CmdReadip.Location = New System.Drawing.Point(26, 37)
        Me.CmdReadip.Name = "CmdReadip"
        Me.CmdReadip.Size = New System.Drawing.Size(110, 23)
        Me.CmdReadip.TabIndex = 32
        Me.CmdReadip.Text = "Write to ..."
        Me.CmdReadip.UseVisualStyleBackColor = True
        '
        'CmdMac
        '
        Me.CmdMac.Enabled = False
        Me.CmdMac.Location = New System.Drawing.Point(313, 141)
        Me.CmdMac.Name = "CmdMac"
        Me.CmdMac.Size = New System.Drawing.Size(130, 23)
        Me.CmdMac.TabIndex = 31
        Me.CmdMac.Text = "Read Mac from ..."
        Me.CmdMac.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Location = New System.Drawing.Point(616, 312)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(75, 23)
        Me.CmdSave.TabIndex = 30
        Me.CmdSave.Text = "Save"
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'TxtMac
        '
        Me.TxtMac.Location = New System.Drawing.Point(207, 143)
        Me.TxtMac.Name = "TxtMac"
        Me.TxtMac.Size = New System.Drawing.Size(100, 20)
        Me.TxtMac.TabIndex = 29
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(142, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Mac-adress"
        '
        'TxtSubmask
        '
        Me.TxtSubmask.Location = New System.Drawing.Point(207, 117)
        Me.TxtSubmask.Name = "TxtSubmask"
        Me.TxtSubmask.Size = New System.Drawing.Size(100, 20)
        Me.TxtSubmask.TabIndex = 27
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(142, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Submask"
        '
        'TxtServerip
        '
        Me.TxtServerip.Location = New System.Drawing.Point(207, 91)
        Me.TxtServerip.Name = "TxtServerip"
        Me.TxtServerip.Size = New System.Drawing.Size(100, 20)
        Me.TxtServerip.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(142, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Server-IP"
        '
        'TxtGateway
        '
        Me.TxtGateway.Location = New System.Drawing.Point(207, 65)
        Me.TxtGateway.Name = "TxtGateway"
        Me.TxtGateway.Size = New System.Drawing.Size(100, 20)
        Me.TxtGateway.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(142, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Gateway"
        '
        'TxtIp
        '
        Me.TxtIp.Location = New System.Drawing.Point(207, 39)
        Me.TxtIp.Name = "TxtIp"
        Me.TxtIp.Size = New System.Drawing.Size(100, 20)
        Me.TxtIp.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(142, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "IP-adress"
        '
        'TabPageRecovery
        '
        Me.TabPageRecovery.Controls.Add(Me.GroupBox2)
        Me.TabPageRecovery.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRecovery.Name = "TabPageRecovery"
        Me.TabPageRecovery.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRecovery.Size = New System.Drawing.Size(723, 367)
        Me.TabPageRecovery.TabIndex = 1
        Me.TabPageRecovery.Text = "Recovery Image"
        Me.TabPageRecovery.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.ChkUSBrecovery)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.TxtStatus)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.CmdInstall)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(493, 232)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(0, 13)
        Me.Label29.TabIndex = 34
        '
        'ChkUSBrecovery
        '
        Me.ChkUSBrecovery.AutoSize = True
        Me.ChkUSBrecovery.Location = New System.Drawing.Point(531, 190)
        Me.ChkUSBrecovery.Name = "ChkUSBrecovery"
        Me.ChkUSBrecovery.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkUSBrecovery.Size = New System.Drawing.Size(133, 17)
        Me.ChkUSBrecovery.TabIndex = 33
        Me.ChkUSBrecovery.Text = "Load from USB-device"
        Me.ChkUSBrecovery.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.Location = New System.Drawing.Point(561, 106)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 15)
        Me.Label23.TabIndex = 24
        Me.Label23.Text = "FS v1.07.68"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(113, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(0, 13)
        Me.Label20.TabIndex = 23
        '
        'TxtStatus
        '
        Me.TxtStatus.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.ReadOnly = True
        Me.TxtStatus.Size = New System.Drawing.Size(452, 287)
        Me.TxtStatus.TabIndex = 22
        Me.TxtStatus.Text = ""
        Me.TxtStatus.WordWrap = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(23, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Upload progress:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(113, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 20
        '
        'CmdInstall
        '
        Me.CmdInstall.Location = New System.Drawing.Point(561, 48)
        Me.CmdInstall.Name = "CmdInstall"
        Me.CmdInstall.Size = New System.Drawing.Size(75, 23)
        Me.CmdInstall.TabIndex = 0
        Me.CmdInstall.Text = "Start"
        Me.CmdInstall.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(723, 367)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Mini/Maxi Defaults"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CmdCustom)
        Me.GroupBox3.Controls.Add(Me.GroupBox16)
        Me.GroupBox3.Controls.Add(Me.CmdSaveBootargs)
        Me.GroupBox3.Controls.Add(Me.GroupBox13)
        Me.GroupBox3.Controls.Add(Me.GroupBox12)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.TxtStatus1)
        Me.GroupBox3.Enabled = False
        Me.GroupBox3.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'CmdCustom
        '
        Me.CmdCustom.Location = New System.Drawing.Point(609, 324)
        Me.CmdCustom.Name = "CmdCustom"
        Me.CmdCustom.Size = New System.Drawing.Size(87, 23)
        Me.CmdCustom.TabIndex = 32
        Me.CmdCustom.Text = "Edit Custom"
        Me.CmdCustom.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.ChkCustom)
        Me.GroupBox16.Controls.Add(Me.CmdBootdesc)
        Me.GroupBox16.Controls.Add(Me.ChkSata)
        Me.GroupBox16.Location = New System.Drawing.Point(501, 13)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(195, 59)
        Me.GroupBox16.TabIndex = 31
        Me.GroupBox16.TabStop = False
        '
        'ChkCustom
        '
        Me.ChkCustom.AutoSize = True
        Me.ChkCustom.Location = New System.Drawing.Point(127, 35)
        Me.ChkCustom.Name = "ChkCustom"
        Me.ChkCustom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkCustom.Size = New System.Drawing.Size(61, 17)
        Me.ChkCustom.TabIndex = 28
        Me.ChkCustom.Text = "Custom"
        Me.ChkCustom.UseVisualStyleBackColor = True
        '
        'CmdBootdesc
        '
        Me.CmdBootdesc.Location = New System.Drawing.Point(10, 21)
        Me.CmdBootdesc.Name = "CmdBootdesc"
        Me.CmdBootdesc.Size = New System.Drawing.Size(75, 23)
        Me.CmdBootdesc.TabIndex = 25
        Me.CmdBootdesc.Text = "Set Defaults"
        Me.CmdBootdesc.UseVisualStyleBackColor = True
        '
        'ChkSata
        '
        Me.ChkSata.AutoSize = True
        Me.ChkSata.Location = New System.Drawing.Point(104, 14)
        Me.ChkSata.Name = "ChkSata"
        Me.ChkSata.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkSata.Size = New System.Drawing.Size(86, 17)
        Me.ChkSata.TabIndex = 27
        Me.ChkSata.Text = "Internal Sata"
        Me.ChkSata.UseVisualStyleBackColor = True
        Me.ChkSata.Visible = False
        '
        'CmdSaveBootargs
        '
        Me.CmdSaveBootargs.Location = New System.Drawing.Point(501, 324)
        Me.CmdSaveBootargs.Name = "CmdSaveBootargs"
        Me.CmdSaveBootargs.Size = New System.Drawing.Size(87, 23)
        Me.CmdSaveBootargs.TabIndex = 30
        Me.CmdSaveBootargs.Text = "Save bootargs"
        Me.CmdSaveBootargs.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label24)
        Me.GroupBox13.Controls.Add(Me.TxtMenuTimeout)
        Me.GroupBox13.Controls.Add(Me.CmdSetBoottimeout)
        Me.GroupBox13.Location = New System.Drawing.Point(501, 78)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(195, 48)
        Me.GroupBox13.TabIndex = 29
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Boot Menu Timeout"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(73, 22)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(35, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "msec."
        '
        'TxtMenuTimeout
        '
        Me.TxtMenuTimeout.Location = New System.Drawing.Point(11, 19)
        Me.TxtMenuTimeout.Name = "TxtMenuTimeout"
        Me.TxtMenuTimeout.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TxtMenuTimeout.Size = New System.Drawing.Size(59, 20)
        Me.TxtMenuTimeout.TabIndex = 1
        Me.TxtMenuTimeout.Text = "2000"
        '
        'CmdSetBoottimeout
        '
        Me.CmdSetBoottimeout.Location = New System.Drawing.Point(131, 19)
        Me.CmdSetBoottimeout.Name = "CmdSetBoottimeout"
        Me.CmdSetBoottimeout.Size = New System.Drawing.Size(57, 23)
        Me.CmdSetBoottimeout.TabIndex = 0
        Me.CmdSetBoottimeout.Text = "Set"
        Me.CmdSetBoottimeout.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.RadioButton7)
        Me.GroupBox12.Controls.Add(Me.RadioButton8)
        Me.GroupBox12.Controls.Add(Me.RadioButton9)
        Me.GroupBox12.Controls.Add(Me.RadioButton10)
        Me.GroupBox12.Controls.Add(Me.CmdDefault)
        Me.GroupBox12.Controls.Add(Me.RadioButton6)
        Me.GroupBox12.Controls.Add(Me.RadioButton5)
        Me.GroupBox12.Controls.Add(Me.RadioButton4)
        Me.GroupBox12.Controls.Add(Me.RadioButton3)
        Me.GroupBox12.Controls.Add(Me.RadioButton2)
        Me.GroupBox12.Controls.Add(Me.RadioButton1)
        Me.GroupBox12.Location = New System.Drawing.Point(501, 131)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(195, 168)
        Me.GroupBox12.TabIndex = 28
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Select Default boot"
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(125, 43)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton7.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton7.TabIndex = 10
        Me.RadioButton7.Text = "S-USB1"
        Me.RadioButton7.UseVisualStyleBackColor = True
        Me.RadioButton7.Visible = False
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(125, 65)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton8.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton8.TabIndex = 9
        Me.RadioButton8.Text = "S-USB2"
        Me.RadioButton8.UseVisualStyleBackColor = True
        Me.RadioButton8.Visible = False
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(125, 87)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton9.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton9.TabIndex = 8
        Me.RadioButton9.Text = "S-USB3"
        Me.RadioButton9.UseVisualStyleBackColor = True
        Me.RadioButton9.Visible = False
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(125, 109)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton10.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton10.TabIndex = 7
        Me.RadioButton10.Text = "S-USB4"
        Me.RadioButton10.UseVisualStyleBackColor = True
        Me.RadioButton10.Visible = False
        '
        'CmdDefault
        '
        Me.CmdDefault.Location = New System.Drawing.Point(38, 134)
        Me.CmdDefault.Name = "CmdDefault"
        Me.CmdDefault.Size = New System.Drawing.Size(118, 23)
        Me.CmdDefault.TabIndex = 6
        Me.CmdDefault.Text = "Set boot default"
        Me.CmdDefault.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(42, 109)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton6.Size = New System.Drawing.Size(53, 17)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.Text = "USB4"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(42, 87)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton5.Size = New System.Drawing.Size(53, 17)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = "USB3"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(42, 65)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton4.Size = New System.Drawing.Size(53, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "USB2"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(42, 43)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton3.Size = New System.Drawing.Size(53, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "USB1"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(122, 21)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton2.Size = New System.Drawing.Size(66, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "E2 Flash"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 21)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioButton1.Size = New System.Drawing.Size(88, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Original Flash"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.RdMini)
        Me.GroupBox4.Controls.Add(Me.RdOriginal)
        Me.GroupBox4.Controls.Add(Me.RdMaxi)
        Me.GroupBox4.Location = New System.Drawing.Point(26, 298)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(213, 131)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Select U-boot"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(108, 98)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(99, 13)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "( bootm a0030000 )"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(107, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "( bootm a0040000 )"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(107, 36)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(99, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "( bootm a0040000 )"
        '
        'RdMini
        '
        Me.RdMini.AutoSize = True
        Me.RdMini.Location = New System.Drawing.Point(22, 96)
        Me.RdMini.Name = "RdMini"
        Me.RdMini.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RdMini.Size = New System.Drawing.Size(79, 17)
        Me.RdMini.TabIndex = 2
        Me.RdMini.Text = "Mini U-boot"
        Me.RdMini.UseVisualStyleBackColor = True
        '
        'RdOriginal
        '
        Me.RdOriginal.AutoSize = True
        Me.RdOriginal.Checked = True
        Me.RdOriginal.Location = New System.Drawing.Point(6, 34)
        Me.RdOriginal.Name = "RdOriginal"
        Me.RdOriginal.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RdOriginal.Size = New System.Drawing.Size(95, 17)
        Me.RdOriginal.TabIndex = 1
        Me.RdOriginal.TabStop = True
        Me.RdOriginal.Text = "Original U-boot"
        Me.RdOriginal.UseVisualStyleBackColor = True
        '
        'RdMaxi
        '
        Me.RdMaxi.AutoSize = True
        Me.RdMaxi.Location = New System.Drawing.Point(19, 65)
        Me.RdMaxi.Name = "RdMaxi"
        Me.RdMaxi.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RdMaxi.Size = New System.Drawing.Size(82, 17)
        Me.RdMaxi.TabIndex = 0
        Me.RdMaxi.Text = "Maxi U-boot"
        Me.RdMaxi.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(23, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(275, 16)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Set default bootdesc_x for Maxi or Mini Uboot"
        '
        'TxtStatus1
        '
        Me.TxtStatus1.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus1.Name = "TxtStatus1"
        Me.TxtStatus1.ReadOnly = True
        Me.TxtStatus1.Size = New System.Drawing.Size(452, 301)
        Me.TxtStatus1.TabIndex = 23
        Me.TxtStatus1.Text = ""
        Me.TxtStatus1.WordWrap = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(723, 367)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Mini U-boot Install"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.CmdMiniInstall)
        Me.GroupBox5.Controls.Add(Me.TxtStatus2)
        Me.GroupBox5.Enabled = False
        Me.GroupBox5.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(23, 26)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(87, 13)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Upload progress:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(113, 26)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(0, 13)
        Me.Label15.TabIndex = 27
        '
        'CmdMiniInstall
        '
        Me.CmdMiniInstall.Location = New System.Drawing.Point(561, 48)
        Me.CmdMiniInstall.Name = "CmdMiniInstall"
        Me.CmdMiniInstall.Size = New System.Drawing.Size(75, 41)
        Me.CmdMiniInstall.TabIndex = 26
        Me.CmdMiniInstall.Text = "Install Mini U-boot 1.3"
        Me.CmdMiniInstall.UseVisualStyleBackColor = True
        '
        'TxtStatus2
        '
        Me.TxtStatus2.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus2.Name = "TxtStatus2"
        Me.TxtStatus2.ReadOnly = True
        Me.TxtStatus2.Size = New System.Drawing.Size(452, 287)
        Me.TxtStatus2.TabIndex = 23
        Me.TxtStatus2.Text = ""
        Me.TxtStatus2.WordWrap = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(723, 367)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Maxi U-boot Install"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label27)
        Me.GroupBox6.Controls.Add(Me.ChkUSBmaxi)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.CmdMaxiInstall)
        Me.GroupBox6.Controls.Add(Me.TxtStatus3)
        Me.GroupBox6.Enabled = False
        Me.GroupBox6.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(497, 163)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(0, 13)
        Me.Label27.TabIndex = 30
        '
        'ChkUSBmaxi
        '
        Me.ChkUSBmaxi.AutoSize = True
        Me.ChkUSBmaxi.Location = New System.Drawing.Point(535, 121)
        Me.ChkUSBmaxi.Name = "ChkUSBmaxi"
        Me.ChkUSBmaxi.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkUSBmaxi.Size = New System.Drawing.Size(133, 17)
        Me.ChkUSBmaxi.TabIndex = 29
        Me.ChkUSBmaxi.Text = "Load from USB-device"
        Me.ChkUSBmaxi.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(23, 26)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(87, 13)
        Me.Label16.TabIndex = 28
        Me.Label16.Text = "Upload progress:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(113, 26)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 27
        '
        'CmdMaxiInstall
        '
        Me.CmdMaxiInstall.Location = New System.Drawing.Point(561, 48)
        Me.CmdMaxiInstall.Name = "CmdMaxiInstall"
        Me.CmdMaxiInstall.Size = New System.Drawing.Size(75, 41)
        Me.CmdMaxiInstall.TabIndex = 26
        Me.CmdMaxiInstall.Text = "Install Maxi U-boot 1.3.1"
        Me.CmdMaxiInstall.UseVisualStyleBackColor = True
        '
        'TxtStatus3
        '
        Me.TxtStatus3.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus3.Name = "TxtStatus3"
        Me.TxtStatus3.ReadOnly = True
        Me.TxtStatus3.Size = New System.Drawing.Size(452, 287)
        Me.TxtStatus3.TabIndex = 23
        Me.TxtStatus3.Text = ""
        Me.TxtStatus3.WordWrap = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox7)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(723, 367)
        Me.TabPage5.TabIndex = 5
        Me.TabPage5.Text = "Original U-boot Install"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label28)
        Me.GroupBox7.Controls.Add(Me.ChkUSBorg)
        Me.GroupBox7.Controls.Add(Me.Label18)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Controls.Add(Me.CmdUrecover)
        Me.GroupBox7.Controls.Add(Me.TxtStatus4)
        Me.GroupBox7.Enabled = False
        Me.GroupBox7.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(497, 163)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(0, 13)
        Me.Label28.TabIndex = 32
        '
        'ChkUSBorg
        '
        Me.ChkUSBorg.AutoSize = True
        Me.ChkUSBorg.Location = New System.Drawing.Point(535, 121)
        Me.ChkUSBorg.Name = "ChkUSBorg"
        Me.ChkUSBorg.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkUSBorg.Size = New System.Drawing.Size(133, 17)
        Me.ChkUSBorg.TabIndex = 31
        Me.ChkUSBorg.Text = "Load from USB-device"
        Me.ChkUSBorg.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(23, 26)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(87, 13)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "Upload progress:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(113, 26)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(0, 13)
        Me.Label19.TabIndex = 27
        '
        'CmdUrecover
        '
        Me.CmdUrecover.Location = New System.Drawing.Point(561, 48)
        Me.CmdUrecover.Name = "CmdUrecover"
        Me.CmdUrecover.Size = New System.Drawing.Size(83, 41)
        Me.CmdUrecover.TabIndex = 26
        Me.CmdUrecover.Text = "Install Original  U-boot 1.1.2"
        Me.CmdUrecover.UseVisualStyleBackColor = True
        '
        'TxtStatus4
        '
        Me.TxtStatus4.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus4.Name = "TxtStatus4"
        Me.TxtStatus4.ReadOnly = True
        Me.TxtStatus4.Size = New System.Drawing.Size(452, 287)
        Me.TxtStatus4.TabIndex = 23
        Me.TxtStatus4.Text = ""
        Me.TxtStatus4.WordWrap = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox10)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(723, 367)
        Me.TabPage6.TabIndex = 6
        Me.TabPage6.Text = "Flash E2 Image"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label36)
        Me.GroupBox10.Controls.Add(Me.ChkUSBflashE2)
        Me.GroupBox10.Controls.Add(Me.Label21)
        Me.GroupBox10.Controls.Add(Me.Label22)
        Me.GroupBox10.Controls.Add(Me.TxtStatus11)
        Me.GroupBox10.Controls.Add(Me.GroupBox11)
        Me.GroupBox10.Enabled = False
        Me.GroupBox10.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Enabled = False
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(488, 71)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(216, 13)
        Me.Label36.TabIndex = 42
        Me.Label36.Text = "filename on USB ""e2flash_7000.img"""
        '
        'ChkUSBflashE2
        '
        Me.ChkUSBflashE2.AutoSize = True
        Me.ChkUSBflashE2.Location = New System.Drawing.Point(346, 70)
        Me.ChkUSBflashE2.Name = "ChkUSBflashE2"
        Me.ChkUSBflashE2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkUSBflashE2.Size = New System.Drawing.Size(133, 17)
        Me.ChkUSBflashE2.TabIndex = 41
        Me.ChkUSBflashE2.Text = "Load from USB-device"
        Me.ChkUSBflashE2.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(102, 71)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(0, 13)
        Me.Label21.TabIndex = 38
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 71)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(87, 13)
        Me.Label22.TabIndex = 37
        Me.Label22.Text = "Upload progress:"
        '
        'TxtStatus11
        '
        Me.TxtStatus11.Location = New System.Drawing.Point(15, 87)
        Me.TxtStatus11.Name = "TxtStatus11"
        Me.TxtStatus11.ReadOnly = True
        Me.TxtStatus11.Size = New System.Drawing.Size(685, 262)
        Me.TxtStatus11.TabIndex = 36
        Me.TxtStatus11.Text = ""
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Button7)
        Me.GroupBox11.Controls.Add(Me.CmdSelFullO)
        Me.GroupBox11.Controls.Add(Me.TxtFullO)
        Me.GroupBox11.Location = New System.Drawing.Point(15, 14)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(685, 54)
        Me.GroupBox11.TabIndex = 35
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Select Enigma2 Image"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.Location = New System.Drawing.Point(639, 20)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(30, 23)
        Me.Button7.TabIndex = 38
        Me.Button7.UseVisualStyleBackColor = True
        '
        'CmdSelFullO
        '
        Me.CmdSelFullO.Location = New System.Drawing.Point(603, 20)
        Me.CmdSelFullO.Name = "CmdSelFullO"
        Me.CmdSelFullO.Size = New System.Drawing.Size(30, 23)
        Me.CmdSelFullO.TabIndex = 37
        Me.CmdSelFullO.Text = "..."
        Me.CmdSelFullO.UseVisualStyleBackColor = True
        '
        'TxtFullO
        '
        Me.TxtFullO.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFullO.Location = New System.Drawing.Point(15, 22)
        Me.TxtFullO.Name = "TxtFullO"
        Me.TxtFullO.ReadOnly = True
        Me.TxtFullO.Size = New System.Drawing.Size(582, 20)
        Me.TxtFullO.TabIndex = 36
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GroupBox14)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(723, 367)
        Me.TabPage7.TabIndex = 7
        Me.TabPage7.Text = "Flash Original Image"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.GroupBox15)
        Me.GroupBox14.Controls.Add(Me.Label25)
        Me.GroupBox14.Controls.Add(Me.Label26)
        Me.GroupBox14.Controls.Add(Me.TxtStatus12)
        Me.GroupBox14.Enabled = False
        Me.GroupBox14.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox14.TabIndex = 1
        Me.GroupBox14.TabStop = False
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Button1)
        Me.GroupBox15.Controls.Add(Me.CmdSelFullO1)
        Me.GroupBox15.Controls.Add(Me.TxtFullO1)
        Me.GroupBox15.Location = New System.Drawing.Point(15, 14)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(685, 54)
        Me.GroupBox15.TabIndex = 40
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Select Original Image"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(639, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(30, 23)
        Me.Button1.TabIndex = 38
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CmdSelFullO1
        '
        Me.CmdSelFullO1.Location = New System.Drawing.Point(603, 20)
        Me.CmdSelFullO1.Name = "CmdSelFullO1"
        Me.CmdSelFullO1.Size = New System.Drawing.Size(30, 23)
        Me.CmdSelFullO1.TabIndex = 37
        Me.CmdSelFullO1.Text = "..."
        Me.CmdSelFullO1.UseVisualStyleBackColor = True
        '
        'TxtFullO1
        '
        Me.TxtFullO1.BackColor = System.Drawing.SystemColors.Window
        Me.TxtFullO1.Location = New System.Drawing.Point(15, 22)
        Me.TxtFullO1.Name = "TxtFullO1"
        Me.TxtFullO1.ReadOnly = True
        Me.TxtFullO1.Size = New System.Drawing.Size(582, 20)
        Me.TxtFullO1.TabIndex = 36
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(102, 71)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(0, 13)
        Me.Label25.TabIndex = 38
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(12, 71)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(87, 13)
        Me.Label26.TabIndex = 37
        Me.Label26.Text = "Upload progress:"
        '
        'TxtStatus12
        '
        Me.TxtStatus12.Location = New System.Drawing.Point(15, 87)
        Me.TxtStatus12.Name = "TxtStatus12"
        Me.TxtStatus12.ReadOnly = True
        Me.TxtStatus12.Size = New System.Drawing.Size(685, 262)
        Me.TxtStatus12.TabIndex = 36
        Me.TxtStatus12.Text = ""
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox17)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(723, 367)
        Me.TabPage8.TabIndex = 8
        Me.TabPage8.Text = "Reseller-id"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.GroupBox19)
        Me.GroupBox17.Controls.Add(Me.GroupBox18)
        Me.GroupBox17.Controls.Add(Me.Label30)
        Me.GroupBox17.Controls.Add(Me.TxtStatus13)
        Me.GroupBox17.Enabled = False
        Me.GroupBox17.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(714, 355)
        Me.GroupBox17.TabIndex = 0
        Me.GroupBox17.TabStop = False
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.TxtCLoader)
        Me.GroupBox19.Controls.Add(Me.TxtCReseller)
        Me.GroupBox19.Controls.Add(Me.Label33)
        Me.GroupBox19.Location = New System.Drawing.Point(484, 42)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(224, 87)
        Me.GroupBox19.TabIndex = 28
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Current reseller-id"
        '
        'TxtCLoader
        '
        Me.TxtCLoader.Location = New System.Drawing.Point(146, 40)
        Me.TxtCLoader.MaxLength = 8
        Me.TxtCLoader.Name = "TxtCLoader"
        Me.TxtCLoader.ReadOnly = True
        Me.TxtCLoader.Size = New System.Drawing.Size(58, 20)
        Me.TxtCLoader.TabIndex = 5
        Me.TxtCLoader.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtCReseller
        '
        Me.TxtCReseller.Location = New System.Drawing.Point(78, 40)
        Me.TxtCReseller.MaxLength = 8
        Me.TxtCReseller.Name = "TxtCReseller"
        Me.TxtCReseller.ReadOnly = True
        Me.TxtCReseller.Size = New System.Drawing.Size(58, 20)
        Me.TxtCReseller.TabIndex = 4
        Me.TxtCReseller.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(21, 43)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(51, 13)
        Me.Label33.TabIndex = 3
        Me.Label33.Text = "reseller-id"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.CmdSetreseller)
        Me.GroupBox18.Controls.Add(Me.Label32)
        Me.GroupBox18.Controls.Add(Me.CmbReseller)
        Me.GroupBox18.Controls.Add(Me.ChkManual)
        Me.GroupBox18.Controls.Add(Me.TxtLoader)
        Me.GroupBox18.Controls.Add(Me.TxtReseller)
        Me.GroupBox18.Controls.Add(Me.Label31)
        Me.GroupBox18.Location = New System.Drawing.Point(484, 150)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(224, 199)
        Me.GroupBox18.TabIndex = 27
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Change reseller-id"
        '
        'CmdSetreseller
        '
        Me.CmdSetreseller.Location = New System.Drawing.Point(73, 163)
        Me.CmdSetreseller.Name = "CmdSetreseller"
        Me.CmdSetreseller.Size = New System.Drawing.Size(94, 23)
        Me.CmdSetreseller.TabIndex = 6
        Me.CmdSetreseller.Text = "Set reseller-id"
        Me.CmdSetreseller.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(21, 97)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(73, 13)
        Me.Label32.TabIndex = 5
        Me.Label32.Text = "Select reseller"
        '
        'CmbReseller
        '
        Me.CmbReseller.FormattingEnabled = True
        Me.CmbReseller.Location = New System.Drawing.Point(22, 116)
        Me.CmbReseller.Name = "CmbReseller"
        Me.CmbReseller.Size = New System.Drawing.Size(180, 21)
        Me.CmbReseller.TabIndex = 4
        '
        'ChkManual
        '
        Me.ChkManual.AutoSize = True
        Me.ChkManual.Location = New System.Drawing.Point(73, 64)
        Me.ChkManual.Name = "ChkManual"
        Me.ChkManual.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ChkManual.Size = New System.Drawing.Size(129, 17)
        Me.ChkManual.TabIndex = 3
        Me.ChkManual.Text = "Allow Manual Change"
        Me.ChkManual.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChkManual.UseVisualStyleBackColor = True
        '
        'TxtLoader
        '
        Me.TxtLoader.Location = New System.Drawing.Point(144, 24)
        Me.TxtLoader.MaxLength = 8
        Me.TxtLoader.Name = "TxtLoader"
        Me.TxtLoader.ReadOnly = True
        Me.TxtLoader.Size = New System.Drawing.Size(58, 20)
        Me.TxtLoader.TabIndex = 2
        Me.TxtLoader.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtReseller
        '
        Me.TxtReseller.Location = New System.Drawing.Point(76, 24)
        Me.TxtReseller.MaxLength = 8
        Me.TxtReseller.Name = "TxtReseller"
        Me.TxtReseller.ReadOnly = True
        Me.TxtReseller.Size = New System.Drawing.Size(58, 20)
        Me.TxtReseller.TabIndex = 1
        Me.TxtReseller.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(19, 27)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(51, 13)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "reseller-id"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(27, 21)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(118, 16)
        Me.Label30.TabIndex = 26
        Me.Label30.Text = "Change reseller-id"
        '
        'TxtStatus13
        '
        Me.TxtStatus13.Location = New System.Drawing.Point(26, 48)
        Me.TxtStatus13.Name = "TxtStatus13"
        Me.TxtStatus13.ReadOnly = True
        Me.TxtStatus13.Size = New System.Drawing.Size(452, 301)
        Me.TxtStatus13.TabIndex = 25
        Me.TxtStatus13.Text = ""
        Me.TxtStatus13.WordWrap = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "link1.ico")
        Me.ImageList1.Images.SetKeyName(1, "link2.ico")
        Me.ImageList1.Images.SetKeyName(2, "link3.ico")
        Me.ImageList1.Images.SetKeyName(3, "link4.ico")
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'Timer2
        '
        Me.Timer2.Interval = 20
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = My.Resources.Resources.header
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(758, 93)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'Timer4
        '
        Me.Timer4.Interval = 500
        '
        'Frmmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 562)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TxtSerial)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frmmain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPageRecovery.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChkManual As System.Windows.Forms.CheckBox
    Friend WithEvents CmbReseller As System.Windows.Forms.ComboBox
    Friend WithEvents CmdAll As System.Windows.Forms.Button
    Friend WithEvents CmdSetreseller As System.Windows.Forms.Button
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TxtATCip As System.Windows.Forms.TextBox
    Friend WithEvents TxtATCport As System.Windows.Forms.TextBox
    Friend WithEvents TxtCLoader As System.Windows.Forms.TextBox
    Friend WithEvents TxtCReseller As System.Windows.Forms.TextBox
    Friend WithEvents TxtLoader As System.Windows.Forms.TextBox
    Friend WithEvents TxtStatus14 As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdStart As System.Windows.Forms.Button
    Friend WithEvents CmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents TxtSerial As System.Windows.Forms.RichTextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPageRecovery As System.Windows.Forms.TabPage
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdInstall As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtStatus As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtStatus1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CmdBootdesc As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RdMini As System.Windows.Forms.RadioButton
    Friend WithEvents RdOriginal As System.Windows.Forms.RadioButton
    Friend WithEvents RdMaxi As System.Windows.Forms.RadioButton
    Friend WithEvents CmdBoot As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdMiniInstall As System.Windows.Forms.Button
    Friend WithEvents TxtStatus2 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CmdMaxiInstall As System.Windows.Forms.Button
    Friend WithEvents TxtStatus3 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CmdUrecover As System.Windows.Forms.Button
    Friend WithEvents TxtStatus4 As System.Windows.Forms.RichTextBox
    Friend WithEvents CmdSearchCom As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ChkSata As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtHelp As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CmdReadMac As System.Windows.Forms.Button
    Friend WithEvents CmdReadSubm As System.Windows.Forms.Button
    Friend WithEvents CmdReadServer As System.Windows.Forms.Button
    Friend WithEvents CmdReadGate As System.Windows.Forms.Button
    Friend WithEvents CmdReadip As System.Windows.Forms.Button
    Friend WithEvents CmdMac As System.Windows.Forms.Button
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents TxtMac As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtSubmask As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtServerip As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtGateway As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtIp As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CmdRead As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtStatus11 As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents CmdSelFullO As System.Windows.Forms.Button
    Friend WithEvents TxtFullO As System.Windows.Forms.TextBox
    Friend WithEvents CmdFullO As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CmdReboot As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents CmdDefault As System.Windows.Forms.Button
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TxtMenuTimeout As System.Windows.Forms.TextBox
    Friend WithEvents CmdSetBoottimeout As System.Windows.Forms.Button
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TxtStatus12 As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CmdSelFullO1 As System.Windows.Forms.Button
    Friend WithEvents TxtFullO1 As System.Windows.Forms.TextBox
    Friend WithEvents ChkUSBmaxi As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ChkUSBorg As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ChkUSBrecovery As System.Windows.Forms.CheckBox
    Friend WithEvents CmdSaveBootargs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkCustom As System.Windows.Forms.CheckBox
    Friend WithEvents CmdCustom As System.Windows.Forms.Button
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TxtStatus13 As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtReseller As System.Windows.Forms.TextBox
End Class
