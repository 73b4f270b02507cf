' Runs a step-by-step installation wizard for tank height, output function, output range, output
' scale low and high points, error mode and tag name, and ends with a summary page. Each step owns
' CParameter controls bound to function arguments 1, 3, 5, 7, 9, 11 and 13. User edits are written
' straight into those arguments and pushed out through UpdateDB, which raises the update-data
' event. Progress bar button presses arrive in StateChanged, which validates the page, moves
' m_ActualState and calls UpdateGUI so that only that step's controls show. On the final Next the
' values may be written to the device, and the communication-finished handlers then report
' termination or re-enable the wizard.
Imports MIDETRA.Calculations
Imports MIDETRA.Utilities
Imports MIDETRA.DTM.PrivateFunctions

Partial Friend Class CMethodInstallationSetup
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    ''' <summary>
    ''' Wizard page indices, which also index m_ActualStateInfo. Pages 0 (start text) and 7
    ''' (summary) never get parameters, so loops over parameter pages run from 1 to 6.
    ''' </summary>
    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_TANK_HEIGHT As Integer = 1
    Private Const STATE_OUTPUT_FUNCTION As Integer = 2
    Private Const STATE_OUTPUT_RANGE As Integer = 3
    Private Const STATE_OUTPUT_SCALE As Integer = 4
    Private Const STATE_OUTPUT_ERROR As Integer = 5
    Private Const STATE_TAG_NAME As Integer = 6
    Private Const STATE_SUMMARY_INFO As Integer = 7
    '
    Private Const NUMBER_OF_STEP As Integer = 7
    '
    ' Value in pixels used to increase value name with.
    Private Const INCREASE_PRM_NAME_LEN As Integer = 60
    '
    Private m_SetupMode As Integer
    ''' <summary>
    ''' Eight slots, indices 0 to 7, one per wizard page. Each slot's Prm array stays Nothing until
    ''' AddParameterToStateInfo grows it.
    ''' </summary>
    Private m_ActualStateInfo(STATE_SUMMARY_INFO) As T_StateInfo
    ''' <summary>
    ''' Current wizard page. It is changed only by StateChanged, and reset to STATE_INITIAL by
    ''' Cancel or by a non-standard UpdateDB in setup mode.
    ''' </summary>
    Private m_ActualState As Integer
    ''' <summary>
    ''' Parameter whose edit caused the latest refresh. UpdateGUI refreshes it without the database
    ''' value and gives it focus back. StateChanged clears it so button presses don't do this.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Set once the summary's Next has been accepted. While it is true the start page disables
    ''' Cancel, Back and Next. A device write error clears it again.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean
    ''' <summary>
    ''' Set by AddToSummaryInfo when any summarised parameter reports PrmModified. It decides
    ''' whether the final Next offers to store the values.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean


    ''' <summary>
    ''' Holds the parameter controls shown on one wizard page.
    ''' </summary>
    Private Structure T_StateInfo
        '
        Dim Prm() As CParameter
    End Structure


    ''' <summary>
    ''' Reads the setup mode from argument 0 and then zeroes that argument. SetLanguage runs before
    ''' InitStatesInfo, so its parameter loop finds no controls yet, and UpdateGUI is called again
    ''' at the end to draw the start page.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, _
                   ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        '
        InitializeComponent()
        '
        SepPanel.BackColor = JALDETO.GUI.CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
        ' With the style guide switched off, the navigation colour set just above is replaced by
        ' the system dark control colour.
        If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(AppEnvironment.AppPath) = JALDETO.GUI.eStyleGuide.Off Then
            SepPanel.BackColor = System.Drawing.SystemColors.ControlDark
        End If
        '
        ctlInfoPage.TextOnly = True
        '
        With Translator
            ' Loads this function's dictionary before SetLanguage so that translated entries
            ' resolve.
            .AddDictionaryFile("PrFunc_ha45d001")
            '
            SetLanguage(a_env.Language)
        End With
        '
        InitStatesInfo(a_args, a_env)
        '
        m_SetupMode = a_args(0).IntValue
        '
        a_args(0).IntValue = 0
        m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Parameterless constructor that only builds the designer components. No wizard state or
    ''' parameters are created.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Refuses to close while the wizard is past the start page and shows a warning instead,
    ''' returning False. On the start page it detaches every parameter's ValueChanged handler before
    ''' disposing. Errors during detaching are ignored so that closing still proceeds.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_ActualState = STATE_INITIAL Then
            Try
                For Each State As T_StateInfo In m_ActualStateInfo
                    '
                    If State.Prm IsNot Nothing Then
                        For Each Prm As CParameter In State.Prm
                            RemoveHandler Prm.ValueChanged, AddressOf ValueChangedByUser
                        Next
                    End If
                Next
            Catch ex As Exception
                ' No implementation
            End Try

            Dispose(True)
            Return MyBase.Close()
        Else
            With Translator
                AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), _
                 .GetEntry("Ctrl_InstallationSetup"), _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Warning, _
                 MessageBoxDefaultButton.Button1)
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Pushes the new language into the base class and every page parameter, then redraws the
    ''' current page. Any exception is swallowed, including ones thrown before InitStatesInfo has
    ''' filled the pages.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            '
            ' Translate all states parameters
            If m_ActualStateInfo IsNot Nothing Then
                For Each State As T_StateInfo In m_ActualStateInfo
                    '
                    If State.Prm IsNot Nothing Then
                        For Each Prm As CParameter In State.Prm
                            Prm.SetLanguage(FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If
            '
            UpdateGUI(True)
            '
        Catch ex As Exception
            ' No implementation
        End Try
    End Sub

    ''' <summary>
    ''' Appends one CParameter to a page's Prm array, growing it by one with ReDim Preserve, and
    ''' places it on the form. Parameters on a page stack downward from 53 px. For example, the
    ''' second parameter (index 1) with a height of 25 sits at 53 + 25 * 1 = 78. The separator panel
    ''' is moved to the parameter's right edge and the picture box 30 px beyond that, so the last
    ''' parameter added decides their position.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, _
                                        ByVal a_PrmType As LibTypesPublic.eParameterType, _
                                        ByVal a_argIdx As Integer, _
                                        ByVal a_args() As IFunctionArgument, _
                                        ByVal a_env As IAppEnvironment, _
                                        ByVal a_DisplayFormat As String)
        Dim NewLen As Integer
        '
        Try
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                NewLen = 0
            Else
                NewLen = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(NewLen)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(NewLen) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Translator, a_DisplayFormat)
                Me.Controls.Add(.Prm(NewLen))
                .Prm(NewLen).Left = 0
                ' The vertical slot depends on the index within the page, so pages that share the
                ' same area start again at the top.
                .Prm(NewLen).Top = 53 + .Prm(NewLen).Height * NewLen
                ' Widens the name column by 60 px beyond the CParameter default.
                .Prm(NewLen).NameWidth = .Prm(NewLen).NameWidth + INCREASE_PRM_NAME_LEN
                '
                SepPanel.Left = .Prm(NewLen).Width
                PictureBox1.Left = SepPanel.Left + 30
                ' ValueChangedByUser receives every user edit. Close removes this handler again.
                AddHandler .Prm(NewLen).ValueChanged, AddressOf Me.ValueChangedByUser
            End With
            '
        Catch ex As Exception
            ' No implementation
        End Try
    End Sub

    ''' <summary>
    ''' Builds the six parameter pages in order. Each CParameter takes its own argument index, and
    ''' these indices are the ones that WriteToDeviceBasicPrms sends and the summary reads. Page 4
    ''' gets two parameters (arguments 7 and 9), so it is the only page with Prm(1).
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, _
                               ByVal a_env As IAppEnvironment)
        '
        ' Initialise States and parameters for wizard
        '
        ' ******** STEP 1 : TANK HEIGHT
        AddParameterToStateInfo(1, _
                                LibTypesPublic.eParameterType.Value, _
                                1, _
                                a_args, _
                                a_env, _
                                "")
        ' ******** STEP 2 : SELECT OUTPUT FUNCTION
        AddParameterToStateInfo(2, _
                                LibTypesPublic.eParameterType.ComboBox, _
                                3, _
                                a_args, _
                                a_env, _
                                "")
        ' ******** STEP 3 : SELECT OUTPUT RANGE
        AddParameterToStateInfo(3, _
                                LibTypesPublic.eParameterType.ComboBox, _
                                5, _
                                a_args, _
                                a_env, _
                                "")
        ' ******** STEP 4 : DEFINE OUTPUT SCALE
        AddParameterToStateInfo(4, _
                                LibTypesPublic.eParameterType.Value, _
                                7, _
                                a_args, _
                                a_env, _
                                "")
        '
        AddParameterToStateInfo(4, _
                                LibTypesPublic.eParameterType.Value, _
                                9, _
                                a_args, _
                                a_env, _
                                "")
        ' ******** STEP 5 : DEFINE ERROR MODE (default)
        AddParameterToStateInfo(5, _
                                LibTypesPublic.eParameterType.ComboBox, _
                                11, _
                                a_args, _
                                a_env, _
                                "")
        ' ******** STEP 6 : DEFINE TAG NAME
        AddParameterToStateInfo(6, _
                                LibTypesPublic.eParameterType.Text, _
                                13, _
                                a_args, _
                                a_env, _
                                "8")
    End Sub

    ''' <summary>
    ''' Shows an image from the application's Resources\PrivateImages folder, with backslashes
    ''' turned into forward slashes. The old image is disposed only after the new one is assigned.
    ''' If loading fails, the picture box is simply hidden and the previous image stays assigned.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try
            Dim ImageDir As String
            ImageDir = AppEnvironment.AppPath & "\Resources\PrivateImages\"
            Dim OldImage As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = Image.FromFile(String.Concat(ImageDir, a_FileName).Replace("\", "/"))
            If (OldImage IsNot Nothing) Then OldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As Exception
            PictureBox1.Visible = False
        End Try
    End Sub

    ''' <summary>
    '''     Add parameter to Setup summary information.
    ''' </summary>
    ''' <param name="a_Prm">Parameter to add.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, _
                                 ByVal a_SetupSummary As IFunctionArgument)
        Dim CurrPrmDispValue As String
        '
        If a_Prm.PrmModified Then
            m_ParameterFromSummaryChanged = True
        End If
        If a_Prm.ParameterType = LibTypesPublic.eParameterType.ComboBox Then
            CurrPrmDispValue = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            ctlInfoPage.AddParameter(a_Prm.PrmName, _
                                     CurrPrmDispValue, _
                                     "")
            a_SetupSummary.Value = _
                a_SetupSummary.Value & a_Prm.PrmName & ":" & CurrPrmDispValue & ": ;"
        Else
            CurrPrmDispValue = PrFunc_ha45d001.Functions.CUtils.GetFormattedValue(a_Prm.Value, _
                                                                                  a_Prm.DisplayFormat)
            ctlInfoPage.AddParameter(a_Prm.PrmName, _
                                     CurrPrmDispValue, _
                                     a_Prm.UnitName)
            a_SetupSummary.Value = _
                a_SetupSummary.Value & a_Prm.PrmName & ":" & CurrPrmDispValue & ":" & a_Prm.UnitName & ";"
        End If
    End Sub

    ''' <summary>
    '''     Initialise Setup summary information.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub InitSummaryInfo()
        ' Rebuilds the summary page each time it is shown. The info text puts the heading near the
        ' top and the finish hint many lines below it. Argument 15 is cleared first so that the
        ' "name:value:unit;" list never accumulates across visits.
        Dim SetupSummary As IFunctionArgument
        Try
            With Translator
                ctlInfoPage.SetText(vbCrLf & _
                                    vbCrLf & _
                                    "    " & .GetEntry("MethodInstallationSetup_SummaryInfo") & vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    vbCrLf & _
                                    "    " & .GetEntry("MethodsSetup_PressFinish"))
                Dim ColList() As String = {.GetEntry("txt_Parameter"), .GetEntry("txt_Value"), .GetEntry("txt_Unit")}
                ctlInfoPage.InitListView(ColList)
            End With
            '
            m_ParameterFromSummaryChanged = False
            '
            SetupSummary = FunctionArguments(15)
            SetupSummary.Value = ""
            ' Tank height
            AddToSummaryInfo(m_ActualStateInfo(STATE_TANK_HEIGHT).Prm(0), SetupSummary)
            ' Output function selection
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0), SetupSummary)
            ' Range selection
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0), SetupSummary)
            ' Scale low point
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_SCALE).Prm(0), SetupSummary)
            ' Scale high point
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_SCALE).Prm(1), SetupSummary)
            ' Error mode
            AddToSummaryInfo(m_ActualStateInfo(STATE_OUTPUT_ERROR).Prm(0), SetupSummary)
            ' Tag name
            AddToSummaryInfo(m_ActualStateInfo(STATE_TAG_NAME).Prm(0), SetupSummary)
            '
        Catch ex As Exception
            ' No Implementation
        End Try
    End Sub

    ''' <summary>
    ''' Hides every page parameter, refreshes the current page's parameters from the function
    ''' arguments, then shows the controls for that page. A_UseValueDB is passed to each
    ''' UpdateParameter except the one held in m_SrcRaiseUpdate, which always gets False.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim Setup As T_StateInfo
        '
        ' Hide all parameters
        Try
            ' Length - 2 is 6, so only pages 1 to 6 are touched. The start and summary pages have
            ' no Prm array.
            For i As Integer = 1 To m_ActualStateInfo.Length - 2
                For j As Integer = 0 To m_ActualStateInfo(i).Prm.Length - 1
                    m_ActualStateInfo(i).Prm(j).Visible = False
                Next
            Next
        Catch ex As Exception
            ' No implementation
        End Try
        ' Summary information is handled independently
        PictureBox1.Visible = False
        ctlInfoPage.Visible = False
        SepPanel.Visible = False

        '
        Setup = m_ActualStateInfo(m_ActualState)
        ' Pages 0 and 7 have no parameters, so this refresh is skipped there.
        If Setup.Prm IsNot Nothing Then
            For i As Integer = 0 To Setup.Prm.Length - 1
                If m_SrcRaiseUpdate IsNot Nothing Then
                    If m_SrcRaiseUpdate.ArgIndex = Setup.Prm(i).ArgIndex Then
                        Setup.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, False)
                    Else
                        Setup.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                    End If
                Else
                    Setup.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                End If
            Next
        End If
        '
        Select Case m_ActualState
            Case STATE_INITIAL
                ctlInfoPage.SetText(vbCrLf & _
                                    Translator.GetEntry("MethodInstallationSetup_StartText"))
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = True
                ' Setting buttons state
                CJaldetoProgressBar1.NextButtonEnabled = True
                '
                ' Cancel button is visible if we are not in setup mode.
                If m_SetupMode <> 0 Then
                    CJaldetoProgressBar1.CancelButtonEnabled = True
                End If
                ' After the summary's Next was accepted, the start page offers no further
                ' navigation.
                If m_DoNotExecuteSetupAnyMore = True Then
                    CJaldetoProgressBar1.CancelButtonEnabled = False
                    CJaldetoProgressBar1.BackButtonEnabled = False
                    CJaldetoProgressBar1.NextButtonEnabled = False
                End If
            Case STATE_TANK_HEIGHT
                Setup.Prm(0).Visible = True
                SepPanel.Visible = True
                LoadImage(Setup.Prm(0).ImageFile)
            Case STATE_OUTPUT_FUNCTION
                Setup.Prm(0).Visible = True
            Case STATE_OUTPUT_RANGE
                Setup.Prm(0).Visible = True
            Case STATE_OUTPUT_SCALE
                Setup.Prm(0).Visible = True
                Setup.Prm(1).Visible = True
                SepPanel.Visible = True
                ' Chooses the scale image by the output function in argument 3. A value of 2 uses
                ' the image of the high-point parameter (index 1), and any other value uses the
                ' low-point parameter's image.
                Dim ImgIdx As Integer = 0
                Dim FuncType As Integer = FunctionArguments(3).IntValue
                If FuncType = 2 Then
                    ImgIdx = 1
                End If
                LoadImage(Setup.Prm(ImgIdx).ImageFile)
            Case STATE_OUTPUT_ERROR
                Setup.Prm(0).Visible = True
            Case STATE_TAG_NAME
                Setup.Prm(0).Visible = True
            Case STATE_SUMMARY_INFO
                InitSummaryInfo()
                ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = False
        End Select
        '
        If m_SrcRaiseUpdate IsNot Nothing Then
            m_SrcRaiseUpdate.Focus()
        End If
    End Sub

    ''' <summary>
    '''      Update database after parameter changed.
    ''' </summary>
    ''' <param name="a_WithUploadFromDB">If true, use upload from device in order to update database.</param>
    ''' <param name="a_UpdateInfo">Information storde in database.</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, _
                         ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        If m_SetupMode <> 0 Then
            FunctionArguments(0).IntValue = CInt(a_UpdateInfo)
            If a_UpdateInfo <> CLibTypes.eMethodUpdateInfo.StandardUpdate Then
                m_ActualState = 0
                RaiseUpdateDataEvent()
                Exit Sub
            End If
        End If
        RaiseUpdateDataEvent()
    End Sub

    ''' <summary>
    ''' Successful device write: re-enables the form, which was disabled after starting the write,
    ''' and reports a finished termination.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        Enabled = True
        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    ''' <summary>
    ''' Failed device write: re-enables the form and clears the finished flag so the wizard can be
    ''' used again. Then it redraws without reporting termination.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Enabled = True
        m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Records the sender for focus handling, stores the new text in the sender's argument and
    ''' raises a standard update. Text for argument 13 (the tag name) is upper-cased before storing.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            ' Transform value in uppercase 
            If FunctionArguments(Sender.ArgIndex) Is FunctionArguments(13) Then
                Val = Val.ToUpper
            End If
            With FunctionArguments(Sender.ArgIndex)
                .Value = Val
            End With
            ' Update memory database
            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)
            '
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends all seven wizard arguments (1, 3, 5, 7, 9, 11, 13) to the device in one batch.
    ''' Completion comes back through WriteOperationFinished or WriteOperationFinishedWithError.
    ''' </summary>
    Private Sub WriteToDeviceBasicPrms()
        Dim CommItems() As IFunctionArgument
        '
        ReDim CommItems(6)
        CommItems(0) = FunctionArguments(1)
        CommItems(1) = FunctionArguments(3)
        CommItems(2) = FunctionArguments(5)
        CommItems(3) = FunctionArguments(7)
        CommItems(4) = FunctionArguments(9)
        CommItems(5) = FunctionArguments(11)
        CommItems(6) = FunctionArguments(13)
        WriteToDevice(CommItems)
    End Sub

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, _
                                                       ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub

    ''' <summary>
    ''' After external data arrives, the current page is redrawn from the database values.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, _
                                                     ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Handles progress bar buttons by their Tag text. Cancel restores every page parameter's
    ''' initial value and ends the wizard. Next is refused while any parameter on the current page
    ''' is invalid. Otherwise the page moves to a_NewState and the form is redrawn.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        Dim Setup As T_StateInfo
        Dim StrTag As String
        Try
            '
            If Sender Is Nothing Then
                Exit Sub
            End If
            '
            m_SrcRaiseUpdate = Nothing
            StrTag = Sender.Tag
            Select Case StrTag

                Case "Cancel"
                    ' Writes back the value each parameter had when the wizard started, for pages
                    ' 1 to 6.
                    For i As Integer = 1 To m_ActualStateInfo.Length - 2
                        For j As Integer = 0 To m_ActualStateInfo(i).Prm.Length - 1
                            With FunctionArguments(m_ActualStateInfo(i).Prm(j).ArgIndex)
                                .Value = m_ActualStateInfo(i).Prm(j).InitialValue
                            End With
                        Next
                    Next
                    '
                    m_ActualState = STATE_INITIAL
                    UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                    UpdateGUI(False)
                    Exit Sub
            End Select
            '
            ' Perform data checking on actual state parameters, in order
            '
            Setup = m_ActualStateInfo(m_ActualState)
            If StrTag = "Next" Then
                If Setup.Prm IsNot Nothing Then
                    For Each Prm As CParameter In Setup.Prm
                        If Prm.PrmInvalid Then
                            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidParameter"), _
                             Translator.GetEntry("Ctrl_InstallationSetup"), _
                             MessageBoxButtons.OK, _
                             MessageBoxIcon.Warning, _
                             MessageBoxDefaultButton.Button1)
                            ' Resets the progress bar to the current page so the rejected Next
                            ' does not advance it.
                            State = m_ActualState
                            Exit Sub
                        End If
                    Next
                End If
            End If

            Select Case m_ActualState
                Case STATE_INITIAL
                    ' Do nothing
                Case STATE_SUMMARY_INFO
                    Select Case StrTag
                        Case "Back", "Cancel"
                        Case "Next"
                            ' The summary's Next finishes the wizard. If nothing was modified, or
                            ' the user declines, the result is only a TerminateFinish update. If
                            ' the user agrees to store the values and argument 1 has a
                            ' communication item, the device write starts and the form is disabled
                            ' until it completes.
                            m_DoNotExecuteSetupAnyMore = True
                            If m_ParameterFromSummaryChanged = True Then
                                If FunctionArguments(1). _
                                   CommunicationItem <> "" Then
                                    If AppEnvironment.ShowMessage(Translator.GetEntry("msg_WouldYouLikeStore"), _
                                             Translator.GetEntry("Ctrl_InstallationSetup"), _
                                             MessageBoxButtons.YesNo, _
                                             MessageBoxIcon.Question, _
                                             MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        WriteToDeviceBasicPrms()
                                        Enabled = False
                                    Else
                                        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                Else
                                    If AppEnvironment.ShowMessage(Translator.GetEntry("msg_DataStoredInDBOnly"), _
                                             Translator.GetEntry("Ctrl_InstallationSetup"), _
                                             MessageBoxButtons.YesNo, _
                                             MessageBoxIcon.Question, _
                                             MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        ' Agreeing to the database-only notice keeps the wizard on
                                        ' the summary page (7), so nothing is terminated yet.
                                        a_NewState = 7
                                        State = a_NewState
                                    Else
                                        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                    End If
                                End If
                            Else
                                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                            End If
                    End Select
            End Select

            ' Takes on the page the progress bar requested. After a Cancel that was handled above,
            ' this line is not reached.
            m_ActualState = a_NewState
            UpdateGUI(True)

        Catch ex As Exception
        End Try
    End Sub

End Class
