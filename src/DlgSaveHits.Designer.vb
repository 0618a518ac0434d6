<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgSaveHits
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cbUkladat = New System.Windows.Forms.ComboBox()
        Me.grpUkladaniTXT = New System.Windows.Forms.GroupBox()
        Me.btnSelTXTSaveFolder = New System.Windows.Forms.Button()
        Me.txtTXTSaveFolder = New System.Windows.Forms.TextBox()
        Me.lblTXTFoler = New System.Windows.Forms.Label()
        Me.lblHowSaveAll = New System.Windows.Forms.Label()
        Me.grpUkladaniMDB = New System.Windows.Forms.GroupBox()
        Me.txtMDBHeslo = New System.Windows.Forms.TextBox()
        Me.lblMDBHeslo = New System.Windows.Forms.Label()
        Me.txtMDBJmeno = New System.Windows.Forms.TextBox()
        Me.lblMDBJmeno = New System.Windows.Forms.Label()
        Me.btnSelMDWSaveFolder = New System.Windows.Forms.Button()
        Me.txtMDWSaveFolder = New System.Windows.Forms.TextBox()
        Me.lblMDWFoler = New System.Windows.Forms.Label()
        Me.btnSelMDBSaveFolder = New System.Windows.Forms.Button()
        Me.txtMDBSaveFolder = New System.Windows.Forms.TextBox()
        Me.lblMDBFoler = New System.Windows.Forms.Label()
        Me.lblSaveHitsCancel = New System.Windows.Forms.Label()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpUkladaniTXT.SuspendLayout()
        Me.grpUkladaniMDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(264, 234)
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
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Storno"
        '
        'cbUkladat
        '
        Me.cbUkladat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUkladat.FormattingEnabled = True
        Me.cbUkladat.Location = New System.Drawing.Point(12, 25)
        Me.cbUkladat.Name = "cbUkladat"
        Me.cbUkladat.Size = New System.Drawing.Size(143, 21)
        Me.cbUkladat.TabIndex = 21
        '
        'grpUkladaniTXT
        '
        Me.grpUkladaniTXT.Controls.Add(Me.btnSelTXTSaveFolder)
        Me.grpUkladaniTXT.Controls.Add(Me.txtTXTSaveFolder)
        Me.grpUkladaniTXT.Controls.Add(Me.lblTXTFoler)
        Me.grpUkladaniTXT.Location = New System.Drawing.Point(12, 82)
        Me.grpUkladaniTXT.Name = "grpUkladaniTXT"
        Me.grpUkladaniTXT.Size = New System.Drawing.Size(397, 100)
        Me.grpUkladaniTXT.TabIndex = 20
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
        'lblHowSaveAll
        '
        Me.lblHowSaveAll.AutoSize = True
        Me.lblHowSaveAll.Location = New System.Drawing.Point(12, 9)
        Me.lblHowSaveAll.Name = "lblHowSaveAll"
        Me.lblHowSaveAll.Size = New System.Drawing.Size(169, 13)
        Me.lblHowSaveAll.TabIndex = 19
        Me.lblHowSaveAll.Text = "Vyberte jak se mají zásahy ukložit:"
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
        Me.grpUkladaniMDB.Location = New System.Drawing.Point(12, 82)
        Me.grpUkladaniMDB.Name = "grpUkladaniMDB"
        Me.grpUkladaniMDB.Size = New System.Drawing.Size(397, 140)
        Me.grpUkladaniMDB.TabIndex = 17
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
        'lblSaveHitsCancel
        '
        Me.lblSaveHitsCancel.AutoSize = True
        Me.lblSaveHitsCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSaveHitsCancel.Location = New System.Drawing.Point(9, 56)
        Me.lblSaveHitsCancel.Name = "lblSaveHitsCancel"
        Me.lblSaveHitsCancel.Size = New System.Drawing.Size(303, 16)
        Me.lblSaveHitsCancel.TabIndex = 22
        Me.lblSaveHitsCancel.Text = "Jestli zásahy nechcete uložit zvolte Storno."
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        '
        'DlgSaveHits
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(422, 275)
        Me.Controls.Add(Me.lblSaveHitsCancel)
        Me.Controls.Add(Me.cbUkladat)
        Me.Controls.Add(Me.grpUkladaniTXT)
        Me.Controls.Add(Me.lblHowSaveAll)
        Me.Controls.Add(Me.grpUkladaniMDB)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgSaveHits"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Uložení zásahů"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpUkladaniTXT.ResumeLayout(False)
        Me.grpUkladaniTXT.PerformLayout()
        Me.grpUkladaniMDB.ResumeLayout(False)
        Me.grpUkladaniMDB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cbUkladat As System.Windows.Forms.ComboBox
    Friend WithEvents grpUkladaniTXT As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelTXTSaveFolder As System.Windows.Forms.Button
    Friend WithEvents txtTXTSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblTXTFoler As System.Windows.Forms.Label
    Friend WithEvents lblHowSaveAll As System.Windows.Forms.Label
    Friend WithEvents grpUkladaniMDB As System.Windows.Forms.GroupBox
    Friend WithEvents txtMDBHeslo As System.Windows.Forms.TextBox
    Friend WithEvents lblMDBHeslo As System.Windows.Forms.Label
    Friend WithEvents txtMDBJmeno As System.Windows.Forms.TextBox
    Friend WithEvents lblMDBJmeno As System.Windows.Forms.Label
    Friend WithEvents btnSelMDWSaveFolder As System.Windows.Forms.Button
    Friend WithEvents txtMDWSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblMDWFoler As System.Windows.Forms.Label
    Friend WithEvents btnSelMDBSaveFolder As System.Windows.Forms.Button
    Friend WithEvents txtMDBSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblMDBFoler As System.Windows.Forms.Label
    Friend WithEvents lblSaveHitsCancel As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class
