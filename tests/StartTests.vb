''' <summary>
''' Starts the program on a fresh ini and checks the default menu, target picture, hit table and
''' status, the defaults it writes back, a menu setting that survives a restart, and the texts for
''' language 2. The ini is read only after App.Stop in Finally.
''' </summary>
Public Class StartTests
    <Fact>
    Sub StartsOnAFreshIniWithMenuTargetTableAndStatusAndWritesTheDefaultsBack()
        Dim main = App.Start()
        Try
            Assert.Equal(New String() {"&Soubor", "&Akce", "&Mód", "&Kalibrace", "&Nástroje", "Nápověda"},
                         OnForm(main, Function() main.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()))
            Assert.True(OnForm(main, Function() main.pbTarget.Visible AndAlso main.pbTarget.Image IsNot Nothing))
            ' Six columns by default; OptionsTests shows eight once the coordinate columns are
            ' switched on.
            Assert.Equal(6, OnForm(main, Function() main.TabZasahy.ColumnCount))
            Assert.Equal("Hotovo", OnForm(main, Function() main.tsLabel.Text))
        Finally
            App.Stop(main)
        End Try
        Dim ini = File.ReadAllText(App.Ini)
        ' Substring checks, so each default only has to occur somewhere in the file.
        For Each kv In {"XYSize=1", "SoundDir=.", "TercDir=.", "LedPanelHeight=64", "WindowState=Normal", "Col5=100"}
            Assert.Contains(kv, ini)
        Next
    End Sub

    <Fact>
    Sub ASettingChangedByTheMenuIsReadBackAfterARestart()
        Dim main = App.Start()
        OnForm(main, Sub() main.MenuSoundOff.PerformClick())
        App.Stop(main)
        ' The second start goes through App.Run; the check that sound stays off relies on it
        ' reading the ini that the first run left.
        main = App.Run()
        Try
            Assert.True(OnForm(main, Function() main.MenuSoundOff.Checked AndAlso Not main.MenuSoundOn.Checked))
            Assert.Equal(0, main.ZVUK_POVOLEN)
        Finally
            App.Stop(main)
        End Try
    End Sub

    <Fact>
    Sub LanguageTwoGivesTheEnglishTexts()
        Dim main = App.Start("LangID=2")
        Try
            Assert.Equal("&File", OnForm(main, Function() main.MenuFile.Text))
            Assert.Equal("Round", OnForm(main, Function() main.lblKoloText.Text))
            Assert.Equal("Score", OnForm(main, Function() main.TabZasahy.Columns(2).HeaderText))
            ' The status text changes with the language: Hotovo in the default run, Ready here.
            Assert.Equal("Ready", OnForm(main, Function() main.tsLabel.Text))
        Finally
            App.Stop(main)
        End Try
    End Sub
End Class
