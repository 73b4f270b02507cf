Imports Transmitter

''' <summary>
''' Log in and log out, password change and service unlock from the DTM's menu. The device's own codes are
''' those of the simulated transmitter: supervisor keys 1 1 1 1 1 1, service 2 2 2 2 2 2; offline the
''' log-in compares the codes the panel itself holds.
''' </summary>
Public Class AccessTests

    ''' <summary>
    ''' After an accepted service log-in the "Service" group's TreeItemFlags equal exactly this
    ''' combination. After log-out the tests expect ITF_VISIBLE alone, so comparing against it tells
    ''' the unlocked state from the locked one.
    ''' </summary>
    Private Const LOCKED_GROUP As TTreeItemFlags = TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ifReadOnly Or TTreeItemFlags.lockedparam

    <Fact>
    Public Sub LogsInAndOutThroughTheMenu()
        Using s As New DtmSession()
            ' The frame's user level is set before the panel opens, so the level combo offers
            ' index 2 (service).
            s.Frame.Dtm.Environment.UserLevel = 2
            Dim pw As CPassWord = CType(s.Open("Log in and log out"), CPassWord)
            pw.ComboBox1.SelectedIndex = 2
            ' The pad keys go into the box that holds focus. The sixth key sends the code, and the
            ' reply comes back asynchronously, hence the wait for the message.
            PadKeys(s, pw, pw.txtEnterPassword, "222222")
            s.WaitUntil(Function() s.Messages.Count = 1)

            Assert.Equal(pw.Translator.GetEntry("msg_PasswordAccepted"), s.Messages(0))
            Assert.Contains(pw.Translator.GetEntry("MethodPasswords_ActualAccessService"), pw.lblHeader.Text)
            ' An accepted log-in shows up in three places: the DTM's stored "Access level", the
            ' group flags and the device's own Cmd171.AccessLevel.
            Assert.Equal("2", s.Stored("Access level"))
            Assert.Equal(LOCKED_GROUP, s.Frame.Dtm.Store("Service").TreeItemFlags)
            Assert.Equal("2", s.DeviceValue("Cmd171.AccessLevel"))

            ' While a level is logged in, OK logs out. The stored level drops to "0", Service
            ' loses the unlocked flags, and Setup gains ifNotVisible.
            pw.KrButtonOK.PerformClick()
            s.WaitUntil(Function() s.Messages.Count = 2)
            Assert.Equal(pw.Translator.GetEntry("msg_LogOutAccepted"), s.Messages(1))
            Assert.Equal("0", s.Stored("Access level"))
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE, s.Frame.Dtm.Store("Service").TreeItemFlags)
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ifNotVisible, s.Frame.Dtm.Store("Setup").TreeItemFlags)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineOnlyThePanelsOwnServiceAndMasterCodesUnlock()
        ' DtmSession(False) has no device. Opening only reports that the device is not connected,
        ' and the panel stays usable.
        Using s As New DtmSession(False)
            s.Frame.Dtm.Environment.UserLevel = 2
            Dim pw As CPassWord = CType(s.Open("Log in and log out"), CPassWord)
            Assert.Equal(pw.Translator.GetEntry("msg_DeviceIsNotConnected"), Assert.Single(s.Messages))
            Assert.True(pw.Enabled)

            ' Offline, the device's service code 222222 is compared against the panel's own codes
            ' and unlocks nothing.
            PadKeys(s, pw, pw.txtEnterPassword, "222222")
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE, s.Frame.Dtm.Store("Service").TreeItemFlags)

            ' PadKeys appends digits, so the box is emptied before the next code.
            pw.txtEnterPassword.Text = ""
            PadKeys(s, pw, pw.txtEnterPassword, "121314")
            ' 121314 unlocks Service but not Master, and the panel disables itself after the
            ' accepted code.
            Assert.Equal(LOCKED_GROUP, s.Frame.Dtm.Store("Service").TreeItemFlags)
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE, s.Frame.Dtm.Store("Master").TreeItemFlags)
            Assert.False(pw.Enabled)

            ' A fresh panel is needed because the previous one is disabled. Index 3 with 434241
            ' unlocks Master.
            pw = CType(s.Open("Log in and log out"), CPassWord)
            pw.ComboBox1.SelectedIndex = 3
            PadKeys(s, pw, pw.txtEnterPassword, "434241")
            Assert.Equal(LOCKED_GROUP, s.Frame.Dtm.Store("Master").TreeItemFlags)
            ' Offline no accepted-password message appears; every message is the not-connected
            ' notice.
            Assert.All(s.Messages, Sub(m) Assert.Equal(pw.Translator.GetEntry("msg_DeviceIsNotConnected"), m))
        End Using
    End Sub

    <Fact>
    Public Sub ChangesThePasswordThroughTheMenu()
        Using s As New DtmSession()
            Dim pw As CPassWord = ChangePassword(s, "111111", "432143", "432143")
            ' Sending to the device is asynchronous, so the second message may arrive after
            ' ChangePassword returns.
            s.WaitUntil(Function() s.Messages.Count = 2)

            ' Matching entries give msg_PasswordsAreSame first, and the device's acceptance then
            ' gives msg_NewPasswordAccepted.
            Assert.Equal({pw.Translator.GetEntry("msg_PasswordsAreSame"), pw.Translator.GetEntry("msg_NewPasswordAccepted")}, s.Messages)
            ' Checked on the device directly: the old code 0 is now refused, and 3662 is accepted
            ' after the change to keys 432143.
            Assert.Equal(CTransmitter.RC_ACCESS_DENIED, Supervisor(s, 0))
            Assert.Equal(CTransmitter.RC_SUCCESS, Supervisor(s, 3662))
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordRestartsOnAMismatchAndDeactivatesWithNo()
        Using s As New DtmSession()
            ' A confirmation that differs restarts the dialog. There is one message, the entry box
            ' is emptied, and the confirmation box is hidden again.
            Dim pw As CPassWord = ChangePassword(s, "111111", "432143", "432144")
            Assert.Equal(pw.Translator.GetEntry("msg_PasswordsAreNotSame"), Assert.Single(s.Messages))
            Assert.Equal("", pw.txtEnterPassword.Text)
            Assert.False(pw.txtConfirmPassword.Visible)

            ' Index 1 with the current code deactivates the password. Afterwards the device
            ' answers success to a supervisor log-in with 3662.
            pw.ComboBox1.SelectedIndex = 1
            PadKeys(s, pw, pw.txtEnterPassword, "111111")
            s.WaitUntil(Function() s.Messages.Count = 2)
            Assert.Equal(pw.Translator.GetEntry("msg_PasswordDisactivated"), s.Messages(1))
            Assert.Equal(CTransmitter.RC_SUCCESS, Supervisor(s, 3662))
        End Using
    End Sub

    <Fact>
    Public Sub UnlocksTheServiceFunctionsThroughTheMenu()
        ' Service unlock needs no device. It only sets the stored "Service unlocked" to "1" and
        ' reports once.
        Using s As New DtmSession(False)
            Dim sp As CServicePassword = CType(s.Open("Service unlock"), CServicePassword)
            sp.tbx_ServicePassword.Text = "cdf"
            sp.btn_ApplyPasswd.PerformClick()

            Assert.Equal("1", s.Stored("Service unlocked"))
            Assert.Equal(sp.Translator.GetEntry("msg_ServiceAvailable"), Assert.Single(s.Messages))
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordsAreRefused()
        Using s As New DtmSession()
            ' With the level combo left as it opens, the service code is refused. The level stays
            ' "0" and the box is emptied for the next try.
            Dim pw As CPassWord = CType(s.Open("Log in and log out"), CPassWord)
            PadKeys(s, pw, pw.txtEnterPassword, "222222")
            s.WaitUntil(Function() s.Messages.Count = 1)
            Assert.Equal(pw.Translator.GetEntry("msg_IncorrectPassword"), s.Messages(0))
            Assert.Equal("0", s.Stored("Access level"))
            Assert.Equal("", pw.txtEnterPassword.Text)

            ' A wrong current code stops the change. The third message is the refusal, and the
            ' device still refuses 3662, so its code was not changed.
            pw = ChangePassword(s, "222222", "432143", "432143")
            s.WaitUntil(Function() s.Messages.Count = 3)
            Assert.Equal(pw.Translator.GetEntry("msg_IncorrectPassword"), s.Messages(2))
            Assert.Equal(CTransmitter.RC_ACCESS_DENIED, Supervisor(s, 3662))

            Dim sp As CServicePassword = CType(s.Open("Service unlock"), CServicePassword)
            ' The service password is compared exactly, so this entry is refused and "Service
            ' unlocked" stays "0".
            sp.tbx_ServicePassword.Text = "CDE"
            sp.btn_ApplyPasswd.PerformClick()
            Assert.Equal(sp.Translator.GetEntry("msg_InvServicePwd"), s.Messages(3))
            Assert.Equal("0", s.Stored("Service unlocked"))
        End Using
    End Sub

    <Fact>
    Public Sub PadAndKeyboardKeysOneToFourEnterDigitsZeroToThreeAndTheSixthSends()
        Using s As New DtmSession()
            Dim pw As CPassWord = CType(s.Open("Log in and log out"), CPassWord)
            Dim box As TextBox = pw.txtEnterPassword
            ' Pad key 3 enters digit 2. On the keyboard, 1 and NumPad 4 give 0 and 3, while A and
            ' 5 are dropped, which leaves "203".
            PadKeys(s, pw, box, "3")
            DtmSession.Key(box, Keys.D1, "1"c)
            DtmSession.Key(box, Keys.NumPad4, "4"c)
            DtmSession.Key(box, Keys.A, "a"c)
            DtmSession.Key(box, Keys.D5, "5"c)
            Assert.Equal("203", box.Text)

            ' Pad keys insert at the caret: with it after the first digit, key 2 turns "203" into
            ' "2103".
            box.SelectionStart = 1
            PadKeys(s, pw, box, "2")
            Assert.Equal("2103", box.Text)
            ' The sixth digit sends the code. No message exists yet right after the key, and the
            ' box is emptied once the answer arrives.
            PadKeys(s, pw, box, "44")
            Assert.Empty(s.Messages)
            s.WaitUntil(Function() s.Messages.Count = 1)
            Assert.Equal("", box.Text)
        End Using
    End Sub

    ''' <summary>Clicks into the box and presses the pad's keys (1 to 4).</summary>
    Friend Shared Sub PadKeys(ByVal s As DtmSession, ByVal a_Panel As CPassWord, ByVal a_Box As TextBox, ByVal a_Keys As String)
        ' The pad keys take no focus and write into the focused box, so the box must hold focus
        ' before the first click.
        a_Box.Focus()
        s.WaitUntil(Function() a_Box.Focused)
        For Each l_Key As Char In a_Keys
            ' The characters '1' to '4' pick the pad's controls 0 to 3; any other character has no
            ' key.
            DtmSession.Click(a_Panel.PanelButtons.Controls(CInt(CStr(l_Key)) - 1))
        Next
    End Sub

    ''' <summary>Opens the password change and enters the current, the new and the confirmed password with the pad's keys.</summary>
    Friend Shared Function ChangePassword(ByVal s As DtmSession, ByVal a_Current As String, ByVal a_New As String, ByVal a_Confirmed As String) As CPassWord
        Dim l_Panel As CPassWord = CType(s.Open("Change password"), CPassWord)
        ' Index 0 is the level the change dialog uses. The three boxes are then filled in the
        ' order the dialog asks for them.
        l_Panel.ComboBox1.SelectedIndex = 0
        PadKeys(s, l_Panel, l_Panel.txtEnterPassword, a_Current)
        PadKeys(s, l_Panel, l_Panel.txtNewPassword, a_New)
        PadKeys(s, l_Panel, l_Panel.txtConfirmPassword, a_Confirmed)
        Return l_Panel
    End Function

    ''' <summary>The device's answer to a supervisor log-in with this code.</summary>
    Private Shared Function Supervisor(ByVal s As DtmSession, ByVal a_Code As Integer) As Byte
        ' This writes access level 1 and the code straight to the simulated device, bypassing the
        ' DTM. The first byte of the reply is the response code compared with CTransmitter's RC_
        ' constants.
        Return s.Device.Write({"Cmd171.AccessLevel", "Cmd171.Password"}, {"1", CStr(a_Code)})(0)
    End Function

End Class
