' The framework host's side, not a stand-in: the host's plain holder for one argument of a private
' function, as the DTM's parameter store hands it to the device functions.
Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace IKS.DTM.FDT.Runtime

    ''' <summary>
    ''' One argument. Value, IntValue and DoubleValue are three views of one text: the getters read
    ''' "." or "," as the decimal point and give 0 for empty or non-numeric text; the setters write
    ''' the number as CStr does, so CInt and CDbl read it back.
    ''' </summary>
    Public Class CFunctionArgument
        Implements IFunctionArgument

        Public Property Value As String = "" Implements IFunctionArgument.Value

        Public Property DoubleValue As Double Implements IFunctionArgument.DoubleValue
            Get
                Dim l_value As Double
                If Value Is Nothing OrElse Not Double.TryParse(Value.Trim().Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, l_value) Then Return 0
                Return l_value
            End Get
            Set(ByVal a_value As Double)
                Value = CStr(a_value)
            End Set
        End Property

        Public Property IntValue As Integer Implements IFunctionArgument.IntValue
            Get
                Dim l_value As Double = DoubleValue
                If Double.IsNaN(l_value) OrElse l_value < Integer.MinValue OrElse l_value > Integer.MaxValue Then Return 0
                Return CInt(l_value)
            End Get
            Set(ByVal a_value As Integer)
                Value = CStr(a_value)
            End Set
        End Property

        Public Property Name As String = "" Implements IFunctionArgument.Name
        Public Property CommunicationItem As String = "" Implements IFunctionArgument.CommunicationItem
        Public Property DefaultValue As String = "" Implements IFunctionArgument.DefaultValue
        Public Property Unit As String = "" Implements IFunctionArgument.Unit
        Public Property Comment As String = "" Implements IFunctionArgument.Comment
        Public Property Range As String = "" Implements IFunctionArgument.Range
        Public Property ErrorMessage As String = "" Implements IFunctionArgument.ErrorMessage
        Public Property TreeItemFlags As TTreeItemFlags Implements IFunctionArgument.TreeItemFlags
        Public Property ParameterFlags As TParameterFlags Implements IFunctionArgument.ParameterFlags

    End Class

End Namespace
