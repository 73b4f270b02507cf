Imports JALDETO.Conversion
Imports JALDETO.GUI
Imports PrFunc_ha45d001.Functions
Imports MIDETRA.DTM.PrivateFunctions

Public Class CValidation


    Public Shared Function GlobalValidate(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean

        Return True
    End Function

    ' call from write protection - 0 : write allowed; 1 : write not allowed
    Public Shared Function SetResetGlobalReadWrite(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' if the current device parameter value is 1 (write not allowed), the flags should be set to grey (non editable)
        If (a_args(2).IntValue = CInt(0)) Then
            ' save the tree item flags
            a_args(1).IntValue = a_args(0).TreeItemFlags
            ' Flags must be saved before ITF_EDITABLE is cleared. Two calls with 0 in a row save
            ' the already cleared flags, so the restore that follows does not make the item
            ' editable again.
            a_args(0).TreeItemFlags = a_args(0).TreeItemFlags And (Not TTreeItemFlags.ITF_EDITABLE)
        Else
            ' restore the values
            a_args(0).TreeItemFlags = a_args(1).IntValue
        End If
        Return True
    End Function

    ''' <summary>
    ''' A write is allowed when the item level, the low three bits of a_args(0), is at least the
    ''' user level. The user level is a_args(1) when non-zero, otherwise a_env.UserLevel, capped at
    ''' 2. Example: a_args(0) = 9 gives level 1, and user level 3 capped to 2 refuses the write. A
    ''' user level of 0 or below allows every write.
    ''' </summary>
    Public Shared Function IsDirWriteAllowed(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_itemLevel As Integer
        Dim l_envLevel As Integer
        Dim l_MaxUserLevel As Integer

        l_itemLevel = (a_args(0).IntValue) And 7

        ' this argument (a_args(1)) is provided by the GUIValidation function !
        l_envLevel = a_args(1).IntValue
        If (l_envLevel <> CInt(0)) Then
            l_MaxUserLevel = l_envLevel
        Else
            l_MaxUserLevel = a_env.UserLevel
        End If
        If (l_MaxUserLevel > 2) Then
            l_MaxUserLevel = 2
        End If
        ' While a_args(2) is 0, an item at level 0 can be written only at user level 1 or below.
        If (a_args(2).IntValue = CInt(0)) AndAlso (l_itemLevel = CInt(0)) Then
            ' if the parameter write protection is readonly and the value is undefined (e.g. read error), then only CALIBRATION level is allowed
            l_itemLevel = 1
        End If

        If (l_itemLevel >= l_MaxUserLevel) Then
            'write allowed
            Return True
        Else
            ' a_args(3) goes to capped level 2 and a_args(4) to lower levels. a_args(5) is the
            ' caption in both cases.
            If (l_MaxUserLevel > 1) Then
                a_env.ShowMessage(a_args(3).Value(), a_args(5).Value, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                a_env.ShowMessage(a_args(4).Value(), a_args(5).Value, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            Return False
        End If
    End Function

    ' called by DIRRESET
    Public Shared Function IsResetAllowed(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Uses the same layout as IsDirWriteAllowed plus a_args(6) as caption and a_args(7) as
        ' question, so it needs eight arguments. The question, with No as default, is asked only
        ' after the level check passes.
        Dim l_result As DialogResult

        If IsDirWriteAllowed(a_args, a_env) = True Then
            l_result = a_env.ShowMessage(a_args(7).Value, a_args(6).Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If l_result = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ' Message to the user if the device is write protected - called by the post-read action (126)
    Public Shared Function Cmd131_WriteProtection_PostRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' When a_args(1) is 0, a_args(0) is raised to at least 1. False is returned only during
        ' connect, when a_args(1) is 1 and a_args(2) is 0.
        Dim l_Translator As CJaldetoPrivateGUITranslator
        l_Translator = New CJaldetoPrivateGUITranslator(a_env)
        l_Translator.AddDictionaryFile("PrFunc_ha45d001")
        l_Translator.RunTranslation(a_env.Language)

        ' set the new device parameter value (write protection mode)
        If (a_args(1).IntValue = CInt(0) And a_args(0).IntValue < 1) Then
            a_args(0).IntValue = CInt(1)
        End If

        ' show the not write protection mode message only if online
        If (a_env.CurrentAction = TCurrentAction.ca_Connect) Then
            If (a_args(1).IntValue = CInt(1)) Then
                ' if another user changed the parameter from the device, display a message box to the current user
                If (a_args(2).IntValue = CInt(0)) Then
                    a_env.ShowMessage(l_Translator.GetEntry("msg_DeviceIsWriteProtected"), l_Translator.GetEntry("cap_DeviceIsWriteProtected"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return (False)

                End If
            End If
        End If
        Return True
    End Function

#Region "Commands 500, 501 and 502 functions (DEVICE_SPECIFIC_COMMAND)"

    '           // when the device is in online mode .....
    '           // the seq 500, 501, 502 are called to messure parameters (e.g. device measurements)
    '           // when using the device applicatio mode, the user can display only the product measruement values (the other parameters in this group are just informations)
    '           // when using the Diagnostic mode, the user can see all parameter values (even product measruement values)
    ' called by the command 10 - R0
    Public Shared Function IsApplicationModeAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' show this group only when the device mode is diagnoctic mode
        If (a_args(0).IntValue = CInt(0)) Then
            ' Only ITF_VISIBLE changes; the other flags keep their state.
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

    ' called by the command 12 - R1
    Public Shared Function IsInterfaceDataAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' show this group only when the devce mode is diagnostic mode
        If (a_args(0).IntValue = CInt(0)) Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

    ' called by the command 13 - R2
    Public Shared Function IsConversionDataAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' show this group only when the device mode is in service mode
        If (a_args(0).IntValue > 1) Then
            ' Values 0 and 1 both hide the item.
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

    ' calld by command 14 - R3
    Public Shared Function IsDielectricCalculAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Unlike the other visibility checks, only 1 hides the item; 0 shows it.
        If (a_args(0).IntValue = CInt(1)) Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

    ' New term: device type: SHM701, SHM501, SHM502, SHM602 
    Public Shared Function IsCorrectDeviceType(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        If (a_args(0).DefaultValue <> a_args(0).Value()) Then
            Dim l_Translator As CJaldetoPrivateGUITranslator
            l_Translator = New CJaldetoPrivateGUITranslator(a_env)
            l_Translator.AddDictionaryFile("PrFunc_ha45d001")
            l_Translator.RunTranslation(a_env.Language)
            a_env.ShowMessage(l_Translator.GetEntry("msg_InvalidDeviceType"), l_Translator.GetEntry("cap_InvalidDeviceType"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Else
            Return True
        End If

    End Function


    ' call from 123 Read product data  
    Public Shared Function IsDeviceUnderLocalControl_2(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Only the value 1, and only during ca_Connect, returns False.
        Dim l_Translator As CJaldetoPrivateGUITranslator
        l_Translator = New CJaldetoPrivateGUITranslator(a_env)
        l_Translator.AddDictionaryFile("PrFunc_ha45d001")
        l_Translator.RunTranslation(a_env.Language)

        If (a_env.CurrentAction = TCurrentAction.ca_Connect) Then
            If (a_args(0).IntValue = CInt(1)) Then
                a_env.ShowMessage(l_Translator.GetEntry("msg_DeviceUnderLocalControl"), l_Translator.GetEntry("cap_DeviceUnderLocalControl"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return (False)
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' An empty a_args(0) asks the user, with No as default. Outside ca_Connect no question is
    ''' asked.
    ''' </summary>
    Public Shared Function IsDeviceParamAlreadyRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_Translator As CJaldetoPrivateGUITranslator
        Dim l_result As DialogResult
        l_Translator = New CJaldetoPrivateGUITranslator(a_env)
        l_Translator.AddDictionaryFile("PrFunc_ha45d001")
        l_Translator.RunTranslation(a_env.Language)

        ' show the message only when connected to the device
        If (a_env.CurrentAction = TCurrentAction.ca_Connect) Then
            If (a_args(0).Value = "") Then
                l_result = a_env.ShowMessage(l_Translator.GetEntry("msg_DeviceConfigNotRead"), l_Translator.GetEntry("cap_DeviceConfigNotRead"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If l_result = Windows.Forms.DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    Public Shared Function SetDeviceParamAlreadyRead(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' IsDeviceParamAlreadyRead treats any non-empty value as read.
        a_args(0).Value = Convert.ToString("DATA_READ")
        Return True
    End Function

#End Region


    ' if a_arg(2) is not 0, the write protection mode shuld be ignored...
    ' if the function continues to the command send action period, a dialog box shuld be displayed to the user...
    Public Shared Function SetIgnoreWriteProtectionModeFlag(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean

        a_args(0).Value() = a_args(1).Value

        Return True
    End Function

    ''' <summary>
    ''' Both sides of this comparison are translated text, so the HART_Comm_DB dictionary must
    ''' supply RESP_NoCmdSpecErr in the same language. The result is True in every case.
    ''' </summary>
    Public Shared Function MessagePerformCompleteUpload(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_Translator As CJaldetoPrivateGUITranslator
        l_Translator = New CJaldetoPrivateGUITranslator(a_env)
        l_Translator.AddDictionaryFile("PrFunc_ha45d001")
        l_Translator.AddDictionaryFile("HART_Comm_DB")
        l_Translator.RunTranslation(a_env.Language)

        If a_args(0).ErrorMessage = l_Translator.GetEntry("RESP_NoCmdSpecErr") Then
            a_env.ShowMessage(l_Translator.GetEntry("msg_PerformCompleteUploadAfterReset"), l_Translator.GetEntry("cap_PerformCompleteUploadAfterReset"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If


        Return True
    End Function

    ' called by the command 66, 112, 116, 126 - 'pipe length', 'diameter', 'material' and 'inner coating'
    Public Shared Function IsPipeParametersAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' show this group only when the devce mode is in service mode
        If (a_args(0).IntValue = CInt(0)) Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

    ' called by the command 113 - 'product dielectric constant'
    Public Shared Function IsProductDielectricAccessible(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' show this group only when the devce mode is in service mode
        If (a_args(0).IntValue = CInt(0)) Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And (Not TTreeItemFlags.ITF_VISIBLE)
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or (TTreeItemFlags.ITF_VISIBLE)
        End If

        Return True
    End Function

End Class
