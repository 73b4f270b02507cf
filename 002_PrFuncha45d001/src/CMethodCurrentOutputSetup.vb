' A step-by-step setup page for a current output that leads the user through the initial page,
' output function, range values, output range, error behaviour and a summary, with m_ActualState
' as the index of the current step. Each button press comes in through StateChanged, which checks
' or restores values, moves the step and calls UpdateGUI to hide every parameter control and show
' only those of the current step. Edits arrive through ValueChangedByUser, are copied into
' FunctionArguments and reported through UpdateDB, which raises the update event. On the summary
' step the chosen values are joined into argument 29 and may be written to the device, whose
' completion events end or reopen the setup. Argument 0 brings the setup mode in and carries the
' update kind back out.
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls

Partial Friend Class CMethodCurrentOutputSetup

    ''' <summary>
    ''' Holds the parameter controls of one step; Prm stays Nothing for the initial and summary
    ''' steps, which show only the info page.
    ''' </summary>
    Private Structure T_StateInfo
        Dim Prm() As CParameter

    End Structure

    ''' <summary>
    ''' Step numbers are also indexes into m_ActualStateInfo, and the loops in UpdateGUI and
    ''' StateChanged depend on STATE_SUMMARY_INFO being the last one.
    ''' </summary>
    Const STATE_INITIAL As Integer = 0
    Const STATE_OUTPUT_FUNCTION As Integer = 1
    Const STATE_RANGE As Integer = 2
    Const STATE_OUTPUT_RANGE As Integer = 3
    Const STATE_OUTPUT_ERROR As Integer = 4
    Const STATE_SUMMARY_INFO As Integer = 5

    ''' <summary>
    ''' Taken from argument 0 in the constructor; a nonzero value enables Cancel on the initial page
    ''' and makes UpdateDB write the update kind back into argument 0.
    ''' </summary>
    Private m_SetupMode As Integer '0 -> This Method wasn't called from Commission
    ''' <summary>
    ''' The upper bound STATE_SUMMARY_INFO gives six elements, indexes 0 to 5, one per step.
    ''' </summary>
    Private m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_SUMMARY_INFO) As T_StateInfo
    Private m_ActualState As Integer
    ''' <summary>
    ''' The parameter whose edit caused the last update; UpdateGUI refreshes it with False instead
    ''' of a_UseValueDB and gives it focus again, and every button press clears it.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Set when Next is pressed on the summary step, it disables all buttons on the initial page; a
    ''' failed device write clears it again.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean
    ''' <summary>
    ''' Set by AddToSummaryInfo when any summarized parameter is marked modified; it decides whether
    ''' Next on the summary step offers to store the values.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean

    ''' <summary>
    ''' Top positions of the two rows of controls; most steps use only the first row, while the
    ''' range step places one control in each.
    ''' </summary>
    Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    Const TOP_FOR_SECOND_PARAMETER As Integer = 83

    '*******************************************************************************
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        ' SetLanguage runs before the parameters exist, so its UpdateGUI call fails inside its own
        ' Try; the UpdateGUI call at the end of this constructor draws the page once the controls
        ' have been built.
        MyBase.New(a_args, a_env)
        'This Call is required by the Windows Form Designer.
        InitializeComponent()
        '
        SepPanel.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
        ctlInfoPage.TextOnly = True
        '
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)
        '
        Call InitStatesInfo(a_args, a_env)
        '
        m_SetupMode = a_args(0).IntValue
        a_args(0).IntValue = CMethodCurrentOutputSetup.STATE_INITIAL
        m_DoNotExecuteSetupAnyMore = False
        '
        Call UpdateGUI(True)
        '
    End Sub

    '*******************************************************************************
    Public Sub New()

        ' Builds only the designer layout; no step parameters are created, so UpdateGUI and
        ' StateChanged find no controls after this constructor.
        MyBase.New()

        'This Call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '*******************************************************************************
    Public Overrides Function Close() As Boolean
        ' Closing is allowed only on the initial page; on any other step a warning is shown and
        ' False is returned.
        If m_ActualState = CMethodCurrentOutputSetup.STATE_INITIAL Then
            Try
                Dim l_StateInfo As T_StateInfo
                Dim l_Prm As CParameter
                For Each l_StateInfo In m_ActualStateInfo
                    If l_StateInfo.Prm IsNot Nothing Then
                        For Each l_Prm In l_StateInfo.Prm
                            ' Detaches the handler that AddParameterToStateInfo attached, for
                            ' every parameter of every step; any error here is ignored so the
                            ' close still goes ahead.
                            RemoveHandler l_Prm.ValueChanged, AddressOf Me.ValueChangedByUser
                        Next
                    End If
                Next
            Catch l_Excp As Exception
            End Try
            Me.Dispose(True)
            Return MyBase.Close()
        Else
            With Translator
                AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_CurrentOutputSetup"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
            Return False
        End If
    End Function

    '*******************************************************************************
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        ' Passes the language to the base and then to every parameter of every step, and redraws
        ' the current step so the new texts appear.
        Try
            Call MyBase.SetLanguage(a_lng)
            If m_ActualStateInfo IsNot Nothing Then
                Dim l_StateInfo As T_StateInfo
                Dim l_Prm As CParameter
                For Each l_StateInfo In m_ActualStateInfo
                    If l_StateInfo.Prm IsNot Nothing Then
                        For Each l_Prm In l_StateInfo.Prm
                            l_Prm.SetLanguage(FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If
            Call UpdateGUI(True)
        Catch l_Excp As Exception
        End Try
    End Sub

    '*******************************************************************************
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType, ByVal a_argIdx As Integer, ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal a_DisplayFormat As String)
        ' Appends one parameter control to a step, grows the array by one, places it below the
        ' previous control and wires its ValueChanged event. If a control were 30 high, the third
        ' one (index 2) would get Top 53 + 30 * 2 = 113. Its width reaches the left edge of
        ' SepPanel.
        Try
            Dim l_ArrayIndex As Integer
            '
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                l_ArrayIndex = 0
            Else
                l_ArrayIndex = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If
            ' The new upper bound equals the old length, so the array grows by exactly one slot
            ' and keeps its earlier entries.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(l_ArrayIndex)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(l_ArrayIndex) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Translator, a_DisplayFormat)
                Me.Controls.Add(.Prm(l_ArrayIndex))
                .Prm(l_ArrayIndex).Left = 0
                .Prm(l_ArrayIndex).Top = TOP_FOR_FIRST_PARAMETER + (.Prm(l_ArrayIndex).Height * l_ArrayIndex)
                .Prm(l_ArrayIndex).Width = SepPanel.Left
                AddHandler .Prm(l_ArrayIndex).ValueChanged, AddressOf Me.ValueChangedByUser
            End With
        Catch l_Excp As Exception
        End Try
    End Sub

    '*******************************************************************************
    Private Sub InitStatesInfo(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        ' Arguments 3, 5 and 7 are the combo boxes of the output function, output range and error
        ' steps; each of those steps gets a single control at index 0.
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION, LibTypesPublic.eParameterType.ComboBox, 3, a_args, a_env, "")
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_RANGE, LibTypesPublic.eParameterType.ComboBox, 5, a_args, a_env, "")
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_ERROR, LibTypesPublic.eParameterType.ComboBox, 7, a_args, a_env, "")
        '
        Dim m_CurrentEngUnitText As String = _
            a_args(30).Value
        ' The range step receives ten value controls in a fixed order. The first five (arguments
        ' 9, 13, 21, 25, 17) become indexes 0 to 4, and the next five (11, 15, 23, 27, 19) become
        ' indexes 5 to 9, so index k and k + 5 form a pair. The text of argument 30 or 31 is
        ' passed as each control's display format.
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 9, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 13, a_args, a_env, m_CurrentEngUnitText)
        '
        m_CurrentEngUnitText = _
            a_args(31).Value
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 21, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 25, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 17, a_args, a_env, m_CurrentEngUnitText)
        '
        Dim l_Prm As CParameter
        ' Only the first five range controls exist here, so all of them are moved to the first
        ' row, overlapping one another, because only one of them is shown at a time.
        For Each l_Prm In m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_RANGE).Prm
            l_Prm.Top = TOP_FOR_FIRST_PARAMETER
        Next
        '
        m_CurrentEngUnitText = _
            a_args(30).Value

        ' The second group repeats the text order of the first (argument 30 for the first two,
        ' argument 31 for the other three), so each index k + 5 shares its text source with index
        ' k.
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 11, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 15, a_args, a_env, m_CurrentEngUnitText)
        '
        m_CurrentEngUnitText = _
            a_args(31).Value
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 23, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 27, a_args, a_env, m_CurrentEngUnitText)
        '
        AddParameterToStateInfo(CMethodCurrentOutputSetup.STATE_RANGE, LibTypesPublic.eParameterType.Value, 19, a_args, a_env, m_CurrentEngUnitText)
        '
        For Each l_Prm In m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_RANGE).Prm
            ' The first five were set to 53 above, and the later five got 53 plus a multiple of
            ' their height, so this moves only the second group onto the second row.
            If l_Prm.Top <> TOP_FOR_FIRST_PARAMETER Then l_Prm.Top = TOP_FOR_SECOND_PARAMETER
        Next

    End Sub

    '*******************************************************************************
    Private Sub LoadImage(ByVal a_FileName As String)
        ' Images are loaded from Resources\PrivateImages below the application path, with
        ' backslashes changed to forward slashes.
        Try
            Dim l_ImagesPath As String = Me.AppEnvironment.AppPath & "\Resources\PrivateImages\"

            Dim OldImage As System.Drawing.Image = Me.PictureBox1.Image
            ' The new image is assigned before the old one is disposed, so the picture box never
            ' holds a disposed image; if loading fails, the old image stays in place but hidden.
            Me.PictureBox1.Image = System.Drawing.Image.FromFile((l_ImagesPath & a_FileName).Replace("\", "/"))
            If (OldImage IsNot Nothing) Then OldImage.Dispose()
            PictureBox1.Visible = True
        Catch l_Excp As Exception
            PictureBox1.Visible = False
        End Try
    End Sub

    '*******************************************************************************
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IKS.DTM.PrivateFunctions.IFunctionArgument)
        ' Adds one row to the info-page list and appends "name:value:unit;" to the summary
        ' argument. A combo box shows and stores its item text with an empty unit column and a
        ' single space as unit, so a list item "On" for "Mode" gives "Mode:On: ;". A value control
        ' shows the formatted value but stores the raw value, so "20" with unit "mA" gives
        ' "Span:20:mA;".
        If a_Prm.PrmModified Then m_ParameterFromSummaryChanged = True
        If a_Prm.ParameterType = LibTypesPublic.eParameterType.ComboBox Then
            Dim l_ItemName As String = _
                CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            ctlInfoPage.AddParameter(a_Prm.PrmName, l_ItemName, "")
            a_SetupSummary.Value &= a_Prm.PrmName & ":" & l_ItemName & ": ;"
        Else
            Dim l_FormattedValue As String = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, l_FormattedValue, a_Prm.UnitName)
            a_SetupSummary.Value &= a_Prm.PrmName & ":" & a_Prm.Value & ":" & a_Prm.UnitName & ";"
        End If

    End Sub

    '*******************************************************************************
    Private Sub InitSummaryInfo()

        ' The many blank lines between the heading and the finish hint leave room on the info page
        ' for the list that InitListView sets up below.
        Try
            With Translator
                ctlInfoPage.SetText(vbCrLf & vbCrLf & _
                                    "    " & .GetEntry("MethodCurrentOutputSetup_SummaryInfo") & _
                                    vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                    vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                    vbCrLf & vbCrLf & vbCrLf & _
                                    "    " & .GetEntry("MethodsSetup_PressFinish"))
                Dim l_Labels() As String = New String() {.GetEntry("txt_Parameter"), _
                                                         .GetEntry("txt_Value"), _
                                                         .GetEntry("txt_Unit")}
                ctlInfoPage.InitListView(l_Labels)
            End With

            ' The summary is rebuilt on every visit, so the modified flag and argument 29 are
            ' reset before the parameters are added again.
            m_ParameterFromSummaryChanged = False
            Dim l_SetupSummary As IKS.DTM.PrivateFunctions.IFunctionArgument
            l_SetupSummary = FunctionArguments(29)
            l_SetupSummary.Value = ""
            ' The order of these calls sets the order in the summary string: function first, then
            ' the two range values, then the output range, then the error behaviour.
            AddToSummaryInfo(m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION).Prm(0), l_SetupSummary)
            'l_RangeIndex will index the parameters of the step STATE_RANGE
            Dim l_RangeIndex As Integer
            Dim l_Arg3 As IKS.DTM.PrivateFunctions.IFunctionArgument
            l_Arg3 = FunctionArguments(3)
            ' Maps the output function to the range pair that UpdateGUI shows; a value matching
            ' none of the four cases leaves the index at 0.
            Select Case l_Arg3.IntValue
                Case CLibTypes.eCurrentOutputFunctionValue.Disabled
                    l_RangeIndex = 0

                Case CLibTypes.eCurrentOutputFunctionValue.LevelLinear
                    l_RangeIndex = 1

                Case CLibTypes.eCurrentOutputFunctionValue.HartEmul
                    l_RangeIndex = 2

                Case CLibTypes.eCurrentOutputFunctionValue.FlowLinear
                    l_RangeIndex = 3
            End Select
            AddToSummaryInfo(m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_RANGE).Prm(l_RangeIndex), l_SetupSummary)
            ' 5 + l_RangeIndex is the second-row partner of the same pair, as built in
            ' InitStatesInfo.
            AddToSummaryInfo(m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_RANGE).Prm(5 + l_RangeIndex), l_SetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_RANGE).Prm(0), l_SetupSummary)
            AddToSummaryInfo(m_ActualStateInfo(CMethodCurrentOutputSetup.STATE_OUTPUT_ERROR).Prm(0), l_SetupSummary)

        Catch l_Excp As Exception

        End Try

    End Sub

    '*******************************************************************************
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        'First hide all
        Try
            ' Hides every parameter control, refreshes the current step's controls from the
            ' arguments, then shows only what the current step needs. a_UseValueDB is passed on to
            ' UpdateParameter, except for the control that raised the last edit.
            Dim i As Integer
            Dim j As Integer
            ' Length - 2 is 4, the error step, so the summary step is left out; if any step in
            ' that span had a Nothing Prm, Prm.Length would throw and the Try would stop the
            ' hiding at that point.
            For i = CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2 'summary information has no prameters (it's text info only)
                For j = 0 To m_ActualStateInfo(i).Prm.Length - 1
                    m_ActualStateInfo(i).Prm(j).Visible = False
                Next

            Next
        Catch l_Excp As Exception

        End Try
        '
        PictureBox1.Visible = False
        ctlInfoPage.Visible = False
        SepPanel.Visible = False
        '
        Dim l_StateInfo As T_StateInfo

        ' T_StateInfo is a structure, so this is a copy, but its Prm array still refers to the
        ' same controls that are on the page.
        l_StateInfo = m_ActualStateInfo(m_ActualState)

        If l_StateInfo.Prm IsNot Nothing Then
            Dim i As Integer
            For i = 0 To l_StateInfo.Prm.Length - 1
                If m_SrcRaiseUpdate IsNot Nothing Then
                    If m_SrcRaiseUpdate.ArgIndex = l_StateInfo.Prm(i).ArgIndex Then
                        l_StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, False)
                    Else
                        l_StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                    End If
                Else
                    l_StateInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                End If
            Next
        End If


        'then show only those that are needed
        Select Case m_ActualState
            Case CMethodCurrentOutputSetup.STATE_INITIAL
                ctlInfoPage.SetText(vbCrLf & Translator.GetEntry("MethodCurrentOutputSetup_StartText"))
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = True
                ' Next is always enabled on the initial page; Cancel is added only in setup mode,
                ' and all three buttons are turned off once the summary has been confirmed.
                CJaldetoProgressBar1.NextButtonEnabled = True
                If m_SetupMode <> 0 Then
                    CJaldetoProgressBar1.CancelButtonEnabled = True
                End If
                If m_DoNotExecuteSetupAnyMore Then
                    CJaldetoProgressBar1.CancelButtonEnabled = False
                    CJaldetoProgressBar1.BackButtonEnabled = False
                    CJaldetoProgressBar1.NextButtonEnabled = False
                End If

            Case CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION
                l_StateInfo.Prm(0).Visible = True

            Case CMethodCurrentOutputSetup.STATE_RANGE

                ' The range step shows the pair chosen by argument 3, one control on each row,
                ' with the separator and the image named by the first control of the pair.
                SepPanel.Visible = True
                Dim l_RangeIndex As Integer = 0
                Select Case FunctionArguments(3).IntValue
                    Case CLibTypes.eCurrentOutputFunctionValue.Disabled
                        l_RangeIndex = 0

                    Case CLibTypes.eCurrentOutputFunctionValue.LevelLinear
                        l_RangeIndex = 1

                    Case CLibTypes.eCurrentOutputFunctionValue.HartEmul
                        l_RangeIndex = 2

                    Case CLibTypes.eCurrentOutputFunctionValue.FlowLinear
                        l_RangeIndex = 3
                End Select
                'Only the parameters related to the choosen output function are visible.
                l_StateInfo.Prm(l_RangeIndex).Visible = True
                l_StateInfo.Prm(l_RangeIndex + 5).Visible = True
                LoadImage(l_StateInfo.Prm(l_RangeIndex).ImageFile)

            Case CMethodCurrentOutputSetup.STATE_OUTPUT_RANGE, CMethodCurrentOutputSetup.STATE_OUTPUT_ERROR
                l_StateInfo.Prm(0).Visible = True

            Case CMethodCurrentOutputSetup.STATE_SUMMARY_INFO
                ' The summary is rebuilt each time this step is shown, so argument 29 reflects the
                ' values as they are at that moment.
                Call InitSummaryInfo()
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = False
        End Select
        '
        If m_SrcRaiseUpdate IsNot Nothing Then
            ' Focus goes back to the control the user just edited, since the redraw above may have
            ' changed which controls are visible.
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

    '*******************************************************************************
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        '
        If m_SetupMode <> 0 Then
            '
            'Always valid
            FunctionArguments(0).IntValue = a_UpdateInfo '= eMethodUpdateInfo.stdUpdte etc.
            '
            If a_UpdateInfo <> CLibTypes.eMethodUpdateInfo.StandardUpdate Then
                ' In setup mode, argument 0 carries the update kind; any kind other than
                ' StandardUpdate also moves back to the initial step before the event is raised.
                ' Outside setup mode only the event is raised.
                m_ActualState = 0
                RaiseUpdateDataEvent()
            Else
                RaiseUpdateDataEvent()
            End If
        Else
            RaiseUpdateDataEvent()
        End If
    End Sub

    '*******************************************************************************
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        ' A device write that has finished re-enables the page, which was disabled when the write
        ' started, and reports the setup as finished.
        Me.Enabled = True
        Call UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    '*******************************************************************************
    Private Sub WriteOperationFinishedWithError(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        ' After a failed write the page is re-enabled and the flag cleared, so the initial page
        ' offers its buttons again.
        Me.Enabled = True
        m_DoNotExecuteSetupAnyMore = False
        Call UpdateGUI(True)
    End Sub

    '*******************************************************************************
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)

        'remember sender to set focus at next state
        Try
            ' Keeps the sender so UpdateGUI can refresh it with False instead of a_UseValueDB and
            ' restore its focus.
            m_SrcRaiseUpdate = Sender

            'just copy new value to arg
            With FunctionArguments(Sender.ArgIndex)
                ' The raw value goes straight into the argument at the control's ArgIndex; no step
                ' change or validation happens here.
                .Value = Val
            End With

            'after a hole list changing checking
            If Sender.ArgIndex = 5 And _
               FunctionArguments(5).IntValue = 1 And _
               FunctionArguments(7).IntValue = 2 Then FunctionArguments(7).IntValue = 0

            'just update DB
            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)

        Catch l_Excp As Exception

        End Try

    End Sub

    '*******************************************************************************
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        ' Only the base behaviour runs; the page is not redrawn when data comes in from outside.
        Call MyBase.UpdateDataFromExternalControl(a_args, a_env)
        '
    End Sub

    '*******************************************************************************
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        ' After the base has handled the data, the current step is redrawn using the stored
        ' values.
        Call MyBase.UpdateDataToExternalControl(a_args, a_env)
        UpdateGUI(True)
    End Sub

    '*******************************************************************************
    Protected Overrides Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)
        ' Handles the progress-bar buttons, which are told apart by their Tag: "Cancel", "Next" or
        ' "Back".
        Dim Parm As String
        Dim l_StateInfo As T_StateInfo
        Try
            If Sender Is Nothing Then
                Exit Sub
            End If
            'reset object for remember focused object
            m_SrcRaiseUpdate = Nothing
            '
            '
            Parm = CType(Sender.Tag, String)
            Select Case Parm
                Case "Cancel"
                    'for all states enter loop
                    Dim i As Integer
                    Dim j As Integer
                    'for all states except initial state and summary info
                    For i = CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2

                        'for all parameters of this state
                        For j = 0 To m_ActualStateInfo(i).Prm.Length - 1
                            'restore it's initial value
                            With FunctionArguments(m_ActualStateInfo(i).Prm(j).ArgIndex)
                                ' Cancel writes each parameter's InitialValue back into its
                                ' argument, for steps 1 to 4 only, undoing every edit made in this
                                ' run.
                                .Value = m_ActualStateInfo(i).Prm(j).InitialValue
                            End With
                        Next
                    Next
                    m_ActualState = CMethodCurrentOutputSetup.STATE_INITIAL
                    ' Reports TerminateCancel and redraws without stored values; Exit Sub skips
                    ' the requested a_NewState, so the page stays on the initial step.
                    Call UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                    '
                    UpdateGUI(False)
                    Exit Sub

                Case "Next"
                    l_StateInfo = m_ActualStateInfo(m_ActualState)
                    If l_StateInfo.Prm IsNot Nothing Then
                        Dim l_Prm As CParameter
                        ' Next is refused while any control of the current step reports an invalid
                        ' value.
                        For Each l_Prm In l_StateInfo.Prm
                            If l_Prm.PrmInvalid Then
                                AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidParameter"), Translator.GetEntry("Ctrl_CurrentOutputSetup"), _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                ' Setting the base State back to the current step undoes the
                                ' button's step change; Exit Sub keeps m_ActualState unchanged.
                                State = m_ActualState
                                Exit Sub
                            End If
                        Next
                    End If

                Case Else

            End Select

            Select Case m_ActualState
                Case CMethodCurrentOutputSetup.STATE_INITIAL

                Case CMethodCurrentOutputSetup.STATE_OUTPUT_FUNCTION

                Case CMethodCurrentOutputSetup.STATE_RANGE

                Case CMethodCurrentOutputSetup.STATE_OUTPUT_RANGE

                Case CMethodCurrentOutputSetup.STATE_OUTPUT_ERROR

                Case CMethodCurrentOutputSetup.STATE_SUMMARY_INFO
                    Select Case Parm
                        Case "Next"
                            ' Setting this flag marks the setup as done, so the initial page later
                            ' shows with all its buttons disabled.
                            m_DoNotExecuteSetupAnyMore = True
                            If m_ParameterFromSummaryChanged Then
                                ' A non-empty CommunicationItem on argument 3 leads to the
                                ' device-write question; an empty one leads to a question about
                                ' storing in the database only.
                                If FunctionArguments(3).CommunicationItem <> "" Then
                                    If AppEnvironment.ShowMessage(Translator.GetEntry("msg_WouldYouLikeStore"), Translator.GetEntry("Ctrl_CurrentOutputSetup"), _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        ' The page stays disabled until WriteOperationFinished or
                                        ' WriteOperationFinishedWithError re-enables it.
                                        WriteToDevice(FunctionArguments)
                                        Me.Enabled = False
                                    Else
                                        Call UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                Else
                                    If AppEnvironment.ShowMessage(Translator.GetEntry("msg_DataStoredInDBOnly"), Translator.GetEntry("Ctrl_CurrentOutputSetup"), _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        ' Answering Yes keeps the page on the summary step instead
                                        ' of finishing.
                                        a_NewState = CMethodCurrentOutputSetup.STATE_SUMMARY_INFO
                                        State = a_NewState
                                    Else
                                        Call UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                End If
                            Else
                                ' Nothing was modified, so the setup finishes without asking
                                ' anything.
                                Call UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                            End If
                        Case "Back"

                        Case "Cancel"
                    End Select
                Case Else

            End Select
            ' The new step is stored only after every check above has passed, and the redraw below
            ' shows it.
            m_ActualState = a_NewState
            Call UpdateGUI(True)

        Catch l_Excp As Exception

        End Try
    End Sub

End Class
