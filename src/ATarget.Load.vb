' Form-side startup, shutdown and target-discovery logic for the ATarget window. On load it
' applies stored settings and the process priority, and creates the language object. Next it
' starts time synchronisation and reads the target's XML description into the KRUHY/BODY/HIT ring
' arrays, then builds the hit table and collects serial port names. After that it starts the sound
' thread and searches for a target over TCP or a serial port, starting the timer thread and
' Start() only when a target was found. Worker threads stop through a flag handshake: the caller
' sets an UKONCIT_* flag, and the thread answers by setting the matching *_UKONCEN flag. On
' closing, every worker is stopped this way before the connections are closed.
Imports System.Threading
Imports System.Globalization
Imports System.Data.OleDb
Imports System.Xml


Partial Public Class ATarget
    Inherits System.Windows.Forms.Form


    'Form Position

    Private Sub UkonciVlaknoSound()
        ' Waits for the sound thread to acknowledge the stop request, and aborts it if it has not
        ' answered within one second.
        Dim End_Time As Long
        Try
            UKONCIT_VLAKNO_SOUND = True
            ' Ticks are 100 ns, so End_Time + 10000000 below is one second after the request.
            End_Time = Now.Ticks
            WriteLog(DIAG, "ThSou konci...")
            ' Busy-waits with no sleep until thSound sets THREAD_SOUND_UKONCEN, or until the
            ' one-second limit passes.
            Do Until THREAD_SOUND_UKONCEN
                If End_Time + 10000000 < Now.Ticks Then
                    lSoundThread.Abort()
                    Exit Do
                End If
            Loop
            WriteLog(DIAG, "ThSou konec")
            FlushLog(DIAG, "atarget".ToCharArray)
            ' The reference is dropped so that a later start creates a fresh thread.
            lSoundThread = Nothing
        Catch ex As Exception
            MsgBox("Error in UkonciVlaknoSound: " & ex.Message.ToString(), MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Stops the save thread the same way as the sound thread, but only if it exists. It then
    ''' closes the database connection even when no save thread was running.
    ''' </summary>
    Private Sub UkonciVlaknoUkladat()
        Dim End_Time As Long
        Try
            If Not IsNothing(lUlozThread) Then
                UKONCIT_VLAKNO_UKLADANI = True
                End_Time = Now.Ticks
                WriteLog(DIAG, "ThSave konci...")
                Do Until THREAD_UKLADANI_UKONCEN
                    If End_Time + 10000000 < Now.Ticks Then
                        lUlozThread.Abort()
                        Exit Do
                    End If
                Loop
                WriteLog(DIAG, "ThSave konec")
                FlushLog(DIAG, "atarget".ToCharArray)
                lUlozThread = Nothing
            End If
            ' The connection is closed after the thread has stopped or been aborted, so the thread
            ' is not left writing through it.
            If Not IsNothing(myConnection) Then
                myConnection.Close()
                myConnection = Nothing
            End If
        Catch ex As Exception
            MsgBox("Error in UkonciVlaknoUkladat: " & ex.Message.ToString(), MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Threads are stopped first, so none is left running when the communication link below is
    ''' closed.
    ''' </summary>
    Private Sub ATarget_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UkonciVlaknoTimeSynch()
        UkonciVlaknoZavodni()
        UkonciVlaknoSour()
        UkonciVlaknoPort()
        UkonciVlaknoIP()
        UkonciVlaknoSound()
        UkonciVlaknoUkladat()
        MenuKonec()
        ' The link that gets closed follows KOMUNIKACE, the same setting that chose TCP or serial
        ' during load.
        If KOMUNIKACE = "TCP" Then
            CloseIPConnection()
        Else
            CloseConnection()
        End If
        If Not IsNothing(SoundByte) Then
            SoundByte = Nothing
        End If
        EndTimeServer()
    End Sub

    ''' <summary>
    ''' Writes pnts into the first ring whose HIT flag is set and derives that ring's size from
    ''' KRUHY(0). Each whole point takes 16 units off and each tenth takes 1.6, so the size equals
    ''' KRUHY(0) - 16*(pnts-1). If no ring has HIT set, nothing changes.
    ''' </summary>
    Public Sub NastavZasahJe(ByVal pnts As Double)
        For i As Integer = 0 To HIT.Length - 1
            If HIT(i) Then
                BODY(i) = pnts
                Dim b As Integer
                Dim c As Integer
                Dim r As Double = pnts - 0.5

                ' CInt rounds, so c can be negative. For 9.3: b=9, c=3, and the size is
                ' KRUHY(0)-128-4.8. For 9.7: b=10, c=-3, and the size is KRUHY(0)-144+4.8. Both
                ' results match 16*(pnts-1).
                b = CInt(pnts)
                c = CInt(pnts * 10 - b * 10)

                KRUHY(i) = KRUHY(0) - (b - 1) * 16 - 1.6 * c
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the attributes of the current TERC or KRUH element to the form fields. Elements with
    ''' other names are ignored. Any exception is reported here and not passed on, so the caller's
    ''' read loop still continues.
    ''' </summary>
    Private Sub NactiAtributy(ByVal lReader As XmlReader)
        Try
            Dim val As String
            Dim d As Double
            Dim id As Integer
            Dim n As Integer
            Dim s As String = lReader.Name.ToUpper
            If s.Equals("TERC") Then
                val = lReader.GetAttribute("imgfile")
                If Not String.IsNullOrEmpty(val) Then
                    TercImgFile = val
                End If
                val = lReader.GetAttribute("size")
                ' A missing size leaves ROZMER_TERCE unchanged. Only a present but non-integer
                ' size falls back to 170.
                If Not String.IsNullOrEmpty(val) Then
                    ' pokud neni velikost terce nastavena, pke nastavime implicitni velikost terce 170mm - nastaveno 2009-10-11
                    If Integer.TryParse(val, n) Then
                        ROZMER_TERCE = n
                    Else
                        ROZMER_TERCE = 170
                    End If
                End If
                val = lReader.GetAttribute("hit")
                If Not String.IsNullOrEmpty(val) Then
                    BOD_ZASAHU = val
                End If
            End If
            If s.Equals("KRUH") Then
                val = lReader.GetAttribute("id")
                ' A KRUH element without a valid integer id is ignored completely.
                If Not String.IsNullOrEmpty(val) AndAlso Integer.TryParse(val, id) Then

                    ' ReDim Preserve sets the upper bound to id. Rings must therefore appear in
                    ' ascending id order: a later smaller id would shrink the arrays and drop the
                    ' higher entries. New slots start as 0 and False.
                    ReDim Preserve Me.KRUHY(id)
                    ReDim Preserve Me.BODY(id)
                    ReDim Preserve Me.HIT(id)

                    val = lReader.GetAttribute("size")
                    If Not String.IsNullOrEmpty(val) Then
                        ' A dot decimal such as "12.5" parses as en-US. "12,5" fails en-US,
                        ' because thousands separators are not allowed, and then parses as cs-CZ.
                        ' If both fail, the ring keeps its previous value.
                        If Double.TryParse(val, Globalization.NumberStyles.AllowDecimalPoint, New CultureInfo("en-US"), d) = True Then
                            Me.KRUHY(id) = d
                        ElseIf Double.TryParse(val, Globalization.NumberStyles.AllowDecimalPoint, New CultureInfo("cs-CZ"), d) = True Then
                            Me.KRUHY(id) = d
                        End If

                    End If
                    val = lReader.GetAttribute("points")
                    If Not String.IsNullOrEmpty(val) Then
                        If Double.TryParse(val, Globalization.NumberStyles.AllowDecimalPoint, New CultureInfo("en-US"), d) = True Then
                            Me.BODY(id) = d
                        ElseIf Double.TryParse(val, Globalization.NumberStyles.AllowDecimalPoint, New CultureInfo("cs-CZ"), d) = True Then
                            Me.BODY(id) = d
                        End If
                    End If
                    val = lReader.GetAttribute("hit")
                    ' HIT defaults to True. Only the text "NOHIT", in any letter case, clears it.
                    Me.HIT(id) = True
                    If Not String.IsNullOrEmpty(val) Then
                        If val.ToUpper = "HIT" Then
                            Me.HIT(id) = True
                        End If
                        If val.ToUpper = "NOHIT" Then
                            Me.HIT(id) = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("LoadTargetAttErr", "Chyba při čtení atributu konfiguračním souboru terče!", LANG_ID) + vbCrLf + vbCrLf + ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the target XML file and passes each TERC or KRUH element that has attributes to
    ''' NactiAtributy. Returns False for an empty name or when reading fails. Errors inside a single
    ''' element are reported by NactiAtributy and still give True.
    ''' </summary>
    Private Function NactiTerc(ByVal tercfilename As String) As Boolean
        Dim zprava As String
        'Nactu konfiguracni soubor terce
        If tercfilename.Length <= 0 Then
            zprava = "Není zadán konfigurační soubor!"
            MessageBox.Show(zprava, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim lreader As XmlReader
        lreader = New XmlTextReader(tercfilename)
        Try
            Dim s As String

            Do While (lreader.Read())
                Select Case lreader.NodeType
                    Case XmlNodeType.Element
                        s = lreader.Name.ToUpper
                        If s.Equals("TERC") Then
                            If lreader.HasAttributes Then
                                NactiAtributy(lreader)
                            End If
                        End If
                        If s.Equals("KRUH") Then
                            If lreader.HasAttributes Then
                                NactiAtributy(lreader)
                            End If
                        End If
                End Select
            Loop
            Return True
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("LoadTargetErr", "Chyba v konfiguračním souboru terče!", LANG_ID) + vbCrLf + vbCrLf + ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' The reader is closed on success and on failure alike.
            If Not IsNothing(lreader) Then
                lreader.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Converts the text to a char array for WriteLogBuff, and reports any logging failure in a
    ''' message box.
    ''' </summary>
    Private Sub WriteLog(ByVal diagnostika As Integer, ByVal t1 As String)
        Try
            WriteLogBuff(diagnostika, t1.ToArray)
        Catch ex As Exception
            MsgBox("Error in WriteLog: " & ex.Message.ToString(), MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when GetTime gave no date later than Date.MinValue. Otherwise it returns whatever
    ''' SetWindowsClock returns, and thTimeSynch treats 0 as failure.
    ''' </summary>
    Private Function SynchronizujCas() As Integer
        Dim rc As Integer = 0
        WriteLog(DIAG, "Synch Start")
        Dim dtTime As Date
        dtTime = GetTime(IPTimeServer, PortTimeClient)
        If dtTime > Date.MinValue Then
            rc = SetWindowsClock(dtTime)
        End If
        WriteLog(DIAG, "Synch End")
        FlushLog(DIAG, "atarget".ToCharArray)
        Return rc
    End Function

    ''' <summary>
    ''' Stops any running time server and sync thread first, so repeated calls do not leave two
    ''' running. TimeServer 1 serves time on PortTimeServer. TimeServer 2 starts a client thread
    ''' against IPTimeServer. Any other value, or mode 2 without an address, only hides the status
    ''' icon.
    ''' </summary>
    Private Sub SynchronizaceCasu()
        EndTimeServer()
        UkonciVlaknoTimeSynch()
        Select Case TimeServer
            Case 1
                ' Zasílat čas
                StartTimeServer(PortTimeServer)
                tsTimeServer.Visible = True
                tsTimeServer.Image = pbTimeServer.Image
                '-----load clock from server-----------------------------------------
            Case 2
                ' Přijímat čas
                If IPTimeServer.Length > 0 Then
                    If Not IsNothing(lTimeSynch) Then
                        UkonciVlaknoTimeSynch()
                    End If
                    lTimeSynch = New Thread(AddressOf thTimeSynch)
                    lTimeSynch.Start()
                    tsTimeServer.Visible = True
                    tsTimeServer.Image = pbTimeClient.Image
                Else
                    tsTimeServer.Visible = False
                End If
            Case Else
                tsTimeServer.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Synchronises once at start, then polls every 10 ms and synchronises again whenever
    ''' wall-clock seconds reach a multiple of TimeSynchEvery minutes. It runs until
    ''' UKONCIT_VLAKNO_TIME_SYNCH is set, then reports its end through THREAD_TIME_SYNCH_UKONCEN.
    ''' </summary>
    Private Sub thTimeSynch()
        Dim si As Integer

        si = SynchronizujCas()

        If si = 0 Then
            Me.tsLabel.Text = LNG.LoadString("ErrorTimeSynch", "Chyba při synchronizaci času!", LANG_ID)
        Else
            Me.tsLabel.Text = LNG.LoadString("strHotovo", "Hotovo", LANG_ID)
        End If

        Dim uzNastaveno As Boolean = False
        Dim s As Long
        Dim proDanyCas As Long
        ' For example, TimeSynchEvery = 5 gives a 300-second period, so a sync happens at each
        ' 300-second boundary of the tick count.
        proDanyCas = TimeSynchEvery * 60
        UKONCIT_VLAKNO_TIME_SYNCH = False
        THREAD_TIME_SYNCH_UKONCEN = False
        Do Until UKONCIT_VLAKNO_TIME_SYNCH
            ' With 10 ms polling, s stays 0 for many passes. uzNastaveno allows only one sync per
            ' zero window and is cleared again once s moves away from 0.
            s = Now.Ticks / 10000000 Mod proDanyCas
            If s = 0 And Not uzNastaveno Then
                uzNastaveno = True
                If IPTimeServer.Length > 0 Then
                    si = SynchronizujCas()
                    If si = 0 Then
                        Me.tsLabel.Text = LNG.LoadString("ErrorTimeSynch", "Chyba při synchronizaci času!", LANG_ID)
                    Else
                        Me.tsLabel.Text = LNG.LoadString("strHotovo", "Hotovo", LANG_ID)
                    End If
                End If
            ElseIf s <> 0 Then
                uzNastaveno = False
            End If
            Thread.Sleep(10)
        Loop
        THREAD_TIME_SYNCH_UKONCEN = True
    End Sub

    ''' <summary>
    ''' Maps the exact, case-sensitive setting text to a process priority class. Unknown text gives
    ''' Normal.
    ''' </summary>
    Private Sub NastavPriorituProgramu(ByVal str As String)
        Select Case str
            Case "RealTime"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.RealTime
            Case "High"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.High
            Case "AboveNormal"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.AboveNormal
            Case "Normal"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.Normal
            Case "BelowNormal"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.BelowNormal
            Case "Idle"
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.Idle
            Case Else
                Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.Normal
        End Select
    End Sub

    ''' <summary>
    ''' Startup order matters. Settings are read before the window geometry and priority are
    ''' applied. LNG is created before any LoadString call, including those in the error paths of
    ''' NactiTerc. The table columns exist before their widths are applied.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        KALIBRACE = False

        ' Runs before anything that reads FormLeft, FormState, AppPrio or the other settings
        ' fields used below.
        PrectiNastaveniZRegistru()

        Me.Left = FormLeft
        Me.Top = FormTop
        Me.Width = FormWidth
        Me.Height = FormHeight

        If FormState.Equals("Normal") Then
            'Tahle prirazovaci podminka je tady proto, ze pokud byl prepsan .ini pri starsi verezi nez je nova, pak pri spusteni noveji 
            'verze by nebyl v souboru .ini zadny na stav okna, proto 
            Me.WindowState = FormWindowState.Normal
        ElseIf FormState.Equals("Maximized") Then
            Me.WindowState = FormWindowState.Maximized
        Else
            'Tady by se to melo sem nikdy dostat, proto pokud se to stane, pak bude nastaven stav okna na Normal
            Me.WindowState = FormWindowState.Normal
        End If

        NastavPriorituProgramu(AppPrio)

        LNG = New CLang()
        LNG.MainForm = Me
        LNG.LoadAllString()
        LNG.LoadResStrings(Me, LANG_ID)
        ' Nastav jmena
        lblJmeno.Text = ReadFromIni("LastName", LNG.LoadString("txtNoName", "žádné jméno", LANG_ID))

        SynchronizaceCasu()

        ' The returned success flag is not checked. On failure the ring arrays keep whatever they
        ' already held.
        NactiTerc(TERC_DIR + "\" + TercFile)
        ZmenObrazek(pbTarget, IMG_DIR + "\" + TercImgFile)
        VynulujLedky()
        ResizeForm()
        LoadMenuResString()
        Me.tsLabel.Text = LNG.LoadString("strHotovo", "Hotovo", LANG_ID)

        ' Nastaveni tabulky   TabZasahy
        TabZasahy.AllowUserToAddRows = False
        TabZasahy.AllowUserToDeleteRows = False
        TabZasahy.RowHeadersVisible = False
        TabZasahy.MultiSelect = False

        ' There are six fixed columns, plus two coordinate columns when Zobrazit_Soradnice_zasahu
        ' is positive. The width loop below adapts to either count.
        TabZasahy.Columns.Add("Col0", "Řádek")
        TabZasahy.Columns.Add("Col1", "Zásah")
        TabZasahy.Columns.Add("Col2", "Skóre")
        TabZasahy.Columns.Add("Col3", "Čas")
        TabZasahy.Columns.Add("Col4", "Čas zásahu")
        TabZasahy.Columns.Add("Col5", "Číslo zbraně")
        If Zobrazit_Soradnice_zasahu > 0 Then
            TabZasahy.Columns.Add("Col6", "Zásah X")
            TabZasahy.Columns.Add("Col7", "Zásah Y")
        End If
        LoadTabResString()
        Dim hi As Integer
        Dim val As String
        Dim PortName As String
        Dim pn1 As String
        Dim key As String

        ' Widths come from ini keys Col0, Col1 and so on, with 100 used when a key is missing or
        ' not numeric. CInt rounds a value such as "120.6" to 121.
        For j As Integer = 0 To TabZasahy.ColumnCount - 1
            key = "Col" + j.ToString()
            val = ReadFromIni(key, "100")
            If IsNumeric(val) Then
                hi = CInt(val)
            Else
                hi = 100
            End If

            TabZasahy.Columns(j).Width = hi
        Next

        ' hledani comport portu
        For Each PortName In IO.Ports.SerialPort.GetPortNames()
            ' A name whose last character is not a digit loses that character; for example,
            ' "COM4a" is stored as "COM4". A name of two characters or fewer becomes an empty
            ' string. COMPorts grows by one entry per port and stays Nothing when there are no
            ' ports.
            If Not IsNumeric(PortName.Substring(PortName.Length - 1)) Then
                pn1 = ""
                If PortName.Length > 2 Then
                    pn1 = PortName.Substring(0, PortName.Length - 1)
                End If
            Else
                pn1 = PortName
            End If
            If IsNothing(COMPorts) Then
                ReDim COMPorts(0)
            Else
                ReDim Preserve COMPorts(COMPorts.Length)
            End If
            COMPorts(COMPorts.Length - 1) = pn1
        Next


        ' Marks the three timer threads as finished before any of them is started.
        THREAD_TIMER_SOUR_UKONCEN = True
        THREAD_TIMER_PORT_UKONCEN = True
        THREAD_TIMER_IP_UKONCEN = True

        FIND_TARGET = False
        HledaniTerce(1)
        VYSLAT = False

        lblTargetAdd.Text = "?"
        AdresaTerce = -1
        ' Vyrábění zvuku
        PREHRAJ = False
        ' The sound thread starts on every run, whether or not a target is found.
        lSoundThread = New Thread(AddressOf thSound)
        lSoundThread.Start()
        WriteLog(DIAG, "Start")

        ' In TCP mode the addresses are tried from IndexIP = 0. If one opens, the search dialog is
        ' shown modally. Timers and Start() run only when FIND_TARGET has become true by the time
        ' the dialog closes.
        If KOMUNIKACE = "TCP" Then
            lTimerIPThread = New Thread(AddressOf thTimerIP)
            lTimerIPThread.Start()

            IndexIP = 0
            dlgFindTarget = New DlgFindTarget()
            dlgFindTarget.OK_Button.Enabled = False

            Dim df1 As Integer = NajdiIPTerc()
            If df1 = 0 Then
                MsgBox(LNG.LoadString("NoIP", "Není žádná IP adresa!", LANG_ID), MsgBoxStyle.Critical, LNG.LoadString("ATarget", "ATarget", LANG_ID))
            Else
                dlgFindTarget.ShowDialog()
                dlgFindTarget.Dispose()
            End If

            If FIND_TARGET Then
                lblTargetAdd.Text = AdresaTerce.ToString()
                lTimerSourThread = New Thread(AddressOf thTimerSour)
                lTimerSourThread.Start()
                Start()
            End If
        Else
            If strCommPort.Length > 0 Then
                ' Moves the saved port to index 0 so it is tried first. For example, with {COM1,
                ' COM3, COM5} and a saved COM5, the index is 2 and the swap gives {COM5, COM3,
                ' COM1}. If the saved port is not present, the index becomes 0 and the order is
                ' kept.
                IndexCOMPort = VratIndexPortu(strCommPort)

                If IndexCOMPort < 0 Then
                    IndexCOMPort = 0
                End If

                If IndexCOMPort > 0 Then
                    Dim s As String
                    s = COMPorts(IndexCOMPort)
                    COMPorts(IndexCOMPort) = COMPorts(0)
                    COMPorts(0) = s
                    IndexCOMPort = 0
                End If
            Else
                IndexCOMPort = 0
            End If

            lTimerPortThread = New Thread(AddressOf thTimerPort)
            lTimerPortThread.Start()

            dlgFindTarget = New DlgFindTarget()
            dlgFindTarget.OK_Button.Enabled = False
            ChybaHledaniTerce = 0
            Dim df As Integer = NajdiTerc()
            If df = 0 Then
                MsgBox(LNG.LoadString("NoFreePort", "Není žádný volný port!", LANG_ID), MsgBoxStyle.Critical, LNG.LoadString("ATarget", "ATarget", LANG_ID))
            Else
                dlgFindTarget.ShowDialog()
                dlgFindTarget.Dispose()
            End If

            If FIND_TARGET Then
                lblTargetAdd.Text = AdresaTerce.ToString()
                lTimerSourThread = New Thread(AddressOf thTimerSour)
                lTimerSourThread.Start()
                Start()
            End If
        End If

        ' When ZasahNezasahZTerce is 1, hits come from the target itself: calibration is disabled
        ' and the target centre and size are taken from the *_IMP_* values. Otherwise the ring
        ' sizes are adjusted from HitIs.
        If (ZasahNezasahZTerce = 1) Then
            ' zjisti zda je povoleni zasahnuti pouze z terce bez kalibrace
            Me.MenuKalibration.Enabled = False
            Me.MAX_ROZMER_TERCE = Me.MAX_IMP_ROZMER_TERCE
            Me.STRED_TERC_X = Me.STRED_IMP_TERC_X
            Me.STRED_TERC_Y = Me.STRED_IMP_TERC_Y
        Else
            Me.MenuKalibration.Enabled = True
            NastavZasahJe(Me.HitIs)
        End If

        ' Margins are in hundredths of an inch: 0 on the left and right, 10 at the top and bottom,
        ' with portrait orientation.
        MyPageSetupDialog.PageSettings = New System.Drawing.Printing.PageSettings()
        MyPageSetupDialog.PrinterSettings = New System.Drawing.Printing.PrinterSettings()
        MyPageSetupDialog.PageSettings.Landscape = False
        MyPageSetupDialog.PageSettings.Margins.Left = 0
        MyPageSetupDialog.PageSettings.Margins.Top = 10
        MyPageSetupDialog.PageSettings.Margins.Right = 0
        MyPageSetupDialog.PageSettings.Margins.Bottom = 10
    End Sub

    ''' <summary>
    ''' Performs an exact, case-sensitive linear search of COMPorts. Returns -1 when the list is
    ''' Nothing, the name is absent or an error occurs.
    ''' </summary>
    Private Function VratIndexPortu(ByVal strPort As String) As Integer
        Try
            If IsNothing(COMPorts) Then
                Return -1
            End If

            For i1 As Integer = 0 To COMPorts.Length - 1
                If COMPorts(i1) = strPort Then
                    Return i1
                End If
            Next

            Return -1

        Catch ex As Exception
            MsgBox("Error in VratIndexPortu: " & ex.Message.ToString(), MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Tries serial ports from IndexCOMPort onward. It stops at the first one OpenConnection opens
    ''' (result 1), sends the address query and returns 1. Returns 0 when no port opens or an error
    ''' occurs, after closing the last attempt.
    ''' </summary>
    Private Function NajdiTerc()
        Dim StrDotaz() As Char
        Dim baudrate As Integer
        Dim otevreno As Integer

        Try
            Dim rc As Boolean
            ' A baud setting that cannot be parsed falls back to 57600.
            rc = Integer.TryParse(strCommBit, baudrate)
            If Not rc Then
                baudrate = 57600
            End If

            If IsNothing(COMPorts) Then
                Return 0
            End If


            For i As Integer = IndexCOMPort To COMPorts.Length - 1
                ' The port name is passed as a null-terminated char array, with Chr(0) appended
                ' after the name.
                StrDotaz = COMPorts(i).ToArray
                ReDim Preserve StrDotaz(StrDotaz.Length)
                StrDotaz(StrDotaz.Length - 1) = Chr(0)

                WriteLog(Me.DIAG, "CloseConnection1")
                ' Any earlier connection is closed before each attempt, so only one port is open
                ' at a time.
                CloseConnection()
                WriteLog(Me.DIAG, "OpenConnection " + COMPorts(i))
                otevreno = OpenConnection(StrDotaz, baudrate, XYSize)
                If (otevreno = 1) Then
                    WriteLog(Me.DIAG, "OpenConnection=1")
                    VYSLAT = True
                    Dim TextZkousimPortDelegate As New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    ' Invoke runs the dialog text update on the form's UI thread.
                    Invoke(TextZkousimPortDelegate, LNG.LoadString("TryingPort", "Probíhá hledání terče na portu:", LANG_ID) + " " + COMPorts(i), False, False, My.Resources.magnify)
                    WriteLog(Me.DIAG, "VysliDotazAdresa")
                    VysliDotazAdresa()
                    Return 1
                Else
                    WriteLog(Me.DIAG, "OpenConnection=0")
                    ' IndexCOMPort advances with each failed port, so after the loop it points at
                    ' the opened port, or past the end if none opened.
                    IndexCOMPort = IndexCOMPort + 1
                End If
            Next
            WriteLog(Me.DIAG, "CloseConnection2")
            CloseConnection()
            Return 0
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("FindTargetErr", "Chyba při hledání terče!", LANG_ID) + vbCrLf + vbCrLf + ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Tries each address from IndexIP onward in the same way as NajdiTerc, passing IPPort and
    ''' XYSize. It returns 1 at the first address that opens, without setting VYSLAT or sending a
    ''' query. Returns 0 otherwise, including when IPAdress is Nothing, since the resulting
    ''' exception is caught and reported.
    ''' </summary>
    Private Function NajdiIPTerc()
        Dim StrDotaz() As Char
        Dim i1 As Integer
        Dim otevreno As Integer

        Try

            For i1 = IndexIP To IPAdress.Length - 1
                StrDotaz = IPAdress(i1).ToArray
                ReDim Preserve StrDotaz(StrDotaz.Length)
                StrDotaz(StrDotaz.Length - 1) = Chr(0)

                CloseIPConnection()
                otevreno = OpenIPConnection(StrDotaz, IPPort, XYSize)
                If (otevreno = 1) Then
                    Dim TextZkousimPortDelegate As New TextZkousimPortCallback(AddressOf TextZkousimPort)
                    Invoke(TextZkousimPortDelegate, LNG.LoadString("TryingIPAddress", "Probíhá hledání terče na adrese:", LANG_ID) + " " + IPAdress(i1), False, False, My.Resources.magnify)
                    Return 1
                Else
                    ' IndexIP advances with each failed address, so it points at the opened
                    ' address when the loop exits early.
                    IndexIP = IndexIP + 1
                End If
            Next
            CloseIPConnection()
            Return 0
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("FindTargetErr", "Chyba při hledání terče!", LANG_ID) + vbCrLf + vbCrLf + ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return 0
    End Function
End Class
