' Validates and applies the settings dialog's values when OK is pressed. Each control's value is
' copied into shared fields on MainForm, and most are written at once through MainForm.WriteToIni,
' so they take effect before the dialog closes. Along the way a flag records whether any value
' that affects how targets are drawn has changed; if results are being saved, the user is asked
' before the handler continues. Several steps can leave early, which keeps the dialog open while
' every setting applied before that point stays in effect. Only a full pass sets DialogResult to
' OK and closes the form.
Partial Public Class DlgVolby
    Inherits System.Windows.Forms.Form

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Runs before anything is applied, so a missing time-server address while chbPCneniServer
        ' is checked changes nothing. The handler switches to the time-server tab, selects the
        ' empty box, shows the error and returns with the dialog still open.
        If chbPCneniServer.Checked AndAlso txtIPTimeServer.Text.Length = 0 Then
            TabMain.SelectedTab = TabTimeServer
            txtIPTimeServer.Select(0, txtIPTimeServer.Text.Length)
            ErrorProvider1.SetError(txtIPTimeServer, MainForm.LNG.LoadString("IPMissing", "Musíte zadat IP adresu!", MainForm.LANG_ID))
            Exit Sub
        End If

        MainForm.IndexCOMPort = cbCommPort.SelectedIndex
        Dim value As Long
        Dim Coding As Coding64
        ' Stores the chosen item's text rather than its index. If nothing is selected,
        ' SelectedIndex is -1 and this indexing throws.
        Dim s As String = cbBitPerSec.Items(cbBitPerSec.SelectedIndex).ToString
        MainForm.WriteToIni("CommBits", s)
        MainForm.IPAdress(0) = txtIP.Text
        MainForm.IPPort = CInt(txtPort.Text)

        ' When both radio buttons are unchecked, KOMUNIKACE keeps its previous value, and that
        ' value is what gets written to the INI. The TCP choice also resets IndexIP to 0, matching
        ' IPAdress(0) set above.
        If rbSerComm.Checked = True Then MainForm.KOMUNIKACE = "COM"
        If rbTCPComm.Checked = True Then
            MainForm.KOMUNIKACE = "TCP"
            MainForm.IndexIP = 0
        End If
        MainForm.WriteToIni("Komunikace", MainForm.KOMUNIKACE)
        MainForm.WriteToIni("IP", MainForm.IPAdress(0))
        MainForm.WriteToIni("IPPort", CStr(MainForm.IPPort))
        If cbZasahPachatele.SelectedIndex > -1 Then
            MainForm.SOUND_ZASAH = cbZasahPachatele.Text
        End If
        MainForm.WriteToIni("SoundZasah", MainForm.SOUND_ZASAH)
        ' Drops the old reference before NactiZvuk reloads the sound from SOUND_DIR joined with
        ' the chosen file name. The reload happens even when the selection is unchanged.
        If Not IsNothing(MainForm.SoundByte) = True Then
            MainForm.SoundByte = Nothing
        End If
        MainForm.SoundByte = MainForm.NactiZvuk(MainForm.SOUND_DIR & "\" & MainForm.SOUND_ZASAH)

        If chbZasahNezasahTerc.CheckState = CheckState.Checked Then
            MainForm.ZasahNezasahZTerce = 1
            MainForm.WriteToIni("ZasahNezasahZTerce", "1")
        Else
            MainForm.ZasahNezasahZTerce = 0
            MainForm.WriteToIni("ZasahNezasahZTerce", "0")
        End If

        Dim treba_prekreslit As Boolean = False
        ' Only the manual mode reads the three text boxes and persists them. In the other mode the
        ' STRED_IMP_* and MAX_IMP_* values are copied over without being written to the INI, and
        ' the redraw flag is not touched.
        If MainForm.ZasahNezasahZTerce = 0 Then
            If Not MainForm.STRED_TERC_X = CInt(txtStredX.Text) Then treba_prekreslit = True
            MainForm.STRED_TERC_X = CInt(txtStredX.Text)
            If Not MainForm.STRED_TERC_Y = CInt(txtStredY.Text) Then treba_prekreslit = True
            MainForm.STRED_TERC_Y = CInt(txtStredY.Text)
            If Not MainForm.MAX_ROZMER_TERCE = CInt(txtMaxRozmerTerce.Text) Then treba_prekreslit = True
            MainForm.MAX_ROZMER_TERCE = CInt(txtMaxRozmerTerce.Text)
            MainForm.WriteToIni("StredTerceX", CStr(MainForm.STRED_TERC_X))
            MainForm.WriteToIni("StredTerceY", CStr(MainForm.STRED_TERC_Y))
            MainForm.WriteToIni("MaxRozmerTerce", CStr(MainForm.MAX_ROZMER_TERCE))
        Else
            MainForm.STRED_TERC_X = MainForm.STRED_IMP_TERC_X
            MainForm.STRED_TERC_Y = MainForm.STRED_IMP_TERC_Y
            MainForm.MAX_ROZMER_TERCE = MainForm.MAX_IMP_ROZMER_TERCE
        End If

        If Not MainForm.PRESNOST_MM = CInt(txtPresnostMM.Text) Then treba_prekreslit = True
        MainForm.PRESNOST_MM = CInt(txtPresnostMM.Text)
        If Not MainForm.PRESNOST_PX = CInt(txtPresnostPX.Text) Then treba_prekreslit = True
        MainForm.PRESNOST_PX = CInt(txtPresnostPX.Text)

        MainForm.WriteToIni("PresnostMM", CStr(MainForm.PRESNOST_MM))
        MainForm.WriteToIni("PresnostPX", CStr(MainForm.PRESNOST_PX))
        ' Division with / produces a Double, so PRESNOST_MM 100 and PRESNOST_PX 400 give 0.25.
        MainForm.PRESNOST = MainForm.PRESNOST_MM / MainForm.PRESNOST_PX

        Dim Prumer As Double
        ' en-US is tried first with AllowDecimalPoint only, so "4.5" parses there. "4,5" fails in
        ' en-US because thousands separators are not allowed, then parses as 4.5 under cs-CZ. Text
        ' that fails both, including a sign or surrounding spaces, falls back to 4.5.
        If Double.TryParse(txtPrumNaboje.Text, Globalization.NumberStyles.AllowDecimalPoint, _
            New System.Globalization.CultureInfo("en-US"), Prumer) = True Then
            If Not MainForm.Prumer_naboje = Prumer Then treba_prekreslit = True
            MainForm.Prumer_naboje = Prumer
        Else
            If Double.TryParse(txtPrumNaboje.Text, Globalization.NumberStyles.AllowDecimalPoint, _
            New System.Globalization.CultureInfo("cs-CZ"), Prumer) = True Then
                If Not MainForm.Prumer_naboje = Prumer Then treba_prekreslit = True
                MainForm.Prumer_naboje = Prumer
            Else
                If Not MainForm.Prumer_naboje = 4.5 Then treba_prekreslit = True
                MainForm.Prumer_naboje = 4.5
            End If
        End If
        MainForm.WriteToIni("PrumStrely", CStr(MainForm.Prumer_naboje))

        Dim ZasahJe As Double
        ' The same two-culture parse as above, with 7.3 as the fallback for text neither culture
        ' accepts.
        If Double.TryParse(txtHitIs.Text, Globalization.NumberStyles.AllowDecimalPoint, _
        New System.Globalization.CultureInfo("en-US"), ZasahJe) = True Then
            If Not MainForm.HitIs = ZasahJe Then treba_prekreslit = True
            MainForm.HitIs = ZasahJe
        Else
            If Double.TryParse(txtHitIs.Text, Globalization.NumberStyles.AllowDecimalPoint, _
            New System.Globalization.CultureInfo("cs-CZ"), ZasahJe) = True Then
                If Not MainForm.HitIs = ZasahJe Then treba_prekreslit = True
                MainForm.HitIs = ZasahJe
            Else
                If Not MainForm.HitIs = 7.3 Then treba_prekreslit = True
                MainForm.HitIs = 7.3
            End If
        End If
        MainForm.WriteToIni("ZasahJe", CStr(MainForm.HitIs))
        ' Combines the two checkboxes into one code. Neither checked gives 0, only chbPrehoSour
        ' gives 1, only chbPrehoSour90 gives 2, and both give 3.
        Dim pom_prehod As Integer = 0
        If chbPrehoSour.CheckState = CheckState.Checked Then pom_prehod = 1
        If chbPrehoSour90.CheckState = CheckState.Checked Then
            If pom_prehod = 0 Then
                pom_prehod = 2
            Else
                pom_prehod = 3
            End If
        End If
        If Not MainForm.Prehodit_Soradnice_Terce = pom_prehod Then treba_prekreslit = True
        MainForm.Prehodit_Soradnice_Terce = pom_prehod
        MainForm.WriteToIni("PrehoditSouradniceTerce", MainForm.Prehodit_Soradnice_Terce.ToString)

        ' SOUBORY_TERCU and IMGSOUBORY_TERCU are indexed in parallel by the combo position. Only
        ' the image file is compared for the redraw check, and only TercFile is persisted.
        If cbTarget.SelectedIndex > -1 Then
            MainForm.TercFile = SOUBORY_TERCU(cbTarget.SelectedIndex)
            If Not MainForm.TercImgFile = IMGSOUBORY_TERCU(cbTarget.SelectedIndex) Then treba_prekreslit = True
            MainForm.TercImgFile = IMGSOUBORY_TERCU(cbTarget.SelectedIndex)
            MainForm.WriteToIni("TercSoubor", MainForm.TercFile)
        End If

        ' And binds tighter than Or, so the prompt appears only when the flag is set and saving
        ' mode 1 or 2 is active. Answering No returns with the dialog open, yet everything
        ' assigned and written above is already in effect.
        If treba_prekreslit = True And cbUkladat.SelectedIndex = 1 Or _
        treba_prekreslit = True And cbUkladat.SelectedIndex = 2 Then
            If MessageBox.Show(MainForm.LNG.LoadString("TargetConfChanged", "Změnil se důležitý parametr pro vykreslení terče v prohlížení. Pokud se konfigurace teď uloží, nemusí souhlasit zobrazení předchozích uložených zásahů.", MainForm.LANG_ID) _
            & vbNewLine & vbNewLine & MainForm.LNG.LoadString("WishToCont", "Přejete si pokračovat?", MainForm.LANG_ID), _
            MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.YesNo, _
            MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Exit Sub
        End If

        If chbPomocneVypisySouradnice.CheckState = CheckState.Checked Then
            MainForm.Zobrazit_Soradnice_zasahu = 1
            MainForm.WriteToIni("ZobrazitSouradniceZasahu", "1")
        Else
            MainForm.Zobrazit_Soradnice_zasahu = 0
            MainForm.WriteToIni("ZobrazitSouradniceZasahu", "0")
        End If

        If chbAktivacePrvnim.CheckState = CheckState.Checked Then
            MainForm.AktivacePrvnim = 1
            MainForm.WriteToIni("AktivacePrvnimZasahem", "1")
        Else
            MainForm.AktivacePrvnim = 0
            MainForm.WriteToIni("AktivacePrvnimZasahem", "0")
        End If

        ' Builds a bit mask with one bit per LED checkbox. For example, LED1 and LED3 checked give
        ' 1 + 4 = 5.
        MainForm.NEZASAH_BLIK_LED = 0
        If chbLED1.CheckState = CheckState.Checked Then MainForm.NEZASAH_BLIK_LED += 1
        If chbLED2.CheckState = CheckState.Checked Then MainForm.NEZASAH_BLIK_LED += 2
        If chbLED3.CheckState = CheckState.Checked Then MainForm.NEZASAH_BLIK_LED += 4
        If chbLED4.CheckState = CheckState.Checked Then MainForm.NEZASAH_BLIK_LED += 8
        If chbLED5.CheckState = CheckState.Checked Then MainForm.NEZASAH_BLIK_LED += 16

        MainForm.WriteToIni("NoHitBlikLed", MainForm.NEZASAH_BLIK_LED.ToString)

        ' With both sound radio buttons unchecked, ZVUK_POVOLEN, its INI entry and the two menu
        ' checkmarks are all left unchanged.
        If rbVypnutyZvuk.Checked = True Then
            MainForm.ZVUK_POVOLEN = 0
            MainForm.WriteToIni("ZvukPovolen", "0")
            MainForm.MenuSoundOn.Checked = False
            MainForm.MenuSoundOff.Checked = True
        End If

        If rbZapnutyZvuk.Checked = True Then
            MainForm.ZVUK_POVOLEN = 1
            MainForm.WriteToIni("ZvukPovolen", "1")
            MainForm.MenuSoundOn.Checked = True
            MainForm.MenuSoundOff.Checked = False
        End If

        If rbModeTrenink.Checked = True Then
            MainForm.Mody(0)
        End If

        If rbModeZavod.Checked = True Then
            MainForm.Mody(1)
        End If

        ' CAS keeps its previous value if neither time radio button is checked, and that value is
        ' written as SelTime.
        If rbTime1.Checked Then MainForm.CAS = 0
        If rbTime2.Checked Then MainForm.CAS = 1
        MainForm.WriteToIni("SelTime", CStr(MainForm.CAS))

        MainForm.CAS1 = CInt(txtTime1.Text)
        MainForm.WriteToIni("SelTime1", CStr(MainForm.CAS1))
        MainForm.CAS2 = CInt(txtTime2.Text)
        MainForm.WriteToIni("SelTime2", CStr(MainForm.CAS2))
        ' The INI keeps the entered value while the field keeps a tenth of it. Entering 250 stores
        ' MinCas=250 and sets MinCasMeziZasahy to 25. CLng rounds halves to even, so 25 gives 2.
        value = CInt(txtMinTime.Text)

        MainForm.MinCasMeziZasahy = CLng(value / 10)
        MainForm.WriteToIni("MinCas", CStr(value))

        ' The stored ID is the combo index plus one, so the first language gives 1 and no
        ' selection gives 0.
        MainForm.LANG_ID = cbLanguage.SelectedIndex + 1
        MainForm.WriteToIni("LangID", CStr(MainForm.LANG_ID))

        NastavitPrioritu()

        ' chbPCneniServer is checked last, so if both boxes are checked TimeServer ends as 2. With
        ' neither checked it is 0.
        If chbPCjeServer.Checked Then MainForm.TimeServer = 1
        If chbPCneniServer.Checked Then MainForm.TimeServer = 2
        If chbPCjeServer.Checked = False And chbPCneniServer.Checked = False Then MainForm.TimeServer = 0
        MainForm.WriteToIni("TimeServer", CStr(MainForm.TimeServer))

        MainForm.PortTimeServer = CInt(txtTimeServerPort.Text)
        MainForm.WriteToIni("PortTimeServer", CStr(MainForm.PortTimeServer))
        MainForm.PortTimeClient = CInt(txtTimeServerPort2.Text)
        MainForm.WriteToIni("PortTimeClient", CStr(MainForm.PortTimeClient))
        MainForm.IPTimeServer = txtIPTimeServer.Text
        MainForm.WriteToIni("IPTimeServer", MainForm.IPTimeServer)

        MainForm.TimeSynchEvery = CInt(numTimeServerRef.Value)
        MainForm.WriteToIni("TimeSynchEvery", CStr(MainForm.TimeSynchEvery))

        If chbShooterName.CheckState = CheckState.Checked Then
            MainForm.UkazatJmeno = 1
            MainForm.WriteToIni("UkazatJmeno", "1")
        Else
            MainForm.UkazatJmeno = 0
            MainForm.WriteToIni("UkazatJmeno", "0")
        End If

        If chbZeptatNaUlozeni.CheckState = CheckState.Checked Then
            MainForm.ZeptatNaUlozeni = 1
            MainForm.WriteToIni("ZeptatNaUlozeni", "1")
        Else
            MainForm.ZeptatNaUlozeni = 0
            MainForm.WriteToIni("ZeptatNaUlozeni", "0")
        End If

        MainForm.SAVE_MDW_FILE = Me.txtMDWSaveFolder.Text
        MainForm.WriteToIni("MdwFile", MainForm.SAVE_MDW_FILE)
        MainForm.SAVE_MDW_NAME = Me.txtMDBJmeno.Text
        MainForm.WriteToIni("MdwName", MainForm.SAVE_MDW_NAME)

        MainForm.SAVE_MDW_PASS = txtMDBHeslo.Text
        ' The password field keeps the plain text, while the INI receives the string returned by
        ' Coding64.Base64_Encode.
        Coding = New Coding64
        MainForm.WriteToIni("MdwPass", Coding.Base64_Encode(MainForm.SAVE_MDW_PASS))
        Coding = Nothing

        ' In mode 1, a results file must be created in the MDB folder and the target configuration
        ' saved there with the selected target's size. If either step fails, or no target is
        ' selected, the handler returns before writing UkladatMDBData=1 or MdbFile, and the dialog
        ' stays open.
        If cbUkladat.SelectedIndex = 1 Then
            MainForm.UkladatMDBData = 1
            If MainForm.VytvorNovySouborVysledky(Me.txtMDBSaveFolder.Text) = False Then Exit Sub
            If cbTarget.SelectedIndex < 0 Then Exit Sub
            If MainForm.UlozKonfTerce(Me.txtMDBSaveFolder.Text, VELIKOSTI_TERCU(Me.cbTarget.SelectedIndex)) = False Then Exit Sub
            MainForm.WriteToIni("UkladatMDBData", "1")
        Else
            MainForm.UkladatMDBData = 0
            MainForm.WriteToIni("UkladatMDBData", "0")
        End If
        MainForm.SAVE_MDB_FILE = Me.txtMDBSaveFolder.Text
        MainForm.WriteToIni("MdbFile", MainForm.SAVE_MDB_FILE)

        ' Mode 2 repeats the mode 1 sequence against the TXT folder. Because cbUkladat has one
        ' index, at most one of the two save flags ends up as 1.
        If cbUkladat.SelectedIndex = 2 Then
            MainForm.UkladatTXTData = 1
            If MainForm.VytvorNovySouborVysledky(Me.txtTXTSaveFolder.Text) = False Then Exit Sub
            If cbTarget.SelectedIndex < 0 Then Exit Sub
            If MainForm.UlozKonfTerce(Me.txtTXTSaveFolder.Text, VELIKOSTI_TERCU(Me.cbTarget.SelectedIndex)) = False Then Exit Sub
            MainForm.WriteToIni("UkladatTXTData", "1")
        Else
            MainForm.UkladatTXTData = 0
            MainForm.WriteToIni("UkladatTXTData", "0")
        End If
        MainForm.SAVE_TXT_FILE = Me.txtTXTSaveFolder.Text
        MainForm.WriteToIni("TXTFile", MainForm.SAVE_TXT_FILE)

        ' Reached only when no early exit fired. This is the single place the dialog reports OK to
        ' its caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
