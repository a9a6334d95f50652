' Stands in for SQL Server's network side: the part of TDS 7.4 (MS-TDS) that the program's
' System.Data.SqlClient uses: PRELOGIN (no encryption), LOGIN7 (any SQL login), SQL batches, RPC
' (sp_executesql with typed parameters, procedures by name), attention (cancel), the reset flag of
' pooled connections; answers with COLMETADATA/ROW, DONE/DONEINPROC/DONEPROC, RETURNSTATUS and ERROR.
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Threading

''' <summary>Builds the token stream of one response (MS-TDS 2.2.7).</summary>
Public Class TokenWriter
    Implements IResultSink
    Public ReadOnly Buf As New MemoryStream
    Private lastDoneStatus As Long = -1
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub B(v As Integer)
        Buf.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub

    Public Sub I32(v As Integer)
        Buf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub

    Public Sub I64(v As Long)
        Buf.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub

    Public Sub Bytes(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub

    Public Sub BVarChar(s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarChar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose body starts with its USHORT length.</summary>
    Private Sub WithLength(token As Integer, body As Action(Of TokenWriter))
        Dim inner As New TokenWriter
        body(inner)
        B(token)
        U16(CInt(inner.Buf.Length))
        inner.Buf.WriteTo(Buf)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        WithLength(&HE3, Sub(w)
                             w.B(type) : w.BVarChar(newValue) : w.BVarChar(oldValue)
                         End Sub)
    End Sub

    Public Sub EnvCollation()
        WithLength(&HE3, Sub(w)
                             w.B(7) : w.B(5) : w.Bytes(Collation) : w.B(0)
                         End Sub)
    End Sub

    Public Sub LoginAck()
        WithLength(&HAD, Sub(w)
                             w.B(1)
                             w.B(&H74) : w.B(0) : w.B(0) : w.B(4)
                             w.BVarChar("Microsoft SQL Server")
                             w.B(16) : w.B(0) : w.B(0) : w.B(0)
                         End Sub)
    End Sub

    Public Sub ErrorToken(number As Integer, message As String, line As Integer, proc As String, Optional cls As Integer = 16)
        WithLength(&HAA, Sub(w)
                             w.I32(number) : w.B(1) : w.B(cls)
                             w.UsVarChar(message)
                             w.BVarChar("CALVATO")
                             w.BVarChar(If(proc, ""))
                             w.I32(line)
                         End Sub)
    End Sub

    Private Sub DoneToken(token As Integer, status As Integer, count As Long, Optional curCmd As Integer = &HC3)
        B(token)
        lastDoneStatus = Buf.Position
        U16(status Or 1)
        U16(curCmd)
        I64(count)
    End Sub

    ''' <summary>Ends the response: the last DONE token loses its MORE bit (or a final DONE is added).</summary>
    Public Sub Finish()
        If lastDoneStatus < 0 Then
            B(&HFD) : U16(0) : U16(0) : I64(0)
            Return
        End If
        Dim keep = Buf.Position
        Buf.Position = lastDoneStatus
        Dim lo = Buf.ReadByte()
        Buf.Position = lastDoneStatus
        Buf.WriteByte(CByte(lo And &HFE))
        Buf.Position = keep
    End Sub

    Public Sub DoneError()
        DoneToken(&HFD, 2, 0)
    End Sub

    Public Sub Done(inProc As Boolean, count As Long, hasCount As Boolean) Implements IResultSink.Done
        DoneToken(If(inProc, &HFF, &HFD), If(hasCount, &H10, 0), count)
    End Sub

    Public Sub ReturnStatus(value As Integer) Implements IResultSink.ReturnStatus
        B(&H79) : I32(value)
    End Sub

    Public Sub DoneProc(count As Long, hasCount As Boolean) Implements IResultSink.DoneProc
        DoneToken(&HFE, If(hasCount, &H10, 0), count)
    End Sub

    ' ---------------------------------------------------------------- result sets

    Private Shared Function Infer(rs As ResultSet, i As Integer) As TType
        Dim anyLong = False, anyDouble = False, anyText = False, allDates = True, anyDate = False
        For Each r In rs.Rows
            Dim v = r(i)
            If v Is DBNull.Value OrElse v Is Nothing Then Continue For
            If TypeOf v Is Long Then
                anyLong = True
            ElseIf TypeOf v Is Double Then
                anyDouble = True
            Else
                anyText = True
                Dim s = TryCast(v, String)
                If s IsNot Nothing AndAlso IsCanonDate(s) Then
                    anyDate = True
                ElseIf s Is Nothing OrElse s <> "" Then
                    allDates = False
                End If
            End If
        Next
        If anyText Then
            If allDates AndAlso anyDate AndAlso Not anyLong AndAlso Not anyDouble Then Return TType.Make(TypeKind.DateT)
            Return TType.Make(TypeKind.Str, 4000)
        End If
        If anyDouble Then Return TType.Make(TypeKind.Float)
        If anyLong Then Return TType.Make(TypeKind.Int)
        Return TType.Make(TypeKind.Str, 4000)
    End Function

    ''' <summary>Converts a column's values to its type; Nothing when a value does not fit it.</summary>
    Private Shared Function Coerce(rs As ResultSet, i As Integer, t As TType, ByRef kind As TypeKind) As Object()
        Dim vals(rs.Rows.Count - 1) As Object
        kind = t.Kind
        If kind = TypeKind.Unknown OrElse kind = TypeKind.Bin Then kind = TypeKind.Str
        Try
            For k = 0 To rs.Rows.Count - 1
                Dim v = rs.Rows(k)(i)
                If v Is DBNull.Value OrElse v Is Nothing Then vals(k) = Nothing : Continue For
                Select Case kind
                    Case TypeKind.Str : vals(k) = ToText(v)
                    Case TypeKind.Int, TypeKind.BigInt
                        If TypeOf v Is Double AndAlso CDbl(v) <> Math.Floor(CDbl(v)) Then Return Nothing
                        Dim l = CLng(ToLong(v))
                        If l > Integer.MaxValue OrElse l < Integer.MinValue Then kind = TypeKind.BigInt
                        vals(k) = l
                    Case TypeKind.Float : vals(k) = CDbl(ToDouble(v))
                    Case TypeKind.Dec : vals(k) = Math.Round(CDec(CDbl(ToDouble(v))), Math.Min(t.Scale, 28), MidpointRounding.AwayFromZero)
                    Case TypeKind.DateT
                        If TypeOf v Is String AndAlso CStr(v) <> "" AndAlso Not IsCanonDate(CStr(v)) Then
                            Dim dt As DateTime
                            If Not TryParseDate(CStr(v), dt) Then Return Nothing
                        End If
                        If Not TypeOf v Is String Then Return Nothing
                        vals(k) = ToDateTime(v)
                    Case TypeKind.Bit : vals(k) = CLng(ToBit(v)) <> 0
                End Select
            Next
        Catch ex As Exception When TypeOf ex Is SqlError OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is FormatException
            Return Nothing
        End Try
        Return vals
    End Function

    Public Sub Result(rs As ResultSet, inProc As Boolean) Implements IResultSink.Result
        Dim n = rs.Cols.Count
        Dim kinds(n - 1) As TypeKind
        Dim scales(n - 1) As Integer
        Dim cols = New Object(n - 1)() {}
        Dim isMax(n - 1) As Boolean
        For i = 0 To n - 1
            Dim t = rs.Cols(i).Type
            If t Is Nothing OrElse t.Kind = TypeKind.Unknown Then t = Infer(rs, i)
            Dim k As TypeKind
            Dim vals = Coerce(rs, i, t, k)
            If vals Is Nothing Then
                t = TType.Make(TypeKind.Str, 4000)
                vals = Coerce(rs, i, t, k)
            End If
            kinds(i) = k
            scales(i) = Math.Min(t.Scale, 28)
            cols(i) = vals
            If k = TypeKind.Str Then isMax(i) = (t.Len < 0 OrElse t.Len > 4000) AndAlso vals.Any(Function(v) v IsNot Nothing AndAlso CStr(v).Length > 4000)
        Next
        B(&H81) : U16(n)
        For i = 0 To n - 1
            ' Every column is flagged nullable with unknown updatability, and user type 0,
            ' whatever the column really is; SQL Server reports each column's actual nullability
            ' and updatability.
            I32(0) : U16(&H9)
            Select Case kinds(i)
                Case TypeKind.Str
                    ' Every text column goes out as nvarchar(4000) or nvarchar(max) with the one
                    ' fixed collation. SQL Server reports varchar or nvarchar, the declared length
                    ' and the column's own collation.
                    B(&HE7) : U16(If(isMax(i), &HFFFF, 8000)) : Bytes(Collation)
                Case TypeKind.Int : B(&H26) : B(4)
                Case TypeKind.BigInt : B(&H26) : B(8)
                Case TypeKind.Float : B(&H6D) : B(8)
                ' Decimal columns always claim precision 38, with only the scale taken from the
                ' type; SQL Server reports the declared precision.
                Case TypeKind.Dec : B(&H6A) : B(17) : B(38) : B(scales(i))
                ' Every date-like column is sent as an 8-byte datetime, so date, time and
                ' datetime2 values reach the client as datetime rounded to 1/300 second. SQL
                ' Server sends each of those types in its own format.
                Case TypeKind.DateT : B(&H6F) : B(8)
                Case TypeKind.Bit : B(&H68) : B(1)
            End Select
            BVarChar(If(rs.Cols(i).Name, ""))
        Next
        For r = 0 To rs.Rows.Count - 1
            B(&HD1)
            For i = 0 To n - 1
                WriteValue(cols(i)(r), kinds(i), scales(i), isMax(i))
            Next
        Next
        DoneToken(If(inProc, &HFF, &HFD), &H10, rs.Rows.Count, &HC1)
    End Sub

    Private Sub WriteValue(v As Object, kind As TypeKind, scale As Integer, isMax As Boolean)
        Select Case kind
            Case TypeKind.Str
                If isMax Then
                    If v Is Nothing Then I64(-1) : Return
                    Dim data = Encoding.Unicode.GetBytes(CStr(v))
                    I64(data.Length)
                    If data.Length > 0 Then I32(data.Length) : Bytes(data)
                    I32(0)
                Else
                    If v Is Nothing Then U16(&HFFFF) : Return
                    Dim data = Encoding.Unicode.GetBytes(CStr(v))
                    U16(data.Length) : Bytes(data)
                End If
            Case TypeKind.Int
                If v Is Nothing Then B(0) Else B(4) : I32(CInt(CLng(v)))
            Case TypeKind.BigInt
                If v Is Nothing Then B(0) Else B(8) : I64(CLng(v))
            Case TypeKind.Float
                If v Is Nothing Then B(0) Else B(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
            Case TypeKind.Bit
                If v Is Nothing Then B(0) Else B(1) : B(If(CBool(v), 1, 0))
            Case TypeKind.DateT
                If v Is Nothing Then B(0) : Return
                Dim d = CDate(v)
                Dim days = CInt((d.Date - BaseDate).TotalDays)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                B(8) : I32(days) : I32(CInt(ticks))
            Case TypeKind.Dec
                If v Is Nothing Then B(0) : Return
                Dim d = CDec(v)
                Dim m = New BigInteger(Math.Abs(d) * CDec(Math.Pow(10, scale)))
                Dim mb = m.ToByteArray()
                Dim buf(15) As Byte
                Array.Copy(mb, buf, Math.Min(16, mb.Length))
                B(17) : B(If(d < 0, 0, 1)) : Bytes(buf)
        End Select
    End Sub
End Class

''' <summary>One client connection: reads TDS messages, runs requests on a worker, answers attentions.</summary>
Public Class TdsSession
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly store As CatalogStore
    Private packetSize As Integer = 4096
    Private packetId As Integer = 1
    Private state As SessionState
    Private interp As Interpreter
    Private ReadOnly sendLock As New Object
    Private running As Boolean
    Private worker As Thread

    Shared Sub New()
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
    End Sub

    Public Sub New(c As TcpClient, store As CatalogStore)
        client = c
        client.NoDelay = True
        stream = c.GetStream()
        Me.store = store
    End Sub

    Private Function ReadFull(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = stream.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Reads one message (all its packets). Nothing at end of stream.</summary>
    Private Function ReadMessage(ByRef type As Integer, ByRef firstStatus As Integer) As Byte()
        Dim ms As New MemoryStream
        Dim hdr(7) As Byte
        Dim first = True
        Do
            If Not ReadFull(hdr, 8) Then Return Nothing
            Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
            Dim body(len - 9) As Byte
            If len > 8 AndAlso Not ReadFull(body, len - 8) Then Return Nothing
            If first Then type = hdr(0) : firstStatus = hdr(1) : first = False
            ms.Write(body, 0, body.Length)
            If (hdr(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Send(payload As Byte(), Optional type As Integer = 4)
        SyncLock stream
            Dim max = packetSize - 8
            Dim pos = 0
            Do
                Dim n = Math.Min(max, payload.Length - pos)
                Dim last = pos + n >= payload.Length
                Dim pkt(n + 7) As Byte
                pkt(0) = CByte(type) : pkt(1) = CByte(If(last, 1, 0))
                pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And &HFF)
                ' The SPID in the packet header is always 51 for every connection; SQL Server
                ' gives each session its own SPID.
                pkt(4) = 0 : pkt(5) = 51
                pkt(6) = CByte(packetId And &HFF) : pkt(7) = 0
                packetId += 1
                Array.Copy(payload, pos, pkt, 8, n)
                stream.Write(pkt, 0, pkt.Length)
                pos += n
                If last Then Exit Do
            Loop
            stream.Flush()
        End SyncLock
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type = 0, status = 0
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12
                        SendPrelogin()
                    Case &H10
                        Login(msg)
                    Case 1, 3, &HE
                        If state Is Nothing Then Exit Do
                        If worker IsNot Nothing Then worker.Join()
                        ' A reset-connection flag (0x08 or 0x10) only turns NOCOUNT back off here.
                        ' SQL Server's connection reset also clears temporary objects, open
                        ' transactions and the other SET options of the pooled session.
                        If (status And &H18) <> 0 AndAlso state IsNot Nothing Then state.NoCount = False
                        Dim m = msg, t = type
                        SyncLock sendLock
                            running = True
                            state.CancelRequested = False
                        End SyncLock
                        worker = New Thread(Sub() Request(t, m)) With {.IsBackground = True}
                        worker.Start()
                    Case 6
                        SyncLock sendLock
                            If running Then
                                state.Interrupt()
                            Else
                                Dim w As New TokenWriter
                                w.B(&HFD) : w.U16(&H20) : w.U16(0) : w.I64(0)
                                Send(w.Buf.ToArray())
                            End If
                        End SyncLock
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If worker IsNot Nothing Then worker.Join()
            If state IsNot Nothing Then state.CloseAll()
            client.Close()
        End Try
    End Sub

    Private Sub SendPrelogin()
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS.
        Dim opts As New List(Of Tuple(Of Integer, Byte()))
        opts.Add(Tuple.Create(0, New Byte() {16, 0, 7, &HD0, 0, 0}))
        ' SQL Server normally negotiates TLS and at least encrypts the LOGIN7 packet. Answering 2
        ' makes the client send the whole login, password included, unencrypted.
        opts.Add(Tuple.Create(1, New Byte() {2}))
        opts.Add(Tuple.Create(2, New Byte() {0}))
        opts.Add(Tuple.Create(3, New Byte() {}))
        opts.Add(Tuple.Create(4, New Byte() {0}))
        Dim w As New TokenWriter
        Dim offset = opts.Count * 5 + 1
        For Each o In opts
            w.B(o.Item1) : w.B(offset >> 8) : w.B(offset) : w.B(o.Item2.Length >> 8) : w.B(o.Item2.Length)
            offset += o.Item2.Length
        Next
        w.B(&HFF)
        For Each o In opts
            w.Bytes(o.Item2)
        Next
        Send(w.Buf.ToArray())
    End Sub

    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(msg, at)
        Dim len = BitConverter.ToUInt16(msg, at + 2)
        If len = 0 Then Return ""
        Return Encoding.Unicode.GetString(msg, off, len * 2)
    End Function

    Private Sub Login(msg As Byte())
        ' Only the requested packet size (offset 8) and the database name (offset 68) are read
        ' from LOGIN7. User name and password are never checked, so any SQL login succeeds, where
        ' SQL Server would reject bad credentials with error 18456.
        Dim requested = BitConverter.ToInt32(msg, 8)
        Dim db = LoginString(msg, 68)
        If db = "" Then db = "master"
        Dim w As New TokenWriter
        Try
            store.Ensure(db)
            state = New SessionState(store)
            state.Current = state.Catalog(db)
            interp = New Interpreter(state, Nothing)
        Catch ex As Exception
            w.ErrorToken(4060, "Cannot open database """ & db & """ requested by the login. " & ex.Message, 1, "", 11)
            w.DoneError()
            w.Finish()
            Send(w.Buf.ToArray())
            Return
        End Try
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        w.EnvChange(1, db, "master")
        w.EnvCollation()
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, packetSize.ToString(), "4096")
        w.B(&HFD) : w.U16(0) : w.U16(0) : w.I64(0)
        Send(w.Buf.ToArray())
    End Sub

    Private Sub Request(type As Integer, msg As Byte())
        Dim w As New TokenWriter
        interp.Sink = w
        Try
            Dim pos = If(msg.Length >= 4, BitConverter.ToInt32(msg, 0), 0)
            If pos < 4 OrElse pos > msg.Length Then pos = 0
            If type = 1 Then
                interp.RunBatch(Encoding.Unicode.GetString(msg, pos, msg.Length - pos), Nothing)
            ElseIf type = 3 Then
                Rpc(msg, pos, w)
            End If
        Catch ex As CancelledException
        Catch ex As SqlError
            w.ErrorToken(ex.Number, ex.Message, ex.Line, ex.Proc)
            w.DoneError()
        Catch ex As Exception
            If Not state.CancelRequested Then
                Console.Error.WriteLine(ex.ToString())
                w.ErrorToken(50000, ex.Message, 1, "")
                w.DoneError()
            End If
        End Try
        SyncLock sendLock
            Try
                If state.CancelRequested Then
                    w = New TokenWriter
                    w.B(&HFD) : w.U16(&H20) : w.U16(0) : w.I64(0)
                Else
                    w.Finish()
                End If
                Send(w.Buf.ToArray())
            Catch ex As Exception
            End Try
            running = False
            state.CancelRequested = False
        End SyncLock
    End Sub

    ' ---------------------------------------------------------------- RPC

    Private Shared ReadOnly ProcIds As New Dictionary(Of Integer, String) From {{10, "sp_executesql"}, {11, "sp_prepare"}, {12, "sp_execute"}, {13, "sp_prepexec"}, {15, "sp_unprepare"}}

    Private Sub Rpc(msg As Byte(), pos As Integer, w As TokenWriter)
        While pos < msg.Length
            Dim nameLen = BitConverter.ToUInt16(msg, pos) : pos += 2
            Dim name As String = Nothing
            If nameLen = &HFFFF Then
                Dim id = BitConverter.ToUInt16(msg, pos) : pos += 2
                ' Only ids 10 to 13 and 15 are mapped. The cursor procedures (ids 1 to 9) and id
                ' 14, which SQL Server accepts, end the request with error 50000 here.
                If Not ProcIds.TryGetValue(id, name) Then Throw New SqlError(50000, "RPC procedure id " & id & " is not supported by this server.")
            Else
                name = Encoding.Unicode.GetString(msg, pos, nameLen * 2) : pos += nameLen * 2
            End If
            ' The RPC option flags, such as WITH RECOMPILE or no-metadata, are skipped and have no
            ' effect, unlike in SQL Server.
            pos += 2 ' option flags
            Dim pars As New List(Of Tuple(Of String, TType, Object))
            While pos < msg.Length AndAlso msg(pos) <> &H80 AndAlso msg(pos) <> &HFF AndAlso msg(pos) <> &HFE
                Dim pl = msg(pos) : pos += 1
                Dim pname = Encoding.Unicode.GetString(msg, pos, pl * 2) : pos += pl * 2
                ' The parameter status flags are skipped. Output parameters are treated as plain
                ' inputs, and no RETURNVALUE tokens are sent back, whereas SQL Server returns
                ' their final values.
                pos += 1 ' status flags
                Dim t As TType = Nothing
                Dim v = ReadValue(msg, pos, t)
                pars.Add(Tuple.Create(pname, t, v))
            End While
            If pos < msg.Length Then pos += 1
            Dim rv = 0
            If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim sql = ToText(pars(0).Item3)
                Dim f As New Frame With {.InProc = True, .Cat = state.Current}
                If pars.Count > 1 Then
                    Dim decls = New Parser(If(ToText(pars(1).Item3), "")).ParseParamDecls()
                    For i = 2 To pars.Count - 1
                        Dim pn = pars(i).Item1
                        Dim d = decls.FirstOrDefault(Function(x) x.Name.Equals(pn, StringComparison.OrdinalIgnoreCase))
                        If d Is Nothing AndAlso i - 2 < decls.Count Then d = decls(i - 2)
                        If d Is Nothing Then Continue For
                        f.Vars(d.Name) = New VarSlot With {.Type = d.Type, .Value = CastTo(Interpreter.ToSqlite(pars(i).Item3), d.Type.Code())}
                    Next
                End If
                interp.RunBatch(sql, f)
                w.ReturnStatus(0)
                w.DoneProc(0, False)
            Else
                Dim args = pars.Select(Function(x) New KeyValuePair(Of String, Object)(If(x.Item1 = "", Nothing, x.Item1), x.Item3)).ToList()
                Dim parts = name.Split("."c).Select(Function(x) x.Trim("["c, "]"c)).ToArray()
                Dim cat = If(parts.Length >= 3 AndAlso parts(0) <> "", state.Catalog(parts(0)), state.Current)
                cat.CheckSchema()
                interp.CallProc(cat, parts.Last(), args, Nothing)
            End If
        End While
    End Sub

    Private Shared Function ReadPlp(msg As Byte(), ByRef pos As Integer) As Byte()
        Dim total = BitConverter.ToUInt64(msg, pos) : pos += 8
        If total = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = BitConverter.ToInt32(msg, pos) : pos += 4
            If n = 0 Then Exit Do
            ms.Write(msg, pos, n) : pos += n
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function DateFromDays(days As Integer) As DateTime
        Return New DateTime(1, 1, 1).AddDays(days)
    End Function

    Private Shared Function TimeTicks(msg As Byte(), pos As Integer, len As Integer, scale As Integer) As Long
        Dim v As Long = 0
        For i = len - 1 To 0 Step -1
            v = (v << 8) Or msg(pos + i)
        Next
        Return CLng(v * Math.Pow(10, 7 - scale))
    End Function

    ''' <summary>Reads one RPC parameter: TYPE_INFO and value (MS-TDS 2.2.5.4, 2.2.5.5).</summary>
    Private Shared Function ReadValue(msg As Byte(), ByRef pos As Integer, ByRef t As TType) As Object
        Dim type = msg(pos) : pos += 1
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUID
                pos += 1
                Dim len = msg(pos) : pos += 1
                Dim at = pos
                pos += len
                Select Case type
                    Case &H26
                        t = TType.Make(If(len = 8, TypeKind.BigInt, TypeKind.Int))
                        If len = 0 Then Return Nothing
                        Select Case len
                            Case 1 : Return CLng(msg(at))
                            Case 2 : Return CLng(BitConverter.ToInt16(msg, at))
                            Case 4 : Return CLng(BitConverter.ToInt32(msg, at))
                            Case Else : Return BitConverter.ToInt64(msg, at)
                        End Select
                    Case &H68
                        t = TType.Make(TypeKind.Bit)
                        If len = 0 Then Return Nothing
                        Return CLng(msg(at))
                    Case &H6D
                        t = TType.Make(TypeKind.Float)
                        If len = 0 Then Return Nothing
                        Return If(len = 4, CDbl(BitConverter.ToSingle(msg, at)), BitConverter.ToDouble(msg, at))
                    Case &H6E
                        t = TType.Make(TypeKind.Dec, 0, 19, 4)
                        If len = 0 Then Return Nothing
                        If len = 4 Then Return BitConverter.ToInt32(msg, at) / 10000.0
                        ' Money values are returned as Double rather than exact decimals, so large
                        ' amounts can lose their last digits; SQL Server keeps money exact.
                        Return ((CLng(BitConverter.ToInt32(msg, at)) << 32) Or BitConverter.ToUInt32(msg, at + 4)) / 10000.0
                    Case &H6F
                        t = TType.Make(TypeKind.DateT)
                        If len = 0 Then Return Nothing
                        If len = 4 Then Return Canon(BaseDate.AddDays(BitConverter.ToUInt16(msg, at)).AddMinutes(BitConverter.ToUInt16(msg, at + 2)))
                        Return Canon(BaseDate.AddDays(BitConverter.ToInt32(msg, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(msg, at + 4) / 0.3)))
                    Case Else
                        t = TType.Make(TypeKind.Str, 36)
                        If len = 0 Then Return Nothing
                        Dim g(15) As Byte
                        Array.Copy(msg, at, g, 0, 16)
                        Return New Guid(g).ToString().ToUpperInvariant()
                End Select
            Case &H6A, &H6C ' DECIMALN NUMERICN
                pos += 1
                Dim prec = msg(pos), scale = msg(pos + 1) : pos += 2
                t = TType.Make(TypeKind.Dec, 0, prec, scale)
                Dim len = msg(pos) : pos += 1
                If len = 0 Then Return Nothing
                Dim sign = msg(pos)
                Dim mag(len - 1) As Byte
                Array.Copy(msg, pos + 1, mag, 0, len - 1)
                pos += len
                Dim bi As New BigInteger(mag)
                Dim d = CDec(bi.ToString()) / CDec(Math.Pow(10, scale))
                ' Decimal and numeric parameters are turned into Double, so values with more than
                ' about 15 significant digits lose precision. SQL Server keeps them as exact
                ' decimals of the declared precision and scale.
                Return CDbl(If(sign = 0, -d, d))
            Case &H28 ' DATEN
                t = TType.Make(TypeKind.DateT)
                Dim len = msg(pos) : pos += 1
                If len = 0 Then Return Nothing
                Dim days = msg(pos) Or (CInt(msg(pos + 1)) << 8) Or (CInt(msg(pos + 2)) << 16)
                pos += 3
                Return Canon(DateFromDays(days))
            Case &H29, &H2A, &H2B ' TIMEN DATETIME2N DATETIMEOFFSETN
                Dim scale = msg(pos) : pos += 1
                t = TType.Make(TypeKind.DateT)
                Dim len = msg(pos) : pos += 1
                If len = 0 Then Return Nothing
                Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim ticks = TimeTicks(msg, pos, tlen, scale)
                Dim d As DateTime
                If type = &H29 Then
                    d = BaseDate.AddTicks(ticks)
                Else
                    Dim p2 = pos + tlen
                    Dim days = msg(p2) Or (CInt(msg(p2 + 1)) << 8) Or (CInt(msg(p2 + 2)) << 16)
                    d = DateFromDays(days).AddTicks(ticks)
                    ' For datetimeoffset the offset minutes are added to the UTC value and then
                    ' dropped. The parameter becomes a local time with no offset, whereas SQL
                    ' Server keeps the offset with the value.
                    If type = &H2B Then d = d.AddMinutes(BitConverter.ToInt16(msg, p2 + 3))
                End If
                pos += len
                Return Canon(d)
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' varchar char nvarchar nchar varbinary binary
                Dim maxLen = BitConverter.ToUInt16(msg, pos) : pos += 2
                Dim cp As Encoding = Encoding.Unicode
                Dim isText = type <> &HA5 AndAlso type <> &HAD
                If isText Then
                    If type = &HA7 OrElse type = &HAF Then cp = CodePage(msg, pos)
                    pos += 5
                End If
                t = If(isText, TType.Make(TypeKind.Str, If(maxLen = &HFFFF, -1, If(type = &HE7 OrElse type = &HEF, maxLen \ 2, CInt(maxLen)))), TType.Make(TypeKind.Bin))
                Dim data As Byte()
                If maxLen = &HFFFF Then
                    data = ReadPlp(msg, pos)
                Else
                    Dim len = BitConverter.ToUInt16(msg, pos) : pos += 2
                    If len = &HFFFF Then
                        data = Nothing
                    Else
                        data = New Byte(len - 1) {}
                        Array.Copy(msg, pos, data, 0, len) : pos += len
                    End If
                End If
                If data Is Nothing Then Return Nothing
                Return If(isText, CObj(cp.GetString(data)), data)
            Case &H23, &H63, &H22 ' text ntext image
                pos += 4
                Dim cp As Encoding = Encoding.Unicode
                If type <> &H22 Then
                    If type = &H23 Then cp = CodePage(msg, pos)
                    pos += 5
                End If
                t = TType.Make(TypeKind.Str, -1)
                Dim len = BitConverter.ToInt32(msg, pos) : pos += 4
                If len = -1 Then Return Nothing
                Dim s = cp.GetString(msg, pos, len)
                pos += len
                Return s
            Case &H30, &H34, &H38, &H7F, &H32, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A ' fixed-length types
                Dim at = pos
                Select Case type
                    Case &H30 : pos += 1 : t = TType.Make(TypeKind.Int) : Return CLng(msg(at))
                    Case &H34 : pos += 2 : t = TType.Make(TypeKind.Int) : Return CLng(BitConverter.ToInt16(msg, at))
                    Case &H38 : pos += 4 : t = TType.Make(TypeKind.Int) : Return CLng(BitConverter.ToInt32(msg, at))
                    Case &H7F : pos += 8 : t = TType.Make(TypeKind.BigInt) : Return BitConverter.ToInt64(msg, at)
                    Case &H32 : pos += 1 : t = TType.Make(TypeKind.Bit) : Return CLng(msg(at))
                    Case &H3B : pos += 4 : t = TType.Make(TypeKind.Float) : Return CDbl(BitConverter.ToSingle(msg, at))
                    Case &H3E : pos += 8 : t = TType.Make(TypeKind.Float) : Return BitConverter.ToDouble(msg, at)
                    Case &H3D : pos += 8 : t = TType.Make(TypeKind.DateT) : Return Canon(BaseDate.AddDays(BitConverter.ToInt32(msg, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(msg, at + 4) / 0.3)))
                    Case &H3A : pos += 4 : t = TType.Make(TypeKind.DateT) : Return Canon(BaseDate.AddDays(BitConverter.ToUInt16(msg, at)).AddMinutes(BitConverter.ToUInt16(msg, at + 2)))
                    Case &H3C : pos += 8 : t = TType.Make(TypeKind.Dec, 0, 19, 4) : Return ((CLng(BitConverter.ToInt32(msg, at)) << 32) Or BitConverter.ToUInt32(msg, at + 4)) / 10000.0
                    Case Else : pos += 4 : t = TType.Make(TypeKind.Dec, 0, 10, 4) : Return BitConverter.ToInt32(msg, at) / 10000.0
                End Select
        End Select
        Throw New SqlError(50000, "Parameter type 0x" & type.ToString("X2") & " is not supported by this server.")
    End Function

    ''' <summary>Varchar parameters come in the server's collation (code page 1252, see Collation).</summary>
    Private Shared Function CodePage(msg As Byte(), pos As Integer) As Encoding
        ' The collation bytes at pos are ignored, and every varchar, char and text parameter is
        ' decoded as code page 1252. SQL Server picks the code page from the parameter's own
        ' collation.
        Return Encoding.GetEncoding(1252)
    End Function
End Class
