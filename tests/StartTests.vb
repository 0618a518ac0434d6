Public Class StartTests
    <Fact>
    Sub MainWindowOpensWithMenuTargetTableAndStatus()
        Dim main = App.Start()
        Try
            Assert.Equal(New String() {"&Soubor", "&Akce", "&Mód", "&Kalibrace", "&Nástroje", "Nápověda"},
                         OnForm(main, Function() main.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()))
            Assert.True(OnForm(main, Function() main.pbTarget.Visible AndAlso main.pbTarget.Width > 0))
            Assert.Equal(6, OnForm(main, Function() main.TabZasahy.ColumnCount))
            Assert.Equal("Hotovo", OnForm(main, Function() main.tsLabel.Text))
        Finally
            App.Stop(main)
        End Try
    End Sub
End Class
