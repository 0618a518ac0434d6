' Declares a dialog form's controls, its cleanup and its shared state: a reference to the main
' window, Win32 flag constants, four string arrays and a shlwapi import for building relative
' paths. The constructor builds the controls and Dispose releases them through the designer's
' component container. The arrays and MainForm are Nothing until other code assigns them.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DlgVolby
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form is still disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True), not from the
            ' finalizer, and only if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and rebinds them if
    ''' a field is assigned a new control.
    ''' </summary>
    Friend WithEvents lblMDBFoler As System.Windows.Forms.Label
    Friend WithEvents lblHowSave As System.Windows.Forms.Label
    Friend WithEvents chbZeptatNaUlozeni As System.Windows.Forms.CheckBox
    Friend WithEvents grpUkladaniTXT As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelTXTSaveFolder As System.Windows.Forms.Button
    Friend WithEvents txtTXTSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblTXTFoler As System.Windows.Forms.Label
    Friend WithEvents cbUkladat As System.Windows.Forms.ComboBox
    Friend WithEvents txtMaxRozmerTerce As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxRozmerTerce As System.Windows.Forms.Label
    Friend WithEvents grpLedTimeout As System.Windows.Forms.GroupBox
    Friend WithEvents chbLED5 As System.Windows.Forms.CheckBox
    Friend WithEvents chbLED4 As System.Windows.Forms.CheckBox
    Friend WithEvents chbLED3 As System.Windows.Forms.CheckBox
    Friend WithEvents chbLED2 As System.Windows.Forms.CheckBox
    Friend WithEvents chbLED1 As System.Windows.Forms.CheckBox
    Friend WithEvents grpProgramPriority As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These radio buttons share one GroupBox, so WinForms keeps at most one of them checked.
    ''' </summary>
    Friend WithEvents rbPrioIdle As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrioBelowNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrioNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrioAboveNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrioHigh As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrioRealTime As System.Windows.Forms.RadioButton
    Friend WithEvents grpPresnost As System.Windows.Forms.GroupBox
    Friend WithEvents lblDvojtecka As System.Windows.Forms.Label
    Friend WithEvents lblPresnost As System.Windows.Forms.Label
    Friend WithEvents txtPresnostPX As System.Windows.Forms.TextBox
    Friend WithEvents txtPresnostMM As System.Windows.Forms.TextBox
    Friend WithEvents lblStrYPX As System.Windows.Forms.Label
    Friend WithEvents lblStrXPX As System.Windows.Forms.Label
    Friend WithEvents lblMaxRozmerTercePX As System.Windows.Forms.Label
    Friend WithEvents lblBulletmm As System.Windows.Forms.Label
    Friend WithEvents grpDefHitNohit As System.Windows.Forms.GroupBox
    Friend WithEvents lblHitIs2 As System.Windows.Forms.Label
    Friend WithEvents txtHitIs As System.Windows.Forms.TextBox
    Friend WithEvents lblHitIs1 As System.Windows.Forms.Label
    Friend WithEvents chbShooterName As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Friend and never assigned here, so it stays Nothing until the caller sets it.
    ''' </summary>
    Friend MainForm As ATarget 'promìnná ukládající odkaz na hlavní okno

    ''' <summary>
    ''' Passed as dwAttrFrom or dwAttrTo so PathRelativePathTo treats that path as a directory.
    ''' </summary>
    Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10

    Const sndAsync As Integer = &H1
    Const sndSync As Integer = &H0

    ''' <summary>
    ''' Declared without bounds, so each array is Nothing until it is assigned or ReDim'd.
    ''' </summary>
    Dim NAZVY_TERCU() As String
    Dim IMGSOUBORY_TERCU() As String
    Dim SOUBORY_TERCU() As String
    Dim VELIKOSTI_TERCU() As String

    ''' <summary>
    ''' The pszPath buffer must hold at least MAX_PATH (260) characters, and the call returns False
    ''' when no relative path exists, such as between different drives.
    ''' </summary>
    Declare Auto Function PathRelativePathTo Lib "shlwapi.dll" (ByVal pszPath As System.Text.StringBuilder, ByVal pszFrom As String, ByVal dwAttrFrom As Integer, ByVal pszTo As String, ByVal dwAttrTo As Integer) As Boolean

    ''' <summary>
    ''' InitializeComponent must run first so the control fields are created before any other code
    ''' uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
