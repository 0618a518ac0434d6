Imports System.Drawing.Printing

''' <summary>
''' Holds the PrintDocument that the print template is drawn into. InitTiskDokumentu makes a new
''' one for each printed page.
''' </summary>
Public Class DocumentPrinter
    Private Document As PrintDocument

    Public Sub New(ByVal printdoc As PrintDocument)
        Document = printdoc
    End Sub
End Class
