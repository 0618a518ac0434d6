' Draws the target face and the recorded hits onto the square picture box pbTarget, lays out the
' rest of the form around that square, and reapplies settings when the options dialog is
' confirmed. Every size scales from DELKA1, the side of the square that ResizeForm sets, times a
' ring or hit size divided by ROZMER_TERCE, so drawings follow the window only after ResizeForm
' has updated DELKA1. pbTarget_Paint calls Kresli_Zasahy, which converts hit coordinates to
' pixels, optionally mirrors them and draws the selected hit last in red; it then outlines one
' ring chosen from HIT. Settings are kept through ReadFromIni and WriteToIni, and the options
' handler shuts down the target connection and searches for the target again over TCP or serial.
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.IO.MemoryMappedFiles

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints the target from scratch: a white square, rings 0 to 5 outlined in black, ring 6
    ''' filled black, rings 7 to 10 outlined in white inside that disc, then score numbers on all
    ''' four sides. Each diameter is DELKA1 * KRUHY(m) / ROZMER_TERCE because PRESNOST cancels out;
    ''' with DELKA1 = 500, ROZMER_TERCE = 1000 and KRUHY(m) = 600 the ring is 300 px wide at offset
    ''' (500 - 300) / 2 = 100, so every ring is centred. KRUHY must have at least 11 entries.
    ''' </summary>
    Private Sub Kresli_Terc(ByVal e As PaintEventArgs)
        Dim RectVel, PrumerKruhu, CislaAVelikost, XX1, YY1, sirka As Integer
        Dim CernyStet As New Pen(Color.Black, 1)
        Dim CernaBarva As New SolidBrush(Color.Black)
        Dim BilaBarva As New SolidBrush(Color.White)
        Dim FontCisla As Font
        Dim g As Graphics

        g = e.Graphics

        g.FillRectangle(BilaBarva, 0, 0, DELKA1, DELKA1)
        g.DrawRectangle(CernyStet, 0, 0, DELKA1, DELKA1) 'Hranice obrazku

        For m = 0 To 5
            RectVel = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            ' A negative ring size would give a negative ellipse size, so it is clamped to 0.
            If RectVel < 0 Then RectVel = 0
            XX1 = CInt((DELKA1 - RectVel) / 2)
            YY1 = CInt((DELKA1 - RectVel) / 2)
            g.DrawEllipse(CernyStet, XX1, YY1, RectVel, RectVel)
        Next

        RectVel = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(6) / PRESNOST)))
        If RectVel < 0 Then RectVel = 0
        XX1 = CInt((DELKA1 - RectVel) / 2)
        YY1 = CInt((DELKA1 - RectVel) / 2)
        g.DrawEllipse(CernyStet, XX1, YY1, RectVel, RectVel)
        ' Filling with the same rectangle as the outline makes ring 6 the black disc that the
        ' inner rings and white numbers are drawn on.
        g.FillEllipse(CernaBarva, XX1, YY1, RectVel, RectVel)

        ' The inner rings lie on the black disc, so they are outlined in white to stay visible.
        CernyStet.Color = Color.White
        For m = 7 To 10
            RectVel = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If RectVel < 0 Then RectVel = 0
            XX1 = CInt((DELKA1 - RectVel) / 2)
            YY1 = CInt((DELKA1 - RectVel) / 2)
            g.DrawEllipse(CernyStet, XX1, YY1, RectVel, RectVel)
        Next
        CernyStet.Color = Color.Black

        CislaAVelikost = 3

        ' Font size is DELKA1 * 3 * PRESNOST / ROZMER_TERCE, and here PRESNOST does not cancel;
        ' with DELKA1 = 500, ROZMER_TERCE = 1000 and PRESNOST = 1 it is 1.5, which CInt rounds to
        ' 2.
        RectVel = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost))
        ' A Font cannot be created with a size of 0 or less, so a very small target still gets
        ' size 1.
        If RectVel <= 0 Then RectVel = 1
        FontCisla = New Font("Arial", RectVel)

        'kruhy
        For m = 0 To 5
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            ' The label box is the font size plus 4 px tall and is centred on the horizontal
            ' midline through YY1 - width / 2.
            Dim width As Integer = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) + 4)
            XX1 = CInt((DELKA1 - PrumerKruhu) / 2)
            Dim YY1sirka As Integer = CInt((DELKA1 - DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST))) / 2)
            YY1 = CInt(DELKA1 / 2)
            ' The box runs from ring m's left edge to ring m+1's left edge, the band labelled m+1;
            ' with DELKA1 = 500 and diameters 300 and 250 it spans x = 100 to 125, so sirka = 25.
            sirka = YY1sirka - XX1
            Dim rect As New RectangleF(XX1, YY1 - width / 2, sirka, width)

            Dim format As New StringFormat

            format.Alignment = StringAlignment.Center

            g.DrawString((m + 1).ToString, FontCisla, CernaBarva, rect, format)
            format.Dispose()
        Next
        For m = 6 To 1 Step -1
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            Dim width As Integer = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) + 4)
            ' On the right side the box starts at ring m's right edge, for example 100 + 300 =
            ' 400.
            XX1 = CInt((DELKA1 - PrumerKruhu) / 2 + PrumerKruhu)
            Dim YY1sirka As Integer = CInt((DELKA1 - DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST))) / 2 + PrumerKruhu)
            YY1 = CInt(DELKA1 / 2)
            ' This works out to (diameter of m - diameter of m+1) / 2, for example 425 - 400 = 25,
            ' and the label is m rather than m+1.
            sirka = YY1sirka - XX1
            Dim rect As New RectangleF(XX1, YY1 - width / 2, sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center
            g.DrawString(m.ToString, FontCisla, CernaBarva, rect, format)
            format.Dispose()
        Next

        ' Top labels: the box is centred on the vertical midline and starts at ring m's top edge,
        ' moved down by half the font size value.
        For m = 0 To 5
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            XX1 = CInt(DELKA1 / 2)
            YY1 = CInt((DELKA1 - PrumerKruhu) / 2)

            ' Here width is the height of the box, the band thickness (diameter of m - diameter of
            ' m+1) / 2.
            Dim width As Integer = CInt(((DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)) - (DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST)))) / 2))
            ' sirka is not recomputed in the vertical loops; it keeps the value from the last pass
            ' of the right-side loop (m = 1), so that loop must run before this one.
            Dim rect As New RectangleF(XX1 - sirka / 2, YY1 + ((DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) / 2)), sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center
            g.DrawString((m + 1).ToString, FontCisla, CernaBarva, rect, format)
            format.Dispose()
        Next

        For m = 6 To 1 Step -1
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            XX1 = CInt(DELKA1 / 2)
            ' Bottom labels start at ring m's bottom edge, (DELKA1 - D) / 2 + D, and use the same
            ' downward offset and sirka as the top ones.
            YY1 = CInt(((DELKA1 - PrumerKruhu) / 2) + PrumerKruhu)

            Dim width As Integer = CInt(((DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)) - (DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST)))) / 2))
            Dim rect As New RectangleF(XX1 - sirka / 2, YY1 + ((DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) / 2)), sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center
            g.DrawString(m.ToString, FontCisla, CernaBarva, rect, format)
            format.Dispose()
        Next

        'Cisla v bilem kruhu
        For m = 6 To 7
            ' Labels 7 and 8 fall inside the black disc, so these loops repeat the geometry above
            ' with the white brush.
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            Dim width As Integer = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) + 4)
            XX1 = CInt((DELKA1 - PrumerKruhu) / 2)
            Dim YY1sirka As Integer = CInt((DELKA1 - DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST))) / 2)
            YY1 = CInt(DELKA1 / 2)
            sirka = YY1sirka - XX1
            Dim rect As New RectangleF(XX1, YY1 - width / 2, sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center

            g.DrawString((m + 1).ToString, FontCisla, BilaBarva, rect, format)
            format.Dispose()
        Next
        For m = 8 To 7 Step -1
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            Dim width As Integer = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) + 4)
            XX1 = CInt((DELKA1 - PrumerKruhu) / 2 + PrumerKruhu)
            Dim YY1sirka As Integer = CInt((DELKA1 - DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST))) / 2 + PrumerKruhu)
            YY1 = CInt(DELKA1 / 2)
            sirka = YY1sirka - XX1
            Dim rect As New RectangleF(XX1, YY1 - width / 2, sirka, width)

            Dim format As New StringFormat

            format.Alignment = StringAlignment.Center

            g.DrawString(m.ToString, FontCisla, BilaBarva, rect, format)
            format.Dispose()
        Next

        For m = 6 To 7
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            XX1 = CInt(DELKA1 / 2)
            YY1 = CInt((DELKA1 - PrumerKruhu) / 2)

            Dim width As Integer = CInt(((DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)) - (DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST)))) / 2))
            ' sirka here is left over from the last pass of the white right-side loop (m = 7).
            Dim rect As New RectangleF(XX1 - sirka / 2, YY1 + ((DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) / 2)), sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center

            g.DrawString((m + 1).ToString, FontCisla, BilaBarva, rect, format)
            format.Dispose()
        Next
        For m = 8 To 7 Step -1
            PrumerKruhu = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)))
            If PrumerKruhu < 0 Then PrumerKruhu = 0
            XX1 = CInt(DELKA1 / 2)
            YY1 = CInt(((DELKA1 - PrumerKruhu) / 2) + PrumerKruhu)

            Dim width As Integer = CInt(((DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m) / PRESNOST)) - (DELKA1 / (ROZMER_TERCE / PRESNOST / (KRUHY(m + 1) / PRESNOST)))) / 2))

            Dim rect As New RectangleF(XX1 - sirka / 2, YY1 + ((DELKA1 / (ROZMER_TERCE / PRESNOST / CislaAVelikost) / 2)), sirka, width)
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center

            g.DrawString(m.ToString, FontCisla, BilaBarva, rect, format)
            format.Dispose()
        Next
        ' e.Graphics belongs to the paint event and is not disposed; only the pen, brushes and
        ' font created here are.
        CernyStet.Dispose()
        CernaBarva.Dispose()
        BilaBarva.Dispose()
        FontCisla.Dispose()

    End Sub

    ''' <summary>
    ''' Draws each hit in ZASAHY as a filled disc, blue for all but VYBRANY_ZASAH, which is drawn
    ''' afterwards in red so that it lies over any overlapping hit. ErrCnt records the last step
    ''' reached, and the catch logs it together with the scaling inputs.
    ''' </summary>
    Private Sub Kresli_Zasahy(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim RectVel As Integer
        Dim i As Integer
        Dim ErrCnt As Integer
        Dim x As Integer, y As Integer
        Dim xx As Integer, yy As Integer
        Dim x_prep As Double
        Dim y_prep As Double
        Dim BarvaZasahuModra, BarvaZasahuCervena As System.Drawing.SolidBrush
        Dim strLog As String

        Try
            ErrCnt = 1
            ' A Nothing array draws no hits; an empty array just skips the loop.
            If IsNothing(ZASAHY) Then Exit Sub

            ErrCnt = 2
            Dim ZasahCervenyStet As New Pen(Color.Red, 1)

            ErrCnt = 3
            ' The disc diameter is DELKA1 * Prumer_naboje / ROZMER_TERCE, scaled the same way as
            ' the rings.
            RectVel = CInt(DELKA1 / (ROZMER_TERCE / PRESNOST / (Prumer_naboje / PRESNOST)))
            ErrCnt = 4
            BarvaZasahuModra = New SolidBrush(Color.Blue)
            BarvaZasahuCervena = New SolidBrush(Color.Red)

            ErrCnt = 5
            ' Pixels per hit unit, DELKA1 * PRESNOST / ROZMER_TERCE, the same on both axes because
            ' the target is square; with 500, 1 and 1000 it is 0.5, so a hit at x = 400 lands on
            ' pixel 200. The values go into shared fields that the catch also logs.
            PREPOCET_SOUR_X = (DELKA1 / (ROZMER_TERCE / PRESNOST))
            ErrCnt = 6
            PREPOCET_SOUR_Y = (DELKA1 / (ROZMER_TERCE / PRESNOST))

            ErrCnt = 7
            For i = 0 To ZASAHY.Length - 1

                x_prep = (ZASAHY(i).x * PREPOCET_SOUR_X)
                y_prep = (ZASAHY(i).y * PREPOCET_SOUR_Y)
                ' Mirroring flips the pixel position across the picture box: with a width of 500,
                ' pixel 200 becomes 300 on X. ResizeForm makes pbTarget DELKA1 square, so flipping
                ' is about the target centre.
                Select Case Prehodit_Soradnice_Terce
                    Case ConstPrehodit_Soradnice_Terce.Puvodni
                        x = CInt(x_prep)
                        y = CInt(y_prep)
                    Case ConstPrehodit_Soradnice_Terce.X_Y
                        x = CInt(pbTarget.Width - x_prep)
                        y = CInt(pbTarget.Height - y_prep)
                    Case ConstPrehodit_Soradnice_Terce.X
                        x = CInt(pbTarget.Width - x_prep)
                        y = CInt(y_prep)
                    Case ConstPrehodit_Soradnice_Terce.Y
                        x = CInt(x_prep)
                        y = CInt(pbTarget.Height - y_prep)
                    Case Else
                        x = CInt(x_prep)
                        y = CInt(y_prep)
                End Select


                ' Moving back by half the diameter centres the disc on the hit point.
                xx = CInt(x - (RectVel / 2))
                yy = CInt(y - (RectVel / 2))

                If i <> VYBRANY_ZASAH Then
                    g.FillEllipse(BarvaZasahuModra, xx, yy, RectVel, RectVel)
                End If

            Next

            ErrCnt = 8
            ' -1 means no hit is selected; an index past the end of ZASAHY throws and ends in the
            ' catch, which logs it.
            If VYBRANY_ZASAH > -1 Then

                x_prep = (ZASAHY(VYBRANY_ZASAH).x * PREPOCET_SOUR_X)
                y_prep = (ZASAHY(VYBRANY_ZASAH).y * PREPOCET_SOUR_Y)
                Select Case Prehodit_Soradnice_Terce
                    Case ConstPrehodit_Soradnice_Terce.Puvodni
                        x = CInt(x_prep)
                        y = CInt(y_prep)
                    Case ConstPrehodit_Soradnice_Terce.X_Y
                        x = CInt(pbTarget.Width - x_prep)
                        y = CInt(pbTarget.Height - y_prep)
                    Case ConstPrehodit_Soradnice_Terce.X
                        x = CInt(pbTarget.Width - x_prep)
                        y = CInt(y_prep)
                    Case ConstPrehodit_Soradnice_Terce.Y
                        x = CInt(x_prep)
                        y = CInt(pbTarget.Height - y_prep)
                    Case Else
                        x = CInt(x_prep)
                        y = CInt(y_prep)
                End Select


                xx = CInt(x - (RectVel / 2))
                yy = CInt(y - (RectVel / 2))

                g.FillEllipse(BarvaZasahuCervena, xx, yy, RectVel, RectVel)

            End If
            ZasahCervenyStet.Dispose()
            BarvaZasahuModra.Dispose()
            BarvaZasahuCervena.Dispose()
            ErrCnt = 9
        Catch ex As Exception
            ' The log line records the step counter, the exception and every value used in the
            ' conversion, then flushes the DIAG log under "atarget".
            strLog = "Kresli_Zasahy Exception: " & ErrCnt.ToString & ex.ToString & vbCrLf
            strLog = strLog & "DELKA1=" & DELKA1.ToString & ";ROZMER_TERCE=" & ROZMER_TERCE.ToString & ";Presnost=" & PRESNOST.ToString & ";Prumer_naboje=" & Prumer_naboje.ToString & ";HitIs=" & HitIs.ToString
            strLog = strLog & "PREPOCET_SOUR_X=" & PREPOCET_SOUR_X.ToString & ";PREPOCET_SOUR_Y=" & PREPOCET_SOUR_Y.ToString & ";Prehodit_Soradnice_Terce=" & Prehodit_Soradnice_Terce.ToString
            strLog = strLog & ";i=" & i.ToString & ";x_prep=" & x_prep & ";y_prep=" & y_prep.ToString & ";x=" & x & ";y=" & y.ToString & ";xx=" & xx & ";yy=" & yy.ToString
            WriteLog(DIAG, strLog)
            FlushLog(DIAG, "atarget")
        End Try

    End Sub

    ''' <summary>
    ''' obj is late bound, so any object with Image and SizeMode members can be passed. A Nothing
    ''' path leaves the current picture in place. The old image is removed from the control before
    ''' it is disposed so the control never holds a disposed image. If the new load then fails, the
    ''' control is left with no image.
    ''' </summary>
    Private Sub ZmenObrazek(ByVal obj As Object, ByVal strimg As String)
        'obj = kde se obrazek nastavi, napr. obj.Image = zdroj
        'strimg ... cesta k souboru s obrazkem
        If IsNothing(strimg) Then Exit Sub

        Try
            If Not IsNothing(obj.Image) Then
                Dim old As Image = obj.Image
                obj.Image = Nothing
                old.Dispose()
            End If
            ' Backslashes in the stored path are converted to the platform separator.
            ' Image.FromFile raises OutOfMemoryException for an unsupported format and
            ' FileNotFoundException for a missing file; only these two are swallowed below.
            obj.Image = Image.FromFile(strimg.Replace("\"c, IO.Path.DirectorySeparatorChar))
            obj.SizeMode = PictureBoxSizeMode.StretchImage
        Catch ex As OutOfMemoryException
            ' Soubor nema podporovany obrazkovy format. 
        Catch ex As IO.FileNotFoundException
            ' Soubor nebyl nalezen.
        End Try
    End Sub

    ''' <summary>
    ''' Hits are drawn first. Then, in Zasah mode, the lowest index i with HIT(i) set gets an extra
    ''' outline on top, DELKA1 * KRUHY(i) / ROZMER_TERCE wide as in Kresli_Terc. Exit For ensures
    ''' that only one ring is drawn.
    ''' </summary>
    Private Sub pbTarget_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbTarget.Paint
        Dim i As Integer
        Dim PrumerKruhu, XX1 As Double
        Dim g As System.Drawing.Graphics
        Dim dash As System.Drawing.Pen

        Kresli_Zasahy(e)

        If ZasahNezasahZTerce = ConstZasahNezasahZTerce.Zasah Then
            For i = 0 To HIT.Length - 1
                If HIT(i) Then
                    PrumerKruhu = (DELKA1 * KRUHY(i)) / ROZMER_TERCE
                    XX1 = (DELKA1 - PrumerKruhu) / 2

                    ' HitIsCircleType holds the pen settings as strings: element 0 is an ARGB
                    ' integer, 1 is a dash style name and 2 is the width. A name other than the
                    ' five checked keeps the pen's default solid style.
                    dash = New Pen(System.Drawing.Color.FromArgb(CInt(HitIsCircleType(0))), CSng(HitIsCircleType(2)))
                    If HitIsCircleType(1).Equals("Solid") Then
                        dash.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                    End If
                    If HitIsCircleType(1).Equals("Dash") Then
                        dash.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                    End If
                    If HitIsCircleType(1).Equals("Dot") Then
                        dash.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                    End If
                    If HitIsCircleType(1).Equals("DashDot") Then
                        dash.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
                    End If
                    If HitIsCircleType(1).Equals("DashDotDot") Then
                        dash.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
                    End If
                    g = e.Graphics
                    g.DrawEllipse(dash, CInt(XX1), CInt(XX1), CInt(PrumerKruhu), CInt(PrumerKruhu))
                    dash.Dispose()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' size is a multiplier, not a pixel size: pbWidth 200 with size.Width 2 gives a 400 px wide
    ''' bitmap. The Bitmap constructor already scales img; DrawImage then paints over it with
    ''' bicubic interpolation. The caller owns the returned bitmap, and img is not disposed.
    ''' </summary>
    Public Function PictureBoxZoom(ByVal img As Image, ByVal size As Size, ByVal pbWidth As Integer, ByVal pbHeight As Integer) As Image
        Dim bm As New Bitmap(img, Convert.ToInt32(pbWidth * size.Width), Convert.ToInt32(pbHeight * size.Height))
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gr.DrawImage(img, 0, 0, bm.Width, bm.Height)
        gr.Dispose()
        Return bm
    End Function

    Private Sub ResizeForm()
        Dim RectMezer As Integer = 5
        Dim Pozice As Integer

        ' The target square takes all the height between the menu and the status strip, for
        ' example 600 - 24 - 22 = 554. The right-hand column of controls starts at x = DELKA1.
        DELKA1 = ClientSize.Height - MenuStrip1.Height - StatusStrip.Height
        pbTarget.Top = MenuStrip1.Height
        pbTarget.Left = 0
        pbTarget.Width = DELKA1
        pbTarget.Height = DELKA1

        If UkazatJmeno = 1 Then
            lblJmeno.Visible = True
            lblJmeno.Top = pbTarget.Top
            lblJmeno.Left = DELKA1
            lblJmeno.Width = ClientSize.Width - pbTarget.Width

            ' txtJmeno is placed exactly over lblJmeno, sharing its position and width.
            txtJmeno.Top = lblJmeno.Top
            txtJmeno.Left = lblJmeno.Left
            txtJmeno.Width = lblJmeno.Width

            ' The controls below then start just under the name label instead of at the top of the
            ' target.
            Pozice = lblJmeno.Height + MenuStrip1.Height
        Else
            lblJmeno.Visible = False
            Pozice = pbTarget.Top
        End If

        panelKolo.Top = Pozice
        panelKolo.Left = DELKA1
        panelAdresaTerce.Top = panelKolo.Top
        panelAdresaTerce.Left = ClientSize.Width - panelAdresaTerce.Width

        lblPoint.Top = panelKolo.Top
        lblPoint.Left = DELKA1
        ' lblPoint is at least as tall as panelAdresaTerce, which shares its top.
        lblPoint.Height = Math.Max(panelAdresaTerce.Height, lblPoint.PreferredHeight)
        lblPoint.Width = ClientSize.Width - DELKA1

        LEDPanel.Top = panelKolo.Top + panelKolo.Height + RectMezer
        ' Centres LEDPanel in the right column: with client width 900, DELKA1 554 and panel width
        ' 200, Left = 554 + (346 - 200) / 2 = 627.
        LEDPanel.Left = (panelKolo.Left) + ((ClientSize.Width - panelKolo.Left - LEDPanel.Width) / 2)

        lblCelkCas.Left = DELKA1
        lblCelkCas.Width = ClientSize.Width - DELKA1
        lblCelkCas.Top = LEDPanel.Top + LEDPanel.Height + RectMezer

        lblHits.Left = ClientSize.Width - lblHits.Width
        ' Right-aligned, with its bottom level with the bottom of lblCelkCas.
        lblHits.Top = lblCelkCas.Top + lblCelkCas.Height - lblHits.Height

        TabZasahy.Left = DELKA1
        TabZasahy.Width = ClientSize.Width - DELKA1
        ' In MODE 1 the table starts below the total-time label and stops above the status strip;
        ' otherwise it starts below panelKolo and reaches the bottom of the client area.
        If MODE = 1 Then
            TabZasahy.Top = lblCelkCas.Top + lblCelkCas.Height + RectMezer
            TabZasahy.Height = ClientSize.Height - TabZasahy.Top - StatusStrip.Height
        Else
            TabZasahy.Top = panelKolo.Top + panelKolo.Height + RectMezer
            TabZasahy.Height = ClientSize.Height - TabZasahy.Top
        End If


    End Sub

    ''' <summary>
    ''' Both Resize and SizeChanged rerun the layout. It depends only on the current sizes, so
    ''' running it twice gives the same result.
    ''' </summary>
    Private Sub ATarget_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeForm()
    End Sub

    Private Sub ATarget_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeForm()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if attached elsewhere with AddHandler.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        ResizeForm()
    End Sub

    ' Zapis do Ini - (nazev, hodnota)
    Public Sub WriteToIni(ByVal strName As String, ByVal strValue As String)
        Dim AppPath As String
        AppPath = Application.ExecutablePath
        AppPath = IO.Path.GetDirectoryName(AppPath)
        ' The value goes into section "Hlavni" of an INI-format file named AiTarget.dll next to
        ' the executable. A full path is built because the profile API looks in the Windows
        ' directory for a bare file name.
        WritePrivateProfileString("Hlavni", strName, strValue, AppPath & "\AiTarget.dll")
    End Sub

    Public Function ReadFromIni(ByVal strName As String, ByVal strDefValue As String) As String
        Dim AppPath As String
        AppPath = Application.ExecutablePath
        AppPath = IO.Path.GetDirectoryName(AppPath)
        Dim retVal As New System.Text.StringBuilder(500)
        ' The buffer holds 500 characters, so a longer value comes back cut short; a missing key
        ' returns strDefValue.
        GetPrivateProfileString("Hlavni", strName, strDefValue, retVal, retVal.Capacity, AppPath & "\AiTarget.dll")
        Return (retVal.ToString)
    End Function

    ''' <summary>
    ''' When the options dialog returns OK, this reapplies every setting: language, priority, target
    ''' definition and image, and hit columns. It then rebuilds the connection and the target
    ''' search, resynchronises time and redraws.
    ''' </summary>
    Private Sub VolbyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOptions.Click
        Dim PuvodniJazyk As Integer = LANG_ID
        Dim di As New DlgVolby
        Dim ret As DialogResult

        di.MainForm = Me
        ret = di.ShowDialog(Me)
        If ret = DialogResult.OK Then

            ' Strings are reloaded only when the dialog changed LANG_ID.
            If PuvodniJazyk <> LANG_ID Then
                LNG.LoadResStrings(Me, LANG_ID)
                LoadMenuResString()
            End If

            NastavPriorituProgramu(AppPrio)
            NactiTerc(TERC_DIR & "\" & TercFile)
            ZmenObrazek(pbTarget, IMG_DIR & "\" & TercImgFile)

            If Zobrazit_Soradnice_zasahu > 0 Then
                ' The count check stops the X and Y columns (indices 6 and 7) from being added
                ' twice or removed when absent.
                If TabZasahy.Columns.Count < 7 Then
                    TabZasahy.Columns.Add("Col6", "Zásah X")
                    TabZasahy.Columns.Add("Col7", "Zásah Y")
                    TabZasahy.Columns(6).HeaderText = LNG.LoadString("HitX", "Zásah X", LANG_ID)
                    TabZasahy.Columns(7).HeaderText = LNG.LoadString("HitY", "Zásah Y", LANG_ID)
                End If
            Else
                If TabZasahy.Columns.Count > 6 Then
                    TabZasahy.Columns.Remove("Col6")
                    TabZasahy.Columns.Remove("Col7")
                End If
            End If
            ' The captions follow the columns just added or removed.
            If PuvodniJazyk <> LANG_ID Then LoadTabResString()

            ' The three stop calls and the close of the current connection run before any new
            ' thread is created in the same fields below.
            UkonciVlaknoSour()
            UkonciVlaknoPort()
            UkonciVlaknoIP()
            If KOMUNIKACE = "TCP" Then
                CloseIPConnection()
            Else
                CloseConnection()
            End If

            ' The bit rate is read again from the INI file before the new search, defaulting to
            ' 57600.
            strCommBit = ReadFromIni("CommBits", "57600")

            ' Cleared first, so the check after the search dialog sees only a result from this
            ' search.
            FIND_TARGET = False

            HledaniTerce(1)

            VYSLAT = False

            If KOMUNIKACE = "TCP" Then
                ' The timer thread is started before the search and the dialog, and the dialog
                ' opens with OK disabled.
                lTimerIPThread = New Thread(AddressOf thTimerIP)
                lTimerIPThread.Start()
                dlgFindTarget = New DlgFindTarget
                dlgFindTarget.OK_Button.Enabled = False
                ' 0 means there is no IP address to try, so the search dialog is not shown.
                If NajdiIPTerc() = 0 Then
                    MsgBox(LNG.LoadString("NoIP", "Není žádná IP adresa!", LANG_ID), MsgBoxStyle.Critical, LNG.LoadString("ATarget", "ATarget", LANG_ID))
                Else
                    dlgFindTarget.ShowDialog()
                    dlgFindTarget.Dispose()
                End If
                ' The coordinate thread and Start run only once a target was found, and its
                ' address is then shown.
                If FIND_TARGET = True Then
                    lblTargetAdd.Text = AdresaTerce.ToString
                    lTimerSourThread = New Thread(AddressOf thTimerSour)
                    lTimerSourThread.Start()
                    Start()
                End If
            Else
                lblTargetAdd.Text = "?"
                lTimerPortThread = New Thread(AddressOf thTimerPort)
                lTimerPortThread.Start()
                dlgFindTarget = New DlgFindTarget
                dlgFindTarget.OK_Button.Enabled = False
                ' The search error counter is reset only for the serial path.
                ChybaHledaniTerce = 0
                ' 0 means there is no free port, so the search dialog is not shown.
                If NajdiTerc() = 0 Then
                    MsgBox(LNG.LoadString("NoFreePort", "Není žádný volný port!", LANG_ID), MsgBoxStyle.Critical, LNG.LoadString("ATarget", "ATarget", LANG_ID))

                Else
                    dlgFindTarget.ShowDialog()
                    dlgFindTarget.Dispose()
                End If
                If FIND_TARGET = True Then
                    lblTargetAdd.Text = AdresaTerce.ToString
                    lTimerSourThread = New Thread(AddressOf thTimerSour)
                    lTimerSourThread.Start()
                    Start()
                End If
            End If

            SynchronizaceCasu()


            ' In NeZasah mode calibration is unavailable, and the target size and centre come from
            ' the IMP values.
            If ZasahNezasahZTerce = ConstZasahNezasahZTerce.NeZasah Then
                MenuKalibration.Enabled = False
                MAX_ROZMER_TERCE = MAX_IMP_ROZMER_TERCE
                STRED_TERC_X = STRED_IMP_TERC_X
                STRED_TERC_Y = STRED_IMP_TERC_Y
            Else
                MenuKalibration.Enabled = True
                NastavZasahJe(HitIs)
            End If

            pbTarget.Refresh()
            ResizeForm()

            ' The name label is refilled from the INI file, with a localised placeholder as the
            ' default.
            lblJmeno.Text = ReadFromIni("LastName", LNG.LoadString("txtNoName", "žádné jméno", LANG_ID))


        End If
        ' The dialog is disposed whether it was confirmed or cancelled.
        di.Dispose()

    End Sub

    Private Sub OAplikaciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInfo.Click
        Dim AboutBox As New AboutBox1
        AboutBox.MainForm = Me
        AboutBox.ShowDialog(Me)
        AboutBox.Dispose()
    End Sub

    ''' <summary>
    ''' Close is followed by Dispose of the form.
    ''' </summary>
    Private Sub KonecToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub STARTToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuActionStart.Click
        ' Index 0 selects the first hit, so Kresli_Zasahy draws it in red.
        VYBRANY_ZASAH = 0

        ' A stop set earlier is cleared, along with the check mark on the Stop menu item, before
        ' Start is called.
        If STOP_KOMUNIKACE = True Then
            STOP_KOMUNIKACE = False
            MenuActionStop.Checked = False
        End If

        Start()
        ' Forces a repaint so the new selection shows at once.
        pbTarget.Refresh()
    End Sub

End Class
