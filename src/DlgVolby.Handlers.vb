' Copies settings held in MainForm into the dialog's controls when the form loads, and fills lists
' of COM ports, baud rates, WAV sounds, languages and targets read from *.terc XML files. While
' the user edits, CheckedChanged and SelectedIndexChanged handlers keep dependent controls enabled
' or visible. Validating and Validated handler pairs use ValidateNumber and ValidateIPAddress,
' which report problems by throwing localized exceptions, to keep focus in a bad box and to set or
' clear an ErrorProvider message. Targets load in a chain: NactiNazvyTercu calls NactiTerc for
' each file, and NactiTerc calls NactiAtributy for each TERC element, filling four parallel arrays
' whose index matches cbTarget. The browse buttons store a chosen file as a path relative to the
' executable's folder when one can be built.
Imports System.IO

Partial Public Class DlgVolby
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True or throws, never False, so callers treat any exception as invalid input and use
    ''' its message. The parsed value comes back through dval.
    ''' </summary>
    Private Function ValidateNumber(ByVal txt As String, ByRef dval As Double) As Boolean
        ' This check sits outside the Try, so the "NumMissing" message reaches the caller as it is
        ' and is not wrapped like the format errors below.
        If (txt.Length = 0) Then
            Throw New Exception(MainForm.LNG.LoadString("NumMissing", "Musíte zadat číslo!", MainForm.LANG_ID))
        End If

        Try
            ' Both parses use only AllowDecimalPoint, so signs, thousands separators and
            ' surrounding spaces are refused. The en-US culture is tried first and cs-CZ second,
            ' so either separator is accepted: "2.5" parses under en-US, while "2,5" fails there
            ' and parses under cs-CZ as 2.5.
            If Not (Double.TryParse(txt, Globalization.NumberStyles.AllowDecimalPoint, New Globalization.CultureInfo("en-US"), dval)) AndAlso Not (Double.TryParse(txt, Globalization.NumberStyles.AllowDecimalPoint, New Globalization.CultureInfo("cs-CZ"), dval)) Then
                Throw New Exception(MainForm.LNG.LoadString("NumWrongFormat", "Číslo nemá správný formát!", MainForm.LANG_ID))
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(MainForm.LNG.LoadString("NumWrongFormat", "Číslo nemá správný formát!", MainForm.LANG_ID) + " '" + ex.Message + "'")
        End Try

    End Function


    ''' <summary>
    ''' Like ValidateNumber, returns True or throws a localized exception. IPAddress.TryParse
    ''' accepts IPv6 text as well as dotted IPv4.
    ''' </summary>
    Private Function ValidateIPAddress(ByVal txt As String) As Boolean
        Try
            Dim ipOut As System.Net.IPAddress = Nothing
            If Not (System.Net.IPAddress.TryParse(txt, ipOut)) Then
                Throw New Exception(MainForm.LNG.LoadString("IPWrongFormat", "IP adresa nemá správný formát!", MainForm.LANG_ID))
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(MainForm.LNG.LoadString("IPWrongFormat", "IP adresa nemá správný formát!", MainForm.LANG_ID) + " '" + ex.Message + "'")
        End Try
    End Function

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' The caller of ShowDialog sees Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    ''' <summary>
    ''' All six buttons are cleared first, so exactly one ends up checked. An empty or unknown
    ''' AppPrio string falls back to Normal.
    ''' </summary>
    Private Sub InitPriorita()
        rbPrioRealTime.Checked = False
        rbPrioHigh.Checked = False
        rbPrioAboveNormal.Checked = False
        rbPrioNormal.Checked = False
        rbPrioBelowNormal.Checked = False
        rbPrioIdle.Checked = False

        Select Case MainForm.AppPrio
            Case "RealTime"
                rbPrioRealTime.Checked = True
            Case "High"
                rbPrioHigh.Checked = True
            Case "AboveNormal"
                rbPrioAboveNormal.Checked = True
            Case "Normal"
                rbPrioNormal.Checked = True
            Case "BelowNormal"
                rbPrioBelowNormal.Checked = True
            Case "Idle"
                rbPrioIdle.Checked = True
            Case Else
                rbPrioNormal.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Maps the checked button back to the same strings that InitPriorita reads. If no button is
    ''' checked, AppPrio keeps its old value and is still written under "AppPriority".
    ''' </summary>
    Private Sub NastavitPrioritu()
        If (rbPrioRealTime.Checked) Then MainForm.AppPrio = "RealTime"
        If (rbPrioHigh.Checked) Then MainForm.AppPrio = "High"
        If (rbPrioAboveNormal.Checked) Then MainForm.AppPrio = "AboveNormal"
        If (rbPrioNormal.Checked) Then MainForm.AppPrio = "Normal"
        If (rbPrioBelowNormal.Checked) Then MainForm.AppPrio = "BelowNormal"
        If (rbPrioIdle.Checked) Then MainForm.AppPrio = "Idle"

        MainForm.WriteToIni("AppPriority", MainForm.AppPrio)
    End Sub

    ''' <summary>
    ''' Every step runs inside one Try. The first exception shows a message box and skips the rest,
    ''' so later controls keep their designer values. Assigning Checked or SelectedIndex here also
    ''' raises the CheckedChanged and SelectedIndexChanged handlers below, which set the enabled and
    ''' visible state.
    ''' </summary>
    Private Sub DlgVolby_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try

            If Not IsNothing(MainForm.COMPorts) Then
                For i = 0 To MainForm.COMPorts.Length - 1
                    cbCommPort.Items.Add(MainForm.COMPorts(i))
                Next
                ' A stored index past the end of the port list, or a port name no longer in the
                ' combo, selects the first port.
                If MainForm.IndexCOMPort > MainForm.COMPorts.Length - 1 Then
                    i = 0
                Else
                    i = cbCommPort.FindStringExact(MainForm.COMPorts(MainForm.IndexCOMPort))
                    If i = -1 Then
                        i = 0
                    End If
                End If

                cbCommPort.SelectedIndex = i
            End If

            ' Bit per sec
            cbBitPerSec.Items.Add("110")
            cbBitPerSec.Items.Add("300")
            cbBitPerSec.Items.Add("1200")
            cbBitPerSec.Items.Add("2400")
            cbBitPerSec.Items.Add("4800")
            cbBitPerSec.Items.Add("9600")
            cbBitPerSec.Items.Add("19200")
            cbBitPerSec.Items.Add("38400")
            cbBitPerSec.Items.Add("57600")
            cbBitPerSec.Items.Add("115200")

            ' The list indexes are 0 = 110 through 8 = 57600 and 9 = 115200. A stored rate not in
            ' the list, such as "14400", gives -1 and falls back to index 8, which is 57600, the
            ' same value as the ReadFromIni default.
            Dim bitst As String = MainForm.ReadFromIni("CommBits", "57600")
            i = cbBitPerSec.FindStringExact(bitst)
            If i = -1 Then
                i = 8
            End If

            cbBitPerSec.SelectedIndex = i

            ' Only the first element of IPAdress is shown.
            txtIP.Text = MainForm.IPAdress(0).ToString()
            txtPort.Text = MainForm.IPPort.ToString()

            ' A KOMUNIKACE value other than "COM" or "TCP" leaves both radio buttons as the
            ' designer set them.
            If (MainForm.KOMUNIKACE = "COM") Then
                rbSerComm.Checked = True
                rbTCPComm.Checked = False
            End If

            If (MainForm.KOMUNIKACE = "TCP") Then
                rbTCPComm.Checked = True
                rbSerComm.Checked = False
            End If

            Dim strings() As String
            Dim strZaznam As String
            For Each strZaznam In My.Computer.FileSystem.GetFiles( _
          MainForm.SOUND_DIR, _
          Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.wav")

                ' Only the part after the last backslash or slash is kept. That bare file name is
                ' what SOUND_ZASAH is compared with.
                strings = strZaznam.Split("\"c, "/"c)
                cbZasahPachatele.Items.Add(strings(strings.Length - 1).ToString())
            Next

            ' FindStringExact ignores case. If SOUND_ZASAH matches no listed file, it returns -1
            ' and the combo is left with no selection.
            cbZasahPachatele.SelectedIndex = cbZasahPachatele.FindStringExact(MainForm.SOUND_ZASAH)

            txtStredX.Text = MainForm.STRED_TERC_X.ToString()
            txtStredY.Text = MainForm.STRED_TERC_Y.ToString()
            txtMaxRozmerTerce.Text = MainForm.MAX_ROZMER_TERCE.ToString()
            txtPresnostMM.Text = MainForm.PRESNOST_MM.ToString()
            txtPresnostPX.Text = MainForm.PRESNOST_PX.ToString()

            ' These three boxes are disabled again below, together with the hit-limit controls,
            ' when the check box state is set.
            If MainForm.ZasahNezasahZTerce = 1 Then
                txtStredX.Enabled = False
                txtStredY.Enabled = False
                txtMaxRozmerTerce.Enabled = False
            End If

            txtPrumNaboje.Text = MainForm.Prumer_naboje
            txtHitIs.Text = MainForm.HitIs

            If MainForm.Zobrazit_Soradnice_zasahu = 1 Then chbPomocneVypisySouradnice.Checked = True Else chbPomocneVypisySouradnice.Checked = False

            ' The value works as two flags: 1 checks chbPrehoSour, 2 checks chbPrehoSour90 and 3
            ' checks both. Any other value clears both boxes.
            Select Case (MainForm.Prehodit_Soradnice_Terce)
                Case 0
                    chbPrehoSour.Checked = False
                    chbPrehoSour90.Checked = False
                Case 1
                    chbPrehoSour.Checked = True
                    chbPrehoSour90.Checked = False
                Case 2
                    chbPrehoSour.Checked = False
                    chbPrehoSour90.Checked = True
                Case 3
                    chbPrehoSour.Checked = True
                    chbPrehoSour90.Checked = True
                Case Else
                    chbPrehoSour.Checked = False
                    chbPrehoSour90.Checked = False

            End Select

            If MainForm.AktivacePrvnim = 1 Then chbAktivacePrvnim.Checked = True Else chbAktivacePrvnim.Checked = False

            If MainForm.ZasahNezasahZTerce = 1 Then
                chbZasahNezasahTerc.Checked = True
                lblHitIs1.Enabled = False
                txtHitIs.Enabled = False
                lblHitIs2.Enabled = False
            Else
                chbZasahNezasahTerc.Checked = False
                lblHitIs1.Enabled = True
                txtHitIs.Enabled = True
                lblHitIs2.Enabled = True
            End If

            ' The result of ExamineBit for positions 1 to 5 of NEZASAH_BLIK_LED sets chbLED1 to
            ' chbLED5 in order.
            If (MainForm.ExamineBit(MainForm.NEZASAH_BLIK_LED, 1)) Then chbLED1.Checked = True Else chbLED1.Checked = False
            If (MainForm.ExamineBit(MainForm.NEZASAH_BLIK_LED, 2)) Then chbLED2.Checked = True Else chbLED2.Checked = False
            If (MainForm.ExamineBit(MainForm.NEZASAH_BLIK_LED, 3)) Then chbLED3.Checked = True Else chbLED3.Checked = False
            If (MainForm.ExamineBit(MainForm.NEZASAH_BLIK_LED, 4)) Then chbLED4.Checked = True Else chbLED4.Checked = False
            If (MainForm.ExamineBit(MainForm.NEZASAH_BLIK_LED, 5)) Then chbLED5.Checked = True Else chbLED5.Checked = False

            If MainForm.UkazatJmeno = 1 Then chbShooterName.Checked = True Else chbShooterName.Checked = False


            ' Ukládání dat...
            cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveNone", "neukládat", MainForm.LANG_ID))
            cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveMDB", "MDB databáze", MainForm.LANG_ID))
            cbUkladat.Items.Add(MainForm.LNG.LoadString("txtSaveTXT", "TXT databáze", MainForm.LANG_ID))
            ' The combo indexes are 0 = none, 1 = MDB and 2 = TXT. Index 0 is the default when
            ' both flags are 0.
            cbUkladat.SelectedIndex = 0

            ' Selecting index 1 also runs cbUkladat_SelectedIndexChanged, so the group visibility
            ' set here matches what that handler sets.
            If MainForm.UkladatMDBData = 1 Then
                cbUkladat.SelectedIndex = 1
                grpUkladaniMDB.Visible = True
                grpUkladaniTXT.Visible = False
            Else
                grpUkladaniMDB.Visible = False
            End If

            ' This is checked after the MDB flag, so when both flags are 1 the TXT choice wins.
            If MainForm.UkladatTXTData = 1 Then
                cbUkladat.SelectedIndex = 2
                grpUkladaniMDB.Visible = False
                grpUkladaniTXT.Visible = True
            Else
                grpUkladaniTXT.Visible = False
            End If

            If MainForm.ZeptatNaUlozeni = 1 Then chbZeptatNaUlozeni.Checked = True Else chbZeptatNaUlozeni.Checked = False
            txtMDBSaveFolder.Text = MainForm.SAVE_MDB_FILE
            txtMDWSaveFolder.Text = MainForm.SAVE_MDW_FILE
            txtMDBJmeno.Text = MainForm.SAVE_MDW_NAME
            txtMDBHeslo.Text = MainForm.SAVE_MDW_PASS
            txtTXTSaveFolder.Text = MainForm.SAVE_TXT_FILE

            ' Only 0 counts as sound off; any other value turns sound on.
            If MainForm.ZVUK_POVOLEN = 0 Then
                rbVypnutyZvuk.Checked = True
                rbZapnutyZvuk.Checked = False
            Else
                rbVypnutyZvuk.Checked = False
                rbZapnutyZvuk.Checked = True
            End If

            ' Checking a mode button raises its CheckedChanged handler, which shows grpCasy only
            ' in race mode.
            If MainForm.MODE = 0 Then
                rbModeTrenink.Checked = True
                rbModeZavod.Checked = False
            Else
                rbModeTrenink.Checked = False
                rbModeZavod.Checked = True
            End If

            If MainForm.CAS = 0 Then
                rbTime1.Checked = True
                rbTime2.Checked = False
            Else
                rbTime1.Checked = False
                rbTime2.Checked = True
            End If

            txtTime1.Text = MainForm.CAS1
            txtTime2.Text = MainForm.CAS2
            ' The box shows ten times the stored value, so 0.3 appears as "3". Code that reads the
            ' box back has to divide by ten to return to the stored scale.
            txtMinTime.Text = (MainForm.MinCasMeziZasahy * 10)

            ' This rebuilds cbTarget and the target arrays. It must run before the search below,
            ' which relies on cbTarget index i matching SOUBORY_TERCU(i).
            NactiNazvyTercu()

            ' File names are compared case-insensitively. If TercFile matches no file, cbTarget
            ' stays unselected.
            If Not IsNothing(SOUBORY_TERCU) Then
                For i = 0 To SOUBORY_TERCU.Length - 1
                    If (MainForm.TercFile.ToUpper() = SOUBORY_TERCU(i).ToUpper()) Then
                        cbTarget.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

            ' Jazyk
            If Not IsNothing(MainForm.LNG.LANG) Then

                ' Entry 0 of langstring is skipped, so combo index k shows langstring(k + 1). That
                ' is why LANG_ID 2 selects index 1, and LANG_ID 0 leaves no language selected.
                For i = 1 To MainForm.LNG.LANG(0).langstring.Length - 1
                    cbLanguage.Items.Add(MainForm.LNG.LANG(0).langstring(i).ToString())
                Next

                If MainForm.LANG_ID > 0 Then
                    cbLanguage.SelectedIndex = MainForm.LANG_ID - 1
                End If

                ' LoadResStrings is given this form and the current language id.
                MainForm.LNG.LoadResStrings(Me, MainForm.LANG_ID)


            End If


            ' nastaveni priority
            InitPriorita()

            ' load timeserveru
            If MainForm.TimeServer = 1 Then
                ' TimeServer 1 checks chbPCjeServer, 2 checks chbPCneniServer and 0 clears both.
                ' The Enabled lines repeat what the CheckedChanged handlers do, because those
                ' handlers do not run when Checked already has the assigned value.
                chbPCjeServer.Checked = True

                lblTimeServerPort.Enabled = True
                txtTimeServerPort.Enabled = True

                chbPCneniServer.Checked = False

                lblIPTimeServer.Enabled = False
                txtIPTimeServer.Enabled = False
                lblTimeServerPort2.Enabled = False
                txtTimeServerPort2.Enabled = False

                lblTimeServerRef.Enabled = False
                numTimeServerRef.Enabled = False
                lblTimeServerMin.Enabled = False
            End If
            If MainForm.TimeServer = 2 Then
                chbPCneniServer.Checked = True
                lblTimeServerPort.Enabled = False
                txtTimeServerPort.Enabled = False

                chbPCjeServer.Checked = False


                lblIPTimeServer.Enabled = True
                txtIPTimeServer.Enabled = True
                lblTimeServerPort2.Enabled = True
                txtTimeServerPort2.Enabled = True

                lblTimeServerRef.Enabled = True
                numTimeServerRef.Enabled = True
                lblTimeServerMin.Enabled = True

            End If
            If MainForm.TimeServer = 0 Then
                chbPCneniServer.Checked = False
                lblTimeServerPort.Enabled = False
                txtTimeServerPort.Enabled = False

                chbPCjeServer.Checked = False


                lblIPTimeServer.Enabled = False
                txtIPTimeServer.Enabled = False
                lblTimeServerPort2.Enabled = False
                txtTimeServerPort2.Enabled = False

                lblTimeServerRef.Enabled = False
                numTimeServerRef.Enabled = False
                lblTimeServerMin.Enabled = False

            End If

            txtTimeServerPort.Text = MainForm.PortTimeServer.ToString()
            txtTimeServerPort2.Text = MainForm.PortTimeClient.ToString()
            txtIPTimeServer.Text = MainForm.IPTimeServer
            ' A NumericUpDown throws when Value is outside its Minimum to Maximum range. That
            ' exception would end in the Catch below.
            numTimeServerRef.Value = MainForm.TimeSynchEvery

        Catch ex As Exception
            ' Any exception from the loading steps is shown here, with the localized "ATarget"
            ' text as the caption.
            MessageBox.Show(ex.Message.ToString, MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only a TERC element adds an entry. All four arrays grow by one slot together, so they always
    ''' keep the same length.
    ''' </summary>
    Private Sub NactiAtributy(ByVal lReader As System.Xml.XmlReader)
        Dim i As Integer
        Dim sAtt As String
        Select Case lReader.Name.ToUpper()
            Case "TERC"
                If IsNothing(NAZVY_TERCU) Then
                    i = 0
                Else
                    i = NAZVY_TERCU.Length
                End If


                ' ReDim Preserve keeps earlier entries and adds index i. When an attribute is
                ' missing, its slot stays Nothing.
                ReDim Preserve NAZVY_TERCU(i)
                ReDim Preserve IMGSOUBORY_TERCU(i)
                ReDim Preserve SOUBORY_TERCU(i)
                ReDim Preserve VELIKOSTI_TERCU(i)


                ' The file name is taken from the reader's base URI. Every TERC element in the
                ' same file gets the same file name.
                SOUBORY_TERCU(i) = Path.GetFileName(lReader.BaseURI)
                sAtt = lReader.GetAttribute("imgfile")
                If Not String.IsNullOrEmpty(sAtt) Then
                    IMGSOUBORY_TERCU(i) = sAtt
                End If
                sAtt = lReader.GetAttribute("name")
                If Not String.IsNullOrEmpty(sAtt) Then
                    NAZVY_TERCU(i) = sAtt
                End If
                sAtt = lReader.GetAttribute("size")
                If Not String.IsNullOrEmpty(sAtt) Then
                    VELIKOSTI_TERCU(i) = sAtt
                End If
        End Select
    End Sub

    Private Function NactiTerc(ByVal tercfilename As String) As Boolean
        Dim szVystup As String
        ' An empty name is reported with a fixed Czech message that is not looked up in LNG, and
        ' the method returns False.
        If tercfilename.Length <= 0 Then

            szVystup = "Není zadán konfigurační soubor!"
            MessageBox.Show(szVystup, MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False

        End If

        Dim xmlReader As System.Xml.XmlReader
        Dim textReader As New System.Xml.XmlTextReader(tercfilename)
        ' With no resolver, the reader does not fetch external resources that the XML refers to.
        textReader.XmlResolver = Nothing
        xmlReader = textReader

        Try

            'Process all XML nodes in the file

            While xmlReader.Read()


                Select Case xmlReader.NodeType

                    Case Xml.XmlNodeType.Element 'Identified a start element
                        ' Element names are compared case-insensitively, so <terc> and <TERC> both
                        ' count.
                        Select Case xmlReader.Name.ToUpper()
                            Case "TERC"
                                If xmlReader.HasAttributes Then
                                    NactiAtributy(xmlReader)
                                End If
                        End Select
                End Select
            End While

        Catch oError As Exception
            ' A parse error stops reading this file and returns False. Any TERC entries added from
            ' the file before the error stay in the arrays.
            MessageBox.Show(MainForm.LNG.LoadString("LoadTargetErr", "Chyba v konfiguračním souboru terče!", MainForm.LANG_ID) + vbCrLf + vbCrLf + oError.Message.ToString(), MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        Finally
            ' The Finally block closes the file even when the Catch returns early.
            If Not IsNothing(xmlReader) Then
                xmlReader.Close()
            End If

        End Try

        Return True
    End Function

    Private Sub NactiNazvyTercu()
        Dim filename As String
        ' All four arrays and the combo are reset, so a second call does not append to the results
        ' of the first. When no *.terc file is found, they stay Nothing and empty.
        NAZVY_TERCU = Nothing
        IMGSOUBORY_TERCU = Nothing
        SOUBORY_TERCU = Nothing
        VELIKOSTI_TERCU = Nothing
        cbTarget.Items.Clear()
        'adresář pro terče
        Dim adresarTercu As String = MainForm.TERC_DIR

        ' A missing TERC_DIR makes GetFiles throw. The exception is not caught here, so it reaches
        ' the caller. Directory.GetFiles does not guarantee any order, and the order of cbTarget
        ' follows it.
        For Each filename In Directory.GetFiles(adresarTercu, "*.terc")

            NactiTerc(filename)

        Next filename

        Dim i As Integer
        If Not IsNothing(NAZVY_TERCU) Then

            For i = 0 To NAZVY_TERCU.Length - 1
                ' A target with no name is listed by its file name.
                cbTarget.Items.Add(If(NAZVY_TERCU(i), SOUBORY_TERCU(i)))
            Next
        End If

    End Sub

    Private Sub btnZasahPachatele_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZasahZvuk.Click
        ' The sound path is SOUND_DIR, a backslash and the selected file name. That name is bare
        ' because the load step keeps only the part after the last separator.
        MainForm.PrehrajZvuk(MainForm.SOUND_DIR & "\" & cbZasahPachatele.Text, sndAsync)
    End Sub

    Private Sub Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStredY.Validated, txtStredX.Validated, txtMaxRozmerTerce.Validated, txtHitIs.Validated, txtMDBSaveFolder.Validated
        ' Validated runs only when Validating was not cancelled. This handler also serves
        ' txtMDBSaveFolder, which clears the MDB extension error once the text passes.
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' All validating handlers follow the same pattern. Setting e.Cancel keeps focus in the box,
    ''' the whole text is selected for retyping, and the exception message is shown next to the box.
    ''' </summary>
    Private Sub Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStredY.Validating, txtStredX.Validating, txtMaxRozmerTerce.Validating, txtHitIs.Validating
        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            ValidateNumber(txt.Text, d)

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub rbModeTrenink_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbModeTrenink.CheckedChanged
        grpCasy.Visible = False
    End Sub

    Private Sub rbModeZavod_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbModeZavod.CheckedChanged
        grpCasy.Visible = True
    End Sub

    Private Sub txtTime1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime1.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' Checks only that the text is a number; no range is applied.
    ''' </summary>
    Private Sub txtTime1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTime1.Validating
        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            ValidateNumber(txt.Text, d)

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub txtTime2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime2.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    Private Sub txtTime2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTime2.Validating
        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            ValidateNumber(txt.Text, d)

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub txtPrumNaboje_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrumNaboje.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    Private Sub txtPrumNaboje_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPrumNaboje.Validating
        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            ValidateNumber(txt.Text, d)

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub rbSerComm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSerComm.CheckedChanged
        ' Moving the selection raises CheckedChanged on both radio buttons. Only the handler of
        ' the newly checked button acts, so the two handlers do not undo each other.
        If rbSerComm.Checked = True Then
            lblComPort.Enabled = True
            cbCommPort.Enabled = True
            lblBitPerSec.Enabled = True
            cbBitPerSec.Enabled = True

            lblIP.Enabled = False
            txtIP.Enabled = False

            lblPort.Enabled = False
            txtPort.Enabled = False
        End If
    End Sub

    Private Sub rbTCPComm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTCPComm.CheckedChanged
        If rbTCPComm.Checked = True Then
            lblComPort.Enabled = False
            cbCommPort.Enabled = False
            lblBitPerSec.Enabled = False
            cbBitPerSec.Enabled = False

            lblIP.Enabled = True
            txtIP.Enabled = True

            lblPort.Enabled = True
            txtPort.Enabled = True
        End If
    End Sub

    Private Sub txtIP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIP.Validated, txtIPTimeServer.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    Private Sub txtIP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtIP.Validating
        ' The address is checked only in TCP mode. In serial mode any text, even an invalid one,
        ' is accepted. Empty text also passes.
        If Not rbTCPComm.Checked Then
            Return
        End If


        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            If txt.Text.Length > 0 Then
                ValidateIPAddress(txt.Text)
            End If
        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub txtPort_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.Validated, txtTimeServerPort.Validated, txtTimeServerPort2.Validated
        ErrorProvider1.SetError(CType(sender, Control), "")
    End Sub

    Private Sub txtPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPort.Validating
        ' The TCP port is checked only in TCP mode. Here "8080" passes, while "70000" is parsed
        ' and then rejected by the range check.
        If Not rbTCPComm.Checked Then
            Return
        End If

        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender

        Try
            If ValidateNumber(txt.Text, d) Then
                If d < 0 Or d > 65535 Then
                    Throw New Exception(MainForm.LNG.LoadString("NumWrongPort", "Port není správně zadaný!", MainForm.LANG_ID))

                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub btnSelMDBSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDBSaveFolder.Click

        ' CheckFileExists and CheckPathExists are turned off, so the user can name a database file
        ' that does not exist yet.
        OpenFileDialog.Filter = "Microsoft Access (*.mdb)|*.mdb"
        If (txtMDBSaveFolder.Text.Length > 0) Then
            ' The dialog opens in the folder of the current path. GetDirectoryName drops the file
            ' name, so "data\x.mdb" becomes "data".
            OpenFileDialog.InitialDirectory = Path.GetDirectoryName(txtMDBSaveFolder.Text)

        End If

        OpenFileDialog.DefaultExt = Path.GetExtension(txtMDBSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False

        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        If (OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim s As String
            s = OpenFileDialog.FileName

            Dim success As Boolean
            Dim root As String
            Dim outPath As New Text.StringBuilder(260)

            ' The base for the relative path is the folder that holds the running executable.
            root = Application.ExecutablePath
            root = Path.GetDirectoryName(root)

            ' Make the output path relative
            success = PathRelativePathTo _
                (outPath, _
                 root, FileAttributes.Directory, _
                 s, FileAttributes.Directory)

            ' PathRelativePathTo fails when the two paths share no common root, for example when
            ' they are on different drives. The absolute path is then kept. For an executable in
            ' C:\App and a chosen file C:\App\data\x.mdb, the result is ".\data\x.mdb". The buffer
            ' holds 260 characters.
            If success AndAlso outPath.Length > 0 Then
                s = outPath.ToString()

            End If

            txtMDBSaveFolder.Text = s

        End If

    End Sub

    Private Sub btnSelMDWSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelMDWSaveFolder.Click
        ' Same steps as the MDB browse handler, for the workgroup file in txtMDWSaveFolder.
        OpenFileDialog.Filter = "(*.mdw)|*.mdw"
        If (txtMDWSaveFolder.Text.Length > 0) Then
            OpenFileDialog.InitialDirectory = Path.GetDirectoryName(txtMDWSaveFolder.Text)

        End If
        OpenFileDialog.DefaultExt = Path.GetExtension(txtMDWSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False

        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDBW", "Vybrat informační soubor pracovní skupiny", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        If (OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim s As String
            s = OpenFileDialog.FileName

            Dim success As Boolean
            Dim root As String
            Dim outPath As New Text.StringBuilder(260)

            root = Application.ExecutablePath
            root = Path.GetDirectoryName(root)

            ' Make the output path relative
            success = PathRelativePathTo _
                (outPath, _
                 root, FileAttributes.Directory, _
                 s, FileAttributes.Directory)

            If success AndAlso outPath.Length > 0 Then
                s = outPath.ToString()

            End If

            txtMDWSaveFolder.Text = s
        End If
    End Sub

    Private Sub chbPCjeServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbPCjeServer.CheckedChanged
        ' Checking this box clears chbPCneniServer, which runs that handler's Else branch.
        ' Unchecking it disables only the server port and leaves the client controls as they were,
        ' so both boxes can end up unchecked, which matches TimeServer 0.
        If chbPCjeServer.Checked = True Then
            lblTimeServerPort.Enabled = True  'port modrym
            txtTimeServerPort.Enabled = True

            chbPCneniServer.Checked = False 'ostatni jsou sedym

            lblIPTimeServer.Enabled = False
            txtIPTimeServer.Enabled = False
            lblTimeServerPort2.Enabled = False
            txtTimeServerPort2.Enabled = False

            lblTimeServerRef.Enabled = False
            numTimeServerRef.Enabled = False
            lblTimeServerMin.Enabled = False


        Else
            lblTimeServerPort.Enabled = False  'port sedym
            txtTimeServerPort.Enabled = False
        End If
    End Sub

    Private Sub chbPCneniServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbPCneniServer.CheckedChanged
        ' When checked, the time-server address, the client port and the sync interval are
        ' enabled. When unchecked, they are disabled.
        If chbPCneniServer.Checked = True Then
            lblIPTimeServer.Enabled = True
            txtIPTimeServer.Enabled = True
            lblTimeServerPort2.Enabled = True
            txtTimeServerPort2.Enabled = True

            lblTimeServerRef.Enabled = True
            numTimeServerRef.Enabled = True
            lblTimeServerMin.Enabled = True

            ' Checking this clears chbPCjeServer, so at most one time-server mode is active.
            chbPCjeServer.Checked = False

            lblTimeServerPort.Enabled = False
            txtTimeServerPort.Enabled = False
        Else
            lblIPTimeServer.Enabled = False
            txtIPTimeServer.Enabled = False
            lblTimeServerPort2.Enabled = False
            txtTimeServerPort2.Enabled = False

            lblTimeServerRef.Enabled = False
            numTimeServerRef.Enabled = False
            lblTimeServerMin.Enabled = False
        End If
    End Sub

    Private Sub chbZasahNezasahTerc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbZasahNezasahTerc.CheckedChanged
        ' When the target decides hit or miss, the centre, the size and the hit limit are not used.
        Dim zTerce As Boolean = chbZasahNezasahTerc.Checked
        txtStredX.Enabled = Not zTerce
        txtStredY.Enabled = Not zTerce
        txtMaxRozmerTerce.Enabled = Not zTerce
        lblHitIs1.Enabled = Not zTerce
        txtHitIs.Enabled = Not zTerce
        lblHitIs2.Enabled = Not zTerce
    End Sub

    Private Sub cbUkladat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUkladat.SelectedIndexChanged
        ' The indexes follow the order of the items added on load. Index -1 (no selection) matches
        ' no case, so visibility is left unchanged.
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

    Private Sub btnSelTXTSaveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelTXTSaveFolder.Click
        ' Same steps as the MDB browse handler, for the text database file. The dialog title
        ' reuses the "SelectDB" text.
        OpenFileDialog.Filter = "Text (*.txt)|*.txt"
        If (txtTXTSaveFolder.Text.Length > 0) Then
            OpenFileDialog.InitialDirectory = Path.GetDirectoryName(txtTXTSaveFolder.Text)
        End If
        OpenFileDialog.DefaultExt = Path.GetExtension(txtTXTSaveFolder.Text)
        OpenFileDialog.CheckFileExists = False
        OpenFileDialog.CheckPathExists = False

        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        If (OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim s As String
            s = OpenFileDialog.FileName

            Dim success As Boolean
            Dim root As String
            Dim outPath As New Text.StringBuilder(260)

            root = Application.ExecutablePath
            root = Path.GetDirectoryName(root)

            ' Make the output path relative
            success = PathRelativePathTo _
                (outPath, _
                 root, FileAttributes.Directory, _
                 s, FileAttributes.Directory)

            If success AndAlso outPath.Length > 0 Then
                s = outPath.ToString()

            End If

            txtTXTSaveFolder.Text = s
        End If
    End Sub

    Private Sub txtIPTimeServer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtIPTimeServer.Validating
        ' The address is checked only when this computer takes its time from a server; a missing
        ' address is reported by OK.
        If Not chbPCneniServer.Checked Then
            Return
        End If

        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        Try
            If txt.Text.Length > 0 Then
                ValidateIPAddress(txt.Text)
            End If
        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Serves both time-server port boxes and, unlike the TCP port check, does not depend on the
    ''' selected mode. An empty box fails with the "NumMissing" message.
    ''' </summary>
    Private Sub txtTimeServerPort_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTimeServerPort.Validating, txtTimeServerPort2.Validating
        Dim d As Double
        Dim txt As System.Windows.Forms.TextBox
        txt = sender

        Try
            If ValidateNumber(txt.Text, d) Then
                If d < 0 Or d > 65535 Then
                    Throw New Exception(MainForm.LNG.LoadString("NumWrongPort", "Port není správně zadaný!", MainForm.LANG_ID))
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            txt.Select(0, txt.Text.Length)
            ErrorProvider1.SetError(CType(txt, Control), ex.Message)
        End Try
    End Sub

    Private Sub txtMDBSaveFolder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMDBSaveFolder.Validating
        ' Saving to MDB needs a file that the program takes for a database: .mdb or .MDB. Empty
        ' text is accepted, so that the browse button can still be reached.
        Dim ext As String = Path.GetExtension(txtMDBSaveFolder.Text)
        ' Only the two casings ".mdb" and ".MDB" are compared, so "x.Mdb" is rejected. The check
        ' applies only while MDB saving is selected.
        If cbUkladat.SelectedIndex = 1 And txtMDBSaveFolder.Text.Length > 0 And Not (ext = ".mdb" Or ext = ".MDB") Then
            e.Cancel = True
            txtMDBSaveFolder.Select(0, txtMDBSaveFolder.Text.Length)
            ErrorProvider1.SetError(txtMDBSaveFolder, MainForm.LNG.LoadString("MDBWrongFile", "Databáze musí být soubor .mdb!", MainForm.LANG_ID))
        End If
    End Sub
End Class
