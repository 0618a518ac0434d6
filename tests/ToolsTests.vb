Imports System.Net
Imports System.Net.Sockets
Imports System.Drawing.Printing

''' <summary>
''' Covers the sound, time synchronisation and printing tools. Time tests start Daytime's server and
''' always end it and the program in Finally; the clock test sets the machine clock back from
''' Date.UtcNow.
''' </summary>
Public Class ToolsTests
    <Fact>
    Sub OptionsListTheSavedSoundThatPlaysOnlyAsAWaveFileAndOnlyWhileSoundIsOn()
        Dim log = Path.Combine(App.Folder, "atarget.log")
        File.Delete(log)
        Dim port = App.FreePort()
        Dim dev = App.Device("", "-p " & port)
        Dim main = App.Start("Diag=1", "Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port)
        Try
            ' The sound list holds the bare file names, the saved one selected; its test button
            ' plays that file, and so does a hit after OK.
            Dim dlg = OptionsTests.OpenOptions(main)
            ' The sound list holds bare file names, and the saved choice comes back selected.
            Assert.Equal("zasah.wav", OnForm(dlg, Function() dlg.cbZasahPachatele.SelectedItem))
            ' The full path is built from SOUND_DIR and the box's text; each PrehrajZvuk call here
            ' passes 1 as its second argument.
            Dim wav = main.SOUND_DIR & "\" & OnForm(dlg, Function() dlg.cbZasahPachatele.Text)
            ' True means the file was played.
            Assert.True(OnForm(main, Function() main.PrehrajZvuk(wav, 1)))
            dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.OK_Button.PerformClick))
            WaitFor(Function()
                        App.CloseDialogs()
                        Return dlg.IsDisposed
                    End Function)
            CallForm(main, "PridejZasah", 159, 159, 1, 64)
            ' After OK, a hit plays the selected sound, and the log shows Prehravam... when it
            ' does.
            WaitFor(Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains("Prehravam..."))
            ' False for a file that does not exist, and on the next line for a file that exists
            ' but is no wave file.
            Assert.False(OnForm(main, Function() main.PrehrajZvuk(main.SOUND_DIR & "\missing.wav", 1)))
            Assert.False(OnForm(main, Function() main.PrehrajZvuk(main.SOUND_DIR & "\lang.txt", 1)))
            main.ZVUK_POVOLEN = 0
            ' With ZVUK_POVOLEN 0, even the valid wave gives False.
            Assert.False(OnForm(main, Function() main.PrehrajZvuk(wav, 1)))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Sub TimeClientSetsTheClockFromTheServerAndTheTimeServerServesIt()
        ' A time server of the test's own, on 127.0.0.1, in the layout that Daytime reads.
        Dim server As New TcpListener(IPAddress.Loopback, 0)
        server.Start()
        Dim port = CType(server.LocalEndpoint, IPEndPoint).Port
        ' Only one client is accepted: the program connects once as a time client, gets the reply
        ' and is disconnected.
        server.BeginAcceptTcpClient(Sub(r)
                                        Using c = server.EndAcceptTcpClient(r)
                                            ' The asserts below read this reply as 2031-05-06
                                            ' 07:08:09; the year 2031 lets the wait tell the set
                                            ' clock from the real one.
                                            Dim b = Text.Encoding.ASCII.GetBytes(" 62977 31-05-06 07:08:09 50 0 0 123.0 UTC(NIST) * ")
                                            c.GetStream().Write(b, 0, b.Length)
                                        End Using
                                    End Sub, Nothing)
        Dim main = App.Start("TimeServer=2", "IPTimeServer=127.0.0.1", "PortTimeClient=" & port)
        Try
            ' The program, a time client, sets its clock; its own time server then serves it.
            Daytime.StartTimeServer(port + 1)
            Dim served As Date
            WaitFor(Function()
                        served = Daytime.GetTime("127.0.0.1", port + 1)
                        Return served.Year = 2031
                    End Function)
            Assert.Equal(New Date(2031, 5, 6), served.Date)
            ' The upper bound, 21 s past 07:08:09, allows for the time that has passed since the
            ' clock was set.
            Assert.InRange(served.TimeOfDay, New TimeSpan(0, 7, 8, 9), New TimeSpan(0, 7, 8, 30))
        Finally
            Daytime.EndTimeServer()
            ' Puts the machine clock back to real UTC whatever the outcome.
            Daytime.SetWindowsClock(Date.UtcNow)
            server.Stop()
            App.Stop(main)
        End Try
    End Sub

    <Fact>
    Sub TimeSynchronisationWithoutAServerOrWithAnotherReplyFailsAndTheServerOutlivesAClientGoneEarly()
        ' A server of the test's own that answers each client in another layout (the program's
        ' synchronisation thread may be a client too).
        Dim other As New TcpListener(IPAddress.Loopback, 0)
        other.Start()
        ' Declared as Nothing first so the lambda can pass itself to BeginAcceptTcpClient and
        ' serve every next client.
        Dim answer As AsyncCallback = Nothing
        answer = Sub(r)
                     Try
                         Using c = other.EndAcceptTcpClient(r)
                             ' Three bytes, not in the daytime layout.
                             c.GetStream().Write({65, 66, 67}, 0, 3)
                         End Using
                         other.BeginAcceptTcpClient(answer, Nothing)
                     Catch ex As Exception
                         ' Stopped.
                     End Try
                 End Sub
        other.BeginAcceptTcpClient(answer, Nothing)
        ' The test runs no server on port 9, so the first synchronisation gets no answer and
        ' returns 0.
        Dim main = App.Start("TimeServer=2", "IPTimeServer=127.0.0.1", "PortTimeClient=9")
        Try
            Assert.Equal(0, App.CallForm(main, "SynchronizujCas"))
            main.PortTimeClient = CType(other.LocalEndpoint, IPEndPoint).Port
            ' The three-byte reply also gives 0.
            Assert.Equal(0, App.CallForm(main, "SynchronizujCas"))
            Dim port = App.FreePort()
            Daytime.StartTimeServer(port)
            Dim served As Date
            WaitFor(Function()
                        served = Daytime.GetTime("127.0.0.1", port)
                        Return served > Date.MinValue
                    End Function)
            ' The served time must be within a minute of real UTC.
            Assert.InRange(served, Date.UtcNow.AddMinutes(-1), Date.UtcNow.AddMinutes(1))
            ' Clients that reset their connection at once; the next client is still served.
            For i = 1 To 200
                Dim gone As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                ' Linger on with a timeout of 0 makes Close reset the connection at once; 200 such
                ' clients check that the server keeps accepting.
                gone.LingerState = New LingerOption(True, 0)
                gone.Connect(IPAddress.Loopback, port)
                gone.Close()
            Next
            Using c As New TcpClient("127.0.0.1", port)
                ' The timeout bounds the read, so a server that has stopped answering fails the
                ' test instead of hanging it.
                c.ReceiveTimeout = 5000
                Assert.Contains("UTC(NIST)", New StreamReader(c.GetStream()).ReadToEnd())
            End Using
        Finally
            Daytime.EndTimeServer()
            other.Stop()
            App.Stop(main)
        End Try
    End Sub

    <Fact>
    Sub PrintingDrawsTheSampleTemplateWithTheHitsAndAPrintAfterAPreviewReachesThePrinter()
        Dim main = App.Start("PrintTemplate=vzor.prn", "LastName=Jan Novak")
        Try
            App.CallForm(main, "PridejZasah", 159, 159, 1, -1)
            App.CallForm(main, "PridejZasah", 180, 150, 1, -1)
            ' The page is drawn into an 850x1100 bitmap so its pixels can be checked; the margin
            ' and page bounds both span the whole bitmap.
            Dim page As New Bitmap(850, 1100)
            Using g = Graphics.FromImage(page)
                g.Clear(Color.White)
                Dim e As New PrintPageEventArgs(g, New Rectangle(0, 0, 850, 1100), New Rectangle(0, 0, 850, 1100), New PageSettings())
                OnForm(main, Sub() main.Tiskni(e, main.MyPrintDocument))
            End Using
            ' Target (black centre), the two shots (red) and the five texts.
            Assert.True(page.GetPixel(400, 412).R < 100)
            Assert.Equal(Color.Red.ToArgb(), page.GetPixel(400, 360).ToArgb())
            ' The second shot lies 21 right and 9 up of the first in target units, and 62 right
            ' and 26 up on the page, at about three pixels per unit.
            Assert.Equal(Color.Red.ToArgb(), page.GetPixel(462, 334).ToArgb())
            For Each box In {New Rectangle(50, 20, 700, 40), New Rectangle(50, 70, 700, 30), New Rectangle(50, 630, 340, 30), New Rectangle(410, 630, 340, 30), New Rectangle(50, 670, 700, 30)}
                ' Each box must hold at least one dark pixel, that is, drawn text; box.ToString
                ' names the box that fails.
                Assert.True(Enumerable.Range(box.Left, box.Width).Any(Function(x) Enumerable.Range(box.Top, box.Height).Any(Function(y) page.GetPixel(x, y).R < 100)), box.ToString())
            Next
            ' A preview, closed, then a print with the printer dialog's OK: a new job for the printer
            ' (CUPS numbers its jobs, e.g. "PDF-12 root 28672 ...").
            Dim lastJob = Function() Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) CInt(l.Split(" "c)(0).Split("-"c).Last())).DefaultIfEmpty(0).Max()
            Dim before = lastJob()
            main.BeginInvoke(New MethodInvoker(AddressOf main.menuPrintPreview.PerformClick))
            Dim preview = App.Dialog(Of PrintPreviewDialog)()
            ' Closed once the preview has drawn its page, as by a user; the menu's handler then
            ' ends, and the document is the printer's again.
            WaitFor(Function() main.MyPrintDocument.PrintController.IsPreview)
            ' Closed through BeginInvoke on the preview's own thread.
            preview.BeginInvoke(New MethodInvoker(AddressOf preview.Close))
            WaitFor(Function() Not main.MyPrintDocument.PrintController.IsPreview)
            main.BeginInvoke(New MethodInvoker(AddressOf main.menuDoPrint.PerformClick))
            ' The print dialog's form is read from CommonDialog's private field, so its OK button
            ' can be clicked.
            Dim printer = CType(GetType(CommonDialog).GetField("form", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main.MyPrintDialog), Form)
            WaitFor(Function() printer.Visible)
            printer.BeginInvoke(New MethodInvoker(AddressOf printer.AcceptButton.PerformClick))
            ' The print reached the printer once lpstat lists a job numbered above the one before.
            WaitFor(Function() lastJob() > before)
        Finally
            App.Stop(main)
        End Try
    End Sub
End Class
