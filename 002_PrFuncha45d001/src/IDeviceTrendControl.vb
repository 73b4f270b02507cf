   ''' <exclude />
Public Interface IDeviceTrendControl

	''' <exclude />
	Event ScaleChanged(ByVal a_ScaleInfo As CDeviceTrendStructures.SXAxisConfigData)
	''' <exclude />
	ReadOnly Property ControlName() As String
	''' <exclude />
	ReadOnly Property Caption() As String
	''' <exclude />
	ReadOnly Property MenuEntry() As String
	''' <exclude />
	ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl
	''' <exclude />
	Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer)
	''' <exclude />
	Sub UpdateControl()
	''' <exclude />
	Sub Close()
	''' <exclude />
	Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
	''' <exclude />
	Sub UpdateControlSettings()

End Interface
