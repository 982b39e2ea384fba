Imports System.IO
Imports System.Text
Imports Microsoft.Data.Sqlite

''' <summary>One client connection: reads TDS messages and answers them from its SQLite connection.</summary>
Class TdsSession
    Private ReadOnly net As Stream
    Private ReadOnly con As SqliteConnection
    Private tx As SqliteTransaction
    Private txId As Long
    Private ReadOnly out As New MemoryStream()
    ''' <summary>
    ''' Every NVARCHAR column and the login's collation change carry this one fixed collation, where
    ''' SQL Server reports the database's or the column's own.
    ''' </summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub New(net As Stream, con As SqliteConnection)
        Me.net = net
        Me.con = con
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Byte
                Dim body = ReadMessage(type)
                If body Is Nothing Then Return
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : Login()
                    Case &H1 : Batch(body)
                    Case &H3 : Rpc(body)
                    Case &HE : Transaction(body)
                    ' An attention (cancel) message also gets only this DONE, without the
                    ' attention-acknowledged status bit that SQL Server sets in its reply.
                    Case Else : Done(&HFD, 0, 0)
                End Select
                Send()
            Loop
        Finally
            tx?.Dispose()
            con.Dispose()
        End Try
    End Sub

    Private Function ReadExact(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim read = 0
        While read < count
            Dim n = net.Read(buffer, read, count - read)
            If n = 0 Then Return Nothing
            read += n
        End While
        Return buffer
    End Function

    ''' <summary>Joins the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream()
        Do
            Dim header = ReadExact(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length = header(2) * 256 + header(3)
            Dim data = ReadExact(length - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Sub Send()
        Dim data = out.ToArray()
        out.SetLength(0)
        Dim offset = 0, packet As Byte = 1
        Do
            ' Packets are always cut at 4096 bytes with the header, whatever size the client asked
            ' for at login, and the SPID bytes of the header stay 0, where SQL Server puts the
            ' session's SPID.
            Dim size = Math.Min(4088, data.Length - offset)
            Dim last = offset + size = data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, packet, 0}
            net.Write(header, 0, 8)
            net.Write(data, offset, size)
            offset += size
            packet = CByte((packet + 1) Mod 256)
            If last Then Exit Do
        Loop
        net.Flush()
    End Sub

    Private Sub W(ParamArray bytes As Byte())
        out.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub W16(value As Integer)
        W(BitConverter.GetBytes(CUShort(value)))
    End Sub

    Private Sub BVarChar(s As String)
        W(CByte(s.Length))
        W(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub Done(token As Byte, status As Integer, count As Long)
        W(token)
        W16(status)
        W16(0)
        W(BitConverter.GetBytes(count))
    End Sub

    ''' <summary>unit 2 for the string values (lengths in characters), 1 for transaction descriptors.</summary>
    Private Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte(), Optional unit As Integer = 1)
        W(&HE3)
        W16(3 + newValue.Length + oldValue.Length)
        W(type, CByte(newValue.Length \ unit))
        W(newValue)
        W(CByte(oldValue.Length \ unit))
        W(oldValue)
    End Sub

    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, then the terminator.
        Dim options = {New Byte() {12, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            W(CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(options(i).Length))
            offset += options(i).Length
        Next
        W(&HFF)
        For Each o In options
            W(o)
        Next
    End Sub

    ''' <summary>
    ''' The login body is never read: any name and password are accepted and the database is always
    ''' RENROLIO, where SQL Server checks the credentials and opens the database named.
    ''' </summary>
    Private Sub Login()
        Dim database = Encoding.Unicode.GetBytes("RENROLIO")
        EnvChange(1, database, {}, 2)
        Dim size = Encoding.Unicode.GetBytes("4096")
        EnvChange(4, size, size, 2)
        EnvChange(7, Collation, {})
        ' LOGINACK: TDS 7.4, server version 10.50 (below 2012, so EF asks no engine edition).
        Dim name = "SqlServer stand-in"
        W(&HAD)
        W16(1 + 4 + 1 + name.Length * 2 + 4)
        W(1, &H74, 0, 0, 4)
        BVarChar(name)
        W(10, 50, 0, 0)
        Done(&HFD, 0, 0)
    End Sub

    Private Shared Function SkipHeaders(body As Byte()) As Integer
        Return BitConverter.ToInt32(body, 0)
    End Function

    Private Sub Batch(body As Byte())
        Dim start = SkipHeaders(body)
        Execute(Encoding.Unicode.GetString(body, start, body.Length - start), New List(Of SqliteParameter), &HFD)
    End Sub

    Private Sub Transaction(body As Byte())
        Dim pos = SkipHeaders(body)
        Dim request = BitConverter.ToUInt16(body, pos)
        Dim id = BitConverter.GetBytes(txId)
        Select Case request
            Case 5
                tx = con.BeginTransaction()
                txId += 1
                EnvChange(8, BitConverter.GetBytes(txId), {})
            Case 7, 8
                If request = 7 Then tx?.Commit() Else tx?.Rollback()
                tx?.Dispose()
                tx = Nothing
                EnvChange(CByte(If(request = 7, 9, 10)), {}, id)
        End Select
        Done(&HFD, 0, 0)
    End Sub

    ''' <summary>sp_executesql: the statement, its declarations, then the typed values.</summary>
    Private Sub Rpc(body As Byte())
        Dim r As New TdsReader(body, SkipHeaders(body))
        Dim nameLength = r.U16()
        ' The procedure named is skipped: every RPC is run as if it were sp_executesql, and the
        ' return status sent back is always 0.
        If nameLength = &HFFFF Then r.U16() Else r.Skip(nameLength * 2)
        r.U16()
        Dim statement As String = Nothing
        Dim parameters As New List(Of SqliteParameter)
        Dim index = 0
        While r.Position < body.Length
            Dim name = r.Text(r.U8())
            r.U8()
            Dim value = r.Value()
            If index = 0 Then
                statement = CStr(value)
            ElseIf index > 1 Then
                parameters.Add(New SqliteParameter(name, If(value, DBNull.Value)))
            End If
            index += 1
        End While
        Execute(statement, parameters, &HFF)
        W(&H79)
        W(0, 0, 0, 0)
        Done(&HFE, 0, 0)
    End Sub

    ''' <summary>Runs each statement; results and errors go out as TDS tokens. doneToken is DONE or DONEINPROC.</summary>
    Private Sub Execute(sql As String, parameters As List(Of SqliteParameter), doneToken As Byte)
        Dim statements = SplitStatements(ToSqlite(sql))
        For i = 0 To statements.Count - 1
            Dim more = If(i < statements.Count - 1, 1, 0)
            Try
                Using cmd As New SqliteCommand(statements(i), con, tx)
                    For Each p In parameters
                        If statements(i).Contains(p.ParameterName) Then cmd.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
                    Next
                    Using reader = cmd.ExecuteReader()
                        If reader.FieldCount = 0 Then
                            Done(doneToken, &H10 Or more, Math.Max(reader.RecordsAffected, 0))
                        Else
                            Done(doneToken, &H10 Or more, Rows(reader))
                        End If
                    End Using
                End Using
            Catch ex As SqliteException
                W(&HAA)
                Dim message = ex.Message
                W16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + 1 + 4)
                W(BitConverter.GetBytes(50000))
                W(1, 16)
                W16(message.Length)
                W(Encoding.Unicode.GetBytes(message))
                W(0, 0)
                W(0, 0, 0, 0)
                Done(doneToken, 2, 0)
                Return
            End Try
        Next
    End Sub

    ''' <summary>Splits on semicolons outside quotes and brackets.</summary>
    Private Shared Function SplitStatements(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New StringBuilder()
        Dim quote As Char = Nothing
        For Each c In sql
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
            ElseIf c = "["c Then
                quote = "]"c
            ElseIf c = ";"c Then
                If current.ToString().Trim() <> "" Then result.Add(current.ToString())
                current.Clear()
                Continue For
            End If
            current.Append(c)
        Next
        If current.ToString().Trim() <> "" Then result.Add(current.ToString())
        Return result
    End Function

    ''' <summary>COLMETADATA typed from the declared column types (or the values, for expressions), then ROWs.</summary>
    Private Function Rows(reader As SqliteDataReader) As Long
        Dim values As New List(Of Object())
        Dim kinds(reader.FieldCount - 1) As String
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            values.Add(row)
            ' An expression has no declared type: its first row's value type stands in.
            If values.Count = 1 Then
                For i = 0 To row.Length - 1
                    kinds(i) = reader.GetDataTypeName(i).ToLowerInvariant()
                Next
            End If
        End While
        W(&H81)
        W16(reader.FieldCount)
        For i = 0 To reader.FieldCount - 1
            Dim declared = If(kinds(i), "")
            ' Column types collapse to these six; a declared type such as decimal, money or
            ' varbinary falls to NVARCHAR(4000), where SQL Server would send the column's own
            ' type.
            kinds(i) = If(declared.Contains("bigint"), "bigint", If(declared.Contains("int"), "int", If(declared.Contains("bit"), "bit",
                       If(declared.Contains("date"), "datetime", If(declared.Contains("float") OrElse declared.Contains("real") OrElse declared.Contains("double"), "float", "nvarchar")))))
            W(0, 0, 0, 0)
            W16(1)
            Select Case kinds(i)
                Case "int" : W(&H26, 4)
                Case "bigint" : W(&H26, 8)
                Case "bit" : W(&H68, 1)
                Case "datetime" : W(&H6F, 8)
                Case "float" : W(&H6D, 8)
                Case Else
                    W(&HE7)
                    W16(8000)
                    W(Collation)
            End Select
            BVarChar(reader.GetName(i))
        Next
        For Each row In values
            W(&HD1)
            For i = 0 To row.Length - 1
                Dim v = row(i)
                If TypeOf v Is DBNull Then
                    If kinds(i) = "nvarchar" Then W16(&HFFFF) Else W(0)
                    Continue For
                End If
                Select Case kinds(i)
                    Case "int" : W(4) : W(BitConverter.GetBytes(Convert.ToInt32(v)))
                    Case "bigint" : W(8) : W(BitConverter.GetBytes(Convert.ToInt64(v)))
                    Case "bit" : W(1, CByte(If(Convert.ToInt64(v) <> 0, 1, 0)))
                    Case "float" : W(8) : W(BitConverter.GetBytes(Convert.ToDouble(v)))
                    Case "datetime"
                        Dim d = Convert.ToDateTime(v, Globalization.CultureInfo.InvariantCulture)
                        W(8)
                        W(BitConverter.GetBytes(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)))
                        W(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
                    Case Else
                        Dim bytes = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        W16(bytes.Length)
                        W(bytes)
                End Select
            Next
        Next
        Return values.Count
    End Function
End Class
