' Lists the four ways a parameter value can be presented.
Namespace LibTypesPublic
	''' <exclude />
	Public Enum eParameterType
		Value
		Text
		ComboBox
		TextDate ' DEV589
	End Enum
End Namespace
