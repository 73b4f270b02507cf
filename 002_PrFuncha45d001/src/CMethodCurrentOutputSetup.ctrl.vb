' Runs a step-by-step setup dialog whose pages are identified by the STATE_ constants, and whose
' settings live in the function-argument array passed to the constructor. The constructor builds
' one set of CParameter controls per page, each tied to an argument index. A user edit writes into
' that argument and starts an update-event round trip that refreshes the visible page. Navigation
' buttons arrive through StateChanged, which validates the page, picks the next one and ends the
' setup by cancelling, finishing, or writing to the device, whose completion events then finish
' it. m_ActualState indexes m_ActualStateInfo, and argument 0 carries the setup mode in and the
' update kind out.
Imports JALDETO.GUI.Controls
Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions
Imports System.ComponentModel


Partial Friend Class CMethodCurrentOutputSetup_2
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

		' Kept for the full device read started from the start page and for aborting it once it
		' reaches 100 percent.
		m_Comm = a_env.Communication

		Me.SepPanel.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
		ctlInfoPage.TextOnly = True

		Translator.AddDictionaryFile("PrFunc_ha45d001")
		' At this point no parameter controls exist yet, so SetLanguage only translates the base;
		' the exception its UpdateGUI hits on the still-empty pages is swallowed.
		SetLanguage(a_env.Language)

		InitStatesInfo(a_args, a_env)

		' Argument 0 is read once and then cleared, because UpdateDB later reuses it to report the
		' kind of update when the setup mode is non-zero.
		m_SetupMode = a_args(0).IntValue
		a_args(0).IntValue = 0
		m_DoNotExecuteSetupAnyMore = False
		UpdateGUI(True)

		Dim str As String
		str = Date.Now().ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo().RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture)

    End Sub

#End Region

#Region "Input dialog"

    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_COMPLETE_UPLOAD As Integer = 1

    Private Const STATE_OUTPUT_FUNCTION As Integer = 2
    Private Const STATE_RANGE As Integer = 3
    Private Const STATE_OUTPUT_RANGE As Integer = 4
    Private Const STATE_OUTPUT_ERROR As Integer = 5

    Private Const STATE_SUMMARY_INFO As Integer = 6

    ''' <summary>
    ''' Holds the parameter controls shown on one page; Prm stays Nothing for pages without
    ''' parameters (initial, upload, summary).
    ''' </summary>
    Private Structure T_StateInfo
        Public Prm() As CParameter
    End Structure

    Private m_SetupMode As Integer
    ''' <summary>
    ''' Seven entries, one per STATE_ constant; loops that stop at Length - 2 reach
    ''' STATE_OUTPUT_ERROR and leave out the summary page.
    ''' </summary>
    Private m_ActualStateInfo(6) As T_StateInfo
    Private m_ActualState As Integer
    ''' <summary>
    ''' Parameter whose edit caused the last refresh; UpdateGUI gives it focus again, and
    ''' StateChanged clears it so button navigation does not steal focus.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' False means the next UpdateDataFromExternalControl pulls data; True means it pushes data and
    ''' refreshes the page.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean
    ''' <summary>
    ''' Set by any button press; once the start page is shown again afterwards, Cancel, Back and
    ''' Next are all disabled there.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean
    ''' <summary>
    ''' Y positions of the first and second rows on the range page; other pages stack controls
    ''' downward from the first row.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    Private Const TOP_FOR_SECOND_PARAMETER As Integer = 83

    Public Overrides Function Close() As Boolean
        ' Closing is only allowed from the start page; on any other page the user gets a warning
        ' and False is returned so the host keeps the dialog open.
        If m_ActualState = STATE_INITIAL Then
            Try
                Dim prmIdx, stateIdx As Integer
                ' Detaching handlers is best effort: any exception ends both loops and is
                ' swallowed, and the control is disposed regardless.
                For stateIdx = 1 To m_ActualStateInfo.Length - 2
                    For prmIdx = 0 To m_ActualStateInfo(stateIdx).Prm.Length - 1
                        RemoveHandler m_ActualStateInfo(stateIdx).Prm(prmIdx).ValueChanged, AddressOf ValueChangedByUser
                    Next
                Next
            Catch ex As System.Exception
                'Nothing to do here
            End Try
            Dispose(True)
            Return MyBase.Close()
        Else
            With Me.Translator()
                AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_CurrentOutputSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
            Return False
        End If

    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            ' Every existing parameter control is retranslated and the page redrawn, so a language
            ' switch shows at once on the current page.
            If Me.m_ActualStateInfo Is Nothing = False Then
                Dim stateinfo As T_StateInfo
                For Each stateinfo In Me.m_ActualStateInfo
                    If stateinfo.Prm Is Nothing = False Then
                        Dim actParameter As CParameter
                        For Each actParameter In stateinfo.Prm
                            actParameter.SetLanguage(Me.FunctionArguments, a_lng)
                        Next
                    End If
                Next

            End If
            UpdateGUI(True)
        Catch ex As System.Exception
            'nothing to do here
        End Try

    End Sub

    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType, _
                                        ByVal a_argIdx As Integer, ByVal a_args() As IFunctionArgument, _
                                        ByVal a_env As IAppEnvironment, ByVal a_DisplayFormat As String)

        Dim ActualLength As Integer
        Try
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing = True Then
                ActualLength = 0
            Else
                ActualLength = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If
            ' Grows the page's array by one, so the new control's index equals the previous length
            ' (0 for the first on a page).
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(ActualLength)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(ActualLength) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Translator, a_DisplayFormat)
                Controls.Add(.Prm(ActualLength))
                .Prm(ActualLength).Left = 0
                ' Stacks controls downward; the third control on a page of controls 25 high gets
                ' Top = 53 + 25 * 2 = 103.
                .Prm(ActualLength).Top = TOP_FOR_FIRST_PARAMETER + .Prm(ActualLength).Height * ActualLength
                ' The control spans from the left edge up to the separator panel, leaving the area
                ' to its right free.
                .Prm(ActualLength).Width = Me.SepPanel.Left
				AddHandler .Prm(ActualLength).ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As System.Exception
            'nothing to do here 
        End Try
    End Sub

    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        ' Output function, output range and output error pages each get one combo box, bound to
        ' arguments 3, 5 and 7.
        AddParameterToStateInfo(STATE_OUTPUT_FUNCTION, LibTypesPublic.eParameterType.ComboBox, 3, a_args, a_env, "")

        AddParameterToStateInfo(STATE_OUTPUT_RANGE, LibTypesPublic.eParameterType.ComboBox, 5, a_args, a_env, "")

        AddParameterToStateInfo(STATE_OUTPUT_ERROR, LibTypesPublic.eParameterType.ComboBox, 7, a_args, a_env, "")

        ' Argument 30 supplies the display format for arguments 9, 11, 13 and 15, and argument 31
        ' for 17, 19, 21, 23, 25 and 27.
        Dim DisplayFormat As String = a_args(30).Value
        ' The range page ends up with ten controls. Indexes 0 to 4 (arguments 9, 13, 21, 25, 17)
        ' form the first row, and indexes 5 to 9 (arguments 11, 15, 23, 27, 19) the second, so
        ' index n pairs with index n + 5.
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 9, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 13, a_args, a_env, DisplayFormat)

        DisplayFormat = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 21, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 25, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 17, a_args, a_env, DisplayFormat)

        Dim actParam As CParameter
        ' Moves the first five controls onto one row; only one of them is made visible at a time.
        For Each actParam In m_ActualStateInfo(STATE_RANGE).Prm
            actParam.Top = TOP_FOR_FIRST_PARAMETER
        Next

        DisplayFormat = a_args(30).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 11, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 15, a_args, a_env, DisplayFormat)

        DisplayFormat = a_args(31).Value
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 23, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 27, a_args, a_env, DisplayFormat)
        AddParameterToStateInfo(STATE_RANGE, LibTypesPublic.eParameterType.Value, 19, a_args, a_env, DisplayFormat)
        ' The later five were stacked below the first row by AddParameterToStateInfo, so any
        ' control not on the first row is moved to the second.
        For Each actParam In m_ActualStateInfo(STATE_RANGE).Prm
            If actParam.Top <> TOP_FOR_FIRST_PARAMETER Then
                actParam.Top = TOP_FOR_SECOND_PARAMETER
            End If

        Next

    End Sub

    Private Sub LoadImage(ByVal a_FileName As String)
        Dim ImageDir As String
        Try
            ImageDir = Me.AppEnvironment.AppPath & "\Resources\PrivateImages\"
            ' The old image is disposed only after the new file has loaded. On failure the picture
            ' box is hidden but keeps its old image.
            Dim OldImage As System.Drawing.Image = PictureBox1.Image
            ' Path is AppPath\Resources\PrivateImages\ plus the file name, with every backslash
            ' turned into a forward slash.
            PictureBox1.Image = Image.FromFile((ImageDir & a_FileName).Replace("\", "/"))
            If (OldImage IsNot Nothing) Then OldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As System.Exception
            PictureBox1.Visible = False
            'to nothing in error case
        End Try
    End Sub


    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IFunctionArgument)
        Dim val As String

        ' A combo box shows the display text matching its value, with no unit. Its summary entry
        ' is "name:text: ;".
        If a_Prm.ParameterType = LibTypesPublic.eParameterType.ComboBox Then
            val = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            Me.ctlInfoPage.AddParameter(a_Prm.PrmName, val, "")
            a_SetupSummary.Value &= a_Prm.PrmName & ":" & val & ": ;"
        Else
            val = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)

            Me.ctlInfoPage.AddParameter(a_Prm.PrmName, val, a_Prm.UnitName)
			' The list shows the formatted value, but the summary string stores the raw Value.
			' Value 4 with unit mA gives "name:4:mA;".
			a_SetupSummary.Value = a_SetupSummary.Value & a_Prm.PrmName & ":" & a_Prm.Value & ":" & a_Prm.UnitName & ";"

        End If
    End Sub

    Private Sub InitSummaryInfo()
        Dim prIdx As Integer
        Try
            'initialization of page
            Dim arg As IFunctionArgument
            Dim setupSummary As IFunctionArgument
            Dim TextList() As String
            With Me.Translator()
                ' Puts the heading and the closing hint on the info page, with many blank lines
                ' between them, then sets up the three list columns.
                Me.ctlInfoPage.SetText(vbCrLf & vbCrLf & _
                                        Space(4) & .GetEntry("MethodCurrentOutputSetup_SummaryInfo") & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                                     vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & _
                                        Space(4) & .GetEntry("MethodsSetup_PressFinish"))
                ReDim TextList(2)
                TextList(0) = .GetEntry("txt_Parameter")
                TextList(1) = .GetEntry("txt_Value")
                TextList(2) = .GetEntry("txt_Unit")
                Me.ctlInfoPage.InitListView(TextList)
            End With

            'summary info
            setupSummary = Me.FunctionArguments(29) 'Setup Summary 
            ' Argument 29 is rebuilt from empty each time the summary page opens, so going back
            ' and forward does not duplicate entries.
            setupSummary.Value = ""
            AddToSummaryInfo(Me.m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0), setupSummary)


            arg = Me.FunctionArguments(3) 'Output Function
            'parameters for second step
            Select Case arg.IntValue
                Case 1
                    prIdx = 0
                Case 2
                    prIdx = 1
                Case 3
                    prIdx = 2
                Case 4
                    prIdx = 3
            End Select

            AddToSummaryInfo(Me.m_ActualStateInfo(STATE_RANGE).Prm(prIdx), setupSummary)
            AddToSummaryInfo(Me.m_ActualStateInfo(STATE_RANGE).Prm(5 + prIdx), setupSummary)
            ' Summary order is output function, the two selected range values, then output range.
            AddToSummaryInfo(Me.m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0), setupSummary)
        Catch ex As System.Exception
            'nothing to do here        
        End Try
    End Sub

    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim StateIdx, PrIdx As Integer

        Try
            ' Hides every parameter control on the parameter pages first, so that only the ones
            ' chosen below for the current page end up visible.
            For StateIdx = STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2
                For PrIdx = 0 To Me.m_ActualStateInfo(StateIdx).Prm.Length - 1
                    Me.m_ActualStateInfo(StateIdx).Prm(PrIdx).Visible = False

                Next
            Next
        Catch ex As System.Exception
            'nothing to do here
        End Try

        PictureBox1.Visible = False
        Me.ctlInfoPage.Visible = False
        Me.SepPanel.Visible = False
		Me.UploadProgressBar.Visible = False

		' Only the current page's parameters reload their values, from the database or not as
		' a_UseValueDB says.
		With Me.m_ActualStateInfo(m_ActualState)
			If .Prm Is Nothing = False Then
				For PrIdx = 0 To .Prm.Length - 1
					.Prm(PrIdx).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
				Next
			End If
		End With

		Select Case m_ActualState
			Case STATE_INITIAL
				Me.ctlInfoPage.SetText(vbCrLf & Me.Translator.GetEntry("MethodCurrentOutputSetup_StartText"))
				Me.ctlInfoPage.Visible = True
				Me.ctlInfoPage.TextOnly = True
				' Cancel on the start page is enabled only when the dialog was opened with a
				' non-zero setup mode.
				If m_SetupMode <> 0 Then
					Me.CJaldetoProgressBar1.CancelButtonEnabled = True
				End If
				If m_DoNotExecuteSetupAnyMore = True Then
					Me.CJaldetoProgressBar1.CancelButtonEnabled = False
					Me.CJaldetoProgressBar1.BackButtonEnabled = False
					Me.CJaldetoProgressBar1.NextButtonEnabled = False
				End If


			Case STATE_COMPLETE_UPLOAD
				Me.UploadProgressBar.Visible = True
            Case STATE_OUTPUT_FUNCTION
				Me.m_ActualStateInfo(STATE_OUTPUT_FUNCTION).Prm(0).Visible = True
            Case STATE_RANGE
                Me.SepPanel.Visible = True
                Dim prmIdx As Integer = 0
                ' Same mapping as InitSummaryInfo: output function 2 shows Prm(1) and Prm(6)
                ' (arguments 13 and 15) and loads the image named by Prm(1).
                Select Case FunctionArguments(3).IntValue
                    Case 1
                        prmIdx = 0
                    Case 2
                        prmIdx = 1
                    Case 3
                        prmIdx = 2
                    Case 4
                        prmIdx = 3
                End Select
                Me.m_ActualStateInfo(STATE_RANGE).Prm(prmIdx).Visible = True
                Me.m_ActualStateInfo(STATE_RANGE).Prm(prmIdx + 5).Visible = True
                LoadImage(Me.m_ActualStateInfo(STATE_RANGE).Prm(prmIdx).ImageFile)
            Case STATE_OUTPUT_RANGE
				Me.m_ActualStateInfo(STATE_OUTPUT_RANGE).Prm(0).Visible = True
			Case STATE_SUMMARY_INFO
				InitSummaryInfo()
				Me.ctlInfoPage.Visible = True
				Me.ctlInfoPage.TextOnly = False
		End Select

		' Returns focus to the control the user just edited, since the refresh may have moved it.
		If m_SrcRaiseUpdate Is Nothing = False Then
			m_SrcRaiseUpdate.Focus()
		End If

	End Sub

	''' <summary>
	''' Clearing the flag makes the next UpdateDataFromExternalControl call take its pull branch.
	''' With upload the event is raised twice; without, the page is redrawn here directly.
	''' </summary>
	Private Sub UpdateDB_2(ByVal a_WithUploadFromDB As Boolean)
		m_DataFromExternalControlUpdated = False

		RaiseUpdateDataEvent()

		If a_WithUploadFromDB = True Then
			RaiseUpdateDataEvent()
		Else
			UpdateGUI(True)
		End If

	End Sub

    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        ' With a non-zero setup mode the update kind is written into argument 0. Any terminating
        ' kind resets to the start page, raises one event and skips the redraw.
        If m_SetupMode <> 0 Then
            FunctionArguments(0).IntValue = CType(a_UpdateInfo, Integer)
            If a_UpdateInfo <> CLibTypes.eMethodUpdateInfo.StandardUpdate Then
                m_ActualState = 0
                RaiseUpdateDataEvent()
                Exit Sub
            End If
        End If

        UpdateDB_2(a_WithUploadFromDB)
    End Sub

    ''' <summary>
    ''' Runs after WriteToDevice finishes. It re-enables the control disabled before the write and
    ''' ends the setup as finished.
    ''' </summary>
    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        Enabled = True
        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    ''' <summary>
    ''' After a failed write the control is re-enabled and an error is shown, but the setup is not
    ''' ended; the current page stays.
    ''' </summary>
    Private Sub WriteOperationFinishedWithError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Enabled = True
        If a_args Is Nothing = False Then

            ' Response code 7 gets its own write-protect message. Any other code is inserted with
            ' its text into the standard response message.
            If a_args.ResponseCode(0) = 7 Then
                AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectModeSupervisor"), Translator.GetEntry("cpt_ErrorWritingDataToDevice"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                AppEnvironment.ShowMessage(Translator.GetEntry("msg_StandardResponse").Replace("{$RESP_CODE}", a_args.ResponseCode(0).ToString).Replace("{RESP_CODE_TEXT}", a_args.ResponseCodeText), _
                                               Translator.GetEntry("cpt_ErrorWritingDataToDevice"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub


	''' <summary>
	''' Each edit is written straight into the bound argument and triggers a standard update with
	''' upload. Errors are swallowed, so a failed write leaves the page as it was.
	''' </summary>
	Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
		Try
            m_SrcRaiseUpdate = Sender
            FunctionArguments(Sender.ArgIndex).Value = Val
            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)
        Catch ex As System.Exception
            'nothing to do here 
        End Try
    End Sub

	Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)

		' Calls alternate between pulling data and pushing data followed by a redraw, until
		' UpdateDB_2 clears the flag again.
		If m_DataFromExternalControlUpdated = False Then
			MyBase.UpdateDataFromExternalControl(a_args, a_env)
			m_DataFromExternalControlUpdated = True
		Else
			MyBase.UpdateDataToExternalControl(a_args, a_env)
			UpdateGUI(False)
		End If

	End Sub

    ''' <summary>
    ''' Redraws the page from the current values once the push to the external control has finished.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
		UpdateGUI(False)
	End Sub

	Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
		Dim aButtonTag As String

		Try
			' Nothing is done without a sending button; its Tag ("Next", "Back" or "Cancel")
			' chooses the action.
			If Sender Is Nothing Then Exit Sub
			m_SrcRaiseUpdate = Nothing
			aButtonTag = CStr(Sender.Tag)

            Dim actStateInfo As T_StateInfo
            Dim stateIdx As Integer
            Dim PrmIdx As Integer
            Dim arg As IFunctionArgument

			m_DoNotExecuteSetupAnyMore = True

            If aButtonTag = "Cancel" Then
				' Cancel puts every parameter's argument back to its InitialValue before ending
				' the setup.
				For stateIdx = STATE_OUTPUT_FUNCTION To m_ActualStateInfo.Length - 2
					For PrmIdx = 0 To Me.m_ActualStateInfo(stateIdx).Prm.Length - 1
						arg = FunctionArguments(Me.m_ActualStateInfo(stateIdx).Prm(PrmIdx).ArgIndex)
                        arg.Value = m_ActualStateInfo(stateIdx).Prm(PrmIdx).InitialValue
					Next
				Next

                m_ActualState = STATE_INITIAL
				UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
				Exit Sub
            End If

            actStateInfo = m_ActualStateInfo(m_ActualState)

			' Next is refused while any parameter on the current page is invalid. The base State
			' is set back to the current page and nothing else changes.
			If aButtonTag = "Next" Then
				If actStateInfo.Prm Is Nothing = False Then
					For Each Prm As CParameter In actStateInfo.Prm
						If Prm.PrmInvalid = True Then
							AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidParameter"), Translator.GetEntry("Ctrl_CurrentOutputSetup"), _
									MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
							State = m_ActualState
							Exit Sub
						End If
					Next
				End If

			End If

			Select Case m_ActualState
				Case STATE_INITIAL
					' Leaving the start page starts the asynchronous full device read; its
					' progress shows on the upload page.
					UploadConfigData()
				Case STATE_COMPLETE_UPLOAD
				Case STATE_OUTPUT_FUNCTION
                    ' With no output function (argument 3 = 0), Next skips the range page and goes
                    ' straight to output range.
                    If Me.FunctionArguments(3).IntValue = 0 Then 'no function assigned 
                        Select Case aButtonTag
                            Case "Back"
                            Case "Next"
                                a_NewState = STATE_OUTPUT_RANGE
                                State = a_NewState
                            Case "Cancel"
                        End Select

                    End If
                Case STATE_RANGE
                Case STATE_OUTPUT_RANGE
                    ' Mirrors the skip above: Back from output range returns to output function
                    ' when no function is assigned.
                    If Me.FunctionArguments(3).IntValue = 0 Then 'no function assigned 
                        Select Case aButtonTag
                            Case "Back"
                                a_NewState = STATE_OUTPUT_FUNCTION
                                State = a_NewState
                            Case "Next"
                            Case "Cancel"
                        End Select
                    End If
                Case STATE_SUMMARY_INFO
                            Select Case aButtonTag
                                Case "Back"
                                Case "Next"
                                    ' A non-empty communication item means the data can go to the
                                    ' device. Yes writes and disables the control until the write
                                    ' events fire; No finishes without writing.
                                    If Me.FunctionArguments(3).CommunicationItem <> "" Then
                                        If AppEnvironment.ShowMessage(Translator.GetEntry("msg_WouldYouLikeStore"), Translator.GetEntry("Ctrl_InstallationSetup"), _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                            'write installation parameters into the device
                                            WriteToDevice(FunctionArguments)
                                            Enabled = False
                                        Else 'So, finish setup without storing data into device
                                            UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                        End If
                                    Else 'Data are stored in DB only
                                        ' Without a communication item, Yes keeps the summary page
                                        ' open and No finishes the setup.
                                        If AppEnvironment.ShowMessage(Translator.GetEntry("msg_DataStoredInDBOnly"), Translator.GetEntry("Ctrl_InstallationSetup"), _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                            a_NewState = STATE_SUMMARY_INFO
                                            State = a_NewState
                                        Else 'So, finish setup without storing data into device
                                            UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                        End If
                                    End If
                                Case "Cancel"
                            End Select

                Case Else
			End Select

			' a_NewState is either the button's target or one of the overrides above, and it
			' becomes the page that UpdateGUI draws.
			m_ActualState = a_NewState
			UpdateGUI(True)
		Catch ex As System.Exception
			'nothing to do here 
		End Try
    End Sub

    Private WithEvents m_Comm As ICommunication

    ''' <summary>
    ''' Progress callback for readCompleteDeviceAsync. Once the read is complete (100), all
    ''' outstanding async transfers are aborted.
    ''' </summary>
    Public Sub FullDeviceUpload(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)
		' Feeds the percentage to the bar shown on the STATE_COMPLETE_UPLOAD page.
		Me.UploadProgressBar.Value = a_nProgressPercent

		If a_nProgressPercent >= 100 Then
			m_Comm.abortAllAsync()
		End If

	End Sub

	Public Sub UploadConfigData()
		' Resets the upload bar before the asynchronous read starts; progress then comes back
		' through FullDeviceUpload.
		UploadProgressBar.SetValue(0, 0, 100)
		m_Comm.readCompleteDeviceAsync(AddressOf FullDeviceUpload)
	End Sub


#End Region
End Class
