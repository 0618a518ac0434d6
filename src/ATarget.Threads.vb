' Runs the form's background loops. Two loops look for a target, one over serial ports and one
' over IP; a coordinate loop turns incoming readings into hits; a sound loop plays sounds; and a
' storage loop writes queued hits to an Access MDB file and a tab-separated text file. The loops
' talk to the rest of the form only through shared fields: each clears its own UKONCIT_ stop flag
' on entry, runs until that flag is set, and sets its matching _UKONCEN flag on exit. Control
' updates go through Me.Invoke with TextZkousimPort or PridejZasah. Hits wait in ZASAHYDB, and
' UlozZasahMDB and UlozZasahTXT clear a slot once they have written it. SpocitejBod and JeHit
' score points by testing rings through UvnitrKruhu.
Imports System.IO.Ports
Imports System.Threading
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing.Printing
Imports System.Security.AccessControl
Imports System.Text

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

#Region " Definice threadu obsluhujici port "
    ''' <summary>
    ''' Serial search loop. startOK = -1 means no query is outstanding; setting VYSLAT from outside
    ''' starts the clock. From then on, each 10 ms pass reads a reply, decides between found,
    ''' rejected and timed out, and ends the thread on any final outcome.
    ''' </summary>
    Private Sub thTimerPort()
        Dim startOK As Long = -1
        Dim ok, gun, adresa, prislo, x, y, zasah As Integer
        Dim formOK As TextZkousimPortCallback
        Dim formData As TextZkousimPortCallback

        ' Both flags are reset on entry so that a stop request left from an earlier run does not
        ' end this one at once, and so that waiting code sees the thread as running.
        UKONCIT_VLAKNO_TIMER_PORT = False
        THREAD_TIMER_PORT_UKONCEN = False
        While (Not UKONCIT_VLAKNO_TIMER_PORT)
            ' VYSLAT is cleared as soon as it is seen, so one request starts exactly one timing
            ' window.
            If (VYSLAT = True) Then
                startOK = Now.Ticks
                VYSLAT = False
            End If

            If (startOK > -1) Then
                ' The read's own return value is overwritten on the next line, so only the address
                ' check decides ok; prislo and adresa from the read decide whether a reply
                ' actually arrived.
                ok = PrislySouradnice(prislo, x, y, gun, adresa, zasah, 0)
                ok = KontrolaAdresyTerce(adresa)
                If (ok = 0) Then
                    ' With NehledatTerce = 1 a failed address check is ignored and any replying
                    ' address is accepted.
                    If (NehledatTerce = 1) Then
                        ok = 1
                    End If
                End If

                ' A rejected address shows the error text with the address number, leaves the
                ' dialog open with OK enabled, and stops the search.
                If (ok = 0) Then
                    formData = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    Me.Invoke(formData, New Object() {LNG.LoadString("ErrorNum", "Chyba č.: ", LANG_ID) + adresa.ToString + vbCrLf + vbCrLf + LNG.LoadString("ContactRentevan", "Pro bližší informace kontaktujte firmu RENTEVAN.", LANG_ID), False, True, My.Resources.Annotate_Error})
                    UKONCIT_VLAKNO_TIMER_PORT = True
                End If

                ' Success needs the check to pass, a reply flag of 1 and a non-negative address.
                ' The working port is written to the ini file, the address is kept in AdresaTerce,
                ' and the dialog is closed through TextZkousimPort's close argument.
                If (ok = 1 And prislo = 1 And adresa > -1) Then
                    WriteLog(DIAG, "Terc nalezen")

                    WriteToIni("CommPort", COMPorts(IndexCOMPort))
                    AdresaTerce = adresa
                    If (UkladatMDBData = 1) Then
                        PrihlasitTerc(AdresaTerce, SHOOT_PLACE)
                    End If
                    FIND_TARGET = True
                    HledaniTerce(0)
                    SouradniceJsouOK()

                    formOK = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    Me.Invoke(formOK, New Object() {LNG.LoadString("FindTargetOK", "Terč byl nalezen.", LANG_ID), True, True, My.Resources.magnify})
                    UKONCIT_VLAKNO_TIMER_PORT = True
                End If

                ' Leaving here skips the timeout handling, so a thread that has just succeeded or
                ' failed cannot also move on to the next port.
                If (UKONCIT_VLAKNO_TIMER_PORT) Then Exit While

                'Tady nejaky if a timeout => kontrola na chybovy stav
                If (startOK + 1000 * 4000 < Now.Ticks) Then
                    ' Reached when more than 4,000,000 ticks (0.4 s at 100 ns per tick) have
                    ' passed since the query. Each timeout counts one failure and, below the
                    ' limit, resends the query with a fresh clock. The third failure either moves
                    ' to the next COMPorts entry through NajdiTerc or, with NehledatTerce = 1,
                    ' stops and reports that no target was found.
                    ChybaHledaniTerce += 1
                    If (ChybaHledaniTerce > 2) Then
                        If (NehledatTerce = 0) Then
                            ' startOK stays -1 after the move to the next port, so no reply is
                            ' read and no timeout is counted until VYSLAT is set again. A return
                            ' of 0 from NajdiTerc ends the search with the not-found message.
                            startOK = -1
                            IndexCOMPort += 1
                            ChybaHledaniTerce = 0
                            ok = NajdiTerc()
                            If (ok = 0) Then
                                WriteLog(DIAG, "Terc nenalezen")
                                formOK = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                                Me.Invoke(formOK, New Object() {LNG.LoadString("FindTargetErr", "Žádný terč nebyl nalezen!", LANG_ID), False, True, My.Resources.Annotate_Error})

                                UKONCIT_VLAKNO_TIMER_PORT = True
                            End If
                        Else
                            FIND_TARGET = True
                            HledaniTerce(0)
                            WriteLog(DIAG, "Terc nenalezen")
                            formOK = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                            Me.Invoke(formOK, New Object() {LNG.LoadString("FindTargetErr", "Žádný terč nebyl nalezen!", LANG_ID), False, True, My.Resources.Annotate_Error})

                            UKONCIT_VLAKNO_TIMER_PORT = True
                        End If
                    Else
                        'Muzu hledat terc dal
                        startOK = Now.Ticks
                        ' ChybaHledaniTerce is not reset on a resend, so each port gets the first
                        ' query plus two resends, three timed-out queries in all, before the move
                        ' on.
                        VysliDotazAdresa()
                    End If
                End If

                SouradniceJsouOK()
            End If

            Threading.Thread.Sleep(10)
        End While
        ' The log is flushed before the finished flag is set, so code waiting on
        ' THREAD_TIMER_PORT_UKONCEN finds the log complete.
        WriteLog(DIAG, "KONEC")
        WriteLog(DIAG, "---------------------------------------")
        FlushLog(DIAG, "atarget")
        THREAD_TIMER_PORT_UKONCEN = True
    End Sub

    ''' <summary>
    ''' IP search loop. Here VYSLAT = False means not yet connected: each pass polls JeSpojeni and,
    ''' once connected, sends the address query. startOK starts at the current time instead of -1,
    ''' so the timeout also limits how long the loop waits for the first connection.
    ''' </summary>
    Private Sub thTimerIP()
        Dim startOK As Long = Now.Ticks
        Dim ok, gun, adresa, prislo, x, y, zasah As Integer
        Dim formOK, formData As TextZkousimPortCallback

        UKONCIT_VLAKNO_TIMER_IP = False
        THREAD_TIMER_IP_UKONCEN = False

        WriteLog(DIAG, "Start thTimerIP")
        While (Not UKONCIT_VLAKNO_TIMER_IP)
            If VYSLAT = False Then

                WriteLog(DIAG, "Cekam na spojeni...")
                ok = JeSpojeni()
                If ok = 1 Then
                    WriteLog(DIAG, "Spojeno")
                    ' Setting VYSLAT stops the connection polling and enables reading below; only
                    ' a timeout clears it again.
                    VYSLAT = True
                    startOK = Now.Ticks
                    VysliIPDotazAdresa()
                    WriteLog(DIAG, "vyslan IP dotaz")
                End If
            End If

            If (startOK > -1) Then
                'Pokud neprisli data do 50 s od vyslani zkousime jiny terc
                If (startOK + 500000000 < Now.Ticks) Then
                    ' The limit is 500,000,000 ticks. After a timeout, VYSLAT is cleared so the
                    ' next pass reconnects, IndexIP moves to the next address and NajdiIPTerc
                    ' prepares it. A return of 0 means nothing is left to try, and the thread ends
                    ' with the not-found message. startOK stays -1 only until a new connection
                    ' sets it again.
                    WriteLog(DIAG, "Timeout")
                    FlushLog(DIAG, "atarget")
                    startOK = -1
                    IndexIP += 1
                    VYSLAT = False
                    ok = NajdiIPTerc()
                    If (ok = 0) Then
                        FlushLog(DIAG, "atarget")

                        formOK = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                        Me.Invoke(formOK, New Object() {LNG.LoadString("FindTargetErr", "Žádný terč nebyl nalezen!", LANG_ID), False, True, My.Resources.Annotate_Error})

                        UKONCIT_VLAKNO_TIMER_IP = True
                    End If
                End If
            End If

            ' Reading happens only while a query is outstanding. The same accept, reject and
            ' success rules as in the serial loop apply, and each raw reading is written to the
            ' log first.
            If (startOK > -1 And VYSLAT = True) Then
                ok = PrislySouradnice(prislo, x, y, gun, adresa, zasah, 0)
                WriteLog(DIAG, "ret=" + ok.ToString + " ok=" + prislo.ToString + " x=" + x.ToString + " y=" + y.ToString + " gun=" + gun.ToString + " target=" + adresa.ToString + " hit=" + zasah.ToString)

                ok = KontrolaAdresyTerce(adresa)
                If (ok = 0) Then
                    If (NehledatTerce = 1) Then
                        ok = 1
                    End If
                End If

                If (ok = 0) Then
                    WriteLog(DIAG, "Terc neprosel kontrolou " + adresa.ToString)
                    FlushLog(DIAG, "atarget")

                    formData = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    Me.Invoke(formData, New Object() {LNG.LoadString("ErrorNum", "Chyba č.: ", LANG_ID) + adresa.ToString + vbCrLf + vbCrLf + LNG.LoadString("ContactRentevan", "Pro bližší informace kontaktujte firmu RENTEVAN.", LANG_ID), False, True, My.Resources.Annotate_Error})
                    UKONCIT_VLAKNO_TIMER_IP = True
                End If

                ' Unlike the serial loop, this one does not write the port to the ini file on
                ' success.
                If (ok = 1 And prislo = 1 And adresa > -1) Then
                    WriteLog(DIAG, "Nasel terc")
                    FlushLog(DIAG, "atarget")

                    AdresaTerce = adresa
                    If (UkladatMDBData = 1) Then
                        PrihlasitTerc(AdresaTerce, SHOOT_PLACE)
                    End If
                    FIND_TARGET = True
                    HledaniTerce(0)
                    SouradniceJsouOK()

                    formOK = New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    Me.Invoke(formOK, New Object() {LNG.LoadString("FindTargetOK", "Terč byl nalezen.", LANG_ID), True, True, My.Resources.magnify})
                    UKONCIT_VLAKNO_TIMER_IP = True
                End If

                If (UKONCIT_VLAKNO_TIMER_IP) Then
                    WriteLog(DIAG, "Ukoncit vlakno IP")
                    Exit While
                End If

                SouradniceJsouOK()
            End If

            Threading.Thread.Sleep(10)
        End While

        WriteLog(DIAG, "Konec vlakna IP")
        FlushLog(DIAG, "atarget")
        THREAD_TIMER_IP_UKONCEN = True
    End Sub
#End Region

#Region " Vlakno pro prehravani zvuku "
    ''' <summary>
    ''' Plays SoundByte whenever another part of the form sets PREHRAJ. The flag is cleared before
    ''' playing, so a request made during playback is picked up on a later pass; several requests
    ''' made between two passes play once.
    ''' </summary>
    Private Sub thSound()
        Dim zvuk_pripraven As Boolean

        UKONCIT_VLAKNO_SOUND = False
        THREAD_SOUND_UKONCEN = False
        While (Not UKONCIT_VLAKNO_SOUND)
            If (PREHRAJ = True) Then
                PREHRAJ = False
                If (zvuk_pripraven = False) Then
                    zvuk_pripraven = True
                    PrehrajZvuk(SoundByte, sndNoDef Or sndMem)
                    zvuk_pripraven = False
                End If
            End If

            Threading.Thread.Sleep(10)
        End While
        THREAD_SOUND_UKONCEN = True
    End Sub
#End Region

#Region " Ulozeni vsech zasahu "
    ''' <summary>
    ''' Shows DlgSaveHits. On OK, every queued hit is written to the MDB and/or text file according
    ''' to the current flags; on any other result the queue is dropped without writing. Either way
    ''' ZASAHYDB ends as Nothing, and the two save flags are set back to the values they held before
    ''' the dialog opened.
    ''' </summary>
    Private Sub SaveAllHits()
        Dim dlg As DlgSaveHits = New DlgSaveHits
        Dim result As DialogResult
        Dim old_cursor As Cursor = Me.Cursor
        Dim i, tmp_ukladat_MDB, tmp_ukladat_TXT As Integer

        Try
            tmp_ukladat_MDB = UkladatMDBData
            tmp_ukladat_TXT = UkladatTXTData

            dlg.MainForm = Me
            result = dlg.ShowDialog(Me)

            If (result = DialogResult.OK) Then
                'Napred ulozim vsechny a pak ukoncim program
                Me.Cursor = Cursors.WaitCursor

                ' Slots that are Nothing were already written or never used, and they are skipped.
                If (Not IsNothing(ZASAHYDB)) Then
                    For i = 0 To ZASAHYDB.Length - 1
                        If (Not IsNothing(ZASAHYDB(i))) Then
                            If (UkladatMDBData = 1) Then
                                UlozZasahMDB(i)
                            End If

                            If (UkladatTXTData = 1) Then
                                UlozZasahTXT(i)
                            End If

                            ' A slot still holding a hit after the write calls is cleared here
                            ' too, so a hit that failed to save is not kept.
                            If (Not IsNothing(ZASAHYDB(i))) Then
                                ZASAHYDB(i) = Nothing
                            End If
                        End If
                    Next
                    ZASAHYDB = Nothing
                End If

                Me.Cursor = old_cursor

            Else
                'Vypljem vsechno a hned ukoncim DB, abych zabranil chybe v kopirovani a podobne
                old_cursor = Me.Cursor
                Me.Cursor = Cursors.WaitCursor

                If (Not IsNothing(ZASAHYDB)) Then
                    For i = 0 To ZASAHYDB.Length - 1
                        If (Not IsNothing(ZASAHYDB(i))) Then
                            ZASAHYDB(i) = Nothing
                        End If
                    Next
                    ZASAHYDB = Nothing
                End If

                Me.Cursor = old_cursor
            End If

            ' The flags are restored whatever they were changed to while the dialog was open or
            ' during saving.
            UkladatMDBData = tmp_ukladat_MDB
            UkladatTXTData = tmp_ukladat_TXT
            dlg.Dispose()

        Catch ex As Exception
            Me.Cursor = old_cursor
            ' Failures are only reported in the status label; nothing is rethrown.
            tsLabel.Text = LNG.LoadString("ErrorSaveAllHits", "Chyba při ukládání všech zásahů!", LANG_ID) & " " & ex.Message.ToString
        End Try
    End Sub
#End Region

#Region " Definice threadu obsluhujici ukladani dat "
    ''' <summary>
    ''' Storage loop: every 50 ms it writes each queued hit whose ulozen_do_db is 1 to the enabled
    ''' outputs. The writers clear a slot only after a successful write, so a failed hit stays
    ''' queued and is tried again on the next pass.
    ''' </summary>
    Private Sub thThreadUkladat()
        Dim i As Integer
        Dim ukladal_jsem As Boolean

        UKONCIT_VLAKNO_UKLADANI = False
        THREAD_UKLADANI_UKONCEN = False

        While (Not UKONCIT_VLAKNO_UKLADANI)
            Try
                'Nejdrive ulozim data do DB
                If (Not IsNothing(ZASAHYDB)) Then
                    ukladal_jsem = False

                    For i = 0 To ZASAHYDB.Length - 1
                        If (Not IsNothing(ZASAHYDB(i))) Then
                            If (ZASAHYDB(i).ulozen_do_db = 1) Then
                                'Túdle muse ulozit
                                If (UkladatMDBData = 1) Then
                                    UlozZasahMDB(i)
                                End If

                                If (UkladatTXTData = 1) Then
                                    UlozZasahTXT(i)
                                End If

                                ukladal_jsem = True
                            End If
                        End If
                    Next

                    'Nevim proc tohle je, ale uz kdysi pred rokem to bylo tady a kdyz to odstranim, tak to v nekterych pripadech prestane fungovat... Tak jsem si dal pozor, abych to neodstranil znovu
                    If (LockZASAHDB > 1) Then
                        LockZASAHDB = LockZASAHDB
                    End If
                    ' The whole array is dropped only on a pass that wrote nothing while
                    ' LockZASAHDB is 0, so it is released no sooner than the pass after the last
                    ' write. Entries whose ulozen_do_db is not 1 are dropped with it.
                    If (LockZASAHDB = 0 And ukladal_jsem = False) Then
                        'Pokud to nespinam, tak vynuluji, jinak to nevynuluju
                        ZASAHYDB = Nothing
                    End If

                End If

            Catch ex As Exception
                tsLabel.Text = LNG.LoadString("ErrorSaveThread", "Chyba vlákna ukládání!", LANG_ID) & " " & ex.Message.ToString
            End Try

            Threading.Thread.Sleep(50)
        End While

        THREAD_UKLADANI_UKONCEN = True
    End Sub
#End Region

#Region " Ukladani dat do MDB "
    ''' <summary>
    ''' Appends hit i as one row of table Hits. It creates the MDB file first if needed, and it
    ''' opens and closes the connection around this single insert.
    ''' </summary>
    Private Sub UlozZasahMDB(ByVal i As Integer)
        Dim SQL_select As String = ""
        Dim myCommand As OleDb.OleDbCommand
        Dim vraceno As Integer

        Try
            'Kontrola, jestli existuje soubor MDB, pokud ne, tak jej vytvorim
            If (Not File.Exists(SAVE_MDB_FILE)) Then
                CreateMDBFile(SAVE_MDB_FILE, SAVE_MDW_FILE, SAVE_MDW_NAME, SAVE_MDW_PASS)
            End If

            'OTEVRENI DB
            OpenMdbConnection()

            'Ulozeni do DB Hits
            If (Not IsNothing(myConnection)) Then
                SQL_select = "Insert into Hits (Target, ShootPlace, Shooting, Round, LineNum, HitTime, ActTime, DiffTime, Gun, Points, Hit, Hits, X, Y) "
                ' Values are joined into the SQL text unquoted, so each field must already hold
                ' SQL literal text; a field containing the text null stores NULL. acttime becomes
                ' an Access date literal in en-US form, so month/day order and AM/PM do not depend
                ' on the machine's culture.
                SQL_select += "VALUES (" & ZASAHYDB(i).target & "," & ZASAHYDB(i).shoot_place & "," & ZASAHYDB(i).shooting & "," & ZASAHYDB(i).round & "," & ZASAHYDB(i).linenum & "," & ZASAHYDB(i).hittime & "," & ZASAHYDB(i).acttime.ToString("#MM/dd/yyyy hh:mm:ss tt#", New System.Globalization.CultureInfo("en-US")) & "," & ZASAHYDB(i).difftime & "," & ZASAHYDB(i).gun & "," & ZASAHYDB(i).points & "," & ZASAHYDB(i).hit & "," & ZASAHYDB(i).hits & "," & ZASAHYDB(i).x & "," & ZASAHYDB(i).y & ")"
                myCommand = New OleDb.OleDbCommand(SQL_select, myConnection)
                vraceno = myCommand.ExecuteNonQuery()
                myCommand = Nothing
            End If

            'ZAVRENI DB
            CloseMdbConnection()

            ' The slot is cleared only when a row was inserted. With no connection, vraceno stays
            ' 0 and the hit stays queued.
            If (vraceno > 0) Then
                ZASAHYDB(i) = Nothing
            End If

        Catch ex As Exception
            'ZAVRENI DB
            CloseMdbConnection()

            tsLabel.Text = LNG.LoadString("ErrorInsertMDB", "Chyba při vkládání do databáze!", LANG_ID) & " " & ex.Message.ToString
            WriteLog(DIAG, ex.Message.ToString)
            ' The failing SQL text is logged next to the error message.
            WriteLog(DIAG, SQL_select)
            FlushLog(DIAG, "atarget")
        End Try
    End Sub
#End Region

#Region " Ukladani dat do TXT "
    ''' <summary>
    ''' Appends hit i as one tab-separated ASCII line to SAVE_TXT_FILE, with a running ID in the
    ''' first column, and writes a header line first when the file is new. The next ID comes from
    ''' the first field of the file's last line, so IDs continue across program runs.
    ''' </summary>
    Private Sub UlozZasahTXT(ByVal i As Integer)
        Dim pos_last_line, last_id As Long
        Dim b As Integer
        Dim encoder As New System.Text.ASCIIEncoding
        Dim bytes As Byte()
        Dim fs As System.IO.FileStream
        Dim string_Temp As String
        Dim cislo As String

        Try
            If (Not File.Exists(SAVE_TXT_FILE)) Then
                fs = New FileStream(SAVE_TXT_FILE, FileMode.Create, FileAccess.Write, FileShare.Write)
                string_Temp = "ID" & vbTab & "Target" & vbTab & "ShootPlace" & vbTab & "Shooting" & vbTab & "Round" & vbTab & "LineNum" & vbTab & "HitTime" & vbTab & "ActTime" & vbTab & "DiffTime" & vbTab & "Gun" & vbTab & "Points" & vbTab & "Hit" & vbTab & "Hits" & vbTab & "X" & vbTab & "Y" & vbCrLf
                bytes = encoder.GetBytes(string_Temp)
                fs.Write(bytes, 0, bytes.Length)

                last_id = 1
            Else
                fs = New FileStream(SAVE_TXT_FILE, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)

                'Zjisteni posledniho radku a aktualniho ID
                b = 0
                ' Backward scan for the last line. The file ends in CR LF, so seeking 2 bytes
                ' before the end reads the final CR; each further seek of -2 steps one byte back
                ' from the byte just read, until a LF ends the previous line and leaves the
                ' position at the start of the last line. With only the header, no LF is found
                ' before position 2, last_id stays 0 and the new row gets ID 1.
                pos_last_line = fs.Seek(-2, SeekOrigin.End)
                b = fs.ReadByte
                While b <> 10
                    pos_last_line = fs.Seek(-2, SeekOrigin.Current)
                    If (pos_last_line <= 2) Then
                        last_id = 0
                        Exit While
                    End If
                    b = fs.ReadByte
                End While

                ' Digits are read up to the first tab: a last line starting with 41 and a tab
                ' gives 41, and the new row gets 42. A field that does not parse restarts the
                ' count at 1.
                If (pos_last_line > 2) Then
                    'Cteni aktualniho ID
                    cislo = ""
                    b = fs.ReadByte
                    While (b <> 9)
                        cislo = cislo & Chr(b)
                        b = fs.ReadByte()
                    End While

                    'Prevod ID do decimalu
                    If (Long.TryParse(cislo, last_id) = False) Then
                        last_id = 0
                    End If
                End If

                last_id += 1

                'Zapisovat budu na konec
                fs.Seek(0, SeekOrigin.End)
            End If

            ' Every field ends with a tab, including the last one before CR LF, and a field
            ' holding the text null is written empty, so columns stay aligned. acttime uses its
            ' parameterless ToString, unlike the fixed en-US form used for the MDB insert.
            string_Temp = last_id.ToString & vbTab
            If (ZASAHYDB(i).target = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).target & vbTab
            End If

            If (ZASAHYDB(i).shoot_place = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).shoot_place & vbTab
            End If

            If (ZASAHYDB(i).shooting = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).shooting & vbTab
            End If

            If (ZASAHYDB(i).round = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).round & vbTab
            End If

            If (ZASAHYDB(i).linenum = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).linenum & vbTab
            End If

            If (ZASAHYDB(i).hittime = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).hittime & vbTab
            End If

            If (ZASAHYDB(i).acttime.ToString = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).acttime.ToString & vbTab
            End If

            If (ZASAHYDB(i).difftime = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).difftime & vbTab
            End If

            If (ZASAHYDB(i).gun = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).gun & vbTab
            End If

            If (ZASAHYDB(i).points = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).points & vbTab
            End If

            If (ZASAHYDB(i).hit = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).hit & vbTab
            End If

            If (ZASAHYDB(i).hits = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).hits & vbTab
            End If

            If (ZASAHYDB(i).x = "null") Then
                string_Temp = string_Temp & vbTab
            Else
                string_Temp = string_Temp & ZASAHYDB(i).x & vbTab
            End If

            If (ZASAHYDB(i).y = "null") Then
                string_Temp = string_Temp & vbTab & vbCrLf
            Else
                string_Temp = string_Temp & ZASAHYDB(i).y & vbTab & vbCrLf
            End If

            bytes = Nothing
            ' ASCIIEncoding turns any character outside ASCII into a question mark.
            bytes = encoder.GetBytes(string_Temp)
            fs.Write(bytes, 0, bytes.Length)
            fs.Close()

            ' The slot is cleared only after the line has been written and the file closed.
            ZASAHYDB(i) = Nothing

        Catch ex As Exception
            If Not IsNothing(fs) Then fs.Close()
            tsLabel.Text = LNG.LoadString("ErrorInsertMDB", "Chyba při vkládání do databáze!", LANG_ID) & " " & ex.Message.ToString
        End Try
    End Sub
#End Region

#Region " Zobrazeni casu ulozeni a aktualizace GUI "
    ''' <summary>
    ''' Sets the window caption to the given text.
    ''' </summary>
    Private Sub UkazCasUlozeni(ByVal text As String)
        Me.Text = text
    End Sub
#End Region

#Region " Zpracovani souradnic v samostatnem vlaknu "
    ''' <summary>
    ''' Coordinate loop: every 3 ms it drains readings, up to 512 per pass, and hands each accepted
    ''' hit to PridejZasah on the UI thread. With STOP_KOMUNIKACE = -1 it reads nothing and only
    ''' calls SouradniceJsouOK.
    ''' </summary>
    Private Sub thTimerSour()
        Dim GUN, x, y, adresa, zasah As Integer
        Dim ok, prislo, timeout As Integer
        Dim formData As PridejZasahCallback

        UKONCIT_VLAKNO_TIMER_SOUR = False
        THREAD_TIMER_SOUR_UKONCEN = False
        While (Not UKONCIT_VLAKNO_TIMER_SOUR)
            If (STOP_KOMUNIKACE = -1) Then
                'Jsem ukoncen uzivatelem
                SouradniceJsouOK()
            Else
                'Pokud prijde viz FIFO, tak to kontroluju rychle
                For timeout = 0 To 512 - 1
                    ' The loop index is passed as the read's timeout argument. A reading is
                    ' skipped, without ending the pass, when a coordinate reaches 255 with XYSize
                    ' = 1 or 32767 with XYSize = 2, or while TimerBlikejKonec is enabled.
                    ok = PrislySouradnice(prislo, x, y, GUN, adresa, zasah, timeout)

                    '------------------------------
                    If ((x >= 255 Or y >= 255) And XYSize = 1) Then
                        'Tohle by se nemelo stavat, prisly souradnice, ktere mi zmenily baterii, pokud je to 1 byte mod
                        Continue For

                    ElseIf ((x >= 32767 Or y >= 32767) And XYSize = 2) Then
                        'Tohle by se nemelo stavat, prisly souradnice, ktere mi zmenily baterii, pokud je to 2 byte mod
                        Continue For

                    ElseIf (TimerBlikejKonec.Enabled = True) Then
                        Continue For
                    End If
                    '------------------------------

                    ok = KontrolaAdresyTerce(adresa)
                    If (ok = 0) Then
                        If (NehledatTerce = 1) Then
                            ok = 1
                        End If
                    End If

                    If (ok = 0) Then
                        ' A rejected address shows a blocking message box on this thread. Since ok
                        ' stays 0, the reading does not become a hit and the pass ends.
                        MsgBox(LNG.LoadString("ErrorNum", "Chyba č.: ", LANG_ID) + adresa.ToString + vbCrLf + vbCrLf + LNG.LoadString("ContactRentevan", "Pro bližší informace kontaktujte firmu RENTEVAN.", LANG_ID), MsgBoxStyle.Critical, LNG.LoadString("ATarget", "ATarget", LANG_ID))
                    End If

                    If (ok = 1 And prislo = 1 And GUN <> -1) Then
                        If (XYSize = 2) Then
                            ' In 2-byte mode only the low 11 bits are kept, giving 0 to 2047; for
                            ' example, 2309 (&H905) becomes 261 (&H105).
                            x = x And &H7FF
                            y = y And &H7FF
                        End If

                        If (KALIBRACE = False) Then
                            WriteLog(DIAG, "Prisly souradnice")
                            formData = New PridejZasahCallback(AddressOf PridejZasah)
                            Me.Invoke(formData, New Object() {x, y, GUN, zasah})
                        Else
                            ' In calibration mode the reading becomes the new target center and is
                            ' saved to the ini file, and it is still passed to PridejZasah like a
                            ' normal hit.
                            STRED_TERC_X = x
                            STRED_TERC_Y = y
                            WriteToIni("StredTerceX", STRED_TERC_X.ToString)
                            WriteToIni("StredTerceY", STRED_TERC_Y.ToString)
                            formData = New PridejZasahCallback(AddressOf PridejZasah)
                            Me.Invoke(formData, New Object() {x, y, GUN, zasah})
                        End If
                    Else
                        ' The first reading that is not a valid hit (ok not 1, prislo not 1 or GUN =
                        ' -1) ends this pass.
                        Exit For
                    End If
                Next

                ' Called once after each pass, however many readings that pass handled.
                SouradniceJsouOK()
            End If

            Threading.Thread.Sleep(3)
        End While
        THREAD_TIMER_SOUR_UKONCEN = True
    End Sub
#End Region

#Region " Vnitro - Vně kuhlu "
    ''' <summary>
    ''' Decides whether a point at offset (x, y) from the center lies inside a ring of radius r. It
    ''' returns 1 or 0 and passes back the distance, as adjusted by the mode, through p_f.
    ''' BORDER_MAX adds half of Prumer_naboje / PRESNOST, BORDER_MIN subtracts it, CENTER uses the
    ''' plain distance, and a trailing = counts the boundary as inside. Example: x = 3 and y = 4
    ''' give 5; with Prumer_naboje / PRESNOST = 2, BORDER_MAX gives 6, which fails for r = 6 but
    ''' passes with BORDER_MAX=. Any other mode returns the default 0.
    ''' </summary>
    Private Function UvnitrKruhu(ByVal x As Integer, ByVal y As Integer, ByVal r As Double, ByRef p_f As Double) As Integer
        Dim Presne As Boolean

        p_f = Math.Sqrt(x ^ 2 + y ^ 2)
        If (BOD_ZASAHU.ToUpper = "BORDER_MAX") Then
            p_f += Prumer_naboje / PRESNOST / 2
            Presne = (p_f < r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (BOD_ZASAHU.ToUpper = "BORDER_MAX=") Then
            p_f += Prumer_naboje / PRESNOST / 2
            Presne = (p_f <= r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (BOD_ZASAHU.ToUpper = "BORDER_MIN") Then
            p_f -= Prumer_naboje / PRESNOST / 2
            Presne = (p_f < r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (BOD_ZASAHU.ToUpper = "BORDER_MIN=") Then
            p_f -= Prumer_naboje / PRESNOST / 2
            Presne = (p_f <= r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (BOD_ZASAHU.ToUpper = "CENTER") Then
            Presne = (p_f < r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        ElseIf (BOD_ZASAHU.ToUpper = "CENTER=") Then
            Presne = (p_f <= r)
            If (Presne = True) Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function
#End Region

#Region " Přepočet do bodů "
    ''' <summary>
    ''' Returns a decimal score for the point. Rings are tried from the last index down, and the
    ''' first ring that contains the point decides. The score is that ring's BODY value plus a share
    ''' of the step to the next ring, in proportion to how far inside the ring's edge the point
    ''' lies. When no ring contains the point, the function ends without Return and yields 0.
    ''' </summary>
    Private Function SpocitejBod(ByVal x As Double, ByVal y As Double) As Double
        Dim i As Integer
        Dim tmp As Double
        Dim p, p1, p2, bp1, bp2, d1, d2 As Double
        Dim vzdalenostod_stredu_terce_x, vzdalenostod_stredu_terce_y As Integer
        Dim uvnitr As Integer

        'Vzdalenost od stredu terce
        vzdalenostod_stredu_terce_x = STRED_TERC_X - x
        ' Both offsets are Integer, so the Double-to-Integer conversion rounds any fractional
        ' coordinate here.
        vzdalenostod_stredu_terce_y = STRED_TERC_Y - y

        For i = KRUHY.Length - 1 To 0 Step -1
            'TESTOVANO
            'Presnost je nejmensi jednotka
            'Prumer naboje je naboj
            'x,y,x,y je vzhledem ke stredu terce! tzn. zasah od stredu terce
            tmp = KRUHY(i) / PRESNOST / 2
            p = 0
            uvnitr = UvnitrKruhu(vzdalenostod_stredu_terce_x, vzdalenostod_stredu_terce_y, tmp, p)
            If (uvnitr = 1) Then
                'Nasel svuj kruh, skocil dovnitr
                If (BODY(i) >= 10) Then
                    'Na tohle jsem prisel pouze kdyz ma puvodne trilete terce
                    '20 5 4 3 2 
                    '10 3 2 1 0 
                    p = Math.Sqrt(vzdalenostod_stredu_terce_x ^ 2 + vzdalenostod_stredu_terce_y ^ 2)
                    ' p is recomputed as the plain distance because UvnitrKruhu may have shifted
                    ' it. For a ring worth 10 or more, the point is measured against the
                    ' second-to-last ring, widened by half of Prumer_naboje / PRESNOST, and the
                    ' score step comes from the last two BODY entries instead of from ring i.
                    bp1 = KRUHY(KRUHY.Length - 2) / PRESNOST / 2 + (Prumer_naboje / PRESNOST / 2)
                    bp2 = 0
                    d2 = BODY(BODY.Length - 2) - BODY(BODY.Length - 1)
                    d1 = BODY(BODY.Length - 2)
                Else
                    'Kreny jsou normalni, ssk a desitky 
                    'd1 = basic number of my ring
                    'bp1 = point of my ring
                    'd2 = basic number of prev ring
                    'bp2 = point of prev ring
                    bp1 = KRUHY(i) / PRESNOST / 2
                    ' Otherwise, bp1 and bp2 are the radii of ring i and ring i + 1, and d2 is the
                    ' score difference between them.
                    bp2 = KRUHY(i + 1) / PRESNOST / 2
                    d2 = BODY(i) - BODY(i + 1)
                    d1 = BODY(i)
                End If

                '             x1    x2   x3        y1       y2 
                p1 = bp1 - bp2

                ' The ring width p1 and, below, the score step d2 are each negated when below 1,
                ' so a descending order still gives positive values.
                If (p1 < 1) Then
                    p1 = p1 * -1
                End If

                'bod1  = ?    y3   d1      d2
                '           bp1  y1       x1
                p2 = bp1 - p
                If (d2 < 1) Then
                    d2 = d2 * -1
                End If

                ' Worked case: bp1 = 10, bp2 = 5, d1 = 8, d2 = 1 and a point at p = 7 give p2 = 3
                ' and a score of 8 + 3 * 1 * 10 / 5 / 10 = 8.6. The factors * 10 and / 10 cancel.
                Return d1 + p2 * d2 * 10 / p1 / 10
            End If
        Next
    End Function
#End Region

#Region " Rika, zda je hit "
    ''' <summary>
    ''' Returns HIT for the first ring, from the last index down, that contains the point under
    ''' UvnitrKruhu's rule, and False when no ring does. The offsets are rounded to Integer as in
    ''' SpocitejBod.
    ''' </summary>
    Private Function JeHit(ByVal x As Double, ByVal y As Double) As Boolean
        Dim i As Integer
        Dim p_f, vzdalenostod_stredu_terce_x, vzdalenostod_stredu_terce_y As Integer
        Dim tmp As Double
        Dim uvnitr As Integer

        'Vzdalenost od stredu terce
        vzdalenostod_stredu_terce_x = STRED_TERC_X - x
        vzdalenostod_stredu_terce_y = STRED_TERC_Y - y

        For i = KRUHY.Length - 1 To 0 Step -1
            tmp = KRUHY(i) / PRESNOST / 2
            uvnitr = UvnitrKruhu(vzdalenostod_stredu_terce_x, vzdalenostod_stredu_terce_y, tmp, p_f)
            If (uvnitr = 1) Then
                'Nasel svuj kruh, skocil dovnitr
                Return HIT(i)
            End If
        Next
    End Function
#End Region

#Region " Kontrola s cekacdou dobou "
    Private Function CasMeziZasahy(ByVal now_cas As Long) As Long
        ' With no earlier hit (CasPoslednihoZasahu = -1) and AktivacePrvnim = 1, a very large gap
        ' is returned, so the first hit counts as far from any previous one. Without
        ' AktivacePrvnim = 1, the plain difference is returned even when no hit has been recorded.
        If (CasPoslednihoZasahu = -1 And AktivacePrvnim = 1) Then Return 999999999999
        Return now_cas - CasPoslednihoZasahu
    End Function
#End Region

#Region " Nastaveni textu pro vlakno hledajici port "
    ''' <summary>
    ''' Updates the find-target dialog; the search threads call it through Me.Invoke because it
    ''' touches controls. The arguments are the message, whether to close, whether OK is enabled,
    ''' and the image. Success passes True, True, so the dialog closes; errors pass False, True, so
    ''' it stays open with OK enabled.
    ''' </summary>
    Private Sub TextZkousimPort(ByVal text As String, ByVal close As Boolean, ByVal okbut As Boolean, ByVal img As System.Drawing.Image)
        dlgFindTarget.msgText.Text = text
        dlgFindTarget.OK_Button.Enabled = okbut
        dlgFindTarget.pbFindTarget.Image = img

        If (close) Then
            dlgFindTarget.Close()
        End If
    End Sub
#End Region

End Class
