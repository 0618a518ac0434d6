' Serves the current UTC time over TCP as one line in the NIST daytime layout, reads such a line
' from another server back into a DateTime, and can set the Windows clock. StartTimeServer starts
' a thread running DoListen, which binds the port and answers each accepted client with one line
' before closing it. EndTimeServer stops the listener first, so the blocked AcceptTcpClient fails
' and the loop ends, then waits for the thread through two shared flags: one asks the loop to
' stop, the other is set by the thread once it has left.
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text

Public Class Daytime

    ''' <summary>
    ''' Stop request, checked by the DoListen loop before and after each accept; it stays True while
    ''' no listener is running.
    ''' </summary>
    Private Shared UKONCIT_VLAKNO_LISTENER As Boolean
    ''' <summary>
    ''' Set by the listener thread when it leaves DoListen; UkonciVlaknoListener polls it to learn
    ''' that the thread has finished.
    ''' </summary>
    Private Shared VLAKNO_LISTENER_UKONCENO As Boolean
    Private Shared PortTimeServer As Integer
    Private Shared listener As TcpListener
    Private Shared listenerThread As Thread

    'zmeny systemoveho Windows casu
    Public Structure SYSTEMTIME
        ''' <summary>
        ''' Eight Int16 fields in Win32 SYSTEMTIME order, which the kernel32 calls read and fill by
        ''' reference, in UTC.
        ''' </summary>
        Public wYear As Int16
        Public wMonth As Int16
        Public wDayOfWeek As Int16
        Public wDay As Int16
        Public wHour As Int16
        Public wMinute As Int16
        Public wSecond As Int16
        Public wMilliseconds As Int16
    End Structure
    Private Declare Function SetSystemTime Lib "kernel32.dll" (ByRef stru As SYSTEMTIME) As Integer
    Private Declare Function GetSystemTime Lib "kernel32.dll" (ByRef stru As SYSTEMTIME) As Integer

    Public Shared Function StartTimeServer(port As Integer) As Boolean
        Try
            ' Both flags read as stopped until DoListen has bound the port and cleared them; a
            ' bind failure ends the thread but does not change the True returned here.
            UKONCIT_VLAKNO_LISTENER = True
            VLAKNO_LISTENER_UKONCENO = True
            PortTimeServer = port
            listenerThread = New Thread(New ThreadStart(AddressOf DoListen))
            listenerThread.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'reakcia na poziadavku
    Public Shared Sub DoListen()
        Try
            Dim wDay, wMonth, wHour, wMinute, wSecond, wMilliseconds As String
            Dim stru As SYSTEMTIME
            ' IPAddress.Any accepts connections on every local interface.
            listener = New TcpListener(IPAddress.Any, PortTimeServer)
            listener.Start()
            UKONCIT_VLAKNO_LISTENER = False
            VLAKNO_LISTENER_UKONCENO = False
            While Not UKONCIT_VLAKNO_LISTENER
                Dim c As TcpClient
                Try
                    c = listener.AcceptTcpClient
                    ' A client accepted after a stop request gets no reply.
                    If UKONCIT_VLAKNO_LISTENER Then Exit While
                    Dim s As NetworkStream = c.GetStream
                    GetSystemTime(stru)
                    Dim YY As String
                    ' Two-digit year, e.g. 2024 gives "24".
                    If stru.wYear > 2000 Then
                        YY = (stru.wYear - 2000).ToString("D2")
                    ElseIf stru.wYear > 1900 Then
                        YY = (stru.wYear - 1900).ToString("D2")
                    Else
                        YY = ""
                    End If
                    wMonth = stru.wMonth.ToString("D2")
                    wDay = stru.wDay.ToString("D2")
                    wHour = stru.wHour.ToString("D2")
                    wMinute = stru.wMinute.ToString("D2")
                    wSecond = stru.wSecond.ToString("D2")
                    ' Right-aligned in three columns, e.g. 7 gives "  7", so the columns after it
                    ' stay fixed.
                    wMilliseconds = String.Format("{0,3}", (stru.wMilliseconds.ToString("D")))
                    ' With a five-digit day count, each field sits at a fixed offset: day count
                    ' 1-5, year 7-8, month 10-11, day 13-14, hour 16-17, minute 19-20, second
                    ' 22-23, milliseconds 32-34 and the label at 38. GetNISTTime parses the same
                    ' offsets.
                    Dim NISTcas As Byte() = Encoding.ASCII.GetBytes(" " & JulianDate() & " " & YY & "-" & wMonth & "-" & wDay & " " & wHour & ":" & wMinute & ":" & wSecond & " 50 0 0 " & wMilliseconds & ".0 UTC(NIST) * ")
                    s.Write(NISTcas, 0, NISTcas.Length)
                    c.Close()
                    c = Nothing
                Catch e As Exception
                    ' A client that fails, e.g. one gone before its reply, is dropped and the
                    ' server goes on; a failed accept (the listener stopped) ends the loop.
                    If IsNothing(c) Then
                        UKONCIT_VLAKNO_LISTENER = True
                    Else
                        c.Close()
                        c = Nothing
                    End If
                End Try
            End While
            VLAKNO_LISTENER_UKONCENO = True
        Catch e1 As Exception
            VLAKNO_LISTENER_UKONCENO = True
        End Try
    End Sub

    'ukonci vlakno listenera
    Private Shared Sub UkonciVlaknoListener()
        Try
            ' Returns at once while the stop flag is set, as it is before DoListen has bound the
            ' port or after a failed accept has ended the loop.
            If UKONCIT_VLAKNO_LISTENER Then Exit Sub
            If IsNothing(listenerThread) Then
                VLAKNO_LISTENER_UKONCENO = True
                Exit Sub
            End If
            UKONCIT_VLAKNO_LISTENER = True
            Dim c As Long = Now().Ticks
            While VLAKNO_LISTENER_UKONCENO = False
                ' Busy-waits up to 10,000,000 ticks of 100 ns, which is one second, for the thread
                ' to report that it has left, then aborts it.
                If (c + 10 * 1000000) < Now().Ticks Then
                    listenerThread.Abort()
                    Exit While
                End If
            End While
            listenerThread = Nothing
            VLAKNO_LISTENER_UKONCENO = True
        Catch e As Exception
            VLAKNO_LISTENER_UKONCENO = True
        End Try
    End Sub

    'ukoncenie timeservera
    Public Shared Function EndTimeServer() As Boolean
        Try
            If Not IsNothing(listener) Then
                ' Stopping the listener first unblocks AcceptTcpClient in DoListen, so the wait in
                ' UkonciVlaknoListener can see the thread finish.
                listener.Stop()
                listener = Nothing
            End If
            UkonciVlaknoListener()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'pre prepocet DateTime hodnoty
    Private Shared Function JulianDate() As Long
        ' Day count of the UTC date from 17 Nov 1858, e.g. 1 Jan 2000 gives 51544.
        Dim date0 As New Date(1858, 11, 17)
        Dim dat As Date = Date.UtcNow
        Dim days As Long = DateDiff(DateInterval.Day, date0, dat, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        Return days
    End Function

    '***********************************************************************************
    ' pre zistenie casu
    '***********************************************************************************

    Public Shared Function GetTime(ByVal ip As String, ByVal port As Integer) As DateTime
        Return GetNISTTime(ip, port)
    End Function

    Private Shared Function GetNISTTime(ByVal ip As String, ByVal port As Integer) As DateTime
        Dim tcpC As New TcpClient
        ' Connects asynchronously so that the wait below can limit the connect to two seconds.
        Dim asyncRes As IAsyncResult = tcpC.BeginConnect(ip, port, Nothing, Nothing)
        Dim waitHandle As WaitHandle = asyncRes.AsyncWaitHandle
        Dim rdr As StreamReader
        Dim cas As String

        Try
            If Not asyncRes.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(2), False) Then
                Throw New TimeoutException
            End If

            rdr = New StreamReader(tcpC.GetStream)
            ' Reads until the server closes the connection, as a daytime server does after sending
            ' its line.
            cas = rdr.ReadToEnd
            tcpC.EndConnect(asyncRes)
            rdr.Close()
            rdr = Nothing

        Catch ex As Exception
            tcpC.Close()
            tcpC = Nothing

            ' Nothing for a DateTime yields DateTime.MinValue, which is what callers get on any
            ' failure; the Finally block still runs.
            Return Nothing

        Finally
            waitHandle.Close()
            tcpC = Nothing
        End Try

        If cas.Length = 0 Then
            Return Nothing
        End If

        ' A reply that is too short or not in this layout is a failure too.
        Try
            ' The label must sit at index 38, where this class's own server puts it.
            If Not cas.Substring(38, 9) = "UTC(NIST)" Then Return Nothing

            Dim datum As Integer = Int32.Parse(cas.Substring(1, 5))
            Dim rok As Integer = Int32.Parse(cas.Substring(7, 2))
            Dim mesiac As Integer = Int32.Parse(cas.Substring(10, 2))
            Dim den As Integer = Int32.Parse(cas.Substring(13, 2))
            Dim hod As Integer = Int32.Parse(cas.Substring(16, 2))
            Dim min As Integer = Int32.Parse(cas.Substring(19, 2))
            Dim sek As Integer = Int32.Parse(cas.Substring(22, 2))
            ' Int32.Parse accepts the leading spaces of a right-aligned field such as "  7".
            Dim ms As Integer = Int32.Parse(cas.Substring(32, 3))

            If datum < 15020 Then Return Nothing

            ' The century comes from the day count, where 51544 is 1 Jan 2000. A count above it
            ' adds 2000, so count 60000 with year 23 gives 2023; otherwise 1900 is added.
            If datum > 51544 Then rok += 2000 Else rok += 1900

            ' The result holds UTC clock values with Kind Unspecified.
            Return New DateTime(rok, mesiac, den, hod, min, sek, ms)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '******************************************************************
    ' nastaveni casu Windows
    'nastavuje cas systemu
    '******************************************************************
    Public Shared Function SetWindowsClock(dt As DateTime) As Integer
        ' Fields are narrowed to Int16, and SetSystemTime takes them as UTC, so dt must already be
        ' UTC, e.g. a value from GetTime. The result is the Win32 BOOL, which is zero on failure.
        Dim B As SYSTEMTIME
        B.wYear = dt.Year
        B.wMonth = dt.Month
        B.wDay = dt.Day
        B.wDayOfWeek = dt.DayOfWeek
        B.wHour = dt.Hour
        B.wMinute = dt.Minute
        B.wSecond = dt.Second
        B.wMilliseconds = dt.Millisecond
        Return SetSystemTime(B)
    End Function

End Class
