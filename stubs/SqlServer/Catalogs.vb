' Stands in for SQL Server's databases: each catalog named by a connection string is one SQLite file
' in the data folder, made on first use from the db/ scripts of that catalog (catalog master runs
' db/master/*.sql, any other catalog db/company/*.sql), copied from a template built once per run.

Public Class CatalogStore
    Public ReadOnly DataDir As String
    Public ReadOnly ScriptsDir As String
    Private ReadOnly lockObj As New Object
    Private ReadOnly templates As New Dictionary(Of String, String)

    Public Sub New(dataDir As String, scriptsDir As String)
        Me.DataDir = Path.GetFullPath(dataDir)
        Me.ScriptsDir = If(scriptsDir Is Nothing, Nothing, Path.GetFullPath(scriptsDir))
        Directory.CreateDirectory(Me.DataDir)
    End Sub

    Public Shared Function ScriptSet(catalog As String) As String
        Return If(String.Equals(catalog, "master", StringComparison.OrdinalIgnoreCase), "master", "company")
    End Function

    Public Function FileOf(catalog As String) As String
        Dim sb As New StringBuilder
        For Each c In catalog.ToLowerInvariant()
            sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "-"c, c, "_"c))
        Next
        Return Path.Combine(DataDir, sb.ToString() & ".db")
    End Function

    Public Shared Function OpenFile(file As String) As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & file & ";Pooling=False")
        c.Open()
        Register(c)
        Using cmd = c.CreateCommand()
            cmd.CommandText = "PRAGMA busy_timeout=20000; CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, src TEXT)"
            cmd.ExecuteNonQuery()
        End Using
        Return c
    End Function

    ''' <summary>Makes the catalog's file if it does not exist yet and returns its path.</summary>
    Public Function Ensure(catalog As String) As String
        Dim file = FileOf(catalog)
        SyncLock lockObj
            If Not IO.File.Exists(file) Then
                Dim tpl = Template(ScriptSet(catalog))
                IO.File.Copy(tpl, file & ".tmp", True)
                IO.File.Move(file & ".tmp", file)
                Using c = OpenFile(file), cmd = c.CreateCommand()
                    cmd.CommandText = "PRAGMA journal_mode=WAL"
                    cmd.ExecuteNonQuery()
                End Using
                Console.WriteLine("catalog " & catalog & " made from the " & ScriptSet(catalog) & " scripts")
            End If
        End SyncLock
        Return file
    End Function

    ''' <summary>Builds (once per run) the template file of a script set by running its scripts.</summary>
    Public Function Template(setName As String) As String
        SyncLock lockObj
            Dim t As String = Nothing
            If templates.TryGetValue(setName, t) Then Return t
            t = Path.Combine(DataDir, "_template_" & setName & ".sqlite")
            If IO.File.Exists(t) Then IO.File.Delete(t)
            Using c = OpenFile(t)
                Dim store = Me
                Dim ctx As New CatalogCtx(setName, c, store)
                Dim interp As New Interpreter(New SessionState(store) With {.Current = ctx}, Nothing)
                Using tx = c.CreateCommand()
                    tx.CommandText = "BEGIN"
                    tx.ExecuteNonQuery()
                End Using
                Dim folder = If(ScriptsDir Is Nothing, Nothing, Path.Combine(ScriptsDir, setName))
                If folder IsNot Nothing AndAlso Directory.Exists(folder) Then
                    Dim files = Directory.GetFiles(folder, "*.sql").OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal).ToList()
                    For Each f In files
                        RunScript(interp, f)
                    Next
                    Console.WriteLine("template " & setName & ": " & files.Count & " scripts")
                End If
                Using tx = c.CreateCommand()
                    tx.CommandText = "COMMIT"
                    tx.ExecuteNonQuery()
                End Using
            End Using
            templates(setName) = t
            Return t
        End SyncLock
    End Function

    ''' <summary>Runs one script file: batches separated by lines holding only GO.</summary>
    Public Shared Sub RunScript(interp As Interpreter, file As String)
        Dim lines = IO.File.ReadAllLines(file)
        Dim batch As New StringBuilder
        Dim startLine = 1
        For i = 0 To lines.Length
            If i = lines.Length OrElse lines(i).Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                Dim text = batch.ToString()
                If text.Trim() <> "" Then
                    Try
                        interp.RunBatch(text, Nothing)
                    Catch ex As Exception
                        Dim line = If(TypeOf ex Is SqlError, CType(ex, SqlError).Line, 1)
                        Console.Error.WriteLine(Path.GetFileName(file) & ":" & (startLine + line - 1) & ": " & ex.Message)
                    End Try
                End If
                batch.Clear()
                startLine = i + 2
            Else
                batch.AppendLine(lines(i))
            End If
        Next
    End Sub
End Class

''' <summary>One catalog as seen by one client session: its SQLite connection and schema cache.</summary>
Public Class CatalogCtx
    Public ReadOnly Name As String
    Public ReadOnly Conn As SqliteConnection
    Private ReadOnly store As CatalogStore
    Private ReadOnly cols As New Dictionary(Of String, List(Of ColInfo))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly attached As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private schemaVersion As Long = -1
    Public ReadOnly Procs As New Dictionary(Of String, Stmt)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(name As String, conn As SqliteConnection, store As CatalogStore)
        Me.Name = name
        Me.Conn = conn
        Me.store = store
    End Sub

    Public Sub Invalidate()
        cols.Clear()
    End Sub

    ''' <summary>Drops cached table layouts when another connection changed the schema.</summary>
    Public Sub CheckSchema()
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "PRAGMA schema_version"
            Dim v = CLng(cmd.ExecuteScalar())
            If v <> schemaVersion Then cols.Clear() : schemaVersion = v
        End Using
    End Sub

    ''' <summary>The SQLite schema name for a table name's catalog part ('' for this catalog).</summary>
    Public Function SchemaOf(parts As String()) As String
        If parts.Length < 3 OrElse parts(parts.Length - 3) = "" OrElse String.Equals(parts(parts.Length - 3), Name, StringComparison.OrdinalIgnoreCase) Then Return ""
        Dim db = parts(parts.Length - 3)
        If Not attached.Contains(db) Then
            Dim file = store.Ensure(db)
            Using cmd = Conn.CreateCommand()
                cmd.CommandText = "ATTACH DATABASE @f AS " & Translator.Q(db)
                cmd.Parameters.AddWithValue("@f", file)
                cmd.ExecuteNonQuery()
            End Using
            attached.Add(db)
        End If
        Return db
    End Function

    Public Function TableRef(parts As String()) As String
        Dim s = SchemaOf(parts)
        Return If(s = "", "", Translator.Q(s) & ".") & Translator.Q(parts(parts.Length - 1))
    End Function

    Public Function TableColumns(parts As String()) As List(Of ColInfo)
        Dim s = SchemaOf(parts)
        Dim key = s & "." & parts(parts.Length - 1)
        Dim list As List(Of ColInfo) = Nothing
        If cols.TryGetValue(key, list) Then Return list
        list = New List(Of ColInfo)
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "PRAGMA " & If(s = "", "", Translator.Q(s) & ".") & "table_info(" & Translator.Q(parts(parts.Length - 1)) & ")"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim decl = If(r.IsDBNull(2), "", r.GetString(2))
                    list.Add(New ColInfo With {.Name = r.GetString(1), .Type = TType.FromDecl(decl), .Identity = decl.Equals("INTEGER", StringComparison.OrdinalIgnoreCase) AndAlso r.GetInt64(5) = 1})
                End While
            End Using
        End Using
        If list.Count = 0 Then list = Nothing
        cols(key) = list
        Return list
    End Function

    Public Function ObjectId(name As String) As Object
        ' Only the last dotted part is looked up, so any schema or catalog prefix is ignored. SQL
        ' Server's OBJECT_ID instead resolves the name in the catalog it names.
        Dim parts = name.Split("."c).Select(Function(x) x.Trim().Trim("["c, "]"c)).ToArray()
        Dim n = parts.Last()
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "SELECT rowid FROM sqlite_master WHERE name = @n COLLATE NOCASE AND type IN ('table','view') UNION ALL SELECT -rowid FROM __procs WHERE name = @n"
            cmd.Parameters.AddWithValue("@n", n)
            Dim v = cmd.ExecuteScalar()
            ' The id is the SQLite rowid plus 1000, so rowid 3 gives 1003. That is not the object
            ' id SQL Server would give, and a table and a procedure here can share one id.
            Return If(v Is Nothing, Nothing, CObj(Math.Abs(CLng(v)) + 1000))
        End Using
    End Function

    Public Function ProcSource(name As String) As String
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "SELECT src FROM __procs WHERE name = @n"
            cmd.Parameters.AddWithValue("@n", name)
            Return TryCast(cmd.ExecuteScalar(), String)
        End Using
    End Function
End Class
