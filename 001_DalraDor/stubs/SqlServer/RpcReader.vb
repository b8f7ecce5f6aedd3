Imports System.Globalization

''' <summary>
''' Reads an RPC request: the procedure, then each parameter's name and value as text (Nothing for
''' NULL), the types the client sends for sp_executesql.
''' </summary>
Public Class RpcReader

    ''' <summary>
    ''' The whole message, walked once from the start offset; each read helper advances
    ''' m_intPosition past what it returns.
    ''' </summary>
    Private m_abytData() As Byte
    Private m_intPosition As Integer

    ''' <summary>
    ''' intStart skips what precedes the RPC body, such as the ALL_HEADERS block whose length
    ''' TdsSession.HeadersLength gives.
    ''' </summary>
    Public Sub New(abytData() As Byte, intStart As Integer)
        m_abytData = abytData
        m_intPosition = intStart
    End Sub

    Public Function ProcedureName() As String
        Dim intLength As Integer = ReadUShort()
        Dim strName As String
        If intLength = &HFFFF Then
            ' A well-known procedure by number: 10 is sp_executesql.
            Dim intProcID As Integer = ReadUShort()
            strName = If(intProcID = 10, "sp_executesql", "procedure " & intProcID)
        Else
            ' Otherwise the length counts UTF-16 characters, so the name takes twice as many
            ' bytes.
            strName = Encoding.Unicode.GetString(ReadBytes(intLength * 2))
        End If
        ' Skips the two option-flag bytes after the procedure, leaving the position on the first
        ' parameter.
        ReadUShort()
        Return strName
    End Function

    Public Function Parameters() As List(Of KeyValuePair(Of String, String))
        Dim lstParams As New List(Of KeyValuePair(Of String, String))
        Do While m_intPosition < m_abytData.Length
            ' Each pass reads one whole parameter: a name whose length byte counts characters, a
            ' skipped status byte, then the typed value.
            Dim strName As String = Encoding.Unicode.GetString(ReadBytes(ReadByte() * 2))
            ReadByte()
            lstParams.Add(New KeyValuePair(Of String, String)(strName, ReadValue()))
        Loop
        Return lstParams
    End Function

    Private Function ReadValue() As String
        Dim bytType As Byte = ReadByte()
        Select Case bytType
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A
                ' Fixed-length types carry no length.
                Return FormatValue(bytType, ReadBytes(FixedLength(bytType)), 0)
            ' Types with a one-byte maximum length in their type info: that byte is skipped and
            ' the value's own one-byte length follows.
            Case &H26, &H68, &H6D, &H6F, &H24
                ReadByte()
                Return FormatValue(bytType, ReadLengthAndBytes(1), 0)
            ' Precision and scale types: the first two type-info bytes are skipped and the third
            ' is kept as the scale applied to the unscaled value.
            Case &H6A, &H6C
                ReadByte()
                ReadByte()
                Dim bytScale As Byte = ReadByte()
                Return FormatValue(bytType, ReadLengthAndBytes(1), bytScale)
            ' Two-byte-length character types: the maximum length and five collation bytes are
            ' skipped before the value's own two-byte length.
            Case &HA7, &HAF, &HE7, &HEF
                ReadUShort()
                ReadBytes(5)
                Return FormatValue(bytType, ReadLengthAndBytes(2), 0)
            ' Long character types: nine bytes of type info are skipped and the value carries a
            ' four-byte length.
            Case &H23, &H63
                ReadBytes(4)
                ReadBytes(5)
                Return FormatValue(bytType, ReadLengthAndBytes(4), 0)
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & bytType.ToString("X2") & " is not supported.")
        End Select
    End Function

    ''' <summary>
    ''' Every type not listed takes 8 bytes; in ReadValue's fixed list these are 0x7F, 0x3E and
    ''' 0x3D.
    ''' </summary>
    Private Shared Function FixedLength(bytType As Byte) As Integer
        Select Case bytType
            Case &H30, &H32 : Return 1
            Case &H34 : Return 2
            Case &H38, &H3B, &H3A : Return 4
            Case Else : Return 8
        End Select
    End Function

    ''' <summary>The value's bytes, or Nothing for NULL (a zero or all-ones length).</summary>
    Private Function ReadLengthAndBytes(intLengthSize As Integer) As Byte()
        ' Example: a one-byte length 0 or a two-byte 0xFFFF gives Nothing, while a two-byte 6
        ' returns the next six bytes.
        Dim lngLength As Long
        Select Case intLengthSize
            Case 1
                lngLength = ReadByte()
                If lngLength = 0 Then Return Nothing
            Case 2
                lngLength = ReadUShort()
                If lngLength = &HFFFF Then Return Nothing
            Case Else
                lngLength = BitConverter.ToUInt32(ReadBytes(4), 0)
                If lngLength = &HFFFFFFFFUI Then Return Nothing
        End Select
        Return ReadBytes(CInt(lngLength))
    End Function

    Private Shared Function FormatValue(bytType As Byte, abytValue() As Byte, bytScale As Byte) As String
        If abytValue Is Nothing Then Return Nothing
        Select Case bytType
            Case &HE7, &HEF, &H63
                Return Encoding.Unicode.GetString(abytValue)
            Case &HA7, &HAF, &H23
                ' Code page 28591 maps each byte to the character with the same code.
                Return Encoding.GetEncoding(28591).GetString(abytValue)
            Case &H6F, &H3D, &H3A
                Dim dtBase As New Date(1900, 1, 1)
                ' Four bytes are days since 1900-01-01 and minutes after midnight, each unsigned
                ' 16-bit.
                If abytValue.Length = 4 Then
                    Return dtBase.AddDays(BitConverter.ToUInt16(abytValue, 0)).AddMinutes(BitConverter.ToUInt16(abytValue, 2)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                End If
                ' Eight bytes are signed days and then three-hundredths of a second: 300 ticks
                ' give 300 * 10 / 3 = 1000 ms, so 0 days and 300 ticks format as 1900-01-01
                ' 00:00:01.000.
                Return dtBase.AddDays(BitConverter.ToInt32(abytValue, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(abytValue, 4) * 10 / 3.0)).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            Case &H6A, &H6C
                ' A sign byte (1 for positive), then the unscaled value, least significant byte first.
                Dim abytMagnitude(11) As Byte
                ' At most twelve magnitude bytes are copied and the rest stay zero; example: bytes
                ' 01 39 30 00 00 with scale 2 give 0x3039 = 12345 scaled to 123.45, positive
                ' because the sign byte is not 0.
                Array.Copy(abytValue, 1, abytMagnitude, 0, Math.Min(12, abytValue.Length - 1))
                Return New Decimal(BitConverter.ToInt32(abytMagnitude, 0), BitConverter.ToInt32(abytMagnitude, 4), BitConverter.ToInt32(abytMagnitude, 8), abytValue(0) = 0, bytScale).ToString(CultureInfo.InvariantCulture)
            Case &H6D, &H3B, &H3E
                ' Four bytes are read as a Single, anything else as a Double.
                If abytValue.Length = 4 Then Return BitConverter.ToSingle(abytValue, 0).ToString(CultureInfo.InvariantCulture)
                Return BitConverter.ToDouble(abytValue, 0).ToString(CultureInfo.InvariantCulture)
            Case &H24
                Return New Guid(abytValue).ToString()
            Case Else
                ' Integer bytes go into the low end of a zeroed eight-byte buffer read as a
                ' little-endian Int64: 34 12 gives 0x1234 = 4660.
                Dim abytLong(7) As Byte
                Array.Copy(abytValue, abytLong, abytValue.Length)
                Return BitConverter.ToInt64(abytLong, 0).ToString(CultureInfo.InvariantCulture)
        End Select
    End Function

    Private Function ReadByte() As Byte
        ' The position moves first, so the byte returned is the one at the old position.
        m_intPosition += 1
        Return m_abytData(m_intPosition - 1)
    End Function

    Private Function ReadUShort() As Integer
        m_intPosition += 2
        ' BitConverter follows the machine's byte order, little-endian on the usual platforms,
        ' which matches the wire.
        Return BitConverter.ToUInt16(m_abytData, m_intPosition - 2)
    End Function

    Private Function ReadBytes(intCount As Integer) As Byte()
        ' A count of 0 gives an empty array; reading past the end throws from Array.Copy before
        ' the position moves.
        Dim abytValue(intCount - 1) As Byte
        Array.Copy(m_abytData, m_intPosition, abytValue, 0, intCount)
        m_intPosition += intCount
        Return abytValue
    End Function
End Class
