' Declares value-type records for device trend data (signal buffers, numerical readings with peak
' and window indices, spectrum lines, configuration, axis display settings, identity strings,
' conversion tables and an empty-spectrum record), plus two shared entry points. Both entry points
' take an argument array and an application environment. One copies the second argument's value
' into the first. The other passes both to a new CTrendContainer and returns it as the external
' GUI control. The structures carry no behavior, so their fields mean only what the code that
' fills and reads them makes of them.
Imports C1.Win.C1Chart
Imports System.Runtime.InteropServices


''' <summary>
''' Has no members of its own and only groups the structures, so they are named as
''' CDeviceTrendStructures.SAnalogSignal and so on.
''' </summary>
Public Class CDeviceTrendStructures
	Public Structure SAnalogSignal
		Dim nDftVal As Single
		Dim spcOot As Integer 'Spectrum out of tank
		''' <summary>
		''' The Byte arrays are declared without a size, so they are Nothing in a default instance
		''' until assigned, and copying the structure copies the array references rather than the
		''' bytes.
		''' </summary>
		Dim sigOscilloscope() As Byte
		Dim sigSnapshot() As Byte
		Dim sigField() As Byte
	End Structure


	Public Structure SNumericalData
		Dim valLevel As Single 'level in meter OR feet
		Dim valDistance As Single
		Dim valReflection As Single
		Dim valVolume As Single 'volume in liter OR gallon
		Dim valUllage As Single
		Dim valCurrent As Single
		Dim valPercentage As Single
		Dim HardwareStatus As Byte
		Dim VoltageStatus As Byte
		Dim PeakErrorStatus As Byte
		Dim MeasureStatus As Byte
		Dim AdditionalWarningStatus As Byte
		Dim InfoStatus As Byte
		Dim TimeStamp As UInt32
		Dim MeasurementAvailableFlag As Byte
		Dim ConfigurationLockedFlag As Byte
		Dim OperationRequestStatus As Byte


		Dim valDistanceRaw As Single
		Dim valReflectionRaw As Single
		Dim usSensorStatus As UInt16
		Dim usActualGain As UInt16
		Dim usThresholdUp As UInt16 ' This is a spectrum parameter, as it stands at time of analysis.
		Dim usThresholdBottom As UInt16 'This is configuration item
		Dim usThresholdTBF As UInt16 ' This is a spectrum parameter, as it stands at time of analysis.
		Dim usMaxiPeakAmplitude As UInt16
		Dim usMaxiPeakIndex As UInt16
		Dim usCorrectedPeakAmplitude As UInt16
		Dim usCorrectedPeakIndex As UInt16
		Dim usTbfMaxiPeakAmplitude As UInt16
		Dim usTbfCorrectedPeakIndex As UInt16
		Dim usTbfCorrectedPeakAmplitude As UInt16
		Dim usTbfComputedPeakIndex As UInt16
		Dim usTbfComputedPeakAmplitude As UInt16
		Dim usTbfMaxiPeakIndex As UInt16
		''' <summary>
		''' The six peaks are separate amplitude/index fields rather than an array, so this part of
		''' the record has a fixed shape and needs no allocation.
		''' </summary>
		Dim usPeak_1_Amplitude As UInt16
		Dim usPeak_1_Index As UInt16
		Dim usPeak_2_Amplitude As UInt16
		Dim usPeak_2_Index As UInt16
		Dim usPeak_3_Amplitude As UInt16
		Dim usPeak_3_Index As UInt16
		Dim usPeak_4_Amplitude As UInt16
		Dim usPeak_4_Index As UInt16
		Dim usPeak_5_Amplitude As UInt16
		Dim usPeak_5_Index As UInt16
		Dim usPeak_6_Amplitude As UInt16
		Dim usPeak_6_Index As UInt16
		Dim usSearchWindowStartIndex As UInt16
		Dim usSearchWindowEndIndex As UInt16
		Dim usPlausibleWindowStartIndex As UInt16
		Dim usPlausibleWindowEndIndex As UInt16
		Dim usTankBottomAreaStartIndex As UInt16
		Dim usTankBottomAreaEndIndex As UInt16
		Dim usTBFPlausWinStartIndex As UInt16
		Dim usTBFPlausWinEndIndex As UInt16
		Dim usGoodSpectraPercent As UInt16
		Dim usTBFGoodSpectraPercent As UInt16
		Dim fSNR As Single
		Dim fSpectraLinesScale As Single
		Dim TimeStampLastSuccessfulMeasure As UInt32
		Dim OperationStatusSensor As UInt16
	End Structure

	Public Structure SSpectrumLine
		Dim index As UInt16
		Dim amp As UInt16
	End Structure

	''' <summary>
	''' spec starts as Nothing, and nLineVal is a separate field that this structure does not tie to
	''' spec's length.
	''' </summary>
	Public Structure SSpectra
		Dim spcCounter As UInt16
		Dim nLineVal As UInt16
		Dim spec() As SSpectrumLine
	End Structure


	Public Structure SConfiguration
		Dim Tag As String
		Dim LengthUnit As Byte
		Dim ConversionUnit As Byte
		Dim DisplayLanguage As Byte
		Dim DisplayLengthUnit As Byte
		Dim DisplayVolumeUnit As Byte
		Dim OutputFct As Byte
		Dim OutputRange As Byte
		Dim OutputErrorDelay As Byte
		Dim MeasuringMode As Byte
		Dim TankType As Byte
		Dim AntennaType As Byte
		Dim PipeEnable As Byte
		Dim OverfillDetectionEnable As Byte
		Dim MultipleReflectionEnable As Byte
		Dim EmptySpectrumEnable As Byte

		Dim PeakLostAlarm As Byte
		Dim TemperatureAlarm As Byte
		Dim OverfillAlarm As Byte
		Dim MiniAmplitudeRequired As UInt16
		Dim MaxiAmplitudeRequired As UInt16
		Dim MiniPeakRequired As UInt16

		Dim TankHeight As Single
		Dim TimeConstant As Single
		Dim CurrentScale_Max As Single
		Dim CurrentScale_Min As Single

		Dim AntennaExtension As UInt16
		Dim DistancePiece As UInt16
		Dim BlockingDistance As Single
		Dim PipeDiameter As Single
		Dim PipeHeight As Single
		Dim TracingVelocity As Single
		Dim EpsilonRProduct As Single
		Dim CorrectionOffset As Single
		Dim CorrectionFactor As Single
		Dim OverfillDetectionThreshold As Single
		Dim MiniPlausibleWindow As Single
		Dim MiniSweepFrequency As Single
		Dim MaxiSweepFrequency As Single
		Dim MaxiTankHeight As Single
		Dim MiniStillwell As Single
		Dim MaxiStillwell As Single

	End Structure

	Public Structure SXAxisConfigData
		Dim XScale As Double
		Dim XPos As Double
		Dim ShowTimeStamps As Boolean
		Dim ShowLengthValues As Boolean
		Dim ShowShapes As Boolean
	End Structure

	Public Structure SDeviceID
		Dim FirmwareVersionConverter As String
		Dim FirmwareVersionSensor As String
		Dim FirmwareVersionHMI As String
		Dim ConvertSerNum As String
	End Structure

	Public Structure SConversion
		Dim PointsNum As Int16
		Dim LengthUnit As Byte
		Dim VolumeUnit As Byte
		''' <summary>
		''' Level() As Single and Volume As Single() both declare one-dimensional Single arrays and
		''' differ only in syntax; PointsNum is a separate field that neither array is sized from.
		''' </summary>
		Dim Level() As Single
		Dim Volume As Single()
	End Structure

	''' <summary>
	''' EmptySpectrumData is Nothing until assigned, and TotalSize, NoOfPoints and SizeOfSpectrum
	''' are plain fields that are not checked against it here.
	''' </summary>
	Public Structure SEmptySpectrum
		Dim TotalSize As UInt16
		Dim Source As Byte
		Dim TypeOfEmptySpectrum As Byte
		Dim Recording As Byte
		Dim Gain As Byte
		Dim SpectraOptions As Byte
		Dim Range As Single
		Dim DistanceZero As Single
		Dim DistanceMax As Single
		Dim NoOfPoints As UInt16
		Dim SizeOfSpectrum As UInt16
		Dim EmptySpectrumData() As Byte

	End Structure


End Class
''' <summary>
''' Both functions are Shared and take the same parameters, so callers invoke them without creating
''' an instance.
''' </summary>
Public Class CFunctionCalls
	''' <summary>
	''' Copies argument 1's Value into argument 0 and returns True, and a_env is not used. With
	''' fewer than two elements, indexing raises IndexOutOfRangeException before the setter runs, so
	''' nothing is written.
	''' </summary>
	Public Shared Function SetResetSupressFrameMessages(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
		a_args(0).Value = a_args(1).Value

		Return True
	End Function

	''' <summary>
	''' Each call builds a new CTrendContainer from the same arguments and environment and returns
	''' it typed as IExternGUIControl, and no container is cached or reused.
	''' </summary>
	Public Shared Function DeviceTrend(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
		Return New CTrendContainer(a_args, a_env)
	End Function
End Class
