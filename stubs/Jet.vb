' Stand-in for Jet (Microsoft.Jet.OLEDB.4.0 through System.Data.OleDb, which Mono does not
' implement), compiled into ATarget on non-Windows builds, where these source types take the place
' of System.Data's. It hands on to SQLite through Mono.Data.Sqlite: an .mdb is an SQLite file. With
' "Extended Properties=Text" the Data Source is a folder and each tab-delimited file in it is a
' table named by its file name, typed by the folder's schema.ini. The program's Jet SQL is
' translated as it is written. Workgroup file, user and password are accepted, not checked.
Namespace Global.System.Data.OleDb
    Public Class OleDbException
        Inherits Runtime.InteropServices.ExternalException

        Public Sub New(ByVal message As String, ByVal code As Integer)
            MyBase.New(message, code)
        End Sub
    End Class

    Public Enum OleDbType
        Binary = 128
    End Enum

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits Collections.ObjectModel.Collection(Of OleDbParameter)

        ''' <summary>
        ''' The name, type and size are all dropped, so the parameter holds only a Value set later.
        ''' System.Data's Add records them on the new parameter as ParameterName, OleDbType and
        ''' Size.
        ''' </summary>
        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer) As OleDbParameter
            Return AddWithValue(name, Nothing)
        End Function

        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.Value = value}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbConnection
        Private ReadOnly Settings As New Common.DbConnectionStringBuilder()
        Friend Sqlite As Global.Mono.Data.Sqlite.SqliteConnection
        ''' <summary>The folder of the text driver, or Nothing for a database file.</summary>
        Friend Folder As String

        Public Sub New(ByVal connectionString As String)
            Settings.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' Only Data Source and Extended Properties are read, and Provider is ignored. Calling Open
        ''' on an open connection replaces Sqlite with a second connection here, where System.Data's
        ''' Open throws InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            Dim source As String = CStr(Settings("Data Source")).Replace("\"c, "/"c)
            Dim extended As Object = Nothing
            If Settings.TryGetValue("Extended Properties", extended) AndAlso CStr(extended).StartsWith("Text", StringComparison.OrdinalIgnoreCase) Then
                If Not IO.Directory.Exists(source) Then Throw New OleDbException("'" & source & "' is not a valid path.", -2147467259)
                Folder = source
                source = ":memory:"
            ElseIf Not IO.File.Exists(source) Then
                Throw New OleDbException("Could not find file '" & source & "'.", -2147467259)
            End If
            Sqlite = New Global.Mono.Data.Sqlite.SqliteConnection("Data Source=" & source)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
            Sqlite = Nothing
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New(ByVal sql As String, ByVal conn As OleDbConnection)
            CommandText = sql
            Connection = conn
        End Sub

        ''' <summary>
        ''' There is no check that the connection is open, unlike System.Data's ExecuteNonQuery,
        ''' which throws InvalidOperationException for a closed connection.
        ''' </summary>
        Public Function ExecuteNonQuery() As Integer
            Return Run(Function(c) c.ExecuteNonQuery())
        End Function

        ''' <summary>Runs the translated SQL on the open connection, with Jet's error codes.</summary>
        Friend Function Run(Of T)(ByVal work As Func(Of Global.Mono.Data.Sqlite.SqliteCommand, T)) As T
            Dim sql As String = Translate(CommandText, Connection.Folder IsNot Nothing)
            Try
                Dim tables As New List(Of TextTable)
                If Connection.Folder IsNot Nothing Then
                    For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sql, "\bFROM\s+""([^""]+)""", Text.RegularExpressions.RegexOptions.IgnoreCase)
                        tables.Add(New TextTable(Connection, m.Groups(1).Value))
                    Next
                End If
                Using c As New Global.Mono.Data.Sqlite.SqliteCommand(sql, Connection.Sqlite)
                    For Each p As OleDbParameter In Parameters
                        ' Jet binds ? by position; so does SQLite for parameters without a name.
                        c.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter() With {.Value = p.Value})
                    Next
                    Run = work(c)
                End Using
                If sql.TrimStart().StartsWith("DELETE", StringComparison.OrdinalIgnoreCase) Then tables.ForEach(Sub(tt) tt.Save())
            Catch ex As Global.Mono.Data.Sqlite.SqliteException
                If ex.Message.Contains("no such table") Then Throw New OleDbException(ex.Message, -2147217865)
                If ex.Message.Contains("no such column") Then Throw New OleDbException(ex.Message, -2147217904)
                Throw New OleDbException(ex.Message, -2147467259)
            End Try
        End Function

        ''' <summary>Jet SQL as the program writes it, in SQLite's words.</summary>
        Friend Shared Function Translate(ByVal sql As String, ByVal textDriver As Boolean) As String
            Dim re = Function(s As String, pattern As String, replacement As Text.RegularExpressions.MatchEvaluator) Text.RegularExpressions.Regex.Replace(s, pattern, replacement, Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' #MM/dd/yyyy hh:mm:ss tt# literals become sortable text, as dates are stored.
            sql = re(sql, "#([^#]+)#", Function(m) "'" & Date.Parse(m.Groups(1).Value, Globalization.CultureInfo.GetCultureInfo("en-US")).ToString(TextTable.DateFormat) & "'")
            sql = sql.Replace("""""", "''")
            sql = re(sql, "\bint not null identity primary key\b", Function(m) "INTEGER PRIMARY KEY AUTOINCREMENT")
            sql = re(sql, "\bUpdate\s*\(\s*(\w+)\s*\)", Function(m) "UPDATE " & m.Groups(1).Value)
            sql = re(sql, "=\s*Now\b", Function(m) "=datetime('now','localtime')")
            Dim top = Text.RegularExpressions.Regex.Match(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If top.Success Then sql = "SELECT " & sql.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
            If textDriver Then sql = re(sql, "\bFROM\s+([^\s""(),;]+)", Function(m) "FROM """ & m.Groups(1).Value & """")
            Return sql
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Command As OleDbCommand

        Public Sub New(ByVal sql As String, ByVal conn As OleDbConnection)
            Command = New OleDbCommand(sql, conn)
        End Sub

        ''' <summary>Opens a closed connection for the query and closes it again, as Jet's adapter does.</summary>
        Public Function Fill(ByVal table As DataTable) As Integer
            Dim opened As Boolean = Command.Connection IsNot Nothing AndAlso Command.Connection.Sqlite Is Nothing
            If opened Then Command.Connection.Open()
            Try
                Return Command.Run(Function(c)
                                       Using r = c.ExecuteReader()
                                           For i As Integer = 0 To r.FieldCount - 1
                                               ' Columns are always added, so filling a table that
                                               ' already has these columns throws
                                               ' DuplicateNameException. System.Data's adapter
                                               ' matches existing columns by name and adds only the
                                               ' missing ones.
                                               table.Columns.Add(r.GetName(i), r.GetFieldType(i))
                                           Next
                                           While r.Read()
                                               Dim values(r.FieldCount - 1) As Object
                                               r.GetValues(values)
                                               table.Rows.Add(values)
                                           End While
                                       End Using
                                       ' The count of every row in the table is returned, earlier
                                       ' rows included, while System.Data's Fill returns only the
                                       ' number of rows it added.
                                       Return table.Rows.Count
                                   End Function)
            Finally
                If opened Then Command.Connection.Close()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' A text file of the folder loaded into the connection's memory database: header line, one
    ''' row per line, columns typed by schema.ini. Save writes back the lines of the rows left.
    ''' </summary>
    Friend Class TextTable
        Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private ReadOnly Connection As OleDbConnection
        Private ReadOnly Name As String
        Private ReadOnly Lines() As String

        Public Sub New(ByVal conn As OleDbConnection, ByVal name As String)
            Connection = conn
            Me.Name = name
            Dim file As String = IO.Path.Combine(conn.Folder, name)
            If Not IO.File.Exists(file) Then Throw New OleDbException("The Microsoft Jet database engine could not find the object '" & name & "'.", -2147217865)
            Lines = IO.File.ReadAllLines(file)
            Dim columns() As String = If(Lines.Length > 0, Lines(0).Split(ControlChars.Tab), New String() {})
            Dim types As Dictionary(Of String, String) = SchemaTypes()
            Dim names As New List(Of String)
            Dim declared As New List(Of String)
            For Each c As String In columns
                If c.Length = 0 Then Continue For
                names.Add(c)
                declared.Add("""" & c & """ " & If(types.ContainsKey(c.ToUpperInvariant()), types(c.ToUpperInvariant()), "TEXT"))
            Next
            Execute("DROP TABLE IF EXISTS """ & name & """", Nothing)
            Execute("CREATE TABLE """ & name & """ (" & String.Join(", ", declared) & ")", Nothing)
            For row As Integer = 1 To Lines.Length - 1
                If Lines(row).Length = 0 Then Continue For
                Dim fields() As String = Lines(row).Split(ControlChars.Tab)
                Dim values As New List(Of Object) From {row}
                For i As Integer = 0 To names.Count - 1
                    values.Add(Value(If(i < fields.Length, fields(i), ""), declared(i).Substring(declared(i).LastIndexOf(" "c) + 1)))
                Next
                Execute("INSERT INTO """ & name & """ (rowid, """ & String.Join(""", """, names) & """) VALUES (" & String.Join(", ", values.Select(Function(v) "?")) & ")", values)
            Next
        End Sub

        ''' <summary>The Col<i>n</i> lines of the file's section in schema.ini, as SQLite types.</summary>
        Private Function SchemaTypes() As Dictionary(Of String, String)
            Dim types As New Dictionary(Of String, String)
            Dim ini As String = IO.Path.Combine(Connection.Folder, "schema.ini")
            If Not IO.File.Exists(ini) Then Return types
            Dim inSection As Boolean = False
            For Each line As String In IO.File.ReadAllLines(ini)
                Dim t As String = line.Trim()
                If t.StartsWith("[") Then
                    inSection = t.Trim("["c, "]"c).Equals(Name, StringComparison.OrdinalIgnoreCase)
                    Continue For
                End If
                Dim m = Text.RegularExpressions.Regex.Match(t, "^Col\d+\s*=\s*""?([^""]+?)""?\s+(\w+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If inSection AndAlso m.Success Then
                    Select Case m.Groups(2).Value.ToUpperInvariant()
                        Case "INTEGER" : types(m.Groups(1).Value.ToUpperInvariant()) = "INTEGER"
                        Case "FLOAT" : types(m.Groups(1).Value.ToUpperInvariant()) = "REAL"
                        Case "DATE" : types(m.Groups(1).Value.ToUpperInvariant()) = "DATETIME"
                        Case Else : types(m.Groups(1).Value.ToUpperInvariant()) = "TEXT"
                    End Select
                End If
            Next
            Return types
        End Function

        ''' <summary>A field as its column's type; empty or not convertible is NULL, as in Jet.</summary>
        Private Shared Function Value(ByVal field As String, ByVal type As String) As Object
            Dim l As Long, d As Double, t As Date
            If field.Length = 0 Then Return DBNull.Value
            Select Case type
                Case "INTEGER" : Return If(Long.TryParse(field, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, l), CObj(l), DBNull.Value)
                Case "REAL" : Return If(Double.TryParse(field, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d), CObj(d), DBNull.Value)
                Case "DATETIME" : Return If(Date.TryParse(field, t), CObj(t.ToString(DateFormat)), DBNull.Value)
                Case Else : Return field
            End Select
        End Function

        Private Sub Execute(ByVal sql As String, ByVal values As List(Of Object))
            Using c As New Global.Mono.Data.Sqlite.SqliteCommand(sql, Connection.Sqlite)
                If values IsNot Nothing Then
                    For Each v As Object In values
                        c.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter() With {.Value = v})
                    Next
                End If
                c.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>Rewrites the file with its header and the lines of the rows that are left.</summary>
        Public Sub Save()
            Dim kept As New Text.StringBuilder(Lines(0) & ControlChars.CrLf)
            Using c As New Global.Mono.Data.Sqlite.SqliteCommand("SELECT rowid FROM """ & Name & """ ORDER BY rowid", Connection.Sqlite)
                Using r = c.ExecuteReader()
                    While r.Read()
                        kept.Append(Lines(CInt(r.GetInt64(0))) & ControlChars.CrLf)
                    End While
                End Using
            End Using
            IO.File.WriteAllText(IO.Path.Combine(Connection.Folder, Name), kept.ToString())
        End Sub
    End Class
End Namespace
