Public Class TargetTests
    <Fact>
    Sub FoundOverTcpAndHitsAreScoredJudgedAndListed()
        Dim port = App.FreePort()
        Dim dev = App.Device("S 159 159 1 64" & vbLf & "S 190 159 2 64" & vbLf & "S 230 159 255 64" & vbLf, "-a 7 -i 300 -p " & port)
        Dim main = App.Start("Komunikace=TCP", "IP=127.0.0.1", "IPPort=" & port)
        Try
            Assert.Equal("7", OnForm(main, Function() main.lblTargetAdd.Text))
            WaitFor(Function() OnForm(main, Function() main.TabZasahy.Rows.Count) = 3)
            Dim rows = OnForm(main, Function() main.TabZasahy.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray())
            Assert.StartsWith("1|Zásah|10.", rows(0))
            Assert.EndsWith("|1", rows(0))
            ' 7.1 lies below the hit limit of 7.3 points (ZasahJe).
            Assert.StartsWith("2|Nezásah|7.1|", rows(1))
            Assert.StartsWith("3|Nezásah|2.", rows(2))
            Assert.EndsWith("|-", rows(2))
            Assert.StartsWith("2.", OnForm(main, Function() main.lblPoint.Text))
        Finally
            App.Stop(main)
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Sub FoundOverTheSerialPortAndTheCalibrationHitBecomesTheCentre()
        Dim dev = App.Device("S 150 170 1 64" & vbLf & "S 150 170 1 64" & vbLf, "-a 5 -i 1500 -s /dev/ttyS9")
        Dim main = App.Start("Komunikace=COM", "CommPort=/dev/ttyS9")
        Try
            Assert.Equal("5", OnForm(main, Function() main.lblTargetAdd.Text))
            OnForm(main, Sub() main.MenuKalibrationStart.PerformClick())
            WaitFor(Function() main.STRED_TERC_X = 150 AndAlso main.STRED_TERC_Y = 170)
            OnForm(main, Sub() main.MenuKalibrationStart.PerformClick())
            ' After calibration the same spot is the centre: a ten.
            WaitFor(Function() OnForm(main, Function() main.TabZasahy.Rows.Count) = 2)
            Assert.StartsWith("10.", OnForm(main, Function() main.lblPoint.Text))
        Finally
            App.Stop(main)
            dev.Kill()
            File.Delete("/dev/ttyS9")
        End Try
        Assert.Contains("StredTerceX=150", File.ReadAllText(App.Ini))
    End Sub
End Class
