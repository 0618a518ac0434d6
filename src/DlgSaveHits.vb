' A dialog for choosing how data is saved: not at all, into an MDB file or into a TXT file, with
' the MDW file, name and password that go with the MDB. DlgSaveHits_Load copies the current values
' from MainForm into the controls. cbUkladat_SelectedIndexChanged shows only the group box for the
' chosen mode. The three browse buttons fill their text boxes with a path relative to the program
' folder. OK_Button_Click writes everything back to MainForm and the ini file, and asks MainForm
' to prepare the file for the chosen mode. MainForm must be assigned before the form loads,
' because every handler dereferences it.
Option Explicit On

Imports System.IO

Public Class DlgSaveHits
    '''Declaration of shlwapi.dll for make relative path to file or folder
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = 16
    ''' <summary>
    ''' Declare Auto lets the runtime choose the ANSI or Unicode entry point. The result is written
    ''' into the StringBuilder, so callers allocate 260 characters for it.
    ''' </summary>
    Declare Auto Function PathRelativePathTo Lib "shlwapi.dll" _
       (ByVal pszPath As System.Text.StringBuilder, _
       ByVal pszFrom As String, ByVal dwAttrFrom As Integer, _
       ByVal pszTo As String, ByVal dwAttrTo As Integer) As Boolean

    '''Form des Stammfensters
    Friend MainForm As ATarget
    ''' <summary>
    ''' Settings are persisted in a fixed order: MDW values first, then the mode flags, then the MDB
    ''' and TXT paths. An early Return leaves the dialog open with no DialogResult, but the MDW
    ''' values and the mode flag set before the failure stay written.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        MainForm.SAVE_MDW_FILE = txtMDWSaveFolder.Text
        MainForm.WriteToIni("MdwFile", MainForm.SAVE_MDW_FILE)

        MainForm.SAVE_MDW_NAME = txtMDBJmeno.Text
        MainForm.WriteToIni("MdwName", MainForm.SAVE_MDW_NAME)

        MainForm.SAVE_MDW_PASS = txtMDBHeslo.Text
        ' The password goes to the ini only after Coding64.Base64_Encode. MainForm.SAVE_MDW_PASS
        ' keeps the text exactly as typed.
        Dim base64Coding As New Coding64
        MainForm.WriteToIni("MdwPass", base64Coding.Base64_Encode(MainForm.SAVE_MDW_PASS))
        base64Coding = Nothing

        ' Index 1 is MDB and index 2 is TXT. This follows the order in which DlgSaveHits_Load adds
        ' the items. Only the chosen mode stays on; index 0 saves nothing.
        MainForm.UkladatMDBData = 0
        MainForm.UkladatTXTData = 0
        If cbUkladat.SelectedIndex = 1 Then
            MainForm.UkladatMDBData = 1
            ' If the results file cannot be created or the target configuration cannot be written,
            ' the handler stops here, and UkladatMDBData is already 1.
            If (MainForm.VytvorNovySouborVysledky(txtMDBSaveFolder.Text) = False) Then
                ' chyba Pri vytvoření nového souboru pro zapisování dat ATarget
                Return
            End If
            If (MainForm.UlozKonfTerce(txtMDBSaveFolder.Text, MainForm.ROZMER_TERCE.ToString) = False) Then
                ' chyba zapsani konfiguraci terce
                Return
            End If
        End If
        ' The MDB path is stored in every mode, so a path typed while another mode is selected is
        ' kept for later.
        MainForm.SAVE_MDB_FILE = txtMDBSaveFolder.Text
        MainForm.WriteToIni("MdbFile", MainForm.SAVE_MDB_FILE)

        If cbUkladat.SelectedIndex = 2 Then
            MainForm.UkladatTXTData = 1
            If (MainForm.VytvorNovySouborVysledky(txtTXTSaveFolder.Text) = False) Then
                ' chyba Pri vytvoření nového souboru pro zapisování dat ATarget
                Return
            End If
            If (MainForm.UlozKonfTerce(txtTXTSaveFolder.Text, MainForm.ROZMER_TERCE.ToString) = False) Then
                ' chyba zapsani konfiguraci terce
                Return
            End If
        End If
        MainForm.SAVE_TXT_FILE = txtTXTSaveFolder.Text
        MainForm.WriteToIni("TXTFile", MainForm.SAVE_TXT_FILE)

        ' This is reached only when the chosen mode's file steps succeed, or when no file mode is
        ' active.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelTXTSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelTXTSaveFolder.Click
        ' This dialog is used to name a save target, not only to open one. With CheckFileExists
        ' and CheckPathExists off, a new file or folder name is accepted.
        OpenFileDialog.Filter = "Text (*.txt)|*.txt"
        If (txtTXTSaveFolder.Text.Length > 0) Then
            OpenFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(txtTXTSaveFolder.Text)
        End If
        ' An empty text box gives an empty extension here, and InitialDirectory stays as it was
        ' because of the length check above.
        OpenFileDialog.DefaultExt = System.IO.Path.GetExtension(txtTXTSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""
        If (OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim txtDBFile As String = OpenFileDialog.FileName
            Dim success As Boolean
            Dim relPath As System.Text.StringBuilder
            Dim appFolder As String = Application.ExecutablePath
            appFolder = System.IO.Path.GetDirectoryName(appFolder)
            relPath = New System.Text.StringBuilder(260)
            ' Both ends are passed with the directory attribute. For example, with the program in
            ' C:\App and C:\App\data\hits.txt chosen, relPath becomes .\data\hits.txt.
            success = PathRelativePathTo(relPath, appFolder, FILE_ATTRIBUTE_DIRECTORY, txtDBFile, FILE_ATTRIBUTE_DIRECTORY)
            ' When no relative path can be formed, for example for a file on another drive, the
            ' absolute path from the dialog is kept.
            If success Then
                txtDBFile = relPath.ToString
            End If
            txtTXTSaveFolder.Text = txtDBFile
        End If
    End Sub

    Private Sub btnSelMDBSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDBSaveFolder.Click
        OpenFileDialog.Filter = "Microsoft Access (*.mdb)|*.mdb"
        If (txtMDBSaveFolder.Text.Length > 0) Then
            OpenFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(txtMDBSaveFolder.Text)
        End If
        OpenFileDialog.DefaultExt = System.IO.Path.GetExtension(txtMDBSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""
        If (OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim txtDBFile As String = OpenFileDialog.FileName
            Dim success As Boolean
            Dim relPath As System.Text.StringBuilder
            Dim appFolder As String = Application.ExecutablePath
            appFolder = System.IO.Path.GetDirectoryName(appFolder)
            relPath = New System.Text.StringBuilder(260)
            ' Same conversion as in the TXT browse handler: paths relative to the program folder
            ' where possible, otherwise absolute.
            success = PathRelativePathTo(relPath, appFolder, FILE_ATTRIBUTE_DIRECTORY, txtDBFile, FILE_ATTRIBUTE_DIRECTORY)
            If success Then
                txtDBFile = relPath.ToString
            End If
            txtMDBSaveFolder.Text = txtDBFile
        End If
    End Sub

    Private Sub btnSelMDWSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDWSaveFolder.Click
        OpenFileDialog.Filter = "(*.mdw)|*.mdw"
        If (txtMDWSaveFolder.Text.Length > 0) Then
            OpenFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(txtMDWSaveFolder.Text)
        End If
        OpenFileDialog.DefaultExt = System.IO.Path.GetExtension(txtMDWSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDBW", "Vybrat informační soubor pracovní skupiny", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""
        If (OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Dim txtDBFile As String = OpenFileDialog.FileName
            Dim success As Boolean
            Dim relPath As System.Text.StringBuilder
            Dim appFolder As String = Application.ExecutablePath
            appFolder = System.IO.Path.GetDirectoryName(appFolder)
            relPath = New System.Text.StringBuilder(260)
            ' The MDW path is made relative to the program folder in the same way as the MDB and
            ' TXT paths.
            success = PathRelativePathTo(relPath, appFolder, FILE_ATTRIBUTE_DIRECTORY, txtDBFile, FILE_ATTRIBUTE_DIRECTORY)
            If success Then
                txtDBFile = relPath.ToString
            End If
            txtMDWSaveFolder.Text = txtDBFile
        End If
    End Sub

    Private Sub DlgSaveHits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order of these three Add calls fixes the indexes that OK_Button_Click and
        ' cbUkladat_SelectedIndexChanged test.
        cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveNone", "neukládat", MainForm.LANG_ID))
        cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveMDB", "MDB databáze", MainForm.LANG_ID))
        cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveTXT", "TXT databáze", MainForm.LANG_ID))

        ' Setting SelectedIndex also raises cbUkladat_SelectedIndexChanged, which sets the group
        ' visibility again. If both flags are 1, the TXT check runs last and index 2 wins.
        cbUkladat.SelectedIndex = 0
        If (MainForm.UkladatMDBData = 1) Then
            cbUkladat.SelectedIndex = 1
            grpUkladaniMDB.Visible = True
            grpUkladaniTXT.Visible = False
        Else
            grpUkladaniMDB.Visible = False
        End If

        If (MainForm.UkladatTXTData = 1) Then
            cbUkladat.SelectedIndex = 2
            grpUkladaniMDB.Visible = False
            grpUkladaniTXT.Visible = True
        Else
            grpUkladaniTXT.Visible = False
        End If

        txtMDBSaveFolder.Text = MainForm.SAVE_MDB_FILE
        txtMDWSaveFolder.Text = MainForm.SAVE_MDW_FILE
        txtMDBJmeno.Text = MainForm.SAVE_MDW_NAME
        txtMDBHeslo.Text = MainForm.SAVE_MDW_PASS

        txtTXTSaveFolder.Text = MainForm.SAVE_TXT_FILE
    End Sub

    Private Sub cbUkladat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUkladat.SelectedIndexChanged
        ' Index -1, when nothing is selected, matches no case and leaves both groups as they were.
        Select Case cbUkladat.SelectedIndex
            Case 0
                grpUkladaniMDB.Visible = False
                grpUkladaniTXT.Visible = False
            Case 1
                grpUkladaniMDB.Visible = True
                grpUkladaniTXT.Visible = False
            Case 2
                grpUkladaniMDB.Visible = False
                grpUkladaniTXT.Visible = True
        End Select
    End Sub
End Class
