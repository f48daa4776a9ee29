' Stand-in for SQL Server: one client connection, answered in TDS 7.4 from PostgreSQL.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Friend Class TdsSession
    Private Const Nullable As UShort = &H9US   ' nullable, updatability unknown
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' Latin1_General_CI_AS
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private Pg As NpgsqlConnection
    Private BulkTable As String

    ''' <summary>A result column: its name and whether it goes as INT (else NVARCHAR text).</summary>
    Private Structure Column
        Public Name As String
        Public IsInt As Boolean
    End Structure

    Public Sub New(ByVal client As TcpClient)
        Me.Client = client
        Net = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg As TdsReader = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Dim w As New BinaryWriter(New MemoryStream)
                Try
                    Select Case type
                        Case &H12 : Prelogin(w)
                        Case &H10 : Login(w)
                        Case &H1 : Batch(w, msg)
                        Case &H3 : Rpc(w, msg)
                        Case &H7 : BulkLoad(w, msg)
                        Case &H6 : Done(w, &HFD, &H20, 0)
                        Case Else : Throw New NotSupportedException("TDS message type " & type & " is not supported")
                    End Select
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                    w = New BinaryWriter(New MemoryStream)
                    ErrorToken(w, ex.Message)
                    Done(w, &HFD, &H2, 0)
                End Try
                Send(CType(w.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
        Finally
            If Pg IsNot Nothing Then Pg.Dispose()
            Client.Dispose()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadMessage(ByRef type As Byte) As TdsReader
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFull(header) Then Return Nothing
            type = header(0)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFull(data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return New TdsReader(body.ToArray())
    End Function

    Private Function ReadFull(ByVal buffer As Byte()) As Boolean
        Dim read As Integer = 0
        Do While read < buffer.Length
            Dim n As Integer = Net.Read(buffer, read, buffer.Length - read)
            If n = 0 Then Return False
            read += n
        Loop
        Return True
    End Function

    Private Sub Send(ByVal data As Byte())
        Dim offset As Integer = 0, packet As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            ' Packets are capped at 4096 bytes and no packet-size ENVCHANGE is ever sent, whereas
            ' SQL Server uses and confirms the packet size negotiated at login.
            Dim header As Byte() = {&H4, If(last, CByte(1), CByte(0)), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, packet, 0}
            Net.Write(header, 0, 8)
            Net.Write(data, offset, size)
            offset += size
            packet = CByte((packet + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub
#End Region

#Region "Messages"
    Private Sub Prelogin(ByVal w As BinaryWriter)
        ' Options VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, then their data.
        Dim options As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            w.Write({CByte(i), CByte(offset >> 8), CByte(offset And 255), CByte(0), CByte(options(i).Length)})
            offset += options(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each data As Byte() In options
            w.Write(data)
        Next
    End Sub

    Private Sub Login(ByVal w As BinaryWriter)
        Pg = New NpgsqlConnection(PgConnString)
        Pg.Open()
        ' The database is always reported as LOANS, whatever the login asked for, whereas SQL
        ' Server reports the database that the login actually opened.
        EnvChange(w, 1, Encoding.Unicode.GetBytes("LOANS"), True)
        EnvChange(w, 7, Collation, False)
        Dim ack As New BinaryWriter(New MemoryStream)
        ack.Write(CByte(1))
        ack.Write({CByte(&H74), CByte(0), CByte(0), CByte(4)})
        BVarChar(ack, "SQL Server stand-in")
        ack.Write({CByte(15), CByte(0), CByte(7), CByte(208)})
        Token(w, &HAD, ack)
        Done(w, &HFD, 0, 0)
    End Sub

    Private Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal value As Byte(), ByVal isText As Boolean)
        Dim env As New BinaryWriter(New MemoryStream)
        env.Write(type)
        env.Write(CByte(If(isText, value.Length \ 2, value.Length)))
        env.Write(value)
        env.Write(CByte(0))
        Token(w, &HE3, env)
    End Sub

    ''' <summary>SqlBulkCopy's batches: its metadata query, then insert bulk.</summary>
    Private Sub Batch(ByVal w As BinaryWriter, ByVal msg As TdsReader)
        msg.SkipAllHeaders()
        Dim sql As String = msg.UnicodeToEnd()
        Dim meta As Match = Regex.Match(sql, "^\s*select @@trancount;\s*SET FMTONLY ON select \* from (.+?) SET FMTONLY OFF", RegexOptions.IgnoreCase)
        Dim insert As Match = Regex.Match(sql, "^\s*insert bulk (.+?) \(", RegexOptions.IgnoreCase)
        If meta.Success Then
            Dim table As String = Nothing
            Dim cols As List(Of Column) = TableColumns(meta.Groups(1).Value, table)
            ResultSet(w, {New Column With {.IsInt = True}}, {New Object() {0}})
            Done(w, &HFD, &H11, 1)
            ResultSet(w, cols, {})
            Done(w, &HFD, &H11, 0)
            Dim collations As New List(Of Object())
            For i As Integer = 0 To cols.Count - 1
                collations.Add({i + 1, cols(i).Name, Nothing, If(cols(i).IsInt, Nothing, "Latin1_General_CI_AS")})
            Next
            ResultSet(w, {New Column With {.Name = "colid", .IsInt = True}, New Column With {.Name = "name"},
                          New Column With {.Name = "tds_collation"}, New Column With {.Name = "collation_name"}}, collations)
            Done(w, &HFD, &H10, collations.Count)
        ElseIf insert.Success Then
            TableColumns(insert.Groups(1).Value, BulkTable)
            Done(w, &HFD, 0, 0)
        Else
            Throw New NotSupportedException("SQL batches other than SqlBulkCopy's are not supported")
        End If
    End Sub

    ''' <summary>The PostgreSQL table that a SQL Server name stands for, and its columns as spelt there.</summary>
    Private Function TableColumns(ByVal name As String, ByRef table As String) As List(Of Column)
        ' Only the last part of the name is kept, so any database or schema prefix is ignored and
        ' the table is looked up in PostgreSQL's current schema, unlike SQL Server, which resolves
        ' the prefix.
        name = name.Split("."c).Last().Trim("["c, "]"c, """"c)
        Dim cols As New List(Of Column)
        Using cmd As New NpgsqlCommand("SELECT table_name, column_name, data_type FROM information_schema.columns " &
                                       "WHERE table_schema = current_schema() AND lower(table_name) = lower($1) ORDER BY ordinal_position", Pg)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = name})
            Using r As NpgsqlDataReader = cmd.ExecuteReader()
                Do While r.Read()
                    table = r.GetString(0)
                    cols.Add(New Column With {.Name = r.GetString(1), .IsInt = r.GetString(2) = "integer" OrElse r.GetString(2) = "smallint"})
                Loop
            End Using
        End Using
        If cols.Count = 0 Then Throw New InvalidOperationException("Invalid object name '" & name & "'.")
        Return cols
    End Function

    ''' <summary>The rows that SqlBulkCopy sends after insert bulk, inserted into that table.</summary>
    Private Sub BulkLoad(ByVal w As BinaryWriter, ByVal msg As TdsReader)
        If msg.U8() <> &H81 Then Throw New InvalidDataException("BULKLOAD without COLMETADATA")
        Dim names As New List(Of String), types As New List(Of TdsType)
        For i As Integer = 1 To msg.U16()
            msg.Skip(6)
            types.Add(msg.ReadType())
            names.Add(msg.BVarChar())
        Next
        Dim sql As String = "INSERT INTO " & Quote(BulkTable) & " (" & String.Join(", ", names.Select(AddressOf Quote)) &
                            ") VALUES (" & String.Join(", ", names.Select(Function(n, i) "$" & (i + 1))) & ")"
        Dim count As Integer = 0
        Using tx As NpgsqlTransaction = Pg.BeginTransaction()
            Do While msg.U8() = &HD1
                Using cmd As New NpgsqlCommand(sql, Pg, tx)
                    For Each type As TdsType In types
                        cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown, .Value = If(CObj(msg.ReadValue(type)), DBNull.Value)})
                    Next
                    count += cmd.ExecuteNonQuery()
                End Using
            Loop
            tx.Commit()
        End Using
        Done(w, &HFD, &H10, count)
    End Sub

    ''' <summary>A stored procedure call, run as the PostgreSQL function of that name.</summary>
    Private Sub Rpc(ByVal w As BinaryWriter, ByVal msg As TdsReader)
        msg.SkipAllHeaders()
        Dim nameLength As Integer = msg.U16()
        If nameLength = &HFFFF Then Throw New NotSupportedException("Only stored procedures called by name are supported")
        Dim proc As String = msg.Unicode(nameLength).Split("."c).Last().Trim("["c, "]"c)
        If Not Regex.IsMatch(proc, "^[A-Za-z_][A-Za-z0-9_]*$") Then Throw New ArgumentException("Invalid procedure name '" & proc & "'.")
        msg.Skip(2)
        Dim values As New List(Of String)
        Do While Not msg.AtEnd
            ' Each parameter's name and status flags are skipped, so values bind by position and
            ' output parameters are never sent back, whereas SQL Server binds named parameters by
            ' name and returns output values.
            msg.BVarChar()
            msg.Skip(1)
            values.Add(msg.ReadValue(msg.ReadType()))
        Loop
        Dim sql As String = "SELECT * FROM " & proc & "(" & String.Join(", ", values.Select(Function(v, i) "$" & (i + 1))) & ")"
        Using cmd As New NpgsqlCommand(sql, Pg)
            For Each value As String In values
                cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown, .Value = If(CObj(value), DBNull.Value)})
            Next
            Using r As NpgsqlDataReader = cmd.ExecuteReader()
                Dim cols As New List(Of Column)
                For i As Integer = 0 To r.FieldCount - 1
                    ' Result columns are only INT or NVARCHAR text: any other PostgreSQL type,
                    ' including bigint, numeric and dates, goes out as invariant-culture text,
                    ' whereas SQL Server sends each column in its own type.
                    Dim t As Type = r.GetFieldType(i)
                    cols.Add(New Column With {.Name = r.GetName(i), .IsInt = t Is GetType(Integer) OrElse t Is GetType(Short)})
                Next
                Dim rows As New List(Of Object())
                Do While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i As Integer = 0 To r.FieldCount - 1
                        row(i) = If(r.IsDBNull(i), Nothing, If(cols(i).IsInt, CObj(CInt(r.GetValue(i))), Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture)))
                    Next
                    rows.Add(row)
                Loop
                ResultSet(w, cols, rows)
                Done(w, &HFF, &H11, rows.Count)
            End Using
        End Using
        ' The return status is always 0, whereas SQL Server returns the value of the procedure's
        ' RETURN statement.
        w.Write(CByte(&H79))
        w.Write(0)
        Done(w, &HFE, 0, 0)
    End Sub
#End Region

#Region "Tokens"
    Private Shared Sub ResultSet(ByVal w As BinaryWriter, ByVal cols As IList(Of Column), ByVal rows As IEnumerable(Of Object()))
        w.Write(CByte(&H81))
        w.Write(CUShort(cols.Count))
        For Each col As Column In cols
            w.Write(0UI)
            w.Write(Nullable)
            If col.IsInt Then
                w.Write({CByte(&H26), CByte(4)})
            Else
                w.Write(CByte(&HE7))
                w.Write(CUShort(8000))
                w.Write(Collation)
            End If
            BVarChar(w, If(col.Name, ""))
        Next
        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To cols.Count - 1
                If cols(i).IsInt Then
                    If row(i) Is Nothing Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(CInt(row(i)))
                ElseIf row(i) Is Nothing Then
                    w.Write(UShort.MaxValue)
                Else
                    Dim text As Byte() = Encoding.Unicode.GetBytes(CStr(row(i)))
                    w.Write(CUShort(text.Length))
                    w.Write(text)
                End If
            Next
        Next
    End Sub

    Private Shared Sub Done(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As UShort, ByVal count As Long)
        w.Write(token)
        w.Write(status)
        w.Write(0US)
        w.Write(count)
    End Sub

    Private Shared Sub ErrorToken(ByVal w As BinaryWriter, ByVal message As String)
        Dim e As New BinaryWriter(New MemoryStream)
        ' Every failure goes out as error 50000 with state 1 and class 16, whereas SQL Server
        ' gives each error its own number and class, for example 208 for an invalid object name.
        e.Write(50000)
        e.Write({CByte(1), CByte(16)})
        e.Write(CUShort(message.Length))
        e.Write(Encoding.Unicode.GetBytes(message))
        BVarChar(e, "localhost")
        BVarChar(e, "")
        e.Write(0)
        Token(w, &HAA, e)
    End Sub

    Private Shared Sub Token(ByVal w As BinaryWriter, ByVal token As Byte, ByVal body As BinaryWriter)
        Dim data As Byte() = CType(body.BaseStream, MemoryStream).ToArray()
        w.Write(token)
        w.Write(CUShort(data.Length))
        w.Write(data)
    End Sub

    Private Shared Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Shared Function Quote(ByVal name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
#End Region
End Class
