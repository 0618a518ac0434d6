''' <summary>
''' Encodes and decodes Base64 by hand, treating each character as one byte value through Asc and
''' Chr. Base64_Encode takes three characters at a time with 1-based Mid, splits their 24 bits into
''' four 6-bit indexes and maps them through csBase64; no '=' padding is added, so "M" becomes "TQ".
''' Base64_Decode reads groups of four and emits each byte only when the later of its two source
''' characters decodes.
''' </summary>
Public Class Coding64
    Private Const csBase64 As String = _
    "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"

    Public Function Base64_Encode(ByVal sInput As String) As String
        Dim i As Object
        Dim uChar(3) As Object
        Dim outChar(4) As Object
        Base64_Encode = ""
        For i = 1 To Len(sInput) Step 3
            uChar(1) = Asc(Mid(sInput, i, 1))
            uChar(2) = Asc(Mid(sInput, i + 1, 1) & Chr(0))
            uChar(3) = Asc(Mid(sInput, i + 2, 1) & Chr(0))
            ' For "Man" (77, 97, 110): 77 / 4 floors to 19, then 1*16+6 = 22, 1*4+1 = 5 and 110
            ' And 63 = 46, giving "TWFu".
            outChar(1) = Int(uChar(1) / 4)
            outChar(2) = (uChar(1) And 3) * 16 + Int(uChar(2) / 16)
            If Len(sInput) >= i + 1 Then
                outChar(3) = (uChar(2) And 15) * 4 + Int(uChar(3) / 64)
            Else
                outChar(3) = -1
            End If
            If Len(sInput) >= i + 2 Then
                outChar(4) = uChar(3) And 63
            Else
                outChar(4) = -1
            End If
            Base64_Encode = Base64_Encode & _
                MimeEncode(outChar(1)) & _
                MimeEncode(outChar(2)) & _
                MimeEncode(outChar(3)) & _
                MimeEncode(outChar(4))
        Next i
    End Function

    Public Function Base64_Decode(ByVal sInput As String) As String
        Dim i As Object
        Dim uChar(4) As Object
        Base64_Decode = ""
        For i = 1 To Len(sInput) Step 4
            uChar(1) = MimeDecode(Mid(sInput, i, 1))
            uChar(2) = MimeDecode(Mid(sInput, i + 1, 1))
            uChar(3) = MimeDecode(Mid(sInput, i + 2, 1))
            uChar(4) = MimeDecode(Mid(sInput, i + 3, 1))
            If uChar(2) >= 0 Then
                ' And 255 drops the bits shifted above the low byte; for "TQ", 19*4 + 16/16 = 77
                ' gives "M".
                Base64_Decode = Base64_Decode & Chr((uChar(1) * 4 + Int(uChar(2) / 16)) And 255)
            End If
            If uChar(3) >= 0 Then
                Base64_Decode = Base64_Decode & Chr((uChar(2) * 16 + Int(uChar(3) / 4)) And 255)
            End If
            If uChar(4) >= 0 Then
                Base64_Decode = Base64_Decode & Chr((uChar(3) * 64 + uChar(4)) And 255)
            End If
        Next i
    End Function

    Private Function MimeEncode(ByVal iInput) As String
        iInput = CInt(iInput)
        If iInput >= 0 Then
            MimeEncode = Mid(csBase64, iInput + 1, 1)
        Else
            MimeEncode = ""
        End If
    End Function

    Private Function MimeDecode(ByVal sInput) As Object
        sInput = CStr(sInput)
        If Len(sInput) = 0 Then
            MimeDecode = -1
        Else
            ' InStr gives 0 for a character outside the alphabet, so '=' decodes to -1 and adds
            ' nothing.
            MimeDecode = InStr(csBase64, sInput) - 1
        End If
    End Function
End Class
