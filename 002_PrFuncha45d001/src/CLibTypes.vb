''' <summary>
''' Holds the named constants and enumerations for data selectors, parameter indices and mode codes,
''' and has no fields or methods. Most members are Friend, so only code in the same assembly can see
''' them. The few Public enums are nested in this Friend class, so they cannot be reached from
''' outside the assembly either. Enums without explicit values number their members from 0 in
''' declaration order, so inserting or reordering members changes every later value. Enums with
''' explicit values keep their numbers whatever the order.
''' </summary>
Friend Class CLibTypes
    Friend Const PRIVATE_DICTIONARY_FILE_NAME As String = "PrFunc_ha45d001"
    ''' <summary>
    ''' The path starts and ends with a backslash, so it can be joined by plain concatenation
    ''' between a base folder and a file name without adding separators.
    ''' </summary>
    Friend Const IMAGE_FILES_DIRECTORY As String = "\Resources\PrivateImages\"

    Friend Enum AD_DataSelector
        Measurement
        AnalogSignal
        PowerSpectrum
        CorrectedSpectrum
    End Enum

    Friend Enum AD_MaxLineNumber
        DefaultSetting
    End Enum

    Friend Enum AD_MinAmplitude
        WholeRange
        MeasuringRange
    End Enum

    Friend Enum AD_TransLines
        WholeRange
        MeasuringRange
    End Enum

    Friend Enum ES_DataSelector
        ActiveEmptySpectrum
        NewRecordedEmptySpectrum
    End Enum

    Friend Enum ES_Type
        AbsoluteValues
        ComplexValues
    End Enum

    ''' <summary>
    ''' Values run contiguously from 0 to 19 with no duplicates, but related members are not
    ''' numbered together: Cmd137_High_7_bits is 2 while Cmd137_Low_8_bits is 18.
    ''' </summary>
    Friend Enum eAccessControl
        ActualAccessLevel = 0
        Cmd131_UnderLocalControl = 1
        Cmd137_High_7_bits = 2
        EnteredPassword = 3
        LastReadOrWriteTime = 4
        Cmd171W_AccessLevel = 5
        Cmd171W_DigPassword = 6
        WriteProtectCode = 7

        DirService = 8
        DirServiceSensor = 9
        DirServiceReset = 10
        DirCurrentCalibration = 11
        DirMaster = 12
        DirMasterSensor = 13
        DirMasterError = 14
        MaximumFrameLengthTree = 15
        DirCalibration_CurrentLowPoint = 16
        DirCalibration_CurrentHighPoint = 17
        Cmd137_Low_8_bits = 18
        DirSetCurrentOutput = 19
    End Enum

    ''' <summary>
    ''' Members are numbered implicitly from 0, so DirService is 0 here but 8 in eAccessControl.
    ''' Converting between the two enums must go by name, not by cast.
    ''' </summary>
    Friend Enum eAccessControlWhenImporting
        DirService
        DirServiceSensor
        DirServiceReset
        DirMaster
        DirMasterSensor
        DirMasterError
    End Enum

    ''' <summary>
    ''' Explicit values 0 to 3 make the numbers independent of member order.
    ''' </summary>
    Friend Enum eAntennaType
        V96Horn = 0
        V96WaveStick = 1
        Horn = 2
        WaveStick = 3
    End Enum

    ''' <summary>
    ''' Implicit numbering gives 0 to 12, so inserting a member shifts all the Cmd112 entries after
    ''' it.
    ''' </summary>
    Friend Enum eBlockTransferPrms
        Cmd111_Req
        Cmd111_ResData

        Cmd112_Req_8
        Cmd112_Req_16
        Cmd112_Req_32
        Cmd112_Req_64
        Cmd112_Req_128

        Cmd112_ResData8
        Cmd112_ResData16
        Cmd112_ResData32
        Cmd112_ResData64
        Cmd112_ResData128
    End Enum

    Friend Enum eCommProgBar
        ReadOnce
        ReadCyclic
        WriteOnce
        WriteCyclic
    End Enum
    ''' <summary>
    ''' The brackets escape a name that is also a Visual Basic keyword.
    ''' </summary>
    Public Enum eCurrentOutputFunction
        [Off]
        Level
        Distance
        Conversion
        Ullage
        Reflection
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so a variable of this type left at its default of 0 matches no named
    ''' member.
    ''' </summary>
    Friend Enum eCurrentOutputFunctionValue
        Disabled = 1
        LevelLinear = 2
        HartEmul = 3
        FlowLinear = 4
    End Enum

    ''' <summary>
    ''' Values step by 2 from 1 to 29 and then by 1 from 29 to 33. Casting an even number below 30
    ''' gives a value with no named member, and adding 1 to a member can land in a gap.
    ''' </summary>
    Friend Enum eCurrentOutputSetupPrms
        LengthUnit = 1
        ConversionUnit = 2
        OutFunction = 3
        OutRange = 5
        OutError = 7
        Level_4mA = 9
        Level_20mA = 11
        Distance_4mA = 13
        Distance_20mA = 15
        Reflection_4mA = 17
        Reflection_20mA = 19
        Conversion_4mA = 21
        Conversion_20mA = 23
        Ullage_4mA = 25
        Ullage_20mA = 27
        SetupSummary = 29
        LengthFormat = 30
        VolumeFormat = 31
        LastUploadPerformed = 32
        LastDownloadPerformed = 33
    End Enum

    Public Enum eES_RecordingMode
        MAXI_FULL
        AVERAGE_FULL
        MAXI_PARTIAL
        AVERAGE_PARTIAL
    End Enum

    ''' <summary>
    ''' Values run contiguously from 1 to 22, and no member has the value 0.
    ''' </summary>
    Friend Enum eEmptySpectrumSetupPrms
        LengthUnit = 1
        SpectrumType = 2
        TankStatus = 3
        TankStatusTable = 4
        RecordingMode = 5
        RecordingModeTable = 6
        PartialDistance = 7
        MeasuredDistance = 8
        EmptySpectrumOnOff = 9
        RecordingStatus = 10
        RecordingNum = 11
        DisplayFormat = 12
        StoreSpectrum = 13
        TankHeight = 14
        PipeOnOff = 15
        PipeHeight = 16
        PipeDiameter = 17
        AntennaType = 18
        AntennaExtension = 19
        TypeOfCorrection = 20
        CancelSpectrum = 21
        BlockingDistance = 22
    End Enum

    ''' <summary>
    ''' Only odd values from 1 to 15 are named. TankHeight here is 1, while the member of the same
    ''' name in eEmptySpectrumSetupPrms is 14.
    ''' </summary>
    Friend Enum eInstallationSetupPrms
        TankHeight = 1
        FunctionI = 3
        RangeI = 5
        ScaleMinI = 7
        ScaleMaxI = 9
        ErrorDelayI = 11
        TagName = 13
        SetupSummary = 15
    End Enum

    Public Enum eMeasuringMode
        DIRECT

        PARTIAL_TBF
        TBF
    End Enum

    ''' <summary>
    ''' The value 1 is not named, so a 1 cast to this type matches no member.
    ''' </summary>
    Friend Enum eMethodUpdateInfo
        StandardUpdate = 0
        TerminateFinish = 2
        TerminateCancel = 3
        TerminateError = 4
    End Enum

    ''' <summary>
    ''' Implicit numbering runs from 0 to 16 across the port 128, port 129 and ES_RAW_DATA groups.
    ''' </summary>
    Friend Enum ePort128_129
        Cmd112_128_Req
        Cmd112_128_ResData8
        Cmd112_128_ResData16
        Cmd112_128_ResData32
        Cmd112_128_ResData64
        Cmd112_128_ResData128

        Cmd112_129_ReqData8
        Cmd112_129_ReqData16
        Cmd112_129_ReqData32
        Cmd112_129_ReqData64
        Cmd112_129_ReqData128

        Cmd112_129_Res8
        Cmd112_129_Res16
        Cmd112_129_Res32
        Cmd112_129_Res64
        Cmd112_129_Res128

        ES_RAW_DATA
    End Enum
    Friend Enum ePort130
        Cmd112_130_Req
        Cmd112_130_ResData8
        Cmd112_130_ResData16
        Cmd112_130_ResData32
        Cmd112_130_ResData64
        Cmd112_130_ResData128
    End Enum
    Friend Enum ePort131
        Cmd112_131_Req
        Cmd112_131_ResData8
        Cmd112_131_ResData16
        Cmd112_131_ResData32
        Cmd112_131_ResData64
    End Enum

    Friend Enum eSpectrumRecordingMode
        Maximum
        Average
    End Enum

    ''' <summary>
    ''' No member has the value 1. The brackets let the keyword Partial serve as a member name.
    ''' </summary>
    Friend Enum eSpectrumTankStatus
        Total = 0
        [Partial] = 2
    End Enum

    ''' <summary>
    ''' Implicit numbering runs from 0 to 26, so reordering members changes values that may already
    ''' have been stored.
    ''' </summary>
    Friend Enum eTrVarLengthUnit
        UnitTable
        NewUnit
        OldUnit
        ReadBitMapper
        TankHeightDefault_10m
        TankHeightURV_30m
        TankHeightLRV_0_5m
        Const5m
        Const10cm
        Const50m
        Const_50m
        Const80m
        Const30cm
        Const400mm
        Const300mm
        TankHeight
        PipeHeight
        AntennaExtension
        BlockingDistance
        ReferenceOffset
        TankBottomOffset
        Level4mA
        Level20mA
        Distance4mA
        Distance20mA
        MinimumWindow
        Offset
    End Enum
End Class
