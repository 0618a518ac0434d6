Partial Class DlgVolby
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TabComm = New System.Windows.Forms.TabPage
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.rbTCPComm = New System.Windows.Forms.RadioButton
        Me.rbSerComm = New System.Windows.Forms.RadioButton
        Me.cbBitPerSec = New System.Windows.Forms.ComboBox
        Me.lblBitPerSec = New System.Windows.Forms.Label
        Me.cbCommPort = New System.Windows.Forms.ComboBox
        Me.lblComPort = New System.Windows.Forms.Label
        Me.TabMain = New System.Windows.Forms.TabControl
        Me.TabGeneral = New System.Windows.Forms.TabPage
        Me.grpProgramPriority = New System.Windows.Forms.GroupBox
        Me.rbPrioIdle = New System.Windows.Forms.RadioButton
        Me.rbPrioBelowNormal = New System.Windows.Forms.RadioButton
        Me.rbPrioNormal = New System.Windows.Forms.RadioButton
        Me.rbPrioAboveNormal = New System.Windows.Forms.RadioButton
        Me.rbPrioHigh = New System.Windows.Forms.RadioButton
        Me.rbPrioRealTime = New System.Windows.Forms.RadioButton
        Me.cbLanguage = New System.Windows.Forms.ComboBox
        Me.DlgOptionLang = New System.Windows.Forms.Label
        Me.TabTarget = New System.Windows.Forms.TabPage
        Me.grpDefHitNohit = New System.Windows.Forms.GroupBox
        Me.lblHitIs2 = New System.Windows.Forms.Label
        Me.txtHitIs = New System.Windows.Forms.TextBox
        Me.lblHitIs1 = New System.Windows.Forms.Label
        Me.chbZasahNezasahTerc = New System.Windows.Forms.CheckBox
        Me.grpPresnost = New System.Windows.Forms.GroupBox
        Me.lblDvojtecka = New System.Windows.Forms.Label
        Me.lblPresnost = New System.Windows.Forms.Label
        Me.txtPresnostPX = New System.Windows.Forms.TextBox
        Me.txtPresnostMM = New System.Windows.Forms.TextBox
        Me.lblStrYPX = New System.Windows.Forms.Label
        Me.lblStrXPX = New System.Windows.Forms.Label
        Me.lblMaxRozmerTercePX = New System.Windows.Forms.Label
        Me.lblBulletmm = New System.Windows.Forms.Label
        Me.grpLedTimeout = New System.Windows.Forms.GroupBox
        Me.chbLED5 = New System.Windows.Forms.CheckBox
        Me.chbLED4 = New System.Windows.Forms.CheckBox
        Me.chbLED3 = New System.Windows.Forms.CheckBox
        Me.chbLED2 = New System.Windows.Forms.CheckBox
        Me.chbLED1 = New System.Windows.Forms.CheckBox
        Me.txtMaxRozmerTerce = New System.Windows.Forms.TextBox
        Me.lblMaxRozmerTerce = New System.Windows.Forms.Label
        Me.chbPrehoSour = New System.Windows.Forms.CheckBox
        Me.txtPrumNaboje = New System.Windows.Forms.TextBox
        Me.lblPrumStrely = New System.Windows.Forms.Label
        Me.chbAktivacePrvnim = New System.Windows.Forms.CheckBox
        Me.cbTarget = New System.Windows.Forms.ComboBox
        Me.lblTarget = New System.Windows.Forms.Label
        Me.chbPrehoSour90 = New System.Windows.Forms.CheckBox
        Me.chbPomocneVypisySouradnice = New System.Windows.Forms.CheckBox
        Me.txtStredY = New System.Windows.Forms.TextBox
        Me.lblStredY = New System.Windows.Forms.Label
        Me.txtStredX = New System.Windows.Forms.TextBox
        Me.lblStredX = New System.Windows.Forms.Label
        Me.TabSound = New System.Windows.Forms.TabPage
        Me.rbVypnutyZvuk = New System.Windows.Forms.RadioButton
        Me.rbZapnutyZvuk = New System.Windows.Forms.RadioButton
        Me.cbZasahPachatele = New System.Windows.Forms.ComboBox
        Me.lblZasahZvuk = New System.Windows.Forms.Label
        Me.btnZasahZvuk = New System.Windows.Forms.Button
        Me.TabMode = New System.Windows.Forms.TabPage
        Me.lblMinTimeMsec = New System.Windows.Forms.Label
        Me.txtMinTime = New System.Windows.Forms.TextBox
        Me.lblMinTime = New System.Windows.Forms.Label
        Me.grpCasy = New System.Windows.Forms.GroupBox
        Me.lblTime2 = New System.Windows.Forms.Label
        Me.lblTime1 = New System.Windows.Forms.Label
        Me.txtTime2 = New System.Windows.Forms.TextBox
        Me.rbTime2 = New System.Windows.Forms.RadioButton
        Me.txtTime1 = New System.Windows.Forms.TextBox
        Me.rbTime1 = New System.Windows.Forms.RadioButton
        Me.rbModeZavod = New System.Windows.Forms.RadioButton
        Me.rbModeTrenink = New System.Windows.Forms.RadioButton
        Me.TabTimeServer = New System.Windows.Forms.TabPage
        Me.lblTimeServerMin = New System.Windows.Forms.Label
        Me.numTimeServerRef = New System.Windows.Forms.NumericUpDown
        Me.lblTimeServerRef = New System.Windows.Forms.Label
        Me.txtTimeServerPort2 = New System.Windows.Forms.TextBox
        Me.lblTimeServerPort2 = New System.Windows.Forms.Label
        Me.txtIPTimeServer = New System.Windows.Forms.TextBox
        Me.lblIPTimeServer = New System.Windows.Forms.Label
        Me.txtTimeServerPort = New System.Windows.Forms.TextBox
        Me.lblTimeServerPort = New System.Windows.Forms.Label
        Me.chbPCneniServer = New System.Windows.Forms.CheckBox
        Me.chbPCjeServer = New System.Windows.Forms.CheckBox
        Me.TabSave = New System.Windows.Forms.TabPage
        Me.cbUkladat = New System.Windows.Forms.ComboBox
        Me.grpUkladaniTXT = New System.Windows.Forms.GroupBox
        Me.btnSelTXTSaveFolder = New System.Windows.Forms.Button
        Me.txtTXTSaveFolder = New System.Windows.Forms.TextBox
        Me.lblTXTFoler = New System.Windows.Forms.Label
        Me.chbZeptatNaUlozeni = New System.Windows.Forms.CheckBox
        Me.lblHowSave = New System.Windows.Forms.Label
        Me.grpUkladaniMDB = New System.Windows.Forms.GroupBox
        Me.txtMDBHeslo = New System.Windows.Forms.TextBox
        Me.lblMDBHeslo = New System.Windows.Forms.Label
        Me.txtMDBJmeno = New System.Windows.Forms.TextBox
        Me.lblMDBJmeno = New System.Windows.Forms.Label
        Me.btnSelMDWSaveFolder = New System.Windows.Forms.Button
        Me.txtMDWSaveFolder = New System.Windows.Forms.TextBox
        Me.lblMDWFoler = New System.Windows.Forms.Label
        Me.btnSelMDBSaveFolder = New System.Windows.Forms.Button
        Me.txtMDBSaveFolder = New System.Windows.Forms.TextBox
        Me.lblMDBFoler = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.chbShooterName = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabComm.SuspendLayout()
        Me.TabMain.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.grpProgramPriority.SuspendLayout()
        Me.TabTarget.SuspendLayout()
        Me.grpDefHitNohit.SuspendLayout()
        Me.grpPresnost.SuspendLayout()
        Me.grpLedTimeout.SuspendLayout()
        Me.TabSound.SuspendLayout()
        Me.TabMode.SuspendLayout()
        Me.grpCasy.SuspendLayout()
        Me.TabTimeServer.SuspendLayout()
        CType(Me.numTimeServerRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabSave.SuspendLayout()
        Me.grpUkladaniTXT.SuspendLayout()
        Me.grpUkladaniMDB.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.TableLayoutPanel1.CausesValidation = False
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(286, 286)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.CausesValidation = False
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Storno"
        '
        'TabComm
        '
        Me.TabComm.Controls.Add(Me.txtPort)
        Me.TabComm.Controls.Add(Me.lblPort)
        Me.TabComm.Controls.Add(Me.txtIP)
        Me.TabComm.Controls.Add(Me.lblIP)
        Me.TabComm.Controls.Add(Me.rbTCPComm)
        Me.TabComm.Controls.Add(Me.rbSerComm)
        Me.TabComm.Controls.Add(Me.cbBitPerSec)
        Me.TabComm.Controls.Add(Me.lblBitPerSec)
        Me.TabComm.Controls.Add(Me.cbCommPort)
        Me.TabComm.Controls.Add(Me.lblComPort)
        Me.TabComm.Location = New System.Drawing.Point(4, 22)
        Me.TabComm.Name = "TabComm"
        Me.TabComm.Padding = New System.Windows.Forms.Padding(3)
        Me.TabComm.Size = New System.Drawing.Size(412, 242)
        Me.TabComm.TabIndex = 0
        Me.TabComm.Text = "Komunikace"
        Me.TabComm.UseVisualStyleBackColor = True
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(191, 110)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(100, 20)
        Me.txtPort.TabIndex = 9
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(188, 94)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(29, 13)
        Me.lblPort.TabIndex = 8
        Me.lblPort.Text = "Port:"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(191, 56)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(100, 20)
        Me.txtIP.TabIndex = 7
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(188, 40)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(55, 13)
        Me.lblIP.TabIndex = 6
        Me.lblIP.Text = "IP adresa:"
        '
        'rbTCPComm
        '
        Me.rbTCPComm.AutoSize = True
        Me.rbTCPComm.Location = New System.Drawing.Point(191, 6)
        Me.rbTCPComm.Name = "rbTCPComm"
        Me.rbTCPComm.Size = New System.Drawing.Size(107, 17)
        Me.rbTCPComm.TabIndex = 5
        Me.rbTCPComm.TabStop = True
        Me.rbTCPComm.Text = "TCP komunikace"
        Me.rbTCPComm.UseVisualStyleBackColor = True
        '
        'rbSerComm
        '
        Me.rbSerComm.AutoSize = True
        Me.rbSerComm.Location = New System.Drawing.Point(6, 6)
        Me.rbSerComm.Name = "rbSerComm"
        Me.rbSerComm.Size = New System.Drawing.Size(122, 17)
        Me.rbSerComm.TabIndex = 4
        Me.rbSerComm.TabStop = True
        Me.rbSerComm.Text = "Sériová komunikace"
        Me.rbSerComm.UseVisualStyleBackColor = True
        '
        'cbBitPerSec
        '
        Me.cbBitPerSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBitPerSec.FormattingEnabled = True
        Me.cbBitPerSec.Location = New System.Drawing.Point(9, 110)
        Me.cbBitPerSec.Name = "cbBitPerSec"
        Me.cbBitPerSec.Size = New System.Drawing.Size(121, 21)
        Me.cbBitPerSec.TabIndex = 3
        '
        'lblBitPerSec
        '
        Me.lblBitPerSec.AutoSize = True
        Me.lblBitPerSec.Location = New System.Drawing.Point(6, 94)
        Me.lblBitPerSec.Name = "lblBitPerSec"
        Me.lblBitPerSec.Size = New System.Drawing.Size(85, 13)
        Me.lblBitPerSec.TabIndex = 2
        Me.lblBitPerSec.Text = "Bity za sekundu:"
        '
        'cbCommPort
        '
        Me.cbCommPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCommPort.FormattingEnabled = True
        Me.cbCommPort.Location = New System.Drawing.Point(9, 56)
        Me.cbCommPort.Name = "cbCommPort"
        Me.cbCommPort.Size = New System.Drawing.Size(121, 21)
        Me.cbCommPort.TabIndex = 1
        '
        'lblComPort
        '
        Me.lblComPort.AutoSize = True
        Me.lblComPort.Location = New System.Drawing.Point(6, 40)
        Me.lblComPort.Name = "lblComPort"
        Me.lblComPort.Size = New System.Drawing.Size(94, 13)
        Me.lblComPort.TabIndex = 0
        Me.lblComPort.Text = "Komunikační port:"
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabGeneral)
        Me.TabMain.Controls.Add(Me.TabTarget)
        Me.TabMain.Controls.Add(Me.TabComm)
        Me.TabMain.Controls.Add(Me.TabSound)
        Me.TabMain.Controls.Add(Me.TabMode)
        Me.TabMain.Controls.Add(Me.TabTimeServer)
        Me.TabMain.Controls.Add(Me.TabSave)
        Me.TabMain.Location = New System.Drawing.Point(12, 12)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(420, 268)
        Me.TabMain.TabIndex = 1
        '
        'TabGeneral
        '
        Me.TabGeneral.Controls.Add(Me.chbShooterName)
        Me.TabGeneral.Controls.Add(Me.grpProgramPriority)
        Me.TabGeneral.Controls.Add(Me.cbLanguage)
        Me.TabGeneral.Controls.Add(Me.DlgOptionLang)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(412, 242)
        Me.TabGeneral.TabIndex = 3
        Me.TabGeneral.Text = "Obecné"
        Me.TabGeneral.UseVisualStyleBackColor = True
        '
        'grpProgramPriority
        '
        Me.grpProgramPriority.Controls.Add(Me.rbPrioIdle)
        Me.grpProgramPriority.Controls.Add(Me.rbPrioBelowNormal)
        Me.grpProgramPriority.Controls.Add(Me.rbPrioNormal)
        Me.grpProgramPriority.Controls.Add(Me.rbPrioAboveNormal)
        Me.grpProgramPriority.Controls.Add(Me.rbPrioHigh)
        Me.grpProgramPriority.Controls.Add(Me.rbPrioRealTime)
        Me.grpProgramPriority.Location = New System.Drawing.Point(9, 35)
        Me.grpProgramPriority.Name = "grpProgramPriority"
        Me.grpProgramPriority.Size = New System.Drawing.Size(169, 168)
        Me.grpProgramPriority.TabIndex = 10
        Me.grpProgramPriority.TabStop = False
        Me.grpProgramPriority.Text = "Priorita aplikace:"
        '
        'rbPrioIdle
        '
        Me.rbPrioIdle.AutoSize = True
        Me.rbPrioIdle.Location = New System.Drawing.Point(6, 134)
        Me.rbPrioIdle.Name = "rbPrioIdle"
        Me.rbPrioIdle.Size = New System.Drawing.Size(54, 17)
        Me.rbPrioIdle.TabIndex = 5
        Me.rbPrioIdle.TabStop = True
        Me.rbPrioIdle.Text = "Nízká"
        Me.rbPrioIdle.UseVisualStyleBackColor = True
        '
        'rbPrioBelowNormal
        '
        Me.rbPrioBelowNormal.AutoSize = True
        Me.rbPrioBelowNormal.Location = New System.Drawing.Point(6, 111)
        Me.rbPrioBelowNormal.Name = "rbPrioBelowNormal"
        Me.rbPrioBelowNormal.Size = New System.Drawing.Size(113, 17)
        Me.rbPrioBelowNormal.TabIndex = 4
        Me.rbPrioBelowNormal.TabStop = True
        Me.rbPrioBelowNormal.Text = "Nižší nez normální"
        Me.rbPrioBelowNormal.UseVisualStyleBackColor = True
        '
        'rbPrioNormal
        '
        Me.rbPrioNormal.AutoSize = True
        Me.rbPrioNormal.Location = New System.Drawing.Point(6, 88)
        Me.rbPrioNormal.Name = "rbPrioNormal"
        Me.rbPrioNormal.Size = New System.Drawing.Size(65, 17)
        Me.rbPrioNormal.TabIndex = 3
        Me.rbPrioNormal.TabStop = True
        Me.rbPrioNormal.Text = "Nomální"
        Me.rbPrioNormal.UseVisualStyleBackColor = True
        '
        'rbPrioAboveNormal
        '
        Me.rbPrioAboveNormal.AutoSize = True
        Me.rbPrioAboveNormal.Location = New System.Drawing.Point(6, 65)
        Me.rbPrioAboveNormal.Name = "rbPrioAboveNormal"
        Me.rbPrioAboveNormal.Size = New System.Drawing.Size(115, 17)
        Me.rbPrioAboveNormal.TabIndex = 2
        Me.rbPrioAboveNormal.TabStop = True
        Me.rbPrioAboveNormal.Text = "Vyšší než normální"
        Me.rbPrioAboveNormal.UseVisualStyleBackColor = True
        '
        'rbPrioHigh
        '
        Me.rbPrioHigh.AutoSize = True
        Me.rbPrioHigh.Location = New System.Drawing.Point(6, 42)
        Me.rbPrioHigh.Name = "rbPrioHigh"
        Me.rbPrioHigh.Size = New System.Drawing.Size(60, 17)
        Me.rbPrioHigh.TabIndex = 1
        Me.rbPrioHigh.TabStop = True
        Me.rbPrioHigh.Text = "Vysoká"
        Me.rbPrioHigh.UseVisualStyleBackColor = True
        '
        'rbPrioRealTime
        '
        Me.rbPrioRealTime.AutoSize = True
        Me.rbPrioRealTime.Location = New System.Drawing.Point(6, 19)
        Me.rbPrioRealTime.Name = "rbPrioRealTime"
        Me.rbPrioRealTime.Size = New System.Drawing.Size(78, 17)
        Me.rbPrioRealTime.TabIndex = 0
        Me.rbPrioRealTime.TabStop = True
        Me.rbPrioRealTime.Text = "Reálný čas"
        Me.rbPrioRealTime.UseVisualStyleBackColor = True
        '
        'cbLanguage
        '
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.FormattingEnabled = True
        Me.cbLanguage.Location = New System.Drawing.Point(70, 8)
        Me.cbLanguage.Name = "cbLanguage"
        Me.cbLanguage.Size = New System.Drawing.Size(108, 21)
        Me.cbLanguage.TabIndex = 9
        '
        'DlgOptionLang
        '
        Me.DlgOptionLang.AutoSize = True
        Me.DlgOptionLang.Location = New System.Drawing.Point(6, 12)
        Me.DlgOptionLang.Name = "DlgOptionLang"
        Me.DlgOptionLang.Size = New System.Drawing.Size(37, 13)
        Me.DlgOptionLang.TabIndex = 8
        Me.DlgOptionLang.Text = "Jazyk:"
        '
        'TabTarget
        '
        Me.TabTarget.CausesValidation = False
        Me.TabTarget.Controls.Add(Me.grpDefHitNohit)
        Me.TabTarget.Controls.Add(Me.grpPresnost)
        Me.TabTarget.Controls.Add(Me.lblStrYPX)
        Me.TabTarget.Controls.Add(Me.lblStrXPX)
        Me.TabTarget.Controls.Add(Me.lblMaxRozmerTercePX)
        Me.TabTarget.Controls.Add(Me.lblBulletmm)
        Me.TabTarget.Controls.Add(Me.grpLedTimeout)
        Me.TabTarget.Controls.Add(Me.txtMaxRozmerTerce)
        Me.TabTarget.Controls.Add(Me.lblMaxRozmerTerce)
        Me.TabTarget.Controls.Add(Me.chbPrehoSour)
        Me.TabTarget.Controls.Add(Me.txtPrumNaboje)
        Me.TabTarget.Controls.Add(Me.lblPrumStrely)
        Me.TabTarget.Controls.Add(Me.chbAktivacePrvnim)
        Me.TabTarget.Controls.Add(Me.cbTarget)
        Me.TabTarget.Controls.Add(Me.lblTarget)
        Me.TabTarget.Controls.Add(Me.chbPrehoSour90)
        Me.TabTarget.Controls.Add(Me.chbPomocneVypisySouradnice)
        Me.TabTarget.Controls.Add(Me.txtStredY)
        Me.TabTarget.Controls.Add(Me.lblStredY)
        Me.TabTarget.Controls.Add(Me.txtStredX)
        Me.TabTarget.Controls.Add(Me.lblStredX)
        Me.TabTarget.Location = New System.Drawing.Point(4, 22)
        Me.TabTarget.Name = "TabTarget"
        Me.TabTarget.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTarget.Size = New System.Drawing.Size(412, 242)
        Me.TabTarget.TabIndex = 2
        Me.TabTarget.Text = "Terč"
        Me.TabTarget.UseVisualStyleBackColor = True
        '
        'grpDefHitNohit
        '
        Me.grpDefHitNohit.Controls.Add(Me.lblHitIs2)
        Me.grpDefHitNohit.Controls.Add(Me.txtHitIs)
        Me.grpDefHitNohit.Controls.Add(Me.lblHitIs1)
        Me.grpDefHitNohit.Controls.Add(Me.chbZasahNezasahTerc)
        Me.grpDefHitNohit.Location = New System.Drawing.Point(232, 114)
        Me.grpDefHitNohit.Name = "grpDefHitNohit"
        Me.grpDefHitNohit.Size = New System.Drawing.Size(174, 64)
        Me.grpDefHitNohit.TabIndex = 25
        Me.grpDefHitNohit.TabStop = False
        Me.grpDefHitNohit.Text = "                                              "
        '
        'lblHitIs2
        '
        Me.lblHitIs2.AutoSize = True
        Me.lblHitIs2.Location = New System.Drawing.Point(129, 25)
        Me.lblHitIs2.Name = "lblHitIs2"
        Me.lblHitIs2.Size = New System.Drawing.Size(34, 13)
        Me.lblHitIs2.TabIndex = 15
        Me.lblHitIs2.Text = "bodů."
        '
        'txtHitIs
        '
        Me.txtHitIs.Location = New System.Drawing.Point(74, 21)
        Me.txtHitIs.Name = "txtHitIs"
        Me.txtHitIs.Size = New System.Drawing.Size(47, 20)
        Me.txtHitIs.TabIndex = 14
        '
        'lblHitIs1
        '
        Me.lblHitIs1.AutoSize = True
        Me.lblHitIs1.Location = New System.Drawing.Point(6, 25)
        Me.lblHitIs1.Name = "lblHitIs1"
        Me.lblHitIs1.Size = New System.Drawing.Size(48, 13)
        Me.lblHitIs1.TabIndex = 13
        Me.lblHitIs1.Text = "Zásah je"
        '
        'chbZasahNezasahTerc
        '
        Me.chbZasahNezasahTerc.AutoSize = True
        Me.chbZasahNezasahTerc.Location = New System.Drawing.Point(9, -1)
        Me.chbZasahNezasahTerc.Name = "chbZasahNezasahTerc"
        Me.chbZasahNezasahTerc.Size = New System.Drawing.Size(144, 17)
        Me.chbZasahNezasahTerc.TabIndex = 12
        Me.chbZasahNezasahTerc.Text = "Zásah/nezasáh určí terč"
        Me.chbZasahNezasahTerc.UseVisualStyleBackColor = True
        '
        'grpPresnost
        '
        Me.grpPresnost.Controls.Add(Me.lblDvojtecka)
        Me.grpPresnost.Controls.Add(Me.lblPresnost)
        Me.grpPresnost.Controls.Add(Me.txtPresnostPX)
        Me.grpPresnost.Controls.Add(Me.txtPresnostMM)
        Me.grpPresnost.Location = New System.Drawing.Point(232, 33)
        Me.grpPresnost.Name = "grpPresnost"
        Me.grpPresnost.Size = New System.Drawing.Size(174, 75)
        Me.grpPresnost.TabIndex = 24
        Me.grpPresnost.TabStop = False
        Me.grpPresnost.Text = "Přesnost terče"
        '
        'lblDvojtecka
        '
        Me.lblDvojtecka.AutoSize = True
        Me.lblDvojtecka.Location = New System.Drawing.Point(82, 42)
        Me.lblDvojtecka.Name = "lblDvojtecka"
        Me.lblDvojtecka.Size = New System.Drawing.Size(10, 13)
        Me.lblDvojtecka.TabIndex = 23
        Me.lblDvojtecka.Text = ":"
        '
        'lblPresnost
        '
        Me.lblPresnost.AutoSize = True
        Me.lblPresnost.Location = New System.Drawing.Point(6, 23)
        Me.lblPresnost.Name = "lblPresnost"
        Me.lblPresnost.Size = New System.Drawing.Size(157, 13)
        Me.lblPresnost.TabIndex = 21
        Me.lblPresnost.Text = "      (mm)            :            (px)      "
        '
        'txtPresnostPX
        '
        Me.txtPresnostPX.Location = New System.Drawing.Point(101, 39)
        Me.txtPresnostPX.Name = "txtPresnostPX"
        Me.txtPresnostPX.Size = New System.Drawing.Size(67, 20)
        Me.txtPresnostPX.TabIndex = 1
        Me.txtPresnostPX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPresnostMM
        '
        Me.txtPresnostMM.Location = New System.Drawing.Point(6, 39)
        Me.txtPresnostMM.Name = "txtPresnostMM"
        Me.txtPresnostMM.Size = New System.Drawing.Size(67, 20)
        Me.txtPresnostMM.TabIndex = 0
        Me.txtPresnostMM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStrYPX
        '
        Me.lblStrYPX.AutoSize = True
        Me.lblStrYPX.Location = New System.Drawing.Point(190, 91)
        Me.lblStrYPX.Name = "lblStrYPX"
        Me.lblStrYPX.Size = New System.Drawing.Size(24, 13)
        Me.lblStrYPX.TabIndex = 23
        Me.lblStrYPX.Text = "(px)"
        '
        'lblStrXPX
        '
        Me.lblStrXPX.AutoSize = True
        Me.lblStrXPX.Location = New System.Drawing.Point(190, 62)
        Me.lblStrXPX.Name = "lblStrXPX"
        Me.lblStrXPX.Size = New System.Drawing.Size(24, 13)
        Me.lblStrXPX.TabIndex = 22
        Me.lblStrXPX.Text = "(px)"
        '
        'lblMaxRozmerTercePX
        '
        Me.lblMaxRozmerTercePX.AutoSize = True
        Me.lblMaxRozmerTercePX.Location = New System.Drawing.Point(190, 36)
        Me.lblMaxRozmerTercePX.Name = "lblMaxRozmerTercePX"
        Me.lblMaxRozmerTercePX.Size = New System.Drawing.Size(24, 13)
        Me.lblMaxRozmerTercePX.TabIndex = 21
        Me.lblMaxRozmerTercePX.Text = "(px)"
        '
        'lblBulletmm
        '
        Me.lblBulletmm.AutoSize = True
        Me.lblBulletmm.Location = New System.Drawing.Point(377, 9)
        Me.lblBulletmm.Name = "lblBulletmm"
        Me.lblBulletmm.Size = New System.Drawing.Size(29, 13)
        Me.lblBulletmm.TabIndex = 20
        Me.lblBulletmm.Text = "(mm)"
        '
        'grpLedTimeout
        '
        Me.grpLedTimeout.Controls.Add(Me.chbLED5)
        Me.grpLedTimeout.Controls.Add(Me.chbLED4)
        Me.grpLedTimeout.Controls.Add(Me.chbLED3)
        Me.grpLedTimeout.Controls.Add(Me.chbLED2)
        Me.grpLedTimeout.Controls.Add(Me.chbLED1)
        Me.grpLedTimeout.Location = New System.Drawing.Point(232, 184)
        Me.grpLedTimeout.Name = "grpLedTimeout"
        Me.grpLedTimeout.Size = New System.Drawing.Size(174, 52)
        Me.grpLedTimeout.TabIndex = 18
        Me.grpLedTimeout.TabStop = False
        Me.grpLedTimeout.Text = "Konec intervalu bliká LED"
        '
        'chbLED5
        '
        Me.chbLED5.AutoSize = True
        Me.chbLED5.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chbLED5.Location = New System.Drawing.Point(146, 19)
        Me.chbLED5.Name = "chbLED5"
        Me.chbLED5.Size = New System.Drawing.Size(17, 31)
        Me.chbLED5.TabIndex = 4
        Me.chbLED5.Text = "5"
        Me.chbLED5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chbLED5.UseVisualStyleBackColor = True
        '
        'chbLED4
        '
        Me.chbLED4.AutoSize = True
        Me.chbLED4.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chbLED4.Location = New System.Drawing.Point(111, 19)
        Me.chbLED4.Name = "chbLED4"
        Me.chbLED4.Size = New System.Drawing.Size(17, 31)
        Me.chbLED4.TabIndex = 3
        Me.chbLED4.Text = "4"
        Me.chbLED4.UseVisualStyleBackColor = True
        '
        'chbLED3
        '
        Me.chbLED3.AutoSize = True
        Me.chbLED3.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chbLED3.Location = New System.Drawing.Point(76, 19)
        Me.chbLED3.Name = "chbLED3"
        Me.chbLED3.Size = New System.Drawing.Size(17, 31)
        Me.chbLED3.TabIndex = 2
        Me.chbLED3.Text = "3"
        Me.chbLED3.UseVisualStyleBackColor = True
        '
        'chbLED2
        '
        Me.chbLED2.AutoSize = True
        Me.chbLED2.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chbLED2.Location = New System.Drawing.Point(41, 19)
        Me.chbLED2.Name = "chbLED2"
        Me.chbLED2.Size = New System.Drawing.Size(17, 31)
        Me.chbLED2.TabIndex = 1
        Me.chbLED2.Text = "2"
        Me.chbLED2.UseVisualStyleBackColor = True
        '
        'chbLED1
        '
        Me.chbLED1.AutoSize = True
        Me.chbLED1.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chbLED1.Location = New System.Drawing.Point(6, 19)
        Me.chbLED1.Name = "chbLED1"
        Me.chbLED1.Size = New System.Drawing.Size(17, 31)
        Me.chbLED1.TabIndex = 0
        Me.chbLED1.Text = "1"
        Me.chbLED1.UseVisualStyleBackColor = True
        '
        'txtMaxRozmerTerce
        '
        Me.txtMaxRozmerTerce.Location = New System.Drawing.Point(106, 33)
        Me.txtMaxRozmerTerce.Name = "txtMaxRozmerTerce"
        Me.txtMaxRozmerTerce.Size = New System.Drawing.Size(78, 20)
        Me.txtMaxRozmerTerce.TabIndex = 17
        '
        'lblMaxRozmerTerce
        '
        Me.lblMaxRozmerTerce.AutoSize = True
        Me.lblMaxRozmerTerce.Location = New System.Drawing.Point(6, 36)
        Me.lblMaxRozmerTerce.Name = "lblMaxRozmerTerce"
        Me.lblMaxRozmerTerce.Size = New System.Drawing.Size(94, 13)
        Me.lblMaxRozmerTerce.TabIndex = 16
        Me.lblMaxRozmerTerce.Text = "Max. rozměr terče:"
        '
        'chbPrehoSour
        '
        Me.chbPrehoSour.AutoSize = True
        Me.chbPrehoSour.Location = New System.Drawing.Point(9, 137)
        Me.chbPrehoSour.Name = "chbPrehoSour"
        Me.chbPrehoSour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chbPrehoSour.Size = New System.Drawing.Size(151, 17)
        Me.chbPrehoSour.TabIndex = 11
        Me.chbPrehoSour.Text = "Otočit souřadnice o 180 st"
        Me.chbPrehoSour.UseVisualStyleBackColor = True
        '
        'txtPrumNaboje
        '
        Me.txtPrumNaboje.Location = New System.Drawing.Point(306, 6)
        Me.txtPrumNaboje.Name = "txtPrumNaboje"
        Me.txtPrumNaboje.Size = New System.Drawing.Size(65, 20)
        Me.txtPrumNaboje.TabIndex = 10
        '
        'lblPrumStrely
        '
        Me.lblPrumStrely.AutoSize = True
        Me.lblPrumStrely.Location = New System.Drawing.Point(229, 9)
        Me.lblPrumStrely.Name = "lblPrumStrely"
        Me.lblPrumStrely.Size = New System.Drawing.Size(71, 13)
        Me.lblPrumStrely.TabIndex = 9
        Me.lblPrumStrely.Text = "Průměr střely:"
        '
        'chbAktivacePrvnim
        '
        Me.chbAktivacePrvnim.AutoSize = True
        Me.chbAktivacePrvnim.Location = New System.Drawing.Point(9, 194)
        Me.chbAktivacePrvnim.Name = "chbAktivacePrvnim"
        Me.chbAktivacePrvnim.Size = New System.Drawing.Size(149, 17)
        Me.chbAktivacePrvnim.TabIndex = 8
        Me.chbAktivacePrvnim.Text = "Aktivace prvním zásahem"
        Me.chbAktivacePrvnim.UseVisualStyleBackColor = True
        '
        'cbTarget
        '
        Me.cbTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTarget.FormattingEnabled = True
        Me.cbTarget.Location = New System.Drawing.Point(106, 6)
        Me.cbTarget.Name = "cbTarget"
        Me.cbTarget.Size = New System.Drawing.Size(108, 21)
        Me.cbTarget.TabIndex = 7
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(6, 9)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(32, 13)
        Me.lblTarget.TabIndex = 6
        Me.lblTarget.Text = "Terč:"
        '
        'chbPrehoSour90
        '
        Me.chbPrehoSour90.AutoSize = True
        Me.chbPrehoSour90.Location = New System.Drawing.Point(9, 114)
        Me.chbPrehoSour90.Name = "chbPrehoSour90"
        Me.chbPrehoSour90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chbPrehoSour90.Size = New System.Drawing.Size(145, 17)
        Me.chbPrehoSour90.TabIndex = 5
        Me.chbPrehoSour90.Text = "Otočit souřadnice o 90 st"
        Me.chbPrehoSour90.UseVisualStyleBackColor = True
        '
        'chbPomocneVypisySouradnice
        '
        Me.chbPomocneVypisySouradnice.AutoSize = True
        Me.chbPomocneVypisySouradnice.Location = New System.Drawing.Point(9, 171)
        Me.chbPomocneVypisySouradnice.Name = "chbPomocneVypisySouradnice"
        Me.chbPomocneVypisySouradnice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chbPomocneVypisySouradnice.Size = New System.Drawing.Size(157, 17)
        Me.chbPomocneVypisySouradnice.TabIndex = 4
        Me.chbPomocneVypisySouradnice.Text = "Zobrazit souřadnice zásahu"
        Me.chbPomocneVypisySouradnice.UseVisualStyleBackColor = True
        '
        'txtStredY
        '
        Me.txtStredY.Location = New System.Drawing.Point(106, 88)
        Me.txtStredY.Name = "txtStredY"
        Me.txtStredY.Size = New System.Drawing.Size(78, 20)
        Me.txtStredY.TabIndex = 3
        '
        'lblStredY
        '
        Me.lblStredY.AutoSize = True
        Me.lblStredY.Location = New System.Drawing.Point(6, 91)
        Me.lblStredY.Name = "lblStredY"
        Me.lblStredY.Size = New System.Drawing.Size(46, 13)
        Me.lblStredY.TabIndex = 2
        Me.lblStredY.Text = "Střed Y:"
        '
        'txtStredX
        '
        Me.txtStredX.Location = New System.Drawing.Point(106, 59)
        Me.txtStredX.Name = "txtStredX"
        Me.txtStredX.Size = New System.Drawing.Size(78, 20)
        Me.txtStredX.TabIndex = 1
        '
        'lblStredX
        '
        Me.lblStredX.AutoSize = True
        Me.lblStredX.Location = New System.Drawing.Point(6, 62)
        Me.lblStredX.Name = "lblStredX"
        Me.lblStredX.Size = New System.Drawing.Size(46, 13)
        Me.lblStredX.TabIndex = 0
        Me.lblStredX.Text = "Střed X:"
        '
        'TabSound
        '
        Me.TabSound.Controls.Add(Me.rbVypnutyZvuk)
        Me.TabSound.Controls.Add(Me.rbZapnutyZvuk)
        Me.TabSound.Controls.Add(Me.cbZasahPachatele)
        Me.TabSound.Controls.Add(Me.lblZasahZvuk)
        Me.TabSound.Controls.Add(Me.btnZasahZvuk)
        Me.TabSound.Location = New System.Drawing.Point(4, 22)
        Me.TabSound.Name = "TabSound"
        Me.TabSound.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSound.Size = New System.Drawing.Size(412, 242)
        Me.TabSound.TabIndex = 1
        Me.TabSound.Text = "Zvuk"
        Me.TabSound.UseVisualStyleBackColor = True
        '
        'rbVypnutyZvuk
        '
        Me.rbVypnutyZvuk.AutoSize = True
        Me.rbVypnutyZvuk.Location = New System.Drawing.Point(101, 90)
        Me.rbVypnutyZvuk.Name = "rbVypnutyZvuk"
        Me.rbVypnutyZvuk.Size = New System.Drawing.Size(89, 17)
        Me.rbVypnutyZvuk.TabIndex = 23
        Me.rbVypnutyZvuk.TabStop = True
        Me.rbVypnutyZvuk.Text = "Vypnutý zvuk"
        Me.rbVypnutyZvuk.UseVisualStyleBackColor = True
        '
        'rbZapnutyZvuk
        '
        Me.rbZapnutyZvuk.AutoSize = True
        Me.rbZapnutyZvuk.Location = New System.Drawing.Point(101, 67)
        Me.rbZapnutyZvuk.Name = "rbZapnutyZvuk"
        Me.rbZapnutyZvuk.Size = New System.Drawing.Size(90, 17)
        Me.rbZapnutyZvuk.TabIndex = 22
        Me.rbZapnutyZvuk.TabStop = True
        Me.rbZapnutyZvuk.Text = "Zapnutý zvuk"
        Me.rbZapnutyZvuk.UseVisualStyleBackColor = True
        '
        'cbZasahPachatele
        '
        Me.cbZasahPachatele.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbZasahPachatele.FormattingEnabled = True
        Me.cbZasahPachatele.Location = New System.Drawing.Point(101, 29)
        Me.cbZasahPachatele.Name = "cbZasahPachatele"
        Me.cbZasahPachatele.Size = New System.Drawing.Size(196, 21)
        Me.cbZasahPachatele.TabIndex = 21
        '
        'lblZasahZvuk
        '
        Me.lblZasahZvuk.AutoSize = True
        Me.lblZasahZvuk.Location = New System.Drawing.Point(6, 32)
        Me.lblZasahZvuk.Name = "lblZasahZvuk"
        Me.lblZasahZvuk.Size = New System.Drawing.Size(40, 13)
        Me.lblZasahZvuk.TabIndex = 19
        Me.lblZasahZvuk.Text = "Zásah:"
        '
        'btnZasahZvuk
        '
        Me.btnZasahZvuk.Image = My.Resources.Resources.sound_test
        Me.btnZasahZvuk.Location = New System.Drawing.Point(303, 29)
        Me.btnZasahZvuk.Name = "btnZasahZvuk"
        Me.btnZasahZvuk.Size = New System.Drawing.Size(56, 23)
        Me.btnZasahZvuk.TabIndex = 20
        Me.btnZasahZvuk.Text = "Test"
        Me.btnZasahZvuk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnZasahZvuk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnZasahZvuk.UseVisualStyleBackColor = True
        '
        'TabMode
        '
        Me.TabMode.Controls.Add(Me.lblMinTimeMsec)
        Me.TabMode.Controls.Add(Me.txtMinTime)
        Me.TabMode.Controls.Add(Me.lblMinTime)
        Me.TabMode.Controls.Add(Me.grpCasy)
        Me.TabMode.Controls.Add(Me.rbModeZavod)
        Me.TabMode.Controls.Add(Me.rbModeTrenink)
        Me.TabMode.Location = New System.Drawing.Point(4, 22)
        Me.TabMode.Name = "TabMode"
        Me.TabMode.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMode.Size = New System.Drawing.Size(412, 242)
        Me.TabMode.TabIndex = 4
        Me.TabMode.Text = "Mód"
        Me.TabMode.UseVisualStyleBackColor = True
        '
        'lblMinTimeMsec
        '
        Me.lblMinTimeMsec.AutoSize = True
        Me.lblMinTimeMsec.Location = New System.Drawing.Point(201, 158)
        Me.lblMinTimeMsec.Name = "lblMinTimeMsec"
        Me.lblMinTimeMsec.Size = New System.Drawing.Size(38, 13)
        Me.lblMinTimeMsec.TabIndex = 5
        Me.lblMinTimeMsec.Text = "(msek)"
        '
        'txtMinTime
        '
        Me.txtMinTime.Location = New System.Drawing.Point(147, 155)
        Me.txtMinTime.Name = "txtMinTime"
        Me.txtMinTime.Size = New System.Drawing.Size(48, 20)
        Me.txtMinTime.TabIndex = 4
        '
        'lblMinTime
        '
        Me.lblMinTime.AutoSize = True
        Me.lblMinTime.Location = New System.Drawing.Point(6, 158)
        Me.lblMinTime.Name = "lblMinTime"
        Me.lblMinTime.Size = New System.Drawing.Size(135, 13)
        Me.lblMinTime.TabIndex = 3
        Me.lblMinTime.Text = "Minimální čas mezi zásahy:"
        '
        'grpCasy
        '
        Me.grpCasy.Controls.Add(Me.lblTime2)
        Me.grpCasy.Controls.Add(Me.lblTime1)
        Me.grpCasy.Controls.Add(Me.txtTime2)
        Me.grpCasy.Controls.Add(Me.rbTime2)
        Me.grpCasy.Controls.Add(Me.txtTime1)
        Me.grpCasy.Controls.Add(Me.rbTime1)
        Me.grpCasy.Location = New System.Drawing.Point(6, 66)
        Me.grpCasy.Name = "grpCasy"
        Me.grpCasy.Size = New System.Drawing.Size(200, 75)
        Me.grpCasy.TabIndex = 2
        Me.grpCasy.TabStop = False
        Me.grpCasy.Text = "Časy"
        '
        'lblTime2
        '
        Me.lblTime2.AutoSize = True
        Me.lblTime2.Location = New System.Drawing.Point(164, 47)
        Me.lblTime2.Name = "lblTime2"
        Me.lblTime2.Size = New System.Drawing.Size(30, 13)
        Me.lblTime2.TabIndex = 5
        Me.lblTime2.Text = "(sek)"
        '
        'lblTime1
        '
        Me.lblTime1.AutoSize = True
        Me.lblTime1.Location = New System.Drawing.Point(164, 21)
        Me.lblTime1.Name = "lblTime1"
        Me.lblTime1.Size = New System.Drawing.Size(30, 13)
        Me.lblTime1.TabIndex = 4
        Me.lblTime1.Text = "(sek)"
        '
        'txtTime2
        '
        Me.txtTime2.Location = New System.Drawing.Point(94, 42)
        Me.txtTime2.Name = "txtTime2"
        Me.txtTime2.Size = New System.Drawing.Size(48, 20)
        Me.txtTime2.TabIndex = 3
        '
        'rbTime2
        '
        Me.rbTime2.AutoSize = True
        Me.rbTime2.Location = New System.Drawing.Point(6, 45)
        Me.rbTime2.Name = "rbTime2"
        Me.rbTime2.Size = New System.Drawing.Size(73, 17)
        Me.rbTime2.TabIndex = 2
        Me.rbTime2.TabStop = True
        Me.rbTime2.Text = "Druhý čas"
        Me.rbTime2.UseVisualStyleBackColor = True
        '
        'txtTime1
        '
        Me.txtTime1.Location = New System.Drawing.Point(94, 18)
        Me.txtTime1.Name = "txtTime1"
        Me.txtTime1.Size = New System.Drawing.Size(48, 20)
        Me.txtTime1.TabIndex = 1
        '
        'rbTime1
        '
        Me.rbTime1.AutoSize = True
        Me.rbTime1.Location = New System.Drawing.Point(6, 19)
        Me.rbTime1.Name = "rbTime1"
        Me.rbTime1.Size = New System.Drawing.Size(71, 17)
        Me.rbTime1.TabIndex = 0
        Me.rbTime1.TabStop = True
        Me.rbTime1.Text = "První čas"
        Me.rbTime1.UseVisualStyleBackColor = True
        '
        'rbModeZavod
        '
        Me.rbModeZavod.AutoSize = True
        Me.rbModeZavod.Location = New System.Drawing.Point(6, 43)
        Me.rbModeZavod.Name = "rbModeZavod"
        Me.rbModeZavod.Size = New System.Drawing.Size(66, 17)
        Me.rbModeZavod.TabIndex = 1
        Me.rbModeZavod.Text = "Závodní"
        Me.rbModeZavod.UseVisualStyleBackColor = True
        '
        'rbModeTrenink
        '
        Me.rbModeTrenink.AutoSize = True
        Me.rbModeTrenink.Checked = True
        Me.rbModeTrenink.Location = New System.Drawing.Point(6, 20)
        Me.rbModeTrenink.Name = "rbModeTrenink"
        Me.rbModeTrenink.Size = New System.Drawing.Size(78, 17)
        Me.rbModeTrenink.TabIndex = 0
        Me.rbModeTrenink.TabStop = True
        Me.rbModeTrenink.Text = "Tréninkový"
        Me.rbModeTrenink.UseVisualStyleBackColor = True
        '
        'TabTimeServer
        '
        Me.TabTimeServer.Controls.Add(Me.lblTimeServerMin)
        Me.TabTimeServer.Controls.Add(Me.numTimeServerRef)
        Me.TabTimeServer.Controls.Add(Me.lblTimeServerRef)
        Me.TabTimeServer.Controls.Add(Me.txtTimeServerPort2)
        Me.TabTimeServer.Controls.Add(Me.lblTimeServerPort2)
        Me.TabTimeServer.Controls.Add(Me.txtIPTimeServer)
        Me.TabTimeServer.Controls.Add(Me.lblIPTimeServer)
        Me.TabTimeServer.Controls.Add(Me.txtTimeServerPort)
        Me.TabTimeServer.Controls.Add(Me.lblTimeServerPort)
        Me.TabTimeServer.Controls.Add(Me.chbPCneniServer)
        Me.TabTimeServer.Controls.Add(Me.chbPCjeServer)
        Me.TabTimeServer.Location = New System.Drawing.Point(4, 22)
        Me.TabTimeServer.Name = "TabTimeServer"
        Me.TabTimeServer.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTimeServer.Size = New System.Drawing.Size(412, 242)
        Me.TabTimeServer.TabIndex = 5
        Me.TabTimeServer.Text = "Časový server"
        Me.TabTimeServer.UseVisualStyleBackColor = True
        '
        'lblTimeServerMin
        '
        Me.lblTimeServerMin.AutoSize = True
        Me.lblTimeServerMin.Location = New System.Drawing.Point(219, 132)
        Me.lblTimeServerMin.Name = "lblTimeServerMin"
        Me.lblTimeServerMin.Size = New System.Drawing.Size(26, 13)
        Me.lblTimeServerMin.TabIndex = 10
        Me.lblTimeServerMin.Text = "min."
        '
        'numTimeServerRef
        '
        Me.numTimeServerRef.Location = New System.Drawing.Point(169, 130)
        Me.numTimeServerRef.Maximum = New Decimal(New Integer() {480, 0, 0, 0})
        Me.numTimeServerRef.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTimeServerRef.Name = "numTimeServerRef"
        Me.numTimeServerRef.Size = New System.Drawing.Size(44, 20)
        Me.numTimeServerRef.TabIndex = 9
        Me.numTimeServerRef.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'lblTimeServerRef
        '
        Me.lblTimeServerRef.AutoSize = True
        Me.lblTimeServerRef.Location = New System.Drawing.Point(20, 132)
        Me.lblTimeServerRef.Name = "lblTimeServerRef"
        Me.lblTimeServerRef.Size = New System.Drawing.Size(103, 13)
        Me.lblTimeServerRef.TabIndex = 8
        Me.lblTimeServerRef.Text = "Aktualizovat čas po:"
        '
        'txtTimeServerPort2
        '
        Me.txtTimeServerPort2.Location = New System.Drawing.Point(169, 104)
        Me.txtTimeServerPort2.Name = "txtTimeServerPort2"
        Me.txtTimeServerPort2.Size = New System.Drawing.Size(51, 20)
        Me.txtTimeServerPort2.TabIndex = 7
        '
        'lblTimeServerPort2
        '
        Me.lblTimeServerPort2.AutoSize = True
        Me.lblTimeServerPort2.Location = New System.Drawing.Point(20, 107)
        Me.lblTimeServerPort2.Name = "lblTimeServerPort2"
        Me.lblTimeServerPort2.Size = New System.Drawing.Size(117, 13)
        Me.lblTimeServerPort2.TabIndex = 6
        Me.lblTimeServerPort2.Text = "Port časového serveru:"
        '
        'txtIPTimeServer
        '
        Me.txtIPTimeServer.Location = New System.Drawing.Point(169, 78)
        Me.txtIPTimeServer.Name = "txtIPTimeServer"
        Me.txtIPTimeServer.Size = New System.Drawing.Size(100, 20)
        Me.txtIPTimeServer.TabIndex = 5
        '
        'lblIPTimeServer
        '
        Me.lblIPTimeServer.AutoSize = True
        Me.lblIPTimeServer.Location = New System.Drawing.Point(20, 81)
        Me.lblIPTimeServer.Name = "lblIPTimeServer"
        Me.lblIPTimeServer.Size = New System.Drawing.Size(143, 13)
        Me.lblIPTimeServer.TabIndex = 4
        Me.lblIPTimeServer.Text = "IP adresa časového serveru:"
        '
        'txtTimeServerPort
        '
        Me.txtTimeServerPort.Location = New System.Drawing.Point(169, 29)
        Me.txtTimeServerPort.Name = "txtTimeServerPort"
        Me.txtTimeServerPort.Size = New System.Drawing.Size(51, 20)
        Me.txtTimeServerPort.TabIndex = 3
        '
        'lblTimeServerPort
        '
        Me.lblTimeServerPort.AutoSize = True
        Me.lblTimeServerPort.Location = New System.Drawing.Point(20, 32)
        Me.lblTimeServerPort.Name = "lblTimeServerPort"
        Me.lblTimeServerPort.Size = New System.Drawing.Size(117, 13)
        Me.lblTimeServerPort.TabIndex = 2
        Me.lblTimeServerPort.Text = "Port časového serveru:"
        '
        'chbPCneniServer
        '
        Me.chbPCneniServer.AutoSize = True
        Me.chbPCneniServer.Location = New System.Drawing.Point(6, 55)
        Me.chbPCneniServer.Name = "chbPCneniServer"
        Me.chbPCneniServer.Size = New System.Drawing.Size(188, 17)
        Me.chbPCneniServer.TabIndex = 1
        Me.chbPCneniServer.Text = "Tento počítač není časový server"
        Me.chbPCneniServer.UseVisualStyleBackColor = True
        '
        'chbPCjeServer
        '
        Me.chbPCjeServer.AutoSize = True
        Me.chbPCjeServer.Location = New System.Drawing.Point(6, 6)
        Me.chbPCjeServer.Name = "chbPCjeServer"
        Me.chbPCjeServer.Size = New System.Drawing.Size(174, 17)
        Me.chbPCjeServer.TabIndex = 0
        Me.chbPCjeServer.Text = "Tento počítač je časový server"
        Me.chbPCjeServer.UseVisualStyleBackColor = True
        '
        'TabSave
        '
        Me.TabSave.Controls.Add(Me.cbUkladat)
        Me.TabSave.Controls.Add(Me.grpUkladaniTXT)
        Me.TabSave.Controls.Add(Me.chbZeptatNaUlozeni)
        Me.TabSave.Controls.Add(Me.lblHowSave)
        Me.TabSave.Controls.Add(Me.grpUkladaniMDB)
        Me.TabSave.Location = New System.Drawing.Point(4, 22)
        Me.TabSave.Name = "TabSave"
        Me.TabSave.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSave.Size = New System.Drawing.Size(412, 242)
        Me.TabSave.TabIndex = 6
        Me.TabSave.Text = "Ukládání"
        Me.TabSave.UseVisualStyleBackColor = True
        '
        'cbUkladat
        '
        Me.cbUkladat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUkladat.FormattingEnabled = True
        Me.cbUkladat.Location = New System.Drawing.Point(6, 19)
        Me.cbUkladat.Name = "cbUkladat"
        Me.cbUkladat.Size = New System.Drawing.Size(143, 21)
        Me.cbUkladat.TabIndex = 16
        '
        'grpUkladaniTXT
        '
        Me.grpUkladaniTXT.Controls.Add(Me.btnSelTXTSaveFolder)
        Me.grpUkladaniTXT.Controls.Add(Me.txtTXTSaveFolder)
        Me.grpUkladaniTXT.Controls.Add(Me.lblTXTFoler)
        Me.grpUkladaniTXT.Location = New System.Drawing.Point(6, 56)
        Me.grpUkladaniTXT.Name = "grpUkladaniTXT"
        Me.grpUkladaniTXT.Size = New System.Drawing.Size(397, 100)
        Me.grpUkladaniTXT.TabIndex = 15
        Me.grpUkladaniTXT.TabStop = False
        Me.grpUkladaniTXT.Text = "Ukládání dat TXT databáze"
        '
        'btnSelTXTSaveFolder
        '
        Me.btnSelTXTSaveFolder.Location = New System.Drawing.Point(365, 29)
        Me.btnSelTXTSaveFolder.Name = "btnSelTXTSaveFolder"
        Me.btnSelTXTSaveFolder.Size = New System.Drawing.Size(26, 23)
        Me.btnSelTXTSaveFolder.TabIndex = 7
        Me.btnSelTXTSaveFolder.Text = "..."
        Me.btnSelTXTSaveFolder.UseVisualStyleBackColor = True
        '
        'txtTXTSaveFolder
        '
        Me.txtTXTSaveFolder.Location = New System.Drawing.Point(6, 32)
        Me.txtTXTSaveFolder.Name = "txtTXTSaveFolder"
        Me.txtTXTSaveFolder.Size = New System.Drawing.Size(342, 20)
        Me.txtTXTSaveFolder.TabIndex = 6
        '
        'lblTXTFoler
        '
        Me.lblTXTFoler.AutoSize = True
        Me.lblTXTFoler.Location = New System.Drawing.Point(6, 16)
        Me.lblTXTFoler.Name = "lblTXTFoler"
        Me.lblTXTFoler.Size = New System.Drawing.Size(56, 13)
        Me.lblTXTFoler.TabIndex = 5
        Me.lblTXTFoler.Text = "Databáze:"
        '
        'chbZeptatNaUlozeni
        '
        Me.chbZeptatNaUlozeni.AutoSize = True
        Me.chbZeptatNaUlozeni.Location = New System.Drawing.Point(241, 6)
        Me.chbZeptatNaUlozeni.Name = "chbZeptatNaUlozeni"
        Me.chbZeptatNaUlozeni.Size = New System.Drawing.Size(124, 17)
        Me.chbZeptatNaUlozeni.TabIndex = 12
        Me.chbZeptatNaUlozeni.Text = "Zeptat se na uložení"
        Me.chbZeptatNaUlozeni.UseVisualStyleBackColor = True
        '
        'lblHowSave
        '
        Me.lblHowSave.AutoSize = True
        Me.lblHowSave.Location = New System.Drawing.Point(6, 3)
        Me.lblHowSave.Name = "lblHowSave"
        Me.lblHowSave.Size = New System.Drawing.Size(174, 13)
        Me.lblHowSave.TabIndex = 13
        Me.lblHowSave.Text = "Vyberte jak se mají zásahy ukládat:"
        '
        'grpUkladaniMDB
        '
        Me.grpUkladaniMDB.Controls.Add(Me.txtMDBHeslo)
        Me.grpUkladaniMDB.Controls.Add(Me.lblMDBHeslo)
        Me.grpUkladaniMDB.Controls.Add(Me.txtMDBJmeno)
        Me.grpUkladaniMDB.Controls.Add(Me.lblMDBJmeno)
        Me.grpUkladaniMDB.Controls.Add(Me.btnSelMDWSaveFolder)
        Me.grpUkladaniMDB.Controls.Add(Me.txtMDWSaveFolder)
        Me.grpUkladaniMDB.Controls.Add(Me.lblMDWFoler)
        Me.grpUkladaniMDB.Controls.Add(Me.btnSelMDBSaveFolder)
        Me.grpUkladaniMDB.Controls.Add(Me.txtMDBSaveFolder)
        Me.grpUkladaniMDB.Controls.Add(Me.lblMDBFoler)
        Me.grpUkladaniMDB.Location = New System.Drawing.Point(6, 56)
        Me.grpUkladaniMDB.Name = "grpUkladaniMDB"
        Me.grpUkladaniMDB.Size = New System.Drawing.Size(397, 140)
        Me.grpUkladaniMDB.TabIndex = 11
        Me.grpUkladaniMDB.TabStop = False
        Me.grpUkladaniMDB.Text = "Ukládání dat MDB databáze"
        '
        'txtMDBHeslo
        '
        Me.txtMDBHeslo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtMDBHeslo.Location = New System.Drawing.Point(112, 110)
        Me.txtMDBHeslo.Name = "txtMDBHeslo"
        Me.txtMDBHeslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtMDBHeslo.Size = New System.Drawing.Size(100, 20)
        Me.txtMDBHeslo.TabIndex = 11
        '
        'lblMDBHeslo
        '
        Me.lblMDBHeslo.AutoSize = True
        Me.lblMDBHeslo.Location = New System.Drawing.Point(112, 94)
        Me.lblMDBHeslo.Name = "lblMDBHeslo"
        Me.lblMDBHeslo.Size = New System.Drawing.Size(37, 13)
        Me.lblMDBHeslo.TabIndex = 10
        Me.lblMDBHeslo.Text = "Heslo:"
        '
        'txtMDBJmeno
        '
        Me.txtMDBJmeno.Location = New System.Drawing.Point(6, 110)
        Me.txtMDBJmeno.Name = "txtMDBJmeno"
        Me.txtMDBJmeno.Size = New System.Drawing.Size(100, 20)
        Me.txtMDBJmeno.TabIndex = 9
        '
        'lblMDBJmeno
        '
        Me.lblMDBJmeno.AutoSize = True
        Me.lblMDBJmeno.Location = New System.Drawing.Point(6, 94)
        Me.lblMDBJmeno.Name = "lblMDBJmeno"
        Me.lblMDBJmeno.Size = New System.Drawing.Size(41, 13)
        Me.lblMDBJmeno.TabIndex = 8
        Me.lblMDBJmeno.Text = "Jméno:"
        '
        'btnSelMDWSaveFolder
        '
        Me.btnSelMDWSaveFolder.Location = New System.Drawing.Point(365, 68)
        Me.btnSelMDWSaveFolder.Name = "btnSelMDWSaveFolder"
        Me.btnSelMDWSaveFolder.Size = New System.Drawing.Size(26, 23)
        Me.btnSelMDWSaveFolder.TabIndex = 7
        Me.btnSelMDWSaveFolder.Text = "..."
        Me.btnSelMDWSaveFolder.UseVisualStyleBackColor = True
        '
        'txtMDWSaveFolder
        '
        Me.txtMDWSaveFolder.Location = New System.Drawing.Point(6, 71)
        Me.txtMDWSaveFolder.Name = "txtMDWSaveFolder"
        Me.txtMDWSaveFolder.Size = New System.Drawing.Size(353, 20)
        Me.txtMDWSaveFolder.TabIndex = 6
        '
        'lblMDWFoler
        '
        Me.lblMDWFoler.AutoSize = True
        Me.lblMDWFoler.Location = New System.Drawing.Point(6, 55)
        Me.lblMDWFoler.Name = "lblMDWFoler"
        Me.lblMDWFoler.Size = New System.Drawing.Size(181, 13)
        Me.lblMDWFoler.TabIndex = 5
        Me.lblMDWFoler.Text = "Informační soubor pracovní skupiny:"
        '
        'btnSelMDBSaveFolder
        '
        Me.btnSelMDBSaveFolder.Location = New System.Drawing.Point(365, 29)
        Me.btnSelMDBSaveFolder.Name = "btnSelMDBSaveFolder"
        Me.btnSelMDBSaveFolder.Size = New System.Drawing.Size(26, 23)
        Me.btnSelMDBSaveFolder.TabIndex = 4
        Me.btnSelMDBSaveFolder.Text = "..."
        Me.btnSelMDBSaveFolder.UseVisualStyleBackColor = True
        '
        'txtMDBSaveFolder
        '
        Me.txtMDBSaveFolder.Location = New System.Drawing.Point(6, 32)
        Me.txtMDBSaveFolder.Name = "txtMDBSaveFolder"
        Me.txtMDBSaveFolder.Size = New System.Drawing.Size(342, 20)
        Me.txtMDBSaveFolder.TabIndex = 3
        '
        'lblMDBFoler
        '
        Me.lblMDBFoler.AutoSize = True
        Me.lblMDBFoler.Location = New System.Drawing.Point(6, 16)
        Me.lblMDBFoler.Name = "lblMDBFoler"
        Me.lblMDBFoler.Size = New System.Drawing.Size(56, 13)
        Me.lblMDBFoler.TabIndex = 2
        Me.lblMDBFoler.Text = "Databáze:"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'chbShooterName
        '
        Me.chbShooterName.AutoSize = True
        Me.chbShooterName.Location = New System.Drawing.Point(196, 11)
        Me.chbShooterName.Name = "chbShooterName"
        Me.chbShooterName.Size = New System.Drawing.Size(172, 17)
        Me.chbShooterName.TabIndex = 11
        Me.chbShooterName.Text = "Povolit zadávání jména střelce"
        Me.chbShooterName.UseVisualStyleBackColor = True
        '
        'DlgVolby
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(444, 318)
        Me.Controls.Add(Me.TabMain)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgVolby"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Volby"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabComm.ResumeLayout(False)
        Me.TabComm.PerformLayout()
        Me.TabMain.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.grpProgramPriority.ResumeLayout(False)
        Me.grpProgramPriority.PerformLayout()
        Me.TabTarget.ResumeLayout(False)
        Me.TabTarget.PerformLayout()
        Me.grpDefHitNohit.ResumeLayout(False)
        Me.grpDefHitNohit.PerformLayout()
        Me.grpPresnost.ResumeLayout(False)
        Me.grpPresnost.PerformLayout()
        Me.grpLedTimeout.ResumeLayout(False)
        Me.grpLedTimeout.PerformLayout()
        Me.TabSound.ResumeLayout(False)
        Me.TabSound.PerformLayout()
        Me.TabMode.ResumeLayout(False)
        Me.TabMode.PerformLayout()
        Me.grpCasy.ResumeLayout(False)
        Me.grpCasy.PerformLayout()
        Me.TabTimeServer.ResumeLayout(False)
        Me.TabTimeServer.PerformLayout()
        CType(Me.numTimeServerRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabSave.ResumeLayout(False)
        Me.TabSave.PerformLayout()
        Me.grpUkladaniTXT.ResumeLayout(False)
        Me.grpUkladaniTXT.PerformLayout()
        Me.grpUkladaniMDB.ResumeLayout(False)
        Me.grpUkladaniMDB.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
