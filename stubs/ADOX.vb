' Stand-in for ADOX.Catalog (Microsoft ADO Ext. for DDL, a COM library that Mono lacks), compiled
' into ATarget on non-Windows builds. The Jet stand-in keeps each .mdb as an SQLite file, and an
' empty file is an empty SQLite database.
Imports System.IO

Namespace Global.ADOX
    Public Class Catalog
        ''' <summary>The connection to the database that Create made, left open by it.</summary>
        Public ActiveConnection As System.Data.OleDb.OleDbConnection

        ''' <summary>
        ''' Makes the empty database file named by Data Source in the connection string, and opens
        ''' it as the active connection.
        ''' </summary>
        Public Function Create(ByVal connectString As String) As Object
            For Each part As String In connectString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    File.Create(kv(1).Trim()).Dispose()
                End If
            Next
            ActiveConnection = New System.Data.OleDb.OleDbConnection(connectString)
            ActiveConnection.Open()
            Return ActiveConnection
        End Function
    End Class
End Namespace
