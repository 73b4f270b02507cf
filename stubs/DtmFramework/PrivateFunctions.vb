' Stand-in for the DTM vendor framework: the contract between the DTM's host and its private
' functions (arguments, environment, device communication, the embedded control).
Namespace IKS.DTM.PrivateFunctions

    ''' <summary>One parameter handed to a private function; Value, IntValue and DoubleValue are three views of one value.</summary>
    Public Interface IFunctionArgument
        Property Value As String
        Property IntValue As Integer
        Property DoubleValue As Double
        ''' <summary>The device item behind the parameter; "" when it has none.</summary>
        ReadOnly Property CommunicationItem As String
        ReadOnly Property DefaultValue As String
        ReadOnly Property Name As String
        ReadOnly Property Unit As String
        ReadOnly Property Comment As String
        ''' <summary>"lo..hi", or a comma list of values and spans; "" is unrestricted.</summary>
        ReadOnly Property Range As String
        ''' <summary>The response text of the last transaction on the item.</summary>
        ReadOnly Property ErrorMessage As String
        Property TreeItemFlags As TTreeItemFlags
        Property ParameterFlags As TParameterFlags
    End Interface

    Public Interface IAppEnvironment
        ReadOnly Property AppPath As String
        ReadOnly Property Language As String
        ''' <summary>The device connection; Nothing when offline.</summary>
        ReadOnly Property Communication As ICommunication
        ReadOnly Property CurrentAction As TCurrentAction
        ReadOnly Property PrivateDialogEnabled As Boolean
        ReadOnly Property UserLevel As Integer
        Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, Optional ByVal a_buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal a_icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal a_defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
    End Interface

    ''' <summary>Progress of a complete upload or download: 0..100, or an error text.</summary>
    Public Delegate Sub CompleteDeviceProgress(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)

    ''' <summary>The device connection. Results come only as events, on the UI thread, after the asking call returned.</summary>
    Public Interface ICommunication
        Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
        Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Sub openConnection(ByVal a_validate As TValidateType)
        Sub closeConnection()
        Sub abortAllAsync()
        Sub readAsyncGroup(ByVal a_items() As String)
        Sub readAsyncGroup(ByVal a_reqItems() As String, ByVal a_reqValues() As String, ByVal a_resItems() As String)
        Sub writeAsyncGroup(ByVal a_items() As String, ByVal a_values() As String)
        Sub readCompleteDeviceAsync(ByVal a_progress As CompleteDeviceProgress)
        Sub writeCompleteDeviceAsync(ByVal a_progress As CompleteDeviceProgress)
        ''' <summary>The control on whose thread the events are raised.</summary>
        WriteOnly Property invokeControl As Control
    End Interface

    ''' <summary>One item transaction: ResponseCode(0) is the HART response code.</summary>
    Public Interface ICommunicationItemEventArgs
        ReadOnly Property Item As String
        ReadOnly Property ResponseCode As Byte()
        ReadOnly Property ResponseCodeClass As TResponseCodeClass
        ReadOnly Property ResponseCodeText As String
    End Interface

    Public Interface IReadItemEventArgs
        Inherits ICommunicationItemEventArgs
        ReadOnly Property Value As String
        ReadOnly Property IntValue As Integer
    End Interface

    Public Delegate Sub UpdateDataEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>A private function's control as the host embeds it.</summary>
    Public Interface IExternGUIControl
        ReadOnly Property ExternControl As Control
        Property Locked As Boolean
        Sub SetLanguage(ByVal a_strLanguage As String)
        ''' <summary>The control's argument values go out to the host's array.</summary>
        Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        ''' <summary>The host's arguments and environment come in.</summary>
        Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Event updateDataEvent As UpdateDataEventHandler
        ''' <summary>Asked before the host removes the control; False keeps it open.</summary>
        Function Close() As Boolean
    End Interface

    <Flags()> _
    Public Enum TTreeItemFlags As Integer
        ifReadOnly = 1
        [ReadOnly] = 1
        ITF_VISIBLE = 2
        ifNotVisible = 4
        lockedparam = 8
        ITF_EDITABLE = 16
    End Enum

    <Flags()> _
    Public Enum TParameterFlags As Integer
        [readonly] = 1
        invalid = 2
        modified = 4
        ReadOnlyValue = 1
    End Enum

    Public Enum eFuncExecState As Integer
        feContinueAction = 0
        feSuccessfullStepDone = 2
        feCancelDlg = 3
        feErrorDlg = 4
    End Enum

    Public Enum TValidateType
        NoValidation
        vtParameter
    End Enum

    Public Enum TCurrentAction
        ca_None
        ca_Connect
    End Enum

    ''' <summary>Where a response came from: the device answered, or the link failed.</summary>
    Public Enum TResponseCodeClass
        rccDevice = 0
        rccCommunication = 1
        CCMajorError = 1
    End Enum

End Namespace
