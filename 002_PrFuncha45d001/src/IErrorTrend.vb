''' <exclude />
Public Interface IErrorTrend

#Region "Event Definitions"
	''' <exclude />
	Delegate Sub ScaleChangedEventHandler(ByVal a_Scale As Double, ByVal a_Value As Double)
	''' <exclude />
	Event ScaleChanged As ScaleChangedEventHandler
#End Region

#Region "Structures"
	''' <exclude />
	Structure st_ErrorTrend
		''' <summary>
		''' Each trend carries its own flag type, so trends of different MConst.eFlagType values can
		''' share one ErrorTrends array.
		''' </summary>
		Dim Type As MConst.eFlagType
		Dim Name As String
		''' <summary>
		''' One Boolean state per sample; no times are stored here, so positions are read against
		''' the collection's TimeStamps.
		''' </summary>
		Dim Values() As Boolean
	End Structure
	''' <exclude />
	Structure st_ErrorTrendCollection
		''' <summary>
		''' One time axis for all trends rather than one per trend.
		''' </summary>
		Dim TimeStamps() As Date
		Dim ErrorTrends() As st_ErrorTrend
	End Structure
	''' <exclude />
	Enum eErrorTrend
		''' <summary>
		''' Without explicit values, members count up from 0: HWERROR is 0,
		''' LEVELLOSTIN_TANKBOTTOMINFO is 1; inserting or reordering a member shifts every later
		''' value.
		''' </summary>
		HWERROR
		LEVELLOSTIN_TANKBOTTOMINFO
		BADSPECTRUMQUALITY_INFO
		BADMEASUREMENTQUALITY_WARNING
		OVERFILL_WARNING
		LEVELLOST_WARNING
		EMPTYSPECTRUM_WARNING
		SIGNALWEAK_WARNING
		SIGNALSTRONG_WARNING
		LEVELLOST_ERROR
		OVERFILLED_ERROR
		SENSORNOSIGNAL_ERROR
		SENSORNOTCOMPATIBLE_ERROR
		TEMPERATUREOUTOFRANGE_ERROR
		INTERNALCOMMUNICATION_ERROR
		SENSORVOLTAGE_ERROR
		CONVERTERVOLTAGE_ERROR
		MIRCOWAVE_ERROR
		CAPACITANCEDRIFT_ERROR
		SENSORROMERROR_ERROR
		SENSORRAM_ERROR
		SENSOREEPROM_ERROR
		CONVERTERROM_ERROR
		CONVERTERRAM_ERROR
		CONVERTEREEPROM_ERROR
		SENSORPROCESSINGFAILURE_ERROR
		TEMPERATUREBELOWM35degC_WARNING
		TEMPERATUREABOVE75degC_WARNING
		TEMPERATUREOUTOFRANGE_WARNING
		LOCALOPERATION_INFO
		''' <summary>
		''' LAST is 30, the number of members before it, so it can serve as a count or loop bound.
		''' </summary>
		LAST
	End Enum
#End Region

#Region "Properties"
	''' <exclude />
	Property XScale() As Double
	''' <exclude />
	Property XValue() As Double
#End Region

#Region "Functions"
	''' <exclude />
	Sub clear()
	''' <exclude />
	Sub DrawErrorTrends(ByVal a_ErrorTrendCollection As st_ErrorTrendCollection)
	''' <exclude />
	Sub add(ByVal a_TimeStamp As Date, ByVal a_States() As Boolean)
	''' <exclude />
	Sub startNewRecord()
	''' <exclude />
	Sub setTrends(ByVal a_Names() As String, ByVal a_FlagTypes() As MConst.eFlagType)
	''' <exclude />
	Sub setMode(ByVal a_Mode As MConst.eAxisMode)
#End Region

End Interface
