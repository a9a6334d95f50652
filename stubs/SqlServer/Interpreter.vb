' Stands in for SQL Server's batch and stored-procedure execution: runs parsed T-SQL statements one
' after the other (variables, IF/ELSE, WHILE, EXEC of procedures stored by CREATE PROCEDURE, return
' values), hands SELECT/INSERT/UPDATE/DELETE to SQLite through Translator.vb and passes result sets,
' row counts and return statuses to the client session (Tds.vb).
Imports System.Threading

''' <summary>
''' Runs parsed statements against SQLite connections, one per catalog, and keeps variables in a
''' Frame; RunBatch starts with the caller's frame or a new one, while dynamic EXEC, sp_executesql
''' and procedure calls each start a fresh frame one level deeper. Results go to the current
''' IResultSink. INSERT ... EXEC temporarily swaps in a CaptureSink so that the procedure's result
''' sets become rows to insert. Only part of SQL Server's behaviour is imitated, as the notes below
''' point out.
''' </summary>
Public Class ResultSet
    Public Cols As New List(Of OutCol)
    Public Rows As New List(Of Object())
End Class

''' <summary>Where the statements' results go: the TDS session, or nowhere while scripts run.</summary>
Public Interface IResultSink
    Sub Result(rs As ResultSet, inProc As Boolean)
    Sub Done(inProc As Boolean, count As Long, hasCount As Boolean)
    Sub ReturnStatus(value As Integer)
    Sub DoneProc(count As Long, hasCount As Boolean)
End Interface

Public Class VarSlot
    Public Type As TType
    Public Value As Object
End Class

Public Class Frame
    Public Vars As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
    Public InProc As Boolean
    Public ProcName As String
    Public Cat As CatalogCtx
    Public Depth As Integer
End Class

Public Class CancelledException
    Inherits Exception
End Class

Friend Class ReturnSignal
    Inherits Exception
    Public Value As Object
End Class

Public Class SessionState
    Public ReadOnly Store As CatalogStore
    Public Current As CatalogCtx
    Public ReadOnly Catalogs As New Dictionary(Of String, CatalogCtx)(StringComparer.OrdinalIgnoreCase)
    Public NoCount As Boolean
    Public RowCount As Long
    Public CancelRequested As Boolean

    Public Sub New(store As CatalogStore)
        Me.Store = store
    End Sub

    Public Function Catalog(name As String) As CatalogCtx
        If Current IsNot Nothing AndAlso String.Equals(Current.Name, name, StringComparison.OrdinalIgnoreCase) Then Return Current
        Dim c As CatalogCtx = Nothing
        If Not Catalogs.TryGetValue(name, c) Then
            Dim file = Store.Ensure(name)
            c = New CatalogCtx(name, CatalogStore.OpenFile(file), Store)
            Catalogs(name) = c
        End If
        Return c
    End Function

    Public Sub Interrupt()
        CancelRequested = True
        For Each c In Catalogs.Values.ToList()
            Try
                SQLitePCL.raw.sqlite3_interrupt(c.Conn.Handle)
            Catch
            End Try
        Next
    End Sub

    Public Sub CloseAll()
        For Each c In Catalogs.Values
            c.Conn.Dispose()
        Next
        Catalogs.Clear()
    End Sub
End Class

''' <summary>The translator's view of a catalog and the variables of the running frame.</summary>
Friend Class TranslateCtx
    Implements ITranslateContext
    Private ReadOnly f As Frame

    Public Sub New(frame As Frame)
        f = frame
    End Sub

    Public ReadOnly Property CatalogName As String Implements ITranslateContext.CatalogName
        Get
            Return f.Cat.Name
        End Get
    End Property

    Public Function TableColumns(parts() As String) As List(Of ColInfo) Implements ITranslateContext.TableColumns
        Return f.Cat.TableColumns(parts)
    End Function

    Public Function TableRef(parts() As String) As String Implements ITranslateContext.TableRef
        Return f.Cat.TableRef(parts)
    End Function

    Public Function VarType(name As String) As TType Implements ITranslateContext.VarType
        Dim v As VarSlot = Nothing
        If f.Vars.TryGetValue(name, v) Then Return v.Type
        Return Nothing
    End Function

    Public Function ObjectId(name As String) As Object Implements ITranslateContext.ObjectId
        Return f.Cat.ObjectId(name)
    End Function
End Class

Public Class Interpreter
    Public ReadOnly Ses As SessionState
    Public Sink As IResultSink
    Private Shared ReadOnly parseCache As New Dictionary(Of String, List(Of Stmt))

    Private Enum Flow
        Normal
        Break
        [Continue]
    End Enum

    Public Sub New(session As SessionState, sink As IResultSink)
        Ses = session
        Me.Sink = sink
    End Sub

    Public Shared Function Parse(sql As String) As List(Of Stmt)
        SyncLock parseCache
            Dim l As List(Of Stmt) = Nothing
            If parseCache.TryGetValue(sql, l) Then Return l
        End SyncLock
        Dim list = New Parser(sql).ParseBatch()
        SyncLock parseCache
            If parseCache.Count > 5000 Then parseCache.Clear()
            parseCache(sql) = list
        End SyncLock
        Return list
    End Function

    ''' <summary>Runs a batch of T-SQL text. Variables of <paramref name="frame"/> (sp_executesql) are visible.</summary>
    Public Sub RunBatch(sql As String, frame As Frame)
        Dim stmts = Parse(sql)
        If frame Is Nothing Then frame = New Frame
        If frame.Cat Is Nothing Then frame.Cat = Ses.Current
        frame.Cat.CheckSchema()
        Try
            ExecList(stmts, frame)
        Catch r As ReturnSignal
        End Try
    End Sub

    Private Function ExecList(stmts As List(Of Stmt), f As Frame) As Flow
        For Each st In stmts
            If Ses.CancelRequested Then Throw New CancelledException()
            Dim fl = Exec(st, f)
            If fl <> Flow.Normal Then Return fl
        Next
        Return Flow.Normal
    End Function

    Private Function Exec(st As Stmt, f As Frame) As Flow
        Try
            Return ExecInner(st, f)
        Catch ex As SqliteException
            If Ses.CancelRequested Then Throw New CancelledException()
            Dim e = MapError(ex, st.Line)
            e.Proc = f.ProcName
            Throw e
        Catch ex As SqlError
            If ex.Line <= 1 Then ex.Line = st.Line
            If ex.Proc Is Nothing Then ex.Proc = f.ProcName
            Throw
        Catch ex As InvalidCastException
            ' A failed conversion always becomes error 245 here, whatever the target type, while
            ' SQL Server uses other numbers for some cases, such as 241 for a string that cannot
            ' be converted to a date or time.
            Throw New SqlError(245, "Conversion failed: " & ex.Message, st.Line)
        Catch ex As FormatException
            Throw New SqlError(245, "Conversion failed: " & ex.Message, st.Line)
        Catch ex As OverflowException
            Throw New SqlError(8115, "Arithmetic overflow error.", st.Line)
        End Try
    End Function

    Private Shared Function MapError(ex As SqliteException, line As Integer) As SqlError
        Dim m = ex.Message
        Dim rm = System.Text.RegularExpressions.Regex.Match(m, "^SQLite Error \d+: '(.*?)'\.", System.Text.RegularExpressions.RegexOptions.Singleline)
        If rm.Success Then m = rm.Groups(1).Value
        If m.StartsWith("no such table: ") Then Return New SqlError(208, "Invalid object name '" & m.Substring(15).Replace("main.", "") & "'.", line)
        If m.StartsWith("no such column: ") Then Return New SqlError(207, "Invalid column name '" & m.Substring(16).Split("."c).Last() & "'.", line)
        If m.StartsWith("ambiguous column name: ") Then Return New SqlError(209, "Ambiguous column name '" & m.Substring(23).Split("."c).Last() & "'.", line)
        ' Every SQLite UNIQUE failure is reported as a PRIMARY KEY violation with number 2627,
        ' even when a UNIQUE column or index caused it; SQL Server reports a UNIQUE KEY violation
        ' for unique constraints and error 2601 for unique indexes.
        If m.StartsWith("UNIQUE constraint failed: ") Then Return New SqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo." & m.Substring(26).Split("."c)(0) & "'.", line)
        If m.StartsWith("NOT NULL constraint failed: ") Then
            Dim tc = m.Substring(28).Split("."c)
            Return New SqlError(515, "Cannot insert the value NULL into column '" & tc.Last() & "', table '" & tc(0) & "'; column does not allow nulls.", line)
        End If
        ' Any other SQLite error keeps its SQLite text and gets number 50000, which in SQL Server
        ' is the number used for user-raised messages, not for engine errors.
        Return New SqlError(50000, m, line)
    End Function

    ' ---------------------------------------------------------------- SQLite helpers

    Private Function Cmd(f As Frame, sql As String, tr As Translator) As SqliteCommand
        Dim c = f.Cat.Conn.CreateCommand()
        c.CommandText = sql
        c.CommandTimeout = 0
        For Each kv In tr.Params
            c.Parameters.AddWithValue(kv.Value, ToSqlite(VarValue(kv.Key, f)))
        Next
        Return c
    End Function

    Private Function VarValue(name As String, f As Frame) As Object
        Select Case name.ToUpperInvariant()
            Case "@@ROWCOUNT" : Return Ses.RowCount
            ' These are fixed at 0 in this stub, unlike SQL Server, where @@ERROR holds the last
            ' statement's error number, @@TRANCOUNT counts open transactions and @@FETCH_STATUS
            ' reflects the last cursor fetch.
            Case "@@ERROR", "@@FETCH_STATUS", "@@TRANCOUNT" : Return 0L
            ' Every session reports the same id and the same fixed version and server name,
            ' whereas SQL Server gives each connection its own session id.
            Case "@@SPID" : Return 51L
            Case "@@VERSION" : Return "Microsoft SQL Server (SQLite stand-in)"
            Case "@@SERVERNAME" : Return "CALVATO"
        End Select
        Dim v As VarSlot = Nothing
        If f.Vars.TryGetValue(name, v) Then Return v.Value
        Throw New SqlError(137, "Must declare the scalar variable """ & name & """.")
    End Function

    Public Shared Function ToSqlite(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return Canon(CDate(v))
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        If TypeOf v Is Single Then Return CDbl(v)
        If TypeOf v Is Guid Then Return v.ToString()
        Return v
    End Function

    Private Function Eval(e As Expr, f As Frame, Optional want As TType = Nothing) As Object
        If e.K = EK.Lit Then Return If(want Is Nothing, e.Value, CastTo(ToSqlite(e.Value), want.Code()))
        If e.K = EK.Var AndAlso Not e.Name.StartsWith("@@") Then
            Dim v = VarValue(e.Name, f)
            Return If(want Is Nothing, v, CastTo(v, want.Code()))
        End If
        Dim tr As New Translator(New TranslateCtx(f))
        Dim ty As TType = Nothing
        Dim sql = "SELECT " & tr.Ex(e, Nothing, ty)
        Using c = Cmd(f, sql, tr)
            Dim r = c.ExecuteScalar()
            If r Is DBNull.Value Then r = Nothing
            If want IsNot Nothing Then Return CastTo(r, want.Code())
            Return r
        End Using
    End Function

    Private Function Cond(e As Expr, f As Frame) As Boolean
        Dim tr As New Translator(New TranslateCtx(f))
        Using c = Cmd(f, "SELECT CASE WHEN " & tr.Ex(e, Nothing) & " THEN 1 ELSE 0 END", tr)
            Return CLng(c.ExecuteScalar()) = 1
        End Using
    End Function

    Private Sub Assign(f As Frame, name As String, value As Object, Optional op As String = "=")
        Dim v As VarSlot = Nothing
        If Not f.Vars.TryGetValue(name, v) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.")
        If op <> "=" Then
            Select Case op
                Case "+=" : value = Add(v.Value, value)
                Case "-=" : value = Add(v.Value, If(value Is Nothing, Nothing, CObj(-CDbl(ToDouble(value)))))
                Case "*=" : value = If(v.Value Is Nothing OrElse value Is Nothing, Nothing, CObj(CDbl(ToDouble(v.Value)) * CDbl(ToDouble(value))))
                Case "/=" : value = Divide(v.Value, value)
            End Select
        End If
        v.Value = CastTo(ToSqlite(value), v.Type.Code())
    End Sub

    Private Sub Done(f As Frame, count As Long, Optional hasCount As Boolean = True)
        Ses.RowCount = count
        If Sink IsNot Nothing Then Sink.Done(f.InProc, count, hasCount AndAlso Not Ses.NoCount)
    End Sub

    ' ---------------------------------------------------------------- statements

    Private Function ExecInner(st As Stmt, f As Frame) As Flow
        Select Case st.K
            Case SK.SelectS
                RunSelect(st.Query, f)
            Case SK.Insert
                Done(f, RunInsert(st, f))
            Case SK.Update
                Done(f, RunUpdate(st, f))
            Case SK.Delete
                Done(f, RunDelete(st, f))
            Case SK.DeclareS
                For Each v In st.Vars
                    f.Vars(v.Name) = New VarSlot With {.Type = v.Type}
                    If v.DefaultE IsNot Nothing Then Assign(f, v.Name, Eval(v.DefaultE, f))
                Next
            Case SK.SetVar
                Assign(f, st.VarName, Eval(st.E, f), st.Op)
                Ses.RowCount = 1
            Case SK.Nop
                ' Only SET NOCOUNT has an effect here; any other statement parsed as a no-op is
                ' ignored, while SQL Server applies other SET options.
                If st.VarName = "NOCOUNT" Then Ses.NoCount = (st.Op = "ON")
            Case SK.IfS
                If Cond(st.E, f) Then
                    Return Exec(st.ThenS, f)
                ElseIf st.ElseS IsNot Nothing Then
                    Return Exec(st.ElseS, f)
                End If
            Case SK.WhileS
                While Cond(st.E, f)
                    If Ses.CancelRequested Then Throw New CancelledException()
                    Dim fl = Exec(st.ThenS, f)
                    If fl = Flow.Break Then Exit While
                End While
            Case SK.Block
                Return ExecList(st.Body, f)
            Case SK.BreakS
                Return Flow.Break
            Case SK.ContinueS
                Return Flow.Continue
            Case SK.ReturnS
                Throw New ReturnSignal With {.Value = If(st.E Is Nothing, 0L, Eval(st.E, f))}
            Case SK.Print
                ' The expression is evaluated, so errors in it still surface, but no message text
                ' reaches the client, unlike SQL Server, which sends PRINT output as an
                ' informational message.
                Eval(st.E, f)
            Case SK.Raise
                If st.E Is Nothing Then Throw New SqlError(50000, "THROW without an error.")
                Dim msg = ToText(Eval(st.E, f))
                Dim sev = If(st.Args.Count > 0, CLng(ToLong(Eval(st.Args(0).E, f))), 16L)
                Dim num = 50000
                If st.Args.Count > 2 AndAlso st.Args(2).E IsNot Nothing AndAlso st.Args.Count = 3 AndAlso st.Args(0).E.K = EK.Lit AndAlso CLng(st.Args(0).E.Value) = 16 AndAlso msg IsNot Nothing Then
                    Dim n = Eval(st.Args(2).E, f)
                    If TypeOf n Is Long AndAlso CLng(n) >= 50000 Then num = CInt(n)
                End If
                For i = 2 To st.Args.Count - 1
                    ' Only a percent sign followed by exactly one character is replaced, taking
                    ' the arguments from index 2 onward in order. For example, 'a %d b' with
                    ' argument 7 becomes 'a 7 b'. Width, precision and flag forms that SQL
                    ' Server's RAISERROR accepts are not understood.
                    Dim k = msg.IndexOf("%")
                    If k < 0 OrElse k + 1 >= msg.Length Then Exit For
                    msg = msg.Substring(0, k) & ToText(Eval(st.Args(i).E, f)) & msg.Substring(k + 2)
                Next
                ' A severity below 11 is dropped silently here, while SQL Server sends such a
                ' RAISERROR to the client as an informational message.
                If sev >= 11 Then Throw New SqlError(num, msg, st.Line)
            Case SK.TryCatch
                Try
                    Return ExecList(st.Body, f)
                Catch ex As SqlError
                    Return Exec(st.ElseS, f)
                End Try
            Case SK.Exec
                RunExec(st, f)
            Case SK.ExecDyn
                Dim sql = ToText(Eval(st.E, f))
                Dim nf As New Frame With {.Cat = f.Cat, .InProc = f.InProc, .Depth = f.Depth + 1}
                Try
                    ExecList(Parse(sql), nf)
                Catch r As ReturnSignal
                End Try
            Case SK.CreateTable
                CreateTable(st, f)
            Case SK.CreateView
                Dim tr As New Translator(New TranslateCtx(f))
                Dim o = tr.SelectSql(st.Query, Nothing)
                Dim name = f.Cat.TableRef(st.Target)
                Dim cols = If(st.Cols.Count > 0, "(" & String.Join(", ", st.Cols.Select(Function(c) Translator.Q(c))) & ")", "")
                Dim sql = If(st.IsAlter, "DROP VIEW IF EXISTS " & name & "; ", "") & "CREATE VIEW " & name & cols & " AS " & o.Sql
                Using c = Cmd(f, sql, tr)
                    c.ExecuteNonQuery()
                End Using
                f.Cat.Invalidate()
            Case SK.CreateProc
                Dim name = st.Target.Last()
                Dim cat = If(IsOtherCatalog(st.Target, f), Ses.Catalog(st.Target(st.Target.Length - 3)), f.Cat)
                If Not st.IsAlter AndAlso cat.ProcSource(name) IsNot Nothing Then Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
                Using c = cat.Conn.CreateCommand()
                    c.CommandText = "INSERT OR REPLACE INTO __procs (name, src) VALUES (@n, @s)"
                    c.Parameters.AddWithValue("@n", name)
                    c.Parameters.AddWithValue("@s", st.Text)
                    c.ExecuteNonQuery()
                End Using
            Case SK.CreateIndex
                Dim tbl = st.Target.Last()
                ' IF NOT EXISTS makes a second CREATE INDEX with the same name do nothing. SQL
                ' Server raises an error when the index already exists.
                Dim sql = "CREATE " & If(st.Unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & Translator.Q(tbl & "_" & st.VarName) & " ON " & f.Cat.TableRef(st.Target) & " (" & String.Join(", ", st.Cols.Select(Function(c) Translator.Q(c))) & ")"
                NonQuery(f, sql)
            Case SK.AlterAdd
                If f.Cat.TableColumns(st.Target) Is Nothing Then Throw New SqlError(4902, "Cannot find the object """ & st.Target.Last() & """ because it does not exist or you do not have permissions.")
                For Each cd In st.ColDefs
                    NonQuery(f, "ALTER TABLE " & f.Cat.TableRef(st.Target) & " ADD COLUMN " & ColumnSql(cd, f, False, True))
                    f.Cat.Invalidate()
                Next
            Case SK.AlterDropCol
                For Each c In st.Cols
                    NonQuery(f, "ALTER TABLE " & f.Cat.TableRef(st.Target) & " DROP COLUMN " & Translator.Q(c))
                    f.Cat.Invalidate()
                Next
            Case SK.Drop
                DropObject(st, f)
        End Select
        Return Flow.Normal
    End Function

    Private Sub NonQuery(f As Frame, sql As String)
        Using c = f.Cat.Conn.CreateCommand()
            c.CommandText = sql
            c.ExecuteNonQuery()
        End Using
        f.Cat.Invalidate()
    End Sub

    Private Sub DropObject(st As Stmt, f As Frame)
        Dim name = st.Target.Last()
        Select Case st.Kind
            Case "PROCEDURE"
                Using c = f.Cat.Conn.CreateCommand()
                    c.CommandText = "DELETE FROM __procs WHERE name = @n"
                    c.Parameters.AddWithValue("@n", name)
                    If c.ExecuteNonQuery() = 0 AndAlso Not st.IfExists Then Throw New SqlError(3701, "Cannot drop the procedure '" & name & "', because it does not exist or you do not have permission.")
                End Using
            Case "TABLE", "VIEW"
                Dim exists = f.Cat.TableColumns(st.Target) IsNot Nothing
                If Not exists AndAlso Not st.IfExists Then Throw New SqlError(3701, "Cannot drop the " & st.Kind.ToLowerInvariant() & " '" & name & "', because it does not exist or you do not have permission.")
                If exists Then NonQuery(f, "DROP " & st.Kind & " " & f.Cat.TableRef(st.Target))
            Case Else
                ' DROP INDEX and others: nothing is kept that needs dropping.
        End Select
    End Sub

    Private Function ColumnSql(cd As ColDef, f As Frame, identityPk As Boolean, alter As Boolean) As String
        Dim sb As New StringBuilder(Translator.Q(cd.Name))
        If cd.Identity Then
            If alter Then Throw New SqlError(50000, "ALTER TABLE ADD of an IDENTITY column is not supported by this server.")
            Return sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT").ToString()
        End If
        sb.Append(" ").Append(cd.Type.SqliteDecl())
        ' When ALTER TABLE ADD gives a NOT NULL column with no default, the NOT NULL is left off
        ' and the column accepts nulls. SQL Server keeps the constraint, and it refuses the change
        ' on a table that already has rows.
        If cd.NotNull AndAlso Not (alter AndAlso cd.DefaultE Is Nothing) Then sb.Append(" NOT NULL")
        If cd.PK AndAlso Not identityPk Then sb.Append(" PRIMARY KEY")
        If cd.Unique OrElse (cd.PK AndAlso identityPk) Then sb.Append(" UNIQUE")
        If cd.DefaultE IsNot Nothing Then
            Dim d = cd.DefaultE
            While d.K = EK.Paren : d = d.A : End While
            If d.K = EK.Lit Then
                sb.Append(" DEFAULT ").Append(Translator.Lit(ToSqlite(CastTo(ToSqlite(d.Value), cd.Type.Code()))))
            ElseIf d.K = EK.Func AndAlso (d.Name = "GETDATE" OrElse d.Name = "SYSDATETIME") Then
                sb.Append(" DEFAULT (strftime('%Y-%m-%d %H:%M:%f','now','localtime'))")
            Else
                Dim tr As New Translator(New TranslateCtx(f))
                Dim ty As TType = Nothing
                Dim s = tr.Ex(d, Nothing, ty)
                sb.Append(" DEFAULT (").Append(tr.ConvertTo(s, ty, cd.Type)).Append(")")
            End If
        End If
        Return sb.ToString()
    End Function

    Private Sub CreateTable(st As Stmt, f As Frame)
        If f.Cat.TableColumns(st.Target) IsNot Nothing Then Throw New SqlError(2714, "There is already an object named '" & st.Target.Last() & "' in the database.")
        Dim hasIdentity = st.ColDefs.Any(Function(c) c.Identity)
        Dim parts As New List(Of String)
        For Each cd In st.ColDefs
            parts.Add(ColumnSql(cd, f, hasIdentity, False))
        Next
        For Each u In st.Uniques
            parts.Add("UNIQUE (" & String.Join(", ", u.Select(Function(c) Translator.Q(c))) & ")")
        Next
        NonQuery(f, "CREATE TABLE " & f.Cat.TableRef(st.Target) & " (" & String.Join(", ", parts) & ")")
        Dim idc = st.ColDefs.FirstOrDefault(Function(c) c.Identity)
        If idc IsNot Nothing AndAlso idc.Seed <> 1 Then
            Using c = f.Cat.Conn.CreateCommand()
                Dim schema = f.Cat.SchemaOf(st.Target)
                c.CommandText = "INSERT INTO " & If(schema = "", "", Translator.Q(schema) & ".") & "sqlite_sequence (name, seq) VALUES (@n, @s)"
                c.Parameters.AddWithValue("@n", st.Target.Last())
                c.Parameters.AddWithValue("@s", idc.Seed - 1)
                c.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ' ---------------------------------------------------------------- queries

    Private Sub RunSelect(q As SelectQ, f As Frame)
        Dim tr As New Translator(New TranslateCtx(f))
        Dim o = tr.SelectSql(q, Nothing)
        Dim assigns = q.Items.Where(Function(i) i.AssignVar IsNot Nothing).ToList()
        Using c = Cmd(f, o.Sql, tr), r = c.ExecuteReader()
            If assigns.Count > 0 Then
                Dim last As Object() = Nothing
                Dim n = 0L
                While r.Read()
                    If Ses.CancelRequested Then Throw New CancelledException()
                    last = New Object(r.FieldCount - 1) {}
                    r.GetValues(last)
                    n += 1
                End While
                If last IsNot Nothing Then
                    For i = 0 To q.Items.Count - 1
                        Dim it = q.Items(i)
                        If it.AssignVar IsNot Nothing Then Assign(f, it.AssignVar, If(last(i) Is DBNull.Value, Nothing, last(i)), it.AssignOp)
                    Next
                End If
                Ses.RowCount = n
                Return
            End If
            Dim rs As New ResultSet
            For i = 0 To r.FieldCount - 1
                If o.KnownCols Then
                    rs.Cols.Add(o.Cols(i))
                Else
                    Dim nm = r.GetName(i)
                    rs.Cols.Add(New OutCol With {.Name = If(nm.StartsWith("__c"), "", nm), .Type = TType.FromDecl(DeclType(r, i))})
                End If
            Next
            While r.Read()
                If Ses.CancelRequested Then Throw New CancelledException()
                Dim row = New Object(r.FieldCount - 1) {}
                r.GetValues(row)
                rs.Rows.Add(row)
            End While
            If Sink IsNot Nothing Then Sink.Result(rs, f.InProc)
            Ses.RowCount = rs.Rows.Count
        End Using
    End Sub

    Private Shared Function DeclType(r As SqliteDataReader, i As Integer) As String
        Return SQLitePCL.raw.sqlite3_column_decltype(r.Handle, i).utf8_to_string()
    End Function

    ''' <summary>The columns of an INSERT's table.</summary>
    Private Function Target(st As Stmt, f As Frame) As List(Of ColInfo)
        Dim cols = f.Cat.TableColumns(st.Target)
        If cols Is Nothing Then Throw New SqlError(208, "Invalid object name '" & st.Target.Last() & "'.")
        Return cols
    End Function

    Private Function FindCol(cols As List(Of ColInfo), name As String) As ColInfo
        Dim c = cols.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        If c Is Nothing Then Throw New SqlError(207, "Invalid column name '" & name & "'.")
        Return c
    End Function

    Private Function RunInsert(st As Stmt, f As Frame) As Long
        Dim cols = Target(st, f)
        Dim names = If(st.Cols.Count > 0, st.Cols, cols.Where(Function(c) Not c.Identity).Select(Function(c) c.Name).ToList())
        Dim infos = names.Select(Function(n) FindCol(cols, n)).ToList()
        Dim tref = f.Cat.TableRef(st.Target)
        If st.ThenS IsNot Nothing Then
            ' INSERT ... EXEC: the procedure's rows go into the table.
            Dim cap As New CaptureSink
            Dim keep = Sink
            Sink = cap
            Try
                RunExec(st.ThenS, f)
            Finally
                Sink = keep
            End Try
            Dim total = 0L
            For Each rs In cap.Sets
                For Each row In rs.Rows
                    Using c = f.Cat.Conn.CreateCommand()
                        c.CommandText = "INSERT INTO " & tref & " (" & String.Join(", ", infos.Select(Function(x) Translator.Q(x.Name))) & ") VALUES (" &
                            String.Join(", ", infos.Select(Function(x, i) "tsql_cast(@v" & i & ",'" & x.Type.Code() & "')")) & ")"
                        For i = 0 To infos.Count - 1
                            c.Parameters.AddWithValue("@v" & i, If(i < row.Length, row(i), DBNull.Value))
                        Next
                        total += c.ExecuteNonQuery()
                    End Using
                Next
            Next
            Return total
        End If
        Dim tr As New Translator(New TranslateCtx(f))
        Dim sql As New StringBuilder
        If st.Query IsNot Nothing Then
            Dim o = tr.SelectSql(st.Query, Nothing, infos.Select(Function(x) x.Type).ToList())
            sql.Append("INSERT INTO ").Append(tref).Append(" (").Append(String.Join(", ", infos.Select(Function(x) Translator.Q(x.Name)))).Append(") ").Append(o.Sql)
        ElseIf st.Rows.Count = 0 Then
            sql.Append("INSERT INTO ").Append(tref).Append(" DEFAULT VALUES")
        Else
            Dim total = 0L
            Dim rows = st.Rows
            Dim hasDefault = rows.Any(Function(r) r.Any(Function(e) e.K = EK.Col AndAlso e.Name = "DEFAULT"))
            If hasDefault Then
                For Each row In rows
                    Dim keep = Enumerable.Range(0, row.Count).Where(Function(i) Not (row(i).K = EK.Col AndAlso row(i).Name = "DEFAULT")).ToList()
                    Dim tr2 As New Translator(New TranslateCtx(f))
                    Dim s2 = "INSERT INTO " & tref & " (" & String.Join(", ", keep.Select(Function(i) Translator.Q(infos(i).Name))) & ") VALUES (" &
                        String.Join(", ", keep.Select(Function(i) ValueSql(tr2, row(i), infos(i)))) & ")"
                    If keep.Count = 0 Then s2 = "INSERT INTO " & tref & " DEFAULT VALUES"
                    Using c = Cmd(f, s2, tr2)
                        total += c.ExecuteNonQuery()
                    End Using
                Next
                Return total
            End If
            sql.Append("INSERT INTO ").Append(tref).Append(" (").Append(String.Join(", ", infos.Select(Function(x) Translator.Q(x.Name)))).Append(") VALUES ")
            For r = 0 To rows.Count - 1
                ' The same message, number 110, is raised whether there are too few or too many
                ' values. SQL Server uses error 109 and its own wording when the VALUES clause has
                ' fewer values than columns.
                If rows(r).Count <> infos.Count Then Throw New SqlError(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                If r > 0 Then sql.Append(", ")
                sql.Append("(").Append(String.Join(", ", rows(r).Select(Function(e, i) ValueSql(tr, e, infos(i))))).Append(")")
            Next
        End If
        Using c = Cmd(f, sql.ToString(), tr)
            Return c.ExecuteNonQuery()
        End Using
    End Function

    Private Function ValueSql(tr As Translator, e As Expr, col As ColInfo) As String
        If e.K = EK.Lit Then Return Translator.Lit(ToSqlite(CastTo(ToSqlite(e.Value), col.Type.Code())))
        Dim ty As TType = Nothing
        Dim s = tr.Ex(e, Nothing, ty)
        Return tr.ConvertTo(s, ty, col.Type)
    End Function

    ''' <summary>Splits an UPDATE/DELETE ... FROM list into the target (by alias or name) and the other sources.</summary>
    Private Function SplitTarget(st As Stmt, f As Frame, ByRef aliasName As String, ByRef realParts As String(), ByRef others As List(Of Src)) As Boolean
        aliasName = Nothing : realParts = st.Target : others = New List(Of Src)
        If st.From.Count = 0 Then Return False
        Dim tname = st.Target.Last()
        Dim found As Src = Nothing
        For Each s In st.From
            If found Is Nothing AndAlso s.Parts IsNot Nothing AndAlso (String.Equals(s.AliasName, tname, StringComparison.OrdinalIgnoreCase) OrElse (st.Target.Length = 1 AndAlso String.Equals(s.Parts.Last(), tname, StringComparison.OrdinalIgnoreCase))) Then
                found = s
            Else
                others.Add(s)
            End If
        Next
        If found IsNot Nothing Then
            realParts = found.Parts
            aliasName = If(found.AliasName, found.Parts.Last())
        End If
        Return True
    End Function

    Private Function RunUpdate(st As Stmt, f As Frame) As Long
        Dim aliasName As String = Nothing, realParts As String() = Nothing, others As List(Of Src) = Nothing
        SplitTarget(st, f, aliasName, realParts, others)
        Dim cols = f.Cat.TableColumns(realParts)
        If cols Is Nothing Then Throw New SqlError(208, "Invalid object name '" & realParts.Last() & "'.")
        Dim tr As New Translator(New TranslateCtx(f))
        Dim sel As New SelectQ With {.From = others}
        Dim sb As New StringBuilder("UPDATE ")
        sb.Append(f.Cat.TableRef(realParts))
        If aliasName IsNot Nothing Then sb.Append(" AS ").Append(Translator.Q(aliasName))
        ' Scope: the target plus the other FROM sources.
        Dim sc As New Scope
        sc.Sources.Add(New Scope.Source With {.AliasName = If(aliasName, realParts.Last()), .TableName = realParts.Last(), .Cols = cols})
        Dim fromSql As String = Nothing
        If others.Count > 0 Then
            Dim probe = tr.SelectSql(New SelectQ With {.From = others, .Items = {New SelItem With {.E = New Expr With {.K = EK.Lit, .Value = 1L}}}.ToList()}, Nothing)
            fromSql = probe.Sql.Substring(probe.Sql.IndexOf(" FROM ") + 6)
            For Each o In others
                AddSources(o, sc, f)
            Next
        End If
        sb.Append(" SET ")
        For i = 0 To st.SetCols.Count - 1
            If i > 0 Then sb.Append(", ")
            Dim ci = FindCol(cols, st.SetCols(i).Last())
            Dim ty As TType = Nothing
            Dim v = tr.Ex(st.SetExprs(i), sc, ty)
            sb.Append(Translator.Q(ci.Name)).Append(" = ").Append(If(st.SetExprs(i).K = EK.Lit, Translator.Lit(ToSqlite(CastTo(ToSqlite(st.SetExprs(i).Value), ci.Type.Code()))), tr.ConvertTo(v, ty, ci.Type)))
        Next
        If fromSql IsNot Nothing Then sb.Append(" FROM ").Append(fromSql)
        If st.Where IsNot Nothing Then sb.Append(" WHERE ").Append(tr.Ex(st.Where, sc))
        Using c = Cmd(f, sb.ToString(), tr)
            Return c.ExecuteNonQuery()
        End Using
    End Function

    Private Sub AddSources(s As Src, sc As Scope, f As Frame)
        If s.Left IsNot Nothing Then AddSources(s.Left, sc, f) : AddSources(s.Right, sc, f) : Return
        If s.Parts IsNot Nothing Then
            sc.Sources.Add(New Scope.Source With {.AliasName = If(s.AliasName, s.Parts.Last()), .TableName = s.Parts.Last(), .Cols = f.Cat.TableColumns(s.Parts)})
        Else
            sc.Sources.Add(New Scope.Source With {.AliasName = s.AliasName, .TableName = s.AliasName})
        End If
    End Sub

    Private Function RunDelete(st As Stmt, f As Frame) As Long
        Dim aliasName As String = Nothing, realParts As String() = Nothing, others As List(Of Src) = Nothing
        Dim withFrom = SplitTarget(st, f, aliasName, realParts, others)
        Dim cols = f.Cat.TableColumns(realParts)
        If cols Is Nothing Then Throw New SqlError(208, "Invalid object name '" & realParts.Last() & "'.")
        Dim tr As New Translator(New TranslateCtx(f))
        Dim sql As String
        If withFrom Then
            Dim q As New SelectQ With {.From = st.From, .Where = st.Where}
            If aliasName Is Nothing Then
                q.From = New List(Of Src)(st.From)
                q.From.Insert(0, New Src With {.Parts = realParts})
                aliasName = realParts.Last()
            End If
            q.Items.Add(New SelItem With {.E = New Expr With {.K = EK.Col, .Parts = {aliasName, "rowid"}}})
            sql = "DELETE FROM " & f.Cat.TableRef(realParts) & " WHERE rowid IN (" & tr.SelectSql(q, Nothing).Sql & ")"
        Else
            Dim sc As New Scope
            sc.Sources.Add(New Scope.Source With {.AliasName = realParts.Last(), .TableName = realParts.Last(), .Cols = cols})
            sql = "DELETE FROM " & f.Cat.TableRef(realParts)
            If st.Where IsNot Nothing Then sql &= " WHERE " & tr.Ex(st.Where, sc)
        End If
        Using c = Cmd(f, sql, tr)
            Return c.ExecuteNonQuery()
        End Using
    End Function

    ' ---------------------------------------------------------------- procedures

    Private Sub RunExec(st As Stmt, f As Frame)
        Dim name = st.Target.Last()
        If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim sql = ToText(Eval(st.Args(0).E, f))
            ' The new frame's parameter values are never copied back to the caller after the batch
            ' runs. This means OUTPUT parameters of sp_executesql do not return values here, as
            ' they would in SQL Server.
            Dim nf As New Frame With {.Cat = f.Cat, .InProc = True, .Depth = f.Depth + 1}
            If st.Args.Count > 1 Then
                Dim decls = New Parser(ToText(Eval(st.Args(1).E, f))).ParseParamDecls()
                For i = 0 To decls.Count - 1
                    Dim pn = decls(i).Name
                    Dim a = st.Args.FirstOrDefault(Function(x) x.Name IsNot Nothing AndAlso x.Name.Equals(pn, StringComparison.OrdinalIgnoreCase))
                    ' A positional argument is matched by index: the first declared parameter
                    ' takes the argument at index 2, after the SQL text and the declaration
                    ' string, and only when that argument has no name. Parameters that match no
                    ' argument start as null.
                    If a Is Nothing AndAlso i + 2 < st.Args.Count AndAlso st.Args(i + 2).Name Is Nothing Then a = st.Args(i + 2)
                    nf.Vars(decls(i).Name) = New VarSlot With {.Type = decls(i).Type, .Value = If(a Is Nothing OrElse a.E Is Nothing, Nothing, Eval(a.E, f, decls(i).Type))}
                Next
            End If
            Try
                ExecList(Parse(sql), nf)
            Catch r As ReturnSignal
            End Try
            Return
        End If
        Dim args As New List(Of KeyValuePair(Of String, Object))
        For Each a In st.Args
            ' DefaultMarker stands for an argument written as DEFAULT. CallProc then treats it as
            ' not supplied, so the parameter's declared default applies.
            args.Add(New KeyValuePair(Of String, Object)(a.Name, If(a.IsDefault, DefaultMarker, Eval(a.E, f))))
        Next
        Dim cat = If(IsOtherCatalog(st.Target, f), Ses.Catalog(st.Target(st.Target.Length - 3)), f.Cat)
        Dim outs As New Dictionary(Of Integer, String)
        For i = 0 To st.Args.Count - 1
            If st.Args(i).Output AndAlso st.Args(i).E IsNot Nothing AndAlso st.Args(i).E.K = EK.Var Then outs(i) = st.Args(i).E.Name
        Next
        Dim rv = CallProc(cat, name, args, f, outs)
        If st.RetVar IsNot Nothing Then Assign(f, st.RetVar, rv)
    End Sub

    Public Shared ReadOnly DefaultMarker As New Object

    ''' <summary>Runs a stored procedure with positional (Key Nothing) or named arguments; returns its return value.</summary>
    Private Shared Function IsOtherCatalog(parts As String(), f As Frame) As Boolean
        Return parts.Length >= 3 AndAlso parts(parts.Length - 3) <> "" AndAlso Not String.Equals(parts(parts.Length - 3), f.Cat.Name, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function CallProc(cat As CatalogCtx, name As String, args As List(Of KeyValuePair(Of String, Object)), caller As Frame, Optional outs As Dictionary(Of Integer, String) = Nothing) As Integer
        Dim src = cat.ProcSource(name)
        If src Is Nothing Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim def As Stmt = Nothing
        If Not cat.Procs.TryGetValue(name, def) OrElse def.Text <> src Then
            def = Parse(src).First()
            def.Text = src
            cat.Procs(name) = def
        End If
        Dim nf As New Frame With {.Cat = cat, .InProc = True, .ProcName = name, .Depth = If(caller Is Nothing, 0, caller.Depth + 1)}
        ' The depth counts from 0 for a call with no caller frame. The check fails on the call
        ' that would reach depth 33.
        If nf.Depth > 32 Then Throw New SqlError(217, "Maximum stored procedure nesting level exceeded (limit 32).")
        Dim given = New Object(def.Vars.Count - 1) {}
        Dim has = New Boolean(def.Vars.Count - 1) {}
        Dim pos = 0
        Dim argParam(args.Count - 1) As Integer
        For ai = 0 To args.Count - 1
            Dim a = args(ai)
            Dim idx As Integer
            If a.Key Is Nothing Then
                idx = pos : pos += 1
                If idx >= def.Vars.Count Then Throw New SqlError(8144, "Procedure or function " & name & " has too many arguments specified.")
            Else
                idx = def.Vars.FindIndex(Function(v) v.Name.Equals(a.Key, StringComparison.OrdinalIgnoreCase))
                If idx < 0 Then Throw New SqlError(8145, a.Key & " is not a parameter for procedure " & name & ".")
            End If
            argParam(ai) = idx
            If a.Value IsNot DefaultMarker Then given(idx) = a.Value : has(idx) = True
        Next
        For i = 0 To def.Vars.Count - 1
            Dim v = def.Vars(i)
            Dim slot As New VarSlot With {.Type = v.Type}
            nf.Vars(v.Name) = slot
            If has(i) Then
                slot.Value = CastTo(ToSqlite(given(i)), v.Type.Code())
            ElseIf v.DefaultE IsNot Nothing Then
                slot.Value = Eval(v.DefaultE, nf, v.Type)
            ElseIf Not v.Output Then
                Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '" & v.Name & "', which was not supplied.")
            End If
        Next
        Dim keepNoCount = Ses.NoCount
        Dim rv = 0
        Try
            ExecList(def.Body, nf)
        Catch r As ReturnSignal
            rv = If(r.Value Is Nothing, 0, CInt(ToLong(r.Value)))
        Finally
            ' NOCOUNT is restored in Finally, so a SET NOCOUNT inside the procedure does not
            ' outlast the call, even when the procedure ends with an error.
            Ses.NoCount = keepNoCount
        End Try
        If outs IsNot Nothing Then
            For Each o In outs
                If def.Vars(argParam(o.Key)).Output Then Assign(caller, o.Value, nf.Vars(def.Vars(argParam(o.Key)).Name).Value)
            Next
        End If
        ' Only a procedure called from outside any procedure reports its return status and a final
        ' done to the sink. Nested calls stay silent.
        If Sink IsNot Nothing AndAlso (caller Is Nothing OrElse Not caller.InProc) Then
            Sink.ReturnStatus(rv)
            Sink.DoneProc(0, False)
        End If
        Return rv
    End Function

    Private Class CaptureSink
        Implements IResultSink
        Public Sets As New List(Of ResultSet)

        Public Sub Result(rs As ResultSet, inProc As Boolean) Implements IResultSink.Result
            Sets.Add(rs)
        End Sub

        Public Sub Done(inProc As Boolean, count As Long, hasCount As Boolean) Implements IResultSink.Done
        End Sub

        Public Sub ReturnStatus(value As Integer) Implements IResultSink.ReturnStatus
        End Sub

        Public Sub DoneProc(count As Long, hasCount As Boolean) Implements IResultSink.DoneProc
        End Sub
    End Class
End Class
