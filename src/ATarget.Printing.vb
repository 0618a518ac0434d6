' Writes the Jet text-driver schema.ini sections for a results file, saves the current target
' configuration to an Access database or to a tab-delimited text file, handles inline editing of
' the shooter's name label, and prints pages from an XML template. The print and preview menu
' handlers make sure PrintTemplate exists. They copy orientation and margins from
' MyPageSetupDialog into MyPrintDocument, and each PrintPage event then calls Tiskni. Tiskni reads
' the template one node at a time and keeps one pending element in shared locals. It draws that
' element when the next start tag or any end tag arrives, using form state such as ZASAHY,
' lblJmeno and the template path. GetInt, GetDouble, GetColor and GetFont turn attribute text into
' values and fall back to the caller's default on bad input.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

    '-- sablony


    Public Sub VytvorSchemaIni(ByVal txtsoubor As String, ByVal inipath As String)
        ' schema.ini sits in the folder inipath. WritePrivateProfileString creates the file if
        ' needed and replaces keys that already exist, so calling this again for the same file
        ' name rewrites the same sections instead of duplicating them.
        Dim sch As String = inipath & "\schema.ini"

        ' The first section is named after the results file itself and describes it: a header row,
        ' tab separators, the OEM character set and "." as the decimal symbol, so the text driver
        ' reads values like 9.5 the same on every machine culture.
        WritePrivateProfileString(txtsoubor, "ColNameHeader", "True", sch)
        WritePrivateProfileString(txtsoubor, "Format", "TabDelimited", sch)
        WritePrivateProfileString(txtsoubor, "MaxScanRows", "25", sch)
        WritePrivateProfileString(txtsoubor, "CharacterSet", "OEM", sch)
        WritePrivateProfileString(txtsoubor, "DecimalSymbol", ".", sch)
        ' ColN keys are 1-based and must follow the physical order of the tab-separated columns.
        ' Each value is the quoted column name followed by its Jet type.
        WritePrivateProfileString(txtsoubor, "Col1", """ID"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col2", """Target"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col3", """ShootPlace"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col4", """Shooting"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col5", """Round"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col6", """LineNum"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col7", """HitTime"" Integer", sch)
        ' ActTime is the only date column and Points the only Float in the hits layout; everything
        ' else is read as Integer.
        WritePrivateProfileString(txtsoubor, "Col8", """ActTime"" date", sch)
        WritePrivateProfileString(txtsoubor, "Col9", """DiffTime"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col10", """Gun"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col11", """Points"" Float", sch)
        WritePrivateProfileString(txtsoubor, "Col12", """Hit"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col13", """Hits"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col14", """X"" Integer", sch)
        WritePrivateProfileString(txtsoubor, "Col15", """Y"" Integer", sch)

        ' The second section describes the companion configuration file written by UlozKonfTerce
        ' in text mode. For example, txtsoubor "run.txt" gives the section "run_TargetConf.txt",
        ' which is the same name that method builds.
        Dim t As String = System.IO.Path.GetFileNameWithoutExtension(txtsoubor) & "_TargetConf.txt"
        WritePrivateProfileString(t, "ColNameHeader", "True", sch)
        WritePrivateProfileString(t, "Format", "TabDelimited", sch)
        WritePrivateProfileString(t, "MaxScanRows", "25", sch)
        WritePrivateProfileString(t, "CharacterSet", "OEM", sch)
        WritePrivateProfileString(t, "DecimalSymbol", ".", sch)
        WritePrivateProfileString(t, "Col1", """ID"" Integer", sch)
        ' TImage is text of up to 255 characters here because the text file stores only the image
        ' file name, whereas the database path stores the image bytes.
        WritePrivateProfileString(t, "Col2", """TImage"" Char Width 255", sch)
        WritePrivateProfileString(t, "Col3", """TSize"" Integer", sch)
        WritePrivateProfileString(t, "Col4", """MaxSize"" Integer", sch)
        WritePrivateProfileString(t, "Col5", """CenterX"" Integer", sch)
        WritePrivateProfileString(t, "Col6", """CenterY"" Integer", sch)
        WritePrivateProfileString(t, "Col7", """CoordRotation"" Integer", sch)
        ' BulletCalibre comes before TargetPrecision, matching the header order written at the
        ' text branch of UlozKonfTerce; swapping either side would mislabel the two floats.
        WritePrivateProfileString(t, "Col8", """BulletCalibre"" Float", sch)
        WritePrivateProfileString(t, "Col9", """TargetPrecision"" Float", sch)
        WritePrivateProfileString(t, "Col10", """HitIs"" Float", sch)
    End Sub


    ''' <summary>
    ''' Chooses the storage form by the extension of savefile and stores TercImgFile, velikosttercu
    ''' and the current target geometry. It returns False when the user declines to create the
    ''' folder or when any step throws, and True otherwise, including when the extension matches
    ''' neither branch and nothing is written.
    ''' </summary>
    Public Function UlozKonfTerce(ByVal savefile As String, ByVal velikosttercu As String) As Boolean
        Dim con As OleDbConnection = Nothing
        Dim fs As FileStream = Nothing
        Try
            Dim sPath As String = Path.GetDirectoryName(savefile)
            ' A missing folder is created only after the user agrees; answering No ends the save
            ' before anything is touched.
            If Not Directory.Exists(sPath) Then
                Dim s As String = String.Format(LNG.LoadString("DirNotExist", "Složka '{0}' neexistuje. Chcete ji vytvořit?", LANG_ID), sPath)
                Dim odpoved As DialogResult = MessageBox.Show(s, LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If (odpoved = DialogResult.No) Then Return False

                Directory.CreateDirectory(sPath)
            End If

            Dim ext As String = Path.GetExtension(savefile)
            ' Only ".mdb" or ".MDB" exactly select this branch; other casings of the extension
            ' fall through to the text check.
            If ext = ".mdb" Or ext = ".MDB" Then
                Dim conStr As String
                ' With a workgroup file configured, the connection also names it as the Jet system
                ' database; without one, only the user ID and password are passed. Share Deny None
                ' lets other connections keep the file open.
                If SAVE_MDW_FILE.Length > 0 Then
                    conStr = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & savefile & ";Mode=Share Deny None;Jet OLEDB:System Database=" & SAVE_MDW_FILE & ";User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                Else
                    conStr = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & savefile & ";Mode=Share Deny None;User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                End If

                con = New OleDbConnection(conStr)
                con.Open()
                If Not IsNothing(con) Then
                    ' Probing for any existing row decides between updating and inserting, so the
                    ' table holds the configuration without growing a new row on each save. The
                    ' update's WHERE ID>0 rewrites every row with a positive ID.
                    Dim sql As String = "SELECT TOP 1 ID FROM TargetConf"
                    Dim da As OleDbDataAdapter = New OleDbDataAdapter(sql, con)
                    Dim dt As DataTable = New DataTable()
                    da.Fill(dt)
                    If dt.Rows.Count > 0 Then
                        ' Numeric settings are spliced into the SQL text, and the floats are
                        ' formatted with en-US so the decimal separator is a point; on a Czech
                        ' machine 4.5 would otherwise become "4,5" and split into two SQL values.
                        ' Only TImage and TSize travel as "?" placeholders.
                        sql = "Update TargetConf SET TImage=?, TSize=?, MaxSize=" & MAX_ROZMER_TERCE.ToString & ", CenterX=" & STRED_TERC_X.ToString & _
                        ", CenterY=" & STRED_TERC_Y.ToString & ", CoordRotation=" & Prehodit_Soradnice_Terce.ToString & _
                        ", TargetPrecision=" & PRESNOST.ToString(New System.Globalization.CultureInfo("en-US")) & _
                        ", BulletCalibre=" & Prumer_naboje.ToString(New System.Globalization.CultureInfo("en-US")) & _
                        ", HitIs=" & HitIs.ToString(New System.Globalization.CultureInfo("en-US")) & " WHERE ID>0"
                    Else
                        ' The insert keeps the same two placeholders in first position, so the
                        ' same parameter code below serves both statements.
                        sql = "Insert Into TargetConf (TImage, TSize, MaxSize, CenterX, CenterY, CoordRotation, TargetPrecision, BulletCalibre, HitIs) VALUES (?,?," & _
                        MAX_ROZMER_TERCE.ToString & "," & STRED_TERC_X.ToString & "," & STRED_TERC_Y.ToString & "," & Prehodit_Soradnice_Terce.ToString & _
                        "," & PRESNOST.ToString(New System.Globalization.CultureInfo("en-US")) & _
                        "," & Prumer_naboje.ToString(New System.Globalization.CultureInfo("en-US")) & _
                        "," & HitIs.ToString(New System.Globalization.CultureInfo("en-US")) & ")"
                    End If
                    da = Nothing
                    dt = Nothing

                    Dim cmd As OleDbCommand = New OleDbCommand(sql, con)
                    ' The image bytes come from IMG_DIR\TercImgFile, which must exist; a missing
                    ' file throws and is reported by the Catch.
                    fs = New FileStream(IMG_DIR & "\" & TercImgFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                    ' A VB array bound is the last index, so Length - 1 yields exactly Length
                    ' bytes; a zero-length file gives an empty array.
                    Dim data(CInt(fs.Length - 1)) As Byte
                    fs.Read(data, 0, data.Length)
                    ' OLE DB matches "?" placeholders by position, not by name, so TImage must be
                    ' added before TSize.
                    cmd.Parameters.Add("TImage", OleDbType.Binary, CInt(fs.Length)).Value = data
                    ' TSize is stored upper-cased in the database, while the text branch writes
                    ' velikosttercu as given.
                    cmd.Parameters.AddWithValue("TSize", velikosttercu.ToUpper())
                    cmd.ExecuteNonQuery()
                    ' Closing and clearing con and fs here leaves nothing for the Catch block to
                    ' close twice.
                    con.Close()
                    fs.Close()
                    cmd = Nothing
                    con = Nothing
                    fs = Nothing
                End If
            End If

            ' Text mode writes a one-row file next to savefile, named after its base name plus
            ' "_TargetConf.txt", the same name VytvorSchemaIni registers in schema.ini.
            If ext = ".txt" Or ext = ".TXT" Then
                ' File.Delete does not throw when the file is absent. Deleting first makes the
                ' append-mode writer below start from an empty file, so repeated saves do not
                ' stack rows.
                File.Delete(sPath & "\" & Path.GetFileNameWithoutExtension(savefile) & "_TargetConf.txt")
                Dim targetconffile As TextWriter = New StreamWriter(sPath & "\" & Path.GetFileNameWithoutExtension(savefile) & "_TargetConf.txt", True)
                ' The header row is required because the schema declares ColNameHeader=True; its
                ' order must match Col1..Col10.
                targetconffile.Write("ID" & vbTab & "TImage" & vbTab & "TSize" & vbTab & "MaxSize" & vbTab & "CenterX" & vbTab & "CenterY" & vbTab & "CoordRotation" & vbTab & "BulletCalibre" & vbTab & "TargetPrecision" & vbTab & "HitIs" & vbNewLine)
                ' ID is always 1 here, and TImage holds only the file name, which is why the image
                ' itself is copied beside the configuration below.
                targetconffile.Write("1" & vbTab & TercImgFile & vbTab & velikosttercu & vbTab & MAX_ROZMER_TERCE.ToString & vbTab & _
                STRED_TERC_X.ToString & vbTab & STRED_TERC_Y.ToString & vbTab & Prehodit_Soradnice_Terce.ToString & vbTab & Prumer_naboje.ToString(New System.Globalization.CultureInfo("en-US")) _
                & vbTab & PRESNOST.ToString(New System.Globalization.CultureInfo("en-US")) & vbTab & HitIs.ToString(New System.Globalization.CultureInfo("en-US")) & vbNewLine)
                targetconffile.Close()
                targetconffile = Nothing

                Dim img_src As String = IMG_DIR & "\" & TercImgFile
                Dim img_dest As String = sPath & "\" & TercImgFile
                ' Both paths are upper-cased before comparing so that saving into IMG_DIR itself,
                ' in any letter case, skips copying the file onto itself. Otherwise the copy
                ' overwrites an existing image of the same name.
                If img_src.ToUpper <> img_dest.ToUpper Then File.Copy(IMG_DIR & "\" & TercImgFile, sPath & "\" & TercImgFile, True)
            End If

            Return True
        Catch ex As Exception
            ' The database and the image file are closed. In text mode, a failure in the image copy
            ' leaves the new _TargetConf.txt in place.
            If Not IsNothing(con) Then con.Close()
            If Not IsNothing(fs) Then fs.Close()
            ' The user sees the localized message plus the exception text; the caller only gets
            ' False.
            MessageBox.Show(LNG.LoadString("SaveTargetConfErr", "Nastala chyba při ukládání konfigurace terče do databáze!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub zoomSlider_Scroll(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub



    ''' <summary>
    ''' Enter commits the edited text to the label and persists it under "LastName" through
    ''' WriteToIni, then swaps the label back in.
    ''' </summary>
    Private Sub txtJmeno_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtJmeno.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            '-- pride textbox s novym textem
            lblJmeno.Text = txtJmeno.Text
            WriteToIni("LastName", lblJmeno.Text)
            txtJmeno.Visible = False
            lblJmeno.Visible = True
        End If
        ' Escape only hides the editor and leaves the label's old text; the discarded text is
        ' replaced from the label on the next double-click.
        If txtJmeno.Visible And e.KeyCode = System.Windows.Forms.Keys.Escape Then
            txtJmeno.Visible = False
            lblJmeno.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the name swaps the label for a text box prefilled with the current name;
    ''' SelectAll lets typing replace it at once.
    ''' </summary>
    Private Sub lblJmeno_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblJmeno.DoubleClick
        txtJmeno.Text = lblJmeno.Text
        lblJmeno.Visible = False
        txtJmeno.Visible = True
        txtJmeno.Focus()
        txtJmeno.SelectAll()
    End Sub

    ''' <summary>
    ''' Losing focus cancels the edit without saving, like Escape. Because both LostFocus and Leave
    ''' fire, the Visible check makes whichever runs second do nothing.
    ''' </summary>
    Private Sub txtJmeno_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJmeno.LostFocus
        If txtJmeno.Visible = True Then
            txtJmeno.Visible = False
            lblJmeno.Visible = True
        End If
    End Sub

    Private Sub txtJmeno_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJmeno.Leave
        If txtJmeno.Visible = True Then
            txtJmeno.Visible = False
            lblJmeno.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Shows an on-screen preview of the same output the printer would receive; each preview page
    ''' is drawn through the PrintPage handler and Tiskni.
    ''' </summary>
    Private Sub menuPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPrintPreview.Click

        ' A missing template first opens the template chooser. The second check is needed because
        ' the user may cancel it, and Tiskni cannot draw without a template file.
        If Not System.IO.File.Exists(PrintTemplate) Then
            VybratTiskovouSablonu()
        End If
        If Not System.IO.File.Exists(PrintTemplate) Then
            MessageBox.Show(LNG.LoadString("txtSelectPrintTemplateErr", "Nejdříve musíte vybrat tiskovou šablonu!", LANG_ID), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Dim dlg As PrintPreviewDialog = New PrintPreviewDialog()

        ' Orientation and each margin are copied one by one from the page-setup dialog on every
        ' preview, so the latest page setup applies without the dialog's settings object being
        ' shared with the document.
        MyPrintDocument.DefaultPageSettings.Landscape = MyPageSetupDialog.PageSettings.Landscape
        MyPrintDocument.DefaultPageSettings.Margins.Left = MyPageSetupDialog.PageSettings.Margins.Left
        MyPrintDocument.DefaultPageSettings.Margins.Top = MyPageSetupDialog.PageSettings.Margins.Top
        MyPrintDocument.DefaultPageSettings.Margins.Right = MyPageSetupDialog.PageSettings.Margins.Right
        MyPrintDocument.DefaultPageSettings.Margins.Bottom = MyPageSetupDialog.PageSettings.Margins.Bottom

        dlg.Document = MyPrintDocument
        ' The preview leaves its own controller on the document; the old one is put back so that
        ' a later print reaches the printer.
        Dim controller As System.Drawing.Printing.PrintController = MyPrintDocument.PrintController
        dlg.ShowDialog()
        MyPrintDocument.PrintController = controller
        ' The preview dialog is created per click and disposed here; MyPrintDocument outlives it
        ' and is reused by the print command.
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Same template check and page-setting copy as the preview, but sends the document to the
    ''' printer picked in MyPrintDialog; cancelling that dialog prints nothing.
    ''' </summary>
    Private Sub menuDoPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuDoPrint.Click

        If Not System.IO.File.Exists(PrintTemplate) Then
            VybratTiskovouSablonu()
        End If
        If Not System.IO.File.Exists(PrintTemplate) Then
            MessageBox.Show(LNG.LoadString("txtSelectPrintTemplateErr", "Nejdříve musíte vybrat tiskovou šablonu!", LANG_ID), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        DestroryMyDocumentPrinter()
        If MyPrintDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' The chosen printer is applied first, and the page setup values are then copied
                ' onto the document's default page settings.
                MyPrintDocument.PrinterSettings = MyPrintDialog.PrinterSettings

                MyPrintDocument.DefaultPageSettings.Landscape = MyPageSetupDialog.PageSettings.Landscape
                MyPrintDocument.DefaultPageSettings.Margins.Left = MyPageSetupDialog.PageSettings.Margins.Left
                MyPrintDocument.DefaultPageSettings.Margins.Top = MyPageSetupDialog.PageSettings.Margins.Top
                MyPrintDocument.DefaultPageSettings.Margins.Right = MyPageSetupDialog.PageSettings.Margins.Right
                MyPrintDocument.DefaultPageSettings.Margins.Bottom = MyPageSetupDialog.PageSettings.Margins.Bottom

                ' Print raises PrintPage for each page; failures from printing or drawing outside
                ' Tiskni's own handler end up in this plain message box.
                MyPrintDocument.Print()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' HasMorePages is never set, so each print or preview job is a single page drawn entirely by
    ''' Tiskni.
    ''' </summary>
    Private Sub MyPrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage
        Tiskni(e, MyPrintDocument)
    End Sub

    ''' <summary>
    ''' Parses base-16 text and turns any failure into 0, e.g. "FF" gives 255 and "G1" gives 0.
    ''' </summary>
    Private Function HexToInt(ByVal str As String) As Integer
        Try
            Return Convert.ToInt32(str, 16)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Null or empty text returns defFont, and the literal "nothing" returns Nothing. Any other
    ''' text goes through the standard Font type converter, in the "Arial, 12pt, style=Bold" form it
    ''' understands, and unparsable text falls back to defFont.
    ''' </summary>
    Private Function GetFont(ByVal att As String, ByVal defFont As System.Drawing.Font) As System.Drawing.Font
        Try
            If Not (String.IsNullOrEmpty(att)) Then
                If att.Equals("nothing") Then Return Nothing
                Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Font))
                Return DirectCast(converter.ConvertFromString(att), Font)
            Else
                Return defFont
            End If
        Catch ex As Exception
            Return defFont
        End Try
    End Function

    ''' <summary>
    ''' Accepts "#RRGGBB" only: "#FF8000" yields r=255, g=128, b=0. A pair with a bad hex digit
    ''' becomes 0 through HexToInt, so "#ZZ0000" is black. Text too short to slice, such as "#FF",
    ''' throws and returns defColor, and characters after the seventh are ignored.
    ''' </summary>
    Private Function GetColor(ByVal att As String, ByVal defColor As System.Drawing.Color) As System.Drawing.Color
        Try
            If Not (String.IsNullOrEmpty(att)) Then
                If att.Substring(0, 1) = "#" Then
                    Dim rc, gc, bc As String
                    rc = att.Substring(1, 2)
                    gc = att.Substring(3, 2)
                    bc = att.Substring(5, 2)

                    Dim r As Integer = HexToInt(rc)
                    Dim g As Integer = HexToInt(gc)
                    Dim b As Integer = HexToInt(bc)
                    Return Drawing.Color.FromArgb(r, g, b)
                Else
                    Return defColor
                End If
            Else
                ' Empty or missing text yields Color.Empty, not defColor, so an element without a
                ' ForeColor attribute does not get the white default its caller passes.
                Return Drawing.Color.Empty
            End If
        Catch ex As Exception
            Return defColor
        End Try
    End Function

    ''' <summary>
    ''' Uses Integer.TryParse with the current culture, so "12.5" or "abc" return defInt instead of
    ''' rounding or throwing.
    ''' </summary>
    Private Function GetInt(ByVal att As String, ByVal defInt As Integer) As Integer
        Try
            If Not (String.IsNullOrEmpty(att)) Then
                Dim i As Integer
                If Integer.TryParse(att, i) Then
                    Return i
                Else
                    Return defInt
                End If
            Else
                Return defInt
            End If
        Catch ex As Exception
            Return defInt
        End Try
    End Function
    ''' <summary>
    ''' Only a decimal point is allowed, with no sign, spaces or thousands separators. "0.5" parses
    ''' under en-US; "0,5" fails there and then parses under cs-CZ as 0.5. "-1" fails both and
    ''' returns defDouble.
    ''' </summary>
    Private Function GetDouble(ByVal att As String, ByVal defDouble As Double) As Double
        Try
            If Not (String.IsNullOrEmpty(att)) Then
                Dim i As Double
                If Double.TryParse(att, Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("en-US"), i) Then
                    Return i
                Else
                    If Double.TryParse(att, Globalization.NumberStyles.AllowDecimalPoint, New System.Globalization.CultureInfo("cs-CZ"), i) Then
                        Return i
                    Else
                        Return defDouble
                    End If
                End If
            Else
                Return defDouble
            End If
        Catch ex As Exception
            Return defDouble
        End Try
    End Function


    ' tiskne pomoci XML sablony
    Public Sub Tiskni(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal pdoc As System.Drawing.Printing.PrintDocument)

        ' Runs before the template is read, on every page that is drawn.
        InitTiskDokumentu(pdoc)

        Dim reader As XmlTextReader = Nothing
        Try
            ' The template file is opened and parsed anew for each page printed or previewed.
            reader = New XmlTextReader(PrintTemplate)
            ' With no resolver, external DTDs and entities referenced by the template are not
            ' fetched.
            reader.XmlResolver = Nothing
            ' Only one element is pending at a time. Its flag says which kind it is, and the
            ' shared locals below hold its geometry, text, colors and font. An element without
            ' attributes keeps the previous element's values.
            Dim TercImage As String = ""
            Dim JeTerc As Boolean = False
            Dim JeZasahy As Boolean = False
            Dim JeName As Boolean = False
            Dim JeLabel As Boolean = False
            Dim JeTotTime As Boolean = False
            Dim JeTotScore As Boolean = False
            Dim JeDate As Boolean = False

            Dim xa As String
            Dim Text As String = ""
            Dim HorAlignment As String = ""
            Dim VerAlignment As String = ""
            Dim SFormat As String = ""
            ' This font is used only if a text element is flushed before any element has set
            ' myfont.
            Dim myfont As Drawing.Font = New Drawing.Font("Microsoft Sans Serif", 16, FontStyle.Regular)
            Dim NameColor As Color
            Dim HitBorderColor As Color
            Dim HitBorderWidth As Double
            Dim HitWidth As Double
            Dim Left As Integer
            Dim Top As Integer
            Dim Width As Integer
            Dim Height As Integer
            ' Reads every node in the template; text, comments and whitespace fall through the
            ' Select and are ignored.
            While reader.Read
                Select Case reader.NodeType
                    ' An end tag flushes the pending element. A self-closing tag such as <Name ...
                    ' /> produces no EndElement node, so it is drawn when the next start tag or
                    ' its parent's end tag is read.
                    Case XmlNodeType.EndElement
                        'vykresleni predchoziho prvku
                        If JeTerc Then
                            KresliTercTisk(e.Graphics, TercImage, Left, Top, Width, Height)
                            JeTerc = False
                        End If
                        If JeZasahy Then
                            Kresli_Zasahy_Tisk(e.Graphics, Left, Top, Width, Height, NameColor, HitBorderColor, HitBorderWidth, HitWidth)
                            JeZasahy = False
                        End If
                        If JeName Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeName = False
                        End If
                        If JeLabel Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeLabel = False
                        End If
                        If JeTotTime Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeTotTime = False
                        End If
                        If JeTotScore Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeTotScore = False
                        End If
                        If JeDate Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeDate = False
                        End If

                    ' A new start tag flushes the previous element first, so drawing always uses
                    ' the values read before the new tag overwrites them.
                    Case XmlNodeType.Element
                        ' Tag names are compared upper-cased, so "Date", "date" and "DATE" all
                        ' match.
                        xa = reader.Name.ToUpper()
                        'vykresleni predchoziho prvku
                        If JeTerc Then
                            KresliTercTisk(e.Graphics, TercImage, Left, Top, Width, Height)
                            JeTerc = False
                        End If
                        If JeZasahy Then
                            Kresli_Zasahy_Tisk(e.Graphics, Left, Top, Width, Height, NameColor, HitBorderColor, HitBorderWidth, HitWidth)
                            JeZasahy = False
                        End If
                        If JeName Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeName = False
                        End If
                        If JeLabel Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeLabel = False
                        End If
                        If JeTotTime Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeTotTime = False
                        End If
                        If JeTotScore Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeTotScore = False
                        End If
                        If JeDate Then
                            Kresli_Text_Tisk(e.Graphics, Left, Top, Width, Height, Text, NameColor, myfont, HorAlignment, VerAlignment)
                            JeDate = False
                        End If

                        ' DATE draws the current time, formatted with the Format attribute when it
                        ' is non-empty. An invalid format string throws and stops the page through
                        ' the Catch below.
                        If xa.Equals("DATE") Then
                            JeDate = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)
                                SFormat = reader.GetAttribute("Format")
                                If Not IsNothing(SFormat) Then
                                    If SFormat.Length > 0 Then
                                        Text = Now.ToString(SFormat)
                                    Else
                                        Text = Now.ToString()
                                    End If
                                Else
                                    Text = Now.ToString()
                                End If
                                s = reader.GetAttribute("ForeColor")
                                ' Text elements default to white text and to an 8-point bold Arial
                                ' font when their attributes are absent.
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("Font")

                                Dim f As Font
                                f = New Font("Arial", 8, FontStyle.Bold)
                                myfont = GetFont(s, f)
                                HorAlignment = reader.GetAttribute("HorAlignment")
                                VerAlignment = reader.GetAttribute("VerAlignment")
                            End If
                        End If
                        ' TOTSCORE sums the points of every non-null entry in ZASAHY, each
                        ' truncated to one decimal first: 9.87 becomes 98.7, then 98, then 9.8, so
                        ' a sum of 9.87 and 10.04 prints as 19.8.
                        If xa.Equals("TOTSCORE") Then
                            JeTotScore = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)

                                SFormat = reader.GetAttribute("Format")

                                Dim Total As Single = 0

                                If Not IsNothing(ZASAHY) Then
                                    For i As Integer = 0 To ZASAHY.Length - 1
                                        If Not IsNothing(ZASAHY(i)) Then
                                            Total = Total + System.Math.Truncate(ZASAHY(i).points * 10) / 10
                                        End If
                                    Next
                                End If

                                If Not IsNothing(SFormat) Then
                                    If SFormat.Length > 0 Then
                                        Text = Total.ToString(SFormat)
                                    Else
                                        Text = Total.ToString()
                                    End If
                                Else
                                    Text = Total.ToString()
                                End If
                                s = reader.GetAttribute("ForeColor")
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("Font")

                                Dim f As Font
                                f = New Font("Arial", 8, FontStyle.Bold)
                                myfont = GetFont(s, f)
                                HorAlignment = reader.GetAttribute("HorAlignment")
                                VerAlignment = reader.GetAttribute("VerAlignment")
                            End If
                        End If
                        ' TOTTIME shows the cas of the last entry in ZASAHY passed through
                        ' Double2Time; with ZASAHY or its last entry being Nothing, 0 is passed
                        ' instead.
                        If xa.Equals("TOTTIME") Then
                            JeTotTime = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)

                                Dim LastCas As Long = 0

                                If Not IsNothing(ZASAHY) Then
                                    If Not IsNothing(ZASAHY(ZASAHY.Length - 1)) Then
                                        LastCas = ZASAHY(ZASAHY.Length - 1).cas
                                    End If
                                End If
                                Text = Double2Time(LastCas)
                                s = reader.GetAttribute("ForeColor")
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("Font")

                                Dim f As Font
                                f = New Font("Arial", 8, FontStyle.Bold)
                                myfont = GetFont(s, f)
                                HorAlignment = reader.GetAttribute("HorAlignment")
                                VerAlignment = reader.GetAttribute("VerAlignment")
                            End If
                        End If

                        If xa.Equals("NAME") Then
                            JeName = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)
                                ' NAME prints whatever the label currently shows, including a name
                                ' just edited inline.
                                Text = lblJmeno.Text
                                s = reader.GetAttribute("ForeColor")
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("Font")

                                Dim f As Font
                                f = New Font("Arial", 8, FontStyle.Bold)
                                myfont = GetFont(s, f)
                                HorAlignment = reader.GetAttribute("HorAlignment")
                                VerAlignment = reader.GetAttribute("VerAlignment")
                            End If
                        End If
                        ' LABEL prints the fixed Text attribute; when it is missing, Text is
                        ' Nothing.
                        If xa.Equals("LABEL") Then
                            JeLabel = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)
                                s = reader.GetAttribute("Text")
                                Text = s
                                s = reader.GetAttribute("ForeColor")
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("Font")
                                Dim f As Font
                                f = New Font("Arial", 8, FontStyle.Bold)
                                myfont = GetFont(s, f)
                                HorAlignment = reader.GetAttribute("HorAlignment")
                                VerAlignment = reader.GetAttribute("VerAlignment")
                            End If
                        End If

                        If xa.Equals("SHOTS") Then
                            JeZasahy = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)
                                ' SHOTS positions are given as the centre of the area and turned
                                ' into a top-left corner: Left 100 with Width 50 gives 75. CInt
                                ' rounds halves to even, so 10 - 3/2 = 8.5 gives 8.
                                Left = CInt(Left - Width / 2)
                                Top = CInt(Top - Height / 2)

                                s = reader.GetAttribute("ForeColor")
                                NameColor = GetColor(s, Color.White)
                                s = reader.GetAttribute("BorderColor")
                                HitBorderColor = GetColor(s, Color.Black)
                                s = reader.GetAttribute("BorderWidth")
                                ' Border width defaults to 0.5 and hit width to -1; both are
                                ' passed unchanged to Kresli_Zasahy_Tisk. SHOTS sets no text or
                                ' font, so those locals keep earlier values.
                                HitBorderWidth = GetDouble(s, 0.5)
                                s = reader.GetAttribute("HitWidth")
                                HitWidth = GetDouble(s, -1)
                            End If
                        End If

                        ' TARGET uses Left and Top as the top-left corner, unlike SHOTS. A missing
                        ' or empty Image attribute keeps the image from an earlier TARGET, or ""
                        ' if there was none.
                        If xa.Equals("TARGET") Then
                            JeTerc = True
                            If reader.HasAttributes Then
                                Dim s As String
                                s = reader.GetAttribute("Image")
                                If Not (String.IsNullOrEmpty(s)) Then
                                    TercImage = s
                                End If
                                s = reader.GetAttribute("Left")
                                Left = GetInt(s, 0)
                                s = reader.GetAttribute("Top")
                                Top = GetInt(s, 0)
                                s = reader.GetAttribute("Width")
                                Width = GetInt(s, 0)
                                s = reader.GetAttribute("Height")
                                Height = GetInt(s, 0)
                            End If
                        End If
                End Select
            End While
        Catch ex As Exception
            ' Any exception ends the rest of the template for this page; whatever was already
            ' drawn stays, and the message appears once per page drawn.
            MessageBox.Show(LNG.LoadString("PrintTargetErr", "Chyba v konfiguračním souboru pro tisk!", LANG_ID) & vbNewLine & vbNewLine & ex.Message.ToString(), LNG.LoadString("ATarget", "ATarget", LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The reader is closed on both the normal and the error path, which releases the
            ' template file before the next page reopens it.
            If Not IsNothing(reader) Then reader.Close()
        End Try

    End Sub

End Class
