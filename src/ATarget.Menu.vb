' Handles the ATarget form's menus, inline editors and countdown for mode 0 (MenuModeTrenink) and
' mode 1 (MenuModeZavod). It toggles the communication, calibration and sound flags, and persists
' mode, sound and shooting place through WriteToIni. Start clears the hit arrays, grid and LEDs,
' and in mode 1 it can launch thTimerZavodni. That worker thread counts time down and sends every
' label and LED change back to the UI thread through Me.Invoke. The database part builds a Jet OLE
' DB connection string and creates the .mdb with ADOX when it is missing. It then adds any table
' or column that a probe query reports as absent, and PrihlasitTerc and VytvorNovySouborVysledky
' are built on top of this.
Imports System.Threading
Imports System.Data.OleDb
Imports ADOX
Imports System.IO

Partial Public Class ATarget
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flips STOP_KOMUNIKACE between 0 and -1 and mirrors it in the menu check mark; any value
    ''' other than 0 counts as stopped and is reset to 0.
    ''' </summary>
    Private Sub STOPToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuActionStop.Click
        If STOP_KOMUNIKACE = 0 Then
            STOP_KOMUNIKACE = -1
            MenuActionStop.Checked = True
        Else
            STOP_KOMUNIKACE = 0
            MenuActionStop.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Drops every element of ZASAHY and then the array itself, leaving ZASAHY Nothing; does
    ''' nothing when the array is already Nothing.
    ''' </summary>
    Private Sub VynulujZasahy()
        Dim iCnt As Integer

        If Not IsNothing(ZASAHY) Then
            For iCnt = 0 To ZASAHY.Length - 1
                If Not IsNothing(ZASAHY(iCnt)) Then
                    ZASAHY(iCnt) = Nothing
                End If
            Next

            If Not IsNothing(ZASAHY) Then ZASAHY = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Empties the hit grid; the first pass of the loop clears all rows, and with zero rows the
    ''' loop body never runs.
    ''' </summary>
    Private Sub VynulujTabulku()
        Dim iCnt As Integer

        For iCnt = 0 To TabZasahy.Rows.Count - 1
            TabZasahy.Rows.Clear()
        Next
    End Sub

    ''' <summary>
    ''' Puts all five LEDs back to the LedBila image with Tag 0; TimerPreblikni_Tick later reads
    ''' each Tag to choose green (1) or red.
    ''' </summary>
    Private Sub VynulujLedky()
        Led1.Image = LedBila.Image : Led1.Tag = 0
        Led2.Image = LedBila.Image : Led2.Tag = 0
        Led3.Image = LedBila.Image : Led3.Tag = 0
        Led4.Image = LedBila.Image : Led4.Tag = 0
        Led5.Image = LedBila.Image : Led5.Tag = 0
    End Sub

    ''' <summary>
    ''' Resets the form for a new run; both worker threads are stopped first, so no thread writes
    ''' hits or labels while the state below is cleared.
    ''' </summary>
    Private Sub Start()
        'zastaveni vlakna pro ulozeni casove udaju
        UkonciVlaknoUkladat()

        'zastaveni vlakna pro spusteni casoveho terce v zavodu
        UkonciVlaknoZavodni()

        ' The user is asked only in mode 1, with ZeptatNaUlozeni set and ZASAHYDB present;
        ' answering No discards those entries under a wait cursor instead of saving them.
        If MODE = 1 And ZeptatNaUlozeni = 1 And Not IsNothing(ZASAHYDB) Then
            If MessageBox.Show(LNG.LoadString("SaveAllHits", "Chcete uložit předchozí zásahy?", LANG_ID), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                SaveAllHits()
            Else
                Dim oCurs As Cursor
                Dim iCnt As Integer

                oCurs = Me.Cursor
                Me.Cursor = Cursors.WaitCursor

                If Not IsNothing(ZASAHYDB) Then
                    For iCnt = 0 To ZASAHYDB.Length - 1
                        If Not IsNothing(ZASAHYDB(iCnt)) Then ZASAHYDB(iCnt) = Nothing
                    Next
                    ZASAHYDB = Nothing
                End If

                Me.Cursor = oCurs
            End If
        End If

        CasPoslednihoZasahu = -1

        ' With AktivacePrvnim = 1 the round counter starts at 0 while the label already shows 1;
        ' otherwise both start at 1.
        If AktivacePrvnim = 1 Then
            Round = 0
            lblKolo.Text = (Round + 1).ToString
        Else
            Round = 1
            lblKolo.Text = Round.ToString
        End If

        Hits = 0
        lblHits.Text = "0/0"
        lblHits.Refresh()
        lblPoint.Text = "0"
        lblPoint.Refresh()
        VynulujZasahy()
        VynulujTabulku()
        VynulujLedky()

        lblCas.Text = "?"
        lblCas.Refresh()

        lblCelkCas.Text = "00:00.00"
        lblCelkCas.Refresh()

        ' StartCas is taken after the reset; the countdown thread below keeps its own Now.Ticks
        ' baseline rather than reading it.
        StartCas = Now

        ' The countdown thread starts here only in mode 1 with AktivacePrvnim = 0; any previous
        ' instance is aborted first, so two threads never drive the same labels.
        If MODE = 1 AndAlso AktivacePrvnim = 0 Then
            If Not IsNothing(lTimerZavodni) Then
                lTimerZavodni.Abort()
                lTimerZavodni = Nothing
            End If

            lTimerZavodni = New Thread(AddressOf Me.thTimerZavodni)
            lTimerZavodni.Start()
        End If
    End Sub

    ''' <summary>
    ''' Toggles KALIBRACE with the menu check state and switches the caption between St&amp;op and
    ''' St&amp;art, so the item names the next action.
    ''' </summary>
    Private Sub StartToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKalibrationStart.Click
        If MenuKalibrationStart.CheckState = CheckState.Unchecked Then
            MenuKalibrationStart.Checked = True
            MenuKalibrationStart.Text = "St&op"
            KALIBRACE = True
        Else
            MenuKalibrationStart.Checked = False
            MenuKalibrationStart.Text = "St&art"
            KALIBRACE = False
        End If
    End Sub

    ''' <summary>
    ''' Enables sound and persists the choice; the On and Off items are kept mutually exclusive by
    ''' hand, here and in the Off handler.
    ''' </summary>
    Private Sub ZapnutíToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSoundOn.Click
        ZVUK_POVOLEN = 1

        WriteToIni("ZvukPovolen", 1)

        MenuSoundOn.Checked = True
        MenuSoundOff.Checked = False
    End Sub

    Private Sub VypnutíToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSoundOff.Click
        ZVUK_POVOLEN = 0

        WriteToIni("ZvukPovolen", 0)

        MenuSoundOn.Checked = False
        MenuSoundOff.Checked = True
    End Sub

    ''' <summary>
    ''' Every selected row is visited, so VYBRANY_ZASAH ends as the highest selected index, and
    ''' pbTarget is repainted each time to follow the selection; for example, rows 2 and 5 selected
    ''' give VYBRANY_ZASAH = 5.
    ''' </summary>
    Private Sub TabZasahy_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabZasahy.SelectionChanged
        If TabZasahy.Rows.Count > 0 Then
            Dim iOne As Integer
            Dim oView As DataGridView

            oView = CType(sender, DataGridView)

            If oView.Rows.Count > 0 Then

                For iOne = 0 To oView.Rows.Count - 1
                    If oView.Rows(iOne).Selected Then
                        VYBRANY_ZASAH = iOne
                        pbTarget.Refresh()
                        TabZasahy.FirstDisplayedScrollingRowIndex = oView.FirstDisplayedScrollingRowIndex
                        TabZasahy.FirstDisplayedScrollingColumnIndex = oView.FirstDisplayedScrollingColumnIndex
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting any cell also selects its whole row, so the row loop in TabZasahy_SelectionChanged
    ''' sees that row as selected.
    ''' </summary>
    Private Sub TabZasahy_CellStateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs) Handles TabZasahy.CellStateChanged

        If TabZasahy.Rows.Count > 0 Then
            If e.Cell.Selected Then TabZasahy.Rows(e.Cell.RowIndex).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' The mode is switched before Start, so Start reads the new MODE when deciding whether to
    ''' prompt for saving and whether to launch the countdown.
    ''' </summary>
    Private Sub MenuModeTrenink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuModeTrenink.Click
        Mody(0)
        Start()
    End Sub

    Private Sub MenuModeZavod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuModeZavod.Click
        Mody(1)
        Start()
    End Sub

    ''' <summary>
    ''' Stores and persists the mode; mode 1 shows the LED panel and the time and hit labels that
    ''' mode 0 hides, and ResizeForm runs last so the layout follows the changed visibility.
    ''' </summary>
    Public Sub Mody(ByVal imode As Integer)
        MODE = imode
        WriteToIni("Mode", MODE)

        If MODE = 0 Then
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

        ResizeForm()
    End Sub

    ''' <summary>
    ''' One-shot: the timer disables itself, then each LED shows green when its Tag is 1 and red for
    ''' any other Tag, including the 0 left by VynulujLedky.
    ''' </summary>
    Private Sub TimerPreblikni_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPreblikni.Tick
        TimerPreblikni.Enabled = False

        If Led1.Tag = 1 Then
            Led1.Image = LedZelena.Image
        Else
            Led1.Image = LedCervena.Image
        End If

        If Led2.Tag = 1 Then
            Led2.Image = LedZelena.Image
        Else
            Led2.Image = LedCervena.Image
        End If

        If Led3.Tag = 1 Then
            Led3.Image = LedZelena.Image
        Else
            Led3.Image = LedCervena.Image
        End If

        If Led4.Tag = 1 Then
            Led4.Image = LedZelena.Image
        Else
            Led4.Image = LedCervena.Image
        End If

        If Led5.Tag = 1 Then
            Led5.Image = LedZelena.Image
        Else
            Led5.Image = LedCervena.Image
        End If

        LEDPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Countdown worker run on lTimerZavodni: it polls the clock about every 10 ms and sends the
    ''' remaining seconds and the elapsed mm:ss to the labels through Me.Invoke. It also fires LED
    ''' blinks near the end, and at zero it records an empty hit and invokes BlikejKonecLedky.
    ''' </summary>
    Private Sub thTimerZavodni()
        Dim iZbyva As Long
        Dim bRun As Boolean
        Dim iAdd5000 As Integer
        Dim iCnt5000 As Integer
        Dim i5000 As Long
        Dim iAdd10000 As Integer
        Dim iCnt10000 As Integer
        Dim il10000 As Long
        Dim tStartCas As DateTime
        Dim zPreblikni As PrebliknoutLedkyCallback
        Dim lCasSec As Long
        Dim scCas As SetTextObjCallback
        Dim cCurCas As Long
        Dim lCas As Long
        Dim lStartCas As Long
        Dim ex As Exception

        ' CAS selects CAS1 or CAS2; multiplying by 10000000, the number of DateTime ticks per
        ' second, turns those seconds into ticks, so CAS1 = 60 gives lCas = 600000000.
        If CAS = 0 Then
            lCas = CAS1 * 10000000
        Else
            lCas = CAS2 * 10000000
        End If

        bRun = True

        lStartCas = Now.Ticks
        iAdd10000 = 0
        iCnt10000 = 0
        ' Thresholds are compared against iZbyva / 1000, which is 10000 per second: il10000 starts
        ' at 10 s remaining and steps by 1 s, and i5000 starts at 5 s and steps by 0.5 s.
        il10000 = 100000
        i5000 = 50000
        iAdd5000 = 0
        iCnt5000 = 0
        scCas = AddressOf SetTextObj
        zPreblikni = AddressOf PrebliknoutLedky
        Dim zKonec As New BlikejKonecLedkyCallback(AddressOf BlikejKonecLedky)
        lStartCas = Now.Ticks
        Do While bRun
            cCurCas = Now.Ticks - lStartCas
            iZbyva = lCas - cCurCas
            ' CInt rounds the remaining seconds, so 12.6 s left shows 13; tStartCas keeps the
            ' default DateTime, so adding the elapsed ticks formats as elapsed mm:ss.
            Me.Invoke(scCas, New Object() {lblCas, CInt(iZbyva / 10 ^ 7).ToString})
            Me.Invoke(scCas, New Object() {lblCelkCas, Format(tStartCas.AddTicks(lCas - iZbyva), "mm:ss")})
            ' When time runs out, PridejPrazdnyZasah runs on this worker thread while the end
            ' blink is sent to the UI thread, and the loop ends.
            If iZbyva <= 0 Then
                bRun = False
                PridejPrazdnyZasah()
                Me.Invoke(zKonec, New Object() {})
                Exit Do
            End If

            lCasSec = iZbyva / 1000
            ' iCnt10000 and iCnt5000 always rise together, so this test depends only on the
            ' threshold. Each pass lowers i5000 by 0.5 s and raises iAdd5000, which shuts off the
            ' 1-second branch below for good. Exceptions from Invoke are swallowed so the
            ' countdown keeps running.
            If lCasSec <= i5000 And iCnt10000 = iCnt5000 Then
                i5000 = i5000 - 5000
                iAdd5000 = iAdd5000 + 1
                iCnt5000 = iCnt5000 + 1
                iCnt10000 = iCnt10000 + 1
                Try
                    Me.Invoke(zPreblikni, New Object() {250, NEZASAH_BLIK_LED})
                Catch ex
                End Try
            End If

            ' With lCas = 20 s, this branch fires at 10, 9, 8, 7 and 6 s left with argument 500.
            ' At 5 s the branch above fires first, iAdd5000 pulls ahead, and from then on only the
            ' 250 blinks occur, every 0.5 s. When a run is shorter than 10 s, this branch fires on
            ' consecutive polls until il10000 drops below the remaining time.
            If lCasSec <= il10000 And iAdd10000 = iAdd5000 Then
                il10000 = il10000 - 10000
                iAdd5000 = iAdd5000 + 1
                iAdd10000 = iAdd10000 + 1
                Try
                    Me.Invoke(zPreblikni, New Object() {500, NEZASAH_BLIK_LED})
                Catch ex
                End Try
            End If

            Thread.Sleep(10)

        Loop
        ' The thread clears its own reference on exit, so the IsNothing check in Start does not
        ' try to abort a finished thread.
        lTimerZavodni = Nothing
    End Sub

    ''' <summary>
    ''' Double-click swaps the label for an inline editor that is preloaded with the current value
    ''' and fully selected.
    ''' </summary>
    Private Sub lblTargetPlace_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTargetPlace.DoubleClick
        txtTargetPlace.Text = lblTargetPlace.Text
        txtTargetPlace.Visible = True
        txtTargetPlace.Focus()
        txtTargetPlace.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter accepts only text that parses as an integer, which is then stored, shown and
    ''' persisted. When MDB saving is on and AdresaTerce is not -1, the place is also registered in
    ''' the database. Invalid text is dropped, and the editor closes either way.
    ''' </summary>
    Private Sub txtTargetPlace_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTargetPlace.KeyDown
        Dim i As Integer

        If e.KeyCode = Keys.Enter Then
            If Integer.TryParse(txtTargetPlace.Text, i) Then
                SHOOT_PLACE = txtTargetPlace.Text
                lblTargetPlace.Text = SHOOT_PLACE.ToString

                WriteToIni("ShootPlace", SHOOT_PLACE)

                If UkladatMDBData = 1 And AdresaTerce <> -1 Then PrihlasitTerc(AdresaTerce, SHOOT_PLACE)

            End If

            txtTargetPlace.Visible = False

        End If

        ' Escape cancels without saving; after Enter the editor is already hidden, so this check
        ' does nothing.
        If txtTargetPlace.Visible And e.KeyCode = Keys.Escape Then
            txtTargetPlace.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Leaving the editor cancels the edit in the same way as Escape.
    ''' </summary>
    Private Sub txttargetPlace_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetPlace.LostFocus
        If txtTargetPlace.Visible Then
            txtTargetPlace.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the shared myConnection only when it is Nothing, so repeated calls reuse an open
    ''' connection; setting SAVE_MDW_FILE adds the Jet system database to the string. On failure the
    ''' message goes to the status bar and myConnection stays Nothing, which callers check.
    ''' </summary>
    Private Sub OpenMdbConnection()
        'open mdb connetcion
        Dim strMyConnectString As String
        Dim ex As Exception

        Try

            If IsNothing(myConnection) Then


                'Provider is used when working with MS Access 97 or earlier versions
                If SAVE_MDW_FILE.Length > 0 Then
                    strMyConnectString = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & SAVE_MDB_FILE & ";Mode=Share Deny None" & ";Jet OLEDB:System Database=" & SAVE_MDW_FILE & ";User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                Else
                    strMyConnectString = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & SAVE_MDB_FILE & ";Mode=Share Deny None" & ";User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                End If

                myConnection = New OleDbConnection(strMyConnectString)
                myConnection.Open()
            End If

        Catch ex
            tsLabel.Text = LNG.LoadString("ErrorOpenMDB", "Chyba při otevírání databáze!", LANG_ID) & " " & ex.Message.ToString
            myConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Close errors are only reported; myConnection is set to Nothing only after Close succeeds.
    ''' </summary>
    Private Sub CloseMdbConnection()

        Try
            If Not IsNothing(myConnection) Then
                myConnection.Close()
                myConnection = Nothing
            End If

        Catch ex As Exception
            tsLabel.Text = LNG.LoadString("ErrorCloseMDB", "Chyba při uzavírání databáze!", LANG_ID) & " " & ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Writes terc_ad and the current login time into every Shooters row whose ShootPlace equals
    ''' shoot_pl; when no row matches, nothing changes, since the statement is only an UPDATE.
    ''' </summary>
    Private Sub PrihlasitTerc(ByVal terc_ad As Integer, ByVal shoot_pl As Integer)
        Dim cmdInsert As OleDbCommand
        Dim strInsert As String
        Dim ex As Exception

        'if database not exists, create it
        If Not File.Exists(SAVE_MDB_FILE) Then
            ' A missing file is created with all its tables before the first login update. A
            ' failure is shown in the status bar and ends the login.
            Try
                CreateMDBFile(SAVE_MDB_FILE, SAVE_MDW_FILE, SAVE_MDW_NAME, SAVE_MDW_PASS)
            Catch ex
                tsLabel.Text = LNG.LoadString("CreateNewDBErr", "Nastala chyba při vytvoření nové databáze!", LANG_ID) & " " & ex.Message.ToString
                Exit Sub
            End Try
        End If

        OpenMdbConnection()

        If Not IsNothing(myConnection) Then

            Try
                ' OleDb binds ? placeholders by position, not by name, so the two AddWithValue
                ' calls must stay in the same order as TargetAdd and ShootPlace in the SQL.
                strInsert = "Update(Shooters) SET TargetAdd=?, LoginTime=Now WHERE(ShootPlace=?)"

                'Set new Instance of OLE_DB command class
                'Create Insert Command and add parameters
                cmdInsert = New OleDbCommand(strInsert, myConnection)
                cmdInsert.Parameters.AddWithValue("@TargetAdd", terc_ad)
                cmdInsert.Parameters.AddWithValue("@ShootPlace", shoot_pl)
                cmdInsert.ExecuteNonQuery()
                cmdInsert = Nothing

                ' The connection is closed after each login instead of being kept open.
                CloseMdbConnection()

            Catch ex
                ' After a failed update the connection is closed and dropped, so the next
                ' OpenMdbConnection starts fresh.
                myConnection.Close()
                myConnection = Nothing
                tsLabel.Text = LNG.LoadString("ErrorLogTarget", "Chyba při přihlašování terče!", LANG_ID) & " " & ex.Message.ToString
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the same inline-editor pattern as the shooting place, here for the round number.
    ''' </summary>
    Private Sub lblKolo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKolo.DoubleClick
        txtKolo.Text = lblKolo.Text
        txtKolo.Visible = True
        txtKolo.Focus()
        txtKolo.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter stores a valid integer as Round without persisting it or touching the database;
    ''' invalid text is dropped.
    ''' </summary>
    Private Sub txtKolo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtKolo.KeyDown
        Dim iVal As Integer

        If e.KeyCode = Keys.Enter Then
            If Integer.TryParse(txtKolo.Text, iVal) Then
                Round = txtKolo.Text
                lblKolo.Text = Round.ToString
            End If
            txtKolo.Visible = False
        End If

        If txtKolo.Visible And e.KeyCode = Keys.Escape Then
            txtKolo.Visible = False
        End If
    End Sub

    Private Sub txtKolo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolo.LostFocus
        If txtKolo.Visible Then
            txtKolo.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' MainForm is set before the modal dialog is shown, and the dialog is disposed once it closes.
    ''' </summary>
    Private Sub ProhlížečVýsledkůToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewer.Click
        Dim dlg As New DlgViewer

        dlg.MainForm = Me
        dlg.ShowDialog(Me)

        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Late-bound Cursor assignment on any object; it is the SetCursorCallback target, so
    ''' CreateMDBFile can change the cursor through Invoke.
    ''' </summary>
    Private Sub SetCursor(ByVal obj As Object, ByVal cur As Cursor)
        obj.Cursor = cur
    End Sub

    ''' <summary>
    ''' Creates the .mdb when it is missing and brings it to the expected schema. Each of the four
    ''' tables is probed and created if absent, then each listed column is probed and added if
    ''' absent. Because each step only adds what is missing, calling this on an existing file leaves
    ''' present tables and columns as they are.
    ''' </summary>
    Public Sub CreateMDBFile(ByVal mdbfile As String, ByVal mdwfile As String, ByVal user As String, ByVal pass As String)
        Dim katalog As New ADOX.Catalog()
        Dim strCreateConnect As String
        Dim cCurs As Cursor
        Dim sgSetCurs As SetCursorCallback
        Dim myCN As System.Data.OleDb.OleDbConnection
        Dim lRet As Long
        Dim strSql As String
        Dim ex As Exception

        cCurs = Me.Cursor
        sgSetCurs = AddressOf SetCursor
        ' The wait cursor is set through Invoke, which runs the call on the UI thread, so this
        ' method can also be called from a worker thread.
        Invoke(sgSetCurs, New Object() {Me, Cursors.WaitCursor})

        Try

            'Provider is used when working with MS Access 97 or earlier versions
            If mdwfile.Length > 0 Then
                strCreateConnect = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbfile & ";Mode=Share Deny None" & ";Jet OLEDB:System Database=" & mdwfile & ";User ID=" & user & ";Password=" & pass & ";"
            Else
                strCreateConnect = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & mdbfile & ";Mode=Share Deny None" & ";User ID=" & user & ";Password=" & pass & ";"
            End If

            ' ADOX creates the empty database file, and its connection is closed before the file
            ' is reopened with OleDb.
            If Not File.Exists(mdbfile) Then
                katalog.Create(strCreateConnect)
                katalog.ActiveConnection.Close()
                katalog = Nothing
            End If

            myCN = New System.Data.OleDb.OleDbConnection(strCreateConnect)

            myCN.Open()

            If Not IsNothing(myCN) Then

                'Hits table
                strSql = "SELECT TOP 1 ID FROM Hits"
                lRet = KontrolaMDBExecute(myCN, strSql)
                ' Only this error code from the probe leads to creating the table with an identity
                ' ID; any other result leaves the table as it is.
                If lRet = -2147217865 Then
                    strSql = "CREATE TABLE Hits (ID int not null identity primary key)"
                    lRet = KontrolaMDBExecute(myCN, strSql)
                End If

                'Pokud jsou vyuzity nove prvky v databazi, tak na nich provedu zmenu, pokud jeste neexistuji.
                KontrolaSloupceMDB(myCN, "Hits", "ID", "ALTER TABLE Hits ADD ID int not null primary key")
                ' Each call probes one column and runs the ALTER only when that column is reported
                ' missing; the return values are ignored, so one failing column does not stop the
                ' rest.
                KontrolaSloupceMDB(myCN, "Hits", "Target", "ALTER TABLE Hits ADD Target int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "ShootPlace", "ALTER TABLE Hits ADD ShootPlace int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Shooting", "ALTER TABLE Hits ADD Shooting int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Round", "ALTER TABLE Hits ADD Round int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "LineNum", "ALTER TABLE Hits ADD LineNum int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "HitTime", "ALTER TABLE Hits ADD HitTime int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "ActTime", "ALTER TABLE Hits ADD ActTime datetime")
                KontrolaSloupceMDB(myCN, "Hits", "DiffTime", "ALTER TABLE Hits ADD DiffTime int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Gun", "ALTER TABLE Hits ADD Gun int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Points", "ALTER TABLE Hits ADD Points float default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Hit", "ALTER TABLE Hits ADD Hit int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Hits", "ALTER TABLE Hits ADD Hits int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "X", "ALTER TABLE Hits ADD X int default 0")
                KontrolaSloupceMDB(myCN, "Hits", "Y", "ALTER TABLE Hits ADD Y int default 0")


                'Shooter table
                strSql = "SELECT TOP 1 ID FROM Shooters"
                lRet = KontrolaMDBExecute(myCN, strSql)
                If lRet = -2147217865 Then
                    strSql = "CREATE TABLE Shooters (ID int not null identity primary key)"
                    lRet = KontrolaMDBExecute(myCN, strSql)
                End If

                'Pokud jsou vyuzity nove prvky v databazi, tak na nich provedu zmenu, pokud jeste neexistuji.
                KontrolaSloupceMDB(myCN, "Shooters", "ID", "ALTER TABLE Shooters ADD ID int not null primary key")
                KontrolaSloupceMDB(myCN, "Shooters", "ShootPlace", "ALTER TABLE Shooters ADD ShootPlace int default 0")
                KontrolaSloupceMDB(myCN, "Shooters", "TargetAdd", "ALTER TABLE Shooters ADD TargetAdd int default 0")
                KontrolaSloupceMDB(myCN, "Shooters", "LoginTime", "ALTER TABLE Shooters ADD LoginTime datetime")
                KontrolaSloupceMDB(myCN, "Shooters", "ShootName", "ALTER TABLE Shooters ADD ShootName varchar(50) default """"")
                KontrolaSloupceMDB(myCN, "Shooters", "ShootSurname", "ALTER TABLE Shooters ADD ShootSurname varchar(50) default """"")
                KontrolaSloupceMDB(myCN, "Shooters", "ShootCountry", "ALTER TABLE Shooters ADD ShootCountry varchar(50) default """"")
                KontrolaSloupceMDB(myCN, "Shooters", "GunNo", "ALTER TABLE Shooters ADD GunNo int default 0")


                'TargetConf table
                strSql = "SELECT TOP 1 ID FROM TargetConf"
                lRet = KontrolaMDBExecute(myCN, strSql)
                If lRet = -2147217865 Then
                    strSql = "CREATE TABLE TargetConf (ID int not null identity primary key)"
                    lRet = KontrolaMDBExecute(myCN, strSql)
                End If

                KontrolaSloupceMDB(myCN, "TargetConf", "ID", "ALTER TABLE TargetConf ADD ID int not null primary key")
                KontrolaSloupceMDB(myCN, "TargetConf", "TImage", "ALTER TABLE TargetConf ADD TImage oleobject")
                KontrolaSloupceMDB(myCN, "TargetConf", "TSize", "ALTER TABLE TargetConf ADD TSize int default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "MaxSize", "ALTER TABLE TargetConf ADD MaxSize int default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "CenterX", "ALTER TABLE TargetConf ADD CenterX int default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "CenterY", "ALTER TABLE TargetConf ADD CenterY int default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "CoordRotation", "ALTER TABLE TargetConf ADD CoordRotation int default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "TargetPrecision", "ALTER TABLE TargetConf ADD TargetPrecision float default 1")
                KontrolaSloupceMDB(myCN, "TargetConf", "BulletCalibre", "ALTER TABLE TargetConf ADD BulletCalibre float default 0")
                KontrolaSloupceMDB(myCN, "TargetConf", "HitIs", "ALTER TABLE TargetConf ADD HitIs float default 0")

                'Competition table
                strSql = "SELECT TOP 1 ID FROM Competition"
                lRet = KontrolaMDBExecute(myCN, strSql)
                If lRet = -2147217865 Then
                    strSql = "CREATE TABLE Competition (ID int not null identity primary key)"
                    lRet = KontrolaMDBExecute(myCN, strSql)
                End If

                'Pokud jsou vyuzity nove prvky v databazi, tak na nich provedu zmenu, pokud jeste neexistuji.
                KontrolaSloupceMDB(myCN, "Competition", "ID", "ALTER TABLE Competition ADD ID int not null primary key")
                KontrolaSloupceMDB(myCN, "Competition", "CompName", "ALTER TABLE Competition ADD CompName varchar(255) default """"")

                If Not IsNothing(myCN) Then
                    myCN.Close()
                    myCN = Nothing
                End If
            End If

            ' The saved cursor is restored on the success path; the catch below restores it too
            ' before rethrowing.
            Invoke(sgSetCurs, New Object() {Me, cCurs})

        Catch ex
            ' The cursor is restored and the exception passed on, so the caller learns that the
            ' database is missing or incomplete.
            Invoke(sgSetCurs, New Object() {Me, cCurs})
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Probes tabulka.sloupec with a SELECT TOP 1, and only one specific error code triggers
    ''' sqladd. It returns 0 when the column exists or was added, or the ALTER's error code if that
    ''' fails. Any other probe error code is returned as is, and exceptions that are not
    ''' OleDbException give -1.
    ''' </summary>
    Private Function KontrolaSloupceMDB(ByVal myConn As OleDbConnection, ByVal tabulka As String, ByVal sloupec As String, ByVal sqladd As String) As Long
        'pokud v tabulce neexistuje pozadovany sloupec,
        'je vytvoren, protoze programek muze vyuzivat nove promenne.
        Dim ex As Exception
        Dim strSql As String
        Dim lRet As Long

        Try
            lRet = 0
            strSql = "SELECT TOP 1 " & sloupec & " FROM " & tabulka
            lRet = KontrolaMDBExecute(myConn, strSql)

            If lRet = -2147217904 Then lRet = KontrolaMDBExecute(myConn, sqladd)

            Return lRet
        Catch ex
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Runs sql with ExecuteNonQuery, also for SELECT probes where only success matters; it returns
    ''' 0 on success and the OleDbException's ErrorCode on failure, while other exception types
    ''' propagate.
    ''' </summary>
    Private Function KontrolaMDBExecute(ByVal myConn As OleDbConnection, ByVal sql As String) As Long

        Try
            Dim cmdOleDB As OleDbCommand

            cmdOleDB = New OleDbCommand(sql, myConn)
            cmdOleDB.ExecuteNonQuery()
            cmdOleDB = Nothing

            Return 0

        Catch ex As OleDbException
            Return ex.ErrorCode
        End Try
    End Function

    ''' <summary>
    ''' Prepares a new results file at savefile and returns False when the user declines to create
    ''' its folder or anything fails. The extension chooses the format: .mdb goes through
    ''' CreateMDBFile, and .txt gets a tab-separated header with the same 15 column names as the
    ''' Hits table, then VytvorSchemaIni. Other extensions create nothing yet return True.
    ''' </summary>
    Public Function VytvorNovySouborVysledky(ByVal savefile As String) As Boolean
        Dim sDir As String
        Dim strText As String
        Dim strExt As String

        Try
            'kontrola adresare
            sDir = Path.GetDirectoryName(savefile)
            ' A missing folder is created only after the user confirms; answering No returns False
            ' with nothing written.
            If Not IO.Directory.Exists(sDir) Then
                strText = String.Format(LNG.LoadString("DirNotExist", "Složka '{0}' neexistuje. Chcete ji vytvořit?", LANG_ID), sDir)
                If MessageBox.Show(strText, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False
                'pokud neexistuje - zalozit
                IO.Directory.CreateDirectory(sDir)
            End If

            strExt = Path.GetExtension(savefile)

            If strExt = ".mdb" Or strExt = ".MDB" Then
                CreateMDBFile(savefile, SAVE_MDW_FILE, SAVE_MDW_NAME, SAVE_MDW_PASS)
            End If

            If strExt = ".txt" Or strExt = ".TXT" Then
                ' An existing .txt file is left untouched, so the header is written only once; the
                ' append flag has no effect on a new file.
                If Not IO.File.Exists(savefile) Then
                    Dim sw As New StreamWriter(savefile, True)

                    sw.Write("ID" & vbTab & "Target" & vbTab & "ShootPlace" & vbTab & "Shooting" & vbTab & "Round" & vbTab & "LineNum" & vbTab & "HitTime" & vbTab & _
                             "ActTime" & vbTab & "DiffTime" & vbTab & "Gun" & vbTab & "Points" & vbTab & "Hit" & vbTab & "Hits" & vbTab & "X" & vbTab & "Y" & vbNewLine)

                    sw.Close()
                    sw = Nothing

                    VytvorSchemaIni(Path.GetFileName(savefile), sDir)
                End If
            End If

            Return True

        Catch ex As Exception
            ' Errors, including those rethrown by CreateMDBFile, are shown in a message box and
            ' reported as False.
            MessageBox.Show(LNG.LoadString("CreateNewDBErr", "Nastala chyba při vytvoření nové databáze!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

End Class
