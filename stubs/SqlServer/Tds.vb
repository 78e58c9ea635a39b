' Stand-in for SQL Server: the TDS 7.4 side (packets, PRELOGIN, LOGIN7, SQL batch, RPC
' sp_executesql, transaction-manager requests, bulk load), as Mono's managed SqlClient speaks it.
' Statements are handed to Engine (SqliteEngine.vb); this file only reads requests and writes tokens.
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text

Public Class TdsSession
    Private Const PacketSize As Integer = 4096
    ''' <summary>
    ''' The login and every string column carry these same collation bytes whatever the database or
    ''' column, where SQL Server sends each column's own collation.
    ''' </summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Private ReadOnly m_stream As NetworkStream
    Private ReadOnly m_dataDir As String
    Private m_engine As Engine
    Private m_out As New MemoryStream()
    Private m_w As BinaryWriter
    Private m_bulkTable As String

    Public Sub New(client As TcpClient, dataDir As String)
        m_stream = client.GetStream()
        m_dataDir = dataDir
        m_w = New BinaryWriter(m_out, Encoding.Unicode)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer, status As Integer
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H18) <> 0 AndAlso m_engine IsNot Nothing Then m_engine.Reset()
                Select Case type
                    Case &H12 : SendPrelogin()
                    Case &H10 : Login(msg)
                    Case &H1 : RunSql(msg)
                    Case &H3 : RunRpc(msg)
                    Case &HE : RunTransaction(msg)
                    Case &H7 : RunBulk(msg)
                    Case &H6 : WriteDone(&H20, 0, 0, &HFD) : Flush()
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If m_engine IsNot Nothing Then m_engine.Dispose()
            m_stream.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadExact(n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim r = m_stream.Read(buf, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim body As New MemoryStream()
        Dim first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim len = (CInt(h(2)) << 8) Or h(3)
            Dim p = ReadExact(len - 8)
            If p Is Nothing Then Return Nothing
            body.Write(p, 0, p.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return body.ToArray()
    End Function

    Private Sub Flush(Optional type As Byte = 4)
        Dim data = m_out.ToArray()
        Dim pos = 0, id As Byte = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            ' Header bytes 4 and 5 stay zero on every packet, where SQL Server puts the session's
            ' process id there.
            Dim h As Byte() = {type, If(last, CByte(1), CByte(0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, id, 0}
            m_stream.Write(h, 0, 8)
            m_stream.Write(data, pos, n)
            pos += n : id = CByte((id + 1) And &HFF)
            If last Then Exit Do
        Loop
        m_out.SetLength(0)
    End Sub

    ' ---- handshake ----

    Private Sub SendPrelogin()
        ' Options: VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator.
        Dim opts As Byte()() = {New Byte() {11, 0, 8, 52, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            m_w.Write(CByte(i)) : WriteBE16(offset) : WriteBE16(opts(i).Length)
            offset += opts(i).Length
        Next
        m_w.Write(CByte(&HFF))
        For Each o In opts : m_w.Write(o) : Next
        Flush()
    End Sub

    Private Sub Login(msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg))
        ' Only the database name is read from LOGIN7, so any user name and password log in, where
        ' SQL Server checks them and refuses a bad login with error 18456.
        Dim db = LoginString(msg, 68)
        Try
            m_engine = New Engine(m_dataDir, If(db = "", "master", db))
        Catch ex As SqlFault
            WriteError(ex.Number, ex.Message) : WriteDone(2, 0, 0, &HFD) : Flush()
            Return
        End Try
        WriteEnvChange(1, m_engine.Database, "master")
        ' Collation (type 7) is a B_VARBYTE pair.
        m_w.Write(CByte(&HE3)) : m_w.Write(CUShort(3 + Collation.Length)) : m_w.Write(CByte(7))
        m_w.Write(CByte(Collation.Length)) : m_w.Write(Collation) : m_w.Write(CByte(0))
        WriteEnvChange(2, "us_english", "")
        Dim prog = "Microsoft SQL Server"
        m_w.Write(CByte(&HAD)) : m_w.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4))
        m_w.Write(CByte(1)) : m_w.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarchar(prog) : m_w.Write(New Byte() {11, 0, 8, 52})
        ' The packet size is always announced as 4096, whatever size the client asked for in
        ' LOGIN7, where SQL Server normally grants the requested size.
        WriteEnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        WriteDone(0, 0, 0, &HFD)
        Flush()
    End Sub

    ' LOGIN7 keeps each string as an (offset, length in characters) pair at a fixed place.
    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(msg, at), len = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, off, len * 2)
    End Function

    ' ---- requests ----

    Private Shared Function SkipHeaders(msg As Byte()) As Integer
        Return CInt(BitConverter.ToUInt32(msg, 0))
    End Function

    Private Sub RunSql(msg As Byte())
        Dim start = SkipHeaders(msg)
        Dim sql = Encoding.Unicode.GetString(msg, start, msg.Length - start)
        Dim m = Text.RegularExpressions.Regex.Match(sql, "^\s*insert\s+bulk\s+(\S+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            ' Only the table name is kept; the column list and options after it are ignored, and
            ' the columns come from the COLMETADATA of the following bulk-load message.
            m_bulkTable = m.Groups(1).Value
            WriteDone(0, 0, 0, &HFD) : Flush()
            Return
        End If
        Execute(sql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), &HFD)
    End Sub

    Private Sub RunRpc(msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg), Encoding.Unicode)
        r.BaseStream.Position = SkipHeaders(msg)
        Dim nameLen = r.ReadUInt16()
        Dim procName = If(nameLen = &HFFFF, "#" & r.ReadUInt16(), New String(r.ReadChars(nameLen)))
        r.ReadUInt16()
        Dim values As New List(Of Object), names As New List(Of String)
        While r.BaseStream.Position < msg.Length
            Dim pname = New String(r.ReadChars(r.ReadByte()))
            ' The status flags are read but not used, so output parameters are never sent back as
            ' RETURNVALUE tokens, as SQL Server would send them.
            r.ReadByte()
            Dim ti = ReadTypeInfo(r)
            names.Add(pname) : values.Add(ReadValue(r, ti))
        End While
        ' Only sp_executesql, by name or by procedure id 10, is run; SQL Server also runs
        ' sp_prepare, sp_execute and stored procedures, where this stub answers error 2812 for
        ' every other procedure.
        If procName <> "#10" AndAlso procName.ToLowerInvariant() <> "sp_executesql" Then
            WriteError(2812, "Could not find stored procedure '" & procName & "'.") : WriteDone(2, 0, 0, &HFE) : Flush()
            Return
        End If
        Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' The first two parameters are the statement and its parameter declarations; the
        ' declarations are never parsed or checked against the values, where SQL Server rejects a
        ' mismatch.
        For i = 2 To names.Count - 1
            params(names(i)) = values(i)
        Next
        Execute(CStr(values(0)), params, &HFE)
    End Sub

    Private Sub Execute(sql As String, params As Dictionary(Of String, Object), doneToken As Integer)
        Dim ok = True
        Try
            m_engine.Execute(sql, params, AddressOf WriteResult)
        Catch ex As SqlFault
            WriteError(ex.Number, ex.Message) : ok = False
        Catch ex As Exception
            Console.Error.WriteLine(ex)
            WriteError(50000, ex.Message) : ok = False
        End Try
        If doneToken = &HFE Then
            m_w.Write(CByte(&H79)) : m_w.Write(If(ok, 0, 1))
        End If
        WriteDone(If(ok, 0, 2), 0, 0, doneToken)
        Flush()
    End Sub

    Private Sub RunTransaction(msg As Byte())
        Dim start = SkipHeaders(msg)
        Dim req = BitConverter.ToUInt16(msg, start)
        Try
            ' Only begin, commit and rollback do anything; other requests, such as a savepoint or
            ' a DTC request, get a plain DONE with no effect. The isolation level and name in a
            ' begin request are ignored.
            Select Case req
                Case 5 : m_engine.Begin() : WriteTranEnv(8, True)
                Case 7 : m_engine.Commit() : WriteTranEnv(9, False)
                Case 8 : m_engine.Rollback() : WriteTranEnv(10, False)
            End Select
            WriteDone(0, 0, 0, &HFD)
        Catch ex As Exception
            WriteError(3902, ex.Message) : WriteDone(2, 0, 0, &HFD)
        End Try
        Flush()
    End Sub

    Private Sub WriteTranEnv(kind As Byte, isBegin As Boolean)
        ' The transaction descriptor is the engine's session id, so every transaction on a
        ' connection reports the same descriptor, where SQL Server issues a new one for each
        ' transaction.
        Dim id = BitConverter.GetBytes(CLng(m_engine.SessionId))
        m_w.Write(CByte(&HE3)) : m_w.Write(CUShort(11))
        m_w.Write(kind)
        If isBegin Then
            m_w.Write(CByte(8)) : m_w.Write(id) : m_w.Write(CByte(0))
        Else
            m_w.Write(CByte(0)) : m_w.Write(CByte(8)) : m_w.Write(id)
        End If
    End Sub

    ' A bulk load is COLMETADATA then ROW tokens then DONE, for the table named in "insert bulk".
    Private Sub RunBulk(msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg), Encoding.Unicode)
        Dim names As New List(Of String), types As New List(Of TypeInfo), rows As New List(Of Object())
        Try
            While r.BaseStream.Position < msg.Length
                Dim token = r.ReadByte()
                If token = &H81 Then
                    Dim n = r.ReadUInt16()
                    For i = 1 To n
                        r.ReadUInt32() : r.ReadUInt16()
                        types.Add(ReadTypeInfo(r))
                        names.Add(New String(r.ReadChars(r.ReadByte())))
                    Next
                ElseIf token = &HD1 Then
                    Dim row(types.Count - 1) As Object
                    For i = 0 To types.Count - 1 : row(i) = ReadValue(r, types(i)) : Next
                    rows.Add(row)
                Else
                    Exit While
                End If
            End While
            Dim count = m_engine.BulkInsert(m_bulkTable, names, rows)
            WriteDone(&H10, &HC3, count, &HFD)
        Catch ex As Exception
            WriteError(If(TypeOf ex Is SqlFault, DirectCast(ex, SqlFault).Number, 4815), ex.Message) : WriteDone(2, 0, 0, &HFD)
        End Try
        Flush()
    End Sub

    ' ---- reading typed values (RPC parameters and bulk rows) ----

    Private Class TypeInfo
        Public Code As Byte, Len As Integer, Scale As Byte
    End Class

    Private Shared Function ReadTypeInfo(r As BinaryReader) As TypeInfo
        Dim t As New TypeInfo With {.Code = r.ReadByte()}
        Select Case t.Code
            Case &H30 : t.Len = 1
            Case &H32 : t.Len = 1
            Case &H34 : t.Len = 2
            Case &H38, &H3A, &H3B, &H7A : t.Len = 4
            Case &H3C, &H3D, &H3E, &H7F : t.Len = 8
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F : t.Len = r.ReadByte()
            Case &H37, &H3F, &H6A, &H6C : t.Len = r.ReadByte() : r.ReadByte() : t.Scale = r.ReadByte()
            Case &H28 : t.Len = 3
            Case &H29, &H2A, &H2B : t.Scale = r.ReadByte()
            Case &HA5, &HAD : t.Len = r.ReadUInt16()
            Case &HA7, &HAF, &HE7, &HEF : t.Len = r.ReadUInt16() : r.ReadBytes(5)
            Case &H22 : t.Len = r.ReadInt32()
            Case &H23, &H63 : t.Len = r.ReadInt32() : r.ReadBytes(5)
            Case &HF1 : If r.ReadByte() <> 0 Then Throw New SqlFault(8000, "XML schema collections are not supported")
                t.Len = &HFFFF
            Case Else : Throw New SqlFault(8000, "Unsupported TDS type 0x" & t.Code.ToString("X2"))
        End Select
        Return t
    End Function

    Private Shared Function ReadValue(r As BinaryReader, t As TypeInfo) As Object
        Dim bytes As Byte()
        Select Case t.Code
            Case &H30, &H32, &H34, &H38, &H3A, &H3B, &H7A, &H3C, &H3D, &H3E, &H7F
                bytes = r.ReadBytes(t.Len)
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF, &HF1
                If t.Len = &HFFFF Then
                    bytes = ReadPlp(r)
                Else
                    Dim n = r.ReadUInt16()
                    bytes = If(n = &HFFFF, Nothing, r.ReadBytes(n))
                End If
            Case &H22, &H23, &H63
                Dim n = r.ReadInt32()
                bytes = If(n = -1, Nothing, r.ReadBytes(n))
            Case Else
                Dim n = r.ReadByte()
                bytes = If(n = 0, Nothing, r.ReadBytes(n))
        End Select
        If bytes Is Nothing Then Return DBNull.Value
        Select Case t.Code
            Case &H30 : Return CLng(bytes(0))
            Case &H34 : Return CLng(BitConverter.ToInt16(bytes, 0))
            Case &H38 : Return CLng(BitConverter.ToInt32(bytes, 0))
            Case &H7F : Return BitConverter.ToInt64(bytes, 0)
            Case &H26
                Select Case bytes.Length
                    Case 1 : Return CLng(bytes(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(bytes, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(bytes, 0))
                    Case Else : Return BitConverter.ToInt64(bytes, 0)
                End Select
            Case &H32, &H68 : Return bytes(0) <> 0
            Case &H3B : Return CDbl(BitConverter.ToSingle(bytes, 0))
            Case &H3E : Return BitConverter.ToDouble(bytes, 0)
            Case &H6D : Return If(bytes.Length = 4, CDbl(BitConverter.ToSingle(bytes, 0)), BitConverter.ToDouble(bytes, 0))
            Case &H3C, &H7A, &H6E
                Dim v As Long = If(bytes.Length = 4, BitConverter.ToInt32(bytes, 0), (CLng(BitConverter.ToInt32(bytes, 0)) << 32) Or BitConverter.ToUInt32(bytes, 4))
                Return v / 10000D
            Case &H3D, &H3A, &H6F
                If bytes.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(bytes, 0)).AddMinutes(BitConverter.ToUInt16(bytes, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(bytes, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(bytes, 4) * 10 / 3.0))
            Case &H37, &H3F, &H6A, &H6C
                Dim mag As New BigInteger(bytes.Skip(1).Concat(New Byte() {0}).ToArray())
                Dim d = CDec(mag) / CDec(BigInteger.Pow(10, t.Scale))
                Return If(bytes(0) = 1, d, -d)
            Case &H24 : Return New Guid(bytes)
            Case &H28 : Return DateFromBytes(bytes, 0)
            Case &H29, &H2A, &H2B
                Dim tlen = If(t.Scale <= 2, 3, If(t.Scale <= 4, 4, 5))
                Dim ticks As Long = 0
                For i = tlen - 1 To 0 Step -1 : ticks = (ticks << 8) Or bytes(i) : Next
                Dim time = New TimeSpan(ticks * CLng(Math.Pow(10, 7 - t.Scale)))
                If t.Code = &H29 Then Return New DateTime(1900, 1, 1).Add(time)
                Return DateFromBytes(bytes, tlen).Add(time)
            Case &HA7, &HAF, &H23 : Return Ansi.GetString(bytes)
            Case &HE7, &HEF, &H63, &HF1 : Return Encoding.Unicode.GetString(bytes)
            Case Else : Return bytes
        End Select
    End Function

    Private Shared Function DateFromBytes(b As Byte(), at As Integer) As DateTime
        Return New DateTime(1, 1, 1).AddDays(b(at) Or (CInt(b(at + 1)) << 8) Or (CInt(b(at + 2)) << 16))
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Byte()
        Dim total = r.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = r.ReadInt32()
            If n = 0 Then Exit Do
            ms.Write(r.ReadBytes(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    ' ---- writing results ----

    Private Sub WriteResult(res As StmtResult)
        If res.Rows IsNot Nothing Then
            Dim rs = res.Rows
            Dim cols(rs.Names.Count - 1) As OutCol
            For i = 0 To cols.Length - 1
                Dim idx = i
                cols(i) = OutCol.Create(rs.Types(i), rs.Rows.Select(Function(row) row(idx)))
            Next
            m_w.Write(CByte(&H81)) : m_w.Write(CUShort(cols.Length))
            For i = 0 To cols.Length - 1
                m_w.Write(0UI) : m_w.Write(CUShort(&H9 Or If(rs.Identity(i), &H10, 0)))
                cols(i).WriteInfo(m_w)
                WriteBVarchar(rs.Names(i))
            Next
            For Each row In rs.Rows
                m_w.Write(CByte(&HD1))
                For i = 0 To cols.Length - 1 : cols(i).WriteValue(m_w, row(i)) : Next
            Next
            WriteDone(&H11, &HC1, rs.Rows.Count, &HFF)
        ElseIf res.Count >= 0 Then
            WriteDone(&H11, &HC3, res.Count, &HFF)
        End If
    End Sub

    Private Sub WriteDone(status As Integer, cmd As Integer, count As Long, token As Integer)
        m_w.Write(CByte(token)) : m_w.Write(CUShort(status)) : m_w.Write(CUShort(cmd)) : m_w.Write(count)
    End Sub

    Private Sub WriteError(number As Integer, text As String)
        Dim server = "127.0.0.1"
        m_w.Write(CByte(&HAA))
        ' Severity is always 16, state 1, the server name is fixed and the line number is always
        ' 1, where SQL Server reports the real severity, server name and line.
        m_w.Write(CUShort(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        m_w.Write(number) : m_w.Write(CByte(1)) : m_w.Write(CByte(16))
        m_w.Write(CUShort(text.Length)) : m_w.Write(text.ToCharArray())
        WriteBVarchar(server) : WriteBVarchar("") : m_w.Write(1)
    End Sub

    Private Sub WriteEnvChange(kind As Byte, newValue As String, oldValue As String)
        m_w.Write(CByte(&HE3)) : m_w.Write(CUShort(3 + (newValue.Length + oldValue.Length) * 2))
        m_w.Write(kind) : WriteBVarchar(newValue) : WriteBVarchar(oldValue)
    End Sub

    Private Sub WriteBVarchar(s As String)
        m_w.Write(CByte(s.Length)) : m_w.Write(s.ToCharArray())
    End Sub

    Private Sub WriteBE16(v As Integer)
        m_w.Write(CByte(v >> 8)) : m_w.Write(CByte(v And &HFF))
    End Sub

    ''' <summary>How one result column goes on the wire, chosen from its declared T-SQL type, or
    ''' from its values when none can be told (TSql.SelectTypes).</summary>
    Private Class OutCol
        Private Kind As String, Size As Integer, Prec As Integer, Scale As Integer, Plp As Boolean

        Public Shared Function Create(decl As String, values As IEnumerable(Of Object)) As OutCol
            Dim c As New OutCol()
            Dim t = TypeName.Parse(decl)
            c.Prec = t.P1 : c.Scale = t.P2
            Select Case t.Base
                Case "bigint" : c.Kind = "int" : c.Size = 8
                Case "int", "integer" : c.Kind = "int" : c.Size = 4
                Case "smallint" : c.Kind = "int" : c.Size = 2
                Case "tinyint" : c.Kind = "int" : c.Size = 1
                Case "bit", "boolean" : c.Kind = "bit"
                Case "decimal", "numeric"
                    c.Kind = "dec" : If c.Prec <= 0 Then c.Prec = 18
                    If c.Scale < 0 Then c.Scale = 0
                Case "money" : c.Kind = "money" : c.Size = 8
                Case "smallmoney" : c.Kind = "money" : c.Size = 4
                Case "float", "real", "double" : c.Kind = "float" : c.Size = If(t.Base = "real", 4, 8)
                Case "datetime", "smalldatetime" : c.Kind = "datetime"
                Case "datetime2", "datetimeoffset" : c.Kind = "datetime2"
                Case "date" : c.Kind = "date"
                Case "time" : c.Kind = "time"
                Case "uniqueidentifier" : c.Kind = "guid"
                Case "varchar", "char", "text" : c.Kind = "varchar" : c.Plp = t.P1 < 0 OrElse t.Base = "text"
                Case "nvarchar", "nchar", "ntext", "xml", "sysname" : c.Kind = "nvarchar" : c.Plp = t.P1 < 0 OrElse t.Base <> "nvarchar" AndAlso t.Base <> "nchar" AndAlso t.Base <> "sysname"
                Case "varbinary", "binary", "image", "rowversion", "timestamp" : c.Kind = "binary" : c.Plp = t.P1 < 0 OrElse t.Base = "image"
                Case Else : c.Infer(values)
            End Select
            If c.Kind = "varchar" OrElse c.Kind = "nvarchar" OrElse c.Kind = "binary" Then
                For Each v In values
                    If (TypeOf v Is String AndAlso CStr(v).Length > 4000) OrElse (TypeOf v Is Byte() AndAlso DirectCast(v, Byte()).Length > 8000) Then c.Plp = True
                Next
            End If
            Return c
        End Function

        Private Sub Infer(values As IEnumerable(Of Object))
            Kind = Nothing
            For Each v In values
                If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                Dim k As String
                If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then
                    k = If(CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue, "bigint", "int")
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single Then : k = "float"
                ElseIf TypeOf v Is Decimal Then : k = "dec"
                ElseIf TypeOf v Is Boolean Then : k = "bit"
                ElseIf TypeOf v Is DateTime Then : k = "datetime"
                ElseIf TypeOf v Is Guid Then : k = "guid"
                ElseIf TypeOf v Is Byte() Then : k = "binary"
                Else : k = "nvarchar"
                End If
                If Kind Is Nothing OrElse Kind = "int" AndAlso k = "bigint" OrElse (Kind = "int" OrElse Kind = "bigint") AndAlso k = "float" Then
                    Kind = k
                ElseIf Kind <> k AndAlso Not (Kind = "bigint" AndAlso k = "int") AndAlso Not (Kind = "float" AndAlso (k = "int" OrElse k = "bigint")) Then
                    Kind = "nvarchar"
                End If
            Next
            If Kind Is Nothing Then Kind = "int"
            If Kind = "bigint" Then Kind = "int" : Size = 8 Else Size = If(Kind = "int", 4, 8)
            If Kind = "dec" Then Prec = 38 : Scale = 10
            If Kind = "nvarchar" Then Plp = True
        End Sub

        Public Sub WriteInfo(w As BinaryWriter)
            Select Case Kind
                Case "int" : w.Write(CByte(&H26)) : w.Write(CByte(Size))
                Case "bit" : w.Write(CByte(&H68)) : w.Write(CByte(1))
                Case "dec" : w.Write(CByte(&H6A)) : w.Write(CByte(17)) : w.Write(CByte(Prec)) : w.Write(CByte(Scale))
                Case "money" : w.Write(CByte(&H6E)) : w.Write(CByte(Size))
                Case "float" : w.Write(CByte(&H6D)) : w.Write(CByte(Size))
                Case "datetime" : w.Write(CByte(&H6F)) : w.Write(CByte(8))
                ' Datetime2 and time columns are always described with scale 7, whatever the
                ' declared scale, and each value is written at that scale.
                Case "datetime2" : w.Write(CByte(&H2A)) : w.Write(CByte(7))
                Case "date" : w.Write(CByte(&H28))
                Case "time" : w.Write(CByte(&H29)) : w.Write(CByte(7))
                Case "guid" : w.Write(CByte(&H24)) : w.Write(CByte(16))
                Case "varchar", "nvarchar"
                    ' Non-MAX string and binary columns always declare 8000 bytes, where SQL
                    ' Server sends the column's declared length.
                    w.Write(CByte(If(Kind = "varchar", &HA7, &HE7))) : w.Write(CUShort(If(Plp, &HFFFF, 8000))) : w.Write(Collation)
                Case "binary" : w.Write(CByte(&HA5)) : w.Write(CUShort(If(Plp, &HFFFF, 8000)))
            End Select
        End Sub

        Public Sub WriteValue(w As BinaryWriter, v As Object)
            Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Select Case Kind
                Case "int", "float", "money", "bit", "guid", "datetime", "dec", "date", "datetime2", "time"
                    If isNull Then w.Write(CByte(0)) : Return
            End Select
            Select Case Kind
                Case "int"
                    w.Write(CByte(Size))
                    Dim l = Convert.ToInt64(Convert.ToDecimal(If(TypeOf v Is Boolean, If(CBool(v), 1, 0), v), inv))
                    Select Case Size
                        Case 1 : w.Write(CByte(l))
                        Case 2 : w.Write(CShort(l))
                        Case 4 : w.Write(CInt(l))
                        Case Else : w.Write(l)
                    End Select
                Case "bit" : w.Write(CByte(1)) : w.Write(CByte(If(ToBool(v), 1, 0)))
                Case "float"
                    w.Write(CByte(Size))
                    If Size = 4 Then w.Write(Convert.ToSingle(v, inv)) Else w.Write(Convert.ToDouble(v, inv))
                Case "money"
                    Dim l = CLng(Math.Round(Convert.ToDecimal(v, inv) * 10000D))
                    w.Write(CByte(Size))
                    If Size = 4 Then w.Write(CInt(l)) Else w.Write(CInt(l >> 32)) : w.Write(CUInt(l And &HFFFFFFFFL))
                Case "dec"
                    Dim d = Math.Round(Convert.ToDecimal(v, inv), Math.Min(Scale, 28), MidpointRounding.AwayFromZero)
                    Dim bits = Decimal.GetBits(d)
                    Dim mag = New BigInteger(CUInt(bits(0) And &HFFFFFFFFL)) + (New BigInteger(CUInt(bits(1) And &HFFFFFFFFL)) << 32) + (New BigInteger(CUInt(bits(2) And &HFFFFFFFFL)) << 64)
                    mag *= BigInteger.Pow(10, Scale - ((bits(3) >> 16) And &HFF))
                    Dim raw = mag.ToByteArray()
                    ' Every decimal value is written as 17 bytes, whatever the precision, where
                    ' SQL Server uses 5, 9, 13 or 17 bytes depending on the precision.
                    w.Write(CByte(17)) : w.Write(CByte(If(d < 0, 0, 1)))
                    Dim buf(15) As Byte
                    Array.Copy(raw, buf, Math.Min(16, raw.Length))
                    w.Write(buf)
                Case "datetime"
                    Dim dt = ToDate(v)
                    w.Write(CByte(8)) : w.Write(CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays))
                    w.Write(CUInt(Math.Round(dt.TimeOfDay.Ticks / 10000.0 * 0.3)))
                Case "datetime2", "date", "time"
                    Dim dt = ToDate(v)
                    w.Write(CByte(If(Kind = "date", 3, If(Kind = "time", 5, 8))))
                    If Kind <> "date" Then
                        Dim t = dt.TimeOfDay.Ticks
                        For i = 0 To 4 : w.Write(CByte((t >> (8 * i)) And &HFF)) : Next
                    End If
                    If Kind <> "time" Then
                        Dim days = CInt((dt.Date - New DateTime(1, 1, 1)).TotalDays)
                        w.Write(CByte(days And &HFF)) : w.Write(CByte((days >> 8) And &HFF)) : w.Write(CByte((days >> 16) And &HFF))
                    End If
                Case "guid"
                    w.Write(CByte(16))
                    w.Write(If(TypeOf v Is Guid, DirectCast(v, Guid), If(TypeOf v Is Byte(), New Guid(DirectCast(v, Byte())), New Guid(CStr(v)))).ToByteArray())
                Case Else
                    Dim b As Byte() = Nothing
                    If Not isNull Then
                        If Kind = "binary" Then
                            b = If(TypeOf v Is Byte(), DirectCast(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v, inv)))
                        Else
                            Dim s = If(TypeOf v Is Byte(), Encoding.UTF8.GetString(DirectCast(v, Byte())), If(TypeOf v Is Double, CDbl(v).ToString("R", inv), Convert.ToString(v, inv)))
                            b = If(Kind = "varchar", Ansi.GetBytes(s), Encoding.Unicode.GetBytes(s))
                        End If
                    End If
                    If Plp Then
                        If b Is Nothing Then w.Write(&HFFFFFFFFFFFFFFFFUL) : Return
                        w.Write(CULng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0)
                    Else
                        If b Is Nothing Then w.Write(CUShort(&HFFFF)) : Return
                        w.Write(CUShort(b.Length)) : w.Write(b)
                    End If
            End Select
        End Sub

        Private Shared Function ToBool(v As Object) As Boolean
            If TypeOf v Is Boolean Then Return CBool(v)
            If TypeOf v Is String Then Return CStr(v) = "1" OrElse CStr(v).ToLowerInvariant() = "true"
            Return Convert.ToDouble(v) <> 0
        End Function

        Private Shared Function ToDate(v As Object) As DateTime
            If TypeOf v Is DateTime Then Return CDate(v)
            Return DateTime.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Class
