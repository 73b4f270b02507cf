' Builds, checks and decodes one binary record block made of a 16-byte header (block ID,
' millisecond-of-day and day-count time stamp, data length, spare field) followed by a data
' portion. Each Init overload turns its input (a byte array, a file position, a text, or a list of
' function arguments) into a raw byte array. It then hands that array to CreateBlock, which parses
' the header, checks the data length for the block type and keeps the header and data portion as
' instance state. The typed GetBlockData overloads then decode that data portion into
' configuration, conversion, empty spectrum, numeric, analog, comment or link structures, or write
' it back out as bytes, and each one returns False while the block is invalid or of a different
' type. The GetDataFromArr and SetDataToArray helpers do all the field-level reading and writing
' at fixed byte offsets.
Imports System.IO
Imports System.Text

Friend Class CRecordsDataBlock
    Inherits Object

#Region "    Nested Structures and Enumerations for CRecordsDataBlock Class  "

    Friend Structure T_BLOCK
        Dim Header As T_BLOCK_HEADER
        Dim DataPortion() As Byte
    End Structure

    ''' <summary>
    ''' Mirrors the 16 header bytes: Int16 ID, Int32 milliseconds of the day, Int32 day count, Int16
    ''' data length and an Int32 that is stored and written back but never interpreted.
    ''' </summary>
    Friend Structure T_BLOCK_HEADER
        Dim BlockIdentification As Short
        Dim TimeStamp_ms As Integer
        Dim TimeStamp_days As Integer
        Dim DataLength As Short
        Dim Unused As Integer
    End Structure

    ''' <summary>
    ''' Byte offsets of each header field inside the 16-byte header; they add up as 2 + 4 + 4 + 2 +
    ''' 4 = 16.
    ''' </summary>
    Private Enum eHeader_BLOCK
        BlockIdentification = 0
        TimeStamp_ms = 2
        TimeStamp_Date = 6
        DataLength = 10
        Unused = 12
    End Enum

    ''' <summary>
    ''' Block ID values as stored in the first header Int16; CreateBlock marks any other value
    ''' invalid.
    ''' </summary>
    Friend Enum eBlockID
        ConfigurationData = &H0S
        ConversionData = &H1S
        EmptySpectrumData = &H2S
        AnalisisData = &H8S
        CommentData = &H10S
        LinkData = &H100S
    End Enum

    ''' <summary>
    ''' Argument indexes, relative to the offset passed to Init, for a conversion table: count, two
    ''' units, then up to 30 level values starting at index 3 and 30 volume values starting at index
    ''' 33.
    ''' </summary>
    Private Enum eConversionData
        Points = 0
        LevelUnit = 1
        VolumeUnit = 2
        LevelValues = 3
        VolumeValues = 33
    End Enum

    ''' <summary>
    ''' Argument order for a configuration block: the argument at a_off + k carries the field whose
    ''' value here is k, from Tag (0) to MaxiStillwell (41).
    ''' </summary>
    Friend Enum eCfgData
        Tag = 0
        LengthUnit = 1
        ConversionUnit
        DisplayLanguage
        DisplayLengthUnit
        DisplayVolumeUnit
        OutputFct
        OutputRange
        OutputErrorDelay
        MeasuringMode
        TankType
        AntennaType
        PipeEnable
        OverfillDetectionEnable
        MultipleReflectionEnable
        EmptySpectrumEnable
        PeakLostAlarm
        TemperatureAlarm
        OverfillAlarm
        MiniAmplitudeRequired
        MaxiAmplitudeRequired
        MiniPeakRequired
        TankHeight
        TimeConstant
        CurrentScale_Min
        CurrentScale_Max
        AntennaExtension
        DistancePiece
        BlockingDistance
        PipeDiameter
        PipeHeight
        TracingVelocity
        EpsilonRProduct
        CorrectionOffset
        CorrectionFactor
        OverfillDetectionThreshold
        MiniPlausibleWindow
        MiniSweepFrequency
        MaxiSweepFrequency
        MaxiTankHeight
        MiniStillwell
        MaxiStillwell
    End Enum

    Friend Structure T_CONVERSION_DATA
        Dim PointsNum As Short
        Dim LengthUnit As Byte
        Dim VolumeUnit As Byte
        Dim Level() As Single
        Dim Volume() As Single
    End Structure

    Friend Structure T_LINK_DATA
        Dim FileName As String
    End Structure

    Friend Structure T_COMMENT_DATA
        Dim TextString As String
    End Structure

#End Region

#Region " Constant Declaration "

    ''' <summary>
    ''' Declared as 160, but Buf in the numeric reader is declared with this as its upper bound, so
    ''' that buffer holds 161 bytes.
    ''' </summary>
    Private Const SIZE_OF_NUMERIC_AND_ANALOG_DATA = 160
    Private Const SIZE_OSCILLOSCOPE As Integer = 500
    Private Const SIZE_SNAPSHOT As Integer = 200
    Private Const SIZE_SPECTRUM As Integer = 1024

    ''' <summary>
    ''' Header size; a block's total length is always this plus the data length.
    ''' </summary>
    Private Const BLOCK_HEADER_LENGTH As Integer = 16
    ''' <summary>
    ''' Exact data length a configuration block must have, checked both in CreateBlock and in the
    ''' configuration reader.
    ''' </summary>
    Private Const CONFIG_BLOCK_LENGTH As Integer = 110
    ''' <summary>
    ''' Upper limit on conversion table points; with 8 bytes per point this caps conversion data at
    ''' 4 + 30 * 8 = 244 bytes.
    ''' </summary>
    Private Const MAXI_POINT_NUMBER_IN_CONVERSION_TABLE As Integer = 30

#End Region

#Region " Variable Declarations "

    Private m_RC As New CRawConv
    ''' <summary>
    ''' Starts True so a new instance reports invalid until an Init call succeeds; CreateBlock
    ''' resets it to False on each call before validating.
    ''' </summary>
    Private m_BlockInvalid As Boolean = True

    ''' <summary>
    ''' Only stored and returned here; nothing in this class reads it.
    ''' </summary>
    Private m_StartOffsetInFile As Integer

    Private m_BlockHeader As T_BLOCK_HEADER
    ''' <summary>
    ''' Sized by CreateBlock to exactly the header's DataLength, so its length and
    ''' m_BlockHeader.DataLength stay equal for a valid block.
    ''' </summary>
    Private m_DataPortion() As Byte
#End Region

#Region " Variable Access Property "

    Friend Property OffsetInFile() As Integer
        Get
            Return m_StartOffsetInFile
        End Get
        Set(ByVal Value As Integer)
            m_StartOffsetInFile = Value
        End Set
    End Property

    Friend ReadOnly Property IsBlockInvalid() As Boolean
        Get
            Return m_BlockInvalid
        End Get
    End Property

    ''' <summary>
    ''' Total byte size of the block as GetBlockData would serialize it, or 0 when invalid.
    ''' </summary>
    Friend ReadOnly Property BlockLength() As Integer
        Get
            If Not m_BlockInvalid Then
                Return BLOCK_HEADER_LENGTH + m_DataPortion.Length
            End If

            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns ConfigurationData (0) for an invalid block, which is also a real ID, so callers must
    ''' check IsBlockInvalid before trusting this.
    ''' </summary>
    Friend ReadOnly Property BlockId() As eBlockID
        Get
            If Not m_BlockInvalid Then
                Return m_BlockHeader.BlockIdentification
            End If

            Return eBlockID.ConfigurationData
        End Get
    End Property

    ''' <summary>
    ''' Converts between DateTime and the header's day count plus milliseconds of the day; see
    ''' GetTimeStamp_days and GetTimeStamp_ms for the arithmetic.
    ''' </summary>
    Friend Property TimeStamp() As DateTime
        Get
            Return GetTimeStamp_Date(m_BlockHeader.TimeStamp_days, m_BlockHeader.TimeStamp_ms)
        End Get
        Set(ByVal Value As DateTime)
            m_BlockHeader.TimeStamp_ms = GetTimeStamp_ms(Value)
            m_BlockHeader.TimeStamp_days = GetTimeStamp_days(Value)
        End Set
    End Property

    Friend Property TimeStamp_ms() As Integer
        Get
            Return m_BlockHeader.TimeStamp_ms
        End Get
        Set(ByVal Value As Integer)
            m_BlockHeader.TimeStamp_ms = Value
        End Set
    End Property

    Friend Property TimeStamp_days() As Integer
        Get
            Return m_BlockHeader.TimeStamp_days
        End Get
        Set(ByVal Value As Integer)
            m_BlockHeader.TimeStamp_days = Value
        End Set
    End Property

#End Region

#Region " Class Method Definitions "
    ''' <summary>
    ''' Parses a block already held in memory, starting at a_Off.
    ''' </summary>
    Public Sub Init(ByVal a_arr() As Byte, ByVal a_Off As Integer)
        CreateBlock(a_arr, a_Off)
    End Sub

    ''' <summary>
    ''' Reads one block from a file at a_Off: first the 16-byte header, then DataLength more bytes.
    ''' Any short read or exception leaves the block invalid.
    ''' </summary>
    Public Sub Init(ByVal fs As System.IO.FileStream, ByVal a_Off As Integer)
        Try
            Dim Hdr(BLOCK_HEADER_LENGTH - 1) As Byte
            Dim DataLen As Int16
            fs.Position = a_Off
            If fs.Read(Hdr, 0, BLOCK_HEADER_LENGTH) <> BLOCK_HEADER_LENGTH Then CreateBlock(Nothing, 0) : Exit Sub
            ' Data length sits at header offset 10 (eHeader_BLOCK.DataLength).
            DataLen = BitConverter.ToInt16(Hdr, 10)
            ' Grows the header buffer so the data portion lands right after the header, giving
            ' CreateBlock one contiguous array starting at 0.
            ReDim Preserve Hdr(BLOCK_HEADER_LENGTH + DataLen - 1)
            fs.Position = a_Off + BLOCK_HEADER_LENGTH
            If fs.Read(Hdr, BLOCK_HEADER_LENGTH, DataLen) <> DataLen Then CreateBlock(Nothing, 0) : Exit Sub
            CreateBlock(Hdr, 0)
        Catch objException As Exception
            CreateBlock(Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a text block time-stamped with the current time. For "abc" the array has 16 + 3 + 1 =
    ''' 20 bytes: text at 16..18, a zero at 19, and DataLength 3. CreateBlock therefore copies only
    ''' the three text bytes, and the trailing zero is not kept.
    ''' </summary>
    Public Sub Init(ByVal a_BlockType As eBlockID, ByVal a_str As String)
        Dim DataLen As Integer
        Dim time As DateTime = DateTime.Now
        Dim Arr() As Byte

        DataLen = a_str.Length()
        ReDim Preserve Arr(BLOCK_HEADER_LENGTH + DataLen)
        SetDataToArray(Arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))
        SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(time))
        SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(time))
        SetDataToArray(Arr, eHeader_BLOCK.DataLength, CShort(DataLen))
        ' Passing the text's own length means no space padding is added; characters whose code is
        ' above 255 make the string writer skip the whole text.
        SetDataToArray(Arr, BLOCK_HEADER_LENGTH, a_str, DataLen)
        SetDataToArray(Arr, BLOCK_HEADER_LENGTH + DataLen, CByte(0))
        CreateBlock(Arr, 0)

    End Sub

    ''' <summary>
    ''' Builds an empty spectrum block or, for any other type, a block whose data comes from GetAD,
    ''' with the given time stamp. A Nothing string, a False result from the converter, or an
    ''' exception leaves the block invalid.
    ''' </summary>
    Public Sub Init(ByVal a_BlockType As eBlockID, ByVal a_TimeStamp As DateTime, ByVal a_str As String)
        Dim Arr() As Byte
        Dim objCb2 As New CHBT_2

        Dim Bin() As Byte

        Try
            If Not a_str Is Nothing Then

                If a_BlockType = eBlockID.EmptySpectrumData Then
                    If a_str <> "" Then
                        If Not objCb2.GetES(Bin, a_str) Then
                            CreateBlock(Nothing, 0) : Exit Sub
                        End If
                    Else
                        ' An empty string yields 20 zero bytes, which is the minimum CreateBlock
                        ' accepts for an empty spectrum block.
                        ReDim Bin(19)
                    End If
                Else
                    If Not objCb2.GetAD(Bin, a_str) Then
                        CreateBlock(Nothing, 0) : Exit Sub
                    End If
                End If

                ' Header plus converted bytes, so DataLength equals Bin.Length and CreateBlock
                ' copies the whole converted data.
                ReDim Arr(BLOCK_HEADER_LENGTH + Bin.Length - 1)
                SetDataToArray(Arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))

                SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(a_TimeStamp))
                SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(a_TimeStamp))
                SetDataToArray(Arr, eHeader_BLOCK.DataLength, CShort(Bin.Length))
                Array.Copy(Bin, 0, Arr, BLOCK_HEADER_LENGTH, Bin.Length)
                CreateBlock(Arr, 0)
            Else
                CreateBlock(Nothing, 0)
            End If
        Catch objException As Exception
            CreateBlock(Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a block from function arguments starting at a_off. Configuration and conversion
    ''' blocks get a data portion. For any other type except empty spectrum, only the header is
    ''' written and its DataLength stays 0. An exception only sets the invalid flag and leaves the
    ''' previous header and data untouched.
    ''' </summary>
    Public Sub Init(ByVal a_BlockType As eBlockID, ByVal a_TimeStamp As DateTime, ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_off As Integer)
        Dim Arr() As Byte
        Dim i As Integer
        Dim objRC As New CRawConv
        Dim NumberOfPoints As Integer

        Try
            If a_BlockType = eBlockID.EmptySpectrumData Then
                ' Delegates to the string overload, which handles both the empty and the converted
                ' cases.
                Init(eBlockID.EmptySpectrumData, a_TimeStamp, a_args(a_off).Value)
            Else
                ReDim Arr(BLOCK_HEADER_LENGTH - 1)
                SetDataToArray(Arr, eHeader_BLOCK.BlockIdentification, CShort(a_BlockType))
                SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_ms, GetTimeStamp_ms(a_TimeStamp))
                SetDataToArray(Arr, eHeader_BLOCK.TimeStamp_Date, GetTimeStamp_days(a_TimeStamp))

                Select Case a_BlockType
                    Case eBlockID.ConfigurationData
                        ' The 110-byte data length is fixed, so the array is grown to 16 + 110 =
                        ' 126 bytes (upper bound 125).
                        SetDataToArray(Arr, eHeader_BLOCK.DataLength, CONFIG_BLOCK_LENGTH)
                        ReDim Preserve Arr(125)

                        ' Offsets below are file offsets; subtracting 16 gives the data offsets
                        ' the configuration reader uses. The tag takes 10 bytes at data 0..9 and
                        ' is space padded, so it reads back with trailing spaces.
                        SetDataToArray(Arr, BLOCK_HEADER_LENGTH, a_args(a_off + 0).Value, 10)
                        ' Arguments 1 to 18 become single bytes at data offsets 10 to 27; CByte
                        ' throws for values outside 0..255, which ends the whole build in the
                        ' catch.
                        SetDataToArray(Arr, 26, CByte(a_args(a_off + 1).IntValue))
                        SetDataToArray(Arr, 27, CByte(a_args(a_off + 2).IntValue))
                        SetDataToArray(Arr, 28, CByte(a_args(a_off + 3).IntValue))
                        SetDataToArray(Arr, 29, CByte(a_args(a_off + 4).IntValue))
                        SetDataToArray(Arr, 30, CByte(a_args(a_off + 5).IntValue))
                        SetDataToArray(Arr, 31, CByte(a_args(a_off + 6).IntValue))
                        SetDataToArray(Arr, 32, CByte(a_args(a_off + 7).IntValue))
                        SetDataToArray(Arr, 33, CByte(a_args(a_off + 8).IntValue))
                        SetDataToArray(Arr, 34, CByte(a_args(a_off + 9).IntValue))
                        SetDataToArray(Arr, 35, CByte(a_args(a_off + 10).IntValue))
                        SetDataToArray(Arr, 36, CByte(a_args(a_off + 11).IntValue))
                        SetDataToArray(Arr, 37, CByte(a_args(a_off + 12).IntValue))
                        SetDataToArray(Arr, 38, CByte(a_args(a_off + 13).IntValue))
                        SetDataToArray(Arr, 39, CByte(a_args(a_off + 14).IntValue))
                        SetDataToArray(Arr, 40, CByte(a_args(a_off + 15).IntValue))
                        SetDataToArray(Arr, 41, CByte(a_args(a_off + 16).IntValue))
                        SetDataToArray(Arr, 42, CByte(a_args(a_off + 17).IntValue))
                        SetDataToArray(Arr, 43, CByte(a_args(a_off + 18).IntValue))
                        ' Arguments 19 to 21 land two bytes apart at data offsets 28, 30 and 32,
                        ' matching where the reader takes MiniAmplitudeRequired,
                        ' MaxiAmplitudeRequired and MiniPeakRequired.
                        SetDataToArray(Arr, 44, a_args(a_off + 19).IntValue)
                        SetDataToArray(Arr, 46, a_args(a_off + 20).IntValue)
                        SetDataToArray(Arr, 48, a_args(a_off + 21).IntValue)
                        ' DoubleValue goes through the Double overload, which narrows it to a
                        ' 4-byte Single; these four fill data offsets 34, 38, 42 and 46.
                        SetDataToArray(Arr, 50, a_args(a_off + 22).DoubleValue)
                        SetDataToArray(Arr, 54, a_args(a_off + 23).DoubleValue)
                        SetDataToArray(Arr, 58, a_args(a_off + 24).DoubleValue)
                        SetDataToArray(Arr, 62, a_args(a_off + 25).DoubleValue)
                        ' Again two bytes apart: data offsets 50 and 52 (AntennaExtension,
                        ' DistancePiece).
                        SetDataToArray(Arr, 66, a_args(a_off + 26).IntValue)
                        SetDataToArray(Arr, 68, a_args(a_off + 27).IntValue)

                        ' From here every value is a 4-byte Single at data offsets 54 through 106,
                        ' the last one ending exactly at data byte 110.
                        SetDataToArray(Arr, 70, a_args(a_off + 28).DoubleValue)
                        SetDataToArray(Arr, 74, a_args(a_off + 29).DoubleValue)
                        SetDataToArray(Arr, 78, a_args(a_off + 30).DoubleValue)
                        SetDataToArray(Arr, 82, a_args(a_off + 31).DoubleValue)
                        SetDataToArray(Arr, 86, a_args(a_off + 32).DoubleValue)
                        SetDataToArray(Arr, 90, a_args(a_off + 33).DoubleValue)
                        SetDataToArray(Arr, 94, a_args(a_off + 34).DoubleValue)

                        SetDataToArray(Arr, 98, a_args(a_off + 35).DoubleValue)
                        SetDataToArray(Arr, 102, a_args(a_off + 36).DoubleValue)
                        SetDataToArray(Arr, 106, a_args(a_off + 37).DoubleValue)

                        SetDataToArray(Arr, 110, a_args(a_off + 38).DoubleValue)
                        SetDataToArray(Arr, 114, a_args(a_off + 39).DoubleValue)
                        SetDataToArray(Arr, 118, a_args(a_off + 40).DoubleValue)
                        SetDataToArray(Arr, 122, a_args(a_off + 41).DoubleValue)
                    ' Layout: Int16 point count, length unit byte, volume unit byte, then one
                    ' Single level and one Single volume per point. With 5 points, DataLength = 4
                    ' + 40 = 44 and the array holds 20 + 40 = 60 bytes, which is 16 + 44.
                    Case eBlockID.ConversionData
                        NumberOfPoints = a_args(a_off + 0).IntValue
                        SetDataToArray(Arr, eHeader_BLOCK.DataLength, CShort(4 + NumberOfPoints * 8))
                        ReDim Preserve Arr(20 + NumberOfPoints * 8 - 1)
                        SetDataToArray(Arr, BLOCK_HEADER_LENGTH, objRC.IntToUInt16(a_args(a_off + 0).IntValue))
                        SetDataToArray(Arr, 18, CByte(a_args(a_off + 1).IntValue))
                        SetDataToArray(Arr, 19, CByte(a_args(a_off + 2).IntValue))
                        For i = 0 To NumberOfPoints - 1
                            ' Level i comes from argument 3 + i and volume i from argument 33 + i,
                            ' matching eConversionData; they are interleaved at file offsets 20 +
                            ' 8i and 24 + 8i.
                            SetDataToArray(Arr, 20 + 8 * i, a_args(a_off + 3 + i).DoubleValue)
                            SetDataToArray(Arr, 24 + 8 * i, a_args(a_off + 33 + i).DoubleValue)
                        Next

                End Select

                ' CreateBlock re-validates what was just built, such as a point count above 30.
                CreateBlock(Arr, 0)
            End If
        Catch objException As Exception
            m_BlockInvalid = True
        End Try

    End Sub

    ''' <summary>
    ''' Serializes header and data into a new array in the same field layout CreateBlock reads, so a
    ''' block read from bytes writes back out with the same header values and data.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_arr() As Byte) As Boolean
        If Not m_BlockInvalid Then
            Dim Bin() As Byte

            ReDim a_arr(BLOCK_HEADER_LENGTH + m_DataPortion.Length - 1)

            Bin = BitConverter.GetBytes(m_BlockHeader.BlockIdentification)
            Array.Copy(Bin, 0, a_arr, 0, 2)

            Bin = BitConverter.GetBytes(m_BlockHeader.TimeStamp_ms)
            Array.Copy(Bin, 0, a_arr, 2, 4)

            Bin = BitConverter.GetBytes(m_BlockHeader.TimeStamp_days)
            Array.Copy(Bin, 0, a_arr, 6, 4)

            ' Writes the stored header length, which equals m_DataPortion.Length for any block
            ' CreateBlock accepted.
            Bin = BitConverter.GetBytes(m_BlockHeader.DataLength)
            Array.Copy(Bin, 0, a_arr, 10, 2)

            Bin = BitConverter.GetBytes(m_BlockHeader.Unused)
            Array.Copy(Bin, 0, a_arr, 12, 4)

            Array.Copy(m_DataPortion, 0, a_arr, BLOCK_HEADER_LENGTH, m_DataPortion.Length)

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Decodes a configuration block; the data must be exactly 110 bytes. Offsets are data-portion
    ''' offsets, each 16 less than the file offsets used when the block is built from arguments.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_cfg As CDeviceTrendStructures.SConfiguration) As Boolean
        If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.ConfigurationData) Then Return False

        If m_DataPortion.Length <> CONFIG_BLOCK_LENGTH Then Return False

        With a_cfg
            ' Reads up to 10 bytes and stops at the first zero byte.
            GetDataFromArr(.Tag, m_DataPortion, 0, 10)
            GetDataFromArr(.LengthUnit, m_DataPortion, 10)
            GetDataFromArr(.ConversionUnit, m_DataPortion, 11)
            GetDataFromArr(.DisplayLanguage, m_DataPortion, 12)
            GetDataFromArr(.DisplayLengthUnit, m_DataPortion, 13)
            GetDataFromArr(.DisplayVolumeUnit, m_DataPortion, 14)
            GetDataFromArr(.OutputFct, m_DataPortion, 15)
            GetDataFromArr(.OutputRange, m_DataPortion, 16)
            GetDataFromArr(.OutputErrorDelay, m_DataPortion, 17)
            GetDataFromArr(.MeasuringMode, m_DataPortion, 18)
            GetDataFromArr(.TankType, m_DataPortion, 19)
            GetDataFromArr(.AntennaType, m_DataPortion, 20)
            GetDataFromArr(.PipeEnable, m_DataPortion, 21)
            GetDataFromArr(.OverfillDetectionEnable, m_DataPortion, 22)
            GetDataFromArr(.MultipleReflectionEnable, m_DataPortion, 23)
            GetDataFromArr(.EmptySpectrumEnable, m_DataPortion, 24)
            GetDataFromArr(.PeakLostAlarm, m_DataPortion, 25)
            GetDataFromArr(.TemperatureAlarm, m_DataPortion, 26)
            GetDataFromArr(.OverfillAlarm, m_DataPortion, 27)
            GetDataFromArr(.MiniAmplitudeRequired, m_DataPortion, 28)
            GetDataFromArr(.MaxiAmplitudeRequired, m_DataPortion, 30)
            GetDataFromArr(.MiniPeakRequired, m_DataPortion, 32)
            GetDataFromArr(.TankHeight, m_DataPortion, 34)
            GetDataFromArr(.TimeConstant, m_DataPortion, 38)
            GetDataFromArr(.CurrentScale_Min, m_DataPortion, 42)
            GetDataFromArr(.CurrentScale_Max, m_DataPortion, 46)
            GetDataFromArr(.AntennaExtension, m_DataPortion, 50)
            GetDataFromArr(.DistancePiece, m_DataPortion, 52)
            GetDataFromArr(.BlockingDistance, m_DataPortion, 54)
            GetDataFromArr(.PipeDiameter, m_DataPortion, 58)
            GetDataFromArr(.PipeHeight, m_DataPortion, 62)
            GetDataFromArr(.TracingVelocity, m_DataPortion, 66)
            GetDataFromArr(.EpsilonRProduct, m_DataPortion, 70)
            GetDataFromArr(.CorrectionOffset, m_DataPortion, 74)
            GetDataFromArr(.CorrectionFactor, m_DataPortion, 78)
            GetDataFromArr(.OverfillDetectionThreshold, m_DataPortion, 82)
            GetDataFromArr(.MiniPlausibleWindow, m_DataPortion, 86)
            GetDataFromArr(.MiniSweepFrequency, m_DataPortion, 90)
            GetDataFromArr(.MaxiSweepFrequency, m_DataPortion, 94)
            GetDataFromArr(.MaxiTankHeight, m_DataPortion, 98)
            GetDataFromArr(.MiniStillwell, m_DataPortion, 102)
            GetDataFromArr(.MaxiStillwell, m_DataPortion, 106)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Decodes a conversion table. A count of 0 returns True with no Level or Volume arrays, and a
    ''' count of 1 or above 30 returns False. For 2 to 30 points the length must be exactly 4 + 8n;
    ''' with 3 points that is 28, with levels at 4, 12, 20 and volumes at 8, 16, 24.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_con As CDeviceTrendStructures.SConversion) As Boolean
        If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.ConversionData) Then Return False

        If m_DataPortion.Length < 4 Then Return False

        With a_con
            GetDataFromArr(.PointsNum, m_DataPortion, 0)
            GetDataFromArr(.LengthUnit, m_DataPortion, 2)
            GetDataFromArr(.VolumeUnit, m_DataPortion, 3)

            ' Goes through text so the stored count becomes an Integer whatever numeric type
            ' PointsNum has.
            Dim num As Integer = Integer.Parse(.PointsNum.ToString())
            If num = 0 Then Return True
            If (num <= MAXI_POINT_NUMBER_IN_CONVERSION_TABLE) And (num >= 2) Then
                If num * 8 + 4 <> m_DataPortion.Length Then Return False

                ReDim .Level(num - 1)
                ReDim .Volume(num - 1)

                For i As Integer = 0 To num - 1
                    GetDataFromArr(.Level(i), m_DataPortion, 4 + (i * 8))
                    GetDataFromArr(.Volume(i), m_DataPortion, 4 + (i * 8) + 4)
                Next
            Else
                Return False
            End If

            Return True
        End With
    End Function

    ''' <summary>
    ''' Decodes an empty spectrum block: a 20-byte description followed by SizeOfSpectrum raw bytes.
    ''' Source and TypeOfEmptySpectrum are always set to 0 and 1, not read from the data.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_es As CDeviceTrendStructures.SEmptySpectrum) As Boolean
        If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.EmptySpectrumData) Then Return False

        Try
            With a_es
                ' At least 36 data bytes are required even though the description is 20 bytes, so
                ' a block built from an empty string (20 zero bytes) is rejected here.
                If m_DataPortion.Length < 36 Then Return False

                .Source = 0
                .TypeOfEmptySpectrum = 1

                GetDataFromArr(.Recording, m_DataPortion, 0)
                GetDataFromArr(.Gain, m_DataPortion, 1)
                GetDataFromArr(.SpectraOptions, m_DataPortion, 2)
                GetDataFromArr(.Range, m_DataPortion, 4)
                GetDataFromArr(.DistanceZero, m_DataPortion, 8)
                GetDataFromArr(.DistanceMax, m_DataPortion, 12)
                GetDataFromArr(.NoOfPoints, m_DataPortion, 16)

                Dim nop As Integer = Integer.Parse(.NoOfPoints.ToString())
                If nop = 0 Then Return False
                GetDataFromArr(.SizeOfSpectrum, m_DataPortion, 18)

                Dim siz As Integer = Integer.Parse(.SizeOfSpectrum.ToString())

                ' The size may not exceed two bytes per point. With 512 points and size 1024, the
                ' data must hold at least 1044 bytes and TotalSize becomes 1048.
                If (nop * 2) < siz Then Return False

                If m_DataPortion.Length < siz + 20 Then Return False
                ReDim .EmptySpectrumData(siz - 1)

                Array.Copy(m_DataPortion, 20, .EmptySpectrumData, 0, .EmptySpectrumData.Length)
                ' Takes the low two bytes of siz + 24 as an unsigned 16-bit value.
                .TotalSize = BitConverter.ToUInt16(BitConverter.GetBytes(siz + 24), 0)
            End With
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Decodes the numeric measurement record. It starts 6 bytes into the data, so every Buf offset
    ''' below is 6 less than the data offset. The length check requires at least 6 + 161 = 167 data
    ''' bytes.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_nd As CDeviceTrendStructures.SNumericalData) As Boolean
        Dim Buf(SIZE_OF_NUMERIC_AND_ANALOG_DATA) As Byte

        If m_BlockInvalid OrElse (m_BlockHeader.BlockIdentification <> eBlockID.AnalisisData) OrElse m_DataPortion.Length < 6 + Buf.Length Then Return False

        Array.Copy(m_DataPortion, 6, Buf, 0, Buf.Length)

        With a_nd
            GetDataFromArr(.valLevel, Buf, 0)
            GetDataFromArr(.valDistance, Buf, 4)
            GetDataFromArr(.valReflection, Buf, 8)
            GetDataFromArr(.valVolume, Buf, 12)
            GetDataFromArr(.valUllage, Buf, 16)
            GetDataFromArr(.valCurrent, Buf, 20)
            GetDataFromArr(.valPercentage, Buf, 24)
            GetDataFromArr(.HardwareStatus, Buf, 28)
            GetDataFromArr(.VoltageStatus, Buf, 29)
            GetDataFromArr(.PeakErrorStatus, Buf, 30)
            GetDataFromArr(.MeasureStatus, Buf, 31)
            GetDataFromArr(.AdditionalWarningStatus, Buf, 32)
            GetDataFromArr(.InfoStatus, Buf, 33)
            GetDataFromArr(.TimeStamp, Buf, 34)
            GetDataFromArr(.MeasurementAvailableFlag, Buf, 38)
            GetDataFromArr(.ConfigurationLockedFlag, Buf, 39)
            GetDataFromArr(.OperationRequestStatus, Buf, 40)

            GetDataFromArr(.valDistanceRaw, Buf, 42)
            GetDataFromArr(.valReflectionRaw, Buf, 46)
            GetDataFromArr(.usSensorStatus, Buf, 50)
            GetDataFromArr(.usActualGain, Buf, 52)
            GetDataFromArr(.usThresholdUp, Buf, 54)
            GetDataFromArr(.usThresholdBottom, Buf, 56)
            GetDataFromArr(.usThresholdTBF, Buf, 58)
            GetDataFromArr(.usMaxiPeakAmplitude, Buf, 60)
            GetDataFromArr(.usMaxiPeakIndex, Buf, 62)
            GetDataFromArr(.usCorrectedPeakAmplitude, Buf, 64)
            GetDataFromArr(.usCorrectedPeakIndex, Buf, 66)

            GetDataFromArr(.usTbfMaxiPeakAmplitude, Buf, 68)
            GetDataFromArr(.usTbfMaxiPeakIndex, Buf, 70)
            GetDataFromArr(.usTbfCorrectedPeakAmplitude, Buf, 72)
            GetDataFromArr(.usTbfCorrectedPeakIndex, Buf, 74)
            GetDataFromArr(.usTbfComputedPeakAmplitude, Buf, 76)
            GetDataFromArr(.usTbfComputedPeakIndex, Buf, 78)

            GetDataFromArr(.usPeak_1_Amplitude, Buf, 80)
            GetDataFromArr(.usPeak_1_Index, Buf, 82)
            GetDataFromArr(.usPeak_2_Amplitude, Buf, 84)
            GetDataFromArr(.usPeak_2_Index, Buf, 86)
            GetDataFromArr(.usPeak_3_Amplitude, Buf, 88)
            GetDataFromArr(.usPeak_3_Index, Buf, 90)
            GetDataFromArr(.usPeak_4_Amplitude, Buf, 92)
            GetDataFromArr(.usPeak_4_Index, Buf, 94)
            GetDataFromArr(.usPeak_5_Amplitude, Buf, 96)
            GetDataFromArr(.usPeak_5_Index, Buf, 98)
            GetDataFromArr(.usPeak_6_Amplitude, Buf, 100)
            GetDataFromArr(.usPeak_6_Index, Buf, 102)

            GetDataFromArr(.usSearchWindowStartIndex, Buf, 104)
            GetDataFromArr(.usSearchWindowEndIndex, Buf, 106)
            GetDataFromArr(.usPlausibleWindowStartIndex, Buf, 108)
            GetDataFromArr(.usPlausibleWindowEndIndex, Buf, 110)
            GetDataFromArr(.usTankBottomAreaStartIndex, Buf, 112)
            GetDataFromArr(.usTankBottomAreaEndIndex, Buf, 114)
            GetDataFromArr(.usTBFPlausWinStartIndex, Buf, 116)
            GetDataFromArr(.usTBFPlausWinEndIndex, Buf, 118)

            GetDataFromArr(.usGoodSpectraPercent, Buf, 120)
            GetDataFromArr(.usTBFGoodSpectraPercent, Buf, 122)
            GetDataFromArr(.fSNR, Buf, 124)
            GetDataFromArr(.fSpectraLinesScale, Buf, 128)
            GetDataFromArr(.TimeStampLastSuccessfulMeasure, Buf, 132)
            GetDataFromArr(.OperationStatusSensor, Buf, 136)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Extracts the raw spectrum from an analysis block. The UInt16 at data offset 4 gives where it
    ''' starts, and 65535 means no spectrum is present. With offset 200, the data must hold 1224
    ''' bytes and bytes 200..1223 are copied.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_ad As CDeviceTrendStructures.SAnalogSignal) As Boolean
        Dim SpectrumOffset As Integer

        Try
            If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.AnalisisData) Then Return False

            SpectrumOffset = Integer.Parse(BitConverter.ToUInt16(m_DataPortion, 4).ToString())
            If SpectrumOffset = 65535 Then Return False

            ' nDftVal and spcOot are fixed values, not read from the block.
            a_ad.nDftVal = 512
            a_ad.spcOot = &H1S

            If m_DataPortion.Length < SIZE_SPECTRUM + SpectrumOffset Then Return False
            ' Upper bound 1024 gives 1025 elements; the copy below fills the first 1024, so the
            ' last one stays 0.
            ReDim a_ad.sigField(1024)

            Array.Copy(m_DataPortion, SpectrumOffset, a_ad.sigField, 0, a_ad.sigField.Length - 1)
        Catch objException As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the comment text, cut at the first zero byte, with each byte turned into one
    ''' character by Chr; an empty data portion gives "".
    ''' </summary>
    Friend Function GetBlockData(ByRef a_comment As CRecordsDataBlock.T_COMMENT_DATA) As Boolean
        If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.CommentData) Then Return False

        If m_DataPortion.Length > 0 Then
            GetDataFromArr(a_comment.TextString, m_DataPortion, 0, m_DataPortion.Length)
        Else
            a_comment.TextString = ""
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same decoding as the comment reader, but for link blocks.
    ''' </summary>
    Friend Function GetBlockData(ByRef a_lnk As CRecordsDataBlock.T_LINK_DATA) As Boolean
        If m_BlockInvalid Or (m_BlockHeader.BlockIdentification <> eBlockID.LinkData) Then Return False

        If m_DataPortion.Length > 0 Then
            GetDataFromArr(a_lnk.FileName, m_DataPortion, 0, m_DataPortion.Length)
        Else
            a_lnk.FileName = ""
        End If

        Return True
    End Function

    ''' <summary>
    ''' The single place the header and data state are set. It parses the header at a_Off and checks
    ''' that DataLength bytes follow. It then applies a per-type rule and copies the data portion.
    ''' Any failed check or exception leaves m_BlockInvalid True.
    ''' </summary>
    Private Sub CreateBlock(ByVal a_arr() As Byte, ByVal a_Off As Integer)
        Dim NumPts, val16, Len16 As Int16
        Try
            m_BlockInvalid = False
            If a_arr Is Nothing Then m_BlockInvalid = True : Exit Sub
            ' Requires all 16 header bytes to be present before reading them.
            If (a_Off + BLOCK_HEADER_LENGTH) <= a_arr.Length Then
                m_BlockHeader.BlockIdentification = BitConverter.ToInt16(a_arr, a_Off + 0)
                m_BlockHeader.TimeStamp_ms = BitConverter.ToInt32(a_arr, a_Off + 2)
                m_BlockHeader.TimeStamp_days = BitConverter.ToInt32(a_arr, a_Off + 6)
                m_BlockHeader.DataLength = BitConverter.ToInt16(a_arr, a_Off + 10)
                m_BlockHeader.Unused = BitConverter.ToInt32(a_arr, a_Off + 12)
            Else : m_BlockInvalid = True : Exit Sub
            End If

            If (a_Off + BLOCK_HEADER_LENGTH + m_BlockHeader.DataLength) > a_arr.Length Then m_BlockInvalid = True : Exit Sub

            Select Case m_BlockHeader.BlockIdentification
                ' Link and comment blocks accept any length, including 0.
                Case eBlockID.LinkData

                Case eBlockID.ConfigurationData
                    If m_BlockHeader.DataLength <> CONFIG_BLOCK_LENGTH Then Len16 = m_BlockHeader.DataLength : m_BlockInvalid = True : Exit Sub

                Case eBlockID.ConversionData
                    ' Conversion data needs the 4-byte count and unit prefix, a count from 0 to
                    ' 30, and exactly 8 bytes per point; 1 point is accepted here though the
                    ' conversion reader later rejects it.
                    If m_BlockHeader.DataLength < 4 Then Len16 = m_BlockHeader.DataLength : m_BlockInvalid = True : Exit Sub
                    NumPts = BitConverter.ToInt16(a_arr, a_Off + BLOCK_HEADER_LENGTH)
                    If (NumPts > MAXI_POINT_NUMBER_IN_CONVERSION_TABLE) Or (NumPts < 0) Then m_BlockInvalid = True : Exit Sub

                    If m_BlockHeader.DataLength <> (NumPts * 8 + 4) Then m_BlockInvalid = True : Exit Sub
                Case eBlockID.EmptySpectrumData
                    If m_BlockHeader.DataLength < 20 Then m_BlockInvalid = True : Exit Sub
                Case eBlockID.AnalisisData
                    ' For analysis blocks the first data Int16 must be at least the data length.
                    val16 = BitConverter.ToInt16(a_arr, a_Off + BLOCK_HEADER_LENGTH)
                    If val16 < m_BlockHeader.DataLength Then m_BlockInvalid = True : Exit Sub
                Case eBlockID.CommentData
                Case Else
                    ' Unknown IDs are flagged invalid, but the data below is still copied; the
                    ' flag alone makes every reader refuse the block.
                    m_BlockInvalid = True

            End Select

            ReDim m_DataPortion(m_BlockHeader.DataLength - 1)
            Array.Copy(a_arr, a_Off + BLOCK_HEADER_LENGTH, m_DataPortion, 0, m_BlockHeader.DataLength)
        Catch objException As Exception
            m_BlockInvalid = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds a string one byte per character through Chr, stopping at the first zero byte or after
    ''' a_len bytes. Reading past the array end is swallowed, and the string keeps whatever was read
    ''' up to that point.
    ''' </summary>
    Friend Sub GetDataFromArr(ByRef a_str As String, ByVal a_Arr() As Byte, ByVal a_Offset As Integer, ByVal a_len As Integer)
        Dim i As Integer
        a_str = ""
        Try
            For i = 0 To a_len - 1
                If a_Arr(a_Offset + i) <> 0 Then
                    a_str = a_str + Chr(a_Arr(a_Offset + i))
                Else
                    Exit For
                End If
            Next
        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' These readers use BitConverter at a fixed offset and raise an exception when the value does
    ''' not fit in the array; callers guard with length checks or Try blocks.
    ''' </summary>
    Friend Sub GetDataFromArr(ByRef a_sng As Single, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_sng = BitConverter.ToSingle(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_int As Integer, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_int = BitConverter.ToInt32(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_uint32 As UInt32, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_uint32 = BitConverter.ToUInt32(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_int16 As Int16, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_int16 = BitConverter.ToInt16(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_uint16 As UInt16, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_uint16 = BitConverter.ToUInt16(a_Arr, a_Offset)
    End Sub

    Friend Sub GetDataFromArr(ByRef a_byte As Byte, ByVal a_Arr() As Byte, ByVal a_Offset As Integer)
        a_byte = a_Arr(a_Offset)
    End Sub

    ''' <summary>
    ''' Each writer swallows exceptions, so a write that falls outside a_Out changes nothing and
    ''' reports nothing.
    ''' </summary>
    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_Byte As Byte)
        Try
            a_Out(a_Offset) = a_Byte
        Catch objException As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_UInt16 As UInt16)
        Try
            Dim Bin() As Byte = BitConverter.GetBytes(a_UInt16)
            Array.Copy(Bin, 0, a_Out, a_Offset, Bin.Length)
        Catch objException As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_Int32 As Integer)
        Try
            Dim Bin() As Byte = BitConverter.GetBytes(a_Int32)
            Array.Copy(Bin, 0, a_Out, a_Offset, Bin.Length)
        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes exactly a_Len bytes: the text cut to a_Len and padded with spaces (byte 32), one byte
    ''' per character. For "TANK1" with a_Len 10 this gives TANK1 followed by five spaces. A
    ''' character code above 255 makes CByte throw, and then nothing is written.
    ''' </summary>
    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_str As String, ByVal a_Len As Integer)
        Dim Bin() As Byte
        Dim StrLen As Integer
        Dim i As Integer
        StrLen = a_str.Length
        Try
            ReDim Bin(a_Len - 1)
            If StrLen > a_Len Then StrLen = a_Len
            For i = 0 To StrLen - 1
                Bin(i) = CByte(AscW(a_str.Chars(i)))
            Next
            For i = StrLen To a_Len - 1
                Bin(i) = 32
            Next
            Array.Copy(Bin, 0, a_Out, a_Offset, Bin.Length)

        Catch objException As Exception
        End Try
    End Sub

    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_sng As Single)
        Try
            Dim Bin() As Byte = BitConverter.GetBytes(a_sng)
            Array.Copy(Bin, 0, a_Out, a_Offset, Bin.Length)
        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores a Double as a 4-byte Single, so precision beyond Single is lost in the block.
    ''' </summary>
    Friend Sub SetDataToArray(ByRef a_Out() As Byte, ByVal a_Offset As Integer, ByVal a_dbl As Double)
        Dim sng As Single = CSng(a_dbl)
        SetDataToArray(a_Out, a_Offset, sng)
    End Sub

    ''' <summary>
    ''' Reads the header fields directly instead of its parameters; the TimeStamp getter passes
    ''' those same fields, so the result matches. Day 1 with 0 ms gives the start date itself.
    ''' </summary>
    Private Function GetTimeStamp_Date(ByVal days As Integer, ByVal ms As Integer) As DateTime
        Dim StartOfWorld As DateTime = CDate("01.01.0001")

        StartOfWorld = StartOfWorld.AddDays(m_BlockHeader.TimeStamp_days - 1)
        StartOfWorld = StartOfWorld.AddMilliseconds(m_BlockHeader.TimeStamp_ms)

        Return StartOfWorld

    End Function

    ''' <summary>
    ''' Milliseconds since midnight; 12:30:00 gives 45,000,000.
    ''' </summary>
    Private Function GetTimeStamp_ms(ByVal dt As DateTime) As Integer
        Dim dtt As TimeSpan = dt.TimeOfDay
        Return CInt(dtt.TotalMilliseconds)
    End Function

    ''' <summary>
    ''' Day count with the start date counted as day 1; the next day gives 2. GetTimeStamp_Date
    ''' subtracts the 1 again.
    ''' </summary>
    Private Function GetTimeStamp_days(ByVal dt As DateTime) As Integer
        Dim StartOfWorld As DateTime = CDate("01.01.0001")
        Dim ts As System.TimeSpan = dt.Subtract(StartOfWorld)
        Return ts.Days + 1
    End Function

    Private Function ReadConfigurationData(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_Off As Integer) As Boolean

    End Function

    Private Function WriteConfigurationData(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_Off As Integer) As Boolean

    End Function

    Private Function WriteConversionData(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_Off As Integer) As Boolean

    End Function
#End Region
End Class
