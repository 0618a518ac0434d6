Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ATarget))
        Me.TimerPreblikni = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.tsLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsTimeServer = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsMezera = New System.Windows.Forms.ToolStripStatusLabel
        Me.panelKolo = New System.Windows.Forms.Panel
        Me.lblCas = New System.Windows.Forms.Label
        Me.txtKolo = New System.Windows.Forms.TextBox
        Me.lblKolo = New System.Windows.Forms.Label
        Me.lblKoloText = New System.Windows.Forms.Label
        Me.panelAdresaTerce = New System.Windows.Forms.Panel
        Me.txtTargetPlace = New System.Windows.Forms.TextBox
        Me.lblTargetPlace = New System.Windows.Forms.Label
        Me.lblTargetAdd = New System.Windows.Forms.Label
        Me.lblShootPlace = New System.Windows.Forms.Label
        Me.pbTimeServer = New System.Windows.Forms.PictureBox
        Me.pbTimeClient = New System.Windows.Forms.PictureBox
        Me.LedRed = New System.Windows.Forms.PictureBox
        Me.LedGreen = New System.Windows.Forms.PictureBox
        Me.LedCervena = New System.Windows.Forms.PictureBox
        Me.LedZelena = New System.Windows.Forms.PictureBox
        Me.LedBila = New System.Windows.Forms.PictureBox
        Me.LEDPanel = New System.Windows.Forms.Panel
        Me.Led5 = New System.Windows.Forms.PictureBox
        Me.Led4 = New System.Windows.Forms.PictureBox
        Me.Led3 = New System.Windows.Forms.PictureBox
        Me.Led2 = New System.Windows.Forms.PictureBox
        Me.Led1 = New System.Windows.Forms.PictureBox
        Me.pbTarget = New System.Windows.Forms.PictureBox
        Me.TabZasahy = New System.Windows.Forms.DataGridView
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuViewer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.menuPageSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.menuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.menuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.menuDoPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.menuSelectTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuEnd = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuAction = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuActionStart = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuActionStop = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuMode = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuModeTrenink = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuModeZavod = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuKalibration = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuKalibrationStart = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSound = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSoundOn = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSoundOff = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.lblPoint = New System.Windows.Forms.Label
        Me.lblCelkCas = New System.Windows.Forms.Label
        Me.lblHits = New System.Windows.Forms.Label
        Me.TimerBlikejKonec = New System.Windows.Forms.Timer(Me.components)
        Me.lblJmeno = New System.Windows.Forms.Label
        Me.txtJmeno = New System.Windows.Forms.TextBox
        Me.MyPrintDocument = New System.Drawing.Printing.PrintDocument
        Me.MyPrintDialog = New System.Windows.Forms.PrintDialog
        Me.MyPageSetupDialog = New System.Windows.Forms.PageSetupDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.StatusStrip.SuspendLayout()
        Me.panelKolo.SuspendLayout()
        Me.panelAdresaTerce.SuspendLayout()
        CType(Me.pbTimeServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTimeClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedCervena, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedZelena, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedBila, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LEDPanel.SuspendLayout()
        CType(Me.Led5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Led4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Led3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Led2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Led1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabZasahy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel, Me.tsTimeServer, Me.tsMezera})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 495)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(726, 22)
        Me.StatusStrip.TabIndex = 0
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'tsLabel
        '
        Me.tsLabel.Name = "tsLabel"
        Me.tsLabel.Size = New System.Drawing.Size(47, 17)
        Me.tsLabel.Text = "Hotovo"
        '
        'tsTimeServer
        '
        Me.tsTimeServer.AutoSize = False
        Me.tsTimeServer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTimeServer.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tsTimeServer.Name = "tsTimeServer"
        Me.tsTimeServer.Size = New System.Drawing.Size(654, 17)
        Me.tsTimeServer.Spring = True
        Me.tsTimeServer.Text = " "
        Me.tsTimeServer.Visible = False
        '
        'tsMezera
        '
        Me.tsMezera.Name = "tsMezera"
        Me.tsMezera.Size = New System.Drawing.Size(10, 17)
        Me.tsMezera.Text = " "
        '
        'panelKolo
        '
        Me.panelKolo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panelKolo.Controls.Add(Me.lblCas)
        Me.panelKolo.Controls.Add(Me.txtKolo)
        Me.panelKolo.Controls.Add(Me.lblKolo)
        Me.panelKolo.Controls.Add(Me.lblKoloText)
        Me.panelKolo.Location = New System.Drawing.Point(319, 91)
        Me.panelKolo.Name = "panelKolo"
        Me.panelKolo.Size = New System.Drawing.Size(80, 65)
        Me.panelKolo.TabIndex = 21
        '
        'lblCas
        '
        Me.lblCas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCas.Location = New System.Drawing.Point(-2, 41)
        Me.lblCas.Name = "lblCas"
        Me.lblCas.Size = New System.Drawing.Size(25, 22)
        Me.lblCas.TabIndex = 4
        Me.lblCas.Text = "?"
        Me.lblCas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtKolo
        '
        Me.txtKolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtKolo.Location = New System.Drawing.Point(23, 27)
        Me.txtKolo.Name = "txtKolo"
        Me.txtKolo.Size = New System.Drawing.Size(45, 29)
        Me.txtKolo.TabIndex = 3
        Me.txtKolo.Text = "?"
        Me.txtKolo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtKolo.Visible = False
        '
        'lblKolo
        '
        Me.lblKolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblKolo.Location = New System.Drawing.Point(21, 27)
        Me.lblKolo.Name = "lblKolo"
        Me.lblKolo.Size = New System.Drawing.Size(45, 25)
        Me.lblKolo.TabIndex = 2
        Me.lblKolo.Text = "?"
        Me.lblKolo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKoloText
        '
        Me.lblKoloText.Location = New System.Drawing.Point(3, 4)
        Me.lblKoloText.Name = "lblKoloText"
        Me.lblKoloText.Size = New System.Drawing.Size(70, 13)
        Me.lblKoloText.TabIndex = 0
        Me.lblKoloText.Text = "Kolo"
        Me.lblKoloText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelAdresaTerce
        '
        Me.panelAdresaTerce.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panelAdresaTerce.Controls.Add(Me.txtTargetPlace)
        Me.panelAdresaTerce.Controls.Add(Me.lblTargetPlace)
        Me.panelAdresaTerce.Controls.Add(Me.lblTargetAdd)
        Me.panelAdresaTerce.Controls.Add(Me.lblShootPlace)
        Me.panelAdresaTerce.Location = New System.Drawing.Point(634, 85)
        Me.panelAdresaTerce.Name = "panelAdresaTerce"
        Me.panelAdresaTerce.Size = New System.Drawing.Size(80, 65)
        Me.panelAdresaTerce.TabIndex = 20
        '
        'txtTargetPlace
        '
        Me.txtTargetPlace.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtTargetPlace.Location = New System.Drawing.Point(21, 27)
        Me.txtTargetPlace.Name = "txtTargetPlace"
        Me.txtTargetPlace.Size = New System.Drawing.Size(45, 29)
        Me.txtTargetPlace.TabIndex = 3
        Me.txtTargetPlace.Text = "?"
        Me.txtTargetPlace.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtTargetPlace.Visible = False
        '
        'lblTargetPlace
        '
        Me.lblTargetPlace.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTargetPlace.Location = New System.Drawing.Point(21, 27)
        Me.lblTargetPlace.Name = "lblTargetPlace"
        Me.lblTargetPlace.Size = New System.Drawing.Size(45, 25)
        Me.lblTargetPlace.TabIndex = 2
        Me.lblTargetPlace.Text = "?"
        Me.lblTargetPlace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTargetAdd
        '
        Me.lblTargetAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblTargetAdd.Location = New System.Drawing.Point(-2, 41)
        Me.lblTargetAdd.Name = "lblTargetAdd"
        Me.lblTargetAdd.Size = New System.Drawing.Size(25, 22)
        Me.lblTargetAdd.TabIndex = 1
        Me.lblTargetAdd.Text = "?"
        Me.lblTargetAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShootPlace
        '
        Me.lblShootPlace.Location = New System.Drawing.Point(3, 4)
        Me.lblShootPlace.Name = "lblShootPlace"
        Me.lblShootPlace.Size = New System.Drawing.Size(70, 13)
        Me.lblShootPlace.TabIndex = 0
        Me.lblShootPlace.Text = "Střel. místo"
        Me.lblShootPlace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbTimeServer
        '
        Me.pbTimeServer.Image = My.Resources.Resources.timeserver
        Me.pbTimeServer.Location = New System.Drawing.Point(692, 186)
        Me.pbTimeServer.Name = "pbTimeServer"
        Me.pbTimeServer.Size = New System.Drawing.Size(17, 17)
        Me.pbTimeServer.TabIndex = 19
        Me.pbTimeServer.TabStop = False
        Me.pbTimeServer.Visible = False
        '
        'pbTimeClient
        '
        Me.pbTimeClient.Image = My.Resources.Resources.timeclient
        Me.pbTimeClient.Location = New System.Drawing.Point(666, 186)
        Me.pbTimeClient.Name = "pbTimeClient"
        Me.pbTimeClient.Size = New System.Drawing.Size(17, 17)
        Me.pbTimeClient.TabIndex = 18
        Me.pbTimeClient.TabStop = False
        Me.pbTimeClient.Visible = False
        '
        'LedRed
        '
        Me.LedRed.Image = My.Resources.Resources.led_red_sm
        Me.LedRed.Location = New System.Drawing.Point(689, 160)
        Me.LedRed.Name = "LedRed"
        Me.LedRed.Size = New System.Drawing.Size(20, 20)
        Me.LedRed.TabIndex = 17
        Me.LedRed.TabStop = False
        Me.LedRed.Visible = False
        '
        'LedGreen
        '
        Me.LedGreen.Image = My.Resources.Resources.led_green_sm
        Me.LedGreen.Location = New System.Drawing.Point(663, 160)
        Me.LedGreen.Name = "LedGreen"
        Me.LedGreen.Size = New System.Drawing.Size(20, 20)
        Me.LedGreen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LedGreen.TabIndex = 16
        Me.LedGreen.TabStop = False
        Me.LedGreen.Visible = False
        '
        'LedCervena
        '
        Me.LedCervena.Image = CType(resources.GetObject("LedCervena.Image"), System.Drawing.Image)
        Me.LedCervena.Location = New System.Drawing.Point(370, 223)
        Me.LedCervena.Name = "LedCervena"
        Me.LedCervena.Size = New System.Drawing.Size(32, 32)
        Me.LedCervena.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LedCervena.TabIndex = 15
        Me.LedCervena.TabStop = False
        Me.LedCervena.Visible = False
        '
        'LedZelena
        '
        Me.LedZelena.Image = CType(resources.GetObject("LedZelena.Image"), System.Drawing.Image)
        Me.LedZelena.Location = New System.Drawing.Point(414, 223)
        Me.LedZelena.Name = "LedZelena"
        Me.LedZelena.Size = New System.Drawing.Size(32, 32)
        Me.LedZelena.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LedZelena.TabIndex = 14
        Me.LedZelena.TabStop = False
        Me.LedZelena.Visible = False
        '
        'LedBila
        '
        Me.LedBila.Image = My.Resources.Resources.led_grey
        Me.LedBila.Location = New System.Drawing.Point(322, 223)
        Me.LedBila.Name = "LedBila"
        Me.LedBila.Size = New System.Drawing.Size(32, 32)
        Me.LedBila.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LedBila.TabIndex = 13
        Me.LedBila.TabStop = False
        Me.LedBila.Visible = False
        '
        'LEDPanel
        '
        Me.LEDPanel.Controls.Add(Me.Led5)
        Me.LEDPanel.Controls.Add(Me.Led4)
        Me.LEDPanel.Controls.Add(Me.Led3)
        Me.LEDPanel.Controls.Add(Me.Led2)
        Me.LEDPanel.Controls.Add(Me.Led1)
        Me.LEDPanel.Location = New System.Drawing.Point(425, 164)
        Me.LEDPanel.Name = "LEDPanel"
        Me.LEDPanel.Size = New System.Drawing.Size(160, 32)
        Me.LEDPanel.TabIndex = 4
        '
        'Led5
        '
        Me.Led5.Location = New System.Drawing.Point(128, 0)
        Me.Led5.Name = "Led5"
        Me.Led5.Size = New System.Drawing.Size(32, 32)
        Me.Led5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Led5.TabIndex = 4
        Me.Led5.TabStop = False
        '
        'Led4
        '
        Me.Led4.Location = New System.Drawing.Point(96, 0)
        Me.Led4.Name = "Led4"
        Me.Led4.Size = New System.Drawing.Size(32, 32)
        Me.Led4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Led4.TabIndex = 3
        Me.Led4.TabStop = False
        '
        'Led3
        '
        Me.Led3.Location = New System.Drawing.Point(64, 0)
        Me.Led3.Name = "Led3"
        Me.Led3.Size = New System.Drawing.Size(32, 32)
        Me.Led3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Led3.TabIndex = 2
        Me.Led3.TabStop = False
        '
        'Led2
        '
        Me.Led2.Location = New System.Drawing.Point(32, 0)
        Me.Led2.Name = "Led2"
        Me.Led2.Size = New System.Drawing.Size(32, 32)
        Me.Led2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Led2.TabIndex = 1
        Me.Led2.TabStop = False
        '
        'Led1
        '
        Me.Led1.Location = New System.Drawing.Point(0, 0)
        Me.Led1.Name = "Led1"
        Me.Led1.Size = New System.Drawing.Size(32, 32)
        Me.Led1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Led1.TabIndex = 0
        Me.Led1.TabStop = False
        '
        'pbTarget
        '
        Me.pbTarget.BackColor = System.Drawing.SystemColors.Control
        Me.pbTarget.Location = New System.Drawing.Point(12, 27)
        Me.pbTarget.Name = "pbTarget"
        Me.pbTarget.Size = New System.Drawing.Size(100, 50)
        Me.pbTarget.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbTarget.TabIndex = 1
        Me.pbTarget.TabStop = False
        '
        'TabZasahy
        '
        Me.TabZasahy.AllowUserToAddRows = False
        Me.TabZasahy.AllowUserToDeleteRows = False
        Me.TabZasahy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TabZasahy.Location = New System.Drawing.Point(322, 277)
        Me.TabZasahy.Name = "TabZasahy"
        Me.TabZasahy.ReadOnly = True
        Me.TabZasahy.RowHeadersVisible = False
        Me.TabZasahy.Size = New System.Drawing.Size(392, 215)
        Me.TabZasahy.TabIndex = 2
        '
        'MenuFile
        '
        Me.MenuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewer, Me.ToolStripSeparator1, Me.menuPageSetup, Me.menuPrint, Me.ToolStripSeparator2, Me.MenuEnd})
        Me.MenuFile.Name = "MenuFile"
        Me.MenuFile.Size = New System.Drawing.Size(57, 20)
        Me.MenuFile.Text = "&Soubor"
        '
        'MenuViewer
        '
        Me.MenuViewer.Name = "MenuViewer"
        Me.MenuViewer.Size = New System.Drawing.Size(180, 22)
        Me.MenuViewer.Text = "&Prohlížeč výsledků..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
        '
        'menuPageSetup
        '
        Me.menuPageSetup.Name = "menuPageSetup"
        Me.menuPageSetup.Size = New System.Drawing.Size(180, 22)
        Me.menuPageSetup.Text = "V&zhled stránky..."
        '
        'menuPrint
        '
        Me.menuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuPrintPreview, Me.menuDoPrint, Me.menuSelectTemplate})
        Me.menuPrint.Name = "menuPrint"
        Me.menuPrint.Size = New System.Drawing.Size(180, 22)
        Me.menuPrint.Text = "&Tisk"
        '
        'menuPrintPreview
        '
        Me.menuPrintPreview.Name = "menuPrintPreview"
        Me.menuPrintPreview.Size = New System.Drawing.Size(162, 22)
        Me.menuPrintPreview.Text = "&Náhled..."
        '
        'menuDoPrint
        '
        Me.menuDoPrint.Name = "menuDoPrint"
        Me.menuDoPrint.Size = New System.Drawing.Size(162, 22)
        Me.menuDoPrint.Text = "&Tisk..."
        '
        'menuSelectTemplate
        '
        Me.menuSelectTemplate.Name = "menuSelectTemplate"
        Me.menuSelectTemplate.Size = New System.Drawing.Size(162, 22)
        Me.menuSelectTemplate.Text = "&Vybrat šablonu..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'MenuEnd
        '
        Me.MenuEnd.Name = "MenuEnd"
        Me.MenuEnd.Size = New System.Drawing.Size(180, 22)
        Me.MenuEnd.Text = "&Konec"
        '
        'MenuAction
        '
        Me.MenuAction.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuActionStart, Me.MenuActionStop})
        Me.MenuAction.Name = "MenuAction"
        Me.MenuAction.Size = New System.Drawing.Size(45, 20)
        Me.MenuAction.Text = "&Akce"
        '
        'MenuActionStart
        '
        Me.MenuActionStart.Name = "MenuActionStart"
        Me.MenuActionStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MenuActionStart.Size = New System.Drawing.Size(149, 22)
        Me.MenuActionStart.Text = "S&TART"
        '
        'MenuActionStop
        '
        Me.MenuActionStop.Name = "MenuActionStop"
        Me.MenuActionStop.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.MenuActionStop.Size = New System.Drawing.Size(149, 22)
        Me.MenuActionStop.Text = "ST&OP"
        '
        'MenuMode
        '
        Me.MenuMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuModeTrenink, Me.MenuModeZavod})
        Me.MenuMode.Name = "MenuMode"
        Me.MenuMode.Size = New System.Drawing.Size(44, 20)
        Me.MenuMode.Text = "&Mód"
        '
        'MenuModeTrenink
        '
        Me.MenuModeTrenink.Name = "MenuModeTrenink"
        Me.MenuModeTrenink.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.MenuModeTrenink.Size = New System.Drawing.Size(178, 22)
        Me.MenuModeTrenink.Text = "&Tréninkový"
        '
        'MenuModeZavod
        '
        Me.MenuModeZavod.Name = "MenuModeZavod"
        Me.MenuModeZavod.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuModeZavod.Size = New System.Drawing.Size(178, 22)
        Me.MenuModeZavod.Text = "&Závodní"
        '
        'MenuKalibration
        '
        Me.MenuKalibration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuKalibrationStart})
        Me.MenuKalibration.Name = "MenuKalibration"
        Me.MenuKalibration.Size = New System.Drawing.Size(67, 20)
        Me.MenuKalibration.Text = "&Kalibrace"
        '
        'MenuKalibrationStart
        '
        Me.MenuKalibrationStart.Name = "MenuKalibrationStart"
        Me.MenuKalibrationStart.Size = New System.Drawing.Size(98, 22)
        Me.MenuKalibrationStart.Text = "St&art"
        '
        'MenuTools
        '
        Me.MenuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOptions, Me.MenuSound})
        Me.MenuTools.Name = "MenuTools"
        Me.MenuTools.Size = New System.Drawing.Size(63, 20)
        Me.MenuTools.Text = "Nástro&je"
        '
        'MenuOptions
        '
        Me.MenuOptions.Name = "MenuOptions"
        Me.MenuOptions.Size = New System.Drawing.Size(113, 22)
        Me.MenuOptions.Text = "&Volby..."
        '
        'MenuSound
        '
        Me.MenuSound.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSoundOn, Me.MenuSoundOff})
        Me.MenuSound.Name = "MenuSound"
        Me.MenuSound.Size = New System.Drawing.Size(113, 22)
        Me.MenuSound.Text = "&Zvuk"
        '
        'MenuSoundOn
        '
        Me.MenuSoundOn.Name = "MenuSoundOn"
        Me.MenuSoundOn.Size = New System.Drawing.Size(115, 22)
        Me.MenuSoundOn.Text = "Z&apnutí"
        '
        'MenuSoundOff
        '
        Me.MenuSoundOff.Name = "MenuSoundOff"
        Me.MenuSoundOff.Size = New System.Drawing.Size(115, 22)
        Me.MenuSoundOff.Text = "&Vypnutí"
        '
        'MenuHelp
        '
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuInfo})
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(73, 20)
        Me.MenuHelp.Text = "&Nápověda"
        '
        'MenuInfo
        '
        Me.MenuInfo.Name = "MenuInfo"
        Me.MenuInfo.Size = New System.Drawing.Size(135, 22)
        Me.MenuInfo.Text = "&O aplikaci..."
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.MenuAction, Me.MenuMode, Me.MenuKalibration, Me.MenuTools, Me.MenuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(726, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'lblPoint
        '
        Me.lblPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 45.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblPoint.Location = New System.Drawing.Point(442, 87)
        Me.lblPoint.Name = "lblPoint"
        Me.lblPoint.Size = New System.Drawing.Size(191, 65)
        Me.lblPoint.TabIndex = 22
        Me.lblPoint.Text = "0"
        Me.lblPoint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCelkCas
        '
        Me.lblCelkCas.Font = New System.Drawing.Font("Microsoft Sans Serif", 39.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCelkCas.Location = New System.Drawing.Point(452, 206)
        Me.lblCelkCas.Name = "lblCelkCas"
        Me.lblCelkCas.Size = New System.Drawing.Size(133, 61)
        Me.lblCelkCas.TabIndex = 23
        Me.lblCelkCas.Text = "00:00.00"
        Me.lblCelkCas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHits
        '
        Me.lblHits.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblHits.Location = New System.Drawing.Point(591, 206)
        Me.lblHits.Name = "lblHits"
        Me.lblHits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHits.Size = New System.Drawing.Size(127, 61)
        Me.lblHits.TabIndex = 24
        Me.lblHits.Text = "0/00"
        Me.lblHits.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblJmeno
        '
        Me.lblJmeno.Font = New System.Drawing.Font("Microsoft Sans Serif", 39.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblJmeno.Location = New System.Drawing.Point(316, 23)
        Me.lblJmeno.Name = "lblJmeno"
        Me.lblJmeno.Size = New System.Drawing.Size(410, 61)
        Me.lblJmeno.TabIndex = 25
        Me.lblJmeno.Text = "žádné jméno"
        Me.lblJmeno.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtJmeno
        '
        Me.txtJmeno.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtJmeno.Location = New System.Drawing.Point(357, 27)
        Me.txtJmeno.Name = "txtJmeno"
        Me.txtJmeno.Size = New System.Drawing.Size(100, 62)
        Me.txtJmeno.TabIndex = 26
        Me.txtJmeno.Visible = False
        '
        'MyPrintDialog
        '
        Me.MyPrintDialog.UseEXDialog = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'ATarget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(726, 517)
        Me.Controls.Add(Me.txtJmeno)
        Me.Controls.Add(Me.lblJmeno)
        Me.Controls.Add(Me.lblHits)
        Me.Controls.Add(Me.pbTarget)
        Me.Controls.Add(Me.LEDPanel)
        Me.Controls.Add(Me.TabZasahy)
        Me.Controls.Add(Me.pbTimeServer)
        Me.Controls.Add(Me.panelKolo)
        Me.Controls.Add(Me.pbTimeClient)
        Me.Controls.Add(Me.LedRed)
        Me.Controls.Add(Me.panelAdresaTerce)
        Me.Controls.Add(Me.LedGreen)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.LedCervena)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.LedZelena)
        Me.Controls.Add(Me.LedBila)
        Me.Controls.Add(Me.lblCelkCas)
        Me.Controls.Add(Me.lblPoint)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "ATarget"
        Me.Text = "RENTEVAN Target"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.panelKolo.ResumeLayout(False)
        Me.panelKolo.PerformLayout()
        Me.panelAdresaTerce.ResumeLayout(False)
        Me.panelAdresaTerce.PerformLayout()
        CType(Me.pbTimeServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTimeClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedCervena, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedZelena, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedBila, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LEDPanel.ResumeLayout(False)
        CType(Me.Led5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Led4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Led3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Led2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Led1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTarget, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabZasahy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
