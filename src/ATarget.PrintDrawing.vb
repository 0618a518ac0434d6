' Draws a printed target page with GDI+: Kresli_Text_Tisk places aligned text in a box,
' KresliTercTisk stretches a target image from a file, and Kresli_Zasahy_Tisk plots each entry of
' ZASAHY as an outlined circle scaled to the drawn width and optionally mirrored, leaving its
' scale in PREPOCET_SOUR_X and PREPOCET_SOUR_Y. InitTiskDokumentu swaps in a new DocumentPrinter
' for a given PrintDocument. The menu handlers open page setup or pick a .prn template, which is
' stored relative to the program folder when possible and saved to the ini file. Each drawing
' routine catches its own errors and shows a localized message rather than aborting.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Text

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " TISK "

    ''' <summary>
    ''' Delegate types only declared here; nothing in this file creates or invokes them.
    ''' </summary>
    Public Delegate Sub UkazCasUlozeniCallback(ByVal [text] As String)
    Public Delegate Sub PrebliknoutLedkyCallback(ByVal interval As Integer, ByVal kolik_prebliknout As Integer)
    Public Delegate Sub BlikejKonecLedkyCallback()
    Public Delegate Sub PridejZasahCallback(ByVal x_orig As Integer, ByVal y_orig As Integer, ByVal gunno As Integer, ByVal hit As Integer)
    Public Delegate Sub SetTextObjCallback(ByVal obj As Object, ByVal [text] As String)
    Public Delegate Sub SetCursorCallback(ByVal obj As Object, ByVal cur As Cursor)
    Public Delegate Sub TextZkousimPortCallback(ByVal [text] As String, ByVal close As Boolean, ByVal okbut As Boolean, ByVal img As System.Drawing.Image)

    ''' <summary>
    ''' Draws text inside the box at (startx, starty) of size sirka by vyska. With no keywords the
    ''' text sits at the far line edge (LineAlignment Far) and is centred (Alignment Center);
    ''' _hor_align sets LineAlignment and _ver_align sets Alignment, each matched by substring.
    ''' </summary>
    Private Sub Kresli_Text_Tisk(ByVal e As Graphics, ByVal startx As Single, ByVal starty As Single, ByVal sirka As Single, ByVal vyska As Single, ByVal [text] As String, ByVal forecolor As Color, ByVal textfont As System.Drawing.Font, ByVal _hor_align As String, ByVal _ver_align As String)
        Try

            Dim myBrush As New SolidBrush(forecolor)

            Dim popisek As Rectangle
            ' Point and Size take whole numbers, so the Single coordinates are rounded here and
            ' fractional positions are lost.
            popisek = New Rectangle(New Point(startx, starty), New Size(sirka, vyska))
            ' NoClip lets text that overflows the box still be drawn instead of being cut at its
            ' edges.
            Dim sf As New StringFormat(StringFormatFlags.NoClip)
            sf.LineAlignment = StringAlignment.Far
            sf.Alignment = StringAlignment.Center
            ' The checks run Center, Far, Near, so when a value holds several keywords the last
            ' match wins: "CenterNear" ends as Near. The match is case-sensitive, an empty string
            ' keeps the defaults above, and Nothing throws into the Catch below.
            If _hor_align.Contains("Center") = True Then
                sf.LineAlignment = StringAlignment.Center
            End If
            If _hor_align.Contains("Far") = True Then
                sf.LineAlignment = StringAlignment.Far
            End If
            If _hor_align.Contains("Near") = True Then
                sf.LineAlignment = StringAlignment.Near
            End If
            If _ver_align.Contains("Center") = True Then
                sf.Alignment = StringAlignment.Center
            End If
            If _ver_align.Contains("Far") = True Then
                sf.Alignment = StringAlignment.Far
            End If
            If _ver_align.Contains("Near") = True Then
                sf.Alignment = StringAlignment.Near
            End If

            e.DrawString([text], textfont, myBrush, popisek, sf)
        Catch ex As Exception
            ' Any failure is shown to the user and swallowed, so the caller's print job carries on
            ' without this text.
            MessageBox.Show(LNG.LoadString("txtPrintTextErr", "Chyba při tisku textu!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Plots every hit as a filled circle with a border; stored coordinates are scaled so that the
    ''' full target size ROZMER_TERCE / PRESNOST spans sirka units on both axes.
    ''' </summary>
    Private Sub Kresli_Zasahy_Tisk(ByVal e As Graphics, ByVal startx As Single, ByVal starty As Single, ByVal sirka As Integer, ByVal vyska As Integer, ByVal forecolor As Color, ByVal bordercolor As Color, ByVal borderwidth As Double, ByVal hitwidth As Double)
        ' Stage marker advanced as the method proceeds, so the log written in the Catch shows how
        ' far drawing got.
        Dim akt As Integer
        Dim velikost_rany As Integer
        Dim i As Integer
        Dim x, y, xx, yy As Single
        Dim x_prep, y_prep As Single

        Try


            akt = 1
            ' With no array there is nothing to draw; an empty array simply skips the loop below.
            If IsNothing(ZASAHY) Then
                Exit Sub
            End If

            akt = 2
            ' A negative hitwidth means Prumer_naboje is used. PRESNOST cancels out, giving sirka
            ' × diameter / ROZMER_TERCE: with sirka 400, ROZMER_TERCE 1700 and diameter 45 the
            ' circle is 10.59, stored as 11 because velikost_rany is an Integer.
            If hitwidth < 0 Then
                velikost_rany = (sirka / (ROZMER_TERCE / PRESNOST / (Prumer_naboje / PRESNOST)))
            Else
                velikost_rany = (sirka / (ROZMER_TERCE / PRESNOST / (hitwidth / PRESNOST)))
            End If
            akt = 4
            Dim myBrush As New SolidBrush(forecolor)
            Dim myBorder As New Pen(bordercolor, borderwidth)

            akt = 5
            ' Units per stored coordinate, sirka × PRESNOST / ROZMER_TERCE; Y also uses sirka, so
            ' the target is treated as a square of side sirka, and these fields keep the last
            ' value computed.
            PREPOCET_SOUR_X = (sirka / (ROZMER_TERCE / PRESNOST))
            akt = 6
            PREPOCET_SOUR_Y = (sirka / (ROZMER_TERCE / PRESNOST))
            akt = 7
            For i = 0 To ZASAHY.Length - 1
                x_prep = ZASAHY(i).x * PREPOCET_SOUR_X
                y_prep = ZASAHY(i).y * PREPOCET_SOUR_Y

                ' Mirroring uses the square side sirka and follows ConstPrehodit_Soradnice_Terce:
                ' with sirka 400 and x_prep 100, case 1 or 2 gives x = 300. Any other value draws
                ' the hit as stored.
                Select Case Prehodit_Soradnice_Terce
                    Case 0
                        x = x_prep
                        y = y_prep
                    Case 1
                        x = sirka - x_prep
                        y = sirka - y_prep
                    Case 2
                        x = sirka - x_prep
                        y = y_prep
                    Case 3
                        x = x_prep
                        y = sirka - y_prep
                    Case Else
                        x = x_prep
                        y = y_prep
                End Select

                ' Moves from the hit centre to the circle's top-left corner; startx and starty are
                ' added when drawing so the hits land inside the area that begins at that point.
                xx = x - (velikost_rany / 2)
                yy = y - (velikost_rany / 2)

                e.FillEllipse(myBrush, xx + startx, yy + starty, velikost_rany, velikost_rany)
                e.DrawEllipse(myBorder, xx + startx, yy + starty, velikost_rany, velikost_rany)
            Next
            myBrush.Dispose()
            myBorder.Dispose()
            akt = 8
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("txtPrintHitsErr", "Chyba při tisku zásahů!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ' The diagnostic text records the stage in akt, every scaling input and the loop's
            ' current values, then is written and flushed to the DIAG log so a failed print can be
            ' traced afterwards.
            Dim bug As String

            bug = "Kresli_Zasahy_Tisk Exception: " & akt.ToString & ex.ToString & vbNewLine
            bug = bug & "rozmer=" & sirka.ToString & ";ROZMER_TERCE=" & ROZMER_TERCE.ToString & ";Presnost=" & PRESNOST.ToString & ";Prumer_naboje=" & Prumer_naboje.ToString & ";HitIs=" & HitIs.ToString
            bug = bug & "PREPOCET_SOUR_X=" & PREPOCET_SOUR_X.ToString & ";PREPOCET_SOUR_Y=" & PREPOCET_SOUR_Y.ToString & ";Prehodit_Soradnice_Terce=" & Prehodit_Soradnice_Terce.ToString

            bug = bug & ";i=" & i.ToString & ";x_prep=" & x_prep & ";y_prep=" & y_prep.ToString & ";x=" & x & ";y=" & y.ToString & ";xx=" & xx & ";yy=" & yy.ToString
            WriteLog(DIAG, bug)
            FlushLog(DIAG, "atarget")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the target picture, turning backslashes into the platform separator so paths written
    ''' with Windows separators also resolve elsewhere, and stretches it to sirka_terce by
    ''' vyska_terce at (startx, starty). Disposing releases the file, which Image.FromFile keeps
    ''' locked until then.
    ''' </summary>
    Private Sub KresliTercTisk(ByVal e As Graphics, ByVal img_name As String, ByVal startx As Integer, ByVal starty As Integer, ByVal sirka_terce As Integer, ByVal vyska_terce As Integer)
        Try
            Dim terc As System.Drawing.Image = System.Drawing.Image.FromFile(img_name.Replace("\"c, IO.Path.DirectorySeparatorChar))
            e.DrawImage(terc, startx, starty, sirka_terce, vyska_terce)
            terc.Dispose()
        Catch ex As Exception
            MessageBox.Show(LNG.LoadString("txtPrintTargetErr", "Chyba při tisku terče!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' A flat record in which every field except acttime and ulozen_do_db is a string; ulozen_do_db
    ''' starts at -1 and the rest at Nothing or the default Date.
    ''' </summary>
    Public Class S_ZasahDB
        Public target As String
        Public shoot_place As String
        Public shooting As String
        Public round As String
        Public linenum As String
        Public hittime As String
        Public acttime As Date
        Public difftime As String
        Public gun As String
        Public points As String
        Public hit As String
        Public hits As String
        Public x As String
        Public y As String
        Public ulozen_do_db As Integer

        Public Sub New()
            Me.ulozen_do_db = -1
        End Sub

    End Class

    ''' <summary>
    ''' x, y and cas start at -1 rather than 0, while points is left at its default of 0.
    ''' </summary>
    Public Class S_Zasah
        Public x As Integer
        Public y As Integer
        Public cas As Long
        Public points As Single

        Public Sub New()
            Me.x = -1
            Me.y = -1
            Me.cas = -1
        End Sub

    End Class

    ''' <summary>
    ''' Values of Prehodit_Soradnice_Terce: hits as stored, both axes mirrored, X only, Y only.
    ''' </summary>
    Public Enum ConstPrehodit_Soradnice_Terce
        ''' <summary>
        ''' Kresli_Zasahy_Tisk tests Prehodit_Soradnice_Terce against the literal numbers 0 to 3, so
        ''' these members must keep their values.
        ''' </summary>
        Puvodni = 0
        X_Y = 1
        X = 2
        Y = 3
    End Enum

    ''' <summary>
    ''' Values of ZasahNezasahZTerce: hit or miss judged from the rings, or taken from the target.
    ''' </summary>
    Public Enum ConstZasahNezasahZTerce
        Zasah = 0
        NeZasah = 1
    End Enum

    ''' <summary>
    ''' Names the document, drops the previous DocumentPrinter and builds a new one around printdoc,
    ''' so each call replaces the printer rather than adding one.
    ''' </summary>
    Private Sub InitTiskDokumentu(ByVal printdoc As PrintDocument)
        MyPrintDocument.DocumentName = LNG.LoadString("txtATargetDoc", "ATarget document", LANG_ID)
        DestroryMyDocumentPrinter()
        MyDocumentPrinter = New DocumentPrinter(printdoc)
    End Sub

    ''' <summary>
    ''' Only clears the reference; nothing is disposed here.
    ''' </summary>
    Private Sub DestroryMyDocumentPrinter()
        If IsNothing(MyDocumentPrinter) = False Then
            MyDocumentPrinter = Nothing
        End If
    End Sub
#End Region

#Region " TISK_HLAVNI_FORMULAR "

    Private Sub menuPageSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPageSetup.Click
        MyPageSetupDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lets the user pick a .prn template and stores it in PrintTemplate and the ini file;
    ''' cancelling the dialog leaves both unchanged.
    ''' </summary>
    Private Sub VybratTiskovouSablonu()

        OpenFileDialog.Filter = LNG.LoadString("txtPrintTemplate", "Šablona", LANG_ID) & " (*.prn)|*.prn"
        Dim path As String
        path = Application.ExecutablePath
        path = IO.Path.GetDirectoryName(path)
        ' GetDirectoryName is applied to the exe path twice, so the dialog opens in the parent of
        ' the program's folder.
        OpenFileDialog.InitialDirectory = IO.Path.GetDirectoryName(path)
        OpenFileDialog.DefaultExt = IO.Path.GetExtension(".prn")
        OpenFileDialog.CheckFileExists = True
        OpenFileDialog.CheckPathExists = True
        OpenFileDialog.Title = LNG.LoadString("txtSelectPrintTemplate", "Vybrat šablonu", LANG_ID)
        OpenFileDialog.FileName = ""

        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim cesta As String
            cesta = OpenFileDialog.FileName
            path = Application.ExecutablePath
            path = IO.Path.GetDirectoryName(path)
            ' PathRelativePathTo fills a caller-supplied buffer, so its capacity has to be
            ' allocated before the call.
            Dim dest As New StringBuilder(260) ' MAX_PATH
            ' The path is made relative to the program folder itself, not to the folder the dialog
            ' opened in.
            Dim retVal As Boolean = PathRelativePathTo(dest, path, FILE_ATTRIBUTE_DIRECTORY, cesta, FILE_ATTRIBUTE_DIRECTORY)
            ' Where no relative path exists, e.g. on another drive, the full path is kept.
            PrintTemplate = If(retVal, dest.ToString, cesta)
            WriteToIni("PrintTemplate", PrintTemplate)
        End If

    End Sub

#Region " VYBRAT_FORMULAR_ZOBRAZENI "
    Private Sub menuSelectTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSelectTemplate.Click
        VybratTiskovouSablonu()
    End Sub
#End Region

#End Region

End Class
