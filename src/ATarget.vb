Imports System.Runtime.InteropServices
Imports System.Media
Imports System.Text
Imports System.Threading
Imports System.ComponentModel
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ATarget
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' With WithEvents, Handles clauses attach to whatever object the field holds. Assigning a new
  ''' control here moves those handlers to it and detaches them from the old one.
  ''' </summary>
  Friend WithEvents TimerPreblikni As System.Windows.Forms.Timer
  Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
  Friend WithEvents tsLabel As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents tsTimeServer As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents tsMezera As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents TabZasahy As System.Windows.Forms.DataGridView
  Friend WithEvents panelKolo As System.Windows.Forms.Panel
  Friend WithEvents txtKolo As System.Windows.Forms.TextBox
  Friend WithEvents lblKolo As System.Windows.Forms.Label
  Friend WithEvents lblKoloText As System.Windows.Forms.Label
  Friend WithEvents panelAdresaTerce As System.Windows.Forms.Panel
  Friend WithEvents txtTargetPlace As System.Windows.Forms.TextBox
  Friend WithEvents lblTargetPlace As System.Windows.Forms.Label
  Friend WithEvents lblTargetAdd As System.Windows.Forms.Label
  Friend WithEvents lblShootPlace As System.Windows.Forms.Label
  Friend WithEvents pbTimeServer As System.Windows.Forms.PictureBox
  Friend WithEvents pbTimeClient As System.Windows.Forms.PictureBox
  Friend WithEvents LedRed As System.Windows.Forms.PictureBox
  Friend WithEvents LedGreen As System.Windows.Forms.PictureBox
  Friend WithEvents LedCervena As System.Windows.Forms.PictureBox
  Friend WithEvents LedZelena As System.Windows.Forms.PictureBox
  Friend WithEvents LedBila As System.Windows.Forms.PictureBox
  Friend WithEvents LEDPanel As System.Windows.Forms.Panel
  Friend WithEvents Led5 As System.Windows.Forms.PictureBox
  Friend WithEvents Led4 As System.Windows.Forms.PictureBox
  Friend WithEvents Led3 As System.Windows.Forms.PictureBox
  Friend WithEvents Led2 As System.Windows.Forms.PictureBox
  Friend WithEvents Led1 As System.Windows.Forms.PictureBox
  Friend WithEvents pbTarget As System.Windows.Forms.PictureBox
  Friend WithEvents MenuFile As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuEnd As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuAction As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuActionStart As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuActionStop As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuMode As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuModeTrenink As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuModeZavod As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuKalibration As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuKalibrationStart As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuTools As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuOptions As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuSound As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuSoundOn As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuSoundOff As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuHelp As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuInfo As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
  Friend WithEvents MenuViewer As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents lblCas As System.Windows.Forms.Label
  Friend WithEvents lblPoint As System.Windows.Forms.Label
  Friend WithEvents lblCelkCas As System.Windows.Forms.Label
  Friend WithEvents lblHits As System.Windows.Forms.Label
  Friend WithEvents TimerBlikejKonec As System.Windows.Forms.Timer
  Friend WithEvents lblJmeno As System.Windows.Forms.Label
  Friend WithEvents txtJmeno As System.Windows.Forms.TextBox

  ''' <summary>
  ''' Declared WithEvents so that print handlers can attach through Handles. The page setup and
  ''' print dialogs need a document assigned before they are shown.
  ''' </summary>
  Friend WithEvents MyPrintDocument As System.Drawing.Printing.PrintDocument
  Friend WithEvents menuPrint As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents menuPrintPreview As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents menuDoPrint As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents MyPrintDialog As System.Windows.Forms.PrintDialog
  Friend WithEvents MyPageSetupDialog As System.Windows.Forms.PageSetupDialog
  Friend WithEvents menuPageSetup As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents menuSelectTemplate As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog

#Region "User32 DLL"

    ''' <summary>
    ''' Returns 0 when the index is not a valid metric, so a 0 here may mean an error rather than a
    ''' real size.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetSystemMetrics", ExactSpelling:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
    End Function
    ''' <summary>
    ''' Without CharSet this binds to the ANSI entry point, so characters outside the ANSI code page
    ''' in a section, key, value or path are not kept. Because SetLastError is on,
    ''' Marshal.GetLastWin32Error gives the cause after a False return.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", SetLastError:=True)> _
    Private Shared Function WritePrivateProfileString( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Boolean
    End Function
    ''' <summary>
    ''' nSize must not exceed the StringBuilder capacity. When the value does not fit, it is cut
    ''' off, and the return value (characters copied, without the terminating null) is then nSize -
    ''' 1.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileString", SetLastError:=True)> _
    Private Shared Function GetPrivateProfileString( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' pszPath needs a capacity of at least MAX_PATH (260) characters before the call. Pass
    ''' FILE_ATTRIBUTE_DIRECTORY as the attribute when that side is a folder. The call returns False
    ''' when no relative path exists, for example between two drives.
    ''' </summary>
    <DllImport("shlwapi.dll", EntryPoint:="PathRelativePathTo", CharSet:=CharSet.Auto)> _
    Public Shared Function PathRelativePathTo( _
        ByVal pszPath As StringBuilder, _
        ByVal pszFrom As String, _
        ByVal dwAttrFrom As Integer, _
        ByVal pszTo As String, _
        ByVal dwAttrTo As Integer) As Boolean
    End Function

#End Region

    ''' <summary>
    ''' The port or address name goes to the DLL as a Char array, not as a String, while baudrate or
    ''' port and xysize go as 32-bit integers.
    ''' </summary>
    <DllImport("Aptarget.dll", EntryPoint:="OpenConnection")> _
    Public Shared Function OpenConnection(ByVal name As Char(), ByVal baudrate As Int32, ByVal xysize As Int32) As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="OpenIPConnection")> _
    Public Shared Function OpenIPConnection(ByVal ip As Char(), ByVal port As Int32, ByVal xysize As Int32) As Int32
    End Function
    ''' <summary>
    ''' Serial and IP connections each have their own close call, separate from CloseIPConnection
    ''' below.
    ''' </summary>
    <DllImport("Aptarget.dll", EntryPoint:="CloseConnection")> _
    Public Shared Function CloseConnection() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="CloseIPConnection")> _
    Public Shared Function CloseIPConnection() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="HledaniTerce")> _
    Public Shared Function HledaniTerce(ByVal hledat As Int32) As Int32
    End Function
    ''' <summary>
    ''' Every argument except index is ByRef and is filled in by the DLL. Values left in these
    ''' variables before the call should not be relied on afterwards.
    ''' </summary>
    <DllImport("Aptarget.dll", EntryPoint:="PrislySouradnice")> _
    Public Shared Function PrislySouradnice(ByRef ok As Int32, ByRef x As Int32, ByRef y As Int32, ByRef gun As Int32, ByRef target As Int32, ByRef hit As Int32, ByVal index As Int32) As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="JeSpojeni")> _
    Public Shared Function JeSpojeni() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="SouradniceJsouOK")> _
    Public Shared Function SouradniceJsouOK() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="VysliDotazAdresa")> _
    Public Shared Function VysliDotazAdresa() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="VysliIPDotazAdresa")> _
    Public Shared Function VysliIPDotazAdresa() As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="KontrolaAdresyTerce")> _
    Public Shared Function KontrolaAdresyTerce(ByVal adresa As Int32) As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="WriteLogBuff")> _
    Public Shared Function WriteLogBuff(ByVal diagnostika As Int32, ByVal t1 As Char()) As Int32
    End Function
    <DllImport("Aptarget.dll", EntryPoint:="FlushLog")> _
        Public Shared Function FlushLog(ByVal diagnostika As Int32, ByVal jmenolog As Char()) As Int32
    End Function
    ''' <summary>
    ''' Two overloads share the ANSI entry point. The Byte() form is for a sound image held in
    ''' memory, and the String form is for a name. A Declare statement passes String as ANSI by
    ''' default, which matches the "A" alias.
    ''' </summary>
    Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" (ByVal lpszSoundName As Byte(), ByVal uFlags As Integer) As Integer
    Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer
    Const sndAsync As Integer = &H1 ' play asynchronously 
    Const sndSync As Integer = &H0 ' play synchronously (default) 
    Const sndNoDef As Integer = &H2 ' silence not default, if sound not found 
    ''' <summary>
    ''' Set this flag only with the Byte() overload. It makes the first argument a whole sound image
    ''' in memory, such as SoundByte, instead of a name.
    ''' </summary>
    Const sndMem As Integer = &H4
    Const sndNoWait As Integer = &H2000
    Const sndAlias As Integer = &H10000
    Const sndFileName As Integer = &H20000
    'Atributy adresarù a souboru
    Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10

    'pole bodovych hodnot kruhu
    Public KRUHY() As Double
    'Pole hodnot jednotlivych kruznic
    Private BODY() As Double
    'Pole hitu
    Public HIT() As Boolean
    'Největší vykreslená terč v kontrole! Berme rozměr terčů od 75mm do 1000mm.
    'Velikost je nutná pro vykreslování terčů.
    Public MAX_ROZMER_TERCE As Integer
    'Velikost je nutná pro vykreslování terčů pro imprimování.
    Public MAX_IMP_ROZMER_TERCE As Integer
    'Rozmer terce v mm. Jde nastavit poslanim prikazu z aplikace. Pokud nepreje, jde zjistit. Pri vypnuti aplikace se musi ulozit do INI.
    'Vychozi hodnota 750mm.
    Public ROZMER_TERCE As Integer
    'Presnost. Shodny zasah z A-target nemuze byt u jinaho nebo stejneho bodu, tu kvuli teto vzdalenosti je v tomto radiu pak vracen ten, ktery je zaznamenán jako první.
    'Zaznamenavaji se v tomto radiu v rozsahu od náboje pùvodního zásahu až po víc než nabij!!!! Nebo zobrazujeme v diagnosticiák okně.
    Public PRESNOST_IMP_MM As Integer
    'Co je 5 mm v pixlech. Vypocti se, protoze nevime jaky je terc a tak nevime, jak je velky.
    Public PRESNOST_IMP_PX As Integer

    'Presnost. Shodny zasah z A-target nemuze byt u jinaho nebo stejneho bodu, tu kvuli teto vzdalenosti je v tomto radiu pak vracen ten, ktery je zaznamenán jako první.
    'Zaznamenavaji se v tomto radiu v rozsahu od náboje pùvodního zásahu až po víc než nabij!!!! Nebo zobrazujeme v diagnosticiák okně.
    Public PRESNOST_MM As Integer
    'Co je 5 mm v pixlech. Vypocti se, protoze nevime jaky je terc a tak nevime, jak je velky.
    Public PRESNOST_PX As Integer

    'Bez jakého procenta chyby nebudeme brát v úvahu terč jako vykreslený, a nenásobíme přepočet.
    '1 = 100%
    Public PRESNOST As Double

    'Velikost v pixelech od levého kraje a nahoøe ==> suøadnice stredu terce je
    Private OKRAJ_TERCE_X As Integer
    Private OKRAJ_TERCE_Y As Integer
    Public STRED_TERC_X As Integer
    Public STRED_TERC_Y As Integer
    Public STRED_IMP_TERC_X As Integer
    Public STRED_IMP_TERC_Y As Integer
    Public JMENO_TERCE As String

    Public MODE As Integer   'treninkovy (1) nebo zavodni (0)
    Public CAS As Integer   'pocet sekund do dalsiho vystrelu
    Public CAS1 As Integer   'nastaveny pocet sekund do dalsiho vystrelu
    Public CAS2 As Integer

    'konstanty x a y, spocteny pop.2 pomoci souradnic 3 bodù na kruznici
    'dopocteny o stred A-targetu
    Private PREPOCET_SOUR_X As Double
    Private PREPOCET_SOUR_Y As Double
    Private DELKA1 As Int32
    Private StartCas As Date
    Private KALIBRACE As Boolean
    Public Prumer_naboje As Double
    Public HitIs As Double

    Public ZVUK_POVOLEN As Int32
    'Sdílené promìnné
    Public SOUND_DIR As String
    Public LANG_DIR As String
    Public IMG_DIR As String
    Public TERC_DIR As String
    Public SOUND_ZASAH As String

    Public Zobrazit_Soradnice_zasahu As Int32
    Public Prehodit_Soradnice_Terce As Int32
    Public AktivacePrvnim As Int32
    Public ZasahNezasahZTerce As Int32

    Public UkladatMDBData As Int32
    Public UkladatTXTData As Int32
    Public ZeptatNaUlozeni As Int32
    Public SAVE_MDB_FILE As String
    Public SAVE_TXT_FILE As String
    Public SAVE_MDW_FILE As String
    Public SAVE_MDW_NAME As String
    Public SAVE_MDW_PASS As String

    Public MinCasMeziZasahy As Int64
    Private CasPoslednihoZasahu As Int64

    'Globální promìnné
    Private STOP_KOMUNIKACE As Int32       'hodnota 1 ukoncí vyhodnocování komunikace (spojení)
    Private VYBRANY_ZASAH As Int32         'ukládá index(pøíp.kruh) ve kterém je zásah
    Private BOD_ZASAHU As String           'ukládá popis bodu na kruhu ve kterém je zásah
    Private SHOOT_PLACE As Int32           'ukládá místo støílení na terèíku
    'DLL zasah
    Public HitIsCircleType() As String = New String(2) {}
    Public TercImgFile As String
    Public TercFile As String

    Public LNG As CLang
    Public LANG_ID As Int32

    Public NEZASAH_BLIK_LED As Int32    'zda chci nebo nechci blikat led náprsenky pøi nezásahu

    Private lTimerSourThread As System.Threading.Thread
    Private lTimerPortThread As System.Threading.Thread
    Private lTimerIPThread As System.Threading.Thread
    Private lSoundThread As System.Threading.Thread
    Private lUlozThread As System.Threading.Thread
    Private lTimerZavodni As System.Threading.Thread
    Private lTimeSynch As System.Threading.Thread

    ''' <summary>
    ''' Each worker thread field above has a matching pair of Boolean flags here. Keep a new
    ''' thread's pair in the same pattern.
    ''' </summary>
    Private UKONCIT_VLAKNO_TIMER_SOUR As Boolean
    Private THREAD_TIMER_SOUR_UKONCEN As Boolean
    Private UKONCIT_VLAKNO_TIMER_PORT As Boolean
    Private THREAD_TIMER_PORT_UKONCEN As Boolean
    Private UKONCIT_VLAKNO_TIMER_IP As Boolean
    Private THREAD_TIMER_IP_UKONCEN As Boolean
    Private UKONCIT_VLAKNO_SOUND As Boolean
    Private THREAD_SOUND_UKONCEN As Boolean
    Private UKONCIT_VLAKNO_UKLADANI As Boolean
    Private THREAD_UKLADANI_UKONCEN As Boolean
    Private UKONCIT_VLAKNO_TIME_SYNCH As Boolean
    Private THREAD_TIME_SYNCH_UKONCEN As Boolean

    'Pro hledani terce
    Private dlgFindTarget As DlgFindTarget
    Private AdresaTerce As Int32
    Private VYSLAT As Boolean
    Private PREHRAJ As Boolean

    Public SoundByte() As Byte
    Private NehledatTerce As Int32

    Private DIAG As Int32
    Private XYSize As Int32

    Private myConnection As System.Data.OleDb.OleDbConnection
    Private Round As Int32
    Private Hits As Int32

    Public TimeServer As Int32
    Public PortTimeServer As Int32
    Public PortTimeClient As Int32
    Public IPTimeServer As String
    Public TimeSynchEvery As Int32
    Public LockZASAHDB As Int32

    Public UkazatJmeno As Int32

    Private PrintTemplate As String

    Private ZASAHY() As S_Zasah
    Private ZASAHYDB() As S_ZasahDB

    Private FormLeft As Int32
    Private FormTop As Int32
    Private FormWidth As Int32
    Private FormHeight As Int32
    Private FormState As String

    Public AppPrio As String

    Private x_border As Int32
    Private y_border As Int32
    Private y_caption As Int32
    Private y_menu As Int32

    'Promìnné komunikace
    Private strCommPort As String
    Private strCommBit As String

    Public COMPorts() As String
    Public IPAdress() As String
    Public IPPort As Int32
    Public FIND_TARGET As Boolean

    Public IndexCOMPort As Int32
    Public IndexIP As Int32

    Private ChybaHledaniTerce As Int32
    Public KOMUNIKACE As String

    'Tisk.
    Private MyDocumentPrinter As DocumentPrinter

  ''' <summary>
  ''' InitializeComponent must run first. Until it does, every WithEvents control field is Nothing
  ''' and no designer event handler is attached.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' disposing is False when this runs from the finalizer. Managed objects such as components
    ' must then be left alone, which the check here ensures.
    Try
      ' components stays Nothing when the designer added no non-visual components, so calling it
      ' without the check would throw.
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      ' Kept in Finally so the base form releases its window handle and controls even if
      ' components.Dispose throws.
      MyBase.Dispose(disposing)
    End Try
  End Sub
End Class
