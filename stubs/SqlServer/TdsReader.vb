' Stand-in for SQL Server: reads the fields of a client's TDS message.
Imports System.Text

''' <summary>A TDS type as the client declares it: its type byte and maximum length.</summary>
Friend Structure TdsType
    Public Code As Byte
    Public MaxLength As Integer
End Structure

Friend Class TdsReader
    Private ReadOnly Data As Byte()
    Private Pos As Integer

    Public Sub New(ByVal data As Byte())
        Me.Data = data
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property

    Public Function U8() As Byte
        Pos += 1
        Return Data(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function

    Public Function Bytes(ByVal count As Integer) As Byte()
        Pos += count
        Return Data.Skip(Pos - count).Take(count).ToArray()
    End Function

    Public Sub Skip(ByVal count As Integer)
        Pos += count
    End Sub

    Public Function Unicode(ByVal chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    Public Function UnicodeToEnd() As String
        Return Unicode((Data.Length - Pos) \ 2)
    End Function

    Public Function BVarChar() As String
        Return Unicode(U8())
    End Function

    Public Sub SkipAllHeaders()
        Pos += BitConverter.ToInt32(Data, Pos)
    End Sub

    ''' <summary>TYPE_INFO of the types a string or integer value is sent as.</summary>
    Public Function ReadType() As TdsType
        Dim t As New TdsType With {.Code = U8()}
        ' SQL Server accepts any TDS type here, but this stub reads only these six and rejects
        ' others, such as date or decimal, with NotSupportedException.
        Select Case t.Code
            Case &H26, &H68 : t.MaxLength = U8()                     ' INTN, BITN
            ' The five skipped bytes are the collation, so ReadValue decodes VARCHAR and CHAR as
            ' Latin-1 whatever code page that collation names, unlike SQL Server.
            Case &HE7, &HEF, &HA7, &HAF : t.MaxLength = U16() : Skip(5) ' NVARCHAR, NCHAR, VARCHAR, CHAR
            Case Else : Throw New NotSupportedException("TDS type " & t.Code & " is not supported")
        End Select
        Return t
    End Function

    ''' <summary>A value of that type as text, or Nothing for NULL.</summary>
    Public Function ReadValue(ByVal t As TdsType) As String
        Dim raw As Byte()
        If t.Code = &H26 OrElse t.Code = &H68 Then
            raw = Bytes(U8())
            If raw.Length = 0 Then Return Nothing
            Dim value As Long = 0
            For i As Integer = raw.Length - 1 To 0 Step -1
                value = value * 256 + raw(i)
            Next
            If raw.Length < 8 AndAlso (raw(raw.Length - 1) And &H80) <> 0 AndAlso t.Code = &H26 Then value -= 1L << (raw.Length * 8)
            Return value.ToString()
        ElseIf t.MaxLength = &HFFFF Then                                ' PLP
            If BitConverter.ToUInt64(Data, Pos) = ULong.MaxValue Then Skip(8) : Return Nothing
            Skip(8)
            Dim chunks As New List(Of Byte)
            Do
                Dim size As Integer = BitConverter.ToInt32(Data, Pos)
                Skip(4)
                If size = 0 Then Exit Do
                chunks.AddRange(Bytes(size))
            Loop
            raw = chunks.ToArray()
        Else
            Dim size As Integer = U16()
            If size = &HFFFF Then Return Nothing
            raw = Bytes(size)
        End If
        Return If(t.Code = &HA7 OrElse t.Code = &HAF, Encoding.Latin1.GetString(raw), Encoding.Unicode.GetString(raw))
    End Function
End Class
