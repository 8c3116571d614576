' SQL Server stand-in (not the real server): the reading half of the TDS 7.x protocol front end.
' TdsPacketReader reassembles incoming packets into whole messages; TdsReader walks a message's payload,
' including the typed parameter values of an RPC request.
Imports System.IO
Imports System.Numerics
Imports System.Text

''' <summary>One client message (all of its packets joined).</summary>
Public Class TdsMessage
    Public Type As Byte
    ''' <summary>Status byte of the first packet (0x08/0x10: reset connection).</summary>
    Public Status As Byte
    Public Data As Byte()
End Class

Public Class TdsPacketReader
    Private ReadOnly _stream As Stream

    Public Sub New(stream As Stream)
        _stream = stream
    End Sub

    ''' <summary>Next whole message, or Nothing when the client closed the connection.</summary>
    Public Function ReadMessage() As TdsMessage
        Do
            Dim message As New TdsMessage
            Dim body As New MemoryStream
            Dim header(7) As Byte
            Dim first = True
            Do
                If Not ReadExact(header, 8) Then Return Nothing
                Dim length = (CInt(header(2)) << 8) Or header(3)
                If length < 8 Then Throw New InvalidDataException("TDS packet length " & length)
                Dim chunk(length - 9) As Byte
                If length > 8 AndAlso Not ReadExact(chunk, length - 8) Then Return Nothing
                If first Then
                    message.Type = header(0)
                    message.Status = header(1)
                    first = False
                End If
                body.Write(chunk, 0, length - 8)
                If (header(1) And &H1) <> 0 Then
                    ' The client gave up sending this message (status IGNORE): drop it.
                    If (header(1) And &H2) <> 0 Then Exit Do
                    message.Data = body.ToArray()
                    Return message
                End If
            Loop
        Loop
    End Function

    Private Function ReadExact(buffer As Byte(), count As Integer) As Boolean
        Dim offset = 0
        While offset < count
            Dim n = _stream.Read(buffer, offset, count - offset)
            If n <= 0 Then Return False
            offset += n
        End While
        Return True
    End Function
End Class

''' <summary>A request parameter: name (with @, may be empty), value, and whether it was sent as OUTPUT.</summary>
Public Class TdsParameter
    Public Name As String
    Public Value As Object
    Public IsOutput As Boolean
End Class

Public Class TdsReader
    Private Shared ReadOnly SqlBaseDate As New DateTime(1900, 1, 1)
    Private ReadOnly _data As Byte()
    Public Position As Integer

    Public Sub New(data As Byte(), Optional position As Integer = 0)
        _data = data
        Me.Position = position
    End Sub

    Public ReadOnly Property Remaining As Integer
        Get
            Return _data.Length - Position
        End Get
    End Property

    Public Function ReadByte() As Byte
        Need(1)
        Position += 1
        Return _data(Position - 1)
    End Function

    Public Function ReadUInt16() As Integer
        Need(2)
        Dim v = CInt(_data(Position)) Or (CInt(_data(Position + 1)) << 8)
        Position += 2
        Return v
    End Function

    Public Function ReadInt16() As Short
        Need(2)
        Dim v = BitConverter.ToInt16(_data, Position)
        Position += 2
        Return v
    End Function

    Public Function ReadInt32() As Integer
        Need(4)
        Dim v = BitConverter.ToInt32(_data, Position)
        Position += 4
        Return v
    End Function

    Public Function ReadUInt32() As UInteger
        Need(4)
        Dim v = BitConverter.ToUInt32(_data, Position)
        Position += 4
        Return v
    End Function

    Public Function ReadInt64() As Long
        Need(8)
        Dim v = BitConverter.ToInt64(_data, Position)
        Position += 8
        Return v
    End Function

    Public Function ReadBytes(count As Integer) As Byte()
        Need(count)
        Dim result(count - 1) As Byte
        Buffer.BlockCopy(_data, Position, result, 0, count)
        Position += count
        Return result
    End Function

    Public Function ReadUnicode(chars As Integer) As String
        Need(chars * 2)
        Dim s = Encoding.Unicode.GetString(_data, Position, chars * 2)
        Position += chars * 2
        Return s
    End Function

    ''' <summary>B_VARCHAR: 1-byte character count, then UCS-2.</summary>
    Public Function ReadBVarChar() As String
        Return ReadUnicode(ReadByte())
    End Function

    ''' <summary>US_VARCHAR: 2-byte character count, then UCS-2.</summary>
    Public Function ReadUsVarChar() As String
        Return ReadUnicode(ReadUInt16())
    End Function

    ''' <summary>Skips ALL_HEADERS (TDS 7.2+) at the start of a SQL batch, RPC or transaction manager request.</summary>
    Public Sub SkipAllHeaders()
        If Remaining < 4 Then Return
        Dim total = BitConverter.ToInt32(_data, Position)
        If total >= 4 AndAlso total <= Remaining Then Position += total
    End Sub

    Private Sub Need(count As Integer)
        If count < 0 OrElse Position + count > _data.Length Then Throw New InvalidDataException("TDS message ends too early")
    End Sub

    ''' <summary>Reads TYPE_INFO followed by the value (RPC parameter); NULL as DBNull.Value.
    ''' Values come back as Integer, Long, Boolean, Double, Decimal, DateTime, String or Byte().</summary>
    Public Function ReadTypedValue() As Object
        Dim type = ReadByte()
        Select Case type
            Case &H1F ' NULLTYPE
                Return DBNull.Value
            Case &H30 ' INT1
                Return CInt(ReadByte())
            Case &H32 ' BIT
                Return ReadByte() <> 0
            Case &H34 ' INT2
                Return CInt(ReadInt16())
            Case &H38 ' INT4
                Return ReadInt32()
            Case &H7F ' INT8
                Return ReadInt64()
            Case &H3B ' FLT4
                Return ReadReal()
            Case &H3E ' FLT8
                Return BitConverter.Int64BitsToDouble(ReadInt64())
            Case &H3C ' MONEY
                Return ReadMoney(8)
            Case &H7A ' SMALLMONEY
                Return ReadMoney(4)
            Case &H3D ' DATETIME
                Return ReadDateTime(8)
            Case &H3A ' SMALLDATETIME
                Return ReadDateTime(4)
            Case &H26 ' INTN
                ReadByte()
                Select Case ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CInt(ReadByte())
                    Case 2 : Return CInt(ReadInt16())
                    Case 4 : Return ReadInt32()
                    Case 8 : Return ReadInt64()
                    Case Else : Throw New InvalidDataException("bad INTN length")
                End Select
            Case &H68 ' BITN
                ReadByte()
                If ReadByte() = 0 Then Return DBNull.Value
                Return ReadByte() <> 0
            Case &H6D ' FLTN
                ReadByte()
                Select Case ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 4 : Return ReadReal()
                    Case Else : Return BitConverter.Int64BitsToDouble(ReadInt64())
                End Select
            Case &H6E ' MONEYN
                ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return ReadMoney(len)
            Case &H6F ' DATETIMN
                ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return ReadDateTime(len)
            Case &H6A, &H6C, &H37, &H3F ' DECIMALN, NUMERICN, DECIMAL, NUMERIC
                ReadByte()
                ReadByte() ' precision
                Dim scale = ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return ReadDecimalValue(len, scale)
            Case &H24 ' GUIDTYPE: passed on as text
                ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return New Guid(ReadBytes(len)).ToString()
            Case &H28 ' DATEN
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return ReadDate()
            Case &H29 ' TIMEN: passed on as text hh:mm:ss.fffffff
                Dim scale = ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Return ReadTime(len, scale).ToString("c")
            Case &H2A ' DATETIME2N
                Dim scale = ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim time = ReadTime(len - 3, scale)
                Return ReadDate().Add(time)
            Case &H2B ' DATETIMEOFFSETN: passed on as the local time of its offset
                Dim scale = ReadByte()
                Dim len = ReadByte()
                If len = 0 Then Return DBNull.Value
                Dim time = ReadTime(len - 5, scale)
                Dim utc = ReadDate().Add(time)
                Return utc.AddMinutes(ReadInt16())
            Case &HA7, &HAF ' BIGVARCHAR, BIGCHAR
                Dim maxLen = ReadUInt16()
                ' The collation sent with the value is skipped, and the bytes are always decoded
                ' with AnsiEncoding. SQL Server instead decodes varchar data with the code page of
                ' the collation the client sent.
                ReadBytes(5) ' collation
                Dim bytes = If(maxLen = &HFFFF, ReadPlp(), ReadShortLenBytes())
                If bytes Is Nothing Then Return DBNull.Value
                Return AnsiEncoding.GetString(bytes)
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim maxLen = ReadUInt16()
                ReadBytes(5)
                Dim bytes = If(maxLen = &HFFFF, ReadPlp(), ReadShortLenBytes())
                If bytes Is Nothing Then Return DBNull.Value
                Return Encoding.Unicode.GetString(bytes)
            Case &HA5, &HAD ' BIGVARBINARY, BIGBINARY
                Dim maxLen = ReadUInt16()
                Dim bytes = If(maxLen = &HFFFF, ReadPlp(), ReadShortLenBytes())
                If bytes Is Nothing Then Return DBNull.Value
                Return bytes
            Case &H23, &H63 ' TEXT, NTEXT
                ReadInt32()
                ReadBytes(5)
                Dim bytes = ReadLongLenBytes()
                If bytes Is Nothing Then Return DBNull.Value
                Return If(type = &H63, Encoding.Unicode.GetString(bytes), AnsiEncoding.GetString(bytes))
            Case &H22 ' IMAGE
                ReadInt32()
                Dim bytes = ReadLongLenBytes()
                If bytes Is Nothing Then Return DBNull.Value
                Return bytes
            Case &HF1 ' XML: passed on as text
                If ReadByte() <> 0 Then
                    ReadBVarChar()
                    ReadBVarChar()
                    ReadUsVarChar()
                End If
                Dim bytes = ReadPlp()
                If bytes Is Nothing Then Return DBNull.Value
                Return Encoding.Unicode.GetString(bytes).TrimStart(ChrW(&HFEFF))
            Case Else
                Throw New NotSupportedException("parameter data type 0x" & type.ToString("X2") & " is not supported")
        End Select
    End Function

    Private Shared _ansi As Encoding
    ''' <summary>Code page 1252, the code page of the SQL_Latin1_General_CP1_CI_AS collation the server announces.</summary>
    Public Shared ReadOnly Property AnsiEncoding As Encoding
        Get
            If _ansi Is Nothing Then
                Try
                    Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
                    _ansi = Encoding.GetEncoding(1252)
                Catch ex As Exception
                    ' Where code page 1252 cannot be loaded, the value falls back to Latin-1.
                    ' Latin-1 turns bytes 0x80 to 0x9F into control characters, not the symbols
                    ' that code page 1252, and so the SQL_Latin1_General_CP1 collations, give
                    ' them.
                    _ansi = Encoding.Latin1
                End Try
            End If
            Return _ansi
        End Get
    End Property

    Private Function ReadReal() As Double
        Dim single1 = BitConverter.Int32BitsToSingle(ReadInt32())
        ' Through the decimal text so that 1.1F arrives as 1.1, not 1.10000002384186.
        Return Double.Parse(single1.ToString("R", Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function ReadMoney(len As Integer) As Decimal
        If len = 4 Then Return ReadInt32() / 10000D
        Dim high = ReadInt32()
        Dim low = ReadUInt32()
        Return ((CLng(high) << 32) Or CLng(low)) / 10000D
    End Function

    Private Function ReadDateTime(len As Integer) As DateTime
        If len = 4 Then
            Dim days = ReadUInt16()
            Dim minutes = ReadUInt16()
            Return SqlBaseDate.AddDays(days).AddMinutes(minutes)
        End If
        Dim d = ReadInt32()
        Dim ticks = ReadUInt32()
        Dim ms = Math.Floor(ticks / 0.3 + 0.5)
        Return SqlBaseDate.AddDays(d).AddMilliseconds(ms)
    End Function

    Private Function ReadDecimalValue(len As Integer, scale As Integer) As Decimal
        Dim sign = ReadByte()
        Dim magnitude = ReadBytes(len - 1)
        Dim unsignedBytes(magnitude.Length) As Byte
        Buffer.BlockCopy(magnitude, 0, unsignedBytes, 0, magnitude.Length)
        Dim n As New BigInteger(unsignedBytes)
        If sign = 0 Then n = -n
        ' Drop digits a System.Decimal cannot hold.
        While BigInteger.Abs(n) > New BigInteger(Decimal.MaxValue) OrElse scale > 28
            ' BigInteger.Divide truncates toward zero, so the extra low digits are cut off without
            ' rounding. SQL Server itself keeps decimal values of up to 38 digits.
            n = BigInteger.Divide(n, 10)
            scale -= 1
        End While
        Return ToDecimal(n, scale)
    End Function

    ''' <summary>A scaled integer that fits in 96 bits as a System.Decimal.</summary>
    Public Shared Function ToDecimal(n As BigInteger, scale As Integer) As Decimal
        Dim bytes = BigInteger.Abs(n).ToByteArray()
        Dim parts(2) As Integer
        For i = 0 To Math.Min(bytes.Length, 12) - 1
            parts(i \ 4) = parts(i \ 4) Or (CInt(bytes(i)) << (8 * (i Mod 4)))
        Next
        Return New Decimal(parts(0), parts(1), parts(2), n.Sign < 0, CByte(scale))
    End Function

    Private Function ReadDate() As DateTime
        Dim b = ReadBytes(3)
        Dim days = CInt(b(0)) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
        Return New DateTime(1, 1, 1).AddDays(days)
    End Function

    Private Function ReadTime(len As Integer, scale As Integer) As TimeSpan
        Dim b = ReadBytes(len)
        Dim v As Long = 0
        For i = b.Length - 1 To 0 Step -1
            v = (v << 8) Or b(i)
        Next
        For i = scale To 6
            v *= 10
        Next
        Return New TimeSpan(v)
    End Function

    ''' <summary>USHORTLEN value; Nothing for NULL (0xFFFF).</summary>
    Private Function ReadShortLenBytes() As Byte()
        Dim len = ReadUInt16()
        If len = &HFFFF Then Return Nothing
        Return ReadBytes(len)
    End Function

    ''' <summary>LONGLEN value of text/ntext/image; Nothing for NULL (-1).</summary>
    Private Function ReadLongLenBytes() As Byte()
        Dim len = ReadInt32()
        If len < 0 Then Return Nothing
        Return ReadBytes(len)
    End Function

    ''' <summary>Partially length-prefixed value of a (max) type; Nothing for PLP NULL.</summary>
    Private Function ReadPlp() As Byte()
        Dim total = ReadInt64()
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim chunk = ReadInt32()
            If chunk = 0 Then Exit Do
            Dim b = ReadBytes(chunk)
            ms.Write(b, 0, b.Length)
        Loop
        Return ms.ToArray()
    End Function
End Class
