' A stand-in for the ERP's Microsoft SQL Server: it speaks TDS 7.4 (MS-TDS) on 127.0.0.1 and runs the
' SQL it is sent on SQLite (Mono.Data.Sqlite), one file DIR/<catalog>.db per catalog, made from erp.sql
' (found beside this assembly) on first use. It knows just enough of the protocol for drabeZo's
' System.Data.SqlClient calls: PRELOGIN (no encryption), LOGIN7 (password not checked), SQL batches,
' RPC sp_executesql, transaction-manager requests and attention.
' Command line: mono TdsServer.exe [--port N] [--data DIR]  (defaults 1433 and /var/tmp/drabezo-erp).
Public Class Server
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, 0, &H34} ' SQL_Latin1_General_CP1_CI_AS
    Private ReadOnly listener As TcpListener
    Private ReadOnly dataDir As String
    Private ReadOnly sessions As New List(Of Session)
    Private ReadOnly createLock As New Object
    Private stopping As Boolean

    Public Shared Sub Main(args As String())
        Dim port = 1433, dir = "/var/tmp/drabezo-erp"
        For i = 0 To args.Length - 2
            If args(i) = "--port" Then port = CInt(args(i + 1))
            If args(i) = "--data" Then dir = args(i + 1)
        Next
        Dim s = Start(port, dir)
        Console.WriteLine("TdsServer listening on 127.0.0.1:" & s.Port & ", data folder " & s.dataDir)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub New(port As Integer, dir As String)
        dataDir = Path.GetFullPath(dir)
        Directory.CreateDirectory(dataDir)
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
    End Sub

    ''' <summary>Listens on 127.0.0.1:port (0 picks a free port, see Port) and serves each connection
    ''' on its own background thread; returns once listening.</summary>
    Public Shared Function Start(port As Integer, dataDir As String) As Server
        Dim s As New Server(port, dataDir)
        s.listener.Start()
        s._Port = CType(s.listener.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf s.AcceptLoop) With {.IsBackground = True}
        t.Start()
        Return s
    End Function

    ''' <summary>The port listened on (the one picked when started with port 0).</summary>
    Public ReadOnly Property Port As Integer

    ''' <summary>Stops listening and closes the open connections.</summary>
    Public Sub [Stop]()
        stopping = True
        listener.Stop()
        SyncLock sessions
            For Each s In sessions : s.Close() : Next
            sessions.Clear()
        End SyncLock
    End Sub

    ''' <summary>The SQLite file of a catalog, made from erp.sql if it does not exist yet.</summary>
    Public Function CatalogPath(catalog As String) As String
        For Each c In Path.GetInvalidFileNameChars() : catalog = catalog.Replace(c, "_"c) : Next
        Dim file = Path.Combine(dataDir, catalog & ".db")
        SyncLock createLock
            If Not IO.File.Exists(file) Then
                Dim tmp = file & ".new"
                IO.File.Delete(tmp)
                Using c As New SqliteConnection("Data Source=" & tmp), cmd = c.CreateCommand()
                    c.Open()
                    cmd.CommandText = IO.File.ReadAllText(SchemaFile())
                    cmd.ExecuteNonQuery()
                End Using
                IO.File.Move(tmp, file)
            End If
        End SyncLock
        Return file
    End Function

    Private Shared Function SchemaFile() As String
        Dim a = GetType(Server).Assembly
        For Each d In {Path.GetDirectoryName(a.Location), AppDomain.CurrentDomain.BaseDirectory,
                       Path.GetDirectoryName(New Uri(a.CodeBase).LocalPath)}
            If IO.File.Exists(Path.Combine(d, "erp.sql")) Then Return Path.Combine(d, "erp.sql")
        Next
        Throw New FileNotFoundException("erp.sql is not beside " & a.Location)
    End Function

    Private Sub AcceptLoop()
        Do
            Dim c As TcpClient
            Try
                c = listener.AcceptTcpClient()
            Catch ex As Exception
                If Not stopping Then Console.Error.WriteLine("TdsServer: " & ex.Message)
                Return
            End Try
            c.NoDelay = True
            Dim s As New Session(Me, c)
            SyncLock sessions
                If stopping Then c.Close() : Return
                sessions.Add(s)
            End SyncLock
            Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>One client connection: reads TDS messages and answers them, one at a time.</summary>
    Private Class Session
        Private ReadOnly srv As Server, tcp As TcpClient, net As NetworkStream
        Private db As SqliteConnection
        Private packetSize As Integer = 4096
        Private ReadOnly ms As New MemoryStream, w As New BinaryWriter(ms) ' the answer being built
        Private inTx As Boolean, txId As Long

        Sub New(s As Server, c As TcpClient)
            srv = s : tcp = c : net = c.GetStream()
        End Sub

        Sub Close()
            Try : tcp.Close() : Catch : End Try
        End Sub

        Sub Run()
            Try
                Do
                    Dim type, status As Integer
                    Dim msg = ReadMessage(type, status)
                    If msg Is Nothing Then Exit Do
                    ' A pooled connection coming back (reset bits 8, 16) is acknowledged as SQL Server does;
                    ' bit 8 (not 16, "keep the transaction") also ends any open transaction.
                    If (status And &H18) <> 0 Then Env(18, {}, {})
                    If (status And 8) <> 0 AndAlso inTx Then Rollback()
                    Dim r As New BinaryReader(New MemoryStream(msg))
                    Try
                        Select Case type
                            Case &H12 : PreLogin()
                            Case &H10 : Login(msg)
                            ' The batch text goes to SQLite unchanged, so T-SQL that SQLite lacks,
                            ' such as TOP or getdate(), fails here where SQL Server would run it.
                            Case 1 : SkipHeaders(r) : Execute(Uni(r, msg.Length - CInt(r.BaseStream.Position)), Nothing, False)
                            Case 3 : SkipHeaders(r) : Rpc(r)
                            Case 14 : SkipHeaders(r) : Tm(r)
                            ' Requests are read one at a time, so an attention arrives only after
                            ' the request it was meant to cancel has finished, and it is then
                            ' merely acknowledged, whereas SQL Server stops the running request.
                            Case 6 : Done(&HFD, &H20, 0, 0) ' attention acknowledged
                            Case Else : Throw New NotSupportedException("TDS packet type " & type & " is not supported")
                        End Select
                    Catch ex As Exception When type <> &H10 AndAlso type <> &H12
                        ' Every failure is sent as error 50000 with severity 16 and the
                        ' exception's text, whereas SQL Server reports each error under its own
                        ' number and state.
                        ErrorToken(50000, ex.Message, 16) : Done(&HFD, 2, 0, 0)
                    End Try
                    Send()
                Loop
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            Catch ex As Exception
                Console.Error.WriteLine("TdsServer: " & ex.ToString())
            Finally
                Close()
                If db IsNot Nothing Then db.Dispose()
                SyncLock srv.sessions : srv.sessions.Remove(Me) : End SyncLock
            End Try
        End Sub

        ' ---- packets ----
        Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
            Dim body As New MemoryStream, h(7) As Byte
            status = 0
            Do
                If Not Fill(h, 8) Then Return Nothing
                type = h(0) : status = status Or h(1)
                Dim b(CInt(h(2)) * 256 + h(3) - 9) As Byte
                If Not Fill(b, b.Length) Then Return Nothing
                body.Write(b, 0, b.Length)
            Loop While (h(1) And 1) = 0
            Return body.ToArray()
        End Function

        Function Fill(b As Byte(), n As Integer) As Boolean
            Dim got = 0
            While got < n
                Dim k = net.Read(b, got, n - got)
                If k <= 0 Then Return False
                got += k
            End While
            Return True
        End Function

        ''' <summary>Sends the built answer as tabular-result packets of the negotiated size.</summary>
        Sub Send()
            Dim data = ms.ToArray(), pos = 0, id = 1
            ms.SetLength(0)
            While pos < data.Length
                Dim n = Math.Min(packetSize - 8, data.Length - pos), p(n + 7) As Byte
                p(0) = 4 : p(1) = CByte(If(pos + n = data.Length, 1, 0)) : p(2) = CByte((n + 8) >> 8)
                p(3) = CByte((n + 8) And 255) : p(6) = CByte(id And 255)
                Array.Copy(data, pos, p, 8, n)
                net.Write(p, 0, p.Length)
                pos += n : id += 1
            End While
        End Sub

        Sub B(v As Integer)
            w.Write(CByte(v And 255))
        End Sub
        Sub U2(v As Integer)
            w.Write(CUShort(v And &HFFFF))
        End Sub
        Sub BStr(s As String)
            B(s.Length) : w.Write(Encoding.Unicode.GetBytes(s))
        End Sub
        Shared Function Uni(r As BinaryReader, bytes As Integer) As String
            Return Encoding.Unicode.GetString(r.ReadBytes(bytes))
        End Function
        Shared Sub SkipHeaders(r As BinaryReader) ' ALL_HEADERS: its total length, then the headers
            r.BaseStream.Position = r.ReadInt32()
        End Sub

        ' ---- tokens ----
        Function Done(tok As Integer, status As Integer, curCmd As Integer, count As Long) As Integer
            B(tok) : Dim pos = CInt(ms.Position)
            U2(status) : U2(curCmd) : w.Write(count)
            Return pos
        End Function

        Sub ErrorToken(number As Integer, msg As String, severity As Integer)
            If msg.Length > 2000 Then msg = msg.Substring(0, 2000)
            B(&HAA) : U2(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + 9 * 2 + 1 + 4)
            w.Write(number) : B(1) : B(severity)
            U2(msg.Length) : w.Write(Encoding.Unicode.GetBytes(msg)) : BStr("TdsServer") : B(0) : w.Write(1)
        End Sub

        Sub Env(type As Integer, nv As Byte(), ov As Byte(), Optional unit As Integer = 1)
            B(&HE3) : U2(3 + nv.Length + ov.Length) : B(type)
            B(nv.Length \ unit) : w.Write(nv) : B(ov.Length \ unit) : w.Write(ov)
        End Sub

        ' ---- login ----
        Sub PreLogin()
            ' VERSION, ENCRYPTION (2 = not supported, so LOGIN7 comes in the clear), INSTOPT, MARS
            Dim opts = {0, 6, 1, 1, 2, 1, 4, 1}, off = 21
            For i = 0 To 7 Step 2
                B(opts(i)) : B(off >> 8) : B(off) : B(0) : B(opts(i + 1)) : off += opts(i + 1)
            Next
            B(&HFF) : w.Write(New Byte() {12, 0, 7, &HD0, 0, 0, 2, 0, 0})
        End Sub

        Sub Login(m As Byte())
            Dim size = BitConverter.ToInt32(m, 8)
            Dim catalog = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), BitConverter.ToUInt16(m, 70) * 2)
            If catalog = "" Then catalog = "master"
            Try
                db = New SqliteConnection("Data Source=" & srv.CatalogPath(catalog))
                db.Open()
                Sql("PRAGMA busy_timeout=10000")
            Catch ex As Exception
                ErrorToken(4060, "Cannot open database """ & catalog & """: " & ex.Message, 11)
                Done(&HFD, 2, 0, 0) : Return
            End Try
            If size < 512 OrElse size > 32767 Then size = 4096
            Dim u = Encoding.Unicode
            Env(1, u.GetBytes(catalog), u.GetBytes("master"), 2)
            Env(7, Collation, {})
            Env(4, u.GetBytes(size.ToString()), u.GetBytes("4096"), 2)
            Dim name = "Microsoft SQL Server" ' LOGINACK: T-SQL, TDS 7.4, version 12.0.2000
            B(&HAD) : U2(1 + 4 + 1 + name.Length * 2 + 4) : B(1) : w.Write(New Byte() {&H74, 0, 0, 4})
            BStr(name) : w.Write(New Byte() {12, 0, 7, &HD0})
            Done(&HFD, 0, 0, 0)
            Send() : packetSize = size ' the login answer itself still goes in 4096-byte packets
        End Sub

        ' ---- transactions ----
        Sub Sql(text As String)
            Using c = db.CreateCommand()
                c.CommandText = text : c.ExecuteNonQuery()
            End Using
        End Sub

        Sub Rollback()
            inTx = False
            Try : Sql("ROLLBACK") : Catch : End Try ' SQLite may have ended it already after an error
        End Sub

        Sub Begin()
            ' BEGIN IMMEDIATE takes SQLite's write lock on the whole catalog file at once, so
            ' another session's write waits up to the 10-second busy_timeout set at login and then
            ' fails, whereas SQL Server locks only what the transaction touches.
            Sql("BEGIN IMMEDIATE") : inTx = True : txId += 1
            Env(8, BitConverter.GetBytes(txId), {})
        End Sub

        Sub Tm(r As BinaryReader)
            Dim req = r.ReadUInt16()
            Select Case req
                Case 5 : Begin() ' TM_BEGIN_XACT (isolation level and name ignored)
                Case 7, 8 ' TM_COMMIT_XACT, TM_ROLLBACK_XACT: name, flags (1 = begin a new one)
                    Dim name = Uni(r, r.ReadByte() * 2), flags = r.ReadByte()
                    If req = 8 AndAlso name <> "" Then
                        Sql("ROLLBACK TO """ & name & """")
                    Else
                        If req = 7 Then Sql("COMMIT") : inTx = False Else Rollback()
                        Env(If(req = 7, 9, 10), {}, BitConverter.GetBytes(txId))
                        If (flags And 1) <> 0 Then Begin()
                    End If
                Case 9 : Sql("SAVEPOINT """ & Uni(r, r.ReadByte() * 2) & """") ' TM_SAVE_XACT
                Case Else : Throw New NotSupportedException("transaction request " & req & " is not supported")
            End Select
            Done(&HFD, 0, 0, 0)
        End Sub

        ' ---- requests ----
        Sub Rpc(r As BinaryReader)
            Dim s = r.BaseStream
            Dim n As Integer = r.ReadUInt16(), proc = If(n = &HFFFF, "#" & r.ReadUInt16(), Uni(r, n * 2))
            r.ReadUInt16() ' option flags
            Dim ps As New List(Of KeyValuePair(Of String, Object))
            While s.Position < s.Length
                n = s.ReadByte()
                If n = &HFF OrElse n = &H80 Then Throw New NotSupportedException("batched RPCs are not supported")
                Dim name = Uni(r, n * 2)
                r.ReadByte() ' status flags
                ps.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
            End While
            ' Only sp_executesql is run, called by name or by its procedure id 10; any other
            ' stored procedure, which SQL Server would execute, is refused with an error.
            If proc <> "#10" AndAlso Not proc.ToLowerInvariant().EndsWith("sp_executesql") Then
                Throw New NotSupportedException("Could not find stored procedure '" & proc & "'.")
            End If
            Execute(CStr(ps(0).Value), ps.Skip(2), True) ' after @stmt and @params come the values
        End Sub

        ''' <summary>Reads one parameter's TYPE_INFO and value; dates become SQLite text,
        ''' decimals doubles, integers longs.</summary>
        Shared Function ReadValue(r As BinaryReader) As Object
            Dim t = r.ReadByte(), len As Integer
            Select Case t
                Case &H26, &H68, &H6D, &H6E, &H6F ' INTN BITN FLTN MONEYN DATETIMEN
                    r.ReadByte() : len = r.ReadByte()
                    If len = 0 Then Return DBNull.Value
                    Dim b = r.ReadBytes(len)
                    Select Case t
                        Case &H26, &H68
                            Select Case len
                                Case 1 : Return CLng(b(0))
                                Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                                Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                                Case Else : Return BitConverter.ToInt64(b, 0)
                            End Select
                        Case &H6D : Return If(len = 4, BitConverter.ToSingle(b, 0), BitConverter.ToDouble(b, 0))
                        Case &H6E : Return If(len = 4, BitConverter.ToInt32(b, 0),
                                (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000.0
                        Case Else
                            Dim d As Date
                            If len = 4 Then
                                d = #1/1/1900#.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                            Else
                                d = #1/1/1900#.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToInt32(b, 4) / 0.3))
                            End If
                            Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
                    End Select
                Case &H6A, &H6C ' DECIMALN NUMERICN: max length, precision, scale; length, sign, integer
                    r.ReadBytes(2) : Dim scale = r.ReadByte() : len = r.ReadByte()
                    If len = 0 Then Return DBNull.Value
                    Dim neg = r.ReadByte() = 0, m(15) As Byte
                    r.Read(m, 0, len - 1)
                    ' DECIMAL and NUMERIC values become Doubles, so digits beyond about 15
                    ' significant ones are lost, whereas SQL Server keeps the exact value.
                    Return CDbl(New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), neg, scale))
                Case &HE7, &HEF, &HA7, &HAF, &H63, &H23 ' NVARCHAR NCHAR VARCHAR CHAR NTEXT TEXT
                    ' VARCHAR, CHAR and TEXT bytes are read as Latin-1 (code page 28591) whatever
                    ' collation they carry, whereas SQL Server decodes them with the collation's
                    ' own code page.
                    Dim enc = If(t = &HE7 OrElse t = &HEF OrElse t = &H63, Encoding.Unicode, Encoding.GetEncoding(28591))
                    len = If(t < &H70, r.ReadInt32(), r.ReadUInt16())
                    r.ReadBytes(5) ' collation
                    If len = &HFFFF AndAlso t > &H70 Then ' PLP (max): total length, then chunks up to a zero one
                        If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                        Dim b As New MemoryStream
                        Do
                            len = r.ReadInt32()
                            b.Write(r.ReadBytes(len), 0, len)
                        Loop While len > 0
                        Return enc.GetString(b.ToArray())
                    End If
                    len = If(t < &H70, r.ReadInt32(), r.ReadUInt16())
                    If len = -1 OrElse len = &HFFFF Then Return DBNull.Value
                    Return enc.GetString(r.ReadBytes(len))
                Case &H30 : Return CLng(r.ReadByte())
                Case &H34 : Return CLng(r.ReadInt16())
                Case &H38 : Return CLng(r.ReadInt32())
                Case &H7F : Return r.ReadInt64()
                Case &H3E : Return r.ReadDouble()
            End Select
            ' Parameter types outside the list above, such as uniqueidentifier, varbinary, date,
            ' time and datetime2, are refused here, though SQL Server accepts them.
            Throw New NotSupportedException("parameter type 0x" & t.ToString("X2") & " is not supported")
        End Function

        ''' <summary>Runs a batch or an sp_executesql statement and writes its results, then DONE
        ''' (batch) or DONEINPROC, RETURNSTATUS and DONEPROC (RPC).</summary>
        Sub Execute(sql As String, ps As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean)
            Dim tok = If(rpc, &HFF, &HFD), last = -1
            Try
                Using cmd = db.CreateCommand()
                    cmd.CommandText = sql
                    If ps IsNot Nothing Then
                        For Each p In ps : cmd.Parameters.Add(New SqliteParameter(p.Key, p.Value)) : Next
                    End If
                    Using rd = cmd.ExecuteReader()
                        Do
                            If rd.FieldCount > 0 Then last = Done(tok, &H11, &HC1, Result(rd))
                        Loop While rd.NextResult()
                        If last < 0 Then
                            Dim n = rd.RecordsAffected
                            ' Statements that return no rows get no DONE of their own, and at most
                            ' one DONE closes the request, whereas SQL Server sends a DONE for
                            ' each statement.
                            last = Done(tok, If(n < 0, 1, &H11), &HC5, Math.Max(n, 0))
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ErrorToken(50000, ex.Message.Replace("SQLite error" & vbCrLf, "").Replace("SQLite error" & vbLf, ""), 16)
                Done(If(rpc, &HFE, &HFD), 2, 0, 0)
                Return
            End Try
            If rpc Then
                ' The return status is always 0 and no RETURNVALUE tokens follow, so output
                ' parameters get nothing back, unlike on SQL Server.
                B(&H79) : w.Write(0) : Done(&HFE, 0, 0, 0)
            Else
                ms.GetBuffer()(last) = ms.GetBuffer()(last) And CByte(&HFE) ' the last DONE has no "more"
            End If
        End Sub

        ''' <summary>Writes COLMETADATA and the ROWs of the current result; returns the row count.
        ''' Column types come from the declared SQLite type, else from the values.</summary>
        Function Result(rd As SqliteDataReader) As Integer
            Dim n = rd.FieldCount, rows As New List(Of Object())
            While rd.Read()
                Dim v(n - 1) As Object : rd.GetValues(v) : rows.Add(v)
            End While
            Dim kind(n - 1) As Char, prec(n - 1), scale(n - 1) As Integer
            For i = 0 To n - 1
                Dim d = rd.GetDataTypeName(i).ToLowerInvariant(), k = "S"c
                ' Column types are chosen from SQLite's declared type name and the values, so text
                ' arrives as nvarchar(4000) or nvarchar(max), dates as datetime, and whole
                ' numbers, bit columns included, as int or bigint, whereas SQL Server sends each
                ' column's declared type.
                If d.Contains("date") OrElse d.Contains("time") Then
                    k = "D"c
                ElseIf d.Contains("int") OrElse d.Contains("bit") OrElse d.Contains("bool") Then
                    k = "I"c
                ElseIf d.Contains("dec") OrElse d.Contains("num") OrElse d.Contains("money") Then
                    k = "N"c
                    Dim m = Text.RegularExpressions.Regex.Match(d, "\(\s*(\d+)\s*(?:,\s*(\d+))?")
                    prec(i) = If(m.Success, CInt(m.Groups(1).Value), If(d.Contains("money"), 19, 18))
                    scale(i) = If(m.Groups(2).Success, CInt(m.Groups(2).Value), If(d.Contains("money"), 4, 0))
                ElseIf d.Contains("real") OrElse d.Contains("floa") OrElse d.Contains("doub") Then
                    k = "F"c
                ElseIf d = "" Then ' no declared type: by the values' storage class
                    k = "I"c
                    For Each row In rows
                        If TypeOf row(i) Is String OrElse TypeOf row(i) Is Byte() Then k = "S"c : Exit For
                        If TypeOf row(i) Is Double OrElse TypeOf row(i) Is Decimal Then k = "F"c
                    Next
                End If
                For Each row In rows ' bring the values to the chosen type
                    Dim v = row(i)
                    If v Is DBNull.Value OrElse v Is Nothing Then row(i) = Nothing : Continue For
                    Select Case k
                        Case "D"c : row(i) = If(TypeOf v Is Date, v, Date.Parse(CStr(v), CultureInfo.InvariantCulture))
                        Case "I"c, "L"c
                            row(i) = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                            If row(i) > Integer.MaxValue OrElse row(i) < Integer.MinValue Then k = "L"c
                        Case "N"c
                            Dim x = Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), Math.Min(scale(i), 28))
                            If prec(i) - scale(i) <= 28 AndAlso Math.Abs(x) >= CDec(10 ^ (prec(i) - scale(i))) Then prec(i) = 38
                            row(i) = x
                        Case "F"c : row(i) = Convert.ToDouble(v, CultureInfo.InvariantCulture)
                        Case Else
                            row(i) = If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture),
                                        Convert.ToString(v, CultureInfo.InvariantCulture))
                            If CStr(row(i)).Length > 4000 Then k = "P"c
                    End Select
                Next
                kind(i) = k
            Next
            B(&H81) : U2(n) ' COLMETADATA: user type, flags (nullable), TYPE_INFO, name
            For i = 0 To n - 1
                w.Write(0) : U2(1)
                Select Case kind(i)
                    Case "D"c : B(&H6F) : B(8)
                    Case "I"c : B(&H26) : B(4)
                    Case "L"c : B(&H26) : B(8)
                    Case "F"c : B(&H6D) : B(8)
                    Case "N"c : B(&H6A) : B(DecSize(prec(i)) + 1) : B(prec(i)) : B(scale(i))
                    Case Else : B(&HE7) : U2(If(kind(i) = "P"c, &HFFFF, 8000)) : w.Write(Collation)
                End Select
                Dim name = rd.GetName(i)
                BStr(If(name.Length > 128, name.Substring(0, 128), name))
            Next
            For Each row In rows
                B(&HD1)
                For i = 0 To n - 1
                    Dim v = row(i)
                    If v Is Nothing Then
                        If kind(i) = "S"c Then U2(&HFFFF) Else If kind(i) = "P"c Then w.Write(-1L) Else B(0)
                        Continue For
                    End If
                    Select Case kind(i)
                        Case "D"c ' days since 1900-01-01, 1/300 s since midnight
                            Dim d = CDate(v), days = (d.Date - #1/1/1900#).Days
                            Dim ticks = CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                            If ticks >= 25920000 Then days += 1 : ticks = 0
                            B(8) : w.Write(days) : w.Write(ticks)
                        Case "I"c : B(4) : w.Write(CInt(v))
                        Case "L"c : B(8) : w.Write(CLng(v))
                        Case "F"c : B(8) : w.Write(CDbl(v))
                        Case "N"c ' length, sign (1 = positive), the unscaled integer
                            Dim x = CDec(v), sz = DecSize(prec(i))
                            Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(x) * CDec(10 ^ scale(i))))
                            B(sz + 1) : B(If(x < 0, 0, 1))
                            For j = 0 To sz \ 4 - 1 : w.Write(If(j < 3, bits(j), 0)) : Next
                        Case Else
                            Dim b = Encoding.Unicode.GetBytes(CStr(v))
                            If kind(i) = "S"c Then
                                U2(b.Length) : w.Write(b)
                            Else ' PLP: total length, one chunk, terminator
                                w.Write(CLng(b.Length))
                                If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                                w.Write(0)
                            End If
                    End Select
                Next
            Next
            Return rows.Count
        End Function

        Shared Function DecSize(prec As Integer) As Integer
            Return If(prec <= 9, 4, If(prec <= 19, 8, If(prec <= 28, 12, 16)))
        End Function
    End Class
End Class
