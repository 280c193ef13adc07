' Stand-in for Microsoft SQL Server (the site's database server). A small TDS 7.x listener on
' 127.0.0.1: prelogin, login7, SQL batches and RPC sp_executesql. Each statement runs on SQLite
' (Microsoft.Data.Sqlite) and its result sets, row counts and errors go back as TDS tokens.
' Usage: dotnet SqlServerStandIn.dll <port> <database file> [<schema .sql applied when the file is new>]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Microsoft.Data.Sqlite

Module TdsServer
    Private connString As String

    Sub Main(args As String())
        connString = "Data Source=" & args(1)
        If args.Length > 2 AndAlso Not File.Exists(args(1)) Then
            Using con As New SqliteConnection(connString)
                con.Open()
                Using cmd = con.CreateCommand()
                    ' Text compares without case, as under SQL Server's default collation.
                    cmd.CommandText = Regex.Replace(File.ReadAllText(args(2)), "\b(n?(var)?char\([^)]*\))", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & args(0) & " -> " & args(1))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Call New TdsSession(client, connString).Run())
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module

''' <summary>One client connection: reads TDS messages and answers them.</summary>
Public Class TdsSession
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly db As SqliteConnection
    Private version As UInteger = &H71000001UI
    Private packetId As Byte

    Public Sub New(c As TcpClient, cs As String)
        client = c
        stream = c.GetStream()
        db = New SqliteConnection(cs)
    End Sub

    Public Sub Run()
        Try
            db.Open()
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(&H4, PreloginReply())
                    Case &H10 : Send(&H4, LoginReply(msg))
                    Case &H1 : Send(&H4, Batch(msg))
                    Case &H3 : Send(&H4, Rpc(msg))
                    Case &H6 : Send(&H4, DoneOnly(&H20))
                    ' Any other message type gets a bare DONE and no transaction is begun,
                    ' including the transaction manager requests (0x0E) that SqlClient sends for
                    ' BeginTransaction. SQL Server starts, commits or rolls back the transaction
                    ' and returns its descriptor.
                    Case Else : Send(&H4, DoneOnly(0))
                End Select
            Loop
        Catch ex As IOException
        Finally
            db.Dispose()
            client.Close()
        End Try
    End Sub

    Private ReadOnly Property Yukon As Boolean
        Get
            Return version >= &H72000000UI
        End Get
    End Property

    ' ---- packets ----
    Private Function ReadExact(n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = stream.Read(buf, got, n - got)
            If k = 0 Then Return Nothing
            got += k
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim all As New MemoryStream()
        Do
            Dim head = ReadExact(8)
            If head Is Nothing Then Return Nothing
            type = head(0)
            Dim body = ReadExact((CInt(head(2)) << 8 Or head(3)) - 8)
            If body Is Nothing Then Return Nothing
            all.Write(body, 0, body.Length)
            If (head(1) And 1) <> 0 Then Return all.ToArray()
        Loop
    End Function

    Private Sub Send(type As Byte, data As Byte())
        Const size = 4096 - 8
        Dim pos = 0
        Do
            Dim n = Math.Min(size, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim head As Byte() = {type, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, packetId, 0}
            packetId = CByte((packetId + 1) And 255)
            stream.Write(head, 0, 8)
            stream.Write(data, pos, n)
            pos += n
        Loop Until pos >= data.Length
    End Sub

    ' ---- login ----
    Private Function PreloginReply() As Byte()
        ' VERSION, ENCRYPTION = NOT_SUP (2), INSTOPT, MARS, terminator, then their data.
        Return {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                11, 0, 0, 0, 0, 0, 2, 0, 0}
    End Function

    ''' <summary>
    ''' No user name or password in the LOGIN7 record is checked, so every login is acknowledged.
    ''' The database is reported as switched to test1 whatever database was asked for. SQL Server
    ''' checks the credentials and rejects a failed login with error 18456.
    ''' </summary>
    Private Function LoginReply(msg As Byte()) As Byte()
        version = BitConverter.ToUInt32(msg, 4)
        Console.WriteLine("login, TDS " & version.ToString("X8"))
        Dim body As New MemoryStream()
        Dim b As New BinaryWriter(body)
        b.Write(CByte(1))
        b.Write(CByte(version >> 24)) : b.Write(CByte((version >> 16) And 255))
        b.Write(CByte((version >> 8) And 255)) : b.Write(CByte(version And 255))
        WriteBVarchar(b, "SQL Server stand-in")
        b.Write(New Byte() {11, 0, 0, 0})
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&HE3)) ' ENVCHANGE database
        Dim env As New MemoryStream()
        Dim e As New BinaryWriter(env)
        e.Write(CByte(1)) : WriteBVarchar(e, "test1") : WriteBVarchar(e, "master")
        w.Write(CUShort(env.Length)) : w.Write(env.ToArray())
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) ' ENVCHANGE collation: string parameters need it
        w.Write(New Byte() {7, 5}) : w.Write(Collation) : w.Write(CByte(0))
        w.Write(CByte(&HAD)) : w.Write(CUShort(body.Length)) : w.Write(body.ToArray())
        WriteDone(w, &HFD, 0, 0)
        Return ms.ToArray()
    End Function

    ' ---- requests ----
    Private Function Batch(msg As Byte()) As Byte()
        Dim start = If(Yukon, BitConverter.ToInt32(msg, 0), 0)
        Return Execute(Encoding.Unicode.GetString(msg, start, msg.Length - start), New List(Of KeyValuePair(Of String, Object)), False)
    End Function

    Private Function Rpc(msg As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(msg))
        If Yukon Then r.BaseStream.Position = r.ReadInt32()
        Dim nameLen = r.ReadUInt16()
        Dim proc As String
        If nameLen = &HFFFF Then
            proc = If(r.ReadUInt16() = 10, "sp_executesql", "?")
        Else
            proc = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2))
        End If
        r.ReadUInt16() ' option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        Try
            While r.BaseStream.Position < r.BaseStream.Length
                Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte() ' status
                values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
            End While
        Catch ex As NotSupportedException
            Return ErrorReply(ex.Message, True)
        End Try
        ' Only sp_executesql is run, and any other procedure name gets this error. SQL Server runs
        ' any stored procedure by name, including system ones such as sp_prepexec.
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            Return ErrorReply("Could not find stored procedure '" & proc & "'.", True)
        End If
        ' First value is the statement, the second declares the parameters; the rest are bound.
        Return Execute(CStr(values(0).Value), values.Skip(2).ToList(), True)
    End Function

    ''' <summary>Reads one TYPE_INFO and its value from an RPC parameter.</summary>
    Private Function ReadValue(r As BinaryReader) As Object
        Dim t = r.ReadByte()
        Select Case t
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CLng(r.ReadByte())
            Case &H32 : Return r.ReadByte() <> 0
            Case &H34 : Return CLng(r.ReadInt16())
            Case &H38 : Return CLng(r.ReadInt32())
            Case &H7F : Return r.ReadInt64()
            Case &H3B : Return CDbl(r.ReadSingle())
            Case &H3E : Return r.ReadDouble()
            Case &H3D : Return ToDate(r.ReadBytes(8))
            Case &H3A : Return ToDate(r.ReadBytes(4))
            Case &H3C : Return ToMoney(r.ReadBytes(8))
            Case &H7A : Return ToMoney(r.ReadBytes(4))
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24
                r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim d = r.ReadBytes(n)
                Select Case t
                    Case &H26 : Return If(n = 1, CLng(d(0)), If(n = 2, CLng(BitConverter.ToInt16(d, 0)), If(n = 4, CLng(BitConverter.ToInt32(d, 0)), BitConverter.ToInt64(d, 0))))
                    Case &H68 : Return d(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                    Case &H6F : Return ToDate(d)
                    Case &H6E : Return ToMoney(d)
                    Case Else : Return New Guid(d).ToString()
                End Select
            Case &H6A, &H6C
                r.ReadByte() : r.ReadByte()
                Dim scale = r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim sign = r.ReadByte()
                Dim d = r.ReadBytes(n - 1)
                Dim v As Decimal = 0
                For i = d.Length - 1 To 0 Step -1
                    v = v * 256 + d(i)
                Next
                ' Decimal and numeric parameters come back as Double, so digits beyond double
                ' precision are lost; SQL Server keeps their exact scaled value.
                Return CDbl(If(sign = 1, v, -v) / CDec(Math.Pow(10, scale)))
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim max = r.ReadUInt16()
                Dim text = t <> &HA5 AndAlso t <> &HAD
                If text Then r.ReadBytes(5)
                Dim d As Byte()
                If max = &HFFFF Then
                    d = ReadPlp(r)
                Else
                    Dim n = r.ReadUInt16()
                    d = If(n = &HFFFF, Nothing, r.ReadBytes(n))
                End If
                If d Is Nothing Then Return DBNull.Value
                If Not text Then Return d
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(d), Encoding.Latin1.GetString(d))
            Case &H63, &H23, &H22
                r.ReadInt32()
                If t <> &H22 Then r.ReadBytes(5)
                Dim n = r.ReadInt32()
                If n < 0 Then Return DBNull.Value
                Dim d = r.ReadBytes(n)
                Return If(t = &H63, Encoding.Unicode.GetString(d), If(t = &H23, CObj(Encoding.Latin1.GetString(d)), d))
        End Select
        Throw New NotSupportedException("Parameter type 0x" & t.ToString("X2") & " is not supported.")
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Byte()
        If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = r.ReadInt32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(r.ReadBytes(n), 0, n)
        Loop
    End Function

    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Private Shared Function ToDate(d As Byte()) As DateTime
        If d.Length = 4 Then Return Epoch.AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
        Return Epoch.AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0))
    End Function

    Private Shared Function ToMoney(d As Byte()) As Double
        If d.Length = 4 Then Return BitConverter.ToInt32(d, 0) / 10000.0
        Return ((CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4)) / 10000.0
    End Function

    ''' <summary>
    ''' SQL Server matches parameter names without regard to case; SQLite does not, so every
    ''' @name outside quotes is lowered, and so are the bound names.
    ''' </summary>
    Private Shared Function Translate(sql As String) As String
        Return Regex.Replace(sql, "'(?:[^']|'')*'|\[[^\]]*\]|@\w+", Function(m) If(m.Value.StartsWith("@"), m.Value.ToLowerInvariant(), m.Value))
    End Function

    Private Function Execute(sql As String, values As List(Of KeyValuePair(Of String, Object)), rpc As Boolean) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        Dim doneTok As Byte = If(rpc, &HFF, &HFD)
        Try
            Using cmd = db.CreateCommand()
                cmd.CommandText = Translate(sql)
                For Each v In values
                    cmd.Parameters.AddWithValue(v.Key.ToLowerInvariant(), v.Value)
                Next
                Dim affected As Integer
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then WriteResult(w, rd, doneTok)
                    Loop While rd.NextResult()
                    affected = rd.RecordsAffected
                End Using
                WriteDone(w, doneTok, If(affected >= 0, &H10, 0), Math.Max(affected, 0), &HC3)
            End Using
        Catch ex As SqliteException
            WriteError(w, ex.Message)
            WriteDone(w, doneTok, 2, 0)
        End Try
        If rpc Then
            w.Write(CByte(&H79)) : w.Write(0)
            WriteDone(w, &HFE, 0, 0)
        End If
        Return ms.ToArray()
    End Function

    Private Function ErrorReply(message As String, rpc As Boolean) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        WriteError(w, message)
        WriteDone(w, If(rpc, &HFE, &HFD), 2, 0)
        Return ms.ToArray()
    End Function

    Private Function DoneOnly(status As Integer) As Byte()
        Dim ms As New MemoryStream()
        WriteDone(New BinaryWriter(ms), &HFD, status, 0)
        Return ms.ToArray()
    End Function

    ' ---- tokens ----
    Private Shared Sub WriteBVarchar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub WriteDone(w As BinaryWriter, token As Byte, status As Integer, count As Long, Optional curCmd As Integer = 0)
        ' SqlClient takes the count as rows affected unless the command is a SELECT (0xC1).
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(curCmd))
        If Yukon Then w.Write(count) Else w.Write(CInt(count))
    End Sub

    Private Sub WriteError(w As BinaryWriter, message As String)
        Dim ms As New MemoryStream()
        Dim e As New BinaryWriter(ms)
        ' Every error goes out as number 50000, state 1, severity 16, with the SQLite message
        ' text. SQL Server sends its own number for each error, such as 2627 for a duplicate key,
        ' so client code testing SqlException.Number never sees those numbers here.
        e.Write(50000) : e.Write(CByte(1)) : e.Write(CByte(16))
        e.Write(CUShort(message.Length)) : e.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarchar(e, "standin") : WriteBVarchar(e, "")
        If Yukon Then e.Write(1) Else e.Write(CUShort(1))
        w.Write(CByte(&HAA)) : w.Write(CUShort(ms.Length)) : w.Write(ms.ToArray())
    End Sub

    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}

    ''' <summary>Column kind from the declared type, else from the values SQLite returned.</summary>
    Private Shared Function Kind(decl As String, rows As List(Of Object()), i As Integer) As String
        decl = decl.ToLowerInvariant()
        Dim k = ""
        If decl.Contains("int") Then
            k = "int"
        ElseIf decl.Contains("bit") Then
            k = "bit"
        ElseIf decl.Contains("date") OrElse decl.Contains("time") Then
            Return "datetime"
        ElseIf decl.Contains("real") OrElse decl.Contains("floa") OrElse decl.Contains("doub") OrElse decl.Contains("dec") OrElse decl.Contains("num") OrElse decl.Contains("money") Then
            ' Decimal, numeric and money columns are sent as 8-byte float, so a client reads a
            ' Double rather than the decimal or money value SQL Server would send.
            Return "float"
        ElseIf decl.Contains("char") OrElse decl.Contains("text") OrElse decl.Contains("clob") Then
            k = "nvarchar"
        End If
        Dim first = rows.Select(Function(row) row(i)).FirstOrDefault(Function(v) Not IsDBNull(v))
        If k = "" Then
            If TypeOf first Is Double Then Return "float"
            If TypeOf first Is String Then k = "nvarchar"
            If TypeOf first Is Byte() Then Return "varbinary"
            If k = "" Then k = "int"
        End If
        If k = "int" AndAlso rows.Any(Function(row) TypeOf row(i) Is Long AndAlso (CLng(row(i)) > Integer.MaxValue OrElse CLng(row(i)) < Integer.MinValue)) Then Return "bigint"
        If k = "nvarchar" AndAlso rows.Any(Function(row) TypeOf row(i) Is String AndAlso CStr(row(i)).Length > 4000) Then Return "nvarcharmax"
        Return k
    End Function

    Private Sub WriteResult(w As BinaryWriter, rd As SqliteDataReader, doneTok As Byte)
        Dim n = rd.FieldCount
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim vals(n - 1) As Object
            rd.GetValues(vals)
            rows.Add(vals)
        End While
        Dim kinds(n - 1) As String
        For i = 0 To n - 1
            Dim decl As String
            Try
                decl = rd.GetDataTypeName(i)
            Catch ex As Exception
                decl = ""
            End Try
            kinds(i) = Kind(If(decl, ""), rows, i)
            If kinds(i) = "nvarcharmax" AndAlso Not Yukon Then kinds(i) = "nvarchar"
        Next
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i = 0 To n - 1
            If Yukon Then w.Write(0) Else w.Write(CUShort(0))
            w.Write(CUShort(1)) ' nullable
            Select Case kinds(i)
                Case "int" : w.Write(New Byte() {&H26, 4})
                Case "bigint" : w.Write(New Byte() {&H26, 8})
                Case "float" : w.Write(New Byte() {&H6D, 8})
                Case "bit" : w.Write(New Byte() {&H68, 1})
                Case "datetime" : w.Write(New Byte() {&H6F, 8})
                Case "varbinary" : w.Write(CByte(&HA5)) : w.Write(CUShort(8000))
                Case "nvarcharmax" : w.Write(CByte(&HE7)) : w.Write(CUShort(&HFFFF)) : w.Write(Collation)
                Case Else : w.Write(CByte(&HE7)) : w.Write(CUShort(8000)) : w.Write(Collation)
            End Select
            WriteBVarchar(w, rd.GetName(i))
        Next
        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1
                WriteCell(w, kinds(i), row(i))
            Next
        Next
        WriteDone(w, doneTok, &H11, rows.Count, &HC1)
    End Sub

    Private Shared Sub WriteCell(w As BinaryWriter, kind As String, v As Object)
        ' A value that fails to convert is sent as NULL without any error. SQL Server never holds
        ' such a value in a typed column and raises a conversion error when one is offered.
        Try
            If Not IsDBNull(v) Then
                Select Case kind
                    Case "int" : Dim x = Convert.ToInt32(v, CultureInfo.InvariantCulture) : w.Write(CByte(4)) : w.Write(x) : Return
                    Case "bigint" : Dim x = Convert.ToInt64(v, CultureInfo.InvariantCulture) : w.Write(CByte(8)) : w.Write(x) : Return
                    Case "float" : Dim x = Convert.ToDouble(v, CultureInfo.InvariantCulture) : w.Write(CByte(8)) : w.Write(x) : Return
                    Case "bit" : Dim x = Convert.ToInt64(v, CultureInfo.InvariantCulture) <> 0 : w.Write(CByte(1)) : w.Write(x) : Return
                    Case "datetime"
                        ' A datetime value that SQLite holds as anything but text, such as a
                        ' number, is sent as 1900-01-01 midnight rather than the moment it stores.
                        Dim d = If(TypeOf v Is String, DateTime.Parse(CStr(v), CultureInfo.InvariantCulture), New DateTime(1900, 1, 1))
                        w.Write(CByte(8)) : w.Write((d.Date - Epoch).Days)
                        w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))) : Return
                    Case "varbinary"
                        Dim b = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(v.ToString()))
                        w.Write(CUShort(Math.Min(b.Length, 8000))) : w.Write(b, 0, Math.Min(b.Length, 8000)) : Return
                    Case "nvarcharmax"
                        Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
                        w.Write(CULng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0) : Return
                    Case Else
                        Dim s = Convert.ToString(v, CultureInfo.InvariantCulture)
                        If s.Length > 4000 Then s = s.Substring(0, 4000)
                        w.Write(CUShort(s.Length * 2)) : w.Write(Encoding.Unicode.GetBytes(s)) : Return
                End Select
            End If
        Catch ex As FormatException
        Catch ex As OverflowException
        End Try
        ' NULL, or a value SQLite kept that the column's type cannot hold.
        If kind = "nvarcharmax" Then
            w.Write(&HFFFFFFFFFFFFFFFFUL)
        ElseIf kind = "nvarchar" OrElse kind = "varbinary" Then
            w.Write(CUShort(&HFFFF))
        Else
            w.Write(CByte(0))
        End If
    End Sub
End Class
