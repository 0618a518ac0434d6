' Records each shot on the target form. PridejZasah scores the shot and checks whether it counts
' as a hit, and if needed moves it with PosunoutSouradnice so that the score agrees with the hit
' threshold from BodyZasah. It then appends the shot to the display buffer ZASAHY and to the
' storage buffer ZASAHYDB, times it against StartCas and adds a row to the hits grid. In
' competition mode (MODE = 1) the first shot of a round starts the round timer thread, and the
' fifth hit stops it. The LED helpers mark each hit green on five lamps and flash them on misses
' and at the end. Double2Time formats all times, which are counted in hundredths of a second.
Imports System.Threading
Imports System.Globalization

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the BODY value at the first index whose HIT flag is set, or -1 when no flag is set
    ''' or the lookup throws.
    ''' </summary>
    Private Function BodyZasah() As Single
        Try
            BodyZasah = -1
            For i As Integer = 0 To HIT.Length - 1
                If HIT(i) Then
                    BodyZasah = BODY(i)
                    Exit For
                End If
            Next
        Catch excpt As Exception
            BodyZasah = -1
        End Try
    End Function

    ''' <summary>
    ''' Moves the shot one pixel at a time until its score reaches cilBody, or, stepping outward,
    ''' drops below it. A positive posun steps x toward the centre, then y toward the centre; any
    ''' other value steps outward. The quadrant is worked out again on each call. x_orig and y_orig
    ''' are ByRef, so the caller gets the moved coordinates back.
    ''' </summary>
    Private Function PosunoutSouradnice(ByRef x_orig As Integer, ByRef y_orig As Integer, ByRef cilBody As Double, ByVal posun As Integer) As Double
        ' Each call takes one x step and, only if the score still fails the test, one y step, then
        ' recurses. The result is the score at the first point that passes.
        Dim body1 As Double
        Dim qadrant As Integer
        Dim y_posun As Integer

        ' The four conditions cover every point, so exactly one quadrant is set. Screen y grows
        ' downward, so quadrant 1 is upper right and the numbering runs clockwise.
        If x_orig >= STRED_TERC_X And y_orig < STRED_TERC_Y Then qadrant = 1
        If x_orig >= STRED_TERC_X And y_orig >= STRED_TERC_Y Then qadrant = 2
        If x_orig < STRED_TERC_X And y_orig >= STRED_TERC_Y Then qadrant = 3
        If x_orig < STRED_TERC_X And y_orig < STRED_TERC_Y Then qadrant = 4

        ' Example with centre (100,100), shot (110,90) and posun +1: this is quadrant 1, so x
        ' becomes 109 and is scored. If still short of cilBody, y becomes 91 and is scored, and
        ' the recursion continues from (109,91).
        If posun > 0 Then
            Select Case qadrant
                Case 1
                    x_orig = x_orig - 1
                    y_posun = 1
                Case 2
                    x_orig = x_orig - 1
                    y_posun = -1
                Case 3
                    x_orig = x_orig + 1
                    y_posun = -1
                Case 4
                    x_orig = x_orig + 1
                    y_posun = 1
            End Select

            body1 = SpocitejBod(x_orig, y_orig)

            If body1 < cilBody Then
                y_orig = y_orig + y_posun
                body1 = SpocitejBod(x_orig, y_orig)
                If body1 < cilBody Then
                    Return PosunoutSouradnice(x_orig, y_orig, cilBody, posun)
                Else
                    Return body1
                End If
            Else
                Return body1
            End If

        Else
            Select Case qadrant
                Case 1
                    x_orig = x_orig + 1
                    y_posun = -1
                Case 2
                    x_orig = x_orig + 1
                    y_posun = 1
                Case 3
                    x_orig = x_orig - 1
                    y_posun = 1
                Case 4
                    x_orig = x_orig - 1
                    y_posun = -1
            End Select

            body1 = SpocitejBod(x_orig, y_orig)

            If body1 >= cilBody Then
                y_orig = y_orig + y_posun
                body1 = SpocitejBod(x_orig, y_orig)
                If body1 >= cilBody Then
                    Return PosunoutSouradnice(x_orig, y_orig, cilBody, posun)
                Else
                    Return body1
                End If
            Else
                Return body1
            End If

        End If
    End Function

    Private Sub PridejZasah(ByVal x_orig As Integer, ByVal y_orig As Integer, ByVal gunno As Integer, ByVal hit_nohit As Integer)
        Dim pocetBodu As Double
        Dim casZasahu As Long
        Dim tmpCas As Long
        Dim Timet As Date
        Dim row_num As Integer
        Dim db_row_num As Integer
        Dim x2, y2 As Double
        Dim bod_zasahu As Single
        Dim item As System.Windows.Forms.DataGridViewCell
        Dim tr_row As System.Windows.Forms.DataGridViewRow
        Dim zasazeno As Boolean
        Dim iccCell As TextAndImageCell
        Dim message As String

        Try
            ' The save thread is started once and reused while its field stays set.
            If MODE = 1 And (UkladatMDBData = 1 Or UkladatTXTData = 1) Then
                If IsNothing(lUlozThread) Then
                    lUlozThread = New Threading.Thread(AddressOf thThreadUkladat)
                    lUlozThread.Start()
                End If
            End If


            Timet = Now

            ' In competition mode with no round timer running, AktivacePrvnim decides the outcome.
            ' When it is 1, this shot opens a new round, so earlier hits and the table are
            ' cleared. When it is 0, the shot is ignored.
            If MODE = 1 And IsNothing(lTimerZavodni) And AktivacePrvnim = 1 Then
                VynulujZasahy()
                VynulujTabulku()
                Hits = 0
                lblHits.Text = "0/0"
                lblHits.Refresh()
            End If

            If MODE = 1 And IsNothing(lTimerZavodni) And AktivacePrvnim = 0 Then
                Return
            End If

            ' Both buffers grow by one slot per shot. row_num is this shot's index, which later
            ' serves as its line number, its LED index and the selected hit.
            If IsNothing(ZASAHY) Then
                ReDim ZASAHY(0)
                row_num = 0
            Else
                ReDim Preserve ZASAHY(ZASAHY.Length)
                row_num = ZASAHY.Length - 1
            End If

            ' LockZASAHDB stays raised while this method edits ZASAHYDB, and every exit path in
            ' the shown code lowers it again.
            LockZASAHDB = LockZASAHDB + 1
            If IsNothing(ZASAHYDB) Then
                ReDim ZASAHYDB(0)
                db_row_num = 0
            Else
                ReDim Preserve ZASAHYDB(ZASAHYDB.Length)
                db_row_num = ZASAHYDB.Length - 1
            End If

            ZASAHY(row_num) = New S_Zasah
            ZASAHYDB(db_row_num) = New S_ZasahDB
            ZASAHYDB(db_row_num).shooting = "1"

            pocetBodu = SpocitejBod(x_orig, y_orig)

            ' When the target itself reports hit or miss, bit 7 of hit_nohit decides. ExamineBit
            ' numbers bits from 1, so this tests mask 64. For example, 200 (128+64+8) counts as a
            ' hit. Otherwise the position decides through JeHit.
            If hit_nohit > -1 And ZasahNezasahZTerce = 1 Then
                zasazeno = ExamineBit(hit_nohit, 7)
            Else
                zasazeno = JeHit(x_orig, y_orig)
            End If

            bod_zasahu = BodyZasah()

            ' Keeps the score consistent with the hit flag. A hit scored below the threshold is
            ' moved inward until it reaches it, and a miss scored at or above it is moved outward
            ' until it falls below. x_orig and y_orig are this method's own copies, so the moved
            ' coordinates are what gets stored and shown.
            If bod_zasahu > -1 Then
                If zasazeno Then
                    'zasah puvodne neni hitem
                    If pocetBodu < bod_zasahu Then
                        pocetBodu = PosunoutSouradnice(x_orig, y_orig, bod_zasahu, +1)
                    End If
                Else
                    If pocetBodu >= bod_zasahu Then
                        pocetBodu = PosunoutSouradnice(x_orig, y_orig, bod_zasahu, -1)
                    End If
                End If
            End If

            ' Converts to coordinates relative to the target's top-left corner. With centre 300,
            ' ROZMER_TERCE 400 and PRESNOST 1, x2 = x_orig - 100.
            x2 = x_orig - (STRED_TERC_X - ROZMER_TERCE / PRESNOST / 2)
            y2 = y_orig - (STRED_TERC_Y - ROZMER_TERCE / PRESNOST / 2)

            ZASAHY(row_num).x = CInt(x2)
            ZASAHY(row_num).y = CInt(y2)
            ZASAHY(row_num).points = CSng(pocetBodu)
            ' The en-US culture keeps a decimal point in stored scores on any system locale.
            ZASAHYDB(db_row_num).points = pocetBodu.ToString(New Globalization.CultureInfo("en-US"))

            ZASAHYDB(db_row_num).linenum = (row_num + 1).ToString

            If KALIBRACE = False Then
                ' Ticks are 100 ns, so dividing by 100000 gives hundredths of a second. In
                ' competition mode the time is capped at the selected limit (CAS1 or CAS2) times
                ' 100.
                casZasahu = CInt((Timet.Ticks - (StartCas.Ticks)) / 100000)
                If MODE = 1 Then
                    If CAS = 0 Then
                        tmpCas = CAS1 * 100
                    Else
                        tmpCas = CAS2 * 100
                    End If
                    If casZasahu > tmpCas Then
                        casZasahu = tmpCas
                    End If
                End If

                ' A shot that comes too soon after the previous one is dropped. Both buffers
                ' shrink back to their old length, and when row_num is 0 they become empty arrays.
                If CasPoslednihoZasahu > -1 Then
                    If CasMeziZasahy(casZasahu) < MinCasMeziZasahy Then
                        ReDim Preserve ZASAHY(row_num - 1)
                        ReDim Preserve ZASAHYDB(db_row_num - 1)
                        LockZASAHDB = LockZASAHDB - 1
                        Return
                    End If

                End If

                ' The first shot of a round restarts the clock, so its time is 0 and later times
                ' count from it. In calibration mode this block is skipped and the time stays 0.
                If (row_num = 0) And (AktivacePrvnim = 1) Then
                    casZasahu = 0
                    StartCas = Timet
                    Round = Round + 1
                    lblKolo.Text = Round.ToString()
                    If MODE = 1 Then
                        lTimerZavodni = New Threading.Thread(AddressOf thTimerZavodni)
                        lTimerZavodni.Start()
                    End If
                End If
            End If

            ZASAHYDB(db_row_num).round = Round.ToString
            ZASAHYDB(db_row_num).hittime = casZasahu.ToString
            ZASAHY(row_num).cas = casZasahu
            CasPoslednihoZasahu = ZASAHY(row_num).cas

            ZASAHYDB(db_row_num).acttime = Now

            WriteLog(DIAG, "Pridan cas zasahu")
            If row_num > 0 Then
                ' The split is the gap to the previous shot in hundredths. For the first shot it
                ' is stored as "null" and shown as "-".
                ZASAHYDB(db_row_num).difftime = CStr(casZasahu - ZASAHY(row_num - 1).cas)

            Else
                ZASAHYDB(db_row_num).difftime = "null"
            End If

            ' Gun number 255 means no gun. It is stored as "0" and shown as "-".
            If gunno = 255 Then
                ZASAHYDB(db_row_num).gun = "0"
            Else
                ZASAHYDB(db_row_num).gun = gunno.ToString
            End If

            If zasazeno Then
                ZASAHYDB(db_row_num).hit = "1"
                Hits = Hits + 1
            Else
                ZASAHYDB(db_row_num).hit = "0"
            End If
            lblHits.Text = Hits.ToString & "/" & (row_num + 1).ToString
            lblHits.Refresh()
            ZASAHYDB(db_row_num).hits = Hits.ToString

            ZASAHYDB(db_row_num).x = x_orig.ToString
            ZASAHYDB(db_row_num).y = y_orig.ToString
            ZASAHYDB(db_row_num).target = AdresaTerce.ToString
            ZASAHYDB(db_row_num).shoot_place = SHOOT_PLACE.ToString

            ' From the fifth hit on, the latest record is marked as not shooting, the round timer
            ' thread is aborted and this shot's time is shown as the total.
            If Hits >= 5 Then
                ZASAHYDB(ZASAHYDB.Length - 1).shooting = "0"

                If Not IsNothing(lTimerZavodni) Then
                    lTimerZavodni.Abort()
                    lTimerZavodni = Nothing
                End If
                lblCelkCas.Text = Double2Time(casZasahu)
                lblCelkCas.Refresh()
            End If

            ' In free mode (MODE = 0) nothing is kept for storage, so the whole ZASAHYDB buffer is
            ' dropped. The buffer is also dropped when neither saving nor asking to save is
            ' enabled.
            If MODE = 0 Then
                If Not IsNothing(ZASAHYDB) Then
                    If Not IsNothing(ZASAHYDB(db_row_num)) Then
                        ZASAHYDB(db_row_num) = Nothing
                    End If
                    ZASAHYDB = Nothing
                End If
            Else
                ZASAHYDB(db_row_num).ulozen_do_db = 1
            End If


            If UkladatMDBData = 0 And UkladatTXTData = 0 And ZeptatNaUlozeni = 0 Then
                If Not IsNothing(ZASAHYDB) Then
                    If Not IsNothing(ZASAHYDB(db_row_num)) Then
                        ZASAHYDB(db_row_num) = Nothing
                    End If
                    ZASAHYDB = Nothing
                End If
            End If
            LockZASAHDB = LockZASAHDB - 1

            ' Grid columns: line number, hit/miss cell with an LED image and localized text,
            ' score, split, total time, gun, and x and y when coordinate display is on.
            tr_row = New DataGridViewRow
            item = New DataGridViewTextBoxCell()

            item.Value = (row_num + 1).ToString()
            tr_row.Cells.Add(item)
            If zasazeno Then
                iccCell = New TextAndImageCell()
                iccCell.Image = Me.LedGreen.Image
                iccCell.Value = Me.LNG.LoadString("txtHit", "Zásah", Me.LANG_ID)
                tr_row.Cells.Add(iccCell)
            Else
                iccCell = New TextAndImageCell()
                iccCell.Image = Me.LedRed.Image
                iccCell.Value = Me.LNG.LoadString("txtNoHit", "Nezásah", Me.LANG_ID)
                tr_row.Cells.Add(iccCell)
            End If

            item = New DataGridViewTextBoxCell()
            ' The score is truncated, not rounded, to one decimal. For example, 9.87 becomes 98.7,
            ' then 98, then 9.8, shown as "9.8".
            item.Value = (Math.Truncate(pocetBodu * 10) / 10).ToString("0.0")
            tr_row.Cells.Add(item)

            item = New DataGridViewTextBoxCell()
            If row_num > 0 Then
                item.Value = Double2Time(casZasahu - ZASAHY(row_num - 1).cas)
            Else
                item.Value = "-"
            End If
            tr_row.Cells.Add(item)

            item = New DataGridViewTextBoxCell()
            item.Value = Double2Time(casZasahu)
            tr_row.Cells.Add(item)

            item = New DataGridViewTextBoxCell()
            If gunno = 255 Then
                item.Value = "-"
            Else
                item.Value = gunno.ToString()
            End If
            tr_row.Cells.Add(item)

            If Zobrazit_Soradnice_zasahu > 0 Then
                item = New DataGridViewTextBoxCell()
                item.Value = x_orig.ToString()
                tr_row.Cells.Add(item)

                item = New DataGridViewTextBoxCell()
                item.Value = y_orig.ToString()
                tr_row.Cells.Add(item)

            End If

            TabZasahy.Rows.Add(tr_row)
            lblPoint.Text = (Math.Truncate(pocetBodu * 10) / 10).ToString("0.0")
            lblPoint.Refresh()
            ' Selects and scrolls to the new row so the latest shot is always visible.
            TabZasahy.Rows(TabZasahy.Rows.Count - 1).Selected = True
            TabZasahy.FirstDisplayedScrollingRowIndex = TabZasahy.Rows.Count - 1

            WriteLog(DIAG, "Prehraj povel")
            ' PREHRAJ and VYBRANY_ZASAH mark this shot for the target picture, which is redrawn
            ' next.
            PREHRAJ = True
            VYBRANY_ZASAH = row_num

            pbTarget.Refresh()

            If MODE = 1 Then
                RozsvitLed(row_num, zasazeno)
            End If
        Catch excpt As Exception
            ' Any exception ends the method and only its message is kept, so a failure mid-way
            ' leaves the buffers and the grid as far as they got.
            message = excpt.Message.ToString()

        End Try

    End Sub


    ''' <summary>
    ''' Sets the Text of any control through late binding, but only while the round timer thread
    ''' exists.
    ''' </summary>
    Private Sub SetTextObj(ByVal obj As Object, ByVal text As String)
        If Not IsNothing(lTimerZavodni) Then
            obj.Text = text

        End If


    End Sub


    ''' <summary>
    ''' Appends a placeholder record for a round with no recorded shot. It is marked as not
    ''' shooting, its time is the full limit in hundredths, most other fields are "null", and it is
    ''' flagged for storage. The log is flushed afterwards.
    ''' </summary>
    Private Sub PridejPrazdnyZasah()
        Dim db_row_num As Long

        LockZASAHDB = LockZASAHDB + 1
        If IsNothing(ZASAHYDB) Then
            ReDim ZASAHYDB(0)
            db_row_num = 0
        Else
            ReDim Preserve ZASAHYDB(ZASAHYDB.Length)
            db_row_num = ZASAHYDB.Length - 1
        End If

        ZASAHYDB(db_row_num) = New S_ZasahDB
        ZASAHYDB(db_row_num).shooting = "0"
        ZASAHYDB(db_row_num).points = "null"

        If CAS = 0 Then
            ZASAHYDB(db_row_num).hittime = (CAS1 * 100).ToString
        Else
            ZASAHYDB(db_row_num).hittime = (CAS2 * 100).ToString
        End If

        ZASAHYDB(db_row_num).acttime = Now

        ZASAHYDB(db_row_num).target = AdresaTerce.ToString
        ZASAHYDB(db_row_num).shoot_place = SHOOT_PLACE.ToString
        ZASAHYDB(db_row_num).round = Round.ToString
        ZASAHYDB(db_row_num).linenum = "null"

        ZASAHYDB(db_row_num).difftime = "null"
        ZASAHYDB(db_row_num).gun = "null"
        ZASAHYDB(db_row_num).hit = "null"
        ZASAHYDB(db_row_num).hits = "null"
        ZASAHYDB(db_row_num).x = "null"
        ZASAHYDB(db_row_num).y = "null"

        ZASAHYDB(db_row_num).ulozen_do_db = 1
        LockZASAHDB = LockZASAHDB - 1

        WriteLog(DIAG, "Prazdny zasah")
        FlushLog(DIAG, "atarget".ToCharArray())
    End Sub

    ''' <summary>
    ''' Bits are numbered from 1, so bit n tests mask 2^(n-1). For example, bit 5 of 31 tests 16 and
    ''' is set.
    ''' </summary>
    Public Function ExamineBit(ByVal MyByte As Object, ByVal MyBit As Object) As Boolean
        Dim CompValue As Short
        CompValue = CShort(2 ^ (MyBit - 1))
        ExamineBit = ((MyByte And CompValue) > 0)
    End Function

    ''' <summary>
    ''' A Tag of 0 marks a red LED and 1 a green one. The search goes in order from Led1 to Led5 and
    ''' returns Nothing once all five are green.
    ''' </summary>
    Private Function NajdiCervenouLed() As Object
        If Led1.Tag = 0 Then
            NajdiCervenouLed = Led1
        ElseIf Led2.Tag = 0 Then
            NajdiCervenouLed = Led2
        ElseIf Led3.Tag = 0 Then
            NajdiCervenouLed = Led3
        ElseIf Led4.Tag = 0 Then
            NajdiCervenouLed = Led4
        ElseIf Led5.Tag = 0 Then
            NajdiCervenouLed = Led5
        Else
            NajdiCervenouLed = Nothing
        End If
    End Function

    ''' <summary>
    ''' The first shot of a round resets all five LEDs to red and turns Led1 green if it hit. A
    ''' later hit turns the next red LED green, and lighting the last one starts the end flashing. A
    ''' miss flashes all five, and a hit with no red LED left changes nothing.
    ''' </summary>
    Private Sub RozsvitLed(ByVal zasah As Integer, ByVal zasazeno As Boolean)
        Dim cervenaLed As Object

        If zasah = 0 Then
            If zasazeno Then
                Led1.Image = LedZelena.Image
                Led1.Tag = 1
                Led2.Image = LedCervena.Image
                Led2.Tag = 0
                Led3.Image = LedCervena.Image
                Led3.Tag = 0
                Led4.Image = LedCervena.Image
                Led4.Tag = 0
                Led5.Image = LedCervena.Image
                Led5.Tag = 0
            Else
                Led1.Image = LedCervena.Image
                Led1.Tag = 0
                Led2.Image = LedCervena.Image
                Led2.Tag = 0
                Led3.Image = LedCervena.Image
                Led3.Tag = 0
                Led4.Image = LedCervena.Image
                Led4.Tag = 0
                Led5.Image = LedCervena.Image
                Led5.Tag = 0


            End If
        Else
            If zasazeno Then
                cervenaLed = NajdiCervenouLed()
                If Not cervenaLed Is Nothing Then
                    cervenaLed.Tag = 1
                    cervenaLed.Image = LedZelena.Image

                    cervenaLed = NajdiCervenouLed()
                    If cervenaLed Is Nothing Then
                        TimerBlikejKonec.Tag = 0
                        ' 31 is binary 11111, which selects all five LEDs.
                        PrebliknoutLedky(500, 31)
                        TimerBlikejKonec.Interval = 1000
                        TimerBlikejKonec.Enabled = True
                    End If
                End If
            Else
                PrebliknoutLedky(500, 31)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tag counts ticks. Ticks 1 to 4 flash again and re-arm the timer, and tick 5 resets the LEDs.
    ''' Together with the first flash, that gives five flashes about a second apart.
    ''' </summary>
    Private Sub TimerBlikejKonec_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBlikejKonec.Tick
        TimerBlikejKonec.Enabled = False
        TimerBlikejKonec.Tag = TimerBlikejKonec.Tag + 1
        If TimerBlikejKonec.Tag <= 4 Then
            PrebliknoutLedky(500, 31)
            TimerBlikejKonec.Enabled = True
        Else
            VynulujLedky()
        End If
    End Sub

    ''' <summary>
    ''' Starts the same five-flash end sequence that RozsvitLed starts after the last green LED.
    ''' </summary>
    Private Sub BlikejKonecLedky()
        TimerBlikejKonec.Tag = 0
        PrebliknoutLedky(500, 31)
        TimerBlikejKonec.Interval = 1000
        TimerBlikejKonec.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns the LEDs selected by kolik_blika white, with bit 1 for Led1 through bit 5 for Led5. A
    ''' call made while TimerPreblikni is still running is ignored.
    ''' </summary>
    Private Sub PrebliknoutLedky(ByVal interval As Integer, ByVal kolik_blika As Integer)

        If TimerPreblikni.Enabled = False Then
            TimerPreblikni.Interval = interval
            TimerPreblikni.Enabled = True

            If ExamineBit(kolik_blika, 1) Then Led1.Image = LedBila.Image
            If ExamineBit(kolik_blika, 2) Then Led2.Image = LedBila.Image
            If ExamineBit(kolik_blika, 3) Then Led3.Image = LedBila.Image
            If ExamineBit(kolik_blika, 4) Then Led4.Image = LedBila.Image
            If ExamineBit(kolik_blika, 5) Then Led5.Image = LedBila.Image

            LEDPanel.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Formats hundredths of a second as mm:ss.cc, or hh:mm:ss.cc when hours are above zero.
    ''' </summary>
    Public Function Double2Time(ByVal dblCas As Double) As String
        Dim hodiny As Integer
        Dim minuty As Integer
        Dim sekundy As Integer
        Dim setiny As Integer
        Dim ostatek As Double

        ' CInt rounds to the nearest whole number, so a quotient can round up and leave a negative
        ' remainder. Each such step takes one unit back. For example, with 5999: minutes =
        ' CInt(0.9998) = 1, the remainder is -1, so minutes becomes 0. Seconds = CInt(59.99) = 60,
        ' then back to 59, leaving 99 hundredths, which gives "00:59.99".
        hodiny = CInt(dblCas / (3600 * 100))
        ostatek = dblCas - hodiny * 3600 * 100

        If ostatek < 0 Then
            hodiny = hodiny - 1
            dblCas = dblCas - (hodiny * 3600 * 100)
        Else
            dblCas = ostatek
        End If

        minuty = CInt(dblCas / (60 * 100))
        ostatek = dblCas - (minuty * 60 * 100)

        If ostatek < 0 Then
            minuty = minuty - 1
            dblCas = dblCas - (minuty * 60 * 100)
        Else
            dblCas = ostatek
        End If

        sekundy = CInt(dblCas / 100)
        ostatek = dblCas - sekundy * 100

        If ostatek < 0 Then
            sekundy = sekundy - 1
            dblCas = dblCas - (sekundy * 100)
        Else
            dblCas = ostatek
        End If

        ' Any fractional hundredths left are rounded to the nearest whole one.
        setiny = CInt(dblCas)

        If hodiny > 0 Then
            Double2Time = Format(hodiny, "00") & ":" & Format(minuty, "00") & ":" & Format(sekundy, "00") & "." & Format(setiny, "00")
        Else
            Double2Time = Format(minuty, "00") & ":" & Format(sekundy, "00") & "." & Format(setiny, "00")
        End If
    End Function

End Class
