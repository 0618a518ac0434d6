' Loads the localized menu and grid-header captions, reads every runtime setting from the INI
' store into the form's fields at startup, saves window geometry and column widths at exit, and
' stops the worker threads. The caption loaders read LANG_ID, and LoadTabResString also reads
' Zobrazit_Soradnice_zasahu, both of which PrectiNastaveniZRegistru sets, so the captions follow
' the stored language only after the settings have been read. Inside the settings reader, the
' "Imp" values are read before their plain counterparts because they supply those counterparts'
' defaults. The thread-stopping routines share one pattern: set a stop flag, spin until the
' thread's finished flag turns true, and abort it once about one second has passed.
Option Strict On
Option Explicit On 
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Data.Odbc
Imports System.Media
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

#Region "Menu File"
    ''' <summary>
    ''' Each call passes a resource key, the Czech caption and LANG_ID; the ampersand marks the menu
    ''' access key. If any call throws, a critical message box is shown and the captions after it
    ''' keep their previous text.
    ''' </summary>
    Private Sub LoadMenuResString()
        'naplni menu ve spravnem jazyce
        Try
            MenuFile.Text = LNG.LoadString("MenuFile", "&Soubor", LANG_ID)
            MenuViewer.Text = LNG.LoadString("MenuViewer", "&Prohlížeč výsledků...", LANG_ID)
            MenuEnd.Text = LNG.LoadString("MenuEnd", "&Konec", LANG_ID)
            MenuAction.Text = LNG.LoadString("MenuAction", "&Akce", LANG_ID)
            MenuActionStart.Text = LNG.LoadString("MenuActionStart", "S&TART", LANG_ID)
            MenuActionStop.Text = LNG.LoadString("MenuActionStop", "ST&OP", LANG_ID)
            MenuMode.Text = LNG.LoadString("MenuMode", "&Mód", LANG_ID)
            MenuModeTrenink.Text = LNG.LoadString("MenuModeTrenink", "&Tréninkový", LANG_ID)
            MenuModeZavod.Text = LNG.LoadString("MenuModeZavod", "&Závodní", LANG_ID)
            MenuKalibration.Text = LNG.LoadString("MenuKalibration", "&Kalibrace", LANG_ID)
            MenuKalibrationStart.Text = LNG.LoadString("MenuKalibrationStart", "St&art", LANG_ID)
            MenuTools.Text = LNG.LoadString("MenuTools", "&Nástroje", LANG_ID)
            MenuOptions.Text = LNG.LoadString("MenuOptions", "&Volby...", LANG_ID)
            MenuSound.Text = LNG.LoadString("MenuSound", "&Zvuk", LANG_ID)
            MenuSoundOn.Text = LNG.LoadString("MenuSoundOn", "Z&apnutí", LANG_ID)
            MenuSoundOff.Text = LNG.LoadString("MenuSoundOff", "&Vypnutí", LANG_ID)
            MenuHelp.Text = LNG.LoadString("MenuHelp", "Nápověda", LANG_ID)
            MenuInfo.Text = LNG.LoadString("MenuInfo", "&O aplikaci...", LANG_ID)
            ' The status-bar label is localized here as well, using the "strHotovo" key.
            tsLabel.Text = LNG.LoadString("strHotovo", "Hotovo", LANG_ID)
        Catch Ex As Exception
            MsgBox("Error in LoadMenuResString: " & Ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Columns 0 to 5 are addressed by position, so the grid's column order must match these keys.
    ''' Columns 6 and 7 are relabelled only when Zobrazit_Soradnice_zasahu is positive; if the grid
    ''' has fewer columns than an index used here, Columns.Item throws and the catch reports it.
    ''' </summary>
    Private Sub LoadTabResString()
        'naplni table string v jazyce
        Try
            TabZasahy.Columns.Item(0).HeaderText = LNG.LoadString("PoradoveCislo", "Řádek", LANG_ID)
            TabZasahy.Columns.Item(1).HeaderText = LNG.LoadString("HitNoHit", "Zásah", LANG_ID)
            TabZasahy.Columns.Item(2).HeaderText = LNG.LoadString("NumOfPoints", "Skóre", LANG_ID)
            TabZasahy.Columns.Item(3).HeaderText = LNG.LoadString("HitTimeDiff", "Čas mezi zásahy", LANG_ID)
            TabZasahy.Columns.Item(4).HeaderText = LNG.LoadString("HitTime", "Čas zásahu", LANG_ID)
            TabZasahy.Columns.Item(5).HeaderText = LNG.LoadString("GunNo", "Číslo zbraně", LANG_ID)
            If (Zobrazit_Soradnice_zasahu > 0) Then
                TabZasahy.Columns.Item(6).HeaderText = LNG.LoadString("HitX", "Zásah X", LANG_ID)
                TabZasahy.Columns.Item(7).HeaderText = LNG.LoadString("HitY", "Zásah Y", LANG_ID)
            End If
        Catch Ex As Exception
            MsgBox("Error in LoadTabResString: " & Ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Most settings follow one pattern: read the string, accept it if IsNumeric, convert it with
    ''' CType, and otherwise use the literal default. A few of them (NoHitBlikLed, Diag, the window
    ''' geometry) keep their previous field value instead. Several values are written straight back
    ''' so that the INI always holds the normalized value. An exception at any step ends the whole
    ''' read, so every setting after that point keeps its earlier value.
    ''' </summary>
    Private Sub PrectiNastaveniZRegistru()
        'precte nastaveni a nastavi vzhled okna a menu
        Dim t_temp As String
        Dim tempStrDecode As Coding64
        Dim dbl As Double
        Dim sb As StringBuilder
        Try
            'aplikace
            AppPrio = ReadFromIni("AppPriority", "Normal")

            'nastaveni casovani TimeSynch
            t_temp = ReadFromIni("TimeServer", "0")
            ' IsNumeric also accepts fractions and very large numbers. "12.6" becomes 13 through
            ' CType, while a value beyond the Integer range throws on conversion and drops into
            ' the catch.
            If IsNumeric(t_temp) Then
                TimeServer = CType(t_temp, Integer)
            Else
                TimeServer = 0
            End If

            t_temp = ReadFromIni("PortTimeServer", "4001")
            If IsNumeric(t_temp) Then
                PortTimeServer = CType(t_temp, Integer)
            Else
                PortTimeServer = 4001
            End If

            t_temp = ReadFromIni("PortTimeClient", "4001")
            If IsNumeric(t_temp) Then
                PortTimeClient = CType(t_temp, Integer)
            Else
                PortTimeClient = 4001
            End If

            IPTimeServer = ReadFromIni("IPTimeServer", "")

            t_temp = ReadFromIni("TimeSynchEvery", "60")
            If IsNumeric(t_temp) Then
                TimeSynchEvery = CType(t_temp, Integer)
            Else
                TimeSynchEvery = 60
            End If

            t_temp = ReadFromIni("XYSize", "1")
            If IsNumeric(t_temp) Then
                XYSize = CType(t_temp, Integer)
            Else
                XYSize = 1
            End If
            ' The value is clamped to 1..2, so 0 becomes 1 and 5 becomes 2, and the clamped value
            ' is then saved back.
            If (XYSize < 1) Then XYSize = 1
            If (XYSize > 2) Then XYSize = 2
            WriteToIni("XYSize", XYSize.ToString)

            t_temp = ReadFromIni("NoHitBlikLed", "1")
            If IsNumeric(t_temp) Then
                ' When the stored text is not numeric, NEZASAH_BLIK_LED keeps whatever value it
                ' already had, and that value is what gets written back.
                NEZASAH_BLIK_LED = CType(t_temp, Integer)
            End If
            WriteToIni("NoHitBlikLed", NEZASAH_BLIK_LED.ToString)

            t_temp = ReadFromIni("Diag", "0")
            If IsNumeric(t_temp) Then
                DIAG = CType(t_temp, Integer)
            End If
            WriteToIni("Diag", DIAG.ToString)


            'rozmer okna pri startu
            t_temp = ReadFromIni("FormLeft", "0")
            ' The geometry is taken as stored, with no range check; MenuKonec writes these keys
            ' back on exit.
            If IsNumeric(t_temp) Then
                FormLeft = CType(t_temp, Integer)
            End If
            t_temp = ReadFromIni("FormTop", "0")
            If IsNumeric(t_temp) Then
                FormTop = CType(t_temp, Integer)
            End If
            t_temp = ReadFromIni("FormWidth", "1024")
            If IsNumeric(t_temp) Then
                FormWidth = CType(t_temp, Integer)
            End If
            t_temp = ReadFromIni("FormHeight", "600")
            If IsNumeric(t_temp) Then
                FormHeight = CType(t_temp, Integer)
            End If
            FormState = ReadFromIni("WindowState", "Normal")

            'stredy terce
            t_temp = ReadFromIni("StredTerceXImp", "159")
            If IsNumeric(t_temp) Then
                STRED_IMP_TERC_X = CType(t_temp, Integer)
            Else
                STRED_IMP_TERC_X = 159
            End If

            t_temp = ReadFromIni("StredTerceYImp", "159")
            If IsNumeric(t_temp) Then
                STRED_IMP_TERC_Y = CType(t_temp, Integer)
            Else
                STRED_IMP_TERC_Y = 159
            End If

            t_temp = ReadFromIni("MaxRozmerTerceImp", "320")
            If IsNumeric(t_temp) Then
                MAX_IMP_ROZMER_TERCE = CType(t_temp, Integer)
            Else
                MAX_IMP_ROZMER_TERCE = 320
            End If

            ' The default here is the just-read Imp value, so if only MaxRozmerTerceImp=400 is
            ' present, MAX_ROZMER_TERCE also becomes 400. The centres and precisions below follow
            ' the same rule.
            t_temp = ReadFromIni("MaxRozmerTerce", CStr(MAX_IMP_ROZMER_TERCE))
            If IsNumeric(t_temp) Then
                MAX_ROZMER_TERCE = CType(t_temp, Integer)
            Else
                MAX_ROZMER_TERCE = MAX_IMP_ROZMER_TERCE
            End If

            t_temp = ReadFromIni("StredTerceX", CStr(STRED_IMP_TERC_X))
            If IsNumeric(t_temp) Then
                STRED_TERC_X = CType(t_temp, Integer)
            Else
                STRED_TERC_X = STRED_IMP_TERC_X
            End If
            t_temp = ReadFromIni("StredTerceY", CStr(STRED_IMP_TERC_Y))
            If IsNumeric(t_temp) Then
                STRED_TERC_Y = CType(t_temp, Integer)
            Else
                STRED_TERC_Y = STRED_IMP_TERC_Y
            End If

            'presnosti terce
            t_temp = ReadFromIni("PresnostMMImp", "1")
            If IsNumeric(t_temp) Then
                PRESNOST_IMP_MM = CType(t_temp, Integer)
            Else
                PRESNOST_IMP_MM = 1
            End If

            t_temp = ReadFromIni("PresnostMM", CStr(PRESNOST_IMP_MM))
            If IsNumeric(t_temp) Then
                PRESNOST_MM = CType(t_temp, Integer)
            Else
                PRESNOST_MM = PRESNOST_IMP_MM
            End If

            t_temp = ReadFromIni("PresnostPXImp", "1")
            If IsNumeric(t_temp) Then
                PRESNOST_IMP_PX = CType(t_temp, Integer)
            Else
                PRESNOST_IMP_PX = 1
            End If

            t_temp = ReadFromIni("PresnostPX", CStr(PRESNOST_IMP_PX))
            If IsNumeric(t_temp) Then
                PRESNOST_PX = CType(t_temp, Integer)
            Else
                PRESNOST_PX = PRESNOST_IMP_PX
            End If
            ' Integer division with "/" yields a Double. PresnostMM=1 with PresnostPX=4 gives
            ' 0.25, and a PresnostPX of 0 gives Infinity (or NaN for 0/0) rather than an
            ' exception.
            PRESNOST = PRESNOST_MM / PRESNOST_PX

            'parametry strely a zasahu
            t_temp = ReadFromIni("PrumStrely", "4.5")
            ' The en-US parse is tried first, then cs-CZ, so both "4.5" and "4,5" read as 4.5.
            ' AllowDecimalPoint alone rejects signs and surrounding spaces, so "-1" or " 4.5" fall
            ' back to the default.
            If Double.TryParse(t_temp, System.Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("en-US"), dbl) Then
                Prumer_naboje = dbl
            Else
                If Double.TryParse(t_temp, System.Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("cs-CZ"), dbl) Then
                    Prumer_naboje = dbl
                Else
                    Prumer_naboje = 4.5
                End If
            End If

            t_temp = ReadFromIni("ZasahJe", "7.3")
            If Double.TryParse(t_temp, System.Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("en-US"), dbl) Then
                HitIs = dbl
            Else
                If Double.TryParse(t_temp, System.Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("cs-CZ"), dbl) Then
                    HitIs = dbl
                Else
                    HitIs = 7.3
                End If
            End If

            ' LoadTabResString checks this value to decide whether it relabels the X/Y coordinate
            ' columns.
            t_temp = ReadFromIni("ZobrazitSouradniceZasahu", "0")
            If IsNumeric(t_temp) Then
                Zobrazit_Soradnice_zasahu = CType(t_temp, Integer)
            Else
                Zobrazit_Soradnice_zasahu = 0
            End If

            'parametry terce
            t_temp = ReadFromIni("PrehoditSouradniceTerce", "0")
            If IsNumeric(t_temp) Then
                Prehodit_Soradnice_Terce = CType(t_temp, Integer)
            Else
                Prehodit_Soradnice_Terce = 0
            End If
            t_temp = ReadFromIni("AktivacePrvnimZasahem", "0")
            If IsNumeric(t_temp) Then
                AktivacePrvnim = CType(t_temp, Integer)
            Else
                AktivacePrvnim = 0
            End If
            t_temp = ReadFromIni("ZasahNezasahZTerce", "0")
            If IsNumeric(t_temp) Then
                ZasahNezasahZTerce = CType(t_temp, Integer)
            Else
                ZasahNezasahZTerce = 0
            End If
            t_temp = ReadFromIni("UkladatMDBData", "0")
            If IsNumeric(t_temp) Then
                UkladatMDBData = CType(t_temp, Integer)
            Else
                UkladatMDBData = 0
            End If
            t_temp = ReadFromIni("UkladatTXTData", "0")
            If IsNumeric(t_temp) Then
                UkladatTXTData = CType(t_temp, Integer)
            Else
                UkladatTXTData = 0
            End If
            t_temp = ReadFromIni("ShootPlace", "1")
            If IsNumeric(t_temp) Then
                SHOOT_PLACE = CType(t_temp, Integer)
            Else
                SHOOT_PLACE = 1
            End If
            ' The label shows the shooting-place number right away, including the fallback value
            ' 1.
            lblTargetPlace.Text = SHOOT_PLACE.ToString
            t_temp = ReadFromIni("ZeptatNaUlozeni", "0")
            If IsNumeric(t_temp) Then
                ZeptatNaUlozeni = CType(t_temp, Integer)
            Else
                ZeptatNaUlozeni = 0
            End If
            t_temp = ReadFromIni("UkazatJmeno", "0")
            If IsNumeric(t_temp) Then
                UkazatJmeno = CType(t_temp, Integer)
            Else
                UkazatJmeno = 0
            End If
            ' Mode 0 checks the training menu item and hides the LED panel and the time and hit
            ' labels. Any other number checks the race item and shows them, and non-numeric text
            ' falls back to mode 0.
            t_temp = ReadFromIni("Mode", "0")
            If IsNumeric(t_temp) Then
                MODE = CType(t_temp, Integer)
                If (MODE = 0) Then
                    MenuModeTrenink.Checked = True
                    MenuModeZavod.Checked = False

                    LEDPanel.Visible = False
                    lblCelkCas.Visible = False
                    lblCas.Visible = False
                    lblHits.Visible = False
                Else
                    MenuModeTrenink.Checked = False
                    MenuModeZavod.Checked = True

                    LEDPanel.Visible = True
                    lblCelkCas.Visible = True
                    lblCas.Visible = True
                    lblHits.Visible = True
                End If
            Else
                MODE = 0
                MenuModeTrenink.Checked = True
                MenuModeZavod.Checked = False

                LEDPanel.Visible = False
                lblCelkCas.Visible = False
                lblCas.Visible = False
                lblHits.Visible = False
            End If
            t_temp = ReadFromIni("SelTime", "0")
            If IsNumeric(t_temp) Then
                CAS = CType(t_temp, Integer)
            Else
                CAS = 0
            End If
            t_temp = ReadFromIni("SelTime1", "70")
            If IsNumeric(t_temp) Then
                CAS1 = CType(t_temp, Integer)
            Else
                CAS1 = 70
            End If
            t_temp = ReadFromIni("SelTime2", "90")
            If IsNumeric(t_temp) Then
                CAS2 = CType(t_temp, Integer)
            Else
                CAS2 = 90
            End If

            ' The stored value is divided by 10 and rounded by CLng using banker's rounding: 25
            ' gives 2.5, which rounds to 2, and 35 gives 3.5, which rounds to 4.
            t_temp = ReadFromIni("MinCas", "0")
            If IsNumeric(t_temp) Then
                MinCasMeziZasahy = CLng(CType(t_temp, Integer) / 10)
            Else
                MinCasMeziZasahy = 0
            End If

            'hodnoty pro COMx
            strCommPort = ReadFromIni("CommPort", "")
            strCommBit = ReadFromIni("CommBits", "57600")
            ' The address array is reset to exactly one element, which holds the single configured
            ' IP.
            ReDim IPAdress(0)
            IPAdress(IPAdress.Length - 1) = ReadFromIni("IP", "0.0.0.0")
            t_temp = ReadFromIni("IPPort", "4001")
            If IsNumeric(t_temp) Then
                IPPort = CType(t_temp, Integer)
            Else
                IPPort = 4001
            End If

            KOMUNIKACE = ReadFromIni("Komunikace", "COM")

            'zvukove signaly
            t_temp = ReadFromIni("ZvukPovolen", "1")
            If IsNumeric(t_temp) Then
                ZVUK_POVOLEN = CType(t_temp, Integer)
                If (ZVUK_POVOLEN = 1) Then
                    MenuSoundOn.Checked = True
                    MenuSoundOff.Checked = False
                Else
                    MenuSoundOn.Checked = False
                    MenuSoundOff.Checked = True
                End If
            Else
                ZVUK_POVOLEN = 1
                MenuSoundOn.Checked = True
                MenuSoundOff.Checked = False
            End If

            ' adresare
            t_temp = Application.ExecutablePath
            t_temp = System.IO.Path.GetDirectoryName(t_temp)
            sb = New StringBuilder(260)
            PathRelativePathTo(sb, t_temp, FILE_ATTRIBUTE_DIRECTORY, t_temp, FILE_ATTRIBUTE_DIRECTORY)
            t_temp = sb.ToString

            SOUND_DIR = ReadFromIni("SoundDir", t_temp)
            ' Writing each directory back puts the default into the INI on first run.
            WriteToIni("SoundDir", SOUND_DIR)

            LANG_DIR = ReadFromIni("LangDir", t_temp)
            WriteToIni("LangDir", LANG_DIR)

            IMG_DIR = ReadFromIni("ImageDir", t_temp)
            WriteToIni("ImageDir", IMG_DIR)

            TERC_DIR = ReadFromIni("TercDir", t_temp)
            WriteToIni("TercDir", TERC_DIR)

            ' soubory
            SAVE_MDB_FILE = ReadFromIni("MdbFile", t_temp & "\atarget.mdb")
            SAVE_MDW_FILE = ReadFromIni("MdwFile", "")
            SAVE_MDW_NAME = ReadFromIni("MdwName", "")
            SAVE_TXT_FILE = ReadFromIni("TXTFile", t_temp & "\hits.txt")

            ' The stored MdwPass text is passed through Coding64.Base64_Decode, and the result is
            ' kept in SAVE_MDW_PASS.
            tempStrDecode = New Coding64
            SAVE_MDW_PASS = tempStrDecode.Base64_Decode(ReadFromIni("MdwPass", ""))
            tempStrDecode = Nothing

            'jazyk
            LANG_ID = CType(ReadFromIni("LangID", "1"), Integer)
            If LANG_ID < 1 Then LANG_ID = 1

            'zvuk
            SOUND_ZASAH = ReadFromIni("SoundZasah", "zasah.wav")
            ' SOUND_DIR must already be read, since the hit sound is loaded from that folder plus
            ' the file name.
            SoundByte = NactiZvuk(SOUND_DIR & "\" & SOUND_ZASAH)

            'soubor s parametry terce
            TercFile = ReadFromIni("TercSoubor", "treninkovy.terc")

            t_temp = ReadFromIni("LedPanelHeight", "64")
            If IsNumeric(t_temp) Then
                LEDPanel.Height = CType(t_temp, Integer)
            Else
                LEDPanel.Height = 64
            End If
            WriteToIni("LedPanelHeight", LEDPanel.Height.ToString)

            t_temp = ReadFromIni("DontSearchTarget", "0")
            If IsNumeric(t_temp) Then
                NehledatTerce = CType(t_temp, Integer)
            Else
                NehledatTerce = 0
            End If
            WriteToIni("DontSearchTarget", NehledatTerce.ToString)

            ' The value is saved back and split on semicolons, so the default yields the three
            ' parts "-65536", "Solid" and "1" in HitIsCircleType.
            t_temp = ReadFromIni("CircleTypeHitIs", "-65536;Solid;1")
            WriteToIni("CircleTypeHitIs", t_temp)
            HitIsCircleType = t_temp.Split(";"c)

            ' The five LEDs are squares whose side equals the panel height, placed edge to edge:
            ' with height 64 they sit at left 0, 64, 128, 192 and 256, and the panel width becomes
            ' 320.
            Led1.Left = 0
            Led1.Top = 0
            Led1.Height = LEDPanel.Height
            Led1.Width = LEDPanel.Height

            Led2.Left = Led1.Left + LEDPanel.Height
            Led2.Top = 0
            Led2.Height = LEDPanel.Height
            Led2.Width = LEDPanel.Height
            Led3.Left = Led2.Left + LEDPanel.Height
            Led3.Top = 0
            Led3.Height = LEDPanel.Height
            Led3.Width = LEDPanel.Height

            Led4.Left = Led3.Left + LEDPanel.Height
            Led4.Top = 0
            Led4.Height = LEDPanel.Height
            Led4.Width = LEDPanel.Height
            Led5.Left = Led4.Left + LEDPanel.Height
            Led5.Top = 0
            Led5.Height = LEDPanel.Height
            Led5.Width = LEDPanel.Height

            LEDPanel.Width = Led5.Left + LEDPanel.Height
            PrintTemplate = ReadFromIni("PrintTemplate", "")

            ' The communication stop flag is cleared only when every step above succeeded, because
            ' an exception jumps past this line.
            STOP_KOMUNIKACE = 0
        Catch ex As Exception
            MsgBox("Error in PrectiNastaveniZRegistru: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Position and size are stored only when the window is not minimized, so the minimized
    ''' placement never becomes the restore geometry. WindowState itself is always stored, and any
    ''' exception is swallowed silently.
    ''' </summary>
    Private Sub MenuKonec()
        'skonceni programu
        Dim iTemp, iSloup As Integer
        Dim t_polozkaReg As String
        Try
            ' nastaveni velikosti okna

            If (Not (Me.WindowState = FormWindowState.Minimized)) Then
                WriteToIni("FormLeft", CStr(Me.Left))
                WriteToIni("FormTop", CStr(Me.Top))
                WriteToIni("FormWidth", CStr(Me.Width))
                WriteToIni("FormHeight", CStr(Me.Height))
            End If
            WriteToIni("WindowState", Me.WindowState.ToString)


            ' nastaveni velikosti sloupcu v tabulce
            For iSloup = 0 To TabZasahy.ColumnCount - 1
                t_polozkaReg = "Col" & CStr(iSloup)
                iTemp = TabZasahy.Columns.Item(iSloup).Width
                WriteToIni(t_polozkaReg, iTemp.ToString)
            Next iSloup
        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs only if the time-synch thread exists. It raises the stop flag and spins without
    ''' sleeping until the thread sets THREAD_TIME_SYNCH_UKONCEN.
    ''' </summary>
    Private Sub UkonciVlaknoTimeSynch()
        'ukonceni vlakna pro synchronizaci casu
        Dim iDelka As Long
        Try
            If (Not IsNothing(lTimeSynch)) Then
                UKONCIT_VLAKNO_TIME_SYNCH = True
                iDelka = Now.Ticks
                WriteLog(DIAG, "ThSynch konci...")
                While THREAD_TIME_SYNCH_UKONCEN = False
                    ' 10,000,000 ticks of 100 ns each is one second; after that the thread is
                    ' aborted instead of waited for.
                    If iDelka + 10000000 < Now.Ticks Then
                        ' The reference is checked again because it could have been cleared while
                        ' the loop was spinning.
                        If IsNothing(lTimeSynch) Then
                            Exit While
                        Else
                            lTimeSynch.Abort()
                            Exit While
                        End If
                    End If
                End While
                WriteLog(DIAG, "ThSynch konec")
                ' The log is flushed under the "atarget" name so that the shutdown messages are
                ' written out.
                FlushLog(DIAG, CType("atarget", Char()))
                lTimeSynch = Nothing
            End If
        Catch ex As Exception
            WriteLog(DIAG, "UkonciVlaknoTimeSynch ERROR " & ex.Message.ToString)
            FlushLog(DIAG, CType("atarget", Char()))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other stop routines, this one aborts at once without a flag or a wait, and it has
    ''' no Try block, so an exception reaches the caller.
    ''' </summary>
    Private Sub UkonciVlaknoZavodni()
        'ukonceni vlakna pro ledku a prehravani zadanych zvuku
        WriteLog(DIAG, "ThZavod konci...")
        If (Not IsNothing(lTimerZavodni)) Then
            lTimerZavodni.Abort()
            lTimerZavodni = Nothing
        End If
        WriteLog(DIAG, "ThZavod konec")
        FlushLog(DIAG, CType("atarget", Char()))
    End Sub

    ''' <summary>
    ''' Same flag-and-spin pattern as the time-synch routine, but there is no null check:
    ''' lTimerSourThread must still be set if the one-second timeout is reached. A failure shows a
    ''' message box and leaves the reference uncleared.
    ''' </summary>
    Private Sub UkonciVlaknoSour()
        Dim iDelka As Long
        Try
            UKONCIT_VLAKNO_TIMER_SOUR = True
            iDelka = Now.Ticks
            WriteLog(DIAG, "ThSour konci...")
            While THREAD_TIMER_SOUR_UKONCEN = False
                If iDelka + 10000000 < Now.Ticks Then
                    lTimerSourThread.Abort()
                    Exit While
                End If
            End While
            WriteLog(DIAG, "ThSour konec")
            FlushLog(DIAG, CType("atarget", Char()))
            lTimerSourThread = Nothing
        Catch ex As Exception
            MsgBox("Error in UkonciVlaknoSour: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Same one-second flag-and-spin pattern for the serial-port thread; lTimerPortThread must be
    ''' set if the timeout expires and Abort is needed.
    ''' </summary>
    Private Sub UkonciVlaknoPort()
        'ukonceni vlakna pro zpracovani signalu ze serioveho portu
        Dim iDelka As Long
        Try
            UKONCIT_VLAKNO_TIMER_PORT = True
            iDelka = Now.Ticks
            WriteLog(DIAG, "ThPort konci...")
            While THREAD_TIMER_PORT_UKONCEN = False
                If iDelka + 10000000 < Now.Ticks Then
                    lTimerPortThread.Abort()
                    Exit While
                End If
            End While
            WriteLog(DIAG, "ThPort konec")
            FlushLog(DIAG, CType("atarget", Char()))
            lTimerPortThread = Nothing
        Catch ex As Exception
            MsgBox("Error in UkonciVlaknoPort: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the IP thread, which is waited on through THREAD_TIMER_IP_UKONCEN and
    ''' aborted via lTimerIPThread after one second.
    ''' </summary>
    Private Sub UkonciVlaknoIP()
        'ukonceni vlakna pro zpracovani signalu z IP
        Dim iDelka As Long
        Try
            UKONCIT_VLAKNO_TIMER_IP = True
            iDelka = Now.Ticks
            WriteLog(DIAG, "ThIP konci...")
            While THREAD_TIMER_IP_UKONCEN = False
                If iDelka + 10000000 < Now.Ticks Then
                    lTimerIPThread.Abort()
                    Exit While
                End If
            End While
            WriteLog(DIAG, "ThIP konec")
            FlushLog(DIAG, CType("atarget", Char()))
            lTimerIPThread = Nothing
        Catch ex As Exception
            MsgBox("Error in UkonciVlaknoIP: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub
#End Region

End Class
