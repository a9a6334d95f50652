' Stands in for SQL Server's query compiler: turns the parsed T-SQL (Parser.vb) into SQLite SQL.
'
' Supported T-SQL subset (what the program sends and what db/ scripts and procedures may use):
' - Statements (several per batch, ';' optional): SELECT (TOP n / TOP (n), DISTINCT, comma joins and
'   [INNER|LEFT|RIGHT|CROSS] JOIN ... ON, derived tables, WHERE, GROUP BY, HAVING, ORDER BY, UNION [ALL]),
'   SELECT @v = expr [FROM ...] (assigns from the last row), SELECT 'alias' = expr, expr [AS] alias;
'   INSERT [INTO] t [(cols)] VALUES (...)[, (...)] | SELECT ... | EXEC proc; UPDATE t SET ... [FROM ...] [WHERE];
'   DELETE [FROM] t [FROM ...] [WHERE]; TRUNCATE TABLE; DECLARE @v type [= expr][, ...]; SET @v = | += expr;
'   IF cond stmt [ELSE stmt]; WHILE cond stmt; BREAK; CONTINUE; BEGIN ... END; BEGIN TRY ... END TRY BEGIN
'   CATCH ... END CATCH; RETURN [n]; PRINT; RAISERROR('msg', 16, 1) / THROW n, 'msg', 1 (error to the caller);
'   EXEC [@rv =] [db].[dbo].proc args (positional or @name = value, DEFAULT, @v OUTPUT) and the same
'   without EXEC as the first statement of a batch; EXEC ('sql'); CREATE TABLE (T-SQL types, IDENTITY(seed,1), NULL/NOT NULL,
'   PRIMARY KEY, UNIQUE, DEFAULT, CONSTRAINT names; FOREIGN KEY/CHECK are read and not enforced; WITH (...)/
'   ON [PRIMARY] ignored); ALTER TABLE t ADD col type ...[, ...] / DROP COLUMN; CREATE [UNIQUE] INDEX;
'   CREATE [OR ALTER] VIEW; CREATE/ALTER PROCEDURE (the rest of the script batch is its body); DROP TABLE/
'   VIEW/PROCEDURE/INDEX [IF EXISTS]; SET NOCOUNT/ANSI_NULLS/QUOTED_IDENTIFIER/IDENTITY_INSERT ... (NOCOUNT
'   is kept, the rest ignored); BEGIN TRAN/COMMIT/ROLLBACK and USE are accepted and ignored.
' - Names: [bracketed] (spaces, #, keywords), bare names with # (DESDE#, #COPIAS), dbo. and three-part
'   [db].[dbo].[name] (a table or procedure of another catalog), any letter case.
' - Expressions: + (adds numbers, joins strings, adds days to a date), - * / %, comparisons (text ignores
'   case and trailing spaces; text against a number compares as a number; a date column against text in
'   yyyy/MM/dd, yyyyMMdd, yyyy-M-d [H:m:s.fff] compares as a date), AND/OR/NOT, LIKE (ignores case, %, _,
'   [..]), BETWEEN, IN (list|subquery), IS [NOT] NULL, EXISTS, CASE, scalar and correlated subqueries,
'   ROW_NUMBER()/RANK() OVER (PARTITION BY ... ORDER BY ...), COUNT/SUM/MAX/MIN/AVG.
' - Functions: ISNULL, COALESCE, NULLIF, IIF, GETDATE, CURRENT_TIMESTAMP, SUBSTRING, LEFT, RIGHT, LEN,
'   CHARINDEX, LTRIM, RTRIM, TRIM, UPPER, LOWER, REPLACE, REPLICATE, SPACE, REVERSE, STR, CONCAT, ROUND, ABS,
'   FLOOR, CEILING, POWER, SIGN, YEAR, MONTH, DAY, DATEPART, DATEADD, DATEDIFF, CAST, CONVERT (styles 0,
'   101, 103, 108, 112, 120, 121, 23), FORMAT, ISNUMERIC, OBJECT_ID, DB_NAME, SCOPE_IDENTITY, @@ROWCOUNT,
'   @@IDENTITY, @@ERROR.
' - Types: char/varchar/nchar/nvarchar[(n|max)], text, int, smallint, tinyint, bigint, float, real,
'   decimal/numeric(p,s), money, bit, datetime, datetime2, smalldatetime, date (all dates come back as
'   datetime). Values are converted to the column's type on INSERT/UPDATE.
' - Not supported: temporary tables and table variables, cursors, SELECT INTO, CTEs (WITH), MERGE, OUTPUT,
'   transactions (accepted, not kept), triggers, functions created by scripts, output parameters of RPC
'   calls. Not checked: string lengths on INSERT (no truncation error), FOREIGN KEY and CHECK constraints.

Public Class ColInfo
    Public Name As String
    Public Type As TType
    Public Identity As Boolean
End Class

Public Class OutCol
    Public Name As String
    Public Type As TType
End Class

Public Class SelectOut
    Public Sql As String
    Public Cols As New List(Of OutCol)
    Public KnownCols As Boolean = True
End Class

''' <summary>What the translator needs from the catalog and the running batch.</summary>
Public Interface ITranslateContext
    Function TableColumns(parts As String()) As List(Of ColInfo)
    Function TableRef(parts As String()) As String
    Function VarType(name As String) As TType
    Function ObjectId(name As String) As Object
    ReadOnly Property CatalogName As String
End Interface

Public Class Scope
    Public Class Source
        Public AliasName As String
        Public TableName As String
        Public Cols As List(Of ColInfo)
        Public Derived As Boolean
    End Class
    Public Sources As New List(Of Source)
    Public Parent As Scope
    Public SelectAliases As New Dictionary(Of String, TType)(StringComparer.OrdinalIgnoreCase)

    Public Function Find(parts As String(), ByRef col As ColInfo) As Boolean
        Dim d As Boolean
        Return Find(parts, col, d)
    End Function

    ''' <summary>Finds a column; <paramref name="derived"/> tells it comes from a derived table (no collation of its own).</summary>
    Public Function Find(parts As String(), ByRef col As ColInfo, ByRef derived As Boolean) As Boolean
        Dim name = parts(parts.Length - 1)
        Dim qual = If(parts.Length > 1, parts(parts.Length - 2), Nothing)
        Dim sc = Me
        While sc IsNot Nothing
            ' An unqualified name that matches columns of two sources in the same FROM resolves to
            ' the first of them here, whereas SQL Server raises error 209 (ambiguous column name).
            For Each s In sc.Sources
                If qual IsNot Nothing AndAlso Not String.Equals(qual, s.AliasName, StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(qual, s.TableName, StringComparison.OrdinalIgnoreCase) Then Continue For
                If s.Cols Is Nothing Then Continue For
                For Each c In s.Cols
                    If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then col = c : derived = s.Derived : Return True
                Next
            Next
            sc = sc.Parent
        End While
        Return False
    End Function
End Class

Public Class Translator
    Private ReadOnly ctx As ITranslateContext
    ''' <summary>Variables used by the statement: T-SQL name (lower case) to SQLite parameter name.</summary>
    Public ReadOnly Params As New Dictionary(Of String, String)

    Public Sub New(c As ITranslateContext)
        ctx = c
    End Sub

    Public Shared Function Q(name As String) As String
        Return "[" & name & "]"
    End Function

    Public Shared Function Lit(v As Object) As String
        If v Is Nothing OrElse v Is DBNull.Value Then Return "NULL"
        If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
        If TypeOf v Is Decimal Then Return CDec(v).ToString(CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Function Param(name As String) As String
        Dim key = name.ToLowerInvariant()
        Dim pn As String = Nothing
        If Not Params.TryGetValue(key, pn) Then
            pn = "@p" & Params.Count.ToString()
            Params(key) = pn
        End If
        Return pn
    End Function

    Private Shared Function IsNum(k As TypeKind) As Boolean
        Return k = TypeKind.Int OrElse k = TypeKind.BigInt OrElse k = TypeKind.Float OrElse k = TypeKind.Dec OrElse k = TypeKind.Bit
    End Function

    Private Shared Function NumRank(k As TypeKind) As Integer
        Select Case k
            Case TypeKind.Bit : Return 1
            Case TypeKind.Int : Return 2
            Case TypeKind.BigInt : Return 3
            Case TypeKind.Dec : Return 4
            Case TypeKind.Float : Return 5
        End Select
        Return 0
    End Function

    ''' <summary>Wraps an expression so that its value takes the given type (as SQL Server converts on assignment).</summary>
    Public Function ConvertTo(sql As String, have As TType, want As TType) As String
        If want Is Nothing OrElse want.Kind = TypeKind.Unknown OrElse want.Kind = TypeKind.Bin Then Return sql
        If have IsNot Nothing AndAlso have.Kind = want.Kind AndAlso want.Kind <> TypeKind.Dec AndAlso Not (want.Kind = TypeKind.Str AndAlso want.Len >= 0) Then Return sql
        Return "tsql_cast(" & sql & ",'" & want.Code() & "')"
    End Function

    ' ---------------------------------------------------------------- SELECT

    Public Function SelectSql(qry As SelectQ, parent As Scope, Optional targets As List(Of TType) = Nothing) As SelectOut
        Dim res As New SelectOut
        Dim sb As New StringBuilder
        Dim sc = CoreSql(qry, parent, targets, res, sb)
        For Each u In qry.Unions
            Dim o2 As New SelectOut
            sb.Append(" ").Append(u.Key).Append(" ")
            CoreSql(u.Value, parent, targets, o2, sb)
        Next
        If qry.OrderBy.Count > 0 Then
            sb.Append(" ORDER BY ")
            For i = 0 To qry.OrderBy.Count - 1
                If i > 0 Then sb.Append(", ")
                Dim o = qry.OrderBy(i)
                If o.E.K = EK.Col AndAlso o.E.Parts.Length = 1 AndAlso sc.SelectAliases.ContainsKey(o.E.Parts(0)) AndAlso Not sc.Find(o.E.Parts, Nothing) Then
                    sb.Append(Q(o.E.Parts(0)))
                    If sc.SelectAliases(o.E.Parts(0)).Kind = TypeKind.Str Then sb.Append(" COLLATE TSQL")
                Else
                    Dim t As TType = Nothing, isCol = False
                    Dim s = Ex(o.E, sc, t, isCol)
                    If o.E.K = EK.Lit AndAlso TypeOf o.E.Value Is Long Then
                        sb.Append(s)
                    Else
                        sb.Append(s)
                        If Not isCol AndAlso (t.Kind = TypeKind.Str OrElse t.Kind = TypeKind.Unknown) Then sb.Append(" COLLATE TSQL")
                    End If
                End If
                If o.Desc Then sb.Append(" DESC")
            Next
        End If
        ' TOP becomes a LIMIT on the whole statement, after any UNION and ORDER BY. In SQL Server,
        ' a TOP in the first SELECT of a UNION limits only that SELECT.
        If qry.Top IsNot Nothing Then
            sb.Append(" LIMIT ").Append(Ex(qry.Top, sc))
        End If
        res.Sql = sb.ToString()
        Return res
    End Function

    Private Function BuildScope(from As List(Of Src), parent As Scope, fromSql As StringBuilder) As Scope
        Dim sc As New Scope With {.Parent = parent}
        For i = 0 To from.Count - 1
            If i > 0 Then fromSql.Append(", ")
            fromSql.Append(SrcSql(from(i), sc, parent))
        Next
        Return sc
    End Function

    Private Function SrcSql(s As Src, sc As Scope, parent As Scope) As String
        If s.Left IsNot Nothing Then
            Dim l = SrcSql(s.Left, sc, parent)
            Dim r = SrcSql(s.Right, sc, parent)
            Dim j = l & " " & If(s.JoinType = "INNER", "JOIN", s.JoinType & " JOIN") & " " & r
            If s.OnE IsNot Nothing Then j &= " ON " & Ex(s.OnE, sc)
            Return j
        End If
        If s.Query IsNot Nothing Then
            Dim inner = SelectSql(s.Query, parent)
            Dim src As New Scope.Source With {.AliasName = s.AliasName, .TableName = s.AliasName, .Derived = True}
            If inner.KnownCols Then
                src.Cols = inner.Cols.Select(Function(c) New ColInfo With {.Name = c.Name, .Type = c.Type}).ToList()
            End If
            sc.Sources.Add(src)
            Return "(" & inner.Sql & ")" & If(s.AliasName Is Nothing, "", " AS " & Q(s.AliasName))
        End If
        Dim tname = s.Parts(s.Parts.Length - 1)
        Dim src2 As New Scope.Source With {.AliasName = If(s.AliasName, tname), .TableName = tname, .Cols = ctx.TableColumns(s.Parts)}
        sc.Sources.Add(src2)
        Return ctx.TableRef(s.Parts) & If(s.AliasName Is Nothing, "", " AS " & Q(s.AliasName))
    End Function

    Private Function CoreSql(qry As SelectQ, parent As Scope, targets As List(Of TType), res As SelectOut, sb As StringBuilder) As Scope
        Dim fromSql As New StringBuilder
        Dim sc = BuildScope(qry.From, parent, fromSql)
        sb.Append("SELECT ")
        If qry.Distinct Then sb.Append("DISTINCT ")
        Dim n = 0
        For Each it In qry.Items
            If it.E.K = EK.Star Then
                Dim any = False
                For Each s In sc.Sources
                    If it.E.Parts.Length > 0 AndAlso Not String.Equals(it.E.Parts.Last(), s.AliasName, StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(it.E.Parts.Last(), s.TableName, StringComparison.OrdinalIgnoreCase) Then Continue For
                    any = True
                    If s.Cols Is Nothing Then
                        If n > 0 Then sb.Append(", ")
                        sb.Append(Q(s.AliasName)).Append(".*")
                        res.KnownCols = False
                        n += 1
                        Continue For
                    End If
                    For Each c In s.Cols
                        If n > 0 Then sb.Append(", ")
                        Dim t = If(targets IsNot Nothing AndAlso n < targets.Count, targets(n), Nothing)
                        sb.Append(ConvertTo(Q(s.AliasName) & "." & Q(c.Name), c.Type, t)).Append(" AS ").Append(Q(c.Name))
                        res.Cols.Add(New OutCol With {.Name = c.Name, .Type = c.Type})
                        n += 1
                    Next
                Next
                If Not any Then Throw New SqlError(107, "The column prefix '" & String.Join(".", it.E.Parts) & "' does not match with a table name or alias name used in the query.")
                Continue For
            End If
            If n > 0 Then sb.Append(", ")
            Dim ty As TType = Nothing, isCol = False
            Dim s2 = Ex(it.E, sc, ty, isCol)
            Dim name = it.AliasName
            If name Is Nothing AndAlso it.E.K = EK.Col Then
                Dim ci As ColInfo = Nothing
                name = If(sc.Find(it.E.Parts, ci), ci.Name, it.E.Parts.Last())
            End If
            If targets IsNot Nothing AndAlso n < targets.Count Then s2 = ConvertTo(s2, ty, targets(n))
            sb.Append(s2).Append(" AS ").Append(Q(If(name, "__c" & n.ToString())))
            res.Cols.Add(New OutCol With {.Name = If(name, ""), .Type = ty})
            If name IsNot Nothing Then sc.SelectAliases(name) = ty
            n += 1
        Next
        If fromSql.Length > 0 Then sb.Append(" FROM ").Append(fromSql)
        If qry.Where IsNot Nothing Then sb.Append(" WHERE ").Append(Ex(qry.Where, sc))
        If qry.GroupBy.Count > 0 Then
            sb.Append(" GROUP BY ").Append(String.Join(", ", qry.GroupBy.Select(Function(g) Ex(g, sc))))
        End If
        If qry.Having IsNot Nothing Then sb.Append(" HAVING ").Append(Ex(qry.Having, sc))
        Return sc
    End Function

    ' ---------------------------------------------------------------- expressions

    Public Function Ex(e As Expr, sc As Scope) As String
        Dim t As TType = Nothing, c As Boolean
        Return Ex(e, sc, t, c)
    End Function

    Public Function Ex(e As Expr, sc As Scope, ByRef ty As TType) As String
        Dim c As Boolean
        Return Ex(e, sc, ty, c)
    End Function

    Public Function Ex(e As Expr, sc As Scope, ByRef ty As TType, ByRef isCol As Boolean) As String
        ty = TType.Unknown
        isCol = False
        Select Case e.K
            Case EK.Lit
                If TypeOf e.Value Is String Then
                    ty = TType.Make(TypeKind.Str, Math.Max(1, CStr(e.Value).Length))
                ElseIf TypeOf e.Value Is Long Then
                    ' An integer literal beyond the int range is typed bigint here, whereas SQL
                    ' Server types such a constant as decimal.
                    ty = TType.Make(If(Math.Abs(CLng(e.Value)) > Integer.MaxValue, TypeKind.BigInt, TypeKind.Int))
                ElseIf TypeOf e.Value Is Decimal Then
                    Dim s = CDec(e.Value).ToString(CultureInfo.InvariantCulture)
                    Dim sc2 = If(s.Contains("."), s.Length - s.IndexOf(".") - 1, 0)
                    ty = TType.Make(TypeKind.Dec, 0, 38, sc2)
                ElseIf TypeOf e.Value Is Double Then
                    ty = TType.Make(TypeKind.Float)
                End If
                Return Lit(e.Value)
            Case EK.Col
                If e.Parts.Length = 1 Then
                    Select Case e.Parts(0).ToUpperInvariant()
                        Case "CURRENT_TIMESTAMP"
                            ty = TType.Make(TypeKind.DateT) : Return "tsql_getdate()"
                        Case "DEFAULT"
                            Return "DEFAULT"
                    End Select
                End If
                Dim ci As ColInfo = Nothing, derived As Boolean
                isCol = True
                If sc IsNot Nothing AndAlso sc.Find(e.Parts, ci, derived) Then
                    ty = ci.Type
                    ' A derived table's text column has no collation in SQLite: compare it through tsql_cmp.
                    If derived AndAlso ty.Kind <> TypeKind.Int AndAlso ty.Kind <> TypeKind.BigInt Then isCol = False
                ElseIf sc IsNot Nothing AndAlso e.Parts.Length = 1 AndAlso sc.SelectAliases.ContainsKey(e.Parts(0)) Then
                    ty = sc.SelectAliases(e.Parts(0))
                End If
                If e.Parts.Length = 1 Then Return Q(e.Parts(0))
                Return Q(e.Parts(e.Parts.Length - 2)) & "." & Q(e.Parts(e.Parts.Length - 1))
            Case EK.Var
                Dim u = e.Name.ToUpperInvariant()
                If u = "@@ROWCOUNT" OrElse u = "@@ERROR" OrElse u = "@@FETCH_STATUS" OrElse u = "@@TRANCOUNT" OrElse u = "@@SPID" Then
                    ty = TType.Make(TypeKind.Int)
                ElseIf u = "@@IDENTITY" Then
                    ' Typed bigint here, whereas SQL Server types @@IDENTITY as numeric(38,0), as
                    ' SCOPE_IDENTITY is typed below.
                    ty = TType.Make(TypeKind.BigInt) : Return "last_insert_rowid()"
                ElseIf u = "@@VERSION" OrElse u = "@@SERVERNAME" Then
                    ty = TType.Make(TypeKind.Str, 128)
                Else
                    ty = ctx.VarType(e.Name)
                    If ty Is Nothing Then Throw New SqlError(137, "Must declare the scalar variable """ & e.Name & """.")
                End If
                Return Param(e.Name)
            Case EK.Paren
                Return "(" & Ex(e.A, sc, ty, isCol) & ")"
            Case EK.Un
                Dim a = Ex(e.A, sc, ty)
                If e.Op = "NOT" Then ty = TType.Unknown : Return "(NOT " & a & ")"
                Return "(" & e.Op & a & ")"
            Case EK.Bin
                Return BinSql(e, sc, ty)
            Case EK.Func
                Return FuncSql(e, sc, ty)
            Case EK.CaseE
                Return CaseSql(e, sc, ty)
            Case EK.SubQ
                Dim o = SelectSql(e.Query, sc)
                If o.Cols.Count > 0 Then ty = o.Cols(0).Type
                Return "(" & o.Sql & ")"
            Case EK.Exists
                Return "EXISTS (" & SelectSql(e.Query, sc).Sql & ")"
            Case EK.InE
                Dim ac As Boolean, at As TType = Nothing
                Dim a = Ex(e.A, sc, at, ac)
                Dim inner As String
                If e.Query IsNot Nothing Then
                    inner = SelectSql(e.Query, sc).Sql
                Else
                    inner = String.Join(", ", e.Args.Select(Function(x) Ex(x, sc)))
                End If
                If Not ac AndAlso e.Query Is Nothing Then
                    Return "(" & If(e.Negate, "NOT ", "") & "tsql_in(" & a & ", " & inner & "))"
                End If
                Return "(" & a & If(e.Negate, " NOT IN (", " IN (") & inner & "))"
            Case EK.Betw
                Dim ac As Boolean, bc As Boolean, cc As Boolean, t0 As TType = Nothing
                Dim a = Ex(e.A, sc, t0, ac)
                Dim b = Ex(e.B, sc, t0, bc)
                Dim c = Ex(e.C, sc, t0, cc)
                If ac Then Return "(" & a & If(e.Negate, " NOT BETWEEN ", " BETWEEN ") & b & " AND " & c & ")"
                Return "(" & If(e.Negate, "NOT ", "") & "(tsql_cmp(" & a & ", " & b & ") >= 0 AND tsql_cmp(" & a & ", " & c & ") <= 0))"
            Case EK.LikeE
                Dim s = "(" & Ex(e.A, sc) & If(e.Negate, " NOT LIKE ", " LIKE ") & Ex(e.B, sc)
                If e.C IsNot Nothing Then s &= " ESCAPE " & Ex(e.C, sc)
                Return s & ")"
            Case EK.IsNul
                Return "(" & Ex(e.A, sc) & If(e.Negate, " IS NOT NULL)", " IS NULL)")
            Case EK.CastE
                Dim at As TType = Nothing
                Dim a = Ex(e.A, sc, at)
                ty = e.TypeRef
                If ty.Kind = TypeKind.Str AndAlso Not ty.HasLen Then ty = TType.Make(TypeKind.Str, 30)
                If at.Kind = TypeKind.DateT AndAlso ty.Kind = TypeKind.Str Then Return "tsql_convert(" & a & ",'" & ty.Code() & "',0,1)"
                Return "tsql_cast(" & a & ",'" & ty.Code() & "')"
            Case EK.ConvE
                Dim at As TType = Nothing
                Dim a = Ex(e.A, sc, at)
                ty = e.TypeRef
                If ty.Kind = TypeKind.Str AndAlso Not ty.HasLen Then ty = TType.Make(TypeKind.Str, 30)
                Return "tsql_convert(" & a & ",'" & ty.Code() & "'," & If(e.B Is Nothing, "0", Ex(e.B, sc)) & "," & If(at.Kind = TypeKind.DateT, "1", "0") & ")"
            Case EK.Star
                Return "*"
        End Select
        Throw New SqlError(102, "Unsupported expression.")
    End Function

    Private Function BinSql(e As Expr, sc As Scope, ByRef ty As TType) As String
        Dim at As TType = Nothing, bt As TType = Nothing, ac As Boolean, bc As Boolean
        Dim a = Ex(e.A, sc, at, ac)
        Dim b = Ex(e.B, sc, bt, bc)
        Select Case e.Op
            Case "AND", "OR"
                Return "(" & a & " " & e.Op & " " & b & ")"
            Case "=", "<>", "!=", "<", ">", "<=", ">=", "!<", "!>"
                Dim op = e.Op
                If op = "!=" Then op = "<>"
                If op = "!<" Then op = ">="
                If op = "!>" Then op = "<="
                If ac OrElse bc Then Return "(" & a & " " & op & " " & b & ")"
                Return "(tsql_cmp(" & a & ", " & b & ") " & op & " 0)"
            Case "+"
                If at.Kind = TypeKind.Str AndAlso bt.Kind = TypeKind.Str Then
                    ty = TType.Make(TypeKind.Str, If(at.Len < 0 OrElse bt.Len < 0, -1, Math.Min(8000, at.Len + bt.Len)))
                ElseIf at.Kind = TypeKind.DateT OrElse bt.Kind = TypeKind.DateT Then
                    ty = TType.Make(TypeKind.DateT)
                Else
                    ty = NumType(at, bt)
                    If ty.Kind = TypeKind.Unknown AndAlso (at.Kind = TypeKind.Str OrElse bt.Kind = TypeKind.Str) Then ty = TType.Make(TypeKind.Str, -1)
                End If
                Return "tsql_add(" & a & ", " & b & ")"
            Case "-"
                If at.Kind = TypeKind.DateT AndAlso bt.Kind <> TypeKind.DateT Then
                    ty = TType.Make(TypeKind.DateT)
                    Return "tsql_add(" & a & ", -(" & b & "))"
                End If
                ty = NumType(at, bt)
                Return "(" & a & " - " & b & ")"
            Case "/"
                ty = NumType(at, bt)
                Return "tsql_div(" & a & ", " & b & ")"
            Case "^"
                ty = NumType(at, bt)
                Return "((" & a & " | " & b & ") - (" & a & " & " & b & "))"
            Case Else
                ty = NumType(at, bt)
                Return "(" & a & " " & e.Op & " " & b & ")"
        End Select
    End Function

    Private Shared Function NumType(a As TType, b As TType) As TType
        If Not IsNum(a.Kind) AndAlso Not IsNum(b.Kind) Then Return TType.Unknown
        Dim best = If(NumRank(a.Kind) >= NumRank(b.Kind), a, b)
        If best.Kind = TypeKind.Bit Then Return TType.Make(TypeKind.Int)
        If best.Kind = TypeKind.Dec Then Return TType.Make(TypeKind.Dec, 0, 38, Math.Max(If(a.Kind = TypeKind.Dec, a.Scale, 0), If(b.Kind = TypeKind.Dec, b.Scale, 0)))
        Return best
    End Function

    Private Function CaseSql(e As Expr, sc As Scope, ByRef ty As TType) As String
        Dim sb As New StringBuilder("CASE")
        Dim opnd As String = Nothing, opCol As Boolean
        If e.A IsNot Nothing Then
            Dim t0 As TType = Nothing
            opnd = Ex(e.A, sc, t0, opCol)
        End If
        For i = 0 To e.Whens.Count - 1 Step 2
            Dim w As String
            If opnd Is Nothing Then
                w = Ex(e.Whens(i), sc)
            Else
                Dim t0 As TType = Nothing, wc As Boolean
                Dim v = Ex(e.Whens(i), sc, t0, wc)
                w = If(opCol OrElse wc, "(" & opnd & " = " & v & ")", "(tsql_cmp(" & opnd & ", " & v & ") = 0)")
            End If
            Dim tt As TType = Nothing
            Dim th = Ex(e.Whens(i + 1), sc, tt)
            ' The result type is the first known branch type, raised only between numeric kinds.
            ' SQL Server uses the highest-precedence type of all branches, so CASE WHEN x THEN 'a'
            ' ELSE 1 END is int there and a string here.
            If ty.Kind = TypeKind.Unknown OrElse (IsNum(ty.Kind) AndAlso IsNum(tt.Kind) AndAlso NumRank(tt.Kind) > NumRank(ty.Kind)) Then ty = tt
            sb.Append(" WHEN ").Append(w).Append(" THEN ").Append(th)
        Next
        If e.B IsNot Nothing Then
            Dim tt As TType = Nothing
            sb.Append(" ELSE ").Append(Ex(e.B, sc, tt))
            If ty.Kind = TypeKind.Unknown Then ty = tt
        End If
        Return sb.Append(" END").ToString()
    End Function

    Private Shared Function DatePartName(e As Expr) As String
        Dim s As String
        If e.K = EK.Col Then
            s = e.Parts.Last()
        ElseIf e.K = EK.Lit AndAlso TypeOf e.Value Is String Then
            s = CStr(e.Value)
        Else
            Throw New SqlError(155, "Invalid date part.")
        End If
        Select Case s.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw", "w" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        ' Datepart names that are not in this list, such as iso_week, microsecond or nanosecond,
        ' raise error 155 here although SQL Server accepts them.
        Throw New SqlError(155, "'" & s & "' is not a recognized datepart option.")
    End Function

    Private Function FuncSql(e As Expr, sc As Scope, ByRef ty As TType) As String
        Dim args As New List(Of String)
        Dim types As New List(Of TType)
        Dim first = 0
        If e.Name = "DATEPART" OrElse e.Name = "DATEADD" OrElse e.Name = "DATEDIFF" OrElse e.Name = "DATENAME" Then first = 1
        For i = first To e.Args.Count - 1
            Dim t As TType = Nothing
            args.Add(Ex(e.Args(i), sc, t))
            types.Add(t)
        Next
        Dim a0 = If(args.Count > 0, args(0), Nothing)
        Dim all = String.Join(", ", args)
        Dim over = ""
        If e.Over Then
            Dim parts As New List(Of String)
            If e.PartitionBy.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", e.PartitionBy.Select(Function(x) Ex(x, sc))))
            If e.OrderBy.Count > 0 Then
                parts.Add("ORDER BY " & String.Join(", ", e.OrderBy.Select(Function(o)
                                                                                  Dim t As TType = Nothing, c As Boolean
                                                                                  Dim s = Ex(o.E, sc, t, c)
                                                                                  If Not c AndAlso t.Kind = TypeKind.Str Then s &= " COLLATE TSQL"
                                                                                  Return s & If(o.Desc, " DESC", "")
                                                                              End Function)))
            End If
            over = " OVER (" & String.Join(" ", parts) & ")"
        End If
        Select Case e.Name
            Case "COUNT", "COUNT_BIG"
                ty = TType.Make(If(e.Name = "COUNT", TypeKind.Int, TypeKind.BigInt))
                If e.StarArg Then Return "count(*)" & over
                Return "count(" & If(e.Distinct, "DISTINCT ", "") & all & ")" & over
            Case "SUM"
                ty = If(types(0).Kind = TypeKind.Int OrElse types(0).Kind = TypeKind.Bit, TType.Make(TypeKind.Int), If(types(0).Kind = TypeKind.Dec, TType.Make(TypeKind.Dec, 0, 38, types(0).Scale), types(0)))
                Return "sum(" & If(e.Distinct, "DISTINCT ", "") & all & ")" & over
            Case "MAX", "MIN"
                ty = types(0)
                Return e.Name.ToLowerInvariant() & "(" & all & ")" & over
            Case "AVG"
                ty = types(0)
                If ty.Kind = TypeKind.Int OrElse ty.Kind = TypeKind.BigInt Then Return "CAST(avg(" & all & ")" & over & " AS INTEGER)"
                Return "avg(" & If(e.Distinct, "DISTINCT ", "") & all & ")" & over
            Case "ROW_NUMBER", "RANK", "DENSE_RANK", "NTILE"
                ty = TType.Make(TypeKind.BigInt)
                Return e.Name.ToLowerInvariant() & "(" & all & ")" & over
            Case "ISNULL"
                ty = If(types(0).Kind <> TypeKind.Unknown, types(0), types(1))
                Return "ifnull(" & a0 & ", " & ConvertTo(args(1), types(1), types(0)) & ")"
            Case "COALESCE"
                ' The type is taken from the first argument whose type is known. SQL Server uses
                ' the highest-precedence type among all arguments, so COALESCE(intCol, 1.5) is
                ' decimal there but int here.
                ty = types.FirstOrDefault(Function(t) t.Kind <> TypeKind.Unknown)
                If ty Is Nothing Then ty = TType.Unknown
                Return "coalesce(" & all & ")"
            Case "NULLIF"
                ty = types(0)
                Return "(CASE WHEN tsql_cmp(" & a0 & ", " & args(1) & ") = 0 THEN NULL ELSE " & a0 & " END)"
            Case "IIF"
                ty = If(types(1).Kind <> TypeKind.Unknown, types(1), types(2))
                Return "(CASE WHEN " & a0 & " THEN " & args(1) & " ELSE " & args(2) & " END)"
            Case "GETDATE", "SYSDATETIME", "GETUTCDATE", "SYSUTCDATETIME"
                ty = TType.Make(TypeKind.DateT)
                Return If(e.Name.Contains("UTC"), "tsql_getdate(1)", "tsql_getdate()")
            Case "SUBSTRING"
                ty = TType.Make(TypeKind.Str, If(types(0).Kind = TypeKind.Str, types(0).Len, 30))
                Return "substr(tsql_text(" & a0 & "), " & args(1) & ", " & args(2) & ")"
            Case "LEFT"
                ty = TType.Make(TypeKind.Str, If(types(0).Kind = TypeKind.Str, types(0).Len, 30))
                Return "substr(tsql_text(" & a0 & "), 1, " & args(1) & ")"
            Case "RIGHT"
                ty = TType.Make(TypeKind.Str, If(types(0).Kind = TypeKind.Str, types(0).Len, 30))
                Return "tsql_right(" & a0 & ", " & args(1) & ")"
            Case "LTRIM", "RTRIM", "TRIM"
                ty = TType.Make(TypeKind.Str, If(types(0).Kind = TypeKind.Str, types(0).Len, 30))
                Return e.Name.ToLowerInvariant() & "(tsql_text(" & a0 & "), ' ')"
            Case "UPPER", "LOWER", "REVERSE"
                ty = TType.Make(TypeKind.Str, If(types(0).Kind = TypeKind.Str, types(0).Len, 30))
                Return "tsql_" & e.Name.ToLowerInvariant() & "(" & a0 & ")"
            Case "REPLACE", "REPLICATE", "SPACE", "STR", "CONCAT", "FORMAT", "CHAR", "NCHAR"
                ty = TType.Make(TypeKind.Str, -1)
                Return "tsql_" & e.Name.ToLowerInvariant() & "(" & all & ")"
            Case "LEN", "DATALENGTH", "CHARINDEX", "ISNUMERIC", "ASCII", "UNICODE"
                ty = TType.Make(TypeKind.Int)
                Return "tsql_" & e.Name.ToLowerInvariant() & "(" & all & ")"
            Case "YEAR", "MONTH", "DAY"
                ty = TType.Make(TypeKind.Int)
                Return "tsql_datepart('" & e.Name.ToLowerInvariant() & "', " & a0 & ")"
            Case "DATEPART"
                ty = TType.Make(TypeKind.Int)
                Return "tsql_datepart('" & DatePartName(e.Args(0)) & "', " & a0 & ")"
            Case "DATENAME"
                ty = TType.Make(TypeKind.Str, 30)
                Return "tsql_datename('" & DatePartName(e.Args(0)) & "', " & a0 & ")"
            Case "DATEADD"
                ty = TType.Make(TypeKind.DateT)
                Return "tsql_dateadd('" & DatePartName(e.Args(0)) & "', " & a0 & ", " & args(1) & ")"
            Case "DATEDIFF"
                ty = TType.Make(TypeKind.Int)
                Return "tsql_datediff('" & DatePartName(e.Args(0)) & "', " & a0 & ", " & args(1) & ")"
            Case "EOMONTH"
                ty = TType.Make(TypeKind.DateT)
                Return "tsql_eomonth(" & all & ")"
            Case "ROUND"
                ty = types(0)
                Return "tsql_round(" & all & ")"
            Case "ABS"
                ty = types(0)
                Return "abs(" & a0 & ")"
            Case "FLOOR", "CEILING", "SIGN"
                ty = types(0)
                Return "tsql_" & e.Name.ToLowerInvariant() & "(" & a0 & ")"
            Case "POWER", "SQRT", "EXP", "LOG"
                ' Always typed float here. SQL Server's POWER returns the type of its first
                ' argument, so POWER(2, 3) is int there.
                ty = TType.Make(TypeKind.Float)
                Return "tsql_" & e.Name.ToLowerInvariant() & "(" & all & ")"
            Case "OBJECT_ID"
                ty = TType.Make(TypeKind.Int)
                Dim nm = TryCast(e.Args(0).Value, String)
                ' Only a literal name is accepted here. SQL Server's OBJECT_ID also takes
                ' variables and other expressions, and an optional object-type second argument,
                ' which this ignores.
                If nm Is Nothing Then Throw New SqlError(50000, "OBJECT_ID takes a literal name here.")
                Return Lit(ctx.ObjectId(nm))
            Case "DB_NAME"
                ty = TType.Make(TypeKind.Str, 128)
                ' Any argument is ignored and the current catalog's name is returned. In SQL
                ' Server, DB_NAME(id) names the database with that id.
                Return Lit(ctx.CatalogName)
            Case "SCOPE_IDENTITY", "IDENT_CURRENT"
                ty = TType.Make(TypeKind.Dec, 0, 38, 0)
                ' IDENT_CURRENT's table argument is ignored and the connection's last inserted
                ' rowid is returned. SQL Server gives the last identity value generated for that
                ' table in any session.
                Return "last_insert_rowid()"
            Case "NEWID"
                ' Typed as a 36-character string, whereas SQL Server's NEWID returns
                ' uniqueidentifier.
                ty = TType.Make(TypeKind.Str, 36)
                Return "tsql_newid()"
        End Select
        ' Built-in functions not handled above, such as CHOOSE or STRING_AGG, raise error 195 here
        ' even though SQL Server provides them.
        Throw New SqlError(195, "'" & e.Name & "' is not a recognized built-in function name.")
    End Function
End Class
