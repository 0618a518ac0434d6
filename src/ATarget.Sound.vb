Imports System.IO
Imports System.Media
Imports System.Threading
Imports System.Data.OleDb

Partial Public Class ATarget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the whole file into a byte array sized to the file's length. It returns Nothing if the
    ''' file does not exist or if opening or reading throws.
    ''' </summary>
    Public Function NactiZvuk(ByVal path As String) As Byte()
        Dim sound_data() As Byte = Nothing
        Try
            If System.IO.File.Exists(path) Then
                Using Stream As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim sound_length As Long = Stream.Length
                    ' With upper bound length minus one, a 1024-byte file gives indexes 0 to 1023.
                    ReDim Preserve sound_data(sound_length - 1)
                    Stream.Read(sound_data, 0, CInt(sound_length))
                    Stream.Close()
                    Return sound_data
                End Using
            End If
        Catch Ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Plays a sound given by name through sndPlaySound, but only when ZVUK_POVOLEN equals 1. Any
    ''' exception is swallowed and leaves the status at 0.
    ''' </summary>
    Public Function PrehrajZvuk(ByVal soubor As String, ByVal uFlags As Long) As Boolean
        Dim bStatus As Long = 0
        Try
            If ZVUK_POVOLEN = 1 Then
                bStatus = sndPlaySound(soubor, uFlags)
            End If
        Catch
        End Try
        ' The Long status becomes a Boolean: 0 gives False and any nonzero value gives True.
        Return bStatus
    End Function
    ' Prehrani jakekoliv byte zvukove napovidky, která je definovana v konstantě
    Public Function PrehrajZvuk(ByVal soundbyte() As Byte, ByVal uFlags As Long) As Boolean
        Dim bStatus As Long = 0
        Try
            ' This overload also needs a non-Nothing buffer. It logs to DIAG before and after
            ' playback, then flushes that log.
            If ZVUK_POVOLEN = 1 And Not IsNothing(soundbyte) Then
                WriteLog(DIAG, "Prehravam...")
                bStatus = sndPlaySound(soundbyte, uFlags)
                WriteLog(DIAG, "Prehrano")
                FlushLog(DIAG, "atarget")
            End If
        Catch
        End Try
        Return bStatus
    End Function
End Class
