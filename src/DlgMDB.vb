' Lets the user edit the owning viewer's database file, workgroup file and
' SAVE_MDW_NAME/SAVE_MDW_PASS values. On load the dialog localizes its texts and copies the
' viewer's SAVE_* values into the text boxes. OK writes the boxes back; Cancel leaves the viewer
' unchanged. ViewerForm must be set before showing, because Load and the browse buttons read
' through it.
Option Explicit On

Public Class DlgMDB

    Friend ViewerForm As DlgViewer

    ''' <summary>
    ''' Text is copied back without checks, so an emptied box sets the viewer's value to an empty
    ''' string.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ViewerForm.SAVE_DB_FILE = txtMDBSaveFolder.Text
        ViewerForm.SAVE_MDW_FILE = txtMDWSaveFolder.Text
        ViewerForm.SAVE_MDW_NAME = txtMDBJmeno.Text
        ViewerForm.SAVE_MDW_PASS = txtMDBHeslo.Text

        ' The caller of ShowDialog uses this result to tell a confirmed edit from a cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgMDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Nacteni textu
        ViewerForm.MainForm.LNG.LoadResStrings(Me, ViewerForm.MainForm.LANG_ID)

        'Nastaveni zjištěných hodnot
        txtMDBSaveFolder.Text = ViewerForm.SAVE_DB_FILE
        txtMDWSaveFolder.Text = ViewerForm.SAVE_MDW_FILE
        txtMDBJmeno.Text = ViewerForm.SAVE_MDW_NAME
        txtMDBHeslo.Text = ViewerForm.SAVE_MDW_PASS
    End Sub


    Private Sub btnSelMDBSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDBSaveFolder.Click
        ' Both browse buttons share one OpenFileDialog, so filter, title and file name are reset
        ' on every click.
        OpenFileDialog.Filter = "Microsoft Access (*.mdb)|*.mdb"
        OpenFileDialog.Title = ViewerForm.MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", ViewerForm.MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        ' On cancel the text box keeps its previous path.
        If (OpenFileDialog.ShowDialog() = DialogResult.OK) Then
            Dim FileName As String
            FileName = OpenFileDialog.FileName
            txtMDBSaveFolder.Text = FileName
        End If
    End Sub

    Private Sub btnSelMDWSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDWSaveFolder.Click
        OpenFileDialog.Filter = "(*.mdw)|*.mdw"
        OpenFileDialog.Title = ViewerForm.MainForm.LNG.LoadString("SelectDBW", "Vybrat informační soubor pracovní skupiny", ViewerForm.MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        If (OpenFileDialog.ShowDialog() = DialogResult.OK) Then
            Dim FileName As String
            FileName = OpenFileDialog.FileName
            txtMDWSaveFolder.Text = FileName
        End If
    End Sub
End Class
