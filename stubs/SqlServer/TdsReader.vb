Imports System.Text

''' <summary>Reads the parameters of an RPC request: TYPE_INFO and value, in the types SqlClient sends.</summary>
Class TdsReader
    Private ReadOnly data As Byte()
    Public Position As Integer

    Sub New(data As Byte(), position As Integer)
        Me.data = data
        Me.Position = position
    End Sub

    Sub Skip(count As Integer)
        Position += count
    End Sub

    Function U8() As Integer
        Position += 1
        Return data(Position - 1)
    End Function

    Function U16() As Integer
        Position += 2
        Return BitConverter.ToUInt16(data, Position - 2)
    End Function

    Function Bytes(count As Integer) As Byte()
        Position += count
        Return data.Skip(Position - count).Take(count).ToArray()
    End Function

    Function Text(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Private Shared Function Number(raw As Byte()) As Object
        Select Case raw.Length
            Case 1 : Return CLng(raw(0))
            Case 2 : Return CLng(BitConverter.ToInt16(raw, 0))
            Case 4 : Return CLng(BitConverter.ToInt32(raw, 0))
            Case Else : Return BitConverter.ToInt64(raw, 0)
        End Select
    End Function

    ''' <summary>One TYPE_INFO and its value; Nothing for NULL.</summary>
    Function Value() As Object
        Dim type = U8()
        Select Case type
            Case &H30, &H34, &H38, &H7F ' INT1, INT2, INT4, INT8
                Return Number(Bytes(If(type = &H30, 1, If(type = &H34, 2, If(type = &H38, 4, 8)))))
            Case &H32 ' BIT
                Return U8() <> 0
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                U8()
                Dim raw = Bytes(U8())
                If raw.Length = 0 Then Return Nothing
                Select Case type
                    Case &H68 : Return raw(0) <> 0
                    Case &H6D : Return If(raw.Length = 4, CDbl(BitConverter.ToSingle(raw, 0)), BitConverter.ToDouble(raw, 0))
                    Case &H6F
                        If raw.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(raw, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(raw, 4) / 0.3))
                    Case Else : Return Number(raw)
                End Select
            Case &H2A ' DATETIME2N: time in 10^-scale seconds, then days since 0001-01-01 in three bytes
                Dim scale = U8()
                Dim raw = Bytes(U8())
                If raw.Length = 0 Then Return Nothing
                Dim units As Long = 0
                For i = raw.Length - 4 To 0 Step -1
                    units = units * 256 + raw(i)
                Next
                Dim days = raw(raw.Length - 3) + raw(raw.Length - 2) * 256 + raw(raw.Length - 1) * 65536
                Return New DateTime(1, 1, 1).AddDays(days).AddTicks(units * CLng(10 ^ (7 - scale)))
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim maxLength = U16()
                Skip(5)
                Dim unicode = type = &HE7 OrElse type = &HEF
                Dim raw As Byte()
                If maxLength = &HFFFF Then
                    ' PLP: total length, then chunks until one of length 0.
                    If BitConverter.ToUInt64(data, Position) = ULong.MaxValue Then
                        Skip(8)
                        Return Nothing
                    End If
                    Skip(8)
                    Dim all As New List(Of Byte)
                    Do
                        Dim chunk = BitConverter.ToInt32(Bytes(4), 0)
                        If chunk = 0 Then Exit Do
                        all.AddRange(Bytes(chunk))
                    Loop
                    raw = all.ToArray()
                Else
                    Dim length = U16()
                    If length = &HFFFF Then Return Nothing
                    raw = Bytes(length)
                End If
                ' VARCHAR and CHAR are read as Latin-1 whatever the five collation bytes skipped
                ' above say, while SQL Server converts them by the collation's code page.
                Return If(unicode, Encoding.Unicode.GetString(raw), Encoding.Latin1.GetString(raw))
            Case Else
                ' Any other type throws NotSupportedException, which ends the connection through
                ' Program's worker; SQL Server accepts every TDS parameter type, DECIMAL and
                ' VARBINARY among them.
                Throw New NotSupportedException("TDS type 0x" & type.ToString("X2"))
        End Select
    End Function
End Class
