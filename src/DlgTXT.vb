''' <summary>
''' Lets the user pick a .txt file path for the owning viewer, whose SAVE_DB_FILE it reads on load
''' and writes back only on OK. ViewerForm must be set before the dialog is shown, because Load uses
''' it to localize captions through the main form and to fill the textbox.
''' </summary>
Public Class DlgTXT

    Friend ViewerForm As DlgViewer


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only OK copies the textbox back, so Cancel discards typed or picked paths.
        ViewerForm.SAVE_DB_FILE = txtTXTSaveFolder.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgTXT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ViewerForm.MainForm.LNG.LoadResStrings(Me, ViewerForm.MainForm.LANG_ID)
        txtTXTSaveFolder.Text = ViewerForm.SAVE_DB_FILE
    End Sub

    Private Sub btnSelTXTSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelTXTSaveFolder.Click
        OpenFileDialog.Filter = "Text (*.txt)|*.txt"
        OpenFileDialog.Title = ViewerForm.MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", ViewerForm.MainForm.LANG_ID)
        OpenFileDialog.FileName = ""
        Dim dr As DialogResult = OpenFileDialog.ShowDialog()
        ' Cancelling the file picker leaves the current textbox path untouched.
        If dr = Windows.Forms.DialogResult.OK Then
            Dim FileName As String = OpenFileDialog.FileName
            txtTXTSaveFolder.Text = FileName
        End If
    End Sub

End Class
