' Shows recorded shooting hits from an Access .mdb file or from a tab-delimited text table read
' through the Jet OLE DB provider: a four-level tree sits on the left, and a target picture with a
' hit grid sits on the right. The tree is filled lazily. Roots are distinct days, and selecting a
' node queries the database for its children: places, then session start times, then rounds.
' Selecting a round reads its hits into the ZASAHY array and the TabZasahy grid in the same calls,
' so grid row i and array element i are appended together. Painting scales those hit coordinates
' from target units to the square picture box sized by ResizeForm, using the target settings
' loaded by NactiTercZDB. Date bounds in queries are written as Jet #MM/dd/yyyy hh:mm:ss tt#
' literals in the en-US culture, the text variant needs schema.ini written before its first query,
' and the delete menus remove rows and then reload the tree.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.IO

Public Class DlgViewer

    ''' <summary>
    ''' One hit prepared for drawing. PridejZasah has already shifted x and y from the stored sensor
    ''' coordinates to offsets from the target's top-left corner, in target units. cas holds the hit
    ''' time, and -1 marks a field that has not been filled yet.
    ''' </summary>
    Public Class S_Zasah
        Public x As Integer = -1
        Public y As Integer = -1
        Public cas As Long = -1
    End Class

    Public Declare Auto Function GetSystemMetrics Lib "user32.dll" (ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' Must be assigned by the creator before the form loads. Load reads window geometry, ini
    ''' values, language strings and database settings from it, and painting reads the hit-circle
    ''' settings from it.
    ''' </summary>
    Friend MainForm As ATarget

    Private Const SM_CYCAPTION As Integer = 4
    Private Const SM_CYMENU As Integer = 15
    'hodnota pro horizontální velikost rámu
    Private Const SM_CXFRAME As Integer = 32
    'hodnota pro vertikální velikost rámu
    Private Const SM_CYFRAME As Integer = 33
    'absolutní délka terče
    Dim DELKA1 As Integer
    'přepočet souřadnic na terč
    Dim PREPOCET_SOUR_X As Double
    ''' <summary>
    ''' Both scale factors are recomputed at every paint as DELKA1 divided by the target size in
    ''' target units (TSize / TargetPrecision), so they are always equal. For example, a 320-pixel
    ''' square with TSize 160 and precision 1 gives 2 pixels per unit.
    ''' </summary>
    Dim PREPOCET_SOUR_Y As Double
    'jméno databáze do které se zapisuje
    Public SAVE_DB_FILE As String
    'jméno mdw souboru s uživateli nastaveni pro databazi
    Public SAVE_MDW_FILE As String
    'jméno uživatele do mdb funkce
    Public SAVE_MDW_NAME As String
    'heslo uživatele do mdb funkce
    Public SAVE_MDW_PASS As String
    'umístění dělící hranice mezi panelem stromu a ostatními panely
    Private VertSplitterLeft As Integer
    'umístění dělící hranice v panelu terče a tabulky
    Private VertSplitterRight As Integer
    'pole pro uložení zásahů pro jedno kolo
    Dim ZASAHY() As S_Zasah
    'proměnná pro uložení určení vybraného zásahu
    Private VYBRANY_ZASAH As Integer
    'X-ová hodnota středu terče
    Private STRED_TERC_X As Integer
    'Y-ová hodnota středu terče
    Private STRED_TERC_Y As Integer
    'velikost terče
    Private ROZMER_TERCE As Integer
    'maximální velikost terče
    Private MAX_ROZMER_TERCE As Integer
    'průměr použitého náboje
    Private Prumer_naboje As Double
    'hodnota určující otočení souřadnic
    Dim Prehodit_Soradnice_Terce As Integer
    'přesnost terče
    Private PRESNOST As Double
    'obarvení pole ve stromu před jeho opuštěním
    Private TVSelectedNode As System.Windows.Forms.TreeNode

    ''' <summary>
    ''' The picture is disposed before closing so the GDI+ image, and the file lock held by an image
    ''' taken from Image.FromFile, are released at once instead of at collection.
    ''' </summary>
    Private Sub MenuViewerEnd_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MenuViewerEnd.Click

        If Not IsNothing(pbTarget.Image) Then
            pbTarget.Image.Dispose()
            pbTarget.Image = Nothing
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Load sizes the window, restores the splitter and column layout from the ini file, builds the
    ''' grid columns, sets default target settings and then opens the configured database. The grid
    ''' columns must exist before LoadTabResString runs, and the defaults must be set before
    ''' OtevriDatabazi so that a database without a TargetConf row still has usable values.
    ''' </summary>
    Private Sub DlgViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim j As Integer
        Dim sPom As String
        Dim cHodnota As String

        'umístění formuláře podle hlavního formuláře
        'pokud je mainform maximalizován přizpůsobím umístění a velikost

        If MainForm.WindowState = FormWindowState.Maximized Then
            ' A maximized main form gives the viewer the screen origin; otherwise the viewer is
            ' placed over the main form. In both cases it copies the main form's size.
            Me.Left = 0
            Me.Top = 0
        Else
            Me.Left = MainForm.Left
            Me.Top = MainForm.Top
        End If
        Me.Width = MainForm.Width
        Me.Height = MainForm.Height

        ' Splitter positions come from the ini file with 153 and 539 as defaults. A non-numeric
        ' stored value leaves the field at its initial 0.
        cHodnota = MainForm.ReadFromIni("VertSplitterViewerLeft", "153")
        If IsNumeric(cHodnota) Then
            VertSplitterLeft = cHodnota
        End If
        cHodnota = MainForm.ReadFromIni("VertSplitterViewerRight", "539")
        If IsNumeric(cHodnota) Then
            VertSplitterRight = cHodnota
        End If

        'přemístění dělící svislé linky 
        SplitContainer1.SplitterDistance = VertSplitterLeft
        ' The splitters are moved before ResizeForm runs, so the target square is computed from
        ' the final panel size.
        SplitContainer2.SplitterDistance = VertSplitterRight

        'načtu resourcy podle zvoleného jazyka
        MainForm.LNG.LoadResStrings(Me, MainForm.LANG_ID)

        ResizeForm()
        'načtu resourcy
        LoadMenuResString()

        ' Users cannot add or delete rows, and at most one row can be selected. This lets
        ' TabZasahy_SelectionChanged map a single selected row index to VYBRANY_ZASAH.
        TabZasahy.AllowUserToAddRows = False
        TabZasahy.AllowUserToDeleteRows = False
        TabZasahy.RowHeadersVisible = False
        TabZasahy.MultiSelect = False

        '--------------------------------------------------------
        'vytvořím si tabulku - sloupce
        TabZasahy.Columns.Add("ColV0", "Řádek")
        TabZasahy.Columns.Add("ColV1", "Zásah")
        TabZasahy.Columns.Add("ColV2", "Skóre")
        TabZasahy.Columns.Add("ColV3", "Čas")
        TabZasahy.Columns.Add("ColV4", "Čas zásahu")
        TabZasahy.Columns.Add("ColV5", "Číslo zbraně")
        ' The X/Y columns exist only when coordinate display is on. LoadTabResString and
        ' PridejZasah test the same option, so the header count and the cells added per row match
        ' the column count.
        If MainForm.Zobrazit_Soradnice_zasahu > 0 Then
            TabZasahy.Columns.Add("ColV6", "Zásah X")
            TabZasahy.Columns.Add("ColV7", "Zásah Y")
        End If
        '--------------------------------------------------------
        'načtu resourcy
        LoadTabResString()
        'načtu resourcy
        LoadTVResString()

        'pokud jsou uloženy sloupce v ini souboru načtu jim šířku
        For i = 0 To TabZasahy.ColumnCount - 1
            ' Column widths are read from keys ColV0, ColV1, … with 100 as the fallback for a
            ' missing or non-numeric value. FormClosing writes the same keys back.
            sPom = "ColV" & i.ToString
            cHodnota = MainForm.ReadFromIni(sPom, "100")
            If IsNumeric(cHodnota) Then
                j = cHodnota
            Else
                j = 100
            End If
            TabZasahy.Columns(i).Width = j
        Next

        tvSeznam.ImageList = ImageListTV
        'načtu databázi vzhledem k typu databáze
        SAVE_DB_FILE = ""
        ' The text setting is checked after the MDB setting, so when both flags are 1 the text
        ' file is the one opened.
        If MainForm.UkladatMDBData = 1 Then
            SAVE_DB_FILE = MainForm.SAVE_MDB_FILE
        End If
        If MainForm.UkladatTXTData = 1 Then
            SAVE_DB_FILE = MainForm.SAVE_TXT_FILE
        End If

        ' The workgroup file, user name and password are only used when OpenMdbConnection builds
        ' an .mdb connection string.
        SAVE_MDW_FILE = MainForm.SAVE_MDW_FILE
        SAVE_MDW_NAME = MainForm.SAVE_MDW_NAME
        SAVE_MDW_PASS = MainForm.SAVE_MDW_PASS

        ' These defaults describe a 160-unit target centred at 80,80 with a 4.5 calibre and
        ' precision 1. With them, the shift in PridejZasah is zero. They stay in force when
        ' NactiTercZDB finds no configuration row or fails before assigning.
        ROZMER_TERCE = 160
        MAX_ROZMER_TERCE = 160
        STRED_TERC_X = 80
        STRED_TERC_Y = 80
        Prehodit_Soradnice_Terce = 0
        Prumer_naboje = 4.5
        PRESNOST = 1.0

        'pokud existuje databáze plním strom a nechám zobrazit první body
        If SAVE_DB_FILE.Length > 0 Then

            ' OtevriDatabazi fills the tree and selects its first reachable node, which through
            ' AfterSelect may already paint the first round.
            OtevriDatabazi()

            ' Both delete menus depend on whether at least one day node was produced; an empty
            ' database disables them.
            If tvSeznam.Nodes.Count > 0 Then
                MenuViewerDeleteSelDB.Enabled = True
                MenuViewerDeleteDB.Enabled = True
            Else
                MenuViewerDeleteSelDB.Enabled = False
                MenuViewerDeleteDB.Enabled = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Each menu caption is looked up in the language table with a Czech fallback. A failure shows
    ''' one message, and the captions after the failing one keep their designer text.
    ''' </summary>
    Private Sub LoadMenuResString()
        Try
            MenuViewerFile.Text = MainForm.LNG.LoadString("MenuViewerFile", _
            "&Soubor", MainForm.LANG_ID)
            MenuViewerEnd.Text = MainForm.LNG.LoadString("MenuViewerEnd", _
            "&Ukončit prohlížeč", MainForm.LANG_ID)
            MenuViewerOpenDB.Text = MainForm.LNG.LoadString("MenuViewerOpenDB", _
            "&Otevřít databázi", MainForm.LANG_ID)
            MenuViewerTXTDB.Text = MainForm.LNG.LoadString("MenuViewerTXTDB", _
            "&Textový soubor...", MainForm.LANG_ID)
            MenuViewerPropDB.Text = MainForm.LNG.LoadString("MenuViewerPropDB", _
            "&Vlastnosti databáze...", MainForm.LANG_ID)
            MenuViewerMDBDB.Text = MainForm.LNG.LoadString("MenuViewerMDBDB", _
            "&MDB soubor...", MainForm.LANG_ID)
            MenuViewerDeleteDB.Text = MainForm.LNG.LoadString("MenuViewerDeleteDB", _
            "V&ymazat databázi", MainForm.LANG_ID)
            MenuViewerDeleteSelDB.Text = MainForm.LNG.LoadString("MenuViewerDeleteSelDB", _
            "Vy&mazat výběr z databáze", MainForm.LANG_ID)
            MenuViewerChanegImg.Text = MainForm.LNG.LoadString("MenuViewerChanegImg", _
           "&Změnit obrázek...", MainForm.LANG_ID)
            MenuViewerTarget.Text = MainForm.LNG.LoadString("MenuViewerTarget", _
           "&Terč", MainForm.LANG_ID)
        Catch ex As Exception
            MsgBox("Error in LoadMenuResString: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Headers are set by column position, so this must run after the columns are created in Load.
    ''' The positions must also follow the cell order that PridejZasah uses when building a row.
    ''' </summary>
    Private Sub LoadTabResString()
        Try
            TabZasahy.Columns(0).HeaderText = MainForm.LNG.LoadString("PoradoveCislo", _
           "Řádek", MainForm.LANG_ID)
            TabZasahy.Columns(1).HeaderText = MainForm.LNG.LoadString("HitNoHit", _
           "Zásah", MainForm.LANG_ID)
            TabZasahy.Columns(2).HeaderText = MainForm.LNG.LoadString("NumOfPoints", _
           "Skóre", MainForm.LANG_ID)
            TabZasahy.Columns(3).HeaderText = MainForm.LNG.LoadString("HitTimeDiff", _
           "Čas", MainForm.LANG_ID)
            TabZasahy.Columns(4).HeaderText = MainForm.LNG.LoadString("HitTime", _
           "Čas zásahu", MainForm.LANG_ID)
            TabZasahy.Columns(5).HeaderText = MainForm.LNG.LoadString("GunNo", _
           "Číslo zbraně", MainForm.LANG_ID)
            If MainForm.Zobrazit_Soradnice_zasahu > 0 Then
                TabZasahy.Columns(6).HeaderText = MainForm.LNG.LoadString("HitX", _
               "Zásah X", MainForm.LANG_ID)
                TabZasahy.Columns(7).HeaderText = MainForm.LNG.LoadString("HitY", _
               "Zásah Y", MainForm.LANG_ID)
            End If
        Catch ex As Exception
            MsgBox("Error in LoadTabResString: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws every loaded hit as a filled circle whose size matches the bullet calibre at the
    ''' current scale. Unselected hits are blue, and the hit at VYBRANY_ZASAH is red.
    ''' </summary>
    Private Sub Kresli_Zasahy(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        Dim i As Integer ' pomocná při vykreslování 
        Dim pen1 As Pen
        Dim Vx As Integer ' vypočítaná pozice X
        Dim Vy As Integer ' vypočítaná pozice Y
        Dim solidbrush As SolidBrush
        Dim sbr_vybrany_zasah As SolidBrush
        Dim PomX As Integer ' zaokrouhlené souřadnice X
        Dim PomY As Integer ' zaokrouhlené souřadnice Y
        Dim PomX_orig As Double ' souřadnice pomocné x
        Dim PomY_orig As Double ' souřadnice pomocné y
        Dim PRUMER_VTERCI As Integer ' průměr zásahu v měřítku na terči

        g = e.Graphics()
        ' ZASAHY is Nothing before any round is loaded and after VynulujZasahy, and then nothing
        ' is drawn.
        If IsNothing(ZASAHY) Then
            Exit Sub
        End If

        pen1 = New Pen(System.Drawing.Color.Red, 1)
        ' The circle diameter works out to DELKA1 × BulletCalibre / TSize, because the precision
        ' cancels. For example, 320 px, 4.5 and 160 give 320 / 35.56 = 9 pixels, rounded on
        ' assignment to the Integer.
        PRUMER_VTERCI = DELKA1 / (ROZMER_TERCE / PRESNOST / (Prumer_naboje / PRESNOST))
        solidbrush = New SolidBrush(System.Drawing.Color.Blue)
        sbr_vybrany_zasah = New SolidBrush(System.Drawing.Color.Red)
        ' The scale factors are recalculated here rather than in ResizeForm because they also
        ' depend on the target settings, which change when another database is opened.
        PREPOCET_SOUR_X = (DELKA1 / (ROZMER_TERCE / PRESNOST))
        PREPOCET_SOUR_Y = (DELKA1 / (ROZMER_TERCE / PRESNOST))
        'vykreslení nezvolených bodů
        For i = 0 To ZASAHY.Length - 1
            PomX_orig = (ZASAHY(i).x) * PREPOCET_SOUR_X
            PomY_orig = (ZASAHY(i).y) * PREPOCET_SOUR_Y

            ' CoordRotation mirrors the mapped point inside the picture box. 1 flips both axes, 2
            ' flips only X, 3 flips only Y, and 0 or any other value leaves the point as it is.
            ' For example, with a 301-pixel box and case 2, x = 75 becomes 226.
            Select Case Prehodit_Soradnice_Terce
                Case 0
                    PomX = PomX_orig
                    PomY = PomY_orig
                Case 1
                    PomX = (pbTarget.Width) - PomX_orig
                    PomY = (pbTarget.Height) - PomY_orig
                Case 2
                    PomX = (pbTarget.Width) - PomX_orig
                    PomY = PomY_orig
                Case 3
                    PomX = PomX_orig
                    PomY = (pbTarget.Height) - PomY_orig
                Case Else
                    PomX = PomX_orig
                    PomY = PomY_orig
            End Select

            ' Subtracting half the diameter turns the hit centre into the top-left corner that
            ' FillEllipse expects; the Integer assignment rounds the result.
            Vx = PomX - (PRUMER_VTERCI / 2)
            Vy = PomY - (PRUMER_VTERCI / 2)
            ' The selected hit is skipped here, so it is not drawn twice with a blue circle under
            ' the red one.
            If i <> VYBRANY_ZASAH Then
                g.FillEllipse(solidbrush, Vx, Vy, PRUMER_VTERCI, PRUMER_VTERCI)
            End If
        Next
        'vykreslení přebarvení vybraného zásahu pokud nějaký je
        If VYBRANY_ZASAH > -1 Then
            ' The selected hit goes through the same mapping and is painted last, so it lies above
            ' any overlapping blue dot. VYBRANY_ZASAH must index an existing element of ZASAHY at
            ' this point.
            PomX_orig = (ZASAHY(VYBRANY_ZASAH).x) * PREPOCET_SOUR_X
            PomY_orig = (ZASAHY(VYBRANY_ZASAH).y) * PREPOCET_SOUR_Y

            Select Case Prehodit_Soradnice_Terce
                Case 0
                    PomX = PomX_orig
                    PomY = PomY_orig
                Case 1
                    PomX = (pbTarget.Width) - PomX_orig
                    PomY = (pbTarget.Height) - PomY_orig
                Case 2
                    PomX = (pbTarget.Width) - PomX_orig
                    PomY = PomY_orig
                Case 3
                    PomX = PomX_orig
                    PomY = (pbTarget.Height) - PomY_orig
                Case Else
                    PomX = PomX_orig
                    PomY = PomY_orig
            End Select

            Vx = PomX - (PRUMER_VTERCI / 2)
            Vy = PomY - (PRUMER_VTERCI / 2)
            g.FillEllipse(sbr_vybrany_zasah, Vx, Vy, PRUMER_VTERCI, PRUMER_VTERCI)
        End If
        pen1.Dispose()
        solidbrush.Dispose()
        sbr_vybrany_zasah.Dispose()
    End Sub

    ''' <summary>
    ''' Makes the target picture the largest square that fits the right-hand top panel and centres
    ''' it there. DELKA1, computed here, is the pixel length that all scaling in painting uses.
    ''' </summary>
    Private Sub ResizeForm()

        Dim vysota As Integer
        Dim sirka As Integer
        Dim rozdil As Integer
        Dim rozdil2 As Integer

        vysota = SplitContainer2.Panel1.Height
        sirka = SplitContainer2.Panel1.Width

        'vypočtu velikost terče pro daný panel dle aktuálních rozměrů
        If sirka > vysota Then
            DELKA1 = vysota
        Else
            DELKA1 = sirka
        End If
        ' A collapsed panel can report a negative size; clamping keeps the picture box size
        ' non-negative.
        If DELKA1 < 0 Then DELKA1 = 0

        'napozicuju terč
        rozdil = (SplitContainer2.Panel1.Width - DELKA1) / 2
        ' For example, a 500 × 300 panel gives DELKA1 = 300, a left offset of 100 and a top offset
        ' of 0. The Integer assignment rounds odd differences.
        rozdil2 = (SplitContainer2.Panel1.Height - DELKA1) / 2

        pbTarget.Left = rozdil
        pbTarget.Top = rozdil2
        ' The box is one pixel larger than DELKA1, so a point mapped exactly to coordinate DELKA1
        ' is still inside it.
        pbTarget.Width = DELKA1 + 1
        pbTarget.Height = DELKA1 + 1

    End Sub

    ''' <summary>
    ''' Opens whatever SAVE_DB_FILE names. It loads the target settings, rebuilds the day nodes and
    ''' then expands the first branch down to the first round where each level exists.
    ''' </summary>
    Private Sub OtevriDatabazi()

        If JeMDB_TXT() = 2 Then
            ' The Jet text driver reads column names and types from schema.ini, so the file is
            ' written before any query on a text database.
            VytvorSchemaIni(Path.GetFileName(SAVE_DB_FILE), Path.GetDirectoryName(SAVE_DB_FILE))
        End If
        Text = MainForm.LNG.LoadString("DlgViewer", "Prohlížeč", MainForm.LANG_ID) & " - [" & SAVE_DB_FILE & "]"
        ' Target settings are loaded before the tree is built, so the first round painted through
        ' AfterSelect already uses this database's scale and image.
        NactiTercZDB()
        ' Each level fills only the first node of the level above. The deepest node reached is
        ' selected, and nothing is selected when no day exists.
        If NaplnLevyPanel() = 1 Then 'pokud se podaří naplnit treeview
            'strom není prázdný
            If NaplnLevyPanelShootPlace(tvSeznam.Nodes(0)) = 1 Then
                tvSeznam.Nodes(0).Expand()
                If NaplnLevyPanelActCas(tvSeznam.Nodes(0).Nodes(0)) = 1 Then
                    tvSeznam.Nodes(0).Nodes(0).Expand()
                    If NaplnLevyPanelKolo(tvSeznam.Nodes(0).Nodes(0).Nodes(0)) = 1 Then
                        tvSeznam.Nodes(0).Nodes(0).Nodes(0).Expand()
                        ' Setting SelectedNode raises AfterSelect. For a round node this loads the
                        ' hits into the grid and picture, and for the fallback levels it refills
                        ' that node's children.
                        tvSeznam.SelectedNode = tvSeznam.Nodes(0).Nodes(0).Nodes(0).Nodes(0)
                    Else 'pokud nejsou žádná kola vyberu čas
                        tvSeznam.SelectedNode = tvSeznam.Nodes(0).Nodes(0).Nodes(0)
                    End If
                Else 'pokud nejsou žádné časy vyberu místo
                    tvSeznam.SelectedNode = tvSeznam.Nodes(0).Nodes(0)
                End If
            Else
                tvSeznam.SelectedNode = tvSeznam.Nodes(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first and rebuilds the captions of place nodes (depth 2) and round
    ''' nodes (depth 4) from the current language plus the node Tag. Children are handled before
    ''' their parent's caption changes. Any exception stops the walk silently.
    ''' </summary>
    Private Sub LoadTVNodeResString(ByVal nodes As TreeNodeCollection, _
    ByVal node_level As Integer)
        Dim node As TreeNode

        Try
            ' Increment this node level.
            node_level = node_level + 1
            For Each node In nodes
                LoadTVNodeResString(node.Nodes, node_level)
                If node_level = 2 Then node.Text = MainForm.LNG.LoadString("PlaceNum", _
                 "Místo č.", MainForm.LANG_ID) & node.Tag
                If node_level = 4 Then node.Text = MainForm.LNG.LoadString("RoundNum", _
                 "Kolo č.", MainForm.LANG_ID) & node.Tag
            Next node
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadTVResString()

        Try
            Dim nodes As TreeNodeCollection = tvSeznam.Nodes
            ' Starts the recursion at the root collection with depth 0.
            LoadTVNodeResString(nodes, 0)

        Catch ex As Exception
            MsgBox("Error in LoadTVResString: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' The result decides the SQL dialect and the connection string everywhere. It is recomputed on
    ''' each call, so a change to SAVE_DB_FILE takes effect immediately.
    ''' </summary>
    Private Function JeMDB_TXT() As Integer
        'zjistí, zda pracuji s databází mdb nebo txt
        'pokud je db přípona mdb -> funkce vrací - 1
        'pokud je db přípona txt -> funkce vrací - 2

        Dim sPripona As String

        Try
            ' The extension is compared in lower case, so .Mdb is an MDB file too. Any other
            ' extension returns the function's default of 0, and callers then build no SQL.
            sPripona = Path.GetExtension(SAVE_DB_FILE).ToLower()
            If sPripona = ".mdb" Then
                JeMDB_TXT = 1
                Exit Function
            End If
            If sPripona = ".txt" Then
                JeMDB_TXT = 2
                Exit Function
            End If
        Catch ex As Exception
            ' A path that makes Path.GetExtension or ToLower throw also yields 0. For example,
            ' when SAVE_DB_FILE is Nothing, GetExtension returns Nothing and ToLower raises an
            ' exception.
            JeMDB_TXT = 0
        End Try
    End Function

    ''' <summary>
    ''' Fills the tree with one root node per distinct calendar day found in ActTime and returns how
    ''' many were created, or 0 after an error. Children are not loaded here; AfterSelect and
    ''' OtevriDatabazi load them on demand.
    ''' </summary>
    Private Function NaplnLevyPanel() As Integer
        Dim cur As Cursor ' kurzor
        Dim poradi As Integer ' pořadí
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim adp As OleDbDataAdapter ' dataadapter
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim SQLVyraz As String
        Dim MyRow As DataRow
        Dim DatumCas As DateTime
        Dim EndCas As DateTime
        Dim RootNode As System.Windows.Forms.TreeNode
        Dim StareDatum As DateTime
        Dim type_db As Integer
        Dim Jmeno_Tabulky As String

        cur = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Clearing first means a reload never mixes days from the previous database into the
            ' tree.
            tvSeznam.Nodes.Clear()
            type_db = JeMDB_TXT()
            SQLVyraz = ""
            'pokud pracuji s access databází
            If type_db = 1 Then
                SQLVyraz = "SELECT ActTime FROM Hits ORDER BY ActTime ASC"
            End If
            'pokud pracuji s txt 
            If type_db = 2 Then
                Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                ' A text database is queried through its file name, which the Jet text driver
                ' treats as the table name.
                SQLVyraz = "SELECT ActTime FROM " & Jmeno_Tabulky & " ORDER BY ActTime ASC"
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            KONNECT = OpenMdbConnection()
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            ' The connection is closed before Fill. The adapter keeps its own reference to the
            ' connection object, and Fill opens a closed connection itself and closes it again
            ' afterwards.
            CloseMdbConnection(KONNECT)

            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing

            poradi = 0
            ' Rows arrive in ascending ActTime order, so equal dates are adjacent. A new node is
            ' made only when the date differs from the previous row's date. For example, three
            ' rows on two days give two nodes and a result of 2.
            If dataset_sql.Rows.Count > 0 Then
                For Each MyRow In dataset_sql.Rows
                    DatumCas = CType(MyRow("ActTime"), DateTime)
                    EndCas = DatumCas.Date
                    ' StareDatum starts at the default DateTime, so the first real date always
                    ' differs from it and opens the first node.
                    If EndCas <> StareDatum Then 'testuji změnu data
                        ' The caption is the date in the current culture. NaplnLevyPanelShootPlace
                        ' parses this text back with CType, so both steps rely on the same
                        ' culture. The Tag keeps the DateTime itself for deeper levels.
                        RootNode = New System.Windows.Forms.TreeNode(CStr(EndCas))
                        RootNode.Tag = EndCas
                        RootNode.ImageIndex = 0
                        RootNode.StateImageIndex = 0
                        tvSeznam.Nodes.Add(RootNode)
                        StareDatum = EndCas
                        poradi = poradi + 1
                    End If
                Next
            End If
            dataset_sql = Nothing

            NaplnLevyPanel = poradi

        Catch ex As Exception
            MessageBox.Show(ex.Message, _
            MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
            dataset_sql = Nothing
            adp = Nothing
            ' On any error the caller sees 0 and treats the tree as empty.
            NaplnLevyPanel = 0
        Finally
            Me.Cursor = cur
        End Try

    End Function

    ''' <summary>
    ''' Replaces the children of a day node with one node per distinct ShootPlace recorded on that
    ''' day and returns how many were added (0 on error).
    ''' </summary>
    Private Function NaplnLevyPanelShootPlace(ByVal datumNode As TreeNode) As Integer
        Dim cur As Cursor ' kurzor
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim adp As OleDbDataAdapter ' dataadapter
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim SQLVyraz As String
        Dim MyRow As DataRow
        Dim DatumCas As DateTime
        Dim EndCas As DateTime
        Dim ShootPlace As Integer
        Dim RootNode As System.Windows.Forms.TreeNode
        Dim StareMisto As Integer
        Dim type_db As Integer
        Dim result As Integer

        cur = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor

            datumNode.Nodes.Clear()

            ' The day is taken from the node caption; the end bound is the last second of the same
            ' day, so the query covers the whole day inclusively.
            DatumCas = CType(datumNode.Text, DateTime)
            EndCas = New DateTime(DatumCas.Year, DatumCas.Month, _
             DatumCas.Day, 23, 59, 59)
            Dim Ar_Param() As String
            type_db = JeMDB_TXT()
            SQLVyraz = ""
            'pokud pracuji s access databází
            If type_db = 1 Then
                ReDim Ar_Param(4)
                Ar_Param(0) = "SELECT ShootPlace FROM Hits WHERE ActTime>="
                'require to change comma char for the date function
                'backward campatibility
                'Microsoft Access supports language options, while SQL Server supports number and date formats,
                'such as dd/mm/yy, for specific languages. However, the new datetime2 data type and the
                'date and time literals that represent the date-and-time data of datetime2 (introduced in SQL Server 
                '2008) are language-independent.
                Ar_Param(1) = DatumCas.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
                Ar_Param(2) = " AND ActTime<="
                Ar_Param(3) = EndCas.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
                Ar_Param(4) = " ORDER BY ShootPlace ASC"
                ' The date literal uses en-US and 12-hour time, so Jet reads month first whatever
                ' the system locale is. For example, 14:05:09 is written as 02:05:09 PM inside the
                ' #…# delimiters.
                SQLVyraz = Ar_Param(0) & Ar_Param(1) & Ar_Param(2) & Ar_Param(3) & Ar_Param(4)
            End If
            'pokud pracuji s txt 
            If type_db = 2 Then
                ReDim Ar_Param(6)
                Ar_Param(0) = "SELECT ShootPlace FROM "
                Ar_Param(1) = Path.GetFileName(SAVE_DB_FILE)
                Ar_Param(2) = " WHERE ActTime>="
                'require to change comma char for the date function
                'backward campatibility
                'Microsoft Access supports language options, while SQL Server supports number and date formats,
                'such as dd/mm/yy, for specific languages. However, the new datetime2 data type and the
                'date and time literals that represent the date-and-time data of datetime2 (introduced in SQL Server 
                '2008) are language-independent.
                Ar_Param(3) = DatumCas.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
                Ar_Param(4) = " AND ActTime<="
                Ar_Param(5) = EndCas.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
                Ar_Param(6) = " ORDER BY ShootPlace ASC"
                ' The text variant differs only in the table name, which is the file name
                ' including its extension.
                SQLVyraz = Ar_Param(0) & Ar_Param(1) & Ar_Param(2) & Ar_Param(3) & Ar_Param(4) & Ar_Param(5) & Ar_Param(6)
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            KONNECT = OpenMdbConnection()
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            CloseMdbConnection(KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            result = 0
            If dataset_sql.Rows.Count > 0 Then
                For Each MyRow In dataset_sql.Rows
                    ' Places arrive sorted, so duplicates are adjacent. For example, places 1, 1,
                    ' 2, 3, 3 give nodes 1, 2 and 3 and a result of 3. StareMisto starts at 0, so
                    ' rows with place 0 open no node.
                    ShootPlace = CType(MyRow("ShootPlace"), Integer)
                    If ShootPlace <> StareMisto Then
                        RootNode = New System.Windows.Forms.TreeNode(MainForm.LNG.LoadString("PlaceNum", _
                       "Místo č:", MainForm.LANG_ID) & ShootPlace.ToString)
                        ' The Tag holds the place number as an Integer. Session, round and hit
                        ' queries read it back through Parent.Tag.
                        RootNode.Tag = ShootPlace
                        RootNode.ImageIndex = 1
                        RootNode.SelectedImageIndex = 1
                        datumNode.Nodes.Add(RootNode)
                        StareMisto = ShootPlace
                        result = result + 1
                    End If
                Next
            End If
            dataset_sql = Nothing

            NaplnLevyPanelShootPlace = result

        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            dataset_sql = Nothing
            adp = Nothing
            NaplnLevyPanelShootPlace = 0
        Finally
            Me.Cursor = cur
        End Try
    End Function

    ''' <summary>
    ''' Finds the session start times of one place on one day and adds one node per start, tagged
    ''' with that row's ID. First it finds the lowest round number of the place and day, then the
    ''' lowest line number within that round. Every row with that round and line is treated as the
    ''' start of a session.
    ''' </summary>
    Private Function NaplnLevyPanelActCas(ByVal shootplaceNode As TreeNode) As Integer
        Dim cur As Cursor ' kurzor
        Dim poradi As Integer ' pořadí
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim adp As OleDbDataAdapter ' dataadapter
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim SQLVyraz As String
        Dim MyRow As DataRow
        Dim DatumCasStart As DateTime
        Dim DatumCasEnd As DateTime
        Dim ActCasNode As System.Windows.Forms.TreeNode
        Dim type_db As Integer
        Dim Jmeno_Tabulky As String
        Dim LineNum As Integer
        Dim Zkolo As Integer


        cur = Me.Cursor
        Try
            poradi = 0
            Me.Cursor = Cursors.WaitCursor
            type_db = JeMDB_TXT()
            SQLVyraz = ""
            ' The day comes from the parent day node's Tag rather than from the caption.
            DatumCasStart = CType(shootplaceNode.Parent.Tag, DateTime)
            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, DatumCasStart.Day, 23, 59, 59)
            shootplaceNode.Nodes.Clear()
            'pokud pracuji s access databází
            If type_db = 1 Then
                'SQL vyhledá nejnižší číslo kola pro dané datum a místo
                SQLVyraz = "SELECT MIN(Round) AS MinVal FROM Hits WHERE ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
            End If
            'pokud pracuji s txt 
            If type_db = 2 Then
                Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                SQLVyraz = "SELECT MIN(Round) AS MinVal FROM " & _
                Jmeno_Tabulky & " WHERE ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))

            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            KONNECT = OpenMdbConnection()
            ' One connection serves the first two queries, and it is closed only before the third
            ' Fill, which reopens it itself.
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            If dataset_sql.Rows.Count > 0 Then
                ' MIN returns a single row, so only the first row is read.
                Zkolo = CType(dataset_sql.Rows(0)("MinVal"), Integer)
            End If
            dataset_sql = Nothing
            'dotahuju nejnižší číslo řádku pro nejnižší kolo
            SQLVyraz = ""
            If type_db = 1 Then
                ' The lowest line number of the lowest round is the first shot of a session. A
                ' repeated appearance of that combination therefore marks another session.
                SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM Hits WHERE Round=" & _
                Zkolo & " AND ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
            End If
            If type_db = 2 Then
                SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM " & Path.GetFileName(SAVE_DB_FILE) & _
                " WHERE Round=" & Zkolo & " AND ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            If dataset_sql.Rows.Count > 0 Then
                LineNum = CType(dataset_sql.Rows(0)("MinVal"), Integer)
            End If
            dataset_sql = Nothing
            'dotahuju časy zahájení
            SQLVyraz = ""
            If type_db = 1 Then
                ' Ordering by ActTime makes the nodes chronological, so each node's NextNode holds
                ' the next session's starting ID. Later levels use that ID as an exclusive upper
                ' bound.
                SQLVyraz = "SELECT ID, ActTime FROM Hits" & _
                " WHERE LineNum=" & LineNum & " AND Round=" & Zkolo & " AND ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " ORDER BY ActTime ASC"
            End If
            If type_db = 2 Then
                SQLVyraz = "SELECT ID, ActTime FROM " & Path.GetFileName(SAVE_DB_FILE) & _
                " WHERE LineNum=" & LineNum & " AND Round=" & Zkolo & " AND ShootPlace=" & shootplaceNode.Tag & " AND ActTime>=" & _
                DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " ORDER BY ActTime ASC"
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            CloseMdbConnection(KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            If dataset_sql.Rows.Count > 0 Then
                For Each MyRow In dataset_sql.Rows
                    DatumCasStart = CType(MyRow("ActTime"), DateTime)
                    ' Hours are unpadded while minutes and seconds have two digits. For example,
                    ' 09:05:07 is shown as 9:05:07.
                    ActCasNode = New System.Windows.Forms.TreeNode(DatumCasStart.Hour.ToString & ":" & DatumCasStart.Minute.ToString("D2") & ":" & DatumCasStart.Second.ToString("D2"))
                    ' The ID of the session's first row is the lower ID bound for rounds, hits and
                    ' deletions under this node.
                    ActCasNode.Tag = MyRow("ID")
                    ActCasNode.ImageIndex = 2
                    ActCasNode.SelectedImageIndex = 2
                    shootplaceNode.Nodes.Add(ActCasNode)
                    poradi = poradi + 1
                Next
            End If
            dataset_sql = Nothing

            NaplnLevyPanelActCas = poradi

        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            dataset_sql = Nothing
            adp = Nothing
            NaplnLevyPanelActCas = 0
        Finally
            Me.Cursor = cur
        End Try
    End Function

    ''' <summary>
    ''' Lists the rounds recorded in one session, where a session is the ID range from this time
    ''' node's Tag up to, but excluding, the next time node's Tag. The last session has no upper
    ''' bound. It returns the number of round nodes added, or 0 on error.
    ''' </summary>
    Private Function NaplnLevyPanelKolo(ByVal casNode As TreeNode) As Integer
        Dim cur As Cursor ' kurzor
        Dim i As Integer ' pomocná
        Dim iRound As Integer
        Dim iRoundStart As Integer
        Dim iRoundEnd As Integer
        Dim LineNum As Integer
        Dim poradi As Integer ' pořadí
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim adp As OleDbDataAdapter ' dataadapter
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim SQLVyraz As String
        Dim MyRow As DataRow
        Dim DatumCasStart As DateTime
        Dim DatumCasEnd As DateTime
        Dim KoloNode As System.Windows.Forms.TreeNode
        Dim type_db As Integer
        Dim Jmeno_Tabulky As String

        cur = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor
            poradi = 0
            type_db = JeMDB_TXT()
            ' The day is two levels up, and the place is the parent's Tag.
            DatumCasStart = CType(casNode.Parent.Parent.Tag, DateTime)
            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
             DatumCasStart.Day, 23, 59, 59)
            casNode.Nodes.Clear()
            SQLVyraz = ""
            ' When a following session exists, its first ID closes the range. Otherwise the range
            ' is open-ended, and rows from later IDs on the same day and place belong to this last
            ' session.
            If casNode.NextNode Is Nothing = False Then
                If type_db = 1 Then
                    SQLVyraz = "SELECT MIN(Round) AS MinVal FROM Hits WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag
                End If
                If type_db = 2 Then
                    Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                    SQLVyraz = "SELECT MIN(Round) AS MinVal FROM " & _
                    Jmeno_Tabulky & " WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag
                End If
            Else
                'v tomto případě se jedná o poslední čas, horní hranice ID se nehlídá
                If type_db = 1 Then
                    SQLVyraz = "SELECT MIN(Round) AS MinVal FROM Hits WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag
                End If
                If type_db = 2 Then
                    Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                    SQLVyraz = "SELECT MIN(Round) AS MinVal FROM " & _
                    Jmeno_Tabulky & " WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag
                End If

            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            KONNECT = OpenMdbConnection()
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            If dataset_sql.Rows.Count > 0 Then
                ' The lowest round number in the session starts the loop below.
                iRoundStart = CType(dataset_sql.Rows(0)("MinVal"), Integer)
            End If
            dataset_sql = Nothing

            SQLVyraz = ""
            If casNode.NextNode Is Nothing = False Then
                If type_db = 1 Then
                    SQLVyraz = "SELECT MAX(Round) AS MaxVal FROM Hits WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag

                End If
                If type_db = 2 Then
                    SQLVyraz = "SELECT MAX(Round) AS MaxVal FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE ShootPlace=" & _
                    casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag
                End If
            Else
                If type_db = 1 Then
                    SQLVyraz = "SELECT MAX(Round) AS MaxVal FROM Hits WHERE ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag
                End If
                If type_db = 2 Then
                    SQLVyraz = "SELECT MAX(Round) AS MaxVal FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE ShootPlace=" & _
                    casNode.Parent.Tag & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & casNode.Tag
                End If
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            If dataset_sql.Rows.Count > 0 Then
                ' The highest round number ends the loop, so every round number between the two is
                ' tried, including numbers that have no rows.
                iRoundEnd = CType(dataset_sql.Rows(0)("MaxVal"), Integer)
            End If
            dataset_sql = Nothing

            ' For example, if a session holds rounds 1 and 3 only, the loop tries 1, 2 and 3.
            ' Round 2 finds no line number and is skipped, which leaves nodes for 1 and 3.
            For iRound = iRoundStart To iRoundEnd
                SQLVyraz = ""
                If casNode.NextNode Is Nothing = False Then
                    If type_db = 1 Then
                        SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM Hits WHERE Round=" & iRound & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                        DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag
                    End If
                    If type_db = 2 Then
                        SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE Round=" & iRound & " AND ShootPlace=" & _
                        casNode.Parent.Tag & " AND ActTime>=" & _
                        DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag
                    End If
                Else
                    If type_db = 1 Then
                        SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM Hits WHERE Round=" & iRound & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                        DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ID>=" & casNode.Tag
                    End If
                    If type_db = 2 Then
                        SQLVyraz = "SELECT MIN(LineNum) AS MinVal FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE Round=" & iRound & " AND ShootPlace=" & _
                        casNode.Parent.Tag & " AND ActTime>=" & _
                        DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                        " AND ID>=" & casNode.Tag
                    End If
                End If
                'spuštěním dataadapteru se volá SQLCommand a spojení s databází

                adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
                'vytvořím novou tabulku k načtení dataadapterem
                dataset_sql = New DataTable
                adp.Fill(dataset_sql)
                adp = Nothing
                If dataset_sql.Rows.Count > 0 Then
                    LineNum = 0
                    ' A round with no rows in the range makes MIN return Null. This is mapped to
                    ' 0, and 0 skips the round, so a line numbered 0 also skips it.
                    If Not IsDBNull(dataset_sql.Rows(0)("MinVal")) Then
                        LineNum = CType(dataset_sql.Rows(0)("MinVal"), Integer)
                    End If
                    If LineNum = 0 Then
                        dataset_sql = Nothing
                        GoTo dalsikolo
                    End If
                    dataset_sql = Nothing

                    SQLVyraz = ""
                    If casNode.NextNode Is Nothing = False Then
                        If type_db = 1 Then
                            ' Rows with the round and its lowest line number are fetched, so each
                            ' start of that round inside the session yields a node.
                            SQLVyraz = "SELECT Round FROM Hits WHERE Round=" & iRound & " AND LineNum=" & LineNum & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                            DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag & " ORDER BY Round ASC"
                        End If
                        If type_db = 2 Then
                            SQLVyraz = "SELECT Round FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE Round=" & iRound & " AND LineNum=" & LineNum & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                            DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ID>=" & casNode.Tag & " AND ID<" & casNode.NextNode.Tag & " ORDER BY Round ASC"
                        End If
                    Else
                        If type_db = 1 Then
                            SQLVyraz = "SELECT Round FROM Hits WHERE Round=" & iRound & " AND LineNum=" & LineNum & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                            DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ID>=" & casNode.Tag & " ORDER BY Round ASC"
                        End If
                        If type_db = 2 Then
                            SQLVyraz = "SELECT Round FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE Round=" & iRound & " AND LineNum=" & LineNum & " AND ShootPlace=" & casNode.Parent.Tag & " AND ActTime>=" & _
                            DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                            " AND ID>=" & casNode.Tag & " ORDER BY Round ASC"
                        End If
                    End If
                    'spuštěním dataadapteru se volá SQLCommand a spojení s databází
                    adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
                    'vytvořím novou tabulku k načtení dataadapterem
                    dataset_sql = New DataTable
                    adp.Fill(dataset_sql)
                    adp = Nothing
                    If dataset_sql.Rows.Count > 0 Then
                        ' One node is added for each returned row, with the round number as both
                        ' caption suffix and Tag.
                        For Each MyRow In dataset_sql.Rows
                            i = CType(MyRow("Round"), Integer)
                            KoloNode = New System.Windows.Forms.TreeNode(MainForm.LNG.LoadString("RoundNum", _
                            "Kolo č.", MainForm.LANG_ID) & i.ToString)
                            KoloNode.Tag = i
                            KoloNode.ImageIndex = 3
                            KoloNode.SelectedImageIndex = 3
                            casNode.Nodes.Add(KoloNode)
                            poradi = poradi + 1
                        Next
                    End If
                    dataset_sql = Nothing
                End If
                dataset_sql = Nothing
dalsikolo:
            Next

            ' The connection opened before the first query stays open through the loop and is
            ' closed only here.
            CloseMdbConnection(KONNECT)
            NaplnLevyPanelKolo = poradi

        Catch ex As Exception
            MessageBox.Show(ex.Message, _
            MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
            dataset_sql = Nothing
            adp = Nothing
            NaplnLevyPanelKolo = 0
        Finally
            Me.Cursor = cur
        End Try
    End Function

    ''' <summary>
    ''' Loads the hits of one round node into ZASAHY and the grid, then repaints the target. The
    ''' rows are limited by day, place, round and the session's ID range, and are ordered by ID so
    ''' the grid follows recording order.
    ''' </summary>
    Private Sub NaplnPravyPanel(ByVal koloNode As TreeNode)
        Dim cur As Cursor ' kurzor
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim adp As OleDbDataAdapter ' dataadapter
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim SQLVyraz As String
        Dim MyRow As DataRow
        Dim DatumCasStart As DateTime
        Dim DatumCasEnd As DateTime
        Dim Hit As Integer
        Dim gunno As Integer
        Dim x_orig As Integer
        Dim y_orig As Integer
        Dim LineNum As Integer
        Dim difftime As Long
        Dim hittime As Long
        Dim body As Double
        Dim type_db As Integer

        cur = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor

            type_db = JeMDB_TXT()
            ' The day is three levels up, the place two levels up, and the session start ID is the
            ' parent's Tag.
            DatumCasStart = CType(koloNode.Parent.Parent.Parent.Tag, DateTime)
            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
             DatumCasStart.Day, 23, 59, 59)
            KONNECT = OpenMdbConnection()
            ' As in NaplnLevyPanelKolo, the next session's first ID is the exclusive upper bound
            ' when a following session exists.
            If koloNode.Parent.NextNode Is Nothing = False Then
                SQLVyraz = ""
                If type_db = 1 Then
                    SQLVyraz = "SELECT * FROM Hits WHERE ShootPlace=" & koloNode.Parent.Parent.Tag & " AND Round=" & koloNode.Tag.ToString & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & koloNode.Parent.Tag & " AND ID<" & koloNode.Parent.NextNode.Tag & " ORDER BY ID ASC"
                End If
                If type_db = 2 Then
                    SQLVyraz = "SELECT * FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE ShootPlace=" & koloNode.Parent.Parent.Tag & " AND Round=" & koloNode.Tag.ToString & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & koloNode.Parent.Tag & " AND ID<" & koloNode.Parent.NextNode.Tag & " ORDER BY ID ASC"
                End If
            Else
                SQLVyraz = ""
                If type_db = 1 Then
                    SQLVyraz = "SELECT * FROM Hits WHERE ShootPlace=" & koloNode.Parent.Parent.Tag & " AND Round=" & koloNode.Tag.ToString & " AND ActTime>=" & _
                   DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                   " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                   " AND ID>=" & koloNode.Parent.Tag & " ORDER BY ID ASC"
                End If
                If type_db = 2 Then
                    SQLVyraz = "SELECT * FROM " & Path.GetFileName(SAVE_DB_FILE) & " WHERE ShootPlace=" & koloNode.Parent.Parent.Tag & " AND Round=" & koloNode.Tag.ToString & " AND ActTime>=" & _
                   DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                   " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                   " AND ID>=" & koloNode.Parent.Tag & " ORDER BY ID ASC"
                End If
            End If
            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            ' Closed before Fill, which reopens the connection itself for the query.
            CloseMdbConnection(KONNECT)

            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing
            ' The old hits are cleared only when the query returns rows; an empty result leaves
            ' the previous round on screen.
            If dataset_sql.Rows.Count > 0 Then
                'plnění zásahů a následný refresh terče - abych měl zobrazené body
                VynulujZasahy()
                VynulujTabulku()
                ' The first hit is highlighted after loading, matching the grid's first row.
                VYBRANY_ZASAH = 0

                For Each MyRow In dataset_sql.Rows
                    LineNum = 0
                    If Not IsDBNull(MyRow("LineNum")) Then
                        LineNum = CType(MyRow("LineNum"), Integer)
                    End If
                    'pokud se podařilo načíst číslo řádku
                    If LineNum <> 0 Then
                        ' Null columns are read as 0, so a missing coordinate is drawn at the
                        ' shifted origin rather than failing the load.
                        x_orig = 0
                        If Not IsDBNull(MyRow("X")) Then
                            x_orig = CType(MyRow("X"), Integer)
                        End If
                        y_orig = 0
                        If Not IsDBNull(MyRow("Y")) Then
                            y_orig = CType(MyRow("Y"), Integer)
                        End If
                        gunno = 0
                        If Not IsDBNull(MyRow("Gun")) Then
                            gunno = CType(MyRow("Gun"), Integer)
                        End If
                        Hit = 0
                        If Not IsDBNull(MyRow("Hit")) Then
                            Hit = CType(MyRow("Hit"), Integer)
                        End If
                        body = 0.0
                        If Not IsDBNull(MyRow("Points")) Then
                            body = CType(MyRow("Points"), Double)
                        End If
                        difftime = 0
                        If Not IsDBNull(MyRow("DiffTime")) Then
                            difftime = CType(MyRow("DiffTime"), Long)
                        End If
                        hittime = 0
                        If Not IsDBNull(MyRow("HitTime")) Then
                            hittime = CType(MyRow("HitTime"), Long)
                        End If
                        'přidám zpět zásah do pole
                        PridejZasah(x_orig, y_orig, gunno, LineNum, Hit, body, hittime, difftime)
                    End If
                Next
            End If
            dataset_sql = Nothing
            ' Refresh paints immediately, so the new array is drawn before the method returns.
            pbTarget.Refresh()

        Catch ex As Exception
            MessageBox.Show(ex.Message, _
            MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
            dataset_sql = Nothing
            adp = Nothing
        Finally
            Me.Cursor = cur
        End Try
    End Sub

    ''' <summary>
    ''' Drops the loaded hits. ZASAHY becomes Nothing, which both Kresli_Zasahy and PridejZasah
    ''' treat as an empty list.
    ''' </summary>
    Private Sub VynulujZasahy()
        Dim i As Integer

        If Not IsNothing(ZASAHY) Then
            For i = 0 To ZASAHY.Length - 1
                If Not IsNothing(ZASAHY(i)) Then
                    ZASAHY(i) = Nothing
                End If
            Next
            If Not IsNothing(ZASAHY) Then
                ZASAHY = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Empties the grid so the next round's rows start again at index 0, in step with the rebuilt
    ''' ZASAHY array.
    ''' </summary>
    Private Sub VynulujTabulku()
        Dim i As Integer

        For i = 0 To TabZasahy.Rows.Count - 1
            TabZasahy.Rows.Clear()
        Next
    End Sub

    ''' <summary>
    ''' Windows API that writes one key=value pair into a section of an ini file, creating the file,
    ''' section or key as needed and overwriting an existing value.
    ''' </summary>
    <DllImportAttribute("kernel32.dll", EntryPoint:="WritePrivateProfileString", SetLastError:=True)> _
    Private Shared Function WritePrivateProfileString(ByVal lpAppName As String, _
                                               ByVal lpKeyName As String, _
                                               ByVal lpString As String, _
                                               ByVal lpFileName As String) As Boolean
    End Function
    'vytvoření souboru schema.ini pro textovou databázi
    Private Sub VytvorSchemaIni(ByVal txtsoubor As String, ByVal inipath As String)

        'tabulka nastavení terče se musí jmenovat jako databáze
        '+ sufix "_TargetConf.txt"; soubor "schema.ini" ve stejném adresáři
        'obsahuje struktury obou tabulek
        Dim inifile As String
        ' Writing the same keys on every call leaves schema.ini unchanged after the first time, so
        ' OtevriDatabazi and NactiTercZDB can both call this.
        Dim Jmeno_Druha_Tabulky As String

        ' The Jet text driver looks for schema.ini in the same directory as the text tables, which
        ' is also the Data Source of the text connection.
        inifile = inipath & "\schema.ini"
        ' The section name is the data file name, which the text driver matches to the table used
        ' in the queries. The file has a header row, tab separators, an OEM character set and a
        ' dot as the decimal symbol.
        WritePrivateProfileString(txtsoubor, "ColNameHeader", "True", inifile)
        WritePrivateProfileString(txtsoubor, "Format", "TabDelimited", inifile)
        WritePrivateProfileString(txtsoubor, "MaxScanRows", "25", inifile)
        WritePrivateProfileString(txtsoubor, "CharacterSet", "OEM", inifile)
        WritePrivateProfileString(txtsoubor, "DecimalSymbol", ".", inifile)
        ' Columns are listed in file order with their types. The names given here are the ones the
        ' queries use, such as ActTime, Round, LineNum, ShootPlace, ID, X and Y.
        WritePrivateProfileString(txtsoubor, "Col1", """ID"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col2", """Target"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col3", """ShootPlace"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col4", """Shooting"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col5", """Round"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col6", """LineNum"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col7", """HitTime"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col8", """ActTime"" date", inifile)
        WritePrivateProfileString(txtsoubor, "Col9", """DiffTime"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col10", """Gun"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col11", """Points"" Float", inifile)
        WritePrivateProfileString(txtsoubor, "Col12", """Hit"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col13", """Hits"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col14", """X"" Integer", inifile)
        WritePrivateProfileString(txtsoubor, "Col15", """Y"" Integer", inifile)

        ' The configuration table's columns match the fields NactiTercZDB reads: TImage as a file
        ' name of up to 255 characters, plus sizes, centre, rotation, calibre and precision.
        Jmeno_Druha_Tabulky = Path.GetFileNameWithoutExtension(txtsoubor) & "_TargetConf.txt"
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "ColNameHeader", "True", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Format", "TabDelimited", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "MaxScanRows", "25", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "CharacterSet", "OEM", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "DecimalSymbol", ".", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col1", """ID"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col2", """TImage"" Char Width 255", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col3", """TSize"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col4", """MaxSize"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col5", """CenterX"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col6", """CenterY"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col7", """CoordRotation"" Integer", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col8", """BulletCalibre"" Float", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col9", """TargetPrecision"" Float", inifile)
        WritePrivateProfileString(Jmeno_Druha_Tabulky, "Col10", """HitIs"" Float", inifile)

    End Sub

    ''' <summary>
    ''' Builds a Jet 4.0 connection for the current file type and opens it. An OleDbException is
    ''' shown to the user and turned into a Nothing result; any other exception goes to the caller.
    ''' </summary>
    Private Function OpenMdbConnection() As OleDbConnection

        Dim conn As OleDbConnection
        Dim strConn As String
        Dim type_db As Integer

        Try
            type_db = JeMDB_TXT()
            strConn = ""
            'pokud pracuji s access databází
            If type_db = 1 Then
                'musí se předávat pokud není v registru 
                If SAVE_MDW_FILE.Length > 0 Then
                    ' A workgroup file, when one is set, is passed as the Jet system database,
                    ' together with the stored user name and password.
                    strConn = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & SAVE_DB_FILE & _
                    ";Mode=Share Deny None;Jet OLEDB:System Database=" & SAVE_MDW_FILE & _
                    ";User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                Else
                    strConn = "Provider =Microsoft.Jet.OLEDB.4.0;Data Source=" & SAVE_DB_FILE & _
                    ";Mode=Share Deny None" & ";User ID=" & SAVE_MDW_NAME & ";Password=" & SAVE_MDW_PASS & ";"
                End If
            End If
            'pokud pracuji s txt 
            If type_db = 2 Then
                ' A text database connects to the folder, and each text file in it is addressed as
                ' a table by file name. HDR=Yes makes the first line the column names.
                strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.GetDirectoryName(SAVE_DB_FILE) & ";Extended Properties=""Text;HDR=Yes;FMT=Delimited"""
            End If
            conn = New OleDbConnection(strConn)
            conn.Open()
            OpenMdbConnection = conn
        Catch ex As OleDbException
            conn = Nothing
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("OpenDBConn", _
            "Otevírání spojení na databázi", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Callers pass the Nothing result into their adapter or command, and the failure then
            ' surfaces in their own Catch.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' ByRef clears the caller's variable, so a second call from a Catch block on the same variable
    ''' does nothing.
    ''' </summary>
    Private Sub CloseMdbConnection(ByRef conn As OleDbConnection)

        Try
            If Not IsNothing(conn) Then
                conn.Close()
                conn = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("CloseDBConn", _
            "Uzavírání spojení na databázi", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first row of the target configuration table, loads its image into pbTarget and
    ''' copies its geometry into the fields used for shifting and scaling hits. A missing row leaves
    ''' the current values.
    ''' </summary>
    Private Sub NactiTercZDB()
        Dim dataset_sql As DataTable ' tabulka pro načtení dat
        Dim ZaznamNastaveni As DataRow ' načtený záznam nastavení terče
        Dim adp As OleDbDataAdapter ' model plnění tabulky
        Dim SQLVyraz As String ' pomocný sql string
        Dim ImageStream As Stream ' obrázek uložený v databázi
        Dim curimage() As Byte ' obrázek typu image v databázi
        Dim KONNECT As OleDbConnection ' spojení s databází
        Dim type_db As Integer
        Dim Jmeno_Tabulky As String


        Try

            type_db = JeMDB_TXT()
            SQLVyraz = ""
            'pokud pracuji s access databází
            If type_db = 1 Then
                ' Only the first configuration row is used, whichever Jet returns first.
                SQLVyraz = "SELECT TOP 1 * FROM TargetConf"
            End If
            'pokud pracuji s txt 
            If type_db = 2 Then
                VytvorSchemaIni(Path.GetFileName(SAVE_DB_FILE), Path.GetDirectoryName(SAVE_DB_FILE))
                Jmeno_Tabulky = Path.GetFileNameWithoutExtension(Path.GetFileName(SAVE_DB_FILE))
                ' The configuration table of a text database is the companion file named after the
                ' data file plus _TargetConf.txt, as declared in schema.ini.
                SQLVyraz = "SELECT TOP 1 * FROM " & Jmeno_Tabulky & "_TargetConf.txt"
            End If

            'spuštěním dataadapteru se volá SQLCommand a spojení s databází
            KONNECT = OpenMdbConnection()
            adp = New OleDbDataAdapter(SQLVyraz, KONNECT)
            ' Fill reopens the closed connection for this one query.
            CloseMdbConnection(KONNECT)
            'vytvořím novou tabulku k načtení dataadapterem
            dataset_sql = New DataTable
            adp.Fill(dataset_sql)
            adp = Nothing


            If dataset_sql.Rows.Count > 0 Then
                ZaznamNastaveni = dataset_sql.Rows(0)
                ' The picture of the database shown before is released.
                If Not IsNothing(pbTarget.Image) Then
                    pbTarget.Image.Dispose()
                    pbTarget.Image = Nothing
                End If

                If type_db = 1 Then
                    curimage = CType(ZaznamNastaveni("TImage"), Byte())
                    ' GDI+ needs the stream of Image.FromStream to stay open for the image's
                    ' lifetime, so the MemoryStream is not closed here.
                    ImageStream = New MemoryStream(curimage)
                    pbTarget.Image = Image.FromStream(ImageStream)
                End If

                If type_db = 2 Then
                    Try
                        ' In a text database TImage holds a file name relative to the database
                        ' folder. A bad path is reported, the picture stays empty, and the
                        ' geometry below is still read.
                        pbTarget.Image = Image.FromFile((Path.GetDirectoryName(SAVE_DB_FILE) & "\" & ZaznamNastaveni("TImage")).Replace("\"c, Path.DirectorySeparatorChar))
                    Catch ex As Exception
                        MsgBox("Error in configuration: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
                    End Try
                End If

                ' The values are converted late from the row. An exception partway through leaves
                ' the earlier fields updated and the later ones unchanged.
                ROZMER_TERCE = ZaznamNastaveni("TSize")
                MAX_ROZMER_TERCE = ZaznamNastaveni("MaxSize")
                STRED_TERC_X = ZaznamNastaveni("CenterX")
                STRED_TERC_Y = ZaznamNastaveni("CenterY")
                Prehodit_Soradnice_Terce = ZaznamNastaveni("CoordRotation")
                Prumer_naboje = ZaznamNastaveni("BulletCalibre")
                PRESNOST = ZaznamNastaveni("TargetPrecision")
            End If
        Catch ex As Exception
            MsgBox("Error in configuration: " & ex.Message.ToString, MsgBoxStyle.Critical, "ATarget ERROR!")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one hit both to ZASAHY, after converting it to target-relative units, and to the
    ''' grid as a formatted row. The cell order must follow the column order created in Load.
    ''' </summary>
    Private Sub PridejZasah(ByVal x_orig As Integer, ByVal y_orig As Integer, ByVal gunno As Integer, ByVal linenum As Integer, ByVal hit_nohit As Integer, ByVal body As Double, ByVal hittime As Long, ByVal difftime As Long)

        Dim i As Integer
        Dim cell As DataGridViewCell ' jedna buňka mřížky
        Dim DataGridViewRowItem As DataGridViewRow ' jeden řádek mřížky
        Dim DataGridViewRowImageItem As TextAndImageCell
        Dim chyba As String

        'hodnota hit_nohit 1 - zásah, jinak nezásah
        'číslo zbraně 255 znamená prázdnou hodnotu a vkládá se "-"

        Try
            If IsNothing(ZASAHY) Then
                ReDim ZASAHY(0)
                i = 0
            Else
                ' ReDim Preserve to the current Length adds exactly one element. For example,
                ' three hits at indices 0–2 become four, and the new hit goes to index 3.
                ReDim Preserve ZASAHY(ZASAHY.Length)
                i = ZASAHY.Length - 1
            End If

            ZASAHY(i) = New S_Zasah

            ' The target's top-left corner in sensor units is the centre minus half the target
            ' size (TSize / TargetPrecision). For example, CenterX 500, TSize 400 and precision 2
            ' give 500 − 100 = 400, so a raw x of 450 becomes 50, which paints at 75 px when the
            ' scale is 1.5.
            ZASAHY(i).x = x_orig - (((STRED_TERC_X) - (ROZMER_TERCE / PRESNOST) / 2))
            ZASAHY(i).y = y_orig - (((STRED_TERC_Y) - (ROZMER_TERCE / PRESNOST) / 2))
            ZASAHY(i).cas = hittime

            DataGridViewRowItem = New DataGridViewRow
            cell = New DataGridViewTextBoxCell()
            cell.Value = linenum.ToString
            DataGridViewRowItem.Cells.Add(cell)
            'sloupec zásah ano nebo ne - vkládán obrázek

            If hit_nohit = 1 Then
                ' The hit column shows a green LED image with the word for a hit when hit_nohit is
                ' 1, and a red LED with the word for a miss otherwise.
                DataGridViewRowImageItem = New TextAndImageCell()
                DataGridViewRowImageItem.Image = LedGreen.Image
                DataGridViewRowImageItem.Value = MainForm.LNG.LoadString("Hit", "Zásah", MainForm.LANG_ID)
                DataGridViewRowItem.Cells.Add(DataGridViewRowImageItem)
            Else
                DataGridViewRowImageItem = New TextAndImageCell()
                DataGridViewRowImageItem.Image = LedRed.Image
                DataGridViewRowImageItem.Value = MainForm.LNG.LoadString("NoHit", "Nezásah", MainForm.LANG_ID)
                DataGridViewRowItem.Cells.Add(DataGridViewRowImageItem)
            End If

            cell = New DataGridViewTextBoxCell()
            ' The score is truncated to one decimal, not rounded. For example, 9.87 → 98.7 → 98 →
            ' "9.8".
            cell.Value = (Math.Truncate(body * 10.0) / 10.0).ToString("0.0")
            DataGridViewRowItem.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell()
            ' The first row of a round has no previous shot to measure from, so it shows "-"
            ' instead of the time difference.
            If i > 0 Then
                cell.Value = MainForm.Double2Time(difftime)
            Else
                cell.Value = "-"
            End If

            DataGridViewRowItem.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell()
            cell.Value = MainForm.Double2Time(hittime)
            DataGridViewRowItem.Cells.Add(cell)

            cell = New DataGridViewTextBoxCell()
            ' Gun number 255 is shown as "-".
            If gunno = 255 Then
                cell.Value = "-"
            Else
                cell.Value = gunno.ToString
            End If
            DataGridViewRowItem.Cells.Add(cell)

            ' The raw sensor coordinates are shown, not the shifted values kept in ZASAHY.
            If MainForm.Zobrazit_Soradnice_zasahu > 0 Then
                cell = New DataGridViewTextBoxCell()
                cell.Value = x_orig.ToString
                DataGridViewRowItem.Cells.Add(cell)

                cell = New DataGridViewTextBoxCell()
                cell.Value = y_orig.ToString
                DataGridViewRowItem.Cells.Add(cell)
            End If

            TabZasahy.Rows.Add(DataGridViewRowItem)

        Catch ex As Exception
            ' Errors are kept in a local and not shown, so a failing row is dropped silently.
            chyba = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Loads the children of the selected node on demand, or loads the hits when a round is
    ''' selected. The tree depth is taken from the number of parts in FullPath.
    ''' </summary>
    Private Sub tvSeznam_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSeznam.AfterSelect

        Dim path_str() As String

        If IsNothing(tvSeznam.SelectedNode) = False Then
            'počet prvků v tvSeznam.SelectedNode.FullPath určuje úroveň stromu
            'která byla vybrána 
            path_str = Split(tvSeznam.SelectedNode.FullPath, "\")

            ' Depth 1 is a day, 2 a place, 3 a session time and 4 a round. Each of the first three
            ' refills the node's children and expands it.
            If path_str.Length = 1 Then
                NaplnLevyPanelShootPlace(tvSeznam.SelectedNode)
                tvSeznam.SelectedNode.Expand()
            End If

            If path_str.Length = 2 Then
                NaplnLevyPanelActCas(tvSeznam.SelectedNode)
                tvSeznam.SelectedNode.Expand()
            End If

            If path_str.Length = 3 Then
                NaplnLevyPanelKolo(tvSeznam.SelectedNode)
                tvSeznam.SelectedNode.Expand()
            End If

            ' A round node loads the hits and takes the Control background, while the previously
            ' marked round returns to the Window colour. This keeps the shown round visible after
            ' focus leaves the tree.
            If path_str.Length = 4 Then
                NaplnPravyPanel(tvSeznam.SelectedNode)
                If IsNothing(TVSelectedNode) = False Then
                    TVSelectedNode.BackColor = Color.FromKnownColor(KnownColor.Window)
                End If
                tvSeznam.SelectedNode.BackColor = Color.FromKnownColor(KnownColor.Control)
                TVSelectedNode = tvSeznam.SelectedNode
            End If


        End If
    End Sub

    Private Sub DlgViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize and SizeChanged both recompute the target square, so the picture follows every
        ' change of window size.
        ResizeForm()

    End Sub

    Private Sub DlgViewer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeForm()

    End Sub

    ''' <summary>
    ''' Hits are drawn first. When the main form's setting ZasahNezasahZTerce is 0, one circle is
    ''' then drawn around the target centre for the first ring marked as a hit in MainForm.HIT.
    ''' </summary>
    Private Sub pbTarget_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbTarget.Paint
        Dim i As Integer
        Dim kre_prumer As Double
        Dim kre_rozdil As Double
        Dim pero As Pen

        Kresli_Zasahy(e)

        'když jsou nastaveny definované kruhy které nestojí v terči
        If MainForm.ZasahNezasahZTerce = 0 Then
            ' HIT and KRUHY are parallel arrays; KRUHY(i) is the ring diameter in the same units
            ' as TSize.
            For i = 0 To MainForm.HIT.Length - 1
                'pokud je nastaveno že kruh je zásah
                If MainForm.HIT(i) = True Then
                    'pokud je využito zásahu v terči tak se může vykreslit
                    kre_prumer = DELKA1 * MainForm.KRUHY(i) / ROZMER_TERCE
                    ' The ring is centred in the square. For example, DELKA1 300, KRUHY 80 and
                    ' TSize 160 give a 150-pixel circle offset 75 pixels from each edge.
                    kre_rozdil = (DELKA1 - kre_prumer) / 2
                    ' HitIsCircleType holds an ARGB colour in element 0, a dash style name in
                    ' element 1 and a line width in element 2. A style name that matches none of
                    ' the checks keeps the pen's solid default.
                    pero = New Pen(Color.FromArgb(CInt(MainForm.HitIsCircleType(0))), CSng(MainForm.HitIsCircleType(2)))
                    'vyhodnotím typ čáry kterou chci vykreslit
                    'typ čáry je řetězec [1]
                    If MainForm.HitIsCircleType(1).Equals("Solid") Then
                        pero.DashStyle = Drawing2D.DashStyle.Solid
                    End If
                    If MainForm.HitIsCircleType(1).Equals("Dash") Then
                        pero.DashStyle = Drawing2D.DashStyle.Dash
                    End If
                    If MainForm.HitIsCircleType(1).Equals("Dot") Then
                        pero.DashStyle = Drawing2D.DashStyle.Dot
                    End If
                    If MainForm.HitIsCircleType(1).Equals("DashDot") Then
                        pero.DashStyle = Drawing2D.DashStyle.DashDot
                    End If
                    If MainForm.HitIsCircleType(1).Equals("DashDotDot") Then
                        pero.DashStyle = Drawing2D.DashStyle.DashDotDot
                    End If
                    e.Graphics.DrawEllipse(pero, CInt(kre_rozdil), CInt(kre_rozdil), CInt(kre_prumer), CInt(kre_prumer))
                    pero.Dispose()

                    ' Only the first ring marked as a hit is outlined.
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies the index of the selected grid row into VYBRANY_ZASAH and repaints. A grid row and
    ''' the ZASAHY element of the same index are appended by the same PridejZasah call.
    ''' </summary>
    Private Sub TabZasahy_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabZasahy.SelectionChanged

        Dim i As Integer
        Dim choosenGrid As DataGridView ' tabulkový prvek

        If TabZasahy.Rows.Count > 0 Then
            choosenGrid = CType(sender, DataGridView)
            If choosenGrid.Rows.Count > 0 Then
                For i = 0 To choosenGrid.Rows.Count - 1
                    If choosenGrid.Rows(i).Selected = True Then
                        ' With MultiSelect off at most one row is selected, so at most one index
                        ' is taken and one repaint made.
                        VYBRANY_ZASAH = i
                        pbTarget.Refresh()
                        TabZasahy.FirstDisplayedScrollingRowIndex = choosenGrid.FirstDisplayedScrollingRowIndex
                        TabZasahy.FirstDisplayedScrollingColumnIndex = choosenGrid.FirstDisplayedScrollingColumnIndex
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selecting any cell selects its whole row, so the row-based search in
    ''' TabZasahy_SelectionChanged finds the clicked hit.
    ''' </summary>
    Private Sub TabZasahy_CellStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs) Handles TabZasahy.CellStateChanged
        If TabZasahy.Rows.Count > 0 Then
            'vybírám řádky, nikoliv buňky - pokud se vybere
            'buňka, musí se vybrat celý řádek
            If e.Cell.Selected = True Then
                TabZasahy.Rows(e.Cell.RowIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Moving either splitter changes the top-right panel, so the target square is recomputed.
        ResizeForm()
    End Sub


    Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        ResizeForm()
    End Sub

    ''' <summary>
    ''' Lets the user pick a text database and reopens the viewer on it. The delete menus follow
    ''' whether the new file gave any days; a cancelled dialog changes nothing.
    ''' </summary>
    Private Sub MenuViewerTXTDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewerTXTDB.Click
        'zvolím databázi

        OpenFileDialog.Filter = "Text (*.txt)|*.txt"
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = SAVE_DB_FILE

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            SAVE_DB_FILE = OpenFileDialog.FileName
            OtevriDatabazi()

            If tvSeznam.Nodes.Count > 0 Then
                MenuViewerDeleteSelDB.Enabled = True
                MenuViewerDeleteDB.Enabled = True
            Else
                MenuViewerDeleteSelDB.Enabled = False
                MenuViewerDeleteDB.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick an .mdb file and then edit its access settings in DlgMDB. SAVE_DB_FILE
    ''' holds the new path while DlgMDB is open, and cancelling restores all four saved values, so
    ''' the previous database is reopened.
    ''' </summary>
    Private Sub MenuViewerMDBDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewerMDBDB.Click
        'zvolím databázi a nastavím přístupové údaje
        'pokud provedu zrušení akce nahradím je původními hodnotami

        Dim ViewerMdbDlg As DlgMDB
        Dim NovyDBFile As String
        Dim StaryDBFile As String
        Dim StaryMDWFile As String
        Dim StaryMDWName As String
        Dim StaryMDWPass As String
        Dim OpenResult As DialogResult

        OpenFileDialog.Filter = "Microsoft Access (*.mdb)|*.mdb"
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectDB", "Vybrat databázi", MainForm.LANG_ID)
        OpenFileDialog.FileName = SAVE_DB_FILE

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            NovyDBFile = OpenFileDialog.FileName
            StaryDBFile = SAVE_DB_FILE
            StaryMDWFile = SAVE_MDW_FILE
            StaryMDWName = SAVE_MDW_NAME
            StaryMDWPass = SAVE_MDW_PASS
            SAVE_DB_FILE = NovyDBFile
            ViewerMdbDlg = New DlgMDB
            ViewerMdbDlg.ViewerForm = Me
            OpenResult = ViewerMdbDlg.ShowDialog(Me)
            If OpenResult = DialogResult.Cancel Then
                SAVE_DB_FILE = StaryDBFile
                SAVE_MDW_FILE = StaryMDWFile
                SAVE_MDW_NAME = StaryMDWName
                SAVE_MDW_PASS = StaryMDWPass
            End If
            ViewerMdbDlg.Dispose()
            ' The tree is reopened in both outcomes, either on the new file or on the restored
            ' one.
            If SAVE_DB_FILE.Length > 0 Then
                tvSeznam.Nodes.Clear()
                OtevriDatabazi()
                If tvSeznam.Nodes.Count > 0 Then
                    MenuViewerDeleteSelDB.Enabled = True
                    MenuViewerDeleteDB.Enabled = True
                Else
                    MenuViewerDeleteSelDB.Enabled = False
                    MenuViewerDeleteDB.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the property dialog that matches the current file extension and reloads the tree only
    ''' when it returns OK. Other extensions open no dialog.
    ''' </summary>
    Private Sub MenuViewerPropDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewerPropDB.Click
        Dim VolbaDB As String
        Dim DB_MDB As DlgMDB
        Dim DB_TXT As DlgTXT
        Dim Vysledek As DialogResult

        VolbaDB = System.IO.Path.GetExtension(SAVE_DB_FILE).ToLower()
        If VolbaDB = ".mdb" Then
            DB_MDB = New DlgMDB
            DB_MDB.ViewerForm = Me
            Vysledek = DB_MDB.ShowDialog(Me)
            If Vysledek = Windows.Forms.DialogResult.OK Then
                If SAVE_DB_FILE.Length > 0 Then
                    tvSeznam.Nodes.Clear()
                    OtevriDatabazi()
                    If tvSeznam.Nodes.Count > 0 Then
                        MenuViewerDeleteSelDB.Enabled = True
                        MenuViewerDeleteDB.Enabled = True
                    Else
                        MenuViewerDeleteSelDB.Enabled = False
                        MenuViewerDeleteDB.Enabled = False
                    End If
                End If
            End If
            DB_MDB.Dispose()
        End If
        'pokud pracuji s txt 
        If VolbaDB = ".txt" Then
            DB_TXT = New DlgTXT
            DB_TXT.ViewerForm = Me
            Vysledek = DB_TXT.ShowDialog(Me)
            If Vysledek = Windows.Forms.DialogResult.OK Then
                If SAVE_DB_FILE.Length > 0 Then
                    tvSeznam.Nodes.Clear()
                    OtevriDatabazi()
                    If tvSeznam.Nodes.Count > 0 Then
                        MenuViewerDeleteSelDB.Enabled = True
                        MenuViewerDeleteDB.Enabled = True
                    Else
                        MenuViewerDeleteSelDB.Enabled = False
                        MenuViewerDeleteDB.Enabled = False
                    End If
                End If
            End If
            DB_TXT.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the displayed target picture with an image file chosen by the user. Only the
    ''' picture box receives the new image here; hit positions and scale are unchanged.
    ''' </summary>
    Private Sub MenuViewerChanegImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewerChanegImg.Click
        'pokud je načtena databáze, začínám hledat v jejím adresáři

        OpenFileDialog.Filter = MainForm.LNG.LoadString("ImgTypes", _
        "Typy obrázků", MainForm.LANG_ID) & " (*.png;*.jpg;*.bmp)|*.png;*.jpg;*.bmp|" & _
        MainForm.LNG.LoadString("AllFiles", "Všechny soubory", MainForm.LANG_ID) & " (*.*)|*.*"
        ' With a database open, the file dialog starts in the database's folder, where a text
        ' database also keeps its image.
        If SAVE_DB_FILE.Length > 0 Then
            OpenFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(SAVE_DB_FILE)
        End If
        OpenFileDialog.Title = MainForm.LNG.LoadString("SelectImg", "Vybrat obrázek pro terč", MainForm.LANG_ID)
        OpenFileDialog.FileName = ""

        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            ' The new picture is loaded first; a file that is no image is reported and the old
            ' picture stays.
            Dim obrazek As Image
            Try
                obrazek = Image.FromFile(OpenFileDialog.FileName)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            ' The old image is disposed, because an image from Image.FromFile keeps its file
            ' locked until disposed.
            If IsNothing(pbTarget.Image) = False Then
                pbTarget.Image.Dispose()
                pbTarget.Image = Nothing
            End If
            pbTarget.Image = obrazek
        End If
    End Sub

    ''' <summary>
    ''' Saves the splitter positions and the current column widths under the same keys Load reads.
    ''' The columns ColV6 and ColV7 are written only when the coordinate columns exist.
    ''' </summary>
    Private Sub DlgViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        Dim sPom As String
        Dim iSirka As Integer

        'výška, šířka a pozice formuláře se přebírají z hlavního dialogu 
        MainForm.WriteToIni("VertSplitterViewerLeft", SplitContainer1.SplitterDistance.ToString)
        MainForm.WriteToIni("VertSplitterViewerRight", SplitContainer2.SplitterDistance.ToString)

        'při zavření si uložím šířky sloupců
        For i = 0 To TabZasahy.ColumnCount - 1
            sPom = "ColV" & i.ToString
            iSirka = TabZasahy.Columns(i).Width
            MainForm.WriteToIni(sPom, iSirka.ToString)
        Next
    End Sub

    ''' <summary>
    ''' After a confirmation, deletes every hit row of the current database, then rebuilds the tree
    ''' and empties the hit display and grid.
    ''' </summary>
    Private Sub MenuViewerDeleteDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewerDeleteDB.Click
        Dim cur As Cursor ' kurzor
        Dim cmd As OleDbCommand
        Dim type_db As Integer
        Dim KONNECT As OleDbConnection ' spojení s databází

        If MessageBox.Show(MainForm.LNG.LoadString("DeleteAllHits", _
        "Chcete opravdu vymazat všechny zásahy?", MainForm.LANG_ID), _
        MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.YesNo, _
        MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            cur = Me.Cursor
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim SQLVyraz As String
                Dim Jmeno_Tabulky As String

                type_db = JeMDB_TXT()
                SQLVyraz = ""
                'když pracuji s access databází
                If type_db = 1 Then
                    ' Only the hits table is emptied; the target configuration stays.
                    SQLVyraz = "DELETE FROM Hits"
                End If
                'pokud pracuji s txt 
                If type_db = 2 Then
                    Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                    SQLVyraz = "DELETE FROM " & Jmeno_Tabulky
                End If
                'provedení příkazu nad databází
                KONNECT = OpenMdbConnection()
                cmd = New OleDbCommand(SQLVyraz, KONNECT)
                cmd.ExecuteNonQuery()
                CloseMdbConnection(KONNECT)
                cmd = Nothing

                'obnovím strom a zobrazení dat
                If SAVE_DB_FILE.Length > 0 Then
                    OtevriDatabazi()

                    VynulujZasahy()
                    VynulujTabulku()
                    VYBRANY_ZASAH = 0
                    If tvSeznam.Nodes.Count > 0 Then
                        MenuViewerDeleteSelDB.Enabled = True
                        MenuViewerDeleteDB.Enabled = True
                    Else
                        MenuViewerDeleteSelDB.Enabled = False
                        MenuViewerDeleteDB.Enabled = False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
                "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
                ' KONNECT was already cleared by CloseMdbConnection on the success path, so this
                ' call only closes a connection left open by a failure.
                CloseMdbConnection(KONNECT)
                cmd = Nothing
            Finally
                Me.Cursor = cur
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the rows of one round within one session. The rows are limited by day, place, round
    ''' and an ID range from id1 up to id2, and an id2 of -1 leaves the range open for the day's
    ''' last session.
    ''' </summary>
    Private Sub VymazatKolo(ByVal datum As DateTime, ByVal datumkonec As DateTime, _
    ByVal shootplace As Integer, ByVal round As Integer, ByVal id1 As Integer, _
    ByVal id2 As Integer)
        Dim cmd As OleDbCommand
        Dim KONNECT As OleDbConnection
        Dim SQLVyraz As String

        Try
            'pokud je poslední čas, nekontroluji horní hranici ID
            If id2 > -1 Then
                ' The ID bounds repeat the session range used to list the round, so only the rows
                ' shown under that round are removed.
                SQLVyraz = "DELETE FROM Hits WHERE ShootPlace=" & shootplace & _
                " AND Round=" & round.ToString & " AND ActTime>=" & _
                datum.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " AND ActTime<=" & _
                datumkonec.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ID>=" & id1 & " AND ID<" & id2
            Else
                ' bez kontroly 
                SQLVyraz = "DELETE FROM Hits WHERE ShootPlace=" & shootplace & _
                " AND Round=" & round.ToString & " AND ActTime>=" & _
                datum.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " AND ActTime<=" & _
                datumkonec.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                " AND ID>=" & id1
            End If
            'provedení příkazu nad databází
            KONNECT = OpenMdbConnection()
            cmd = New OleDbCommand(SQLVyraz, KONNECT)
            cmd.ExecuteNonQuery()
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
           "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every hit of one place on one day, across all its sessions and rounds.
    ''' </summary>
    Private Sub VymazatMisto(ByVal datum As DateTime, ByVal datumkonec As DateTime, _
    ByVal shootplace As Integer)
        Dim cmd As OleDbCommand
        Dim KONNECT As OleDbConnection
        Dim SQLVyraz As String

        Try
            SQLVyraz = "DELETE FROM Hits WHERE ShootPlace=" & shootplace & _
        " AND ActTime>=" & _
         datum.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " AND ActTime<=" & _
         datumkonec.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
            'provedení příkazu nad databází
            KONNECT = OpenMdbConnection()
            cmd = New OleDbCommand(SQLVyraz, KONNECT)
            cmd.ExecuteNonQuery()
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every hit recorded on one day, from its first to its last second.
    ''' </summary>
    Private Sub VymazatDatum(ByVal datum As DateTime, ByVal datumkonec As DateTime)
        Dim cmd As OleDbCommand
        Dim KONNECT As OleDbConnection
        Dim SQLVyraz As String

        Try
            SQLVyraz = "DELETE FROM Hits WHERE ActTime>=" & _
             datum.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & " AND ActTime<=" & _
             datumkonec.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US"))
            'provedení příkazu nad databází
            KONNECT = OpenMdbConnection()
            cmd = New OleDbCommand(SQLVyraz, KONNECT)
            cmd.ExecuteNonQuery()
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
            "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, MessageBoxIcon.Error)
            CloseMdbConnection(KONNECT)
            cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the hits under the selected tree node after confirmation. For an .mdb database the
    ''' node depth picks a day, a place, a session or a single round. The tree is then reloaded and
    ''' the hit display emptied.
    ''' </summary>
    Private Sub MenuViewerDeleteSelDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewerDeleteSelDB.Click
        'mazání podle úrovně vybrané položky stromu:
        'den, místo, čas nebo kolo

        Dim cur As Cursor
        Dim DatumCasStart As DateTime
        Dim DatumCasEnd As DateTime
        Dim ShootPlace As Integer
        Dim Kolo As Integer
        Dim type_db As Integer
        Dim Jmeno_Tabulky As String
        Dim tabarr() As String
        Dim IdStart As Integer
        Dim IdEnd As Integer
        Dim SQLVyraz As String

        ' The depth is the number of FullPath parts, the same rule AfterSelect uses.
        tabarr = Split(tvSeznam.SelectedNode.FullPath, "\")

        If MessageBox.Show(MainForm.LNG.LoadString("DeleteSelHits", _
         "Chcete opravdu vymazat zásahy", MainForm.LANG_ID) & " '" & tvSeznam.SelectedNode.FullPath & "'?", _
        MainForm.LNG.LoadString("ATarget", "ATarget", MainForm.LANG_ID), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            cur = Me.Cursor
            Try
                Me.Cursor = Cursors.WaitCursor
                type_db = JeMDB_TXT()
                SQLVyraz = ""
                If type_db = 1 Then
                    Select Case tabarr.Length
                        Case 1 'mazání jednoho dne
                            DatumCasStart = CType(tvSeznam.SelectedNode.Tag, DateTime)
                            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
                             DatumCasStart.Day, 23, 59, 59)
                            VymazatDatum(DatumCasStart, DatumCasEnd)

                        Case 2 'mazání jednoho místa
                            DatumCasStart = CType(tvSeznam.SelectedNode.Parent.Tag, DateTime)
                            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
                             DatumCasStart.Day, 23, 59, 59)
                            ShootPlace = CType(tvSeznam.SelectedNode.Tag, Integer)
                            VymazatMisto(DatumCasStart, DatumCasEnd, ShootPlace)

                        Case 3 'mazání všech kol jednoho času
                            ' A session is deleted round by round, through the round nodes already
                            ' loaded under it. AfterSelect loaded them when the session node was
                            ' selected.
                            Dim ll As Integer = 0
                            For ll = 0 To tvSeznam.SelectedNode.Nodes.Count - 1

                                DatumCasStart = CType(tvSeznam.SelectedNode.Nodes(ll).Parent.Parent.Parent.Tag, DateTime)
                                DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
                                 DatumCasStart.Day, 23, 59, 59)
                                ShootPlace = CType(tvSeznam.SelectedNode.Nodes(ll).Parent.Parent.Tag, Integer)
                                Kolo = CType(tvSeznam.SelectedNode.Nodes(ll).Tag, Integer)
                                IdStart = CType(tvSeznam.SelectedNode.Nodes(ll).Parent.Tag, Integer)
                                IdEnd = -1
                                ' The next session's first ID closes the range. For the last
                                ' session -1 tells VymazatKolo to leave it open.
                                If Not IsNothing(tvSeznam.SelectedNode.Nodes(ll).Parent.NextNode) Then
                                    IdEnd = CType(tvSeznam.SelectedNode.Nodes(ll).Parent.NextNode.Tag, Integer)
                                End If
                                VymazatKolo(DatumCasStart, DatumCasEnd, ShootPlace, Kolo, IdStart, IdEnd)

                            Next ll

                        Case 4 'mazání jednoho kola
                            DatumCasStart = CType(tvSeznam.SelectedNode.Parent.Parent.Parent.Tag, DateTime)
                            DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, _
                             DatumCasStart.Day, 23, 59, 59)
                            ShootPlace = CType(tvSeznam.SelectedNode.Parent.Parent.Tag, Integer)
                            Kolo = CType(tvSeznam.SelectedNode.Tag, Integer)
                            IdStart = CType(tvSeznam.SelectedNode.Parent.Tag, Integer)
                            IdEnd = -1
                            If Not IsNothing(tvSeznam.SelectedNode.Parent.NextNode) Then
                                IdEnd = CType(tvSeznam.SelectedNode.Parent.NextNode.Tag, Integer)
                            End If
                            VymazatKolo(DatumCasStart, DatumCasEnd, ShootPlace, Kolo, IdStart, IdEnd)

                    End Select
                End If
                ' For a text database the statement is built in full here, with the next session's
                ' ID added as an upper bound only when a following session exists.
                If type_db = 2 Then
                    Jmeno_Tabulky = Path.GetFileName(SAVE_DB_FILE)
                    ' A text database deletes the selected round, within its day and session.
                    DatumCasStart = CType(tvSeznam.SelectedNode.Parent.Parent.Parent.Tag, DateTime)
                    DatumCasEnd = New DateTime(DatumCasStart.Year, DatumCasStart.Month, DatumCasStart.Day, 23, 59, 59)
                    SQLVyraz = "DELETE FROM " & Jmeno_Tabulky & " WHERE ShootPlace=" & tvSeznam.SelectedNode.Parent.Parent.Tag & " AND Round=" & tvSeznam.SelectedNode.Tag.ToString & " AND ActTime>=" & _
                    DatumCasStart.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ActTime<=" & DatumCasEnd.ToString("#MM/dd/yyyy hh:mm:ss tt#", New CultureInfo("en-US")) & _
                    " AND ID>=" & tvSeznam.SelectedNode.Parent.Tag & If(IsNothing(tvSeznam.SelectedNode.Parent.NextNode), "", " AND ID<" & tvSeznam.SelectedNode.Parent.NextNode.Tag)
                    Dim KONNECT As OleDbConnection = OpenMdbConnection()
                    Dim cmd As New OleDbCommand(SQLVyraz, KONNECT)
                    cmd.ExecuteNonQuery()
                    CloseMdbConnection(KONNECT)
                End If

                'obnovím strom a zobrazení dat
                If SAVE_DB_FILE.Length > 0 Then
                    ' The tree is rebuilt from the database, so deleted days, places and rounds
                    ' disappear and the first remaining branch is selected again.
                    OtevriDatabazi()
                    VynulujZasahy()
                    VynulujTabulku()
                    VYBRANY_ZASAH = 0
                    If tvSeznam.Nodes.Count > 0 Then
                        MenuViewerDeleteSelDB.Enabled = True
                        MenuViewerDeleteDB.Enabled = True
                    Else
                        MenuViewerDeleteSelDB.Enabled = False
                        MenuViewerDeleteDB.Enabled = False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, MainForm.LNG.LoadString("ErrorReadingDB", _
                "Chyba při čtení databáze", MainForm.LANG_ID), MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
            Finally
                Me.Cursor = cur
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deleting a selection is offered only while the tree has focus and contains at least one
    ''' node.
    ''' </summary>
    Private Sub tvSeznam_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSeznam.Enter
        'pokud je strom neprázdný lze povolit mazání vybraných položek
        If tvSeznam.Nodes.Count > 0 Then
            MenuViewerDeleteSelDB.Enabled = True
        Else
            MenuViewerDeleteSelDB.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Leaving the tree disables deletion of the selection again.
    ''' </summary>
    Private Sub tvSeznam_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSeznam.Leave
        'při ztrátě fokusu zakážu mazání výběru
        MenuViewerDeleteSelDB.Enabled = False
    End Sub

End Class
