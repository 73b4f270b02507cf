Namespace Functions
''' <summary>
''' Each function wraps a custom dialog control around the same arguments and environment.
''' Exceptions from the constructors reach the caller, except in SetServicePassword.
''' </summary>
Public Class CGUI

    ''' <summary>
    ''' Every call constructs a new bitmap control and returns it through the IExternGUIControl
    ''' interface. The argument array and environment go to the constructor unchanged, so any check
    ''' on their count or content happens there.
    ''' </summary>
    Public Shared Function ShowPrmBitMap(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CShowPrmBitMap(a_args, a_env)

        Return ret
    End Function
    ''' <summary>
    ''' The control is chosen by argument count. With exactly one argument, the same array goes to
    ''' ShowPrmBitMap. Zero arguments, or two or more, take the Else branch and build the combined
    ''' bitmap-and-text control. For example, an array of length 2 yields a CShowPrmBitMapAndText,
    ''' while length 1 yields a CShowPrmBitMap.
    ''' </summary>
    Public Shared Function ShowPrmBitMapAndText(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' On the path where a_args is Nothing, ret is never assigned. A Visual Basic reference
        ' local starts as Nothing, and that is the value returned.
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' A null argument array returns Nothing. A single argument falls back to the bitmap-only
        ' view.
        If Not (IsNothing(a_args)) Then
            If a_args.Length = 1 Then
                ' Delegating to ShowPrmBitMap keeps the one-argument case identical to a direct
                ' ShowPrmBitMap call, including where its exceptions surface.
                ret = ShowPrmBitMap(a_args, a_env)
            Else
                ret = New CShowPrmBitMapAndText(a_args, a_env)
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Like the other single-line factories here, this adds no logic of its own. Whatever the
    ''' constructor accepts or rejects decides the outcome.
    ''' </summary>
    Public Shared Function EnterConversionTable_2(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CConversionTable_2(a_args, a_env)

        Return ret
    End Function

    Public Shared Function ShowErrorRecords(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CErrorRecords(a_args, a_env)

        Return ret
    End Function

    Public Shared Function CalibrationPoint(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CCalibrationPoint(a_args, a_env)

        Return ret
    End Function

    ''' <summary>
    ''' The class built here is CThresholds, whose name differs from the function name, so a search
    ''' by function name will not find it.
    ''' </summary>
    Public Shared Function SetThreshold(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CThresholds(a_args, a_env)

        Return ret
    End Function
    Public Shared Function DisplayDiagnostic(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CDiagnostic(a_args, a_env)

        Return ret
    End Function

    Public Shared Function DisplayDielectric(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CDielectric(a_args, a_env)

        Return ret
    End Function

    Public Shared Function DisplayErrorHistory(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CErrorHistory(a_args, a_env)

        Return ret
    End Function
    ''' <summary>
    ''' The control built here is CUpdateStatus, whose name differs from the function name, as it
    ''' does in SetThreshold.
    ''' </summary>
    Public Shared Function UpdateDeviceStatus(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl

        ret = New CUpdateStatus(a_args, a_env)

        Return ret
    End Function

    Public Shared Function SetServicePassword(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Dim ret As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' Only the constructor call is inside the Try. When it throws, ret keeps its initial
        ' Nothing.
        Try
            ' If construction fails, an error message is shown and Nothing is returned.
            ret = New CServicePassword(a_args, a_env)
        Catch ex As Exception
            ' The user sees a fixed text with an OK button and an error icon. The exception's own
            ' type and message are not passed to ShowMessage, and this handler needs a_env to be
            ' usable.
            a_env.ShowMessage("An exception occured during call of CServicePassword.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
        Return ret
    End Function
End Class
End Namespace
