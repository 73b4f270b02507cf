''' <summary>
''' Writes records files as the trend function reads them: a 186-byte header, then blocks of a
''' 16-byte header (ID, milliseconds of the day, day number from 0001-01-01 = 1, data length, 4
''' unused bytes) and their data, little-endian throughout.
''' </summary>
Friend Class TrendFile

    Public Const ID_CONFIGURATION As Short = &H0
    Public Const ID_CONVERSION As Short = &H1
    Public Const ID_EMPTY_SPECTRUM As Short = &H2
    Public Const ID_ANALYSIS As Short = &H8
    Public Const ID_LINK As Short = &H100

    Private ReadOnly m_Bytes As New IO.MemoryStream()

    ''' <summary>A file whose header starts with a_Id.</summary>
    Public Sub New(Optional ByVal a_Id As String = "RADAR  DATA 1.00")
        Put(Ascii(a_Id, 16))
        Put(Ascii("", 32))
        Put(Ascii("LR01", 16))
        For i As Integer = 1 To 4
            Put(Ascii("1.00", 24))
        Next
        m_Bytes.Write(New Byte(25) {}, 0, 26)
    End Sub

    Public Function Block(ByVal a_Id As Short, ByVal a_Time As Date, ByVal a_Data As Byte()) As TrendFile
        Put(BitConverter.GetBytes(a_Id))
        Put(BitConverter.GetBytes(CInt(a_Time.TimeOfDay.TotalMilliseconds)))
        Put(BitConverter.GetBytes(CInt((a_Time.Date - Date.MinValue).TotalDays) + 1))
        Put(BitConverter.GetBytes(CShort(a_Data.Length)))
        Put(New Byte(3) {})
        Put(a_Data)
        Return Me
    End Function

    ''' <summary>Configuration, conversion table and empty spectrum, as a recording starts.</summary>
    Public Function Settings(ByVal a_Time As Date) As TrendFile
        Return Block(ID_CONFIGURATION, a_Time, Configuration()).Block(ID_CONVERSION, a_Time, ConversionTable()).Block(ID_EMPTY_SPECTRUM, a_Time, EmptySpectrum())
    End Function

    Public Function Link(ByVal a_FileName As String) As TrendFile
        Return Block(ID_LINK, Date.Now, Ascii(a_FileName))
    End Function

    Public Sub Save(ByVal a_Path As String)
        IO.File.WriteAllBytes(a_Path, m_Bytes.ToArray())
    End Sub

    ''' <summary>
    ''' Tag TANK01, length unit m (45), conversion unit m3 (43), shown in cm (display length unit 1)
    ''' and m3 (display volume unit 0), tank height 10 m, blocking distance 0.5 m, factor 1.
    ''' </summary>
    Public Shared Function Configuration() As Byte()
        Dim d(109) As Byte
        Array.Copy(Ascii("TANK01", 10), d, 10)
        d(10) = 45
        d(11) = 43
        d(13) = 1
        d(14) = 0
        PutSingle(d, 34, 10)
        PutSingle(d, 38, 5)
        PutSingle(d, 46, 10)
        PutSingle(d, 54, 0.5)
        PutSingle(d, 78, 1)
        Return d
    End Function

    ''' <summary>Two points: level 0 m is 0 m3, level 10 m is 50 m3.</summary>
    Public Shared Function ConversionTable() As Byte()
        Dim d(19) As Byte
        d(0) = 2
        d(2) = 45
        d(3) = 43
        PutSingle(d, 12, 10)
        PutSingle(d, 16, 50)
        Return d
    End Function

    ''' <summary>Recording 0 (maxi, full), gain 3, 256 points of 100 + (i mod 50).</summary>
    Public Shared Function EmptySpectrum() As Byte()
        Dim d(20 + 512 - 1) As Byte
        d(0) = 0
        d(1) = 3
        PutSingle(d, 12, 10)
        Array.Copy(BitConverter.GetBytes(CShort(256)), 0, d, 16, 2)
        Array.Copy(BitConverter.GetBytes(CShort(512)), 0, d, 18, 2)
        For i As Integer = 0 To 255
            Array.Copy(BitConverter.GetBytes(CShort(EmptySpectrumLine(i))), 0, d, 20 + 2 * i, 2)
        Next
        Return d
    End Function

    Public Shared Function EmptySpectrumLine(ByVal i As Integer) As Integer
        Return 100 + i Mod 50
    End Function

    ''' <summary>
    ''' An analysis block as port 130 gives it (1168 bytes): the measured values from byte 6
    ''' (level and distance in mm, reflection in %, volume and ullage in l, current in mA), the
    ''' status bytes, 20 mm per spectrum line, the windows, and 512 lines from byte 144 with a peak
    ''' at a_Peak.
    ''' </summary>
    Public Shared Function Analysis(ByVal a_LevelMm As Double, ByVal a_CurrentmA As Double, ByVal a_Peak As Integer,
                                    Optional ByVal a_PeakErrorStatus As Byte = 0, Optional ByVal a_OperationRequest As Byte = 0,
                                    Optional ByVal a_OperationSensor As Short = 0) As Byte()
        Dim d(1167) As Byte
        Const N As Integer = 6
        Array.Copy(BitConverter.GetBytes(CShort(d.Length)), d, 2)
        Array.Copy(BitConverter.GetBytes(CShort(144)), 0, d, 4, 2)
        PutSingle(d, N + 0, a_LevelMm)
        PutSingle(d, N + 4, 10000 - a_LevelMm)
        PutSingle(d, N + 8, 40 + a_LevelMm / 1000)
        PutSingle(d, N + 12, a_LevelMm * 5)
        PutSingle(d, N + 16, 50000 - a_LevelMm * 5)
        PutSingle(d, N + 20, a_CurrentmA)
        d(N + 30) = a_PeakErrorStatus
        d(N + 40) = a_OperationRequest
        PutShort(d, N + 52, 3)
        PutShort(d, N + 54, 2000)
        PutShort(d, N + 62, a_Peak)
        PutShort(d, N + 66, a_Peak * 100)
        PutShort(d, N + 104, 30)
        PutShort(d, N + 106, 480)
        PutShort(d, N + 108, a_Peak - 10)
        PutShort(d, N + 110, a_Peak + 10)
        PutSingle(d, N + 128, 20)
        PutShort(d, N + 136, a_OperationSensor)
        For i As Integer = 0 To 511
            PutShort(d, 144 + 2 * i, SpectrumLine(i, a_Peak))
        Next
        Return d
    End Function

    Public Shared Function SpectrumLine(ByVal i As Integer, ByVal a_Peak As Integer) As Integer
        Return If(Math.Abs(i - a_Peak) <= 3, 3000, 100 + i Mod 7)
    End Function

    Private Shared Sub PutSingle(ByVal a_Data As Byte(), ByVal a_At As Integer, ByVal a_Value As Double)
        Array.Copy(BitConverter.GetBytes(CSng(a_Value)), 0, a_Data, a_At, 4)
    End Sub

    Private Shared Sub PutShort(ByVal a_Data As Byte(), ByVal a_At As Integer, ByVal a_Value As Integer)
        Array.Copy(BitConverter.GetBytes(CShort(a_Value)), 0, a_Data, a_At, 2)
    End Sub

    ''' <summary>The text as bytes, padded with spaces to a_Length (its own length when none is given).</summary>
    Private Shared Function Ascii(ByVal a_Text As String, Optional ByVal a_Length As Integer = -1) As Byte()
        If a_Length < 0 Then a_Length = a_Text.Length
        Return System.Text.Encoding.ASCII.GetBytes(a_Text.PadRight(a_Length).Substring(0, a_Length))
    End Function

    Private Sub Put(ByVal a_Bytes As Byte())
        m_Bytes.Write(a_Bytes, 0, a_Bytes.Length)
    End Sub

End Class
