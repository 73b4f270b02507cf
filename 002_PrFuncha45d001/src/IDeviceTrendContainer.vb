''' <exclude />
Public Interface IDeviceTrendContainer

	''' <exclude />
	ReadOnly Property Count() As Integer
	''' <exclude />
	Function GetNumericalData(ByVal a_Index As Integer) As CDeviceTrendStructures.SNumericalData
	''' <exclude />
	ReadOnly Property Configuration() As CDeviceTrendStructures.SConfiguration()
	''' <exclude />
	ReadOnly Property EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum
	''' <exclude />
	ReadOnly Property Conversion() As CDeviceTrendStructures.SConversion
	''' <exclude />
	Function GetAnalogSignal(ByVal a_Index As Integer) As CDeviceTrendStructures.SAnalogSignal
	''' <exclude />
	Function GetTimeStamp(ByVal a_Index As Integer) As Date
	''' <exclude />
	Sub OnControlClosed(ByVal a_Name As String)
	''' <exclude />
	Property XAxisSettings() As CDeviceTrendStructures.SXAxisConfigData
	''' <exclude />
	ReadOnly Property CursorPosition As Integer
       ''' <exclude />
       Function GetApplicationPath() As String

End Interface
