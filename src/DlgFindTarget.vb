''' <summary>
''' Dialog that the OK button closes with DialogResult.OK; a second handler closes it with
''' DialogResult.Cancel for the caller to read.
''' </summary>
Public Class DlgFindTarget

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
