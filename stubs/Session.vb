' SQL Server stand-in (not SQL Server): one client connection, from pre-login to its last request, with the
' PostgreSQL connection that its login opened.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports Npgsql

Public Class Session
    Private ReadOnly Client As TcpClient
    Private ReadOnly Stream As NetworkStream
    Private Postgres As NpgsqlConnection
    Private PacketSize As Integer = 4096

    Private Const DoneMore As Short = &H1, DoneError As Short = &H2, DoneCount As Short = &H10

    Public Sub New(client As TcpClient)
        Me.Client = client
        client.NoDelay = True
        Stream = client.GetStream()
    End Sub

    Public Shared Function ConnectionString(login As String, password As String, database As String) As String
        Return New NpgsqlConnectionStringBuilder With {
            .Host = "127.0.0.1", .Port = CInt(PostgresPort), .Username = login.ToLowerInvariant(), .Password = password,
            .Database = database.ToLowerInvariant(), .SearchPath = "dbo,public"}.ConnectionString
    End Function

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(message) Then Exit Do
                    Case &H1 : Execute(Encoding.Unicode.GetString(message, HeadersLength(message), message.Length - HeadersLength(message)), Nothing)
                    Case &H3 : Rpc(message)
                    Case &HE : Transaction(message)
                    ' An attention gets a DONE with the attention flag and cancels nothing,
                    ' because each request here has already run to its end before the next message
                    ' is read; SQL Server would stop the batch in progress.
                    Case &H6 : Send(Done(&H20, 0))
                End Select
            Loop
        Catch ex As IOException
        Finally
            Postgres?.Dispose()
            Client.Close()
        End Try
    End Sub

    ' --- Packets -----------------------------------------------------------------------------------------

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header) Then Return Nothing
            type = header(0)
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadExactly(body) Then Return Nothing
            message.Write(body)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadExactly(buffer As Byte()) As Boolean
        Dim read = 0
        While read < buffer.Length
            Dim n = Stream.Read(buffer, read, buffer.Length - read)
            If n = 0 Then Return False
            read += n
        End While
        Return True
    End Function

    Private Sub Send(payload As Byte())
        Dim offset = 0, packet As Byte = 1
        Do
            Dim size = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last = offset + size = payload.Length
            Dim length = size + 8
            Stream.Write({4, If(last, 1, 0), CByte(length >> 8), CByte(length And 255), 0, 0, packet, 0})
            Stream.Write(payload, offset, size)
            offset += size
            packet = CByte((packet + 1) And 255)
            If last Then Exit Do
        Loop
    End Sub

    ' --- Pre-login and login ---------------------------------------------------------------------------------

    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported, so the login comes in clear), INSTOPT, THREADID, MARS.
        Dim data As Byte()() = {New Byte() {16, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim table As New MemoryStream, values As New MemoryStream
        Dim offset = data.Length * 5 + 1
        For i = 0 To data.Length - 1
            table.Write({CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(data(i).Length)})
            values.Write(data(i))
            offset += data(i).Length
        Next
        table.WriteByte(&HFF)
        table.Write(values.ToArray())
        Send(table.ToArray())
    End Sub

    Private Function Login(message As Byte()) As Boolean
        PacketSize = BitConverter.ToInt32(message, 8)
        Dim user = LoginText(message, 40)
        Dim password = LoginText(message, 44, True)
        Dim database = LoginText(message, 68)
        If database = "" Then database = "master"
        Try
            Postgres = New NpgsqlConnection(ConnectionString(user, password, database))
            Postgres.Open()
        Catch ex As NpgsqlException
            Dim reply As New MemoryStream
            WriteError(reply, 18456, 14, $"Login failed for user '{user}'.")
            reply.Write(Done(DoneError, 0))
            Send(reply.ToArray())
            Return False
        End Try
        Dim tokens As New MemoryStream
        tokens.Write(EnvChange(1, BVarChar(database), BVarChar("master")))
        tokens.Write(EnvChange(7, {5, 9, 4, &HD0, 0, &H34}, {0}))
        tokens.Write(EnvChange(4, BVarChar(PacketSize.ToString()), BVarChar("4096")))
        Dim ack As New MemoryStream
        ack.Write({1, &H74, 0, 0, 4})
        ack.Write(BVarChar("Microsoft SQL Server"))
        ack.Write({16, 0, 0, 0})
        tokens.WriteByte(&HAD)
        tokens.Write(BitConverter.GetBytes(CShort(ack.Length)))
        tokens.Write(ack.ToArray())
        tokens.Write(Done(0, 0))
        Send(tokens.ToArray())
        Return True
    End Function

    ''' <summary>A text of the login record; the password's bytes are un-scrambled as the protocol prescribes.</summary>
    Private Shared Function LoginText(message As Byte(), field As Integer, Optional password As Boolean = False) As String
        Dim offset = BitConverter.ToUInt16(message, field), length = BitConverter.ToUInt16(message, field + 2) * 2
        Dim bytes = message.Skip(offset).Take(length).ToArray()
        If password Then
            For i = 0 To bytes.Length - 1
                Dim b = bytes(i) Xor &HA5
                bytes(i) = CByte(((b And &HF) << 4) Or (b >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(bytes)
    End Function

    Private Shared Function EnvChange(type As Byte, newValue As Byte(), oldValue As Byte()) As Byte()
        Dim body = {type}.Concat(newValue).Concat(oldValue).ToArray()
        Return {CByte(&HE3)}.Concat(BitConverter.GetBytes(CShort(body.Length))).Concat(body).ToArray()
    End Function

    Private Shared Function BVarChar(text As String) As Byte()
        Return {CByte(text.Length)}.Concat(Encoding.Unicode.GetBytes(text)).ToArray()
    End Function

    ' --- Requests ---------------------------------------------------------------------------------------

    Private Shared Function HeadersLength(message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    ''' <summary>sp_executesql: the statement, the declarations, then the values, each put in as an untyped literal.</summary>
    Private Sub Rpc(message As Byte())
        Dim r As New BinaryReader(New MemoryStream(message), Encoding.Unicode)
        r.BaseStream.Position = HeadersLength(message)
        Dim nameLength = r.ReadUInt16()
        If nameLength = &HFFFF Then r.ReadUInt16() Else r.ReadChars(nameLength)
        r.ReadUInt16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < message.Length
            Dim name = New String(r.ReadChars(r.ReadByte()))
            r.ReadByte()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        Dim parameters = values.Skip(2).ToDictionary(Function(p) p.Key, Function(p) p.Value, StringComparer.OrdinalIgnoreCase)
        Execute(CStr(values(0).Value), parameters)
    End Sub

    ''' <summary>
    ''' A transaction manager request: begin (5), commit (7) or roll back (8), each as the same statement in PostgreSQL,
    ''' which answers these with a notice at most, never an error.
    ''' </summary>
    Private Sub Transaction(message As Byte())
        Dim request = BitConverter.ToUInt16(message, HeadersLength(message))
        Dim descriptor = {CByte(8)}.Concat(BitConverter.GetBytes(CLng(Postgres.ProcessID))).ToArray()
        Using command As New NpgsqlCommand(If(request = 5, "begin", If(request = 7, "commit", "rollback")), Postgres)
            command.ExecuteNonQuery()
        End Using
        Dim reply As New MemoryStream
        If request = 5 Then reply.Write(EnvChange(8, descriptor, {0})) Else reply.Write(EnvChange(If(request = 7, CByte(9), CByte(10)), {0}, descriptor))
        reply.Write(Done(0, 0))
        Send(reply.ToArray())
    End Sub

    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26, &H6D, &H6F ' INTN, FLTN, DATETIMN
                r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return Nothing
                If type = &H6D Then Return If(length = 8, r.ReadDouble(), CDbl(r.ReadSingle()))
                If type = &H6F Then Return New DateTime(1900, 1, 1).AddDays(r.ReadInt32()).AddMilliseconds(r.ReadUInt32() * 10 / 3)
                Return If(length = 1, CLng(r.ReadByte()), If(length = 2, r.ReadInt16(), If(length = 4, r.ReadInt32(), r.ReadInt64())))
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim maxLength = r.ReadUInt16()
                r.ReadBytes(5)
                If maxLength <> &HFFFF Then
                    Dim length = r.ReadUInt16()
                    Return If(length = &HFFFF, Nothing, Encoding.Unicode.GetString(r.ReadBytes(length)))
                End If
                If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
                Dim text As New MemoryStream
                Do
                    Dim chunk = r.ReadUInt32()
                    If chunk = 0 Then Exit Do
                    text.Write(r.ReadBytes(CInt(chunk)))
                Loop
                Return Encoding.Unicode.GetString(text.ToArray())
        End Select
        ' Only the parameter types in the cases above are read: integers, floats, datetimes and
        ' Unicode text. A decimal, bit or any other parameter throws NotSupportedException here,
        ' where SQL Server would accept it.
        Throw New NotSupportedException("parameter type " & type)
    End Function

    ''' <summary>Runs a batch; parameters, when given, stand in it as untyped literals, so PostgreSQL converts them to the column's type.</summary>
    Private Sub Execute(sql As String, parameters As Dictionary(Of String, Object))
        If parameters IsNot Nothing Then
            sql = Text.RegularExpressions.Regex.Replace(sql, "'(?:[^']|'')*'|@\w+",
                Function(m) If(m.Value.StartsWith("@") AndAlso parameters.ContainsKey(m.Value), LiteralOf(parameters(m.Value)), m.Value))
        End If
        Dim reply As New MemoryStream
        Dim names As New Dictionary(Of String, String)
        Try
            For Each statement In Translate(sql, names)
                Using command As New NpgsqlCommand(statement, Postgres), reader = command.ExecuteReader()
                    If reader.FieldCount > 0 Then
                        reply.Write(WriteResult(reader, names))
                    Else
                        reader.Close()
                        reply.Write(Done(DoneMore Or DoneCount, Math.Max(reader.RecordsAffected, 0)))
                    End If
                End Using
            Next
            reply.Write(Done(0, 0))
        Catch ex As PostgresException
            ' Every PostgreSQL error reaches SqlClient as number 50000, severity 16, with
            ' PostgreSQL's message text. A check or key violation therefore does not carry the
            ' error number SQL Server would give it, and code that tests SqlException.Number sees
            ' 50000.
            WriteError(reply, 50000, 16, ex.MessageText)
            reply.Write(Done(DoneError, 0))
        End Try
        Send(reply.ToArray())
    End Sub

    Private Shared Function LiteralOf(value As Object) As String
        If value Is Nothing Then Return "NULL"
        If TypeOf value Is DateTime Then Return Quote(CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture))
        Return Quote(Convert.ToString(value, CultureInfo.InvariantCulture))
    End Function

    ' --- Replies ----------------------------------------------------------------------------------------

    Private Shared Function Done(status As Short, count As Long) As Byte()
        Return {CByte(&HFD)}.Concat(BitConverter.GetBytes(status)).Concat({0, 0}).Concat(BitConverter.GetBytes(count)).ToArray()
    End Function

    Private Shared Sub WriteError(reply As MemoryStream, number As Integer, severity As Byte, text As String)
        Dim body As New MemoryStream
        body.Write(BitConverter.GetBytes(number))
        body.Write({1, severity})
        body.Write(BitConverter.GetBytes(CShort(text.Length)))
        body.Write(Encoding.Unicode.GetBytes(text))
        body.Write({0, 0, 0, 0, 0, 0})
        reply.WriteByte(&HAA)
        reply.Write(BitConverter.GetBytes(CShort(body.Length)))
        reply.Write(body.ToArray())
    End Sub

    ''' <summary>COLMETADATA, the rows and DONE. Decimals take the largest scale among the column's values.</summary>
    Private Shared Function WriteResult(reader As NpgsqlDataReader, names As Dictionary(Of String, String)) As Byte()
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            rows.Add(row)
        End While
        Dim result As New MemoryStream
        Dim w As New BinaryWriter(result, Encoding.Unicode)
        w.Write(CByte(&H81))
        w.Write(CShort(reader.FieldCount))
        Dim kinds(reader.FieldCount - 1) As Type, scales(reader.FieldCount - 1) As Integer
        For i = 0 To reader.FieldCount - 1
            kinds(i) = reader.GetFieldType(i)
            w.Write(0)
            w.Write(CShort(1))
            Select Case kinds(i)
                Case GetType(Short), GetType(Integer), GetType(Long)
                    w.Write({CByte(&H26), CByte(Runtime.InteropServices.Marshal.SizeOf(kinds(i)))})
                Case GetType(Decimal)
                    Dim column = i
                    scales(i) = rows.Select(Function(row) If(TypeOf row(column) Is Decimal, (Decimal.GetBits(CDec(row(column)))(3) >> 16) And 255, 0)).DefaultIfEmpty(0).Max()
                    ' Decimal columns are always described with precision 38 and the largest scale
                    ' found among the returned rows, and an empty result gives scale 0. SQL Server
                    ' instead reports the column's declared precision and scale.
                    w.Write({CByte(&H6C), CByte(17), CByte(38), CByte(scales(i))})
                Case GetType(Double), GetType(Single)
                    w.Write({CByte(&H6D), CByte(8)})
                Case GetType(DateTime)
                    w.Write({CByte(&H6F), CByte(8)})
                Case GetType(Boolean)
                    w.Write({CByte(&H68), CByte(1)})
                Case Else
                    ' Any other field type, such as a GUID or a byte array, goes out as nvarchar
                    ' text made by Convert.ToString. SqlClient then reads a string where SQL
                    ' Server would send the column's own type.
                    kinds(i) = GetType(String)
                    w.Write(CByte(&HE7))
                    w.Write(CShort(8000))
                    w.Write({CByte(9), CByte(4), CByte(&HD0), CByte(0), CByte(&H34)})
            End Select
            Dim name = reader.GetName(i)
            If name = "?column?" Then name = ""
            If names.ContainsKey(name) Then name = names(name)
            w.Write(BVarChar(name))
        Next
        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                Dim value = row(i)
                If TypeOf value Is DBNull Then
                    If kinds(i) Is GetType(String) Then w.Write(&HFFFFUS) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(i)
                    Case GetType(Short), GetType(Integer), GetType(Long)
                        w.Write(CByte(Runtime.InteropServices.Marshal.SizeOf(kinds(i))))
                        If kinds(i) Is GetType(Short) Then w.Write(CShort(value)) Else If kinds(i) Is GetType(Integer) Then w.Write(CInt(value)) Else w.Write(CLng(value))
                    Case GetType(Decimal)
                        Dim digits = BigInteger.Parse(Math.Abs(CDec(value)).ToString("F" & scales(i), CultureInfo.InvariantCulture).Replace(".", ""))
                        Dim bytes = digits.ToByteArray()
                        ReDim Preserve bytes(15)
                        w.Write(CByte(17))
                        w.Write(CByte(If(CDec(value) < 0, 0, 1)))
                        w.Write(bytes)
                    Case GetType(Double), GetType(Single)
                        w.Write(CByte(8))
                        w.Write(CDbl(value))
                    Case GetType(DateTime)
                        Dim moment = CDate(value)
                        w.Write(CByte(8))
                        w.Write(CInt((moment.Date - New DateTime(1900, 1, 1)).TotalDays))
                        w.Write(CUInt(Math.Round(moment.TimeOfDay.TotalMilliseconds * 3 / 10)))
                    Case GetType(Boolean)
                        w.Write(CByte(1))
                        w.Write(CByte(If(CBool(value), 1, 0)))
                    Case Else
                        Dim text = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
                        w.Write(CUShort(text.Length))
                        w.Write(text)
                End Select
            Next
        Next
        w.Write(Done(DoneMore Or DoneCount, rows.Count))
        Return result.ToArray()
    End Function
End Class
