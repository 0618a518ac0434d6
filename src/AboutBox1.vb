Public Class AboutBox1

    ''' <summary>
    ''' Must be set before the dialog is shown; Load takes the texts from its LNG.
    ''' </summary>
    Friend MainForm As ATarget

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MainForm.LNG.LoadResStrings(Me, MainForm.LANG_ID)
        lblAboutVersion.Text = MainForm.LNG.LoadString("txtVersion", "Verze", MainForm.LANG_ID) & " " & My.Application.Info.Version.ToString
    End Sub

End Class
