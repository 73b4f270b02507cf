' Dialog for a device password, run in one of two modes taken from the first function argument:
' log in or out at an access level, or turn the device password on, off or change it. Digits come
' from a button panel or the keys 1 to 4, each inserted as a value 0 to 3. When a password box
' reaches six digits, SetMethodState runs the next step of a small state machine. Online, each
' step writes an item pair asynchronously and disables the form; the write and error events
' re-enable it, update the function arguments and tree item flags, and in change mode chain a
' second write. Offline, login checks the code locally and sets the flags directly.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports IKS.DTM.PrivateFunctions.TTreeItemFlags
Imports PrFunc_ha45d001.CDictionary

Friend Class CPassWord
    Inherits CJaldetoAuxPrivateGUIComm


    ''' <summary>
    ''' Added to every function argument index, because argument 0 holds the method mode and the
    ''' step-specific arguments start after it.
    ''' </summary>
    Private OFFSET_1 As Integer = 1
    ''' <summary>
    ''' Set in the constructor when argument OFFSET_1+5 has no communication item; offline, a
    ''' six-digit entry goes to step 10 instead of the online write steps.
    ''' </summary>
    Private bIsOffline As Boolean '20100806

    Private m_MethodMode As Integer '0 = login/logout, 1 = change password
    ''' <summary>
    ''' Item names and values of the last group write, two entries each; both send methods overwrite
    ''' them. The write event matches the reply against m_Req_Item(0) and copies m_Req_Val into the
    ''' arguments.
    ''' </summary>
    Private m_Req_Item(1) As String, m_Req_Val(1) As String, m_Res_Item(1) As String

    ''' <summary>
    ''' Current step of the login or change-password sequence; the button handler advances it by one
    ''' each time a box reaches six digits.
    ''' </summary>
    Private m_State As Integer

    Private m_InputIsDoneByKeyBoard As Boolean = True '20100806
    ''' <summary>
    ''' Caret position just after the last digit inserted by the button panel; once a full entry is
    ''' typed it is 6, which locks the form offline.
    ''' </summary>
    Private m_InputSelectionStart As Integer

    Private m_SetLanguageInProgress As Boolean = False '20100817

    ''' <summary>
    ''' InitializeComponent must run before any control is touched, and the dictionary must be added
    ''' before SetLanguage reads its entries. The mode has to be stored before SetLanguage runs,
    ''' because the combo box items depend on it.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent()
        If CStyleGuideInfo.GetCurrentStyleGuide(AppEnvironment.AppPath) = eStyleGuide.Pactware Then
            Me.BackColor = System.Drawing.SystemColors.Control
            lblHeader.BackColor = System.Drawing.SystemColors.ControlDark
            SepPanel.BackColor = System.Drawing.SystemColors.ControlDark
        End If
        ' 0 shows the login/logout controls; any other value shows the change-password controls
        ' and starts the sequence at step 0.
        m_MethodMode = a_args(0).IntValue
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)

        If m_MethodMode = 0 Then
            ' Log in or Log out mode
            lblLogIn.Visible = True
            SepPanel.Visible = True
            lblLogOut.Visible = True
            KrButtonOK.Visible = True
            txtEnterPassword.Focus()
        Else
            'change password mode
            lblAccessLevel.Visible = True
            ComboBox1.Visible = True
            txtEnterPassword.Visible = True
            lblEnterPassword.Visible = True

            SetChangePasswordState(0)
        End If



        ' An empty item name on the access-level argument means no device connection; the warning
        ' is shown once and the form stays enabled for offline entry.
        If a_args(OFFSET_1 + 5).CommunicationItem = "" Then
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, , MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            bIsOffline = True
            Enabled = True
        Else
            bIsOffline = False
        End If


    End Sub

    'I know this dummy constructor is ridiculous. But for some unimagineable reason it is needed.
    Public Sub New()
        MyBase.New
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Disposes the form before the base close, and returns the base result.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dispose(True)
        Close = MyBase.Close()
    End Function

    ''' <summary>
    ''' Rebuilds every caption and the combo box list in the current language. The flag stays true
    ''' until the rebuild ends, whether it succeeds or throws. Exceptions are caught, so a missing
    ''' entry leaves the captions set so far in place.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Dim nCmbSelectedIndex As Integer

        m_SetLanguageInProgress = True '20100817

        Try
            MyBase.SetLanguage(a_lng)

            With Translator
                lblEnterPassword.Text = .GetEntry("MethodPasswords_EnterPassword")
                lblShortcuts.Text = .GetEntry("MethodPasswords_Shortcuts")
                lblKeys.Text = .GetEntry("MethodPasswords_EnterKey")


                ' The item list is rebuilt for the new language, so the selection is saved and
                ' restored. With nothing selected, the default is supervisor (1) when connected
                ' and index 2 when offline, or the last item when the list is shorter.
                nCmbSelectedIndex = ComboBox1.SelectedIndex

                'Access rights are coded into the server's and the device's user interface.
                'The device uses RigtsHigh and RightsLow to define the required user level for our method.
                'If the device's password for RigtsHigh and RightsLow is not "Blocked" the device will accept our password
                'and will set the value RightsHigh and RightsLow into its user interface.
                If FunctionArguments(OFFSET_1 + 5).CommunicationItem <> "" Then
                    If nCmbSelectedIndex < 0 Then
                        nCmbSelectedIndex = 1
                    End If
                Else
                    If nCmbSelectedIndex < 0 Then
                        nCmbSelectedIndex = 2
                    End If
                End If

                ' Clearing the list drops the selection, which is why the index was saved first.
                ComboBox1.Items.Clear()

                If m_MethodMode = 0 Then
                    lblLogIn.Text = .GetEntry("MethodPasswords_Login")
                    lblLogOut.Text = .GetEntry("MethodPasswords_Logout")

                    SetHeaderText()

                    lblAccessLevel.Text = .GetEntry("MethodPasswords_AccessLevel")

                    ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessReadOnly"))
                    ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessSupervisor"))
                    ' Levels 2 and 3 are only offered when the application user level is above 1,
                    ' so for lower users the list has two entries.
                    If AppEnvironment.UserLevel > 1 Then 'also available for AR carrier
                        ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessService"))
                        ComboBox1.Items.Add(.GetEntry("MethodPasswords_AccessMaster"))
                    End If

                Else
                    'change password mode
                    lblAccessLevel.Text = .GetEntry("MethodPasswords_PasswordMode")
                    lblHeader.Text = "  " & .GetEntry("Ctrl_ChangePassword")

                    ComboBox1.Items.Add(.GetEntry("txt_YES"))
                    ComboBox1.Items.Add(.GetEntry("txt_NO"))

                    lblNewPassword.Text = .GetEntry("MethodPasswords_NewPassword")
                    lblConfirmPassword.Text = .GetEntry("MethodPasswords_ConfirmPassword")
                End If
                ' Example: offline in change-password mode the default index 2 meets a two-entry
                ' YES/NO list, so it becomes 1 (NO).
                If nCmbSelectedIndex >= ComboBox1.Items.Count Then nCmbSelectedIndex = ComboBox1.Items.Count - 1
                ComboBox1.SelectedIndex = nCmbSelectedIndex
            End With

            m_SetLanguageInProgress = False '20100817

        Catch ex As Exception
            m_SetLanguageInProgress = False '20100817
        End Try
    End Sub

    ''' <summary>
    ''' Builds the header from the fixed login/logout title plus the device's current access level
    ''' from argument OFFSET_1+0. It runs again after each login reply, so the header follows the
    ''' newly accepted level.
    ''' </summary>
    Private Sub SetHeaderText()
        With Translator
            lblHeader.Text = "  " & .GetEntry("Ctrl_LogInLogOut")
            ' Levels 1 to 3 add a suffix; 0 or any other value leaves only the title.
            Select Case FunctionArguments(OFFSET_1 + 0).IntValue
                Case 1
                    lblHeader.Text = lblHeader.Text & _
                                            "         " & .GetEntry("MethodPasswords_ActualAccessSupervisor")
                Case 2
                    lblHeader.Text = lblHeader.Text & _
                                            "         " & .GetEntry("MethodPasswords_ActualAccessService")

                Case 3
                    lblHeader.Text = lblHeader.Text & _
                                            "         " & .GetEntry("MethodPasswords_ActualAccessMaster")
                Case Else

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Sends the login request as one group: the access level goes to the item of argument
    ''' OFFSET_1+5 and the password to that of OFFSET_1+6. The reply arrives in
    ''' ICommunication_WriteAsyncEvent or ICommunication_ErrorAsyncEvent.
    ''' </summary>
    Private Sub SendCommand_171_Write(ByVal a_ReqAcc As Byte, ByVal a_ReqPsw As Integer)
        m_Req_Item(0) = FunctionArguments(OFFSET_1 + 5).CommunicationItem
        m_Req_Item(1) = FunctionArguments(OFFSET_1 + 6).CommunicationItem
        m_Req_Val(0) = CStr(a_ReqAcc)
        m_Req_Val(1) = CStr(a_ReqPsw)
        ICommunication.writeAsyncGroup(m_Req_Item, m_Req_Val)
        ' The form stays disabled while the write is pending, and only the write or error event
        ' enables it again, so no second request can start meanwhile.
        Enabled = False
    End Sub

    ''' <summary>
    ''' Writes the new password's high and low parts to the items of arguments OFFSET_1+2 and
    ''' OFFSET_1+18. The change-password path sends this only after the login write has succeeded.
    ''' </summary>
    Private Sub SendCommand_137_Write(ByVal a_ReqPswdHigh As Byte, ByVal a_ReqPswdLow As Integer)
        m_Req_Item(0) = FunctionArguments(OFFSET_1 + 2).CommunicationItem
        m_Req_Item(1) = FunctionArguments(OFFSET_1 + 18).CommunicationItem
        m_Req_Val(0) = CStr(a_ReqPswdHigh)
        m_Req_Val(1) = CStr(a_ReqPswdLow)
        ICommunication.writeAsyncGroup(m_Req_Item, m_Req_Val)
        Enabled = False
    End Sub

    ''' <summary>
    ''' Handles the login mode steps. Step 1 sends the online login, step 10 checks the code
    ''' offline, and steps 0 and 2 do nothing. The state is always reset to 0 at the end, so the
    ''' next six-digit entry again leads to step 1.
    ''' </summary>
    Private Sub SetLogInState(ByVal NewState As Integer)

        Dim AccessLevel As Byte
        Dim Password As Short

        Select Case NewState
            Case 0


            Case 1 ' send log in command combobox (access level) and textbox (password)
                ' The combo index is used directly as the access level, 0 to 3. With no selection
                ' the level keeps its default of 0.
                Select Case ComboBox1.SelectedIndex
                    Case 0 ' read only
                        AccessLevel = 0
                    Case 1 ' supervisor
                        AccessLevel = 1
                    Case 2
                        AccessLevel = 2
                    Case 3
                        AccessLevel = 3
                End Select
                ' A password that is not exactly six digits converts to 0, and the request is
                ' still sent.
                Password = PasswordToDecimal(txtEnterPassword.Text)
                SendCommand_171_Write(AccessLevel, Password)  'put values to items

            Case 2


            ' Offline step: only service (index 2) and master (index 3) are checked, by comparing
            ' the converted code against a fixed value for each. A wrong code changes nothing and
            ' gives no message.
            Case 10

                Select Case ComboBox1.SelectedIndex
                    Case 0
                    Case 1
                    Case 2 'service

                        Password = PasswordToDecimal(txtEnterPassword.Text)

                        If Password = 291 Then
                            '20100714==================
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            ' Combines the read-only flag with flag value 8 on this argument. The
                            ' same pair is used for argument OFFSET_1+12 at master level.
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or CType(8, IKS.DTM.PrivateFunctions.TTreeItemFlags)
                            FunctionArguments(OFFSET_1 + 9).TreeItemFlags = FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 10).TreeItemFlags = FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            ' Tells the host that the argument flags changed, so the tree shows
                            ' the new access state.
                            RaiseUpdateDataEvent()
                        End If


                    Case 3 'master

                        Password = PasswordToDecimal(txtEnterPassword.Text)
                        If Password = 3804 Then

                            '20100714==================
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or CType(8, IKS.DTM.PrivateFunctions.TTreeItemFlags)
                            FunctionArguments(OFFSET_1 + 9).TreeItemFlags = FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 10).TreeItemFlags = FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly


                            FunctionArguments(OFFSET_1 + 16).TreeItemFlags = FunctionArguments(OFFSET_1 + 16).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 17).TreeItemFlags = FunctionArguments(OFFSET_1 + 17).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 11).TreeItemFlags = FunctionArguments(OFFSET_1 + 11).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 15).TreeItemFlags = FunctionArguments(OFFSET_1 + 15).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly

                            FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or CType(8, IKS.DTM.PrivateFunctions.TTreeItemFlags)
                            FunctionArguments(OFFSET_1 + 13).TreeItemFlags = FunctionArguments(OFFSET_1 + 13).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 14).TreeItemFlags = FunctionArguments(OFFSET_1 + 14).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.ifReadOnly
                            RaiseUpdateDataEvent()
                        End If
                End Select

        End Select
        m_State = 0 'back to reset

    End Sub

    ''' <summary>
    ''' Drives the change-password sequence. Step 0 clears the entry, step 1 takes the old password
    ''' and decides between activate and deactivate, step 2 shows the confirm box, and step 3
    ''' compares the two new entries and sends. Values above 3 wrap to 0, and steps 1 and 3 end by
    ''' calling step 0 again.
    ''' </summary>
    Private Sub SetChangePasswordState(ByVal NewState As Integer)

        Dim Password As Integer

        m_State = NewState
        If m_State > 3 Then m_State = 0
        Select Case m_State

            Case 0 ' clear everything
                txtEnterPassword.Text = ""
                txtEnterPassword.Focus()
                lblNewPassword.Visible = False
                txtNewPassword.Visible = False
                lblConfirmPassword.Visible = False
                txtConfirmPassword.Visible = False

            Case 1
                lblConfirmPassword.Visible = False
                txtConfirmPassword.Visible = False

                txtNewPassword.Text = ""
                lblNewPassword.Visible = True
                txtNewPassword.Visible = True
                txtNewPassword.Focus()

                ' Index 0 is YES, which activates a password and so needs a new one. Any other
                ' index deactivates, which needs only the old password.
                If ComboBox1.SelectedIndex = 0 Then
                    'passwort aktivieren
                    lblNewPassword.Visible = True
                    txtNewPassword.Visible = True
                    txtNewPassword.Focus()
                Else
                    'passwort deaktivieren
                    lblNewPassword.Visible = False
                    txtNewPassword.Visible = False

                    ' For deactivation the old password itself is stored as the value to write.
                    ' For example, a value of 7 gives high part 0 and low part 7.
                    Password = PasswordToDecimal(txtEnterPassword.Text)

                    FunctionArguments(OFFSET_1 + 2).IntValue = (Password >> 8)
                    FunctionArguments(OFFSET_1 + 18).IntValue = (Password And &HFF)

                    Password = PasswordToDecimal(txtEnterPassword.Text)
                    ' Logs in at level 1 with the old password. When that write succeeds, the
                    ' write event sends the high and low parts stored just above.
                    SendCommand_171_Write(1, Password)  'put values to items
                    RaiseUpdateDataEvent()
                    SetChangePasswordState(0)
                End If


            Case 2
                lblConfirmPassword.Visible = True
                txtConfirmPassword.Text = ""
                txtConfirmPassword.Visible = True
                txtConfirmPassword.Focus()

            Case 3

                ' The confirmation must match the new password text exactly. On a mismatch the
                ' whole sequence restarts from step 0, old password included.
                If txtNewPassword.Text <> txtConfirmPassword.Text Then
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordsAreNotSame"), lblHeader.Text, , MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    SetChangePasswordState(0)
                Else

                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordsAreSame"), lblHeader.Text, , MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                    Password = PasswordToDecimal(txtNewPassword.Text)

                    ' Activation sets bit 15. For example, new password "000013" gives 7, then 7 +
                    ' &H8000 = 32775, so the high part is 128 (&H80) and the low part is 7.
                    If ComboBox1.SelectedIndex = 0 Then
                        Password = Password + &H8000
                    End If

                    ' Shift right by 8 gives the high byte and the And mask gives the low byte;
                    ' the write event later sends them in that order.
                    FunctionArguments(OFFSET_1 + 2).IntValue = (Password >> 8)
                    FunctionArguments(OFFSET_1 + 18).IntValue = (Password And &HFF)

                    ' The login for the change uses the old password from the first box, not the
                    ' new one.
                    Password = PasswordToDecimal(txtEnterPassword.Text)
                    SendCommand_171_Write(1, Password)  'put values to items
                    RaiseUpdateDataEvent()
                    SetChangePasswordState(0)
                End If

        End Select

    End Sub


    ''' <summary>
    ''' Single entry point for the step changes; releases every panel button first, then routes by
    ''' mode.
    ''' </summary>
    Private Sub SetMethodState(ByVal NewState As Integer)
        PanelButtons.UnPressAllButtons()

        If m_MethodMode = 0 Then
            SetLogInState(NewState)
        Else
            SetChangePasswordState(NewState)
        End If

    End Sub


    ''' <summary>
    ''' Reads a six-character entry as a base-4 number: the last character has weight 1, then 4, 16,
    ''' 64, 256 and 1024 to the left. For example, "000013" gives 1*4 + 3 = 7. With digits 0 to 3
    ''' the result ranges from 0 to 4095. Any other length returns 0.
    ''' </summary>
    Private Function PasswordToDecimal(ByVal a_Str As String) As Short
        Dim ux As Short, Val As String = ""

        ux = 0
        Try
            If a_Str.Length = 6 Then
                Val = a_Str.Substring(5, 1)
                ' The character is converted implicitly to Short. A non-numeric character throws,
                ' and the sum built up to that point is returned.
                ux = Val
                Val = a_Str.Substring(4, 1)
                ux = ux + CShort(Val) * 4
                Val = a_Str.Substring(3, 1)
                ux = ux + CShort(Val) * 16
                Val = a_Str.Substring(2, 1)
                ux = ux + CShort(Val) * 64
                Val = a_Str.Substring(1, 1)
                ux = ux + CShort(Val) * CShort(256)
                Val = a_Str.Substring(0, 1)
                ux = ux + CShort(Val) * CShort(1024)
            End If
        Catch ex As Exception

        End Try
        Return ux
    End Function

    ''' <summary>
    ''' Runs after the host has pushed the data to the external control, and only in login mode.
    ''' Online it enables the form. Offline it disables it, except for service or master, where it
    ''' stays enabled until six digits are entered.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        If m_MethodMode = 0 Then
            Me.Enabled = Not FunctionArguments(OFFSET_1 + 5).CommunicationItem = ""

            '20100601 wg. Enabled=False in ICommunication_WriteAsyncEvent
            If bIsOffline Then
                ' Offline with service or master chosen, the panel is locked after the sixth digit
                ' and enabled while the entry is shorter, also before the first digit.
                If ComboBox1.SelectedIndex >= 2 Then
                    If m_InputSelectionStart = 6 Then
                        Me.Enabled = False
                    Else
                        Me.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any failed asynchronous request ends here. The form is re-enabled, the entry is cleared, all
    ''' pending requests are aborted and the current mode goes back to step 0. The failure message
    ''' is skipped when the auto-retry argument equals YES. Exceptions are swallowed.
    ''' </summary>
    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        Dim ErrorText As String
        Enabled = True
        PanelButtons.UnPressAllButtons()
        Try
            txtEnterPassword.Text = ""
            ICommunication.abortAllAsync()
            If FunctionArguments(OFFSET_1 + 1).IntValue <> eAutoRetry.YES Then
                ErrorText = Translator.GetEntry("msg_ActionFailed") & CStr(a_args.ResponseCode(0)) & "   " & a_args.ResponseCodeText
                AppEnvironment.ShowMessage(ErrorText, lblHeader.Text, , MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            SetMethodState(0)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Handles completed writes. In login mode it answers the login/logout group. In change mode it
    ''' first answers the login write and sends the new password, then answers that second write.
    ''' The form is enabled again before anything else.
    ''' </summary>
    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        Enabled = True
        Dim state As Integer

        If m_MethodMode = 0 Then
            ' Only the reply for the first item of the last group counts, so the group's second
            ' item does not run this twice.
            If a_args.Item = m_Req_Item(0) Then

                Select Case a_args.ResponseCode(0)

                    Case io.eIoError.ALL_OK
                        ' On success the accepted level becomes the current level (OFFSET_1+0,
                        ' read by SetHeaderText), and both written items keep the sent values.
                        FunctionArguments(OFFSET_1 + 0).Value = m_Req_Val(0)
                        FunctionArguments(OFFSET_1 + 5).Value = m_Req_Val(0)
                        FunctionArguments(OFFSET_1 + 6).Value = m_Req_Val(1)
                        If m_Req_Val(0) = "0" Then
                            AppEnvironment.ShowMessage(Translator.GetEntry("msg_LogOutAccepted"), lblHeader.Text, , MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Else
                            AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordAccepted"), lblHeader.Text, , MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If


                        ' Levels 2 and up make argument OFFSET_1+19 visible and mark arguments
                        ' OFFSET_1+8 to OFFSET_1+11, OFFSET_1+15, OFFSET_1+16 and OFFSET_1+17
                        ' read-only. Arguments OFFSET_1+12 to OFFSET_1+14 are marked only for
                        ' level 3 and are cleared for level 2.
                        If CInt(m_Req_Val(0)) >= 2 Then
                            FunctionArguments(OFFSET_1 + 19).TreeItemFlags = FunctionArguments(OFFSET_1 + 19).TreeItemFlags And (Not IKS.DTM.PrivateFunctions.TTreeItemFlags.ifNotVisible) 'Show Setup 22-24

                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags Or CType(8, TTreeItemFlags)
                            FunctionArguments(OFFSET_1 + 9).TreeItemFlags = FunctionArguments(OFFSET_1 + 9).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 10).TreeItemFlags = FunctionArguments(OFFSET_1 + 10).TreeItemFlags Or TTreeItemFlags.ifReadOnly

                            FunctionArguments(OFFSET_1 + 16).TreeItemFlags = FunctionArguments(OFFSET_1 + 16).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 17).TreeItemFlags = FunctionArguments(OFFSET_1 + 17).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 11).TreeItemFlags = FunctionArguments(OFFSET_1 + 11).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            FunctionArguments(OFFSET_1 + 15).TreeItemFlags = FunctionArguments(OFFSET_1 + 15).TreeItemFlags Or TTreeItemFlags.ifReadOnly

                            If CInt(m_Req_Val(0)) = 3 Then

                                FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                                FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags Or CType(8, TTreeItemFlags)
                                FunctionArguments(OFFSET_1 + 13).TreeItemFlags = FunctionArguments(OFFSET_1 + 13).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                                FunctionArguments(OFFSET_1 + 14).TreeItemFlags = FunctionArguments(OFFSET_1 + 14).TreeItemFlags Or TTreeItemFlags.ifReadOnly
                            Else

                                FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                                FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags And (Not CType(8, TTreeItemFlags))
                                FunctionArguments(OFFSET_1 + 13).TreeItemFlags = FunctionArguments(OFFSET_1 + 13).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                                FunctionArguments(OFFSET_1 + 14).TreeItemFlags = FunctionArguments(OFFSET_1 + 14).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            End If
                        Else
                            'read list only, see GUI manual page 18 list "access rights"
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 8).TreeItemFlags = FunctionArguments(OFFSET_1 + 8).TreeItemFlags And (Not CType(8, TTreeItemFlags))
                            FunctionArguments(OFFSET_1 + 9).TreeItemFlags = FunctionArguments(OFFSET_1 + 9).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 10).TreeItemFlags = FunctionArguments(OFFSET_1 + 10).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 16).TreeItemFlags = FunctionArguments(OFFSET_1 + 16).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 17).TreeItemFlags = FunctionArguments(OFFSET_1 + 17).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 11).TreeItemFlags = FunctionArguments(OFFSET_1 + 11).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 15).TreeItemFlags = FunctionArguments(OFFSET_1 + 15).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)

                            FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 12).TreeItemFlags = FunctionArguments(OFFSET_1 + 12).TreeItemFlags And (Not CType(8, TTreeItemFlags))
                            FunctionArguments(OFFSET_1 + 13).TreeItemFlags = FunctionArguments(OFFSET_1 + 13).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)
                            FunctionArguments(OFFSET_1 + 14).TreeItemFlags = FunctionArguments(OFFSET_1 + 14).TreeItemFlags And (Not TTreeItemFlags.ifReadOnly)

                            ' Below level 2 all those flags are cleared, and argument OFFSET_1+19
                            ' is visible only for level 1, so a logout (level 0) hides it.
                            If CInt(m_Req_Val(0)) = 1 Then
                                FunctionArguments(OFFSET_1 + 19).TreeItemFlags = FunctionArguments(OFFSET_1 + 19).TreeItemFlags And (Not TTreeItemFlags.ifNotVisible) 'show Setup 22-24
                            Else
                                FunctionArguments(OFFSET_1 + 19).TreeItemFlags = FunctionArguments(OFFSET_1 + 19).TreeItemFlags Or TTreeItemFlags.ifNotVisible 'hide Setup 22-24
                            End If

                        End If
                        RaiseUpdateDataEvent()

                    Case 31 ' Pb code Password Denied
                        'Password denied
                        AppEnvironment.ShowMessage(Translator.GetEntry("msg_IncorrectPassword"), lblHeader.Text, , MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End Select
            End If

            ' Runs for every write reply in login mode, including a denied password, so the box is
            ' always cleared for the next try.
            txtEnterPassword.Text = ""
            SetHeaderText()

        Else 'change password
            ' The first reply in change mode comes from the level item written by
            ' SendCommand_171_Write.
            If a_args.Item = FunctionArguments(OFFSET_1 + 5).CommunicationItem Then

                state = (a_args.ResponseCode(0))
                Select Case state
                    Case io.eIoError.ALL_OK

                        ' Sends the high and low parts stored by SetChangePasswordState in
                        ' arguments OFFSET_1+2 and OFFSET_1+18.
                        SendCommand_137_Write(CByte(FunctionArguments(OFFSET_1 + 2).IntValue), FunctionArguments(OFFSET_1 + 18).IntValue)

                    Case 31 ' Pb code Password Denied
                        'Password denied
                        AppEnvironment.ShowMessage(Translator.GetEntry("msg_IncorrectPassword"), lblHeader.Text, , MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End Select

            ElseIf a_args.Item = FunctionArguments(OFFSET_1 + 2).CommunicationItem Then


                ' The second reply: the message depends on whether YES (activate) or NO was
                ' chosen, and the sequence then returns to step 0.
                If ComboBox1.SelectedIndex = 0 Then
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_NewPasswordAccepted"), lblHeader.Text, , MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Else
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_PasswordDisactivated"), lblHeader.Text, , MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                SetMethodState(0)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Inserts the pressed digit at the caret of the focused password box. The keyboard handler
    ''' also calls it, with values 0 to 3. When the box then holds exactly six characters, the next
    ''' step is started.
    ''' </summary>
    Private Sub PanelButtons_Click(ByVal sender As Integer) Handles PanelButtons.ButtonClick
        Dim a_box As TextBox

        Dim s1 As String = "", s2 As String = ""
        Dim sl As Integer
        Dim pos As Integer
        Try


            ' Focus decides the target, so a click while no password box has focus does nothing.
            If txtNewPassword.Focused Then
                a_box = txtNewPassword
            ElseIf txtEnterPassword.Focused Then
                a_box = txtEnterPassword
            ElseIf txtConfirmPassword.Focused Then
                a_box = txtConfirmPassword
            End If

            If Not a_box Is Nothing Then
                sl = a_box.Text.Length
                ' Insertion still happens at six characters. The result of seven never equals six,
                ' so no step is started again.
                If sl >= 7 Then Exit Try

                Dim s As String = a_box.Text
                pos = a_box.SelectionStart
                ' Splits the text at the caret so the digit is inserted in place and not appended.
                s1 = s.Substring(0, pos)
                s2 = s.Substring(pos, sl - pos)

                m_InputIsDoneByKeyBoard = False '20100806
                m_InputSelectionStart = pos + 1 '20100806

                a_box.Text = s1 & CStr(sender) & s2
                m_InputIsDoneByKeyBoard = True  '20100806


                a_box.SelectionStart = pos + 1

                ' Offline always goes to step 10, the local code check. Online goes one step past
                ' the current state.
                If a_box.Text.Length = 6 Then

                    If bIsOffline Then '20100120
                        SetMethodState(10)
                    Else
                        SetMethodState(m_State + 1)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Undoes the last text edit made by typing, clears the undo buffer so the same edit is not
    ''' undone twice, and returns the caret moved back by one and never below 0. If there is nothing
    ''' to undo, the caret stays where it was.
    ''' </summary>
    Private Function DeleteEnteredChar(ByVal a_tb As TextBox) As Integer
        Dim ss As Integer


        ss = a_tb.SelectionStart

        If a_tb.CanUndo Then
            a_tb.Undo()
            a_tb.ClearUndo()
            ss = ss - 1
            If ss < 0 Then ss = 0
        End If

        DeleteEnteredChar = ss
    End Function

    ''' <summary>
    ''' Runs on key release after the text box has already inserted the typed character. The
    ''' character is undone and, for 1 to 4, put back as 0 to 3 through the button handler. For
    ''' example, "01" with the caret at 2: typing 3 gives "013" with the caret at 3; the undo gives
    ''' "01" and caret 2, and the handler inserts 2, giving "012".
    ''' </summary>
    Private Sub KeyBoard_1_4(ByVal sender As Object, ByVal kea As System.Windows.Forms.KeyEventArgs) Handles txtEnterPassword.KeyUp, txtNewPassword.KeyUp, txtConfirmPassword.KeyUp   'can be called from all password text boxes
        Dim tb As TextBox, sp As Integer

        tb = CType(sender, TextBox)
        sp = tb.SelectionStart
        Select Case kea.KeyCode
            ' Deletions are kept: clearing the undo buffer stops a later key release from undoing
            ' them.
            Case Keys.Delete, Keys.Back '20100806
                If tb.CanUndo Then
                    tb.ClearUndo()
                End If
                Exit Select
            Case Keys.D1, Keys.D2, Keys.D3, Keys.D4
                tb.SelectionStart = DeleteEnteredChar(tb)
                PanelButtons_Click(kea.KeyCode - Keys.D1)
            Case Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4
                tb.SelectionStart = DeleteEnteredChar(tb)
                PanelButtons_Click(kea.KeyCode - Keys.NumPad1)
            ' Any other key's character is undone, so only the mapped digits stay in the box.
            Case Else
                tb.SelectionStart = DeleteEnteredChar(tb)
        End Select
    End Sub


    ''' <summary>
    ''' Moving back into the new-password box during confirmation (step 2 or 3) restarts the whole
    ''' change sequence from step 0.
    ''' </summary>
    Private Sub TextBoxEntered(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnterPassword.Enter, txtNewPassword.Enter, txtConfirmPassword.Enter

        Dim tb As TextBox


        Try

            tb = CType(sender, TextBox)

            Select Case tb.Name

                Case "txtNewPassword"
                    If (m_State > 1) Then
                        SetChangePasswordState(0)
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Logout writes level 0 with password 0; the write event then shows the logout message because
    ''' the sent level is "0". Offline the button does nothing.
    ''' </summary>
    Private Sub KrButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KrButtonOK.Click
        If bIsOffline = False Then
            SendCommand_171_Write(0, 0)
        End If

    End Sub

    ''' <summary>
    ''' In login mode focus goes back to the password box, so the next panel digits land there.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        If m_MethodMode = 0 Then

            txtEnterPassword.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Read completions are not used in this dialog and are ignored.
    ''' </summary>
    Protected Overrides Sub ICommunication_ReadAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs)

    End Sub
End Class
