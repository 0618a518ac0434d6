' Loads a tab-separated table of interface texts and puts its texts on forms. MainForm must be set
' first. LoadAllString reads the file lang.txt from MainForm.LANG_DIR into LANG, one row per line.
' Column 0 of each row is a key, and the other columns hold one text per language number.
' LoadString looks up a key and returns the column for the chosen language, or the given default.
' LoadResStrings applies LoadString to a form and its controls, keyed by their Name.
#Region " MULTIJAZYCNOST_LANG "
Public Class CLang
    Friend MainForm As ATarget
    Structure S_LANG
        ''' <summary>
        ''' One line of the text file split at its tabs: element 0 is the key, and each later
        ''' element is that key's text in one language.
        ''' </summary>
        Dim langstring() As String
    End Structure

    Public LANG() As S_LANG
    ''' <summary>
    ''' Number of lines counted by LoadAllString; LoadString searches rows 1 up to MaxTexts - 1.
    ''' </summary>
    Private MaxTexts As Integer

    Public Function LoadString(ByVal id As String, ByVal strDefault As String, ByVal lang_id As Integer) As String
        Dim i As Integer
        Dim vystup As String
        ' Row 0 is skipped, so the file's first line never serves as a key.
        i = 1
        vystup = strDefault
        Try
            While i < MaxTexts
                If LANG(i).langstring(0) = id Then
                    ' lang_id picks the column, so lang_id 2 returns the third field of the
                    ' matching line.
                    vystup = LANG(i).langstring(lang_id)
                    Exit While
                End If
                i = i + 1
            End While
        Catch ex As System.NullReferenceException
            vystup = strDefault
        Catch ex As System.IndexOutOfRangeException
            vystup = strDefault
        End Try
        LoadString = vystup
    End Function

    ''' <summary>
    ''' Counts a line's fields, for use as Split's limit: the tabs, plus one when text follows the
    ''' last tab. For "a&lt;tab&gt;b&lt;tab&gt;c" the tabs at 1 and 3 give 2, and the "c" after
    ''' index 3 adds one, so the result is 3.
    ''' </summary>
    Public Function KolikJeTab(ByVal radek As String)
        Dim Tabs As Integer
        Dim ZnakZac As Integer
        Dim Zac As Integer
        Tabs = 0
        ZnakZac = 0
        Zac = radek.IndexOf(vbTab, ZnakZac)
        While Zac > -1
            Tabs = Tabs + 1
            ZnakZac = Zac + 1
            If ZnakZac > radek.Length Then Exit While
            Zac = radek.IndexOf(vbTab, ZnakZac)
            If Zac < 0 And ZnakZac < radek.Length Then Tabs = Tabs + 1
        End While
        KolikJeTab = Tabs
    End Function

    Public Sub LoadAllString()
        Dim fil As Integer
        Dim line As String
        Dim i As Integer
        i = 0
        Try


            fil = FreeFile()
            ' The first pass only counts lines, to size LANG.
            FileOpen(fil, MainForm.LANG_DIR & "\lang.txt", OpenMode.Input)
            While (Not EOF(fil))
                line = LineInput(fil)
                MaxTexts = MaxTexts + 1
            End While
            ' Goes back to the first byte for the second pass, which stores each line in order
            ' from row 0.
            Seek(fil, 1)
            ' ReDim gives MaxTexts + 1 rows, one more than there are lines.
            ReDim LANG(MaxTexts)
            While (Not EOF(fil))
                line = LineInput(fil)
                LANG(i).langstring = Split(line, vbTab, KolikJeTab(line), CompareMethod.Text)
                i = i + 1
            End While
            FileClose(fil)

        Catch er As IO.EndOfStreamException
            ' Rows read before the failure stay in LANG.
            MsgBox("Poškozený soubor s texty", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ATarget")
            FileClose(fil)
        Catch er As IO.FileNotFoundException
            MsgBox("Chybí soubor s texty" & MainForm.LANG_DIR & "\lang.txt", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ATarget")
        Catch er As IO.DirectoryNotFoundException
            MsgBox("Cesta k souboru s texty nebyla nalezena: " & MainForm.LANG_DIR & "\lang.txt", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ATarget")
        End Try

    End Sub

    ''' <summary>
    ''' Walks the form's controls four levels deep; controls nested deeper keep their text.
    ''' </summary>
    Public Sub LoadResStrings(ByVal frm As Form, ByVal id As Integer)
        Dim ctl As Integer
        Dim ctli As Integer
        Dim ctlii As Integer
        Dim ctliii As Integer

        Dim sNewCaption As String

        For ctl = 0 To frm.Controls.Count - 1
            sNewCaption = LoadString(frm.Controls.Item(ctl).Name, frm.Controls.Item(ctl).Text, id)
            ' Controls whose text is empty stay empty, so containers get no caption from the
            ' table.
            If frm.Controls.Item(ctl).Text <> "" Then frm.Controls.Item(ctl).Text = sNewCaption

            If frm.Controls.Item(ctl).Controls.Count > 0 Then
                For ctli = 0 To frm.Controls.Item(ctl).Controls.Count - 1
                    sNewCaption = LoadString(frm.Controls.Item(ctl).Controls.Item(ctli).Name, frm.Controls.Item(ctl).Controls.Item(ctli).Text, id)
                    If frm.Controls.Item(ctl).Controls.Item(ctli).Text <> "" Then frm.Controls.Item(ctl).Controls.Item(ctli).Text = sNewCaption

                    If frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Count > 0 Then
                        For ctlii = 0 To frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Count - 1

                            sNewCaption = LoadString(frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Name, frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Text, id)
                            If frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Text <> "" Then frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Text = sNewCaption

                            If frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Count > 0 Then
                                For ctliii = 0 To frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Count - 1
                                    sNewCaption = LoadString(frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Item(ctliii).Name, frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Item(ctliii).Text, id)
                                    If frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Item(ctliii).Text <> "" Then frm.Controls.Item(ctl).Controls.Item(ctli).Controls.Item(ctlii).Controls.Item(ctliii).Text = sNewCaption
                                Next
                            End If

                        Next
                    End If
                Next
            End If
        Next

        ' The form's caption is replaced even when it is empty, keyed by the form's Name.
        frm.Text = LoadString(frm.Name, frm.Text, id)
    End Sub

End Class
#End Region
