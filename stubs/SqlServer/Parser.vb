' Stands in for SQL Server's T-SQL parser: splits the T-SQL text that the program and the db/
' scripts send into tokens and reads it into statements and expressions (the subset is listed at
' the top of Translator.vb).

Public Enum TK
    Ident
    QIdent
    Var
    Str
    Num
    Op
    EOF
End Enum

Public Class Token
    Public Kind As TK
    Public Text As String
    Public Pos As Integer
    Public Line As Integer

    Public Function IsKw(kw As String) As Boolean
        Return Kind = TK.Ident AndAlso String.Equals(Text, kw, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsOp(op As String) As Boolean
        Return Kind = TK.Op AndAlso Text = op
    End Function
End Class

Public Class SqlError
    Inherits Exception
    Public Number As Integer
    Public Line As Integer
    Public Proc As String

    Public Sub New(number As Integer, message As String, Optional line As Integer = 1)
        MyBase.New(message)
        Me.Number = number
        Me.Line = line
    End Sub
End Class

Public Module Lexer
    Private Function IsIdChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c OrElse c = "@"c
    End Function

    Public Function Tokenize(sql As String) As List(Of Token)
        Dim list As New List(Of Token)
        Dim i = 0, line = 1, n = sql.Length
        While i < n
            Dim c = sql(i)
            If c = vbLf Then line += 1
            If Char.IsWhiteSpace(c) Then i += 1 : Continue While
            If c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
                Continue While
            End If
            If c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim depth = 0
                Do
                    If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                        depth += 1 : i += 2
                    ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                        depth -= 1 : i += 2
                    Else
                        If sql(i) = vbLf Then line += 1
                        i += 1
                    End If
                Loop While depth > 0 AndAlso i < n
                Continue While
            End If
            Dim t As New Token With {.Pos = i, .Line = line}
            If c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                i += 1
                Dim sb As New StringBuilder
                Do
                    If i >= n Then Throw New SqlError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.", line)
                    If sql(i) = "'"c Then
                        If i + 1 < n AndAlso sql(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            i += 1 : Exit Do
                        End If
                    Else
                        If sql(i) = vbLf Then line += 1
                        sb.Append(sql(i)) : i += 1
                    End If
                Loop
                t.Kind = TK.Str : t.Text = sb.ToString()
            ElseIf c = "["c OrElse c = """"c Then
                Dim close = If(c = "["c, "]"c, """"c)
                i += 1
                Dim sb As New StringBuilder
                Do
                    If i >= n Then Throw New SqlError(105, "Unclosed quotation mark before the character string '" & sb.ToString() & "'.", line)
                    If sql(i) = close Then
                        If i + 1 < n AndAlso sql(i + 1) = close Then
                            sb.Append(close) : i += 2
                        Else
                            i += 1 : Exit Do
                        End If
                    Else
                        sb.Append(sql(i)) : i += 1
                    End If
                Loop
                t.Kind = TK.QIdent : t.Text = sb.ToString()
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim st = i
                While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                If i < n AndAlso sql(i) = "."c Then
                    i += 1
                    While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                End If
                If i < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(sql(i + 1)) OrElse ((sql(i + 1) = "-"c OrElse sql(i + 1) = "+"c) AndAlso i + 2 < n AndAlso Char.IsDigit(sql(i + 2)))) Then
                    i += 2
                    While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                End If
                t.Kind = TK.Num : t.Text = sql.Substring(st, i - st)
            ElseIf c = "@"c Then
                Dim st = i
                i += 1
                While i < n AndAlso IsIdChar(sql(i)) : i += 1 : End While
                t.Kind = TK.Var : t.Text = sql.Substring(st, i - st)
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim st = i
                While i < n AndAlso IsIdChar(sql(i)) : i += 1 : End While
                t.Kind = TK.Ident : t.Text = sql.Substring(st, i - st)
            Else
                t.Kind = TK.Op
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                ' Only these compound assignments are single tokens. %=, &=, |= and ^= split into
                ' two operators, so SET @a %= 2 fails in ParseSet. SQL Server accepts all eight
                ' compound operators.
                If two = "<>" OrElse two = "!=" OrElse two = "<=" OrElse two = ">=" OrElse two = "!<" OrElse two = "!>" OrElse two = "+=" OrElse two = "-=" OrElse two = "*=" OrElse two = "/=" Then
                    t.Text = two : i += 2
                Else
                    t.Text = c.ToString() : i += 1
                End If
            End If
            list.Add(t)
        End While
        list.Add(New Token With {.Kind = TK.EOF, .Text = "", .Pos = n, .Line = line})
        Return list
    End Function
End Module

Public Enum TypeKind
    Unknown
    Str
    Int
    BigInt
    Float
    Dec
    DateT
    Bit
    Bin
End Enum

''' <summary>A T-SQL data type as written (varchar(50), decimal(18,2), datetime, ...).</summary>
Public Class TType
    Public Name As String = ""
    Public Kind As TypeKind
    Public Len As Integer = 0   ' character length, -1 = max
    Public Prec As Integer = 18
    Public Scale As Integer = 0
    Public HasLen As Boolean

    Public Shared ReadOnly Unknown As New TType With {.Kind = TypeKind.Unknown}

    Public Shared Function Make(kind As TypeKind, Optional len As Integer = 0, Optional prec As Integer = 18, Optional scale As Integer = 0) As TType
        Return New TType With {.Kind = kind, .Len = len, .Prec = prec, .Scale = scale, .Name = kind.ToString().ToUpperInvariant()}
    End Function

    Public Shared Function FromName(name As String, args As List(Of String)) As TType
        Dim t As New TType With {.Name = name.ToUpperInvariant()}
        Dim a0 = If(args.Count > 0, args(0), Nothing)
        t.HasLen = a0 IsNot Nothing
        Select Case t.Name
            Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "SYSNAME", "UNIQUEIDENTIFIER", "XML"
                t.Kind = TypeKind.Str
                If a0 Is Nothing Then
                    ' Without a length, every character type gets 1 here, wherever it is written.
                    ' SQL Server uses 1 only in declarations, and 30 inside CAST and CONVERT, so
                    ' CAST(x AS varchar) keeps only one character in this stub.
                    t.Len = If(t.Name = "SYSNAME", 128, If(t.Name = "UNIQUEIDENTIFIER", 36, If(t.Name = "XML", -1, 1)))
                ElseIf a0.ToUpperInvariant() = "MAX" Then
                    t.Len = -1
                Else
                    t.Len = CInt(a0)
                End If
            Case "TEXT", "NTEXT"
                t.Kind = TypeKind.Str : t.Len = -1
            Case "INT", "INTEGER", "SMALLINT", "TINYINT"
                ' SMALLINT and TINYINT share INT's kind and keep no narrower range. SQL Server
                ' raises an arithmetic overflow when, say, 300 goes into a TINYINT.
                t.Kind = TypeKind.Int
            Case "BIGINT"
                t.Kind = TypeKind.BigInt
            Case "FLOAT", "REAL", "DOUBLE"
                t.Kind = TypeKind.Float
            Case "DECIMAL", "NUMERIC", "DEC"
                t.Kind = TypeKind.Dec
                t.Prec = If(a0 Is Nothing, 18, CInt(a0))
                t.Scale = If(args.Count > 1, CInt(args(1)), 0)
            Case "MONEY"
                t.Kind = TypeKind.Dec : t.Prec = 19 : t.Scale = 4
            Case "SMALLMONEY"
                t.Kind = TypeKind.Dec : t.Prec = 10 : t.Scale = 4
            ' DATE, TIME, DATETIMEOFFSET and the rest share one DateT kind, so whether a value has
            ' a date part, a time part or an offset is not recorded. In SQL Server each of these
            ' is a distinct type.
            Case "DATETIME", "DATETIME2", "DATE", "SMALLDATETIME", "TIME", "DATETIMEOFFSET"
                t.Kind = TypeKind.DateT
            Case "BIT"
                t.Kind = TypeKind.Bit
            Case "VARBINARY", "BINARY", "IMAGE", "TIMESTAMP", "ROWVERSION"
                t.Kind = TypeKind.Bin
            Case Else
                Throw New SqlError(2715, "Column, parameter, or variable: cannot find data type " & name & ".")
        End Select
        Return t
    End Function

    ''' <summary>The short code the runtime conversion tsql_cast understands.</summary>
    Public Function Code() As String
        Select Case Kind
            Case TypeKind.Str : Return "S" & Len.ToString()
            Case TypeKind.Int : Return "I"
            Case TypeKind.BigInt : Return "L"
            Case TypeKind.Float : Return "F"
            Case TypeKind.Dec : Return "D" & Scale.ToString()
            Case TypeKind.DateT : Return "T"
            Case TypeKind.Bit : Return "B"
            Case Else : Return "X"
        End Select
    End Function

    ''' <summary>The declared type written into SQLite's schema (it also gives the column affinity).</summary>
    Public Function SqliteDecl() As String
        Select Case Kind
            Case TypeKind.Str : Return "NVARCHAR(" & Len.ToString() & ") COLLATE TSQL"
            Case TypeKind.Int : Return "INT"
            Case TypeKind.BigInt : Return "BIGINT"
            Case TypeKind.Float : Return "FLOAT"
            Case TypeKind.Dec : Return "DECIMAL(" & Prec & "," & Scale & ")"
            Case TypeKind.DateT : Return "DATETEXT COLLATE TSQL"
            Case TypeKind.Bit : Return "BIT"
            Case Else : Return "BLOB"
        End Select
    End Function

    ''' <summary>Reads back a declared type from SQLite's schema.</summary>
    Public Shared Function FromDecl(decl As String) As TType
        If String.IsNullOrEmpty(decl) Then Return Unknown
        Dim d = decl.ToUpperInvariant()
        If d.StartsWith("NVARCHAR") Then
            Dim inner = d.Substring(d.IndexOf("("c) + 1)
            inner = inner.Substring(0, inner.IndexOf(")"c))
            Return Make(TypeKind.Str, If(inner = "MAX", -1, CInt(inner)))
        End If
        If d.StartsWith("DECIMAL") Then
            Dim inner = d.Substring(d.IndexOf("("c) + 1).TrimEnd(")"c).Split(","c)
            Return Make(TypeKind.Dec, 0, CInt(inner(0)), CInt(inner(1)))
        End If
        Select Case d
            Case "INT", "INTEGER" : Return Make(TypeKind.Int)
            Case "BIGINT" : Return Make(TypeKind.BigInt)
            Case "FLOAT" : Return Make(TypeKind.Float)
            Case "DATETEXT" : Return Make(TypeKind.DateT)
            Case "BIT" : Return Make(TypeKind.Bit)
            Case "BLOB" : Return Make(TypeKind.Bin)
        End Select
        Return Unknown
    End Function
End Class

Public Enum EK
    Lit
    Col
    Var
    Bin
    Un
    Func
    CaseE
    SubQ
    Exists
    InE
    Betw
    LikeE
    IsNul
    CastE
    ConvE
    Star
    Paren
End Enum

Public Class Expr
    Public K As EK
    Public Value As Object          ' Lit: String, Long, Double, Decimal or Nothing (NULL)
    Public Parts As String()        ' Col, Star: the dotted name
    Public Name As String           ' Var, Func (upper case)
    Public Op As String
    Public A, B, C As Expr
    Public Args As New List(Of Expr)
    Public Query As SelectQ
    Public Negate, Distinct, StarArg As Boolean
    Public Whens As New List(Of Expr)   ' CASE: when, then, when, then, ...
    Public Over As Boolean
    Public PartitionBy As New List(Of Expr)
    Public OrderBy As New List(Of OrderItem)
    Public TypeRef As TType
End Class

Public Class OrderItem
    Public E As Expr
    Public Desc As Boolean
End Class

Public Class SelItem
    Public E As Expr
    Public AliasName As String
    Public AssignVar As String
    Public AssignOp As String = "="
End Class

Public Class Src
    Public Parts As String()       ' table name (Nothing for a derived table or a join)
    Public AliasName As String
    Public Query As SelectQ        ' derived table
    Public Left, Right As Src      ' join
    Public JoinType As String
    Public OnE As Expr
End Class

Public Class SelectQ
    Public Distinct As Boolean
    Public Top As Expr
    Public Items As New List(Of SelItem)
    Public From As New List(Of Src)
    Public Where As Expr
    Public GroupBy As New List(Of Expr)
    Public Having As Expr
    Public OrderBy As New List(Of OrderItem)
    Public Unions As New List(Of KeyValuePair(Of String, SelectQ))
End Class

Public Enum SK
    SelectS
    Insert
    Update
    Delete
    DeclareS
    SetVar
    Nop
    IfS
    WhileS
    Block
    ReturnS
    BreakS
    ContinueS
    Exec
    ExecDyn
    CreateTable
    CreateView
    CreateProc
    CreateIndex
    AlterAdd
    AlterDropCol
    Drop
    Raise
    TryCatch
    Print
End Enum

Public Class ColDef
    Public Name As String
    Public Type As TType
    Public Identity As Boolean
    Public Seed As Long = 1
    Public NotNull As Boolean
    Public PK As Boolean
    Public Unique As Boolean
    Public DefaultE As Expr
End Class

Public Class ProcParam
    Public Name As String
    Public Type As TType
    Public DefaultE As Expr
    Public Output As Boolean
End Class

Public Class ExecArg
    Public Name As String
    Public E As Expr
    Public IsDefault As Boolean
    Public Output As Boolean
End Class

Public Class Stmt
    Public K As SK
    Public Line As Integer
    Public Query As SelectQ
    Public Target As String()               ' table / view / procedure name
    Public Cols As New List(Of String)
    Public Rows As New List(Of List(Of Expr))
    Public SetCols As New List(Of String())
    Public SetExprs As New List(Of Expr)
    Public From As New List(Of Src)
    Public Where As Expr
    Public Top As Expr
    Public Vars As New List(Of ProcParam)    ' DECLARE, procedure parameters
    Public VarName As String
    Public Op As String
    Public E As Expr
    Public Body As New List(Of Stmt)
    Public ThenS, ElseS As Stmt
    Public Args As New List(Of ExecArg)
    Public RetVar As String
    Public ColDefs As New List(Of ColDef)
    Public Uniques As New List(Of List(Of String))
    Public Kind As String                    ' DROP: TABLE/VIEW/PROCEDURE/INDEX
    Public IfExists As Boolean
    Public Text As String                    ' CREATE PROCEDURE/VIEW: the statement's source
    Public IsAlter As Boolean
    Public Unique As Boolean
End Class

''' <summary>Reads T-SQL tokens into statements. Statements need no ';' between them.</summary>
Public Class Parser
    Private ReadOnly toks As List(Of Token)
    Private ReadOnly src As String
    Private p As Integer

    Private Shared ReadOnly Reserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "FROM", "WHERE", "GROUP", "ORDER", "HAVING", "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE",
        "DECLARE", "SET", "IF", "ELSE", "WHILE", "BEGIN", "END", "RETURN", "UNION", "INTO", "VALUES", "AND", "OR",
        "NOT", "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "CROSS", "FULL", "AS", "CASE", "WHEN", "THEN",
        "PRINT", "CREATE", "ALTER", "DROP", "TRUNCATE", "RAISERROR", "THROW", "BREAK", "CONTINUE", "USE", "GO", "WITH",
        "LIKE", "IS", "IN", "BETWEEN", "NULL", "EXISTS", "DISTINCT", "TOP", "BY", "COMMIT", "ROLLBACK", "OPTION",
        "FOR", "EXCEPT", "INTERSECT", "ALL", "ESCAPE", "OVER", "ASC", "DESC", "PRIMARY", "KEY", "DEFAULT", "GRANT"}

    Private Shared ReadOnly StmtStart As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE", "DECLARE", "SET", "IF", "ELSE", "WHILE", "BEGIN",
        "END", "RETURN", "PRINT", "CREATE", "ALTER", "DROP", "TRUNCATE", "RAISERROR", "THROW", "BREAK", "CONTINUE",
        "USE", "COMMIT", "ROLLBACK", "WITH", "GRANT"}

    Public Sub New(sql As String)
        src = sql
        toks = Tokenize(sql)
    End Sub

    Private ReadOnly Property Cur As Token
        Get
            Return toks(p)
        End Get
    End Property

    Private Function Peek(k As Integer) As Token
        Return toks(Math.Min(p + k, toks.Count - 1))
    End Function

    Private Function Fail() As SqlError
        Dim t = Cur
        If t.Kind = TK.EOF Then Return New SqlError(102, "Incorrect syntax near the end of the statement.", t.Line)
        Return New SqlError(102, "Incorrect syntax near '" & t.Text & "'.", t.Line)
    End Function

    Private Function Accept(kw As String) As Boolean
        If Cur.IsKw(kw) Then p += 1 : Return True
        Return False
    End Function

    Private Function AcceptOp(op As String) As Boolean
        If Cur.IsOp(op) Then p += 1 : Return True
        Return False
    End Function

    Private Sub Expect(kw As String)
        If Not Accept(kw) Then Throw Fail()
    End Sub

    Private Sub ExpectOp(op As String)
        If Not AcceptOp(op) Then Throw Fail()
    End Sub

    Private Function IsName(t As Token) As Boolean
        Return t.Kind = TK.QIdent OrElse (t.Kind = TK.Ident AndAlso Not Reserved.Contains(t.Text))
    End Function

    Private Function NameAny() As String
        If Cur.Kind = TK.Ident OrElse Cur.Kind = TK.QIdent Then
            Dim s = Cur.Text : p += 1 : Return s
        End If
        Throw Fail()
    End Function

    ''' <summary>A dotted name: a, a.b, a.b.c, a..c (empty parts kept).</summary>
    Private Function DottedName() As String()
        Dim parts As New List(Of String) From {NameAny()}
        While Cur.IsOp(".")
            p += 1
            If Cur.IsOp(".") Then
                parts.Add("")
            Else
                parts.Add(NameAny())
            End If
        End While
        Return parts.ToArray()
    End Function

    Public Function ParseBatch() As List(Of Stmt)
        Dim list As New List(Of Stmt)
        While Cur.Kind <> TK.EOF
            If AcceptOp(";") Then Continue While
            Dim s = ParseStatement(list.Count = 0)
            If s IsNot Nothing Then list.Add(s)
        End While
        Return list
    End Function

    Private Function ParseStatement(first As Boolean) As Stmt
        Dim t = Cur
        Dim s As Stmt
        If t.IsKw("SELECT") OrElse (t.IsOp("(") AndAlso Peek(1).IsKw("SELECT")) Then
            s = New Stmt With {.K = SK.SelectS, .Query = ParseSelect()}
        ElseIf t.IsKw("INSERT") Then
            s = ParseInsert()
        ElseIf t.IsKw("UPDATE") Then
            s = ParseUpdate()
        ElseIf t.IsKw("DELETE") Then
            s = ParseDelete()
        ElseIf t.IsKw("TRUNCATE") Then
            p += 1 : Expect("TABLE")
            ' TRUNCATE TABLE becomes a DELETE statement with no WHERE and nothing to mark its
            ' origin. SQL Server's TRUNCATE also resets the table's identity seed, and the
            ' resulting Stmt cannot tell the two apart.
            s = New Stmt With {.K = SK.Delete, .Target = DottedName()}
        ElseIf t.IsKw("DECLARE") Then
            p += 1
            s = New Stmt With {.K = SK.DeclareS}
            Do
                If Cur.Kind <> TK.Var Then Throw Fail()
                Dim v As New ProcParam With {.Name = Cur.Text}
                p += 1
                Accept("AS")
                If Cur.IsKw("TABLE") OrElse Cur.IsKw("CURSOR") Then Throw New SqlError(50000, "DECLARE " & Cur.Text & " is not supported by this server.", t.Line)
                v.Type = ParseType()
                If AcceptOp("=") Then v.DefaultE = ParseExpr()
                s.Vars.Add(v)
            Loop While AcceptOp(",")
        ElseIf t.IsKw("SET") Then
            s = ParseSet()
        ElseIf t.IsKw("IF") Then
            p += 1
            s = New Stmt With {.K = SK.IfS, .E = ParseExpr()}
            s.ThenS = ParseStatementNonNull()
            While AcceptOp(";") : End While
            If Accept("ELSE") Then s.ElseS = ParseStatementNonNull()
        ElseIf t.IsKw("WHILE") Then
            p += 1
            s = New Stmt With {.K = SK.WhileS, .E = ParseExpr()}
            s.ThenS = ParseStatementNonNull()
        ElseIf t.IsKw("BEGIN") Then
            p += 1
            If Accept("TRAN") OrElse Accept("TRANSACTION") Then
                If IsName(Cur) Then p += 1
                ' BEGIN TRAN here, and COMMIT or ROLLBACK below, are read as Nop statements that
                ' keep no transaction name or state. SQL Server opens, commits or rolls back a
                ' transaction for them.
                s = New Stmt With {.K = SK.Nop}
            ElseIf Accept("TRY") Then
                s = New Stmt With {.K = SK.TryCatch}
                While Not (Cur.IsKw("END") AndAlso Peek(1).IsKw("TRY"))
                    If Cur.Kind = TK.EOF Then Throw Fail()
                    If AcceptOp(";") Then Continue While
                    s.Body.Add(ParseStatementNonNull())
                End While
                p += 2
                Expect("BEGIN") : Expect("CATCH")
                Dim c As New Stmt With {.K = SK.Block}
                While Not (Cur.IsKw("END") AndAlso Peek(1).IsKw("CATCH"))
                    If Cur.Kind = TK.EOF Then Throw Fail()
                    If AcceptOp(";") Then Continue While
                    c.Body.Add(ParseStatementNonNull())
                End While
                p += 2
                s.ElseS = c
            Else
                s = New Stmt With {.K = SK.Block}
                While Not Cur.IsKw("END")
                    If Cur.Kind = TK.EOF Then Throw Fail()
                    If AcceptOp(";") Then Continue While
                    s.Body.Add(ParseStatementNonNull())
                End While
                p += 1
            End If
        ElseIf t.IsKw("COMMIT") OrElse t.IsKw("ROLLBACK") Then
            p += 1
            If Accept("TRAN") OrElse Accept("TRANSACTION") OrElse Accept("WORK") Then
                If IsName(Cur) Then p += 1
            End If
            s = New Stmt With {.K = SK.Nop}
        ElseIf t.IsKw("RETURN") Then
            p += 1
            s = New Stmt With {.K = SK.ReturnS}
            If Not (Cur.Kind = TK.EOF OrElse Cur.IsOp(";") OrElse (Cur.Kind = TK.Ident AndAlso StmtStart.Contains(Cur.Text))) Then s.E = ParseExpr()
        ElseIf t.IsKw("BREAK") Then
            p += 1 : s = New Stmt With {.K = SK.BreakS}
        ElseIf t.IsKw("CONTINUE") Then
            p += 1 : s = New Stmt With {.K = SK.ContinueS}
        ElseIf t.IsKw("PRINT") Then
            p += 1 : s = New Stmt With {.K = SK.Print, .E = ParseExpr()}
        ElseIf t.IsKw("RAISERROR") Then
            p += 1
            s = New Stmt With {.K = SK.Raise}
            Dim paren = AcceptOp("(")
            s.E = ParseExpr()
            While AcceptOp(",")
                s.Args.Add(New ExecArg With {.E = ParseExpr()})
            End While
            If paren Then ExpectOp(")")
            If Accept("WITH") Then
                ' The WITH options (NOWAIT, LOG, SETERROR) are read and discarded, and the Stmt
                ' keeps no trace of them. SQL Server acts on each one.
                Do : NameAny() : Loop While AcceptOp(",")
            End If
        ElseIf t.IsKw("THROW") Then
            p += 1
            s = New Stmt With {.K = SK.Raise}
            If Cur.Kind = TK.Num OrElse Cur.Kind = TK.Var Then
                Dim num = ParseExpr() : ExpectOp(",")
                s.E = ParseExpr() : ExpectOp(",")
                Dim st = ParseExpr()
                s.Args.Add(New ExecArg With {.E = New Expr With {.K = EK.Lit, .Value = 16L}})
                s.Args.Add(New ExecArg With {.E = st})
                s.Args.Add(New ExecArg With {.E = num})
            Else
                s.E = Nothing
            End If
        ElseIf t.IsKw("EXEC") OrElse t.IsKw("EXECUTE") Then
            p += 1
            s = ParseExec()
        ElseIf t.IsKw("CREATE") OrElse t.IsKw("ALTER") Then
            s = ParseCreateAlter()
        ElseIf t.IsKw("DROP") Then
            s = ParseDrop()
        ElseIf t.IsKw("USE") Then
            ' The database name is read and dropped, so USE never switches databases here as it
            ' does in SQL Server.
            p += 1 : NameAny()
            s = New Stmt With {.K = SK.Nop}
        ElseIf t.IsKw("GRANT") OrElse t.IsKw("DENY") OrElse t.IsKw("REVOKE") Then
            ' GRANT, DENY and REVOKE are skipped token by token up to the next ';' or the end of
            ' the text, so no permission is recorded. Any statements after them without a ';' are
            ' swallowed too.
            While Cur.Kind <> TK.EOF AndAlso Not AcceptOp(";") : p += 1 : End While
            s = New Stmt With {.K = SK.Nop}
        ElseIf first AndAlso (t.Kind = TK.Ident OrElse t.Kind = TK.QIdent) Then
            s = ParseExec()
        Else
            Throw Fail()
        End If
        s.Line = t.Line
        Return s
    End Function

    Private Function ParseStatementNonNull() As Stmt
        While AcceptOp(";") : End While
        Return ParseStatement(False)
    End Function

    Private Function ParseSet() As Stmt
        Dim t = Cur
        p += 1
        If Cur.Kind = TK.Var Then
            Dim s As New Stmt With {.K = SK.SetVar, .VarName = Cur.Text}
            p += 1
            If Cur.Kind = TK.Op AndAlso (Cur.Text = "=" OrElse Cur.Text = "+=" OrElse Cur.Text = "-=" OrElse Cur.Text = "*=" OrElse Cur.Text = "/=") Then
                s.Op = Cur.Text : p += 1
            Else
                Throw Fail()
            End If
            s.E = ParseExpr()
            Return s
        End If
        ' SET NOCOUNT ON, SET IDENTITY_INSERT t ON, SET DATEFORMAT dmy, SET ANSI_NULLS ON, ...
        Dim opt = NameAny().ToUpperInvariant()
        Dim st As New Stmt With {.K = SK.Nop, .VarName = opt}
        If opt = "IDENTITY_INSERT" Then DottedName()
        While AcceptOp(",") : NameAny() : End While
        If Cur.IsKw("ON") OrElse Cur.IsKw("OFF") Then
            st.Op = Cur.Text.ToUpperInvariant() : p += 1
        ElseIf Cur.Kind <> TK.EOF Then
            p += 1
        End If
        Return st
    End Function

    Public Function ParseType() As TType
        Dim name = NameAny()
        If name.Equals("DOUBLE", StringComparison.OrdinalIgnoreCase) Then Accept("PRECISION")
        Dim args As New List(Of String)
        If AcceptOp("(") Then
            Do
                args.Add(Cur.Text) : p += 1
            Loop While AcceptOp(",")
            ExpectOp(")")
        End If
        Return TType.FromName(name, args)
    End Function

    Private Function ParseExec() As Stmt
        Dim s As New Stmt With {.K = SK.Exec}
        If Cur.Kind = TK.Var AndAlso Peek(1).IsOp("=") Then
            s.RetVar = Cur.Text : p += 2
        End If
        If Cur.IsOp("(") Then
            p += 1
            s.K = SK.ExecDyn
            s.E = ParseExpr()
            ExpectOp(")")
            Return s
        End If
        s.Target = DottedName()
        If Cur.IsOp(";") OrElse Cur.Kind = TK.EOF Then Return s
        If Cur.Kind = TK.Ident AndAlso Reserved.Contains(Cur.Text) AndAlso Not Cur.IsKw("NULL") AndAlso Not Cur.IsKw("DEFAULT") Then Return s
        Do
            Dim a As New ExecArg
            If Cur.Kind = TK.Var AndAlso Peek(1).IsOp("=") Then
                a.Name = Cur.Text : p += 2
            End If
            If Accept("DEFAULT") Then
                a.IsDefault = True
            ElseIf Cur.Kind = TK.Ident AndAlso Not Cur.IsKw("NULL") Then
                a.E = New Expr With {.K = EK.Lit, .Value = Cur.Text} : p += 1
            Else
                a.E = ParseUnary()
            End If
            If Accept("OUTPUT") OrElse Accept("OUT") Then a.Output = True
            s.Args.Add(a)
        Loop While AcceptOp(",")
        Return s
    End Function

    Private Function ParseInsert() As Stmt
        p += 1
        Accept("INTO")
        Dim s As New Stmt With {.K = SK.Insert, .Target = DottedName()}
        If Cur.IsOp("(") AndAlso Not Peek(1).IsKw("SELECT") Then
            p += 1
            Do : s.Cols.Add(NameAny()) : Loop While AcceptOp(",")
            ExpectOp(")")
        End If
        If Accept("VALUES") Then
            Do
                ExpectOp("(")
                Dim row As New List(Of Expr)
                Do
                    If Cur.IsKw("DEFAULT") Then
                        p += 1 : row.Add(New Expr With {.K = EK.Col, .Parts = {"DEFAULT"}, .Name = "DEFAULT"})
                    Else
                        row.Add(ParseExpr())
                    End If
                Loop While AcceptOp(",")
                ExpectOp(")")
                s.Rows.Add(row)
            Loop While AcceptOp(",")
        ElseIf Cur.IsKw("SELECT") OrElse Cur.IsOp("(") Then
            s.Query = ParseSelect()
        ElseIf Cur.IsKw("EXEC") OrElse Cur.IsKw("EXECUTE") Then
            p += 1
            s.ThenS = ParseExec()
        ElseIf Accept("DEFAULT") Then
            Expect("VALUES")
        Else
            Throw Fail()
        End If
        Return s
    End Function

    Private Function ParseUpdate() As Stmt
        p += 1
        Dim s As New Stmt With {.K = SK.Update}
        If Accept("TOP") Then
            ExpectOp("(") : s.Top = ParseExpr() : ExpectOp(")")
        End If
        s.Target = DottedName()
        If Accept("WITH") Then SkipParens()
        Expect("SET")
        Do
            s.SetCols.Add(DottedName())
            ExpectOp("=")
            s.SetExprs.Add(ParseExpr())
        Loop While AcceptOp(",")
        If Accept("FROM") Then s.From = ParseFromList()
        If Accept("WHERE") Then s.Where = ParseExpr()
        Return s
    End Function

    Private Function ParseDelete() As Stmt
        p += 1
        Dim s As New Stmt With {.K = SK.Delete}
        If Accept("TOP") Then
            ExpectOp("(") : s.Top = ParseExpr() : ExpectOp(")")
        End If
        Accept("FROM")
        s.Target = DottedName()
        If Accept("FROM") Then s.From = ParseFromList()
        If Accept("WHERE") Then s.Where = ParseExpr()
        Return s
    End Function

    Private Sub SkipParens()
        ExpectOp("(")
        Dim depth = 1
        While depth > 0
            If Cur.Kind = TK.EOF Then Throw Fail()
            If Cur.IsOp("(") Then depth += 1
            If Cur.IsOp(")") Then depth -= 1
            p += 1
        End While
    End Sub

    ''' <summary>Skips the storage options SQL Server scripts carry: WITH (...), ON [PRIMARY], TEXTIMAGE_ON ...</summary>
    Private Sub SkipStorage()
        Do
            If Cur.IsKw("WITH") AndAlso Peek(1).IsOp("(") Then
                p += 1 : SkipParens()
            ElseIf Cur.IsKw("ON") AndAlso (Peek(1).Kind = TK.QIdent OrElse Peek(1).IsKw("PRIMARY")) Then
                p += 2
                If Cur.IsOp("(") Then SkipParens()
            ElseIf Cur.IsKw("TEXTIMAGE_ON") OrElse Cur.IsKw("FILESTREAM_ON") Then
                p += 2
            Else
                Exit Do
            End If
        Loop
    End Sub

    Private Function ParseCreateAlter() As Stmt
        Dim startPos = Cur.Pos
        Dim isAlter = Cur.IsKw("ALTER")
        p += 1
        If Accept("OR") Then Expect("ALTER") : isAlter = True
        If Cur.IsKw("PROC") OrElse Cur.IsKw("PROCEDURE") Then
            p += 1
            Dim s As New Stmt With {.K = SK.CreateProc, .IsAlter = isAlter, .Target = DottedName()}
            Dim paren = AcceptOp("(")
            While Cur.Kind = TK.Var
                Dim v As New ProcParam With {.Name = Cur.Text}
                p += 1
                Accept("AS")
                v.Type = ParseType()
                Accept("VARYING")
                If AcceptOp("=") Then v.DefaultE = ParseUnary()
                If Accept("OUTPUT") OrElse Accept("OUT") Then v.Output = True
                Accept("READONLY")
                s.Vars.Add(v)
                If Not AcceptOp(",") Then Exit While
            End While
            If paren Then ExpectOp(")")
            If Accept("WITH") Then
                Do
                    NameAny()
                    If Cur.IsKw("AS") AndAlso Peek(1).Kind <> TK.Ident Then p += 2
                Loop While AcceptOp(",")
            End If
            Expect("AS")
            While Cur.Kind <> TK.EOF
                If AcceptOp(";") Then Continue While
                s.Body.Add(ParseStatementNonNull())
            End While
            s.Text = src.Substring(startPos)
            Return s
        End If
        If Cur.IsKw("VIEW") Then
            p += 1
            Dim s As New Stmt With {.K = SK.CreateView, .IsAlter = isAlter, .Target = DottedName()}
            If AcceptOp("(") Then
                Do : s.Cols.Add(NameAny()) : Loop While AcceptOp(",")
                ExpectOp(")")
            End If
            If Accept("WITH") Then NameAny()
            Expect("AS")
            s.Query = ParseSelect()
            Return s
        End If
        If Cur.IsKw("TABLE") AndAlso isAlter Then
            p += 1
            Dim s As New Stmt With {.K = SK.AlterAdd, .Target = DottedName()}
            If Accept("WITH") Then NameAny()
            If Cur.IsKw("CHECK") OrElse Cur.IsKw("NOCHECK") Then
                ' ALTER TABLE t CHECK CONSTRAINT x / WITH CHECK ADD CONSTRAINT FK ...: constraints are not kept.
                While Cur.Kind <> TK.EOF AndAlso Not Cur.IsOp(";") AndAlso Not (Cur.Kind = TK.Ident AndAlso StmtStart.Contains(Cur.Text) AndAlso Not Cur.IsKw("CHECK")) : p += 1 : End While
                s.K = SK.Nop
                Return s
            End If
            If Accept("DROP") Then
                Accept("COLUMN")
                s.K = SK.AlterDropCol
                Do : s.Cols.Add(NameAny()) : Loop While AcceptOp(",")
                Return s
            End If
            If Accept("ALTER") Then
                Expect("COLUMN")
                NameAny() : ParseType()
                If Accept("NOT") Then Expect("NULL") Else Accept("NULL")
                ' ALTER COLUMN reads the new type and nullability, then returns Nop. The column
                ' keeps its old definition, where SQL Server changes it.
                s.K = SK.Nop
                Return s
            End If
            Expect("ADD")
            If Cur.IsKw("CONSTRAINT") OrElse Cur.IsKw("PRIMARY") OrElse Cur.IsKw("UNIQUE") OrElse Cur.IsKw("FOREIGN") Then
                Dim def = ParseTableConstraint(s)
                If def IsNot Nothing Then s.Kind = "DEFAULT" : s.E = def.DefaultE : s.Cols.Add(def.Name) : s.K = SK.Nop
                Return s
            End If
            Do : s.ColDefs.Add(ParseColDef(s)) : Loop While AcceptOp(",")
            Return s
        End If
        If Cur.IsKw("TABLE") Then
            p += 1
            Dim s As New Stmt With {.K = SK.CreateTable, .Target = DottedName()}
            ExpectOp("(")
            Do
                If Cur.IsOp(")") Then Exit Do
                If Cur.IsKw("CONSTRAINT") OrElse Cur.IsKw("PRIMARY") OrElse Cur.IsKw("UNIQUE") OrElse Cur.IsKw("FOREIGN") OrElse Cur.IsKw("CHECK") Then
                    ParseTableConstraint(s)
                Else
                    s.ColDefs.Add(ParseColDef(s))
                End If
            Loop While AcceptOp(",")
            ExpectOp(")")
            SkipStorage()
            Return s
        End If
        If isAlter Then Throw Fail()
        Dim uniq = Accept("UNIQUE")
        Accept("CLUSTERED") : Accept("NONCLUSTERED")
        If Accept("INDEX") Then
            Dim s As New Stmt With {.K = SK.CreateIndex, .Unique = uniq, .VarName = NameAny()}
            Expect("ON")
            s.Target = DottedName()
            ExpectOp("(")
            Do
                s.Cols.Add(NameAny())
                If Not Accept("ASC") Then Accept("DESC")
            Loop While AcceptOp(",")
            ExpectOp(")")
            If Accept("INCLUDE") Then SkipParens()
            ' The filter of a filtered index is parsed and dropped, so a UNIQUE index with a WHERE
            ' is recorded as covering every row. SQL Server enforces uniqueness only on the rows
            ' that match the filter.
            If Accept("WHERE") Then ParseExpr()
            SkipStorage()
            Return s
        End If
        Throw Fail()
    End Function

    ''' <summary>PRIMARY KEY / UNIQUE keep their columns; FOREIGN KEY and CHECK are read and dropped.
    ''' Returns a column definition for ADD CONSTRAINT x DEFAULT v FOR col.</summary>
    Private Function ParseTableConstraint(s As Stmt) As ColDef
        If Accept("CONSTRAINT") Then NameAny()
        If Accept("PRIMARY") OrElse Cur.IsKw("UNIQUE") Then
            If Not Accept("UNIQUE") Then Expect("KEY")
            Accept("CLUSTERED") : Accept("NONCLUSTERED")
            ExpectOp("(")
            Dim cols As New List(Of String)
            Do
                cols.Add(NameAny())
                If Not Accept("ASC") Then Accept("DESC")
            Loop While AcceptOp(",")
            ExpectOp(")")
            SkipStorage()
            s.Uniques.Add(cols)
        ElseIf Accept("FOREIGN") Then
            Expect("KEY") : SkipParens()
            Expect("REFERENCES") : DottedName()
            If Cur.IsOp("(") Then SkipParens()
            While Cur.IsKw("ON") AndAlso (Peek(1).IsKw("DELETE") OrElse Peek(1).IsKw("UPDATE"))
                p += 2
                If Not Accept("CASCADE") Then
                    If Accept("NO") Then Expect("ACTION") Else If Accept("SET") Then NameAny()
                End If
            End While
        ElseIf Accept("CHECK") Then
            SkipParens()
        ElseIf Accept("DEFAULT") Then
            Dim d As New ColDef With {.DefaultE = ParseUnary()}
            Expect("FOR")
            d.Name = NameAny()
            Return d
        Else
            Throw Fail()
        End If
        Return Nothing
    End Function

    Private Function ParseColDef(s As Stmt) As ColDef
        Dim c As New ColDef With {.Name = NameAny()}
        c.Type = ParseType()
        Do
            If Accept("IDENTITY") Then
                c.Identity = True
                If AcceptOp("(") Then
                    Dim neg = AcceptOp("-")
                    c.Seed = CLng(Cur.Text) * If(neg, -1, 1) : p += 1
                    ' The identity increment is skipped without being stored, since ColDef holds
                    ' only Seed. IDENTITY(1,10) therefore keeps just the seed 1, while SQL Server
                    ' steps by 10.
                    ExpectOp(",") : AcceptOp("-") : p += 1
                    ExpectOp(")")
                End If
            ElseIf Accept("NOT") Then
                Expect("NULL") : c.NotNull = True
            ElseIf Accept("NULL") Then
            ElseIf Accept("CONSTRAINT") Then
                NameAny()
            ElseIf Accept("PRIMARY") Then
                Expect("KEY") : c.PK = True
                Accept("CLUSTERED") : Accept("NONCLUSTERED")
                SkipStorage()
            ElseIf Accept("UNIQUE") Then
                c.Unique = True
                Accept("CLUSTERED") : Accept("NONCLUSTERED")
            ElseIf Accept("DEFAULT") Then
                c.DefaultE = ParseUnary()
            ElseIf Accept("COLLATE") Then
                ' A column's COLLATE name is read and dropped. SqliteDecl writes the same TSQL
                ' collation for every string column, whereas SQL Server compares with the
                ' collation named here.
                NameAny()
            ElseIf Accept("REFERENCES") Then
                DottedName()
                If Cur.IsOp("(") Then SkipParens()
            ElseIf Accept("CHECK") Then
                SkipParens()
            ElseIf Accept("ROWGUIDCOL") OrElse Accept("SPARSE") Then
            Else
                Exit Do
            End If
        Loop
        Return c
    End Function

    Private Function ParseDrop() As Stmt
        p += 1
        Dim s As New Stmt With {.K = SK.Drop, .Kind = NameAny().ToUpperInvariant()}
        If s.Kind = "PROC" Then s.Kind = "PROCEDURE"
        If Accept("IF") Then Expect("EXISTS") : s.IfExists = True
        s.Target = DottedName()
        If s.Kind = "INDEX" AndAlso Accept("ON") Then DottedName()
        While AcceptOp(",")
            DottedName()
        End While
        Return s
    End Function

    ' ---------------------------------------------------------------- SELECT

    Public Function ParseSelect() As SelectQ
        Dim q As SelectQ
        If AcceptOp("(") Then
            q = ParseSelect()
            ExpectOp(")")
        Else
            q = ParseSelectCore()
        End If
        While Cur.IsKw("UNION") OrElse Cur.IsKw("EXCEPT") OrElse Cur.IsKw("INTERSECT")
            Dim op = Cur.Text.ToUpperInvariant() : p += 1
            If Accept("ALL") Then op &= " ALL"
            Dim q2 As SelectQ
            If AcceptOp("(") Then
                q2 = ParseSelect() : ExpectOp(")")
            Else
                q2 = ParseSelectCore()
            End If
            q.Unions.Add(New KeyValuePair(Of String, SelectQ)(op, q2))
            If q2.OrderBy.Count > 0 Then q.OrderBy = q2.OrderBy : q2.OrderBy = New List(Of OrderItem)
        End While
        Return q
    End Function

    Private Function ParseSelectCore() As SelectQ
        Expect("SELECT")
        Dim q As New SelectQ
        If Accept("DISTINCT") Then q.Distinct = True Else Accept("ALL")
        If Accept("TOP") Then
            If AcceptOp("(") Then
                q.Top = ParseExpr() : ExpectOp(")")
            Else
                q.Top = ParsePrimary()
            End If
            If Accept("PERCENT") Then Throw New SqlError(50000, "TOP ... PERCENT is not supported by this server.", Cur.Line)
            ' WITH TIES is accepted but SelectQ has no field for it, so it is lost. SQL Server
            ' also returns the rows that tie with the last one under ORDER BY.
            Accept("WITH") : Accept("TIES")
        End If
        Do
            q.Items.Add(ParseSelItem())
        Loop While AcceptOp(",")
        If Accept("INTO") Then Throw New SqlError(50000, "SELECT ... INTO is not supported by this server.", Cur.Line)
        If Accept("FROM") Then q.From = ParseFromList()
        If Accept("WHERE") Then q.Where = ParseExpr()
        If Cur.IsKw("GROUP") AndAlso Peek(1).IsKw("BY") Then
            p += 2
            Do : q.GroupBy.Add(ParseExpr()) : Loop While AcceptOp(",")
        End If
        If Accept("HAVING") Then q.Having = ParseExpr()
        If Cur.IsKw("ORDER") AndAlso Peek(1).IsKw("BY") Then
            p += 2
            q.OrderBy = ParseOrderList()
        End If
        If Cur.IsKw("OPTION") AndAlso Peek(1).IsOp("(") Then p += 1 : SkipParens()
        Return q
    End Function

    Private Function ParseOrderList() As List(Of OrderItem)
        Dim list As New List(Of OrderItem)
        Do
            Dim o As New OrderItem With {.E = ParseExpr()}
            If Accept("DESC") Then
                o.Desc = True
            Else
                Accept("ASC")
            End If
            list.Add(o)
        Loop While AcceptOp(",")
        Return list
    End Function

    Private Function ParseSelItem() As SelItem
        Dim it As New SelItem
        If Cur.IsOp("*") Then
            p += 1
            it.E = New Expr With {.K = EK.Star, .Parts = {}}
            Return it
        End If
        ' alias.*
        If (Cur.Kind = TK.Ident OrElse Cur.Kind = TK.QIdent) AndAlso Peek(1).IsOp(".") Then
            Dim k = 1
            While Peek(k).IsOp(".") AndAlso (Peek(k + 1).Kind = TK.Ident OrElse Peek(k + 1).Kind = TK.QIdent)
                k += 2
            End While
            If Peek(k).IsOp(".") AndAlso Peek(k + 1).IsOp("*") Then
                Dim parts As New List(Of String)
                For j = 0 To k - 1 Step 2
                    parts.Add(Peek(j).Text)
                Next
                p += k + 2
                it.E = New Expr With {.K = EK.Star, .Parts = parts.ToArray()}
                Return it
            End If
        End If
        ' @v = expr
        If Cur.Kind = TK.Var AndAlso Peek(1).Kind = TK.Op AndAlso (Peek(1).Text = "=" OrElse Peek(1).Text = "+=" OrElse Peek(1).Text = "-=") Then
            it.AssignVar = Cur.Text
            it.AssignOp = Peek(1).Text
            p += 2
            it.E = ParseExpr()
            Return it
        End If
        ' 'alias' = expr, alias = expr
        If (Cur.Kind = TK.Str OrElse Cur.Kind = TK.QIdent OrElse (Cur.Kind = TK.Ident AndAlso Not Reserved.Contains(Cur.Text))) AndAlso Peek(1).IsOp("=") Then
            it.AliasName = Cur.Text
            p += 2
            it.E = ParseExpr()
            Return it
        End If
        it.E = ParseExpr()
        If Accept("AS") Then
            If Cur.Kind = TK.Str OrElse Cur.Kind = TK.Ident OrElse Cur.Kind = TK.QIdent Then
                it.AliasName = Cur.Text : p += 1
            Else
                Throw Fail()
            End If
        ElseIf Cur.Kind = TK.Str OrElse IsName(Cur) Then
            it.AliasName = Cur.Text : p += 1
        End If
        Return it
    End Function

    Private Function ParseFromList() As List(Of Src)
        Dim list As New List(Of Src)
        Do
            list.Add(ParseJoined())
        Loop While AcceptOp(",")
        Return list
    End Function

    Private Function ParseJoined() As Src
        Dim left = ParseSrcPrimary()
        Do
            Dim jt As String = Nothing
            If Cur.IsKw("JOIN") Then
                jt = "INNER" : p += 1
            ElseIf Cur.IsKw("INNER") AndAlso Peek(1).IsKw("JOIN") Then
                jt = "INNER" : p += 2
            ElseIf (Cur.IsKw("LEFT") OrElse Cur.IsKw("RIGHT") OrElse Cur.IsKw("FULL")) AndAlso (Peek(1).IsKw("JOIN") OrElse Peek(1).IsKw("OUTER")) Then
                jt = Cur.Text.ToUpperInvariant()
                p += 1 : Accept("OUTER") : Expect("JOIN")
            ElseIf Cur.IsKw("CROSS") AndAlso Peek(1).IsKw("JOIN") Then
                jt = "CROSS" : p += 2
            Else
                Exit Do
            End If
            Dim j As New Src With {.Left = left, .JoinType = jt, .Right = ParseSrcPrimary()}
            If jt <> "CROSS" Then Expect("ON") : j.OnE = ParseExpr()
            left = j
        Loop
        Return left
    End Function

    Private Function ParseSrcPrimary() As Src
        Dim s As New Src
        If Cur.IsOp("(") Then
            If Peek(1).IsKw("SELECT") OrElse Peek(1).IsOp("(") Then
                p += 1
                s.Query = ParseSelect()
                ExpectOp(")")
            Else
                p += 1
                s = ParseJoined()
                ExpectOp(")")
                Return s
            End If
        Else
            s.Parts = DottedName()
        End If
        If Accept("AS") Then
            s.AliasName = NameAny()
        ElseIf IsName(Cur) Then
            s.AliasName = Cur.Text : p += 1
        End If
        If Cur.IsKw("WITH") AndAlso Peek(1).IsOp("(") Then p += 1 : SkipParens()
        Return s
    End Function

    ' ---------------------------------------------------------------- expressions

    Public Function ParseExpr() As Expr
        Dim e = ParseAnd()
        While Accept("OR")
            e = New Expr With {.K = EK.Bin, .Op = "OR", .A = e, .B = ParseAnd()}
        End While
        Return e
    End Function

    Private Function ParseAnd() As Expr
        Dim e = ParseNot()
        While Accept("AND")
            e = New Expr With {.K = EK.Bin, .Op = "AND", .A = e, .B = ParseNot()}
        End While
        Return e
    End Function

    Private Function ParseNot() As Expr
        If Accept("NOT") Then Return New Expr With {.K = EK.Un, .Op = "NOT", .A = ParseNot()}
        Return ParsePredicate()
    End Function

    Private Function ParsePredicate() As Expr
        If Cur.IsKw("EXISTS") Then
            p += 1 : ExpectOp("(")
            Dim q = ParseSelect()
            ExpectOp(")")
            Return New Expr With {.K = EK.Exists, .Query = q}
        End If
        Dim e = ParseAdd()
        Do
            Dim t = Cur
            If t.Kind = TK.Op AndAlso (t.Text = "=" OrElse t.Text = "<>" OrElse t.Text = "!=" OrElse t.Text = "<" OrElse t.Text = ">" OrElse t.Text = "<=" OrElse t.Text = ">=" OrElse t.Text = "!<" OrElse t.Text = "!>") Then
                p += 1
                e = New Expr With {.K = EK.Bin, .Op = t.Text, .A = e, .B = ParseAdd()}
                Continue Do
            End If
            Dim neg = False
            If t.IsKw("NOT") AndAlso (Peek(1).IsKw("LIKE") OrElse Peek(1).IsKw("BETWEEN") OrElse Peek(1).IsKw("IN")) Then
                neg = True : p += 1
            End If
            If Accept("LIKE") Then
                e = New Expr With {.K = EK.LikeE, .A = e, .B = ParseAdd(), .Negate = neg}
                If Accept("ESCAPE") Then e.C = ParseAdd()
            ElseIf Accept("BETWEEN") Then
                Dim lo = ParseAdd()
                Expect("AND")
                e = New Expr With {.K = EK.Betw, .A = e, .B = lo, .C = ParseAdd(), .Negate = neg}
            ElseIf Accept("IN") Then
                ExpectOp("(")
                Dim ie As New Expr With {.K = EK.InE, .A = e, .Negate = neg}
                If Cur.IsKw("SELECT") Then
                    ie.Query = ParseSelect()
                Else
                    Do : ie.Args.Add(ParseExpr()) : Loop While AcceptOp(",")
                End If
                ExpectOp(")")
                e = ie
            ElseIf t.IsKw("IS") Then
                p += 1
                Dim n = Accept("NOT")
                Expect("NULL")
                e = New Expr With {.K = EK.IsNul, .A = e, .Negate = n}
            Else
                Exit Do
            End If
        Loop
        Return e
    End Function

    Private Function ParseAdd() As Expr
        Dim e = ParseMul()
        While Cur.Kind = TK.Op AndAlso (Cur.Text = "+" OrElse Cur.Text = "-" OrElse Cur.Text = "&" OrElse Cur.Text = "|" OrElse Cur.Text = "^")
            Dim op = Cur.Text : p += 1
            e = New Expr With {.K = EK.Bin, .Op = op, .A = e, .B = ParseMul()}
        End While
        Return e
    End Function

    Private Function ParseMul() As Expr
        Dim e = ParseUnary()
        While Cur.Kind = TK.Op AndAlso (Cur.Text = "*" OrElse Cur.Text = "/" OrElse Cur.Text = "%")
            Dim op = Cur.Text : p += 1
            e = New Expr With {.K = EK.Bin, .Op = op, .A = e, .B = ParseUnary()}
        End While
        Return e
    End Function

    Private Function ParseUnary() As Expr
        If Cur.IsOp("-") OrElse Cur.IsOp("+") OrElse Cur.IsOp("~") Then
            Dim op = Cur.Text : p += 1
            Dim a = ParseUnary()
            If op = "-" AndAlso a.K = EK.Lit AndAlso a.Value IsNot Nothing AndAlso Not TypeOf a.Value Is String Then
                If TypeOf a.Value Is Long Then a.Value = -CLng(a.Value) Else If TypeOf a.Value Is Decimal Then a.Value = -CDec(a.Value) Else a.Value = -CDbl(a.Value)
                Return a
            End If
            If op = "+" Then Return a
            Return New Expr With {.K = EK.Un, .Op = op, .A = a}
        End If
        Return ParsePrimary()
    End Function

    Private Function ParsePrimary() As Expr
        Dim t = Cur
        Select Case t.Kind
            Case TK.Num
                p += 1
                If t.Text.Contains("e") OrElse t.Text.Contains("E") Then Return New Expr With {.K = EK.Lit, .Value = Double.Parse(t.Text, CultureInfo.InvariantCulture)}
                If t.Text.Contains(".") Then Return New Expr With {.K = EK.Lit, .Value = Decimal.Parse(t.Text, CultureInfo.InvariantCulture)}
                Dim l As Long
                ' Integer literals up to the Long range stay Long, so 3000000000 is a Long here.
                ' SQL Server types a literal above the int range as numeric.
                If Long.TryParse(t.Text, l) Then Return New Expr With {.K = EK.Lit, .Value = l}
                Return New Expr With {.K = EK.Lit, .Value = Decimal.Parse(t.Text, CultureInfo.InvariantCulture)}
            Case TK.Str
                p += 1
                Return New Expr With {.K = EK.Lit, .Value = t.Text}
            Case TK.Var
                p += 1
                Return New Expr With {.K = EK.Var, .Name = t.Text}
            Case TK.Op
                If t.Text = "(" Then
                    p += 1
                    If Cur.IsKw("SELECT") Then
                        Dim q = ParseSelect()
                        ExpectOp(")")
                        Return New Expr With {.K = EK.SubQ, .Query = q}
                    End If
                    Dim e = ParseExpr()
                    ExpectOp(")")
                    Return New Expr With {.K = EK.Paren, .A = e}
                End If
                Throw Fail()
            Case TK.Ident, TK.QIdent
                If t.Kind = TK.Ident Then
                    If t.IsKw("NULL") Then p += 1 : Return New Expr With {.K = EK.Lit, .Value = Nothing}
                    If t.IsKw("CASE") Then Return ParseCase()
                    If (t.IsKw("CAST") OrElse t.IsKw("TRY_CAST")) AndAlso Peek(1).IsOp("(") Then
                        p += 2
                        Dim a = ParseExpr()
                        Expect("AS")
                        Dim ty = ParseType()
                        ExpectOp(")")
                        Return New Expr With {.K = EK.CastE, .A = a, .TypeRef = ty}
                    End If
                    If (t.IsKw("CONVERT") OrElse t.IsKw("TRY_CONVERT")) AndAlso Peek(1).IsOp("(") Then
                        p += 2
                        Dim ty = ParseType()
                        ExpectOp(",")
                        Dim e As New Expr With {.K = EK.ConvE, .TypeRef = ty, .A = ParseExpr()}
                        If AcceptOp(",") Then e.B = ParseExpr()
                        ExpectOp(")")
                        Return e
                    End If
                    If Reserved.Contains(t.Text) AndAlso Not (Peek(1).IsOp("(") AndAlso (t.IsKw("LEFT") OrElse t.IsKw("RIGHT"))) Then Throw Fail()
                End If
                Dim parts = DottedName()
                If Cur.IsOp("(") AndAlso t.Kind = TK.Ident Then
                    p += 1
                    Dim f As New Expr With {.K = EK.Func, .Name = parts(parts.Length - 1).ToUpperInvariant()}
                    If Cur.IsOp("*") Then
                        p += 1 : f.StarArg = True
                    ElseIf Not Cur.IsOp(")") Then
                        If Accept("DISTINCT") Then f.Distinct = True Else Accept("ALL")
                        Do : f.Args.Add(ParseExpr()) : Loop While AcceptOp(",")
                    End If
                    ExpectOp(")")
                    If Cur.IsKw("OVER") Then
                        p += 1 : ExpectOp("(")
                        f.Over = True
                        If Cur.IsKw("PARTITION") Then
                            p += 1 : Expect("BY")
                            Do : f.PartitionBy.Add(ParseExpr()) : Loop While AcceptOp(",")
                        End If
                        If Cur.IsKw("ORDER") Then
                            p += 1 : Expect("BY")
                            f.OrderBy = ParseOrderList()
                        End If
                        ' Only PARTITION BY and ORDER BY may appear inside OVER here. A ROWS or
                        ' RANGE frame stops at this ExpectOp with error 102, while SQL Server
                        ' accepts it.
                        ExpectOp(")")
                    End If
                    Return f
                End If
                Return New Expr With {.K = EK.Col, .Parts = parts}
        End Select
        Throw Fail()
    End Function

    Private Function ParseCase() As Expr
        p += 1
        Dim e As New Expr With {.K = EK.CaseE}
        If Not Cur.IsKw("WHEN") Then e.A = ParseExpr()
        While Accept("WHEN")
            e.Whens.Add(ParseExpr())
            Expect("THEN")
            e.Whens.Add(ParseExpr())
        End While
        If Accept("ELSE") Then e.B = ParseExpr()
        Expect("END")
        Return e
    End Function

    ''' <summary>Reads the parameter list of sp_executesql: "@a varchar(10), @b int".</summary>
    Public Function ParseParamDecls() As List(Of ProcParam)
        Dim list As New List(Of ProcParam)
        While Cur.Kind = TK.Var
            Dim v As New ProcParam With {.Name = Cur.Text}
            p += 1
            Accept("AS")
            v.Type = ParseType()
            If Accept("OUTPUT") OrElse Accept("OUT") Then v.Output = True
            list.Add(v)
            If Not AcceptOp(",") Then Exit While
        End While
        Return list
    End Function
End Class
