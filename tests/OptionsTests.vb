
''' <summary>
''' Drives the program's options dialog and checks what it applies to the main form and writes to
''' the ini. OpenOptions clicks the Options menu item through BeginInvoke so the menu's handler runs
''' on the form's own thread, and App.Dialog then gets the open dialog. Each test changes controls
''' only inside OnForm, so they are touched on their own thread, and stops the program in Finally.
''' The ini is read after App.Stop. Refused feeds one text box a value and reports the error its
''' validation set.
''' </summary>
Public Class OptionsTests
    Friend Shared Function OpenOptions(ByVal main As Global.ATarget.ATarget) As DlgVolby
        ' BeginInvoke rather than a direct click: the click opens a modal dialog, so a synchronous
        ' call would not return until the dialog closed, and the test could never reach
        ' App.Dialog.
        main.BeginInvoke(New MethodInvoker(AddressOf main.MenuOptions.PerformClick))
        Return App.Dialog(Of DlgVolby)()
    End Function

    <Fact>
    Sub AValueChangedOnEachTabIsAppliedAndWrittenToTheIni()
        ' The simulated target takes this port, and port + 1 becomes the time server's port
        ' further down.
        Dim port = App.FreePort()
        Dim txt = Path.Combine(App.Folder, "options", "hits.txt")
        ' Deleting the folder first means the File.Exists check at the end passes only if the
        ' program made the folder itself.
        If Directory.Exists(Path.GetDirectoryName(txt)) Then Directory.Delete(Path.GetDirectoryName(txt), True)
        ' The simulated target has no scripted shots; it only needs to answer the search that
        ' follows OK.
        Dim dev = App.Device("", "-p " & port)
        Dim main = App.Start()
        Try
            Dim dlg = OpenOptions(main)
            OnForm(dlg, Sub()
                            ' List index 1 is read back below as LANG_ID 2 and English captions
                            ' such as &File.
                            dlg.cbLanguage.SelectedIndex = 1
                            dlg.chbPomocneVypisySouradnice.Checked = True
                            dlg.chbShooterName.Checked = True
                            dlg.txtPrumNaboje.Text = "5.5"
                            dlg.rbTCPComm.Checked = True
                            dlg.txtIP.Text = "127.0.0.1"
                            dlg.txtPort.Text = port.ToString()
                            dlg.rbVypnutyZvuk.Checked = True
                            dlg.rbModeZavod.Checked = True
                            dlg.txtTime1.Text = "30"
                            dlg.chbPCjeServer.Checked = True
                            dlg.txtTimeServerPort.Text = (port + 1).ToString()
                            ' Index 2 is read back as UkladatTXTData 1; the third test shows it
                            ' brings up the text-saving group.
                            dlg.cbUkladat.SelectedIndex = 2
                            dlg.txtTXTSaveFolder.Text = txt
                        End Sub)
            ' OK is also pressed through BeginInvoke, because its handler may show message boxes;
            ' the polling loop below closes them.
            dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.OK_Button.PerformClick))
            ' The folder for the text file is created on the way; then the target is searched
            ' over TCP and found, and the dialog disposed.
            WaitFor(Function()
                        App.CloseDialogs()
                        Return dlg.IsDisposed
                    End Function)
            ' With no -a option the simulated target answers as address 1, where the -a 7 target
            ' in TargetTests shows 7.
            Assert.Equal("1", OnForm(main, Function() main.lblTargetAdd.Text))
            ' This checks seven values at once: LANG_ID 2, diameter 5.5, TCP, MODE 1 from
            ' rbModeZavod, CAS1 30 from txtTime1, TimeServer 1 from chbPCjeServer and
            ' UkladatTXTData 1 from cbUkladat index 2.
            Assert.Equal(Tuple.Create(2, 5.5, "TCP", 1, 30, 1, 1),
                         Tuple.Create(main.LANG_ID, main.Prumer_naboje, main.KOMUNIKACE, main.MODE, main.CAS1, main.TimeServer, main.UkladatTXTData))
            Assert.Equal("&File", OnForm(main, Function() main.MenuFile.Text))
            ' The new language and the coordinate columns in one OK: all eight captions, no error.
            Assert.Equal({"Row", "Hit", "Score", "Time between hits", "Hit time", "Gun number", "Hit X", "Hit Y"},
                         OnForm(main, Function() main.TabZasahy.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray()))
            Assert.DoesNotContain(App.Shown, Function(t) t.StartsWith("Error in"))
            Assert.True(File.Exists(txt))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
        Dim ini = File.ReadAllText(App.Ini)
        ' These are substring checks only, so each key=value may stand anywhere in the file;
        ' ZvukPovolen=0 comes from rbVypnutyZvuk.
        For Each kv In {"LangID=2", "UkazatJmeno=1", "PrumStrely=5.5", "Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port, "ZvukPovolen=0",
                        "Mode=1", "SelTime1=30", "TimeServer=1", "PortTimeServer=" & (port + 1), "UkladatTXTData=1", "TXTFile=" & txt}
            Assert.Contains(kv, ini)
        Next
    End Sub

    <Fact>
    Sub AnUnnamedTargetIsListedByItsFileAndTextSavingWaitsForAChosenTarget()
        ' The file carries a picture and a size but no name, so the list must show it by its file
        ' name.
        Dim unnamed = Path.Combine(App.Folder, "unnamed.terc")
        File.WriteAllText(unnamed, "<TERC imgfile=""treninkovy.png"" size=""170"" />")
        Dim txt = Path.Combine(App.Folder, "options", "nontarget.txt")
        ' The folder exists beforehand, so the only thing left to hold OK back is that no target
        ' is chosen.
        Directory.CreateDirectory(Path.GetDirectoryName(txt))
        ' The target file set by another path than the list's: no target is chosen in the list.
        Dim main = App.Start("TercSoubor=./treninkovy.terc")
        Try
            Dim dlg = OpenOptions(main)
            Assert.Contains("unnamed.terc", OnForm(dlg, Function() dlg.cbTarget.Items.Cast(Of String).ToArray()))
            ' The Load handler went on past the target list to the languages.
            Assert.Equal(-1, OnForm(dlg, Function() dlg.cbTarget.SelectedIndex))
            Assert.True(OnForm(dlg, Function() dlg.cbLanguage.Items.Count) > 0)
            OnForm(dlg, Sub()
                            dlg.cbUkladat.SelectedIndex = 2
                            dlg.txtTXTSaveFolder.Text = txt
                            ' A direct click works here, because the handler returns with the
                            ' dialog still open; the next line fails if it closed.
                            dlg.OK_Button.PerformClick()
                        End Sub)
            Assert.False(dlg.IsDisposed)
            OnForm(dlg, Sub() dlg.Cancel_Button.PerformClick())
            WaitFor(Function() dlg.IsDisposed)
        Finally
            App.Stop(main)
            ' The extra target file is removed so it does not stay in App.Folder for other tests.
            File.Delete(unnamed)
        End Try
    End Sub

    ''' <summary>Types the text into the box and leaves it: the box's Validating runs.</summary>
    Private Shared Function Refused(ByVal dlg As DlgVolby, ByVal box As TextBox, ByVal text As String) As String
        ' Setting Text alone runs no validation. OnValidating is protected, so it is called
        ' through reflection, and the handler sets Cancel on this fresh CancelEventArgs.
        box.Text = text
        Dim e As New ComponentModel.CancelEventArgs()
        box.GetType().GetMethod("OnValidating", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, {e})
        ' An accepted value gives an empty string even if an older error is still set; for
        ' example, 70000 in txtPort cancels and gives the port error.
        Return If(e.Cancel, dlg.ErrorProvider1.GetError(box), "")
    End Function

    <Fact>
    Sub BadValuesAreRefusedAndTheChoicesShowTheirFields()
        Dim main = App.Start()
        Try
            Dim dlg = OpenOptions(main)
            Dim errors = OnForm(dlg, Function()
                                         dlg.rbTCPComm.Checked = True
                                         ' TCP and the client time mode are chosen first, so the
                                         ' boxes validated below are the ones these choices
                                         ' enable.
                                         dlg.chbPCneniServer.Checked = True
                                         Return {Refused(dlg, dlg.txtPort, "70000"), Refused(dlg, dlg.txtIPTimeServer, "127.0.0.x"),
                                                 Refused(dlg, dlg.txtTimeServerPort2, "65536"), Refused(dlg, dlg.txtPrumNaboje, "-1")}
                                     End Function)
            Assert.Equal("Port není správně zadaný!", errors(0))
            ' StartsWith leaves room for more text after the fixed part of the message.
            Assert.StartsWith("IP adresa nemá správný formát!", errors(1))
            Assert.Equal("Port není správně zadaný!", errors(2))
            Assert.StartsWith("Číslo nemá správný formát!", errors(3))
            ' The client time mode enables the server's address and port, not this computer's port.
            Assert.True(OnForm(dlg, Function() dlg.txtIPTimeServer.Enabled AndAlso dlg.txtTimeServerPort2.Enabled AndAlso
                                               Not dlg.txtTimeServerPort.Enabled AndAlso Not dlg.chbPCjeServer.Checked))
            Assert.True(OnForm(dlg, Function()
                                        ' The save tab is selected first, because Visible reads
                                        ' False for controls on a tab that is not shown.
                                        dlg.TabMain.SelectedTab = dlg.TabSave
                                        dlg.cbUkladat.SelectedIndex = 2
                                        Return dlg.grpUkladaniTXT.Visible AndAlso Not dlg.grpUkladaniMDB.Visible
                                    End Function))
            OnForm(dlg, Sub() dlg.Cancel_Button.PerformClick())
            WaitFor(Function() dlg.IsDisposed)
        Finally
            App.Stop(main)
        End Try
    End Sub
End Class
