<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox1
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lblAboutName = New System.Windows.Forms.Label()
        Me.lblAboutVersion = New System.Windows.Forms.Label()
        Me.lblAboutText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(227, 120)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'lblAboutName
        '
        Me.lblAboutName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblAboutName.Location = New System.Drawing.Point(12, 12)
        Me.lblAboutName.Name = "lblAboutName"
        Me.lblAboutName.Size = New System.Drawing.Size(282, 24)
        Me.lblAboutName.TabIndex = 1
        Me.lblAboutName.Text = "ATarget"
        '
        'lblAboutVersion
        '
        Me.lblAboutVersion.Location = New System.Drawing.Point(12, 40)
        Me.lblAboutVersion.Name = "lblAboutVersion"
        Me.lblAboutVersion.Size = New System.Drawing.Size(282, 20)
        Me.lblAboutVersion.TabIndex = 2
        '
        'lblAboutText
        '
        Me.lblAboutText.Location = New System.Drawing.Point(12, 64)
        Me.lblAboutText.Name = "lblAboutText"
        Me.lblAboutText.Size = New System.Drawing.Size(282, 48)
        Me.lblAboutText.TabIndex = 3
        Me.lblAboutText.Text = "Vyhodnocení zásahů elektronického terče."
        '
        'AboutBox1
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(306, 155)
        Me.Controls.Add(Me.lblAboutText)
        Me.Controls.Add(Me.lblAboutVersion)
        Me.Controls.Add(Me.lblAboutName)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "O aplikaci"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblAboutName As System.Windows.Forms.Label
    Friend WithEvents lblAboutVersion As System.Windows.Forms.Label
    Friend WithEvents lblAboutText As System.Windows.Forms.Label

End Class
