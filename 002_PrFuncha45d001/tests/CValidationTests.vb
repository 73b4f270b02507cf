''' <summary>
''' Checks the CValidation rules by calling each one directly, with argument arrays built here and
''' an environment from Answering whose shown messages end up in m_Messages. The write and reset
''' tests pass positional strings through Args, in the order set out in their own comments. Each
''' test then compares the whole message list, so adding or reordering a call changes the expected
''' sequence. The visibility tests build flagged items with Flags and run them through Shown, which
''' fails on any change other than the visible bit and returns only that bit. The greying test calls
''' SetResetGlobalReadWrite twice on one array, so flags saved by the first call are there for the
''' second.
''' </summary>
Public Class CValidationTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so this list starts empty in every
    ''' test and holds only that test's messages.
    ''' </summary>
    Private ReadOnly m_Messages As New List(Of String)

    Private Shared Function Flags(ByVal a_Value As String, ByVal a_Flags As TTreeItemFlags) As IFunctionArgument
        ' Builds one item whose value and tree-item flags the greying and visibility rules read
        ' and overwrite in place.
        Return New CFunctionArgument With {.Value = a_Value, .TreeItemFlags = a_Flags}
    End Function

    <Fact>
    Public Sub AWriteNeedsAnItemLevelAtLeastTheUserLevelCappedAtTwo()
        ' 0 item level (low three bits), 1 user level (0: the environment's), 2 write protection mode, 3/4 messages, 5 caption.
        Dim env As CAppEnvironment = Answering(m_Messages)
        ' User level 3 lies above the cap of two named by the test, so an item taking the
        ' environment's level needs at least 2.
        env.UserLevel = 3
        ' Item 2 with user level argument 0 falls back to the environment's 3, capped to 2; 2
        ' meets 2, so the write is allowed and no message is shown.
        Assert.True(CValidation.IsDirWriteAllowed(Args("2", "0", "1", "high", "low", "cap"), env))
        ' Only the low three bits count, so 9 And 7 = 1, which is below the required 2: refused,
        ' with the first message.
        Assert.False(CValidation.IsDirWriteAllowed(Args("9", "0", "1", "high", "low", "cap"), env))
        ' User level argument 1 replaces the environment's 3, so the required level drops to 1 and
        ' the masked 1 meets it.
        Assert.True(CValidation.IsDirWriteAllowed(Args("9", "1", "1", "high", "low", "cap"), env))
        ' Item level 0 is below the given user level 1 while the write protection mode is 1:
        ' refused, with the second message.
        Assert.False(CValidation.IsDirWriteAllowed(Args("0", "1", "1", "high", "low", "cap"), env))
        ' While the write protection is unknown, level 0 counts as level 1.
        Assert.True(CValidation.IsDirWriteAllowed(Args("0", "1", "0", "high", "low", "cap"), env))
        ' Only the two refusals left a message, in call order; the allowed calls added nothing.
        Assert.Equal({"high", "low"}, m_Messages)
    End Sub

    <Fact>
    Public Sub AResetIsAskedForOnlyWhenTheLevelAllowsIt()
        ' The three queued answers match the three expected messages: one for the refusal, then
        ' the confirmation answered Yes and then No.
        Dim env As CAppEnvironment = Answering(m_Messages, DialogResult.OK, DialogResult.Yes, DialogResult.No)
        env.UserLevel = 2
        ' Item level 1 is below user level 2, so the reset is refused with the first message and
        ' the confirmation is never asked.
        Assert.False(CValidation.IsResetAllowed(Args("1", "0", "1", "high", "low", "cap", "Reset", "Sure?"), env))
        ' Item level 2 meets user level 2, so the question in the last argument is shown and the
        ' queued Yes allows the reset.
        Assert.True(CValidation.IsResetAllowed(Args("2", "0", "1", "high", "low", "cap", "Reset", "Sure?"), env))
        ' Same arguments as the call before; only the queued answer changed, and No refuses the
        ' reset.
        Assert.False(CValidation.IsResetAllowed(Args("2", "0", "1", "high", "low", "cap", "Reset", "Sure?"), env))
        Assert.Equal({"high", "Sure?", "Sure?"}, m_Messages)
    End Sub

    <Fact>
    Public Sub AnUnknownWriteProtectionGreysTheItemUntilItIsKnown()
        ' The item starts visible and editable; the second argument receives the saved flags, and
        ' the third is the write protection state, 0 meaning still unknown.
        Dim args() As IFunctionArgument = {Flags("", TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ITF_EDITABLE), Flags("0", 0), Flags("0", 0)}
        ' With the protection unknown, the rule clears the editable bit of the item and keeps its
        ' former flags in the second argument.
        CValidation.SetResetGlobalReadWrite(args, Nothing)
        Assert.Equal(TTreeItemFlags.ITF_VISIBLE, args(0).TreeItemFlags)
        ' The saved flags are kept as the integer value of the second argument, so the second call
        ' can restore them.
        Assert.Equal(CInt(TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ITF_EDITABLE), args(1).IntValue)
        ' The protection is now known, so the next call puts the saved flags back on the item.
        args(2).Value = "1"
        CValidation.SetResetGlobalReadWrite(args, Nothing)
        Assert.Equal(TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ITF_EDITABLE, args(0).TreeItemFlags)
    End Sub

    <Fact>
    Public Sub TheWriteProtectionReadRaisesTheModeAndRefusesOnlyAConnectToADeviceProtectedElsewhere()
        Dim env As CAppEnvironment = Answering(m_Messages)
        ' 0 mode, 1 the device's write protection, 2 set by this DTM.
        Dim unprotected() As IFunctionArgument = Args("0", "0", "0")
        ' Mode 0 with an unprotected device is raised to 1, and the read succeeds.
        Assert.True(CValidation.Cmd131_WriteProtection_PostRead(unprotected, env))
        Assert.Equal("1", unprotected(0).Value)
        ' A mode already at 2 is left unchanged.
        Dim known() As IFunctionArgument = Args("2", "0", "0")
        CValidation.Cmd131_WriteProtection_PostRead(known, env)
        Assert.Equal("2", known(0).Value)

        ' Outside a connect, a device protected elsewhere is still accepted.
        Assert.True(CValidation.Cmd131_WriteProtection_PostRead(Args("0", "1", "0"), env))
        env.CurrentAction = TCurrentAction.ca_Connect
        ' During a connect, protection set by this DTM is accepted.
        Assert.True(CValidation.Cmd131_WriteProtection_PostRead(Args("0", "1", "1"), env))
        ' Only protection set elsewhere, read during a connect, refuses the read; this is the
        ' single message counted below.
        Assert.False(CValidation.Cmd131_WriteProtection_PostRead(Args("0", "1", "0"), env))
        Assert.Equal(1, m_Messages.Count)
    End Sub

    <Fact>
    Public Sub TheConnectChecksAskNothingOutsideAConnect()
        Dim env As CAppEnvironment = Answering(m_Messages)
        ' The current action is left as Answering set it, not ca_Connect, so both checks pass even
        ' on an empty value and show nothing.
        Assert.True(CValidation.IsDeviceUnderLocalControl_2(Args("1"), env))
        Assert.True(CValidation.IsDeviceParamAlreadyRead(Args(""), env))
        Assert.Empty(m_Messages)
    End Sub

    <Fact>
    Public Sub TheCompleteUploadMessageFollowsOnlyAnAnswerWithoutCommandSpecificErrors()
        Dim env As CAppEnvironment = Answering(m_Messages)
        ' The error message is the translated no-command-specific-error text, which is the one
        ' answer that triggers the complete-upload message.
        Dim answered As New CFunctionArgument With {.ErrorMessage = CExtraction.GetTranslatedString(env, "PrFunc_ha45d001", "RESP_NoCmdSpecErr")}
        Assert.True(CValidation.MessagePerformCompleteUpload({answered}, env))
        ' Any other error text still returns True but shows nothing, so the list ends with exactly
        ' the one message from the first call.
        answered.ErrorMessage = "Command not implemented"
        Assert.True(CValidation.MessagePerformCompleteUpload({answered}, env))
        Assert.Equal({CExtraction.GetTranslatedString(env, "PrFunc_ha45d001", "msg_PerformCompleteUploadAfterReset")}, m_Messages)
    End Sub

    ''' <summary>Applies the rule with mode a_Mode to two editable items; whether they are shown, both alike, their other flags kept.</summary>
    Private Shared Function Shown(ByVal a_Rule As Func(Of IFunctionArgument(), IAppEnvironment, Boolean), ByVal a_Mode As String, ByVal a_Items As Integer) As Boolean
        ' The mode goes first, with no flags; both items start editable and hidden, so any visible
        ' bit afterwards was set by the rule.
        Dim l_Args() As IFunctionArgument = {Flags(a_Mode, 0), Flags("", TTreeItemFlags.ITF_EDITABLE), Flags("", TTreeItemFlags.ITF_EDITABLE)}
        a_Rule(l_Args, Nothing)
        ' Masking off the visible bit must leave exactly the editable flag, which proves that the
        ' rule changed no other flag.
        Assert.Equal(TTreeItemFlags.ITF_EDITABLE, l_Args(1).TreeItemFlags And Not TTreeItemFlags.ITF_VISIBLE)
        ' Rules that govern two items must leave both items with the same flags.
        If a_Items = 2 Then Assert.Equal(l_Args(1).TreeItemFlags, l_Args(2).TreeItemFlags)
        Return (l_Args(1).TreeItemFlags And TTreeItemFlags.ITF_VISIBLE) <> 0
    End Function

    <Fact>
    Public Sub EachVisibilityRuleSetsOnlyTheVisibleFlagOfItsItems()
        ' Hidden at 0, shown otherwise.
        Assert.False(Shown(AddressOf CValidation.IsApplicationModeAccessible, "0", 1))
        Assert.True(Shown(AddressOf CValidation.IsApplicationModeAccessible, "1", 1))
        Assert.False(Shown(AddressOf CValidation.IsInterfaceDataAccessible, "0", 2))
        Assert.True(Shown(AddressOf CValidation.IsInterfaceDataAccessible, "1", 2))
        Assert.False(Shown(AddressOf CValidation.IsPipeParametersAccessible, "0", 2))
        Assert.True(Shown(AddressOf CValidation.IsPipeParametersAccessible, "1", 2))
        Assert.False(Shown(AddressOf CValidation.IsProductDielectricAccessible, "0", 1))
        Assert.True(Shown(AddressOf CValidation.IsProductDielectricAccessible, "1", 1))
        ' Shown only above 1.
        Assert.False(Shown(AddressOf CValidation.IsConversionDataAccessible, "1", 1))
        Assert.True(Shown(AddressOf CValidation.IsConversionDataAccessible, "2", 1))
        ' Hidden only at 1.
        Assert.False(Shown(AddressOf CValidation.IsDielectricCalculAccessible, "1", 1))
        Assert.True(Shown(AddressOf CValidation.IsDielectricCalculAccessible, "0", 1))
    End Sub

End Class
