' SQL Server stand-in (not the real server): the writing half of the TDS 7.x protocol front end.
' TdsWriter builds a server message (tokens, column metadata, row values) in memory and sends it
' split into packets of the negotiated size.
Imports System.Collections.Generic
Imports System.IO
Imports System.Numerics
Imports System.Text

Public Class TdsWriter
    ' Token types
    Public Const TokenColMetadata As Byte = &H81
    Public Const TokenTabName As Byte = &HA4
    Public Const TokenColInfo As Byte = &HA5
    Public Const TokenError As Byte = &HAA
    Public Const TokenInfo As Byte = &HAB
    Public Const TokenLoginAck As Byte = &HAD
    Public Const TokenRow As Byte = &HD1
    Public Const TokenEnvChange As Byte = &HE3
    Public Const TokenReturnStatus As Byte = &H79
    Public Const TokenDone As Byte = &HFD
    Public Const TokenDoneProc As Byte = &HFE
    Public Const TokenDoneInProc As Byte = &HFF
    ' DONE status bits
    Public Const DoneFinal As Integer = &H0
    Public Const DoneMore As Integer = &H1
    Public Const DoneError As Integer = &H2
    Public Const DoneCount As Integer = &H10
    Public Const DoneAttn As Integer = &H20
    ''' <summary>CurCmd of a SELECT: the client does not add its count to RecordsAffected.</summary>
    Public Const CmdSelect As Integer = &HC1

    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, case/kana/width insensitive, sort id 52.</summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private Shared ReadOnly SqlBaseDate As New DateTime(1900, 1, 1)
    Private Const NVarCharMaxChars As Integer = 4000

    Private _ms As New MemoryStream

    Public ReadOnly Property Length As Long
        Get
            Return _ms.Length
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return _ms.ToArray()
    End Function

    ' ---- primitives (little endian unless stated) ----
    Public Sub WriteByte(b As Integer)
        _ms.WriteByte(CByte(b And &HFF))
    End Sub

    Public Sub WriteBytes(b As Byte())
        _ms.Write(b, 0, b.Length)
    End Sub

    Public Sub WriteUInt16(v As Integer)
        WriteByte(v And &HFF)
        WriteByte((v >> 8) And &HFF)
    End Sub

    Public Sub WriteInt32(v As Integer)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUInt32(v As UInteger)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteInt64(v As Long)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUnicode(s As String)
        WriteBytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>B_VARCHAR: 1-byte character count then UCS-2.</summary>
    Public Sub WriteBVarChar(s As String)
        If s Is Nothing Then s = ""
        If s.Length > 255 Then s = s.Substring(0, 255)
        WriteByte(s.Length)
        WriteUnicode(s)
    End Sub

    ''' <summary>US_VARCHAR: 2-byte character count then UCS-2.</summary>
    Public Sub WriteUsVarChar(s As String)
        If s Is Nothing Then s = ""
        If s.Length > 65535 Then s = s.Substring(0, 65535)
        WriteUInt16(s.Length)
        WriteUnicode(s)
    End Sub

    ''' <summary>A token with a 2-byte length before its body.</summary>
    Public Sub WriteToken(token As Byte, body As TdsWriter)
        WriteByte(token)
        WriteUInt16(CInt(body.Length))
        WriteBytes(body.ToArray())
    End Sub

    ' ---- tokens ----
    Public Sub WriteDone(token As Byte, status As Integer, curCmd As Integer, rowCount As Long)
        WriteByte(token)
        WriteUInt16(status)
        WriteUInt16(curCmd)
        WriteInt64(rowCount)
    End Sub

    Public Sub WriteEnvChange(type As Byte, newValue As String, oldValue As String)
        Dim b As New TdsWriter
        b.WriteByte(type)
        b.WriteBVarChar(newValue)
        b.WriteBVarChar(oldValue)
        WriteToken(TokenEnvChange, b)
    End Sub

    Public Sub WriteEnvChangeBinary(type As Byte, newValue As Byte(), oldValue As Byte())
        Dim b As New TdsWriter
        b.WriteByte(type)
        b.WriteByte(newValue.Length)
        b.WriteBytes(newValue)
        b.WriteByte(oldValue.Length)
        b.WriteBytes(oldValue)
        WriteToken(TokenEnvChange, b)
    End Sub

    ''' <summary>ERROR (isError) or INFO token.</summary>
    Public Sub WriteMessage(isError As Boolean, number As Integer, state As Byte, severity As Byte, message As String, serverName As String, line As Integer)
        Dim b As New TdsWriter
        b.WriteInt32(number)
        b.WriteByte(state)
        b.WriteByte(severity)
        b.WriteUsVarChar(message)
        b.WriteBVarChar(serverName)
        ' The procedure name is always empty here, whereas SQL Server fills it in with the name of
        ' the stored procedure or trigger that raised the message.
        b.WriteBVarChar("")
        b.WriteInt32(line)
        WriteToken(If(isError, TokenError, TokenInfo), b)
    End Sub

    ' ---- result sets ----
    ''' <summary>How a result column goes on the wire (decided from its kind and, for strings and decimals, its values).</summary>
    Private Class WireColumn
        Public Source As ResultColumn
        Public Kind As ColumnKind
        Public Precision As Integer
        Public Scale As Integer
        Public MaxString As Boolean
        Public Nullable As Boolean
        ''' <summary>NOT NULL int/bigint/bit/float/money/datetime go as the fixed-length types (INT4...), as the
        ''' client derives the row format from the nullable flag.</summary>
        Public Fixed As Boolean
    End Class

    ''' <summary>COLMETADATA (+ TABNAME/COLINFO in browse mode) and the ROW tokens of one result set.</summary>
    Public Sub WriteResultSet(result As StatementResult, browseMode As Boolean)
        Dim rows = If(result.Rows, New List(Of Object()))
        Dim wire As New List(Of WireColumn)
        For i = 0 To result.Columns.Count - 1
            wire.Add(PrepareColumn(result.Columns(i), i, rows))
        Next
        WriteByte(TokenColMetadata)
        WriteUInt16(wire.Count)
        For Each w In wire
            WriteColumnMetadata(w)
        Next
        If browseMode AndAlso result.Columns.Exists(Function(c) Not String.IsNullOrEmpty(c.BaseTable)) Then WriteBrowseInfo(result.Columns)
        For Each row In rows
            WriteByte(TokenRow)
            For i = 0 To wire.Count - 1
                WriteValue(wire(i), If(i < row.Length, row(i), DBNull.Value))
            Next
        Next
    End Sub

    Private Shared Function PrepareColumn(c As ResultColumn, index As Integer, rows As List(Of Object())) As WireColumn
        Dim w As New WireColumn With {.Source = c, .Kind = c.Kind, .Precision = Math.Max(1, Math.Min(38, CInt(c.Precision))), .Scale = Math.Min(CInt(c.Scale), 38)}
        If w.Scale > w.Precision Then w.Precision = w.Scale
        ' The nullable flag is also set whenever any row holds a missing or null value, whereas
        ' SQL Server reports the nullability of the column or expression itself, whatever rows it
        ' returns.
        w.Nullable = c.Nullable OrElse rows.Exists(Function(row) index >= row.Length OrElse row(index) Is Nothing OrElse IsDBNull(row(index)))
        Select Case c.Kind
            Case ColumnKind.Int, ColumnKind.BigInt, ColumnKind.Bit, ColumnKind.Float, ColumnKind.Money, ColumnKind.DateTime
                w.Fixed = Not w.Nullable
            Case ColumnKind.NVarChar
                For Each row In rows
                    Dim v = If(index < row.Length, row(index), Nothing)
                    If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso ToText(v).Length > NVarCharMaxChars Then
                        w.MaxString = True
                        Exit For
                    End If
                Next
            ' Precision and scale are widened to fit the row values, whereas SQL Server reports
            ' the precision and scale of the declared type or expression and never adjusts them to
            ' the data.
            Case ColumnKind.Decimal
                ' Widen scale/precision when the values need it, so that no digits are lost.
                Dim intDigits = w.Precision - w.Scale
                For Each row In rows
                    Dim v = If(index < row.Length, row(index), Nothing)
                    If v Is Nothing OrElse IsDBNull(v) Then Continue For
                    Dim d As Decimal
                    Try
                        d = Convert.ToDecimal(v, Globalization.CultureInfo.InvariantCulture)
                    Catch ex As Exception
                        Continue For
                    End Try
                    Dim parts = Math.Abs(d).ToString(Globalization.CultureInfo.InvariantCulture).Split("."c)
                    Dim valueScale = If(parts.Length > 1, parts(1).TrimEnd("0"c).Length, 0)
                    Dim valueIntDigits = If(parts(0) = "0", 0, parts(0).Length)
                    If valueScale > w.Scale Then w.Scale = Math.Min(valueScale, 38)
                    If valueIntDigits > intDigits Then intDigits = valueIntDigits
                Next
                w.Precision = Math.Min(38, Math.Max(w.Precision, intDigits + w.Scale))
                If w.Scale > w.Precision Then w.Scale = w.Precision
        End Select
        Return w
    End Function

    Private Shared Function DecimalLength(precision As Integer) As Integer
        If precision <= 9 Then Return 5
        If precision <= 19 Then Return 9
        If precision <= 28 Then Return 13
        Return 17
    End Function

    Private Sub WriteColumnMetadata(w As WireColumn)
        Dim c = w.Source
        WriteInt32(0) ' user type
        Dim flags = 0
        If w.Nullable Then flags = flags Or &H1
        ' Identity columns are read-only; others "updatability unknown" (0x08), as the client decodes
        ' updatability with the mask 0x0B and would take read/write (0x04) for read-only.
        flags = flags Or If(c.IsIdentity, &H10, &H8)
        If c.IsKey Then flags = flags Or &H4000
        WriteUInt16(flags)
        If w.Fixed Then
            Select Case w.Kind
                Case ColumnKind.Int : WriteByte(&H38)
                Case ColumnKind.BigInt : WriteByte(&H7F)
                Case ColumnKind.Bit : WriteByte(&H32)
                Case ColumnKind.Float : WriteByte(&H3E)
                Case ColumnKind.Money : WriteByte(&H3C)
                Case ColumnKind.DateTime : WriteByte(&H3D)
            End Select
            WriteBVarChar(If(c.Name, ""))
            Return
        End If
        Select Case w.Kind
            Case ColumnKind.Int
                WriteByte(&H26) : WriteByte(4)
            Case ColumnKind.BigInt
                WriteByte(&H26) : WriteByte(8)
            Case ColumnKind.Bit
                WriteByte(&H68) : WriteByte(1)
            Case ColumnKind.Float
                WriteByte(&H6D) : WriteByte(8)
            Case ColumnKind.Money
                WriteByte(&H6E) : WriteByte(8)
            Case ColumnKind.Decimal
                WriteByte(&H6A) : WriteByte(DecimalLength(w.Precision)) : WriteByte(w.Precision) : WriteByte(w.Scale)
            Case ColumnKind.DateTime
                WriteByte(&H6F) : WriteByte(8)
            Case ColumnKind.NVarChar
                WriteByte(&HE7)
                ' The maximum length is always 8000 bytes, or MAX when some value exceeds 4000
                ' characters, whereas SQL Server sends the declared maximum length of the column.
                WriteUInt16(If(w.MaxString, &HFFFF, NVarCharMaxChars * 2))
                WriteBytes(Collation)
            Case ColumnKind.NText
                WriteByte(&H63)
                WriteInt32(&H7FFFFFFE)
                WriteBytes(Collation)
                WriteTableName(c.BaseTable)
            Case ColumnKind.VarBinary
                WriteByte(&HA5)
                WriteUInt16(&HFFFF)
        End Select
        WriteBVarChar(If(c.Name, ""))
    End Sub

    ''' <summary>Multi-part table name of NTEXT metadata and TABNAME: part count, then each part as US_VARCHAR.</summary>
    Private Sub WriteTableName(table As String)
        If String.IsNullOrEmpty(table) Then
            WriteByte(0)
            Return
        End If
        Dim parts = table.Split("."c)
        WriteByte(parts.Length)
        For Each p In parts
            WriteUsVarChar(p.Trim().Trim("["c, "]"c))
        Next
    End Sub

    Private Sub WriteBrowseInfo(columns As List(Of ResultColumn))
        Dim tables As New List(Of String)
        For Each c In columns
            If Not String.IsNullOrEmpty(c.BaseTable) AndAlso Not tables.Exists(Function(t) String.Equals(t, c.BaseTable, StringComparison.OrdinalIgnoreCase)) Then tables.Add(c.BaseTable)
        Next
        Dim tab As New TdsWriter
        For Each t In tables
            tab.WriteTableName(t)
        Next
        WriteToken(TokenTabName, tab)
        Dim info As New TdsWriter
        For i = 0 To columns.Count - 1
            Dim c = columns(i)
            info.WriteByte(i + 1)
            If String.IsNullOrEmpty(c.BaseTable) Then
                info.WriteByte(0)
                info.WriteByte(&H4) ' expression
            Else
                info.WriteByte(tables.FindIndex(Function(t) String.Equals(t, c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1)
                Dim status = 0
                If c.IsKey Then status = status Or &H8
                Dim differentName = Not String.IsNullOrEmpty(c.BaseColumn) AndAlso Not String.Equals(c.BaseColumn, c.Name, StringComparison.Ordinal)
                If differentName Then status = status Or &H20
                info.WriteByte(status)
                If differentName Then info.WriteBVarChar(c.BaseColumn)
            End If
        Next
        WriteToken(TokenColInfo, info)
    End Sub

    Private Shared Function ToText(v As Object) As String
        If TypeOf v Is String Then Return DirectCast(v, String)
        If TypeOf v Is DateTime Then Return DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return "0x" & BitConverter.ToString(DirectCast(v, Byte())).Replace("-", "")
        If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), "1", "0")
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub WriteValue(w As WireColumn, v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Select Case w.Kind
            Case ColumnKind.Int
                If isNull Then WriteByte(0) : Return
                WriteLength(w, 4) : WriteInt32(Convert.ToInt32(v, inv))
            Case ColumnKind.BigInt
                If isNull Then WriteByte(0) : Return
                WriteLength(w, 8) : WriteInt64(Convert.ToInt64(v, inv))
            Case ColumnKind.Bit
                If isNull Then WriteByte(0) : Return
                Dim b As Boolean
                If TypeOf v Is String Then
                    Dim s = DirectCast(v, String).Trim()
                    b = s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase)
                Else
                    b = Convert.ToBoolean(v, inv)
                End If
                WriteLength(w, 1) : WriteByte(If(b, 1, 0))
            Case ColumnKind.Float
                If isNull Then WriteByte(0) : Return
                WriteLength(w, 8) : WriteInt64(BitConverter.DoubleToInt64Bits(Convert.ToDouble(v, inv)))
            Case ColumnKind.Money
                If isNull Then WriteByte(0) : Return
                Dim scaled = CLng(Math.Round(Convert.ToDecimal(v, inv) * 10000D, MidpointRounding.AwayFromZero))
                WriteLength(w, 8)
                WriteInt32(CInt(scaled >> 32))
                WriteUInt32(CUInt(scaled And &HFFFFFFFFL))
            Case ColumnKind.Decimal
                If isNull Then WriteByte(0) : Return
                WriteDecimal(Convert.ToDecimal(v, inv), w.Precision, w.Scale)
            Case ColumnKind.DateTime
                If isNull Then WriteByte(0) : Return
                Dim d As DateTime
                If TypeOf v Is String Then d = DateTime.Parse(DirectCast(v, String), inv) Else d = Convert.ToDateTime(v, inv)
                Dim days = CInt((d.Date - SqlBaseDate).TotalDays)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks / TimeSpan.TicksPerSecond * 300.0, MidpointRounding.AwayFromZero))
                If ticks >= 300L * 86400 Then
                    days += 1
                    ticks -= 300L * 86400
                End If
                WriteLength(w, 8) : WriteInt32(days) : WriteUInt32(CUInt(ticks))
            Case ColumnKind.NVarChar
                If w.MaxString Then
                    WritePlp(If(isNull, Nothing, Encoding.Unicode.GetBytes(ToText(v))))
                ElseIf isNull Then
                    WriteUInt16(&HFFFF)
                Else
                    Dim bytes = Encoding.Unicode.GetBytes(ToText(v))
                    WriteUInt16(bytes.Length) : WriteBytes(bytes)
                End If
            Case ColumnKind.NText
                If isNull Then WriteByte(0) : Return
                WriteTextValue(Encoding.Unicode.GetBytes(ToText(v)))
            Case ColumnKind.VarBinary
                If isNull Then
                    WritePlp(Nothing)
                ElseIf TypeOf v Is Byte() Then
                    WritePlp(DirectCast(v, Byte()))
                Else
                    WritePlp(Encoding.UTF8.GetBytes(ToText(v)))
                End If
        End Select
    End Sub

    ''' <summary>The length byte of a nullable fixed-size value (none for the NOT NULL fixed-length types).</summary>
    Private Sub WriteLength(w As WireColumn, length As Integer)
        If Not w.Fixed Then WriteByte(length)
    End Sub

    ''' <summary>DECIMALN value: length, sign (1 = positive), magnitude scaled to the column scale, little endian.</summary>
    Private Sub WriteDecimal(d As Decimal, precision As Integer, scale As Integer)
        Dim bits = Decimal.GetBits(d)
        Dim valueScale = (bits(3) >> 16) And &HFF
        Dim magBytes(12) As Byte
        Buffer.BlockCopy(bits, 0, magBytes, 0, 12)
        Dim n As New BigInteger(magBytes)
        If scale >= valueScale Then
            n *= BigInteger.Pow(10, scale - valueScale)
        Else
            Dim divisor = BigInteger.Pow(10, valueScale - scale)
            Dim remainder As BigInteger
            n = BigInteger.DivRem(n, divisor, remainder)
            If remainder * 2 >= divisor Then n += 1
        End If
        Dim len = DecimalLength(precision)
        Dim raw = n.ToByteArray()
        Dim mag(len - 2) As Byte
        Buffer.BlockCopy(raw, 0, mag, 0, Math.Min(raw.Length, mag.Length))
        WriteByte(len)
        WriteByte(If(d < 0 AndAlso Not n.IsZero, 0, 1))
        WriteBytes(mag)
    End Sub

    ''' <summary>PLP value: total length, one chunk, terminator; NULL as the PLP NULL marker.</summary>
    Private Sub WritePlp(bytes As Byte())
        If bytes Is Nothing Then
            WriteInt64(-1)
            Return
        End If
        WriteInt64(bytes.Length)
        If bytes.Length > 0 Then
            WriteInt32(bytes.Length)
            WriteBytes(bytes)
        End If
        WriteInt32(0)
    End Sub

    ''' <summary>Text/ntext/image value: text pointer, timestamp, 4-byte length, data.</summary>
    Private Sub WriteTextValue(bytes As Byte())
        WriteByte(16)
        ' The text pointer and timestamp are sent as fixed filler bytes in this stub, whereas SQL
        ' Server sends a pointer and timestamp that identify the stored value.
        WriteBytes(New Byte(15) {})
        WriteBytes(New Byte(7) {})
        WriteInt32(bytes.Length)
        WriteBytes(bytes)
    End Sub

    ' ---- packets ----
    ''' <summary>Sends the buffered message as packets of at most packetSize bytes (header included), EOM on the last.</summary>
    Public Sub Send(stream As Stream, messageType As Byte, packetSize As Integer, spid As Integer, ByRef packetId As Byte)
        Dim data = _ms.ToArray()
        Dim chunkMax = packetSize - 8
        Dim offset = 0
        Do
            Dim count = Math.Min(chunkMax, data.Length - offset)
            Dim last = offset + count >= data.Length
            Dim packet(count + 7) As Byte
            packet(0) = messageType
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((count + 8) >> 8)
            packet(3) = CByte((count + 8) And &HFF)
            packet(4) = CByte((spid >> 8) And &HFF)
            packet(5) = CByte(spid And &HFF)
            packet(6) = packetId
            packet(7) = 0
            packetId = CByte((CInt(packetId) + 1) And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, count)
            stream.Write(packet, 0, packet.Length)
            offset += count
            If last Then Exit Do
        Loop
        stream.Flush()
        _ms = New MemoryStream
    End Sub
End Class
