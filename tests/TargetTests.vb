''' <summary>
''' Runs the program against a simulated target from App.Device, which is given a script of S lines
''' and options for the address (-a), the milliseconds between shots (-i) and a TCP port (-p) or
''' serial device (-s). The tests check how the target is found, how hits are scored and listed, and
''' how competition rounds, STOP, START, calibration and label editing behave. PridejZasah, called
''' through CallForm, feeds a hit without the device. Each test stops the program and kills the
''' device in Finally.
''' </summary>
Public Class TargetTests
    <Fact>
    Sub FoundOverTcpAndHitsAreScoredJudgedListedAndLogged()
        Dim port = App.FreePort()
        Dim log = Path.Combine(App.Folder, "atarget.log")
        File.Delete(log)
        ' The three shots lie on y 159 at x 159, 190 and 230, and their scores fall from 10. to
        ' 7.1 to 2. as x moves away from 159.
        Dim dev = App.Device("S 159 159 1 64" & vbLf & "S 190 159 2 64" & vbLf & "S 230 159 255 64" & vbLf, "-a 7 -i 300 -p " & port)
        ' With Diag=1 the program writes atarget.log, which is checked after it stops.
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port, "Diag=1")
        Try
            ' This is checked right after App.Start returns, so the search has finished by then,
            ' and -a 7 gives address 7.
            Assert.Equal("7", OnForm(main, Function() main.lblTargetAdd.Text))
            WaitFor(Function() OnForm(main, Function() main.TabZasahy.Rows.Count) = 3)
            ' Each row is flattened to its cell values joined by |, so prefix and suffix checks
            ' can cover the first and last columns.
            Dim rows = OnForm(main, Function() main.TabZasahy.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray())
            Assert.StartsWith("1|Zásah|10.", rows(0))
            ' The last column shows the third number of the shot line: 1 gives 1, while 255 on the
            ' third shot gives a dash.
            Assert.EndsWith("|1", rows(0))
            ' 7.1 lies below the hit limit of 7.3 points (ZasahJe).
            Assert.StartsWith("2|Nezásah|7.1|", rows(1))
            Assert.StartsWith("3|Nezásah|2.", rows(2))
            Assert.EndsWith("|-", rows(2))
            ' lblPoint holds the latest shot's score, the 2. of the third shot.
            Assert.StartsWith("2.", OnForm(main, Function() main.lblPoint.Text))
            ' Mono's label draws no text in less than one line's height.
            Assert.True(OnForm(main, Function() main.lblPoint.Height >= main.lblPoint.PreferredHeight))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
        Dim logged = File.ReadAllText(log)
        Assert.Contains("Nasel terc", logged)
        Assert.Contains("Prisly souradnice", logged)
    End Sub

    <Fact>
    Sub NoTargetIsFoundWhenNothingAnswers()
        ' The simulated target is stopped: its serial port opens, but nothing answers there.
        Dim dev = App.Device("", "-s /dev/ttyS9")
        ' SIGSTOP freezes the device process, so its serial device exists but never answers; Kill
        ' in Finally still ends it.
        Process.Start("kill", "-STOP " & dev.Id).WaitForExit()
        Dim main = App.Start("Komunikace=COM", "CommPort=/dev/ttyS9")
        Try
            ' The message is already recorded when App.Start returns, so the search has given up
            ' by then.
            Assert.Contains("Žádný terč nebyl nalezen!", App.Shown)
            Assert.Equal("?", OnForm(main, Function() main.lblTargetAdd.Text))
        Finally
            App.Stop(main)
            dev.Kill()
            File.Delete("/dev/ttyS9")
        End Try
    End Sub

    <Fact>
    Sub AShotFromAnotherTargetIsRefusedWithTheProgramsError()
        Dim port = App.FreePort()
        ' A sixth number, 9, on the shot line; the program shows its error number 9 and lists no
        ' row.
        Dim dev = App.Device("S 159 159 1 64 9" & vbLf, "-a 7 -i 300 -p " & port)
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port)
        Try
            WaitFor(Function()
                        App.CloseDialogs()
                        ' App.Shown is read under its lock, because message boxes may be recorded
                        ' while this loop runs.
                        SyncLock App.Shown
                            Return App.Shown.Any(Function(t) t.StartsWith("Chyba č.: 9"))
                        End SyncLock
                    End Function)
            Assert.Equal(0, OnForm(main, Function() main.TabZasahy.Rows.Count))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    Private Shared Function Leds(ByVal main As Global.ATarget.ATarget) As String
        ' The five LED Tags as digits, for example 11000 after two hits.
        Return OnForm(main, Function() String.Concat({main.Led1, main.Led2, main.Led3, main.Led4, main.Led5}.Select(Function(l) CInt(l.Tag))))
    End Function

    <Fact>
    Sub InACompetitionTheFirstShotStartsTheRoundEachHitLightsAnLedAndTheFifthHitEndsIt()
        Dim port = App.FreePort()
        Dim hit = "S 159 159 1 64" & vbLf
        ' The script is two hits at 159, a miss at 230, then three hits, 300 ms apart.
        Dim dev = App.Device(hit & hit & "S 230 159 1 64" & vbLf & hit & hit & hit, "-i 300 -p " & port)
        ' With Mode=1 and AktivacePrvnimZasahem=1 the first shot starts the round, and lblKolo
        ' then reads 1.
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port, "Mode=1", "AktivacePrvnimZasahem=1")
        Try
            Assert.True(OnForm(main, Function() main.LEDPanel.Visible))
            ' lblHits reads hits over shots: 2/2 after the first two, and 5/6 at the end, since
            ' the miss counts only as a shot.
            WaitFor(Function() OnForm(main, Function() main.lblHits.Text) = "2/2")
            Assert.Equal("11000", Leds(main))
            Assert.Equal("1", OnForm(main, Function() main.lblKolo.Text))
            ' The miss lights none; the fifth hit lights the last LED and the end blinks.
            WaitFor(Function() OnForm(main, Function() main.lblHits.Text) = "5/6")
            Assert.Equal("11111", Leds(main))
            Assert.True(OnForm(main, Function() main.TimerBlikejKonec.Enabled))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Sub ACompetitionRoundStartedByStartEndsAtItsTimeWithAnEmptyRecord()
        Dim port = App.FreePort()
        Dim dev = App.Device("", "-p " & port)
        ' SelTime1=2 keeps the round short, so its end comes with no shot fired.
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port, "Mode=1", "SelTime1=2")
        Try
            WaitFor(Function() OnForm(main, Function() main.TimerBlikejKonec.Enabled))
            ' ZASAHYDB is private, so it is read through reflection as an array of S_ZasahDB; its
            ' last entry is the record added at the round's end.
            Dim queued = CType(main.GetType().GetField("ZASAHYDB", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main), Global.ATarget.ATarget.S_ZasahDB())
            Assert.Equal(Tuple.Create("0", "null", "200"), Tuple.Create(queued.Last().shooting, queued.Last().points, queued.Last().hittime))
            ' A shot after the round's end counts only once START has begun a new round.
            CallForm(main, "PridejZasah", 159, 159, 1, 64)
            ' Still no rows: the shot after the round's end was dropped.
            Assert.Equal(0, OnForm(main, Function() main.TabZasahy.Rows.Count))
            OnForm(main, Sub() main.MenuActionStart.PerformClick())
            CallForm(main, "PridejZasah", 159, 159, 1, 64)
            ' After START the same shot counts: 1 hit of 1 shot.
            Assert.Equal("1/1", OnForm(main, Function() main.lblHits.Text))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Sub StopDropsTheShotsUntilStart()
        Dim port = App.FreePort()
        Dim dev = App.Device("S 159 159 1 64" & vbLf & "S 230 159 1 64" & vbLf, "-i 3000 -p " & port)
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port)
        Try
            OnForm(main, Sub() main.MenuActionStop.PerformClick())
            ' The first shot comes 3 s after the target answered, the second 3 s later.
            Thread.Sleep(4000)
            ' Four seconds covers the first shot only, and no row appears while stopped.
            Assert.Equal(0, OnForm(main, Function() main.TabZasahy.Rows.Count))
            OnForm(main, Sub() main.MenuActionStart.PerformClick())
            WaitFor(Function() OnForm(main, Function() main.TabZasahy.Rows.Count) > 0)
            ' The row is the second shot's (2 points), not the ten that came during STOP.
            Assert.StartsWith("2.", OnForm(main, Function() main.lblPoint.Text))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Sub NamePlaceAndRoundAreEditedByDoubleClick()
        Dim main = App.Start()
        Try
            Edit(main.lblJmeno, main.txtJmeno, "Jan Novák")
            Edit(main.lblTargetPlace, main.txtTargetPlace, "3")
            Edit(main.lblKolo, main.txtKolo, "4")
            ' The place and the round take numbers only.
            Edit(main.lblTargetPlace, main.txtTargetPlace, "x")
            Assert.Equal({"Jan Novák", "3", "4"}, OnForm(main, Function() {main.lblJmeno.Text, main.lblTargetPlace.Text, main.lblKolo.Text}))
            Assert.False(OnForm(main, Function() main.txtTargetPlace.Visible))
        Finally
            App.Stop(main)
        End Try
        Dim ini = File.ReadAllText(App.Ini)
        ' The name and place reach the ini by the time the program has stopped.
        Assert.Contains("LastName=Jan Novák", ini)
        Assert.Contains("ShootPlace=3", ini)
    End Sub

    <Fact>
    Sub FoundOverTheSerialPortAndTheCalibrationHitBecomesTheCentre()
        ' Two identical shots at 150,170, 1.5 s apart, on the serial device; both are listed.
        Dim dev = App.Device("S 150 170 1 64" & vbLf & "S 150 170 1 64" & vbLf, "-a 5 -i 1500 -s /dev/ttyS9")
        Dim main = App.Start("Komunikace=COM", "CommPort=/dev/ttyS9")
        Try
            Assert.Equal("5", OnForm(main, Function() main.lblTargetAdd.Text))
            OnForm(main, Sub() main.MenuKalibrationStart.PerformClick())
            ' The calibration shot's coordinates become STRED_TERC_X and STRED_TERC_Y before the
            ' second click ends calibration.
            WaitFor(Function() main.STRED_TERC_X = 150 AndAlso main.STRED_TERC_Y = 170)
            OnForm(main, Sub() main.MenuKalibrationStart.PerformClick())
            ' After calibration the same spot is the centre: a ten.
            WaitFor(Function() OnForm(main, Function() main.TabZasahy.Rows.Count) = 2)
            Assert.StartsWith("10.", OnForm(main, Function() main.lblPoint.Text))
        Finally
            App.Stop(main)
            dev.Kill()
            ' The serial device file is deleted so it does not outlast the test.
            File.Delete("/dev/ttyS9")
        End Try
        Assert.Contains("StredTerceX=150", File.ReadAllText(App.Ini))
    End Sub
End Class
