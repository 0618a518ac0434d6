Public Class SavingTests
    Private Shared Function Queue(ByVal main As Global.ATarget.ATarget) As Object
        Return main.GetType().GetField("ZASAHYDB", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main)
    End Function

    '''<summary>Two hits of round 1, then, the round edited to 2, one hit of round 2.</summary>
    Private Shared Sub ShootTwoRounds(ByVal main As Global.ATarget.ATarget)
        CallForm(main, "PridejZasah", 159, 159, 1, 64)
        CallForm(main, "PridejZasah", 175, 159, 1, 64)
        App.Edit(main.lblKolo, main.txtKolo, "2")
        CallForm(main, "PridejZasah", 230, 159, 1, 64)
    End Sub

    '''<summary>Starts the program with these settings against a simulated target over TCP.</summary>
    Private Shared Function StartWithTarget(ByRef dev As Process, ByVal ParamArray settings() As String) As Global.ATarget.ATarget
        Dim port = App.FreePort()
        dev = App.Device("", "-p " & port)
        Return App.Start(settings.Concat({"Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port}).ToArray())
    End Function

    '''<summary>A connection of the program's own database layer (the Jet stand-in here).</summary>
    Private Shared Function Connect(ByVal source As String) As Object
        Dim conn = Activator.CreateInstance(GetType(Global.ATarget.ATarget).Assembly.GetType("System.Data.OleDb.OleDbConnection"), "Data Source=" & source)
        conn.Open()
        Return conn
    End Function

    '''<summary>The rounds of the first session in the viewer's tree, and the rows of its grid.</summary>
    Private Shared Function Shown(ByVal viewer As DlgViewer) As String
        Return OnForm(viewer, Function()
                                  Dim n = viewer.tvSeznam.Nodes
                                  For i = 1 To 3
                                      If n.Count = 0 Then Return ""
                                      n = n(0).Nodes
                                  Next
                                  Return String.Join(",", n.Cast(Of TreeNode).Select(Function(r) r.Tag)) & " rows " & viewer.TabZasahy.Rows.Count
                              End Function)
    End Function

    '''<summary>
    ''' In the viewer: day, place, session and both rounds (the session chosen, as it has two
    ''' rounds); the second round chosen shows its hit; deleted (Yes), the first round is left and
    ''' the grid emptied.
    '''</summary>
    Private Shared Sub ViewAndDeleteSecondRound(ByVal main As Global.ATarget.ATarget)
        main.BeginInvoke(New MethodInvoker(AddressOf main.MenuViewer.PerformClick))
        Dim viewer = App.Dialog(Of DlgViewer)()
        WaitFor(Function() Shown(viewer) = "1,2 rows 0")
        OnForm(viewer, Sub() viewer.tvSeznam.SelectedNode = viewer.tvSeznam.Nodes(0).Nodes(0).Nodes(0).Nodes(1))
        Assert.Equal("1,2 rows 1", Shown(viewer))
        App.Raise(viewer.tvSeznam, "OnEnter", EventArgs.Empty)
        viewer.BeginInvoke(New MethodInvoker(AddressOf viewer.MenuViewerDeleteSelDB.PerformClick))
        WaitFor(Function()
                App.CloseDialogs()
                Return Shown(viewer) = "1 rows 0"
                End Function)
        OnForm(viewer, Sub() viewer.Close())
        WaitFor(Function() viewer.IsDisposed)
    End Sub

    <Fact>
    Sub CreateMDBFileMakesTheTablesAndAMissingColumnIsAdded()
        Dim mdb = Path.Combine(App.Folder, "new.mdb")
        File.Delete(mdb)
        Dim main = App.Start()
        Try
            CallForm(main, "CreateMDBFile", mdb, "", "", "")
            Dim conn = Connect(mdb)
            ' 0: the column is there; a missing one is added by the given SQL, then found.
            Assert.Equal(0L, CallForm(main, "KontrolaSloupceMDB", conn, "TargetConf", "HitIs", "SELECT 1 FROM NoSuchTable"))
            Assert.Equal(-2147217904L, CallForm(main, "KontrolaMDBExecute", conn, "SELECT TOP 1 Note FROM Hits"))
            Assert.Equal(0L, CallForm(main, "KontrolaSloupceMDB", conn, "Hits", "Note", "ALTER TABLE Hits ADD Note int default 0"))
            Assert.Equal(0L, CallForm(main, "KontrolaMDBExecute", conn, "SELECT TOP 1 Note FROM Hits"))
            Assert.Equal(-2147217865L, CallForm(main, "KontrolaMDBExecute", conn, "SELECT TOP 1 ID FROM NoSuchTable"))
            conn.Close()
            ' A database that cannot be made (a folder has its name) is an error for the caller.
            Dim folder = Path.Combine(App.Folder, "folder.mdb")
            Directory.CreateDirectory(folder)
            Assert.ThrowsAny(Of Exception)(Sub() CallForm(main, "CreateMDBFile", folder, "", "", ""))
        Finally
            App.Stop(main)
        End Try
    End Sub

    <Fact>
    Sub TheSaveThreadWritesEachHitToTheMdbAndTheViewerShowsAndDeletesARound()
        Dim mdb = Path.Combine(App.Folder, "hits.mdb")
        File.Delete(mdb)
        Dim dev As Process = Nothing
        Dim main = StartWithTarget(dev, "Mode=1", "AktivacePrvnimZasahem=1", "UkladatMDBData=1", "MdbFile=" & mdb)
        Try
            ShootTwoRounds(main)
            ' The save thread writes the queued hits, then drops the queue.
            WaitFor(Function() Queue(main) Is Nothing)
            ViewAndDeleteSecondRound(main)
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
        Dim hits As New DataTable()
        Dim adapter = Activator.CreateInstance(GetType(Global.ATarget.ATarget).Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "SELECT Round, LineNum, Points, Hit, X, ActTime FROM Hits ORDER BY ID", Connect(mdb))
        adapter.Fill(hits)
        Assert.Equal({"1 1 10 1 159", "1 2 9 1 175"}, hits.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Take(5))))
        Assert.Equal(Date.Today, CDate(hits.Rows(0)("ActTime")).Date)
    End Sub

    <Fact>
    Sub AtStartTheQueuedHitsAreSavedToATextFileThatTheViewerShowsAndDeletesARoundFrom()
        Dim txt = Path.Combine(App.Folder, "txt", "hits.txt")
        If Directory.Exists(Path.GetDirectoryName(txt)) Then Directory.Delete(Path.GetDirectoryName(txt), True)
        Dim mdb = Path.Combine(App.Folder, "txt.mdb")
        File.Delete(mdb)
        Dim dev As Process = Nothing
        Dim main = StartWithTarget(dev, "Mode=1", "AktivacePrvnimZasahem=1", "ZeptatNaUlozeni=1", "MdbFile=" & mdb)
        Try
            ShootTwoRounds(main)
            ' Saving to the MDB switched on meanwhile (as Options does); the text file chosen at
            ' START is then the only one written.
            main.UkladatMDBData = 1
            ' START asks whether to save the previous hits (Yes), then where; the folder is made.
            main.BeginInvoke(New MethodInvoker(AddressOf main.MenuActionStart.PerformClick))
            Dim dlg = App.Dialog(Of DlgSaveHits)()
            OnForm(dlg, Sub()
                            dlg.cbUkladat.SelectedIndex = 2
                            dlg.txtTXTSaveFolder.Text = txt
                        End Sub)
            dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.OK_Button.PerformClick))
            WaitFor(Function()
                        App.CloseDialogs()
                        Return Queue(main) Is Nothing
                    End Function)
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
        ' The viewer reads the file through the text driver.
        main = App.Start("UkladatTXTData=1", "TXTFile=" & txt)
        Try
            ViewAndDeleteSecondRound(main)
            ' A file that is no picture, chosen as the target's picture, is refused; the old stays.
            main.BeginInvoke(New MethodInvoker(AddressOf main.MenuViewer.PerformClick))
            Dim viewer = App.Dialog(Of DlgViewer)()
            Dim picture = OnForm(viewer, Function() viewer.pbTarget.Image)
            Dim answered = App.Shown.Count
            ' The dialog opens in the database's folder; Mono's dialog hangs when it is closed
            ' while it makes the thumbnail of a picture there, so the folder is left without one.
            File.Delete(Path.Combine(App.Folder, "txt", "treninkovy.png"))
            viewer.BeginInvoke(New MethodInvoker(AddressOf viewer.MenuViewerChanegImg.PerformClick))
            Dim chooser = CType(GetType(CommonDialog).GetField("form", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(viewer.OpenFileDialog), Form)
            WaitFor(Function() chooser.Visible)
            Dim field = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(viewer.OpenFileDialog)
            OnForm(chooser, Sub()
                                CType(field("fileNameComboBox"), ComboBox).Text = Path.Combine(App.Folder, "lang.txt")
                                CType(field("openSaveButton"), Button).PerformClick()
                            End Sub)
            WaitFor(Function()
                        App.CloseDialogs()
                        Return App.Shown.Count > answered AndAlso OnForm(viewer, Function() viewer.Enabled)
                    End Function)
            Assert.Same(picture, OnForm(viewer, Function() viewer.pbTarget.Image))
            Assert.Equal(400, picture.Width)
            OnForm(viewer, Sub() viewer.Close())
        Finally
            App.Stop(main)
        End Try
        Assert.False(File.Exists(mdb))
        Assert.Equal(3, File.ReadAllLines(txt).Length)
        Assert.Contains("1" & vbTab & "treninkovy.png" & vbTab, File.ReadAllText(Path.Combine(App.Folder, "txt", "hits_TargetConf.txt")))
    End Sub
End Class
