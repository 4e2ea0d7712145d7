' Stand-in for the FE database's SQL Server, which does not run on these machines: a small TDS
' server on 127.0.0.1 that opens a PostgreSQL connection for each login (same user, password and
' Initial Catalog) and hands each SQL batch on to it, with the few rewrites T-SQL needs there.
' Usage: TdsServer [port] [PostgreSQL host] [PostgreSQL port]   (defaults 1433, 127.0.0.1, 5432)
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Module TdsServer
    Private pgHost As String = "127.0.0.1"
    Private pgPort As Integer = 5432

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        If args.Length > 1 Then pgHost = args(1)
        If args.Length > 2 Then pgPort = Integer.Parse(args(2))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("TDS stand-in listening on 127.0.0.1:" & port & ", PostgreSQL at " & pgHost & ":" & pgPort)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>One client connection: PRELOGIN, LOGIN7, then SQL batches until the client leaves.</summary>
    Private Sub Serve(client As TcpClient)
        Dim pg As NpgsqlConnection = Nothing
        Dim packetSize As Integer = 4096
        Try
            Dim s As NetworkStream = client.GetStream()
            Do
                Dim type As Byte
                Dim msg As Byte() = ReadMessage(s, type)
                Dim reply As New MemoryStream
                Dim w As New BinaryWriter(reply, Encoding.Unicode)
                Select Case type
                    Case &H12 ' PRELOGIN: version 15.0, encryption not supported, so no TLS follows
                        Dim options As Byte()() = {New Byte() {15, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
                        Dim offset As Integer = options.Length * 5 + 1
                        For i As Integer = 0 To options.Length - 1
                            w.Write(New Byte() {CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length)})
                            offset += options(i).Length
                        Next
                        w.Write(CByte(&HFF))
                        For Each opt As Byte() In options
                            w.Write(opt)
                        Next
                    Case &H10 ' LOGIN7
                        Dim user As String = LoginField(msg, 40, False)
                        Dim database As String = LoginField(msg, 68, False)
                        Try
                            pg = New NpgsqlConnection(New NpgsqlConnectionStringBuilder With {
                                .Host = pgHost, .Port = pgPort, .Username = user, .Password = LoginField(msg, 44, True),
                                .Database = If(database = "", Nothing, database), .Pooling = False}.ConnectionString)
                            pg.Open()
                        Catch ex As Exception
                            WriteError(w, 18456, 14, "Login failed for user '" & user & "'. " & ex.Message)
                            WriteDone(w, 2, 0, 0)
                            Send(s, reply, packetSize)
                            Exit Do
                        End Try
                        Dim progName As Byte() = Encoding.Unicode.GetBytes("Microsoft SQL Server")
                        w.Write(CByte(&HAD))
                        w.Write(CUShort(1 + 4 + 1 + progName.Length + 4))
                        w.Write(New Byte() {1, &H74, 0, 0, 4, CByte(progName.Length \ 2)})
                        w.Write(progName)
                        w.Write(New Byte() {15, 0, 0, 0})
                        Dim requested As Integer = BitConverter.ToInt32(msg, 8)
                        WriteEnvChange(w, 1, pg.Database, "master")
                        WriteEnvChange(w, 4, requested.ToString(), packetSize.ToString())
                        WriteDone(w, 0, 0, 0)
                        Send(s, reply, packetSize)
                        packetSize = requested
                        Continue Do
                    Case &H1 ' SQL batch: ALL_HEADERS (its own length first), then the text
                        Dim headers As Integer = BitConverter.ToInt32(msg, 0)
                        RunBatch(w, pg, Encoding.Unicode.GetString(msg, headers, msg.Length - headers))
                    ' The attention is answered with a DONE, but nothing is cancelled, because the
                    ' batch before it has already run to its end on this thread; SQL Server stops
                    ' the running batch instead.
                    Case &H6 ' attention
                        WriteDone(w, &H20, 0, 0)
                    ' Any other request type gets error 50000 here, including RPC requests, which
                    ' SQL Server itself runs (parameterized queries sent through sp_executesql,
                    ' for one).
                    Case Else
                        WriteError(w, 50000, 16, "Request type " & type & " is not served by this stand-in.")
                        WriteDone(w, 2, 0, 0)
                End Select
                Send(s, reply, packetSize)
            Loop
        Catch ex As Exception ' the client left, or its connection broke: end this connection only
        Finally
            If pg IsNot Nothing Then pg.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads one message, joining its packets up to the one marked end of message.</summary>
    Private Function ReadMessage(s As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            s.ReadExactly(header, 0, 8)
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            s.ReadExactly(data, 0, data.Length)
            body.Write(data, 0, data.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    ''' <summary>Sends a tabular-result message split into packets of the negotiated size.</summary>
    Private Sub Send(s As Stream, reply As MemoryStream, packetSize As Integer)
        Dim data As Byte() = reply.ToArray()
        Dim chunk As Integer = packetSize - 8
        Dim packetId As Integer = 1
        Dim pos As Integer = 0
        Do
            Dim n As Integer = Math.Min(chunk, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            Dim total As Integer = n + 8
            s.Write(New Byte() {4, CByte(If(last, 1, 0)), CByte(total >> 8), CByte(total And &HFF), 0, 0, CByte(packetId And &HFF), 0}, 0, 8)
            s.Write(data, pos, n)
            pos += n
            packetId += 1
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

    ''' <summary>A LOGIN7 string field from its offset/length pair; the password is unscrambled.</summary>
    Private Function LoginField(msg As Byte(), pos As Integer, password As Boolean) As String
        Dim offset As Integer = BitConverter.ToUInt16(msg, pos)
        Dim bytes(BitConverter.ToUInt16(msg, pos + 2) * 2 - 1) As Byte
        Array.Copy(msg, offset, bytes, 0, bytes.Length)
        If password Then
            For i As Integer = 0 To bytes.Length - 1
                Dim b As Integer = bytes(i) Xor &HA5
                bytes(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(bytes)
    End Function

    ''' <summary>T-SQL that PostgreSQL reads otherwise: quoted aliases and date style 101.</summary>
    Private Function Rewrite(sql As String) As String
        sql = Regex.Replace(sql, "\bas\s+'([^']*)'", "as ""$1""", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\bConvert\s*\(\s*VARCHAR\s*\(\s*10\s*\)\s*,\s*([^,]+?)\s*,\s*101\s*\)", "to_char($1, 'MM/DD/YYYY')", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Runs a batch on PostgreSQL and writes its result as COLMETADATA, ROW and DONE.</summary>
    Private Sub RunBatch(w As BinaryWriter, pg As NpgsqlConnection, sql As String)
        Try
            Using cmd As New NpgsqlCommand(Rewrite(sql), pg), rdr As NpgsqlDataReader = cmd.ExecuteReader()
                If rdr.FieldCount = 0 Then
                    WriteDone(w, &H10, 0, Math.Max(rdr.RecordsAffected, 0))
                    Return
                End If
                Dim rows As New List(Of Object())
                Do While rdr.Read()
                    Dim values(rdr.FieldCount - 1) As Object
                    rdr.GetValues(values)
                    rows.Add(values)
                Loop
                w.Write(CByte(&H81))
                w.Write(CUShort(rdr.FieldCount))
                Dim kinds(rdr.FieldCount - 1) As Type
                Dim scales(rdr.FieldCount - 1) As Integer
                For i As Integer = 0 To rdr.FieldCount - 1
                    Dim t As Type = rdr.GetFieldType(i)
                    ' Each column goes out as an integer, decimal, datetime or Unicode string
                    ' column, whatever its PostgreSQL type: smallint and bigint become integer,
                    ' and every other type is sent as its invariant-culture text. SQL Server sends
                    ' each column with its own declared type.
                    kinds(i) = If(t Is GetType(Short) OrElse t Is GetType(Integer) OrElse t Is GetType(Long), GetType(Integer),
                               If(t Is GetType(Decimal) OrElse t Is GetType(DateTime), t, GetType(String)))
                    w.Write(0UI)
                    w.Write(CUShort(1)) ' nullable
                    If kinds(i) Is GetType(Integer) Then
                        w.Write(New Byte() {&H26, 4})
                    ElseIf kinds(i) Is GetType(Decimal) Then
                        For Each row As Object() In rows
                            ' The scale sent for the column is the largest scale among the
                            ' returned rows, so a column with no rows or only nulls gets scale 0;
                            ' SQL Server sends the column's declared scale instead.
                            If TypeOf row(i) Is Decimal Then scales(i) = Math.Max(scales(i), (Decimal.GetBits(CDec(row(i)))(3) >> 16) And &HFF)
                        Next
                        w.Write(New Byte() {&H6A, 17, 38, CByte(scales(i))})
                    ElseIf kinds(i) Is GetType(DateTime) Then
                        w.Write(New Byte() {&H6F, 8})
                    Else
                        w.Write(CByte(&HE7))
                        w.Write(CUShort(8000))
                        w.Write(New Byte() {9, 4, &HD0, 0, &H34}) ' collation: 1033, case-insensitive
                    End If
                    WriteBVarChar(w, rdr.GetName(i))
                Next
                For Each row As Object() In rows
                    w.Write(CByte(&HD1))
                    For i As Integer = 0 To row.Length - 1
                        WriteValue(w, kinds(i), scales(i), row(i))
                    Next
                Next
                WriteDone(w, &H10, &HC1, rows.Count)
            End Using
        Catch ex As Exception
            ' Every PostgreSQL failure, syntax errors included, comes back as error 50000 at
            ' severity 16, where SQL Server would give its own error number for the fault.
            WriteError(w, 50000, 16, ex.Message)
            WriteDone(w, 2, 0, 0)
        End Try
    End Sub

    Private Sub WriteValue(w As BinaryWriter, kind As Type, scale As Integer, value As Object)
        If value Is DBNull.Value Then
            If kind Is GetType(String) Then w.Write(UShort.MaxValue) Else w.Write(CByte(0))
        ElseIf kind Is GetType(Integer) Then
            w.Write(CByte(4))
            w.Write(Convert.ToInt32(value))
        ElseIf kind Is GetType(Decimal) Then
            Dim d As Decimal = CDec(value)
            Dim magnitude As Decimal = Math.Abs(d)
            For i As Integer = 1 To scale
                magnitude *= 10D
            Next
            Dim bits As Integer() = Decimal.GetBits(Decimal.Truncate(magnitude))
            w.Write(New Byte() {17, CByte(If(d < 0, 0, 1))})
            w.Write(bits(0))
            w.Write(bits(1))
            w.Write(bits(2))
            w.Write(0)
        ElseIf kind Is GetType(DateTime) Then
            Dim t As DateTime = CDate(value)
            w.Write(CByte(8))
            w.Write((t.Date - New DateTime(1900, 1, 1)).Days)
            w.Write(CUInt(Math.Round(t.TimeOfDay.TotalMilliseconds * 0.3)))
        Else
            Dim bytes As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture))
            w.Write(CUShort(bytes.Length))
            w.Write(bytes)
        End If
    End Sub

    Private Sub WriteBVarChar(w As BinaryWriter, text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub WriteEnvChange(w As BinaryWriter, type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        w.Write(type)
        WriteBVarChar(w, newValue)
        WriteBVarChar(w, oldValue)
    End Sub

    Private Sub WriteError(w As BinaryWriter, number As Integer, severity As Byte, message As String)
        Dim text As Byte() = Encoding.Unicode.GetBytes(message)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + text.Length + 1 + 1 + 4))
        w.Write(number)
        w.Write(New Byte() {1, severity})
        w.Write(CUShort(message.Length))
        w.Write(text)
        w.Write(New Byte() {0, 0})
        w.Write(0)
    End Sub

    Private Sub WriteDone(w As BinaryWriter, status As UShort, command As UShort, rowCount As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(command)
        w.Write(rowCount)
    End Sub
End Module
