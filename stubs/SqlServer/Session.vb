' Stand-in for Microsoft SQL Server: one client connection. It speaks TDS 7.4 as the managed
' System.Data.SqlClient does (pre-login without encryption, login7, SQL batches, RPC, transaction
' manager requests, MARS through the SMP session layer) and runs the translated SQL on SQLite.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Data.SQLite

''' <summary>
''' Serves one TDS client connection, handling one message at a time. Run reads each message,
''' through its SMP session once MARS is on after login. Handle chooses the work by packet type, and
''' the reply goes back on the session the message came from. SQL runs on a SQLite connection whose
''' databases are files in a folder, so results and errors follow SQLite rather than SQL Server.
''' </summary>
Class SqlErr
    Inherits Exception
    Public Num As Integer
    Sub New(num As Integer, msg As String)
        MyBase.New(msg)
        Me.Num = num
    End Sub
End Class

' Little-endian writer of TDS tokens.
Class Buf
    Public Ms As New MemoryStream
    Sub B(v As Integer)
        Ms.WriteByte(CByte(v And &HFF))
    End Sub
    Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub Bytes(a As Byte())
        Ms.Write(a, 0, a.Length)
    End Sub
    Sub BVar(s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub UsVar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
End Class

' Reader over a received message.
Class Rd
    Public D As Byte(), P As Integer
    Sub New(d As Byte(), p As Integer)
        Me.D = d : Me.P = p
    End Sub
    Function B() As Integer
        P += 1
        Return D(P - 1)
    End Function
    Function U16() As Integer
        P += 2
        Return BitConverter.ToUInt16(D, P - 2)
    End Function
    Function I32() As Integer
        P += 4
        Return BitConverter.ToInt32(D, P - 4)
    End Function
    Function I64() As Long
        P += 8
        Return BitConverter.ToInt64(D, P - 8)
    End Function
    Function Take(n As Integer) As Byte()
        Dim a(n - 1) As Byte
        Array.Copy(D, P, a, 0, n)
        P += n
        Return a
    End Function
    Function Str(chars As Integer) As String
        Return Encoding.Unicode.GetString(Take(chars * 2))
    End Function
    ReadOnly Property AtEnd As Boolean
        Get
            Return P >= D.Length
        End Get
    End Property
End Class

' One SMP (MARS) session: the TDS bytes received on it and its flow-control counters.
Class Smp
    Public Inbox As New List(Of Byte)
    Public SeqOut, PeerWindow, Received, Acked As Integer
    Sub New()
        PeerWindow = 4
    End Sub
End Class

Class Session
    ReadOnly Client As TcpClient, Net As NetworkStream
    Dim Mars, MarsAsked As Boolean
    ReadOnly Smps As New Dictionary(Of Integer, Smp)
    Dim PacketSize As Integer = 4096, PacketId As Integer
    Public Db As SQLiteConnection, DbName As String = "master", InTran As Boolean
    Public Attached As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Dim TranId As Long
    Shared ReadOnly Collation As Byte() = {&HC, &H4, &HD0, 0, 0} ' French_CI_AS: LCID 0x040C, CI, AS, KI, WI
    Shared ReadOnly Day0 As New DateTime(1900, 1, 1)

    Sub New(c As TcpClient)
        Client = c : Net = c.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim sid, type, status As Integer
                Dim msg = ReadMessage(sid, type, status)
                If msg Is Nothing Then Exit Do
                Dim resp = Handle(type, status, msg)
                If resp IsNot Nothing Then SendMessage(sid, resp)
                If type = &H10 AndAlso Db IsNot Nothing Then Mars = MarsAsked
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("SqlServer: " & ex.ToString)
        Finally
            Client.Close()
            If Db IsNot Nothing Then Db.Close()
        End Try
    End Sub

    '---------------- transport: TDS packets, optionally inside SMP ----------------

    Function ReadExact(n As Integer) As Byte()
        Dim a(n - 1) As Byte, got = 0
        While got < n
            Dim k = Net.Read(a, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return a
    End Function

    Function ReadMessage(ByRef sid As Integer, ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim body As New MemoryStream, first = True
        Do
            Dim pk = ReadPacket(sid, If(first, -1, sid))
            If pk Is Nothing Then Return Nothing
            If first Then type = pk(0) : status = pk(1) : first = False
            body.Write(pk, 8, pk.Length - 8)
            If (pk(1) And 1) <> 0 Then Return body.ToArray
        Loop
    End Function

    Function ReadPacket(ByRef sid As Integer, want As Integer) As Byte()
        If Not Mars Then
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            Dim rest = ReadExact(h(2) * 256 + h(3) - 8)
            If rest Is Nothing Then Return Nothing
            Return h.Concat(rest).ToArray
        End If
        Do
            For Each kv In Smps
                Dim ib = kv.Value.Inbox
                If (want < 0 OrElse kv.Key = want) AndAlso ib.Count >= 8 AndAlso ib.Count >= ib(2) * 256 + ib(3) Then
                    Dim len = ib(2) * 256 + ib(3)
                    Dim pk = ib.GetRange(0, len).ToArray
                    ib.RemoveRange(0, len)
                    sid = kv.Key
                    Return pk
                End If
            Next
            If Not ReadSmp() Then Return Nothing
        Loop
    End Function

    ' Reads one SMP packet: SYN opens a session, ACK moves the send window, FIN ends it, DATA queues TDS bytes.
    Function ReadSmp() As Boolean
        Dim h = ReadExact(16)
        If h Is Nothing Then Return False
        Dim flags = h(1), sid As Integer = BitConverter.ToUInt16(h, 2), len = BitConverter.ToInt32(h, 4)
        Dim data = If(len > 16, ReadExact(len - 16), New Byte() {})
        If data Is Nothing Then Return False
        If (flags And 4) <> 0 Then Smps.Remove(sid) : Return True
        Dim s As Smp = Nothing
        If Not Smps.TryGetValue(sid, s) Then s = New Smp : Smps(sid) = s
        s.PeerWindow = BitConverter.ToInt32(h, 12)
        If (flags And 8) <> 0 Then
            s.Inbox.AddRange(data)
            s.Received += 1
            If s.Received - s.Acked >= 2 Then SendSmp(sid, s, 2, Nothing)
        End If
        Return True
    End Function

    Sub SendSmp(sid As Integer, s As Smp, flags As Integer, payload As Byte())
        Dim b As New Buf
        b.B(&H53) : b.B(flags) : b.U16(sid) : b.I32(16 + If(payload Is Nothing, 0, payload.Length))
        b.I32(s.SeqOut) : b.I32(s.Received + 4)
        s.Acked = s.Received
        If flags = 8 Then s.SeqOut += 1 : b.Bytes(payload)
        Dim a = b.Ms.ToArray
        Net.Write(a, 0, a.Length)
    End Sub

    Sub SendMessage(sid As Integer, body As Byte())
        Dim pos = 0
        Do
            Dim n = Math.Min(PacketSize - 8, body.Length - pos)
            Dim last = pos + n >= body.Length
            Dim pk(n + 7) As Byte
            pk(0) = 4 : pk(1) = CByte(If(last, 1, 0)) : pk(2) = CByte((n + 8) >> 8) : pk(3) = CByte((n + 8) And 255)
            PacketId = (PacketId + 1) Mod 256 : pk(6) = CByte(PacketId)
            Array.Copy(body, pos, pk, 8, n)
            If Mars Then
                Dim s = Smps(sid)
                While s.SeqOut >= s.PeerWindow
                    If Not ReadSmp() Then Throw New IOException()
                End While
                SendSmp(sid, s, 8, pk)
            Else
                Net.Write(pk, 0, pk.Length)
            End If
            pos += n
            If last Then Exit Do
        Loop
    End Sub

    '---------------- requests ----------------

    Function Handle(type As Integer, status As Integer, m As Byte()) As Byte()
        If (status And &H18) <> 0 Then ResetConnection((status And &H10) <> 0)
        Select Case type
            Case &H12 : Return PreLogin(m)
            Case &H10 : Return Login(m)
            Case 1
                Dim b As New Buf, h = BitConverter.ToInt32(m, 0)
                RunSql(b, Encoding.Unicode.GetString(m, h, m.Length - h), Nothing, False)
                Return b.Ms.ToArray
            Case 3 : Return Rpc(m)
            Case &HE : Return TransactionRequest(m)
            Case 6
                ' An attention gets only a DONE with the attention bit. Each earlier request has
                ' already run to its end, so nothing is cancelled, whereas SQL Server stops the
                ' request still running.
                Dim b As New Buf
                Done(b, &HFD, &H20, 0, 0)
                Return b.Ms.ToArray
        End Select
        Return Nothing
    End Function

    Function PreLogin(m As Byte()) As Byte()
        Dim p = 0
        While m(p) <> &HFF
            If m(p) = 4 Then MarsAsked = m(m(p + 1) * 256 + m(p + 2)) = 1
            p += 5
        End While
        ' VERSION, ENCRYPTION = ENCRYPT_NOT_SUP, INSTOPT, MARS
        Dim opts = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {CByte(If(MarsAsked, 1, 0))}}
        Dim ids = {0, 1, 2, 4}
        Dim b As New Buf, ofs = 5 * opts.Length + 1
        For i = 0 To opts.Length - 1
            b.B(ids(i)) : b.B(ofs >> 8) : b.B(ofs) : b.B(0) : b.B(opts(i).Length)
            ofs += opts(i).Length
        Next
        b.B(&HFF)
        For Each o In opts
            b.Bytes(o)
        Next
        Return b.Ms.ToArray
    End Function

    Function Login(m As Byte()) As Byte()
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
        Dim user = field(40), db = field(68)
        Dim pw = New Byte(BitConverter.ToUInt16(m, 46) * 2 - 1) {}
        Array.Copy(m, BitConverter.ToUInt16(m, 44), pw, 0, pw.Length)
        For i = 0 To pw.Length - 1
            Dim x = pw(i) Xor &HA5
            pw(i) = CByte(((x And &HF) << 4) Or (x >> 4))
        Next
        Dim b As New Buf
        Try
            ' Only one user name and password pair is accepted, where SQL Server checks any of its
            ' logins.
            If user <> UserName OrElse Encoding.Unicode.GetString(pw) <> Password Then
                Throw New SqlErr(18456, "Échec de l'ouverture de session de l'utilisateur '" & user & "'.")
            End If
            OpenDb(db)
        Catch ex As Exception
            Dim num = If(TypeOf ex Is SqlErr, DirectCast(ex, SqlErr).Num, 4060)
            ErrorToken(b, num, 14, ex.Message)
            Done(b, &HFD, 2, 0, 0)
            Return b.Ms.ToArray
        End Try
        Dim requested = BitConverter.ToInt32(m, 8)
        If requested >= 512 AndAlso requested <= 32767 Then PacketSize = requested
        EnvString(b, 1, DbName, "master")
        b.B(&HE3) : b.U16(8) : b.B(7) : b.B(5) : b.Bytes(Collation) : b.B(0)
        Dim prog = "SQLite stand-in"
        b.B(&HAD) : b.U16(1 + 4 + 1 + prog.Length * 2 + 4) : b.B(1) : b.Bytes({&H74, 0, 0, 4}) : b.BVar(prog) : b.Bytes({15, 0, 7, &HD0})
        EnvString(b, 4, CStr(PacketSize), "4096")
        Done(b, &HFD, 0, 0, 0)
        Return b.Ms.ToArray
    End Function

    ' The login database is the main schema; every other database of the folder is attached under its
    ' own name, since SQLite refuses ATTACH inside a transaction.
    Sub OpenDb(name As String)
        ' An empty database name opens an empty in-memory SQLite database that keeps the name
        ' master, where SQL Server would use the login's default database.
        Dim file = If(name = "", Nothing, DbPath(name))
        If name <> "" AndAlso file Is Nothing Then
            Throw New SqlErr(4060, "Impossible d'ouvrir la base de données """ & name & """ demandée par la connexion. La connexion a échoué.")
        End If
        Db = New SQLiteConnection("Data Source=" & If(file, ":memory:") & ";Default Timeout=60")
        Db.Open()
        If file IsNot Nothing Then DbName = IO.Path.GetFileNameWithoutExtension(file)
        Exec("PRAGMA busy_timeout = 60000")
        For Each f In IO.Directory.GetFiles(DataFolder, "*.db")
            Try
                If f <> file Then Attach(IO.Path.GetFileNameWithoutExtension(f))
            Catch ex As SQLiteException ' past SQLite's limit of attached files; named later, it gives the error
            End Try
        Next
    End Sub

    Public Sub Attach(name As String)
        Exec("ATTACH DATABASE '" & DbPath(name).Replace("'", "''") & "' AS """ & name & """")
        Attached.Add(name)
    End Sub

    Sub Exec(sql As String)
        Using c As New SQLiteCommand(sql, Db)
            c.ExecuteNonQuery()
        End Using
    End Sub

    ' A pooled connection taken again: pending transaction rolled back, temporary tables dropped.
    Sub ResetConnection(keepTran As Boolean)
        ' SQL Server's reset also restores SET options, the database context and other session
        ' state. Here only the open transaction and the temporary tables are reset.
        If Db Is Nothing Then Return
        If InTran AndAlso Not keepTran Then
            Try
                Exec("ROLLBACK")
            Catch
            End Try
            InTran = False
        End If
        Dim names As New List(Of String)
        Using c As New SQLiteCommand("SELECT name FROM sqlite_temp_master WHERE type = 'table'", Db), r = c.ExecuteReader
            While r.Read
                names.Add(r.GetString(0))
            End While
        End Using
        For Each n In names
            Exec("DROP TABLE temp.""" & n.Replace("""", """""") & """")
        Next
    End Sub

    Function TransactionRequest(m As Byte()) As Byte()
        Dim r As New Rd(m, BitConverter.ToInt32(m, 0)), b As New Buf
        Dim req = r.U16()
        Try
            ' The isolation level and name sent with a begin request are ignored. Request types
            ' other than begin, commit and rollback (save points, for one) get a bare DONE and
            ' nothing is done, where SQL Server acts on them.
            Select Case req
                Case 5
                    Exec("BEGIN")
                    InTran = True : TranId += 1
                    b.B(&HE3) : b.U16(11) : b.B(8) : b.B(8) : b.I64(TranId) : b.B(0)
                Case 7, 8
                    InTran = False
                    Exec(If(req = 7, "COMMIT", "ROLLBACK"))
                    b.B(&HE3) : b.U16(11) : b.B(If(req = 7, 9, 10)) : b.B(0) : b.B(8) : b.I64(TranId)
            End Select
            Done(b, &HFD, 0, 0, 0)
        Catch ex As Exception
            ErrorToken(b, 3902, 16, ex.Message)
            Done(b, &HFD, 2, 0, 0)
        End Try
        Return b.Ms.ToArray
    End Function

    Function Rpc(m As Byte()) As Byte()
        Dim r As New Rd(m, BitConverter.ToInt32(m, 0)), b As New Buf
        Do While Not r.AtEnd
            Dim nameLen = r.U16(), proc As String
            If nameLen = &HFFFF Then proc = "#" & r.U16() Else proc = r.Str(nameLen)
            r.U16()
            Dim pars As New List(Of KeyValuePair(Of String, Object))
            Do While Not r.AtEnd AndAlso r.D(r.P) < &H80
                Dim pn = r.Str(r.B())
                ' The status flags are skipped, so output parameters never get values back, unlike
                ' SQL Server, which returns them as RETURNVALUE tokens.
                r.B()
                pars.Add(New KeyValuePair(Of String, Object)(pn, ReadValue(r)))
            Loop
            If Not r.AtEnd Then r.B()
            RunProc(b, proc, pars)
        Loop
        Return b.Ms.ToArray
    End Function

    Sub RunProc(b As Buf, proc As String, pars As List(Of KeyValuePair(Of String, Object)))
        Dim failed = False
        Dim arg = Function(n As String) (From p In pars Where String.Equals(p.Key, n, StringComparison.OrdinalIgnoreCase) Select CStr(p.Value)).FirstOrDefault
        Try
            Select Case proc.ToLower
                Case "#10", "sp_executesql"
                    Dim named As New Dictionary(Of String, Object)
                    ' The declaration list in the second parameter is never checked; each
                    ' parameter takes the type of the value sent.
                    For i = 2 To pars.Count - 1
                        named(pars(i).Key) = pars(i).Value
                    Next
                    failed = RunSql(b, CStr(pars(0).Value), named, True)
                Case "sp_dropserver"
                    SyncLock LinkedServers
                        If Not LinkedServers.Remove(arg("@server")) Then Throw New SqlErr(15015, "Le serveur '" & arg("@server") & "' n'existe pas.")
                    End SyncLock
                Case "sp_addlinkedserver"
                    SyncLock LinkedServers
                        If Not LinkedServers.Add(arg("@server")) Then Throw New SqlErr(15028, "Le serveur '" & arg("@server") & "' existe déjà.")
                    End SyncLock
                Case "sp_addlinkedsrvlogin"
                    ' The login mapping is not stored; only the server's existence is checked.
                    If Not LinkedServers.Contains(arg("@rmtsrvname")) Then Throw New SqlErr(15015, "Le serveur '" & arg("@rmtsrvname") & "' n'existe pas.")
                Case Else
                    Throw New SqlErr(2812, "Procédure stockée '" & proc & "' introuvable.")
            End Select
        Catch ex As Exception
            ErrorToken(b, If(TypeOf ex Is SqlErr, DirectCast(ex, SqlErr).Num, 50000), 16, ex.Message)
            failed = True
        End Try
        b.B(&H79) : b.I32(If(failed, -6, 0))
        Done(b, &HFE, If(failed, 2, 0), 0, 0)
    End Sub

    ' Type info and value of one RPC parameter.
    Function ReadValue(r As Rd) As Object
        Dim t = r.B()
        Select Case t
            Case &H30, &H32 : Return CLng(r.B())
            Case &H34 : Return CLng(BitConverter.ToInt16(r.Take(2), 0))
            Case &H38 : Return CLng(r.I32())
            Case &H7F : Return r.I64()
            Case &H3B : Return CDbl(BitConverter.ToSingle(r.Take(4), 0))
            Case &H3E : Return BitConverter.ToDouble(r.Take(8), 0)
            Case &H3D : Return ToDate(r.Take(8))
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24
                r.B()
                Dim l = r.B()
                If l = 0 Then Return DBNull.Value
                Dim d = r.Take(l)
                Select Case t
                    Case &H26 : Return If(l = 1, CLng(d(0)), If(l = 2, CLng(BitConverter.ToInt16(d, 0)), If(l = 4, CLng(BitConverter.ToInt32(d, 0)), BitConverter.ToInt64(d, 0))))
                    Case &H68 : Return CLng(d(0))
                    Case &H6D : Return If(l = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                    Case &H6F : Return If(l = 8, ToDate(d), Day0.AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2)))
                    Case &H6E : Return If(l = 4, BitConverter.ToInt32(d, 0), (CLng(BitConverter.ToInt32(d, 0)) << 32) + BitConverter.ToUInt32(d, 4)) / 10000.0
                    Case Else : Return New Guid(d).ToString
                End Select
            Case &H6A, &H6C
                r.B() : r.B()
                Dim scale = r.B(), l = r.B()
                If l = 0 Then Return DBNull.Value
                ' Decimal and numeric values become Double, so digits beyond its precision are
                ' lost, where SQL Server keeps them exact.
                Dim sign = r.B(), mag(11) As Byte
                Array.Copy(r.Take(l - 1), mag, Math.Min(12, l - 1))
                Return CDbl(New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), sign = 0, CByte(scale)))
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                Dim maxLen = r.U16()
                ' The column collation is skipped, and varchar data is read as Latin-1 whatever
                ' code page that collation names, unlike SQL Server.
                If t <> &HA5 AndAlso t <> &HAD Then r.Take(5)
                Dim d As Byte() = Nothing
                If maxLen = &HFFFF Then
                    If r.I64() <> -1 Then
                        Dim ms As New MemoryStream
                        Do
                            Dim c = r.I32()
                            If c = 0 Then Exit Do
                            ms.Write(r.Take(c), 0, c)
                        Loop
                        d = ms.ToArray
                    End If
                Else
                    Dim l = r.U16()
                    If l <> &HFFFF Then d = r.Take(l)
                End If
                Return If(d Is Nothing, DBNull.Value, Decode(t, d))
            Case &H23, &H63, &H22
                r.I32()
                If t <> &H22 Then r.Take(5)
                Dim l = r.I32()
                Return If(l = -1, DBNull.Value, Decode(t, r.Take(l)))
            Case &H28
                If r.B() = 0 Then Return DBNull.Value
                Dim d = r.Take(3)
                Return New DateTime(1, 1, 1).AddDays(d(0) + d(1) * 256 + d(2) * 65536)
        End Select
        ' Types not listed, such as time, datetime2 and datetimeoffset, fail with 8016, though SQL
        ' Server accepts them.
        Throw New SqlErr(8016, "Type de paramètre non géré : " & t)
    End Function

    Shared Function Decode(t As Integer, d As Byte()) As Object
        If t = &HE7 OrElse t = &HEF OrElse t = &H63 Then Return Encoding.Unicode.GetString(d)
        If t = &HA7 OrElse t = &HAF OrElse t = &H23 Then Return Encoding.GetEncoding(28591).GetString(d)
        Return d
    End Function

    Shared Function ToDate(d As Byte()) As DateTime
        Return Day0.AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) / 0.3))
    End Function

    '---------------- running SQL ----------------

    ' Runs a T-SQL batch; returns True when it stopped on an error (sent as an ERROR token).
    Function RunSql(b As Buf, text As String, pars As Dictionary(Of String, Object), inProc As Boolean) As Boolean
        Dim tok = If(inProc, &HFF, &HFD), lastDone = -1
        Try
            For Each stmt In Translator.Translate(text, Me)
                Dim count As Long = -1, query = False
                For Each q In stmt
                    Using c As New SQLiteCommand(q, Db)
                        If pars IsNot Nothing Then
                            For Each p In pars
                                c.Parameters.AddWithValue(p.Key, If(TypeOf p.Value Is Decimal, CDbl(p.Value), p.Value))
                            Next
                        End If
                        Using r = c.ExecuteReader
                            If r.FieldCount > 0 Then
                                count = WriteResult(b, r) : query = True
                            Else
                                count = r.RecordsAffected
                            End If
                        End Using
                    End Using
                Next
                lastDone = CInt(b.Ms.Length)
                Done(b, tok, If(count >= 0, &H11, 1), If(query, &HC1, &HC3), Math.Max(count, 0))
            Next
        Catch ex As Exception
            ' The batch stops at the first error, while SQL Server by default goes on to the next
            ' statement after most statement-level errors.
            Dim msg = ex.Message
            Dim num = If(TypeOf ex Is SqlErr, DirectCast(ex, SqlErr).Num, 50000)
            If TypeOf ex Is SQLiteException Then msg = msg.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last
            ' Only a missing table maps to a SQL Server number (208). Other SQLite errors go out
            ' as 50000 with SQLite's own message.
            If msg.StartsWith("no such table: ") Then num = 208 : msg = "Nom d'objet '" & msg.Substring(15) & "' non valide."
            ErrorToken(b, num, 16, msg)
            If Not inProc Then Done(b, &HFD, 2, 0, 0)
            Return True
        End Try
        If inProc Then Return False
        If lastDone < 0 Then
            Done(b, &HFD, 0, 0, 0)
        Else
            b.Ms.Position = lastDone + 1 : b.B(b.Ms.GetBuffer()(lastDone + 1) And &HFE) : b.Ms.Position = b.Ms.Length
        End If
        Return False
    End Function

    ' Sends the rows of r as COLMETADATA and ROW tokens; the SQL Server type of each column comes
    ' from its declared SQLite type and the values it holds. Returns the row count.
    Function WriteResult(b As Buf, r As SQLiteDataReader) As Long
        Dim n = r.FieldCount, rows As New List(Of Object()), decl(n - 1) As String
        While r.Read
            Dim row(n - 1) As Object
            For i = 0 To n - 1
                If decl(i) Is Nothing Then decl(i) = If(r.GetDataTypeName(i), "")
                Select Case r.GetFieldAffinity(i)
                    Case TypeAffinity.Int64 : row(i) = r.GetInt64(i)
                    Case TypeAffinity.Double : row(i) = r.GetDouble(i)
                    Case TypeAffinity.Text : row(i) = r.GetString(i)
                    Case TypeAffinity.Blob : row(i) = r.GetValue(i)
                End Select
            Next
            rows.Add(row)
        End While
        Dim types(n - 1) As Char
        ' All rows are buffered before any is sent, and every column is marked nullable. Only int,
        ' bigint, float, bit, datetime, nvarchar and varbinary are used, so a column SQL Server
        ' would send as decimal or varchar arrives here as one of these.
        b.B(&H81) : b.U16(n)
        For i = 0 To n - 1
            types(i) = ColumnType(If(decl(i), "").ToUpper, rows, i)
            b.I32(0) : b.U16(1)
            Select Case types(i)
                Case "i"c : b.B(&H26) : b.B(4)
                Case "I"c : b.B(&H26) : b.B(8)
                Case "f"c : b.B(&H6D) : b.B(8)
                Case "t"c : b.B(&H68) : b.B(1)
                Case "d"c : b.B(&H6F) : b.B(8)
                Case "s"c : b.B(&HE7) : b.U16(8000) : b.Bytes(Collation)
                Case "S"c : b.B(&HE7) : b.U16(&HFFFF) : b.Bytes(Collation)
                Case "b"c : b.B(&HA5) : b.U16(8000)
                Case "B"c : b.B(&HA5) : b.U16(&HFFFF)
            End Select
            b.BVar(r.GetName(i))
        Next
        For Each row In rows
            b.B(&HD1)
            For i = 0 To n - 1
                Dim v = row(i), ty = types(i)
                If v Is Nothing Then
                    If ty = "S"c OrElse ty = "B"c Then
                        b.I64(-1)
                    ElseIf ty = "s"c OrElse ty = "b"c Then
                        b.U16(&HFFFF)
                    Else
                        b.B(0)
                    End If
                    Continue For
                End If
                Select Case ty
                    Case "i"c : b.B(4) : b.I32(CInt(v))
                    Case "I"c : b.B(8) : b.I64(CLng(v))
                    Case "f"c : b.B(8) : b.Bytes(BitConverter.GetBytes(CDbl(v)))
                    Case "t"c : b.B(1) : b.B(If(CLng(v) <> 0, 1, 0))
                    Case "d"c
                        Dim d = ParseDate(v).Value
                        b.B(8) : b.I32((d.Date - Day0).Days) : b.I32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case Else
                        Dim data As Byte() = If(TypeOf v Is Byte(), DirectCast(v, Byte()),
                            If(ty = "b"c OrElse ty = "B"c, Encoding.UTF8.GetBytes(Text(v)), Encoding.Unicode.GetBytes(Text(v))))
                        If ty = "s"c OrElse ty = "b"c Then
                            b.U16(data.Length)
                        Else
                            b.I64(data.Length)
                            If data.Length > 0 Then b.I32(data.Length)
                        End If
                        b.Bytes(data)
                        If ty = "S"c OrElse ty = "B"c Then b.I32(0)
                End Select
            Next
        Next
        Return rows.Count
    End Function

    Shared Function Text(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Globalization.CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(DirectCast(v, Byte()))
        Return CStr(v)
    End Function

    Shared Function ParseDate(v As Object) As DateTime?
        Dim d As DateTime
        If TypeOf v Is String AndAlso DateTime.TryParse(CStr(v), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

    ' i int, I bigint, f float, t bit, d datetime, s/S nvarchar(4000/max), b/B varbinary(8000/max)
    Shared Function ColumnType(decl As String, rows As List(Of Object()), i As Integer) As Char
        Dim hasL, hasD, hasS, hasB, big, allDates As Boolean, maxLen = 0
        allDates = True
        For Each row In rows
            Dim v = row(i)
            If v Is Nothing Then Continue For
            If TypeOf v Is Long Then
                hasL = True : allDates = False
                If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then big = True
            ElseIf TypeOf v Is Double Then
                hasD = True : allDates = False
            ElseIf TypeOf v Is String Then
                hasS = True : maxLen = Math.Max(maxLen, CStr(v).Length)
                If Not ParseDate(v).HasValue Then allDates = False
            Else
                hasB = True : allDates = False : maxLen = Math.Max(maxLen, DirectCast(v, Byte()).Length)
            End If
        Next
        Dim isDate = decl.Contains("DATE") OrElse decl.Contains("TIME")
        If isDate AndAlso allDates AndAlso hasS Then Return "d"c
        If hasS OrElse (hasB AndAlso (hasL OrElse hasD)) Then Return If(maxLen > 4000, "S"c, "s"c)
        If hasB Then Return If(maxLen > 8000, "B"c, "b"c)
        If hasD Then Return "f"c
        If hasL Then
            If decl.Contains("BIT") OrElse decl.Contains("BOOL") Then Return "t"c
            Return If(big OrElse decl.Contains("BIGINT"), "I"c, "i"c)
        End If
        If decl.Contains("INT") Then Return If(decl.Contains("BIGINT"), "I"c, "i"c)
        If decl.Contains("REAL") OrElse decl.Contains("FLOA") OrElse decl.Contains("DOUB") OrElse decl.Contains("NUM") OrElse decl.Contains("DEC") Then Return "f"c
        If decl.Contains("BLOB") OrElse decl.Contains("BINARY") Then Return "b"c
        If isDate Then Return "d"c
        If decl.Contains("BIT") OrElse decl.Contains("BOOL") Then Return "t"c
        Return "s"c
    End Function

    '---------------- tokens ----------------

    Shared Sub Done(b As Buf, token As Integer, status As Integer, curCmd As Integer, count As Long)
        b.B(token) : b.U16(status) : b.U16(curCmd) : b.I64(count)
    End Sub

    Shared Sub EnvString(b As Buf, type As Integer, newValue As String, oldValue As String)
        b.B(&HE3) : b.U16(3 + 2 * newValue.Length + 2 * oldValue.Length) : b.B(type) : b.BVar(newValue) : b.BVar(oldValue)
    End Sub

    Shared Sub ErrorToken(b As Buf, num As Integer, cls As Integer, msg As String)
        ' The server name, state 1 and line number 1 are fixed, where SQL Server reports its own
        ' name and the failing line.
        Dim srv = "127.0.0.1"
        b.B(&HAA) : b.U16(4 + 1 + 1 + 2 + 2 * msg.Length + 1 + 2 * srv.Length + 1 + 4)
        b.I32(num) : b.B(1) : b.B(cls) : b.UsVar(msg) : b.BVar(srv) : b.BVar("") : b.I32(1)
    End Sub
End Class
