''' <summary>
''' Converts between numeric values and fixed-width hexadecimal text, two uppercase digits per byte,
''' and holds no state. Writing goes value to BitConverter bytes to GetHexString, which emits them
''' in array order or reversed; reading goes FromHex to GetByteArrayFromHexString to GetValOfHex to
''' DecodeNibble, then BitConverter rebuilds the value. A format of 0 keeps BitConverter's machine
''' byte order and any other value reverses it, so a round trip must use the same format both ways.
''' Parsing reports bad input by returning False rather than throwing, and the direct methods wrap
''' FromHex with a fixed format.
''' </summary>
Friend Class CRawConv

#Region "if different value type"
    Friend Function UInt16ToInt(ByVal a_uint16 As UInt16) As Integer
        ' Goes through the decimal text, so every UInt16 (0 to 65535) fits in an Integer.
        Return Integer.Parse(a_uint16.ToString)
    End Function
    Friend Function IntToUInt16(ByVal a_int As Integer) As UInt16
        ' Keeps only the first two bytes BitConverter produces, which on a little-endian machine
        ' are the low 16 bits, e.g. 65537 becomes 1 and -1 becomes 65535.
        Dim byteArr As Byte() = BitConverter.GetBytes(a_int)
        Dim result As UInt16 = BitConverter.ToUInt16(byteArr, 0)
        Return result
    End Function
    Friend Function UInt32ToInt(ByVal a_uint32 As UInt32) As Integer
        ' Values above Integer.MaxValue make Integer.Parse throw OverflowException, which is not
        ' caught here.
        Return Integer.Parse(a_uint32.ToString)
    End Function
#End Region

#Region "Conversion type"
#Region "Conversion type - Hex"
#Region "Private"
    ''' <summary>
    ''' Maps one hex digit of either case to 0 to 15 in a_nib; a_nib is left unchanged and False
    ''' returned for any other character.
    ''' </summary>
    Private Function DecodeNibble(ByRef a_nib As Byte, ByVal a_c As Char) As Boolean
        Try
            Select Case a_c
                Case "0"c To "9"c
                    a_nib = CByte(AscW(a_c) - AscW("0"c))
                Case "A"c To "F"c
                    a_nib = CByte(AscW(a_c) - AscW("A"c) + 10)
                Case "a"c To "f"c
                    a_nib = CByte(AscW(a_c) - AscW("a"c) + 10)
                Case Else
                    Return False
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function GetValOfHex(ByRef a_byte As Byte, ByVal a_str As String, ByVal a_startIdx As Integer) As Boolean
        Dim tmpByte(1) As Byte
        Try
            ' Plain Or evaluates both digits; an index past the string end throws and is caught
            ' below as False. The first character is the high nibble, e.g. "3F" gives 3*16+15 =
            ' 63.
            If Not DecodeNibble(tmpByte(0), a_str(a_startIdx)) _
                    Or Not DecodeNibble(tmpByte(1), a_str(a_startIdx + 1)) Then
                Return False
            End If
            a_byte = CByte(tmpByte(0) * 16 + tmpByte(1))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function GetByteArrayFromHexString(ByRef a_arr As Byte(), ByVal a_str As String, _
            ByVal a_startIdx As Integer, ByVal a_format As Integer, ByVal a_len As Integer) As Boolean
        Try
            ' With a_len 0 this is an empty array and the method returns True having read nothing.
            Dim tmpArr(a_len - 1) As Byte

            For i As Integer = 0 To a_len - 1
                ' Each byte takes two characters, so a_len bytes need a_len*2 characters from
                ' a_startIdx.
                If Not GetValOfHex(tmpArr(i), a_str, a_startIdx + i * 2) Then
                    Return False
                End If
            Next
            ' Reversal makes the text read as most significant byte first on a little-endian
            ' machine: "1234" with format 1 becomes {&H34,&H12}, which ToUInt16 reads as &H1234.
            If a_format <> 0 Then Array.Reverse(tmpArr)
            a_arr = tmpArr
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Hex - public"
#Region "number to hex string"
    Friend Function ToHex(ByVal a_byte As Byte) As String
        ' Hex$ gives no leading zero, so 10 would be "A"; the prefix makes it "0A" and keeps every
        ' byte two characters wide.
        If a_byte < &H10 Then
            Return Hex$(0) + Hex$(a_byte)
        End If
        Return Hex$(a_byte)
    End Function

    Friend Function ToHex(ByVal a_short As Int16, ByVal a_format As Integer) As String
        Dim tmpArr As Byte() = BitConverter.GetBytes(a_short)
        Dim tmpStr As String = GetHexString(tmpArr, a_format)

        Return tmpStr
    End Function

    Friend Function ToHex(ByVal a_Uint32 As UInt32, ByVal a_format As Integer) As String
        Dim tmpArr As Byte() = BitConverter.GetBytes(a_Uint32)
        Dim tmpStr As String = GetHexString(tmpArr, a_format)

        Return tmpStr
    End Function

    Friend Function ToHex(ByVal a_Uint16 As UInt16, ByVal a_format As Integer) As String
        Dim tmpArr As Byte() = BitConverter.GetBytes(a_Uint16)
        Dim tmpStr As String = GetHexString(tmpArr, a_format)

        Return tmpStr
    End Function

    Friend Function ToHex(ByVal a_sng As Single, ByVal a_format As Integer) As String
        '単精度浮動小数点数
        Dim tmpArr As Byte() = BitConverter.GetBytes(a_sng)
        Dim tmpStr As String = GetHexString(tmpArr, a_format)

        Return tmpStr
    End Function
    ''' <summary>
    ''' Format 0 walks the bytes from first to last, any other value from last to first; for UInt16
    ''' &amp;H1234 on a little-endian machine that gives "3412" and "1234" respectively.
    ''' </summary>
    Private Function GetHexString(ByVal a_arr As Byte(), ByVal a_format As Integer) As String
        Dim start As Integer
        Dim last As Integer
        Dim dir As Integer

        If a_format = 0 Then
            start = 0
            last = a_arr.Length - 1
            dir = 1
        Else
            start = a_arr.Length - 1
            last = 0
            dir = -1
        End If

        Dim tmpStr As String
        For i As Integer = start To last Step dir
            ' tmpStr starts as Nothing, which VB concatenation treats as an empty string.
            tmpStr = tmpStr + ToHex(a_arr(i))
        Next

        Return tmpStr
    End Function
#End Region

#Region "Hex string to number"
    Friend Function FromHex(ByRef a_byte As Byte, ByVal a_str As String, ByVal a_startIdx As Integer) As Boolean
        Dim tmpArr As Byte()
        ' A single byte has no byte order, so format 0 is passed.
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, 0, 1) Then
            Return False
        End If

        a_byte = tmpArr(0)
        Return True
    End Function
    Friend Function FromHex(ByRef a_int16 As Int16, ByVal a_str As String, ByVal a_startIdx As Integer, ByVal a_format As Integer) As Boolean
        Dim tmpArr As Byte()
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, a_format, 2) Then
            Return False
        End If

        ' a_int16 is only assigned on success; on failure the caller's value stays as it was.
        a_int16 = BitConverter.ToInt16(tmpArr, 0)
        Return True
    End Function
    Friend Function FromHex(ByRef a_word As UInt16, ByVal a_str As String, ByVal a_startIdx As Integer, ByVal a_format As Integer) As Boolean
        Dim tmpArr As Byte()
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, a_format, 2) Then
            Return False
        End If

        a_word = BitConverter.ToUInt16(tmpArr, 0)
        Return True
    End Function
    Friend Function FromHex(ByRef a_Dword As UInt32, ByVal a_str As String, ByVal a_startIdx As Integer, ByVal a_format As Integer) As Boolean
        Dim tmpArr As Byte()
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, a_format, 4) Then
            Return False
        End If

        a_Dword = BitConverter.ToUInt32(tmpArr, 0)
        Return True
    End Function
    Friend Function FromHex(ByRef a_single As Single, ByVal a_str As String, ByVal a_startIdx As Integer, ByVal a_format As Integer) As Boolean
        Dim tmpArr As Byte()
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, a_format, 4) Then
            Return False
        End If

        a_single = BitConverter.ToSingle(tmpArr, 0)
        Return True
    End Function
    Friend Function FromHex(ByRef a_double As Double, ByVal a_str As String, ByVal a_startIdx As Integer, ByVal a_format As Integer) As Boolean
        Dim tmpArr As Byte()
        If Not GetByteArrayFromHexString(tmpArr, a_str, a_startIdx, a_format, 8) Then
            Return False
        End If

        a_double = BitConverter.ToDouble(tmpArr, 0)
        Return True
    End Function
#End Region
#End Region
#End Region
#End Region

#Region "direct method"
    Friend Function GetIntegerFromInt8(ByVal a_str As String, ByVal a_startIdx As Integer) As Integer
        Dim tmpByte As Byte
        ' The Boolean result is ignored, so malformed text leaves tmpByte at 0 and the method
        ' returns 0.
        FromHex(tmpByte, a_str, a_startIdx)

        Dim tmpInt As Integer
        If (tmpByte And &H80) <> 0 Then
            ' Reads the byte as two's complement: &HFF gives -(128 - 127) = -1 and &H80 gives
            ' -128.
            tmpInt = -(&H80 - (tmpByte And Not &H80))
        Else
            tmpInt = tmpByte
        End If
        Return tmpInt
    End Function
    Friend Function GetIntegerFromUint8(ByVal a_str As String, ByVal a_startIdx As Integer) As Integer
        Dim tmpByte As Byte
        FromHex(tmpByte, a_str, a_startIdx)

        Return tmpByte
    End Function
    Friend Function GetIntegerFromInt16(ByVal a_str As String, ByVal a_startIdx As Integer) As Integer
        Dim tmpInt16 As Int16
        ' Format 1 reads the text most significant byte first, unlike the unsigned 16-bit and
        ' 32-bit readers below, which use format 0.
        FromHex(tmpInt16, a_str, a_startIdx, 1)
        Return Integer.Parse(tmpInt16.ToString)
    End Function
    Friend Function GetIntegerFromUint16(ByVal a_str As String, ByVal a_startIdx As Integer) As Integer
        Dim tmpInt16 As UInt16
        ' With format 0, "3412" yields &H1234 on a little-endian machine.
        FromHex(tmpInt16, a_str, a_startIdx, 0)
        Return Integer.Parse(tmpInt16.ToString)
    End Function
    Friend Function GetLongFromUint32(ByVal a_str As String, ByVal a_startIdx As Integer) As Long
        Dim tmpuint32 As UInt32
        FromHex(tmpuint32, a_str, a_startIdx, 0)
        ' Long is used because UInt32 values above Integer.MaxValue would not fit in an Integer.
        Return Long.Parse(tmpuint32.ToString)
    End Function
    Friend Function GetDoubleFromSingle(ByVal a_str As String, ByVal a_startIdx As Integer) As Double
        Dim tmpSingle As Single
        FromHex(tmpSingle, a_str, a_startIdx, 0)
        ' Widening from Single to Double is exact, so no precision is gained or lost.
        Return tmpSingle
    End Function
#End Region

End Class
