<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgViewer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgViewer))
        Me.msViewer = New System.Windows.Forms.MenuStrip()
        Me.MenuViewerFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerOpenDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerTXTDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerMDBDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerPropDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerDeleteDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerDeleteSelDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuViewerEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerTarget = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewerChanegImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvSeznam = New System.Windows.Forms.TreeView()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.LedRed = New System.Windows.Forms.PictureBox()
        Me.pbTarget = New System.Windows.Forms.PictureBox()
        Me.LedGreen = New System.Windows.Forms.PictureBox()
        Me.TabZasahy = New System.Windows.Forms.DataGridView()
        Me.ImageListTV = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.msViewer.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.LedRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LedGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabZasahy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'msViewer
        '
        Me.msViewer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewerFile, Me.MenuViewerTarget})
        Me.msViewer.Location = New System.Drawing.Point(0, 0)
        Me.msViewer.Name = "msViewer"
        Me.msViewer.Size = New System.Drawing.Size(649, 24)
        Me.msViewer.TabIndex = 0
        Me.msViewer.Text = "MenuStrip1"
        '
        'MenuViewerFile
        '
        Me.MenuViewerFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewerOpenDB, Me.MenuViewerPropDB, Me.MenuViewerDeleteDB, Me.MenuViewerDeleteSelDB, Me.ToolStripSeparator1, Me.MenuViewerEnd})
        Me.MenuViewerFile.Name = "MenuViewerFile"
        Me.MenuViewerFile.Size = New System.Drawing.Size(57, 20)
        Me.MenuViewerFile.Text = "&Soubor"
        '
        'MenuViewerOpenDB
        '
        Me.MenuViewerOpenDB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewerTXTDB, Me.MenuViewerMDBDB})
        Me.MenuViewerOpenDB.Name = "MenuViewerOpenDB"
        Me.MenuViewerOpenDB.Size = New System.Drawing.Size(209, 22)
        Me.MenuViewerOpenDB.Text = "&Otevřít databázi"
        '
        'MenuViewerTXTDB
        '
        Me.MenuViewerTXTDB.Name = "MenuViewerTXTDB"
        Me.MenuViewerTXTDB.Size = New System.Drawing.Size(164, 22)
        Me.MenuViewerTXTDB.Text = "&Textový soubor..."
        '
        'MenuViewerMDBDB
        '
        Me.MenuViewerMDBDB.Name = "MenuViewerMDBDB"
        Me.MenuViewerMDBDB.Size = New System.Drawing.Size(164, 22)
        Me.MenuViewerMDBDB.Text = "&MDB soubor..."
        '
        'MenuViewerPropDB
        '
        Me.MenuViewerPropDB.Name = "MenuViewerPropDB"
        Me.MenuViewerPropDB.Size = New System.Drawing.Size(209, 22)
        Me.MenuViewerPropDB.Text = "&Vlastnosti databáze..."
        '
        'MenuViewerDeleteDB
        '
        Me.MenuViewerDeleteDB.Enabled = False
        Me.MenuViewerDeleteDB.Name = "MenuViewerDeleteDB"
        Me.MenuViewerDeleteDB.Size = New System.Drawing.Size(209, 22)
        Me.MenuViewerDeleteDB.Text = "V&ymazat databázi"
        '
        'MenuViewerDeleteSelDB
        '
        Me.MenuViewerDeleteSelDB.Enabled = False
        Me.MenuViewerDeleteSelDB.Name = "MenuViewerDeleteSelDB"
        Me.MenuViewerDeleteSelDB.Size = New System.Drawing.Size(209, 22)
        Me.MenuViewerDeleteSelDB.Text = "Vy&mazat výběr z databáze"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(206, 6)
        '
        'MenuViewerEnd
        '
        Me.MenuViewerEnd.Name = "MenuViewerEnd"
        Me.MenuViewerEnd.Size = New System.Drawing.Size(209, 22)
        Me.MenuViewerEnd.Text = "&Ukončit prohlížeč"
        '
        'MenuViewerTarget
        '
        Me.MenuViewerTarget.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewerChanegImg})
        Me.MenuViewerTarget.Name = "MenuViewerTarget"
        Me.MenuViewerTarget.Size = New System.Drawing.Size(42, 20)
        Me.MenuViewerTarget.Text = "&Terč"
        '
        'MenuViewerChanegImg
        '
        Me.MenuViewerChanegImg.Name = "MenuViewerChanegImg"
        Me.MenuViewerChanegImg.Size = New System.Drawing.Size(165, 22)
        Me.MenuViewerChanegImg.Text = "&Změnit obrázek..."
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvSeznam)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(649, 540)
        Me.SplitContainer1.SplitterDistance = 100
        Me.SplitContainer1.TabIndex = 2
        '
        'tvSeznam
        '
        Me.tvSeznam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvSeznam.Location = New System.Drawing.Point(0, 0)
        Me.tvSeznam.Name = "tvSeznam"
        Me.tvSeznam.Size = New System.Drawing.Size(98, 538)
        Me.tvSeznam.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.LedRed)
        Me.SplitContainer2.Panel1.Controls.Add(Me.pbTarget)
        Me.SplitContainer2.Panel1.Controls.Add(Me.LedGreen)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabZasahy)
        Me.SplitContainer2.Size = New System.Drawing.Size(545, 540)
        Me.SplitContainer2.SplitterDistance = 400
        Me.SplitContainer2.TabIndex = 19
        '
        'LedRed
        '
        Me.LedRed.Image = My.Resources.Resources.led_red_sm
        Me.LedRed.Location = New System.Drawing.Point(269, 54)
        Me.LedRed.Name = "LedRed"
        Me.LedRed.Size = New System.Drawing.Size(20, 20)
        Me.LedRed.TabIndex = 18
        Me.LedRed.TabStop = False
        Me.LedRed.Visible = False
        '
        'pbTarget
        '
        Me.pbTarget.BackColor = System.Drawing.SystemColors.Control
        Me.pbTarget.Location = New System.Drawing.Point(149, 3)
        Me.pbTarget.Name = "pbTarget"
        Me.pbTarget.Size = New System.Drawing.Size(100, 50)
        Me.pbTarget.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbTarget.TabIndex = 15
        Me.pbTarget.TabStop = False
        '
        'LedGreen
        '
        Me.LedGreen.Image = My.Resources.Resources.led_green_sm
        Me.LedGreen.Location = New System.Drawing.Point(243, 54)
        Me.LedGreen.Name = "LedGreen"
        Me.LedGreen.Size = New System.Drawing.Size(20, 20)
        Me.LedGreen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LedGreen.TabIndex = 17
        Me.LedGreen.TabStop = False
        Me.LedGreen.Visible = False
        '
        'TabZasahy
        '
        Me.TabZasahy.AllowUserToAddRows = False
        Me.TabZasahy.AllowUserToDeleteRows = False
        Me.TabZasahy.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TabZasahy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabZasahy.Location = New System.Drawing.Point(0, 0)
        Me.TabZasahy.Name = "TabZasahy"
        Me.TabZasahy.ReadOnly = True
        Me.TabZasahy.RowHeadersVisible = False
        Me.TabZasahy.Size = New System.Drawing.Size(139, 538)
        Me.TabZasahy.TabIndex = 16
        '
        'ImageListTV
        '
        Me.ImageListTV.ImageStream = CType(resources.GetObject("ImageListTV.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTV.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageListTV.Images.SetKeyName(0, "Calendar_schedule.bmp")
        Me.ImageListTV.Images.SetKeyName(1, "Home.bmp")
        Me.ImageListTV.Images.SetKeyName(2, "clock.bmp")
        Me.ImageListTV.Images.SetKeyName(3, "target.bmp")
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'DlgViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(649, 564)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.msViewer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.msViewer
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgViewer"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Prohlížeč"
        Me.msViewer.ResumeLayout(False)
        Me.msViewer.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.LedRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTarget, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LedGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabZasahy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents msViewer As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuViewerFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerOpenDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerPropDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuViewerEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerTXTDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerMDBDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvSeznam As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents LedRed As System.Windows.Forms.PictureBox
    Friend WithEvents pbTarget As System.Windows.Forms.PictureBox
    Friend WithEvents LedGreen As System.Windows.Forms.PictureBox
    Friend WithEvents TabZasahy As System.Windows.Forms.DataGridView
    Friend WithEvents ImageListTV As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuViewerTarget As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerChanegImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerDeleteDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewerDeleteSelDB As System.Windows.Forms.ToolStripMenuItem
End Class
