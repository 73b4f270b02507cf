' Guides the user through recording an empty spectrum from a connected device, one wizard page per
' eState value. The pages cover an optional full upload or download of the device configuration,
' questions about the tank and the recording mode, an optional partial-distance step, triggering
' and polling the recording, and finally reading the spectrum over a block transfer and drawing
' it. Button presses go StateChanged → SetState, which acts on the page being left and then
' commits the new state, and UpdateGUI redraws whatever m_ActualState holds. Device replies come
' back through the CommTransactionsFinished events, the HBT_1 JobFinished event and the
' upload/download progress delegate, and each of these advances the wizard or resets it to
' INITIAL. Results leave through FunctionArguments and UpdateDB.
Imports IKS.DTM.PrivateFunctions

Partial Friend Class CMethodEmptySpectrumSetup_2
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod


#Region " Constants "

    ''' <summary>
    ''' Handed to HBT_1.Init together with the function arguments when InitReadingFromPort prepares
    ''' a port read.
    ''' </summary>
    Private Const C_eBlockTransfer As Integer = 23

    ''' <summary>
    ''' First argument of ReadPort128 when the spectrum block is read.
    ''' </summary>
    Private Const C_ePort128_129 As Integer = 35
    ''' <summary>
    ''' Index of the function argument that receives the raw spectrum block text when the user
    ''' confirms on the uploading page.
    ''' </summary>
    Private Const C_ES_RAW_DATA As Integer = 51

    ''' <summary>
    ''' First argument of ReadPort130 when the analysis block is read.
    ''' </summary>
    Private Const C_ePort130 As Integer = 52

    ''' <summary>
    ''' Index of the argument holding the telegram length limit. The constructor parses it into a
    ''' Byte, which throws for values outside 0 to 255.
    ''' </summary>
    Private Const C_MaxTelDataLength As Integer = 58
    ''' <summary>
    ''' Indices of the arguments holding the last upload and download timestamps. The select-action
    ''' text shows them, and the cached fields write them back.
    ''' </summary>
    Private Const C_LastUploadTime As Integer = 59
    Private Const C_LastDownloadTime As Integer = 60
    Private Const C_Upload_ND_1_StartOffset As Integer = 8
    Private Const C_Upload_ND_1_BytesCnt As Integer = 2
    Private Const C_Upload_AS_StartOffset As Integer = 0
    Private Const C_Upload_AS_BytesCnt As Integer = 8

    ''' <summary>
    ''' Selectors for InitReadingFromPort. They are also stored in m_ActualSubState so that
    ''' JobFinished knows which block arrived.
    ''' </summary>
    Private Const C_READ_PORT130 As Integer = 0
    Private Const C_READ_PORT128 As Integer = 1

    ''' <summary>
    ''' Block size requested by ReadPort130 for the analysis data.
    ''' </summary>
    Private Const SIZE_ANALYSIS_BLOCK As Integer = 1190
#End Region

#Region " Private Variables "

    Private m_RC As New CRawConv
    ''' <summary>
    ''' Telegram length limit passed to every port read.
    ''' </summary>
    Private m_TelDataLen As Byte

    ''' <summary>
    ''' True while the recording is being polled. UpdateGUI then shows the transfer control with the
    ''' recording text instead of a result text.
    ''' </summary>
    Private m_CyclicUpdate As Boolean
    ''' <summary>
    ''' Set by the failure handler and cleared by each Start*Action. It decides whether the
    ''' recording page reports failure or success.
    ''' </summary>
    Private m_CommunicationError As Boolean

    ''' <summary>
    ''' When set, Next on the recording page or the uploading page performs no device action.
    ''' </summary>
    Private m_RecordingFailed As Boolean
    Private m_UploadingFailed As Boolean
    ''' <summary>
    ''' Set when Cancel interrupts a running block transfer, so that JobFinished neither shows an
    ''' error nor aborts communication. InitReadingFromPort resets it.
    ''' </summary>
    Private m_SupressErrorMessage As Boolean

    ''' <summary>
    ''' Parameter controls shown on one wizard page.
    ''' </summary>
    Private Structure T_StateInfo
        Dim Prm() As CParameter
    End Structure
    ''' <summary>
    ''' Upper bound 9 gives exactly one entry per eState member, indexed by the state's numeric
    ''' value. Pages without parameters keep Prm as Nothing.
    ''' </summary>
    Private m_ActualStateInfo(9) As T_StateInfo
    Private m_ActualState As eState
    ''' <summary>
    ''' On the recording page, 0 means the trigger write is still pending and 1 means the status
    ''' reads are being polled. After a port read it holds C_READ_PORT130 or C_READ_PORT128.
    ''' </summary>
    Private m_ActualSubState As Integer
    ''' <summary>
    ''' Parameter the user edited last. UpdateGUI refreshes it without the value DB and gives it
    ''' focus. SetState clears it on every button press.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    Private m_DataFromExternalControlUpdated As Boolean

    ''' <summary>
    ''' Copied from argument 0 at construction. A nonzero value enables Cancel on the start page and
    ''' the record-confirmation dialog, and it makes UpdateDB write the update info back to argument
    ''' 0.
    ''' </summary>
    Private m_SetupMode As Integer

    ''' <summary>
    ''' Raw text of the last spectrum block that parsed successfully. It is stored into argument
    ''' C_ES_RAW_DATA when the user confirms.
    ''' </summary>
    Private m_ES_RAW_DATA As String
    ''' <summary>
    ''' Structures filled by CRecordsDataBlock.GetBlockData in JobFinished. DisplaySpectrum draws
    ''' from m_EmptySpect.
    ''' </summary>
    Dim m_EmptySpect As CDeviceTrendStructures.SEmptySpectrum
    Dim m_Config As CDeviceTrendStructures.SConfiguration
    Dim m_NumData As CDeviceTrendStructures.SNumericalData
    Dim m_AnSig As CDeviceTrendStructures.SAnalogSignal
    ''' <summary>
    ''' True from InitReadingFromPort until JobFinished has handled the result. While it is set,
    ''' communication events are not forwarded to the base class, and JobFinished processes results
    ''' only in this state.
    ''' </summary>
    Private m_DisconnectParentComm As Boolean

    Private m_DeviceInWriteProtectMode As Boolean
    ''' <summary>
    ''' Raised while SetLanguage runs and lowered on both its normal and exception paths.
    ''' </summary>
    Private m_SetLanguageInProgress As Boolean = False

    ''' <summary>
    ''' Set when the user confirms the recorded spectrum. The start page then disables all three
    ''' buttons, and a device failure clears the flag again.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean = False

    ''' <summary>
    ''' Makes the 100 percent progress callback move the wizard to INFO_2 only once per upload or
    ''' download. The first handling clears it, and so does Cancel on the transfer page.
    ''' </summary>
    Private m_ServeEvent_ProgressPercentEqual_100 As Boolean = False
    ''' <summary>
    ''' True for a full upload and False for a full download. It selects which timestamp the
    ''' progress delegate updates.
    ''' </summary>
    Dim m_CompleteUploading As Boolean

    ''' <summary>
    ''' Cached timestamps. UpdateDataFromExternalControl writes them into the arguments, so they
    ''' change only after a completed transfer.
    ''' </summary>
    Dim m_LastUploadingTime As String
    Dim m_LastDownloadingTime As String

#End Region

#Region " Enums "

    ''' <summary>
    ''' Numeric values double as indices into m_ActualStateInfo and are assigned to Me.State, so
    ''' reordering the members shifts both.
    ''' </summary>
    Private Enum eState
        INITIAL = 0
        TANK_STATUS
        SELECT_ACTION
        UP_DOWN_AT_START
        INFO_2
        RECORDING_MODE
        PARTIAL_DISTANCE
        RECORDING_IN_PROGRESS
        UPLOADING_IN_PROGRESS
        STORE_SPECTRUM
    End Enum
    Private Enum eDeviceAction
        READ = 0
        WRITE
    End Enum
#End Region

#Region " Construction "

    ''' <summary>
    ''' InitializeComponent must run before any control is touched, and the parameter controls must
    ''' exist before UpdateGUI draws the first page.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        Me.InitializeComponent()

        With Me.UpDownLoadProgBar
            .PB_BackColor = Me.BackColor
            .PB_ForeColor = System.Drawing.Color.Blue
            .lblPercent.ForeColor = System.Drawing.Color.Black
            .Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            ' Places the upload/download bar 22 pixels below the top of the block-transfer
            ' control.
            .Top = Me.HBT_1.Top + 22
        End With

        Me.lblInfo.BackColor = Me.BackColor
        Me.HBT_1.BackColor = Me.BackColor

        ' Goes through a string, so a value above 255 or below 0 throws here.
        m_TelDataLen = Byte.Parse(a_args(C_MaxTelDataLength).IntValue.ToString)
        Me.ctlSpectrumDisplay.BringToFront()
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        Me.SetLanguage(a_env.Language)
        Me.InitStatesInfo(a_args, a_env)
        ' Argument 0 is read as the setup mode and then zeroed, so only what UpdateDB later writes
        ' there is reported back.
        m_SetupMode = a_args(0).IntValue
        a_args(0).IntValue = 0

        ' Timestamps are cached here so that later external updates restore them instead of losing
        ' them.
        m_LastUploadingTime = Me.FunctionArguments(C_LastUploadTime).Value
        m_LastDownloadingTime = Me.FunctionArguments(C_LastDownloadTime).Value

        Me.UpdateGUI(True)
    End Sub
    ''' <summary>
    ''' Builds the controls only. Arguments, parameters and state stay uninitialised.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub

#End Region

#Region " Close / SetLanguage "

    ''' <summary>
    ''' Closing is allowed only on the start page. Otherwise the user is warned and False keeps the
    ''' page open. Handler removal ignores exceptions, so disposal still happens.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dim StateInfo As T_StateInfo, SingleParam As CParameter
        If m_ActualState = eState.INITIAL Then
            Try
                For Each StateInfo In m_ActualStateInfo
                    If StateInfo.Prm Is Nothing Then
                    Else
                        For Each SingleParam In StateInfo.Prm
                            RemoveHandler SingleParam.ValueChanged, AddressOf Me.ValueChangedByUser
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            Me.HBT_1.Close()
            Me.Dispose(True)
            Return MyBase.Close()
        Else
            With Me.Translator
                Me.AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_EmptySpectrumSetup"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retranslates the chart axes, the radio buttons and every parameter on every page, then
    ''' redraws. The Nothing check lets this run even before the state array exists.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        m_SetLanguageInProgress = True
        Dim StateInfo As T_StateInfo, SingleParam As CParameter
        Try
            MyBase.SetLanguage(a_lng)
            With Me.Translator
                Me.ctlSpectrumDisplay.Chart.ChartArea.AxisX.Text = .GetEntry("txt_Index")
                Me.ctlSpectrumDisplay.Chart.ChartArea.AxisY.Text = .GetEntry("txt_Amplitude")
                Me.rbWithoutUpDownloading.Text = .GetEntry("cbx_ContinueWithoutAction")
                Me.rbWithUploading.Text = .GetEntry("cbx_ContinueWithUploading")
                Me.rbWithDownloading.Text = .GetEntry("cbx_ContinueWithDownloading")
            End With
            If m_ActualStateInfo IsNot Nothing Then
                For Each StateInfo In m_ActualStateInfo
                    If StateInfo.Prm Is Nothing Then
                    Else
                        For Each SingleParam In StateInfo.Prm
                            SingleParam.SetLanguage(Me.FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If
            Me.UpdateGUI(True)
            m_SetLanguageInProgress = False
        Catch ex As Exception
            m_SetLanguageInProgress = False
        End Try
    End Sub

#End Region

#Region " AddParameterToStateInfo() "

    ''' <summary>
    ''' Appends one CParameter for argument a_argIdx to the given page, adds it to the form, stacks
    ''' it below the earlier ones and wires its ValueChanged event to ValueChangedByUser. Errors are
    ''' swallowed, so that parameter is then missing from the page.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As PrFunc_ha45d001.LibTypesPublic.eParameterType, ByVal a_argIdx As Integer, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_DisplayFormat As String)
        Try
            Dim PrmLen As Integer
            If m_ActualStateInfo(a_StateIndex).Prm Is Nothing Then
                PrmLen = 0
            Else
                PrmLen = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If

            ' The upper bound PrmLen grows the array to PrmLen + 1 elements while keeping the
            ' existing ones, e.g. Nothing → length 1 → length 2.
            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(PrmLen)
            With m_ActualStateInfo(a_StateIndex)
                .Prm(PrmLen) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Me.Translator, a_DisplayFormat)
                Me.Controls.Add(.Prm(PrmLen))
                .Prm(PrmLen).Left = 0
                ' Vertical stacking starts at 53. For example, with a height of 25 the second
                ' control on a page (PrmLen 1) gets Top 78.
                .Prm(PrmLen).Top = 53 + .Prm(PrmLen).Height * PrmLen
                AddHandler .Prm(PrmLen).ValueChanged, AddressOf Me.ValueChangedByUser
            End With
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " InitStatesInfo() "

    ''' <summary>
    ''' Adds argument 3 to the tank page, argument 5 to the recording-mode page, and arguments 8 and
    ''' 7 to the partial-distance page, so UpdateGUI's Prm(0) and Prm(1) references depend on this
    ''' order.
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Dim strFormat As String
        AddParameterToStateInfo(eState.TANK_STATUS, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 3, a_args, a_env, "")
        AddParameterToStateInfo(eState.RECORDING_MODE, PrFunc_ha45d001.LibTypesPublic.eParameterType.ComboBox, 5, a_args, a_env, "")

        ' Argument 8 is marked read-only before its CParameter is created. It shows the distance
        ' read from the device, while argument 7 carries no such flag here.
        a_args(8).ParameterFlags = a_args(8).ParameterFlags Or TParameterFlags.ReadOnlyValue
        strFormat = a_args(12).Value
        AddParameterToStateInfo(eState.PARTIAL_DISTANCE, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 8, a_args, a_env, strFormat)
        AddParameterToStateInfo(eState.PARTIAL_DISTANCE, PrFunc_ha45d001.LibTypesPublic.eParameterType.Value, 7, a_args, a_env, strFormat)

    End Sub

#End Region

#Region " Display "

    ''' <summary>
    ''' a_txt is a translator key when a_UseTranslator is True, and literal text otherwise.
    ''' </summary>
    Private Sub ShowInfoText(ByVal a_txt As String, ByVal a_pos As Integer, ByVal a_UseTranslator As Boolean)
        With lblInfo
            .Top = a_pos
            If a_UseTranslator = True Then
                .Text = Me.Translator.GetEntry(a_txt)
            Else
                .Text = a_txt
            End If
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Hides every parameter and every optional control, refreshes the parameters of the current
    ''' page, then shows the controls that page needs. a_UseValueDB is passed to UpdateParameter for
    ''' each parameter except the one the user just edited, which always gets False.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        Dim StateInfo As T_StateInfo, SingleParam As CParameter
        Try
            For Each StateInfo In m_ActualStateInfo
                If StateInfo.Prm Is Nothing Then
                Else
                    For Each SingleParam In StateInfo.Prm
                        SingleParam.Visible = False
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        Me.lblInfo.Visible = False
        Me.HBT_1.Visible = False
        Me.ctlSpectrumDisplay.Visible = False
        Me.pnlForRadioBtn.Visible = False
        Me.UpDownLoadProgBar.Visible = False

        ' Back is switched off here on every redraw, and the start page also sets it to False, so
        ' no page in this code enables it.
        Me.CJaldetoProgressBar1.BackButtonEnabled = False
        ' m_ActualState indexes the state array directly, which relies on the enum values running
        ' from 0 to 9.
        With m_ActualStateInfo(m_ActualState)
            If .Prm Is Nothing Then
            Else
                For Each SingleParam In .Prm
                    If Not m_SrcRaiseUpdate Is Nothing Then
                        If m_SrcRaiseUpdate.ArgIndex = SingleParam.ArgIndex Then
                            SingleParam.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, False)
                        Else
                            SingleParam.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                        End If
                    Else
                        SingleParam.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, a_UseValueDB)
                    End If
                Next
            End If

            Select Case m_ActualState
                Case eState.INITIAL
                    Me.ShowInfoText("MethodEmptySpectrumSetup_2_StartText", 43, True)
                    Me.CJaldetoProgressBar1.NextButtonEnabled = True
                    Me.CJaldetoProgressBar1.CancelButtonEnabled = False
                    ' Only in setup mode can the user cancel from the start page.
                    If m_SetupMode <> 0 Then Me.CJaldetoProgressBar1.CancelButtonEnabled = True

                    ' After the spectrum has been confirmed, the start page locks all buttons so
                    ' the setup cannot run again.
                    If m_DoNotExecuteSetupAnyMore Then
                        Me.CJaldetoProgressBar1.CancelButtonEnabled = False
                        Me.CJaldetoProgressBar1.BackButtonEnabled = False
                        Me.CJaldetoProgressBar1.NextButtonEnabled = False
                    End If

                Case eState.SELECT_ACTION
                    ' The translated text contains {$LAST_DOWNLOAD} and {$LAST_UPLOAD}
                    ' placeholders. Each is replaced by a label plus the timestamp, or by a "not
                    ' done" text when the argument is empty.
                    Dim msg3 As String = Me.Translator.GetEntry("txt_ES_SelectStartAction")
                    Dim strLastUpDownTime As String
                    ' Next stays disabled until a radio button changes, because
                    ' RadioButtons_CheckedChanged is what enables it.
                    Me.SetButtonState(False, True)
                    strLastUpDownTime = Me.FunctionArguments(C_LastDownloadTime).Value
                    If Not strLastUpDownTime = "" Then
                        msg3 = msg3.Replace("{$LAST_DOWNLOAD}", Me.Translator.GetEntry("txt_LastDownloadTime") & strLastUpDownTime)
                    Else
                        msg3 = msg3.Replace("{$LAST_DOWNLOAD}", Me.Translator.GetEntry("txt_DownloadIsNotDone"))
                    End If

                    strLastUpDownTime = Me.FunctionArguments(C_LastUploadTime).Value
                    If Not strLastUpDownTime = "" Then
                        msg3 = msg3.Replace("{$LAST_UPLOAD}", Me.Translator.GetEntry("txt_LastUploadTime") & strLastUpDownTime)
                    Else
                        msg3 = msg3.Replace("{$LAST_UPLOAD}", Me.Translator.GetEntry("txt_UploadIsNotDone"))
                    End If

                    Me.ShowInfoText(msg3, 43, False)
                    Me.pnlForRadioBtn.Visible = True

                Case eState.UP_DOWN_AT_START
                    ' Any choice other than uploading shows the downloading text, since this page
                    ' is reached only after an upload or download has started.
                    If Me.rbWithUploading.Checked Then
                        Me.ShowInfoText("txt_FullUploading", 43, True)
                    Else
                        Me.ShowInfoText("txt_FullDownloading", 43, True)
                    End If
                    Me.UpDownLoadProgBar.Visible = True

                Case eState.TANK_STATUS
                    .Prm(0).Visible = True
                    Me.ShowInfoText("txt_ES_TankMustNotBeFull", 105, True)
                Case eState.INFO_2
                    Me.ShowInfoText("txt_ES_IsAgitatorOn", 43, True)
                Case eState.RECORDING_MODE
                    .Prm(0).Visible = True
                Case eState.PARTIAL_DISTANCE
                    .Prm(0).Visible = True
                    .Prm(1).Visible = True
                    Me.ShowInfoText("txt_ES_RecommendedDistance", 105, True)
                Case eState.RECORDING_IN_PROGRESS
                    ' The recording page has three views: polling in progress, recording failed,
                    ' and recording succeeded.
                    If m_CyclicUpdate = True Then
                        Me.HBT_1.Visible = True
                        Me.HBT_1.lblInfo.Text = Me.Translator.GetEntry("txt_ES_RecordingSpectrum")
                    Else
                        Me.HBT_1.Visible = False
                        If m_CommunicationError = True Then
                            Me.ShowInfoText("txt_ES_SpectrumFailed", 43, True)
                        Else
                            Me.ShowInfoText("txt_ES_SpectrumRecorded", 43, True)
                        End If
                    End If

                Case eState.UPLOADING_IN_PROGRESS
                    Me.HBT_1.Visible = True
                Case eState.STORE_SPECTRUM
                    Me.ShowInfoText("txt_ES_FinalAction", 43, True)
            End Select

            ' Returns focus to the control the user was editing, because the redraw hid and
            ' reshowed it.
            If Not m_SrcRaiseUpdate Is Nothing Then m_SrcRaiseUpdate.Focus()
        End With
    End Sub


    ''' <summary>
    ''' Outside setup mode this always raises a plain data update. In setup mode the update info is
    ''' written to argument 0, and any value other than StandardUpdate also forces the wizard back
    ''' to INITIAL before raising.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean, ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo)
        If m_SetupMode = 0 Then
        Else
            Me.FunctionArguments(0).IntValue = a_UpdateInfo
            If a_UpdateInfo = CLibTypes.eMethodUpdateInfo.StandardUpdate Then
            Else
                m_ActualState = eState.INITIAL
                Me.RaiseUpdateDataEvent()
                Exit Sub
            End If
        End If
        Me.RaiseUpdateDataEvent()
    End Sub


#End Region

#Region " Count of Points, Format, Data "

    ''' <summary>
    ''' Builds the display description from m_EmptySpect, decodes the spectrum bytes into 16-bit
    ''' values, draws them, and scales the Y axes to the largest drawn value.
    ''' </summary>
    Private Sub DisplaySpectrum()
        Dim CSigVal As Integer
        Dim CSpcVal As Integer
        Dim SpectDispInfo As CSpectrumDisplay.SSpectData
        SpectDispInfo.emptyGain = m_EmptySpect.Gain
        SpectDispInfo.actualGain = SpectDispInfo.emptyGain
        SpectDispInfo.nSpcVal = Int32.Parse(m_EmptySpect.NoOfPoints.ToString)
        ' The DFT length is twice the point count, e.g. 256 points → nDftVal 512.
        SpectDispInfo.nDftVal = SpectDispInfo.nSpcVal * 2

        Dim SpecD As CSpectrumDisplay.SSpectSignals
        Dim typ As Integer = Int32.Parse(m_EmptySpect.SpectraOptions.ToString)
        ' The low 4 bits select the window function, and any set bit in &H30 halves the signal
        ' length. For example, options &H21 give WinFunc 1, and with 256 points nSigVal = 512 \ 2
        ' = 256. Options &H01 would keep nSigVal at 512.
        SpectDispInfo.WinFunc = ((typ) And &HF)
        If ((typ) And &H30) <> 0 Then
            SpectDispInfo.nSigVal = SpectDispInfo.nDftVal \ 2
        Else
            SpectDispInfo.nSigVal = SpectDispInfo.nDftVal
        End If
        SpectDispInfo.PowerShiftOffset = 2

        ' Every 2 bytes form one Int16 in the machine byte order. For example, 1024 bytes give 512
        ' values, and an odd trailing byte is dropped.
        CSigVal = m_EmptySpect.EmptySpectrumData.Length
        CSpcVal = CSigVal \ 2
        ReDim SpecD.espCmplx(CSpcVal - 1)
        For i As Int32 = 0 To CSpcVal - 1
            SpecD.espCmplx(i) = BitConverter.ToInt16(m_EmptySpect.EmptySpectrumData, i * 2)
        Next

        With ctlSpectrumDisplay
            .SetXAxis(CSpectrumDisplay.EnXAxis.Indices)
            .DrawSpectrum(CSpectrumDisplay.EnSpectrumType.EmptySpectrum, SpectDispInfo, SpecD)

            ' yaxis range
            Dim maxYVal As Integer = 0
            ' The Y-axis maximum is taken from series 1 as drawn by the chart, not from the raw
            ' data.
            Dim emptyspectData(CInt(.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.Length - 1)) As Integer
            .C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.CopyTo(emptyspectData, 0)
            For Each iValue As Integer In emptyspectData
                If maxYVal < iValue Then maxYVal = iValue
            Next
            ' Adds 10 percent headroom with integer division, e.g. a peak of 1234 → 1234 + 123 =
            ' 1357. If every value is zero or negative, the maximum stays 0.
            maxYVal += maxYVal \ 10

            ' Both Y axes and their scrollbars get the same maximum, and a scrollbar scale of 1
            ' shows the full range.
            .C1Chart1.ChartArea.AxisY.Max = maxYVal
            .C1Chart1.ChartArea.AxisY.ScrollBar.Max = maxYVal
            .C1Chart1.ChartArea.AxisY2.Max = maxYVal
            .C1Chart1.ChartArea.AxisY2.ScrollBar.Max = maxYVal
            .C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
            .C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1

            'Display Graph:
            .Visible = True
        End With
        Me.lblInfo.Text = Me.Translator.GetEntry("txt_ES_FinalAction")
        Me.lblInfo.Visible = True

    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Each communication callback re-enables the form (StartReadingDistance disables it). Events
    ''' are kept from the base class while this page owns a block transfer.
    ''' </summary>
    Protected Overrides Sub ICommunication_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
        Me.Enabled = True
        If m_DisconnectParentComm Then
        Else
            MyBase.ICommunication_ReadAsyncEvent(a_args)
        End If
    End Sub

    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Me.Enabled = True
        If m_DisconnectParentComm Then
        Else
            MyBase.ICommunication_WriteAsyncEvent(a_args)
        End If
    End Sub

    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Me.Enabled = True
        If m_DisconnectParentComm Then
        Else
            MyBase.ICommunication_ErrorAsyncEvent(a_args)
        End If
    End Sub

    ''' <summary>
    ''' After a failed transaction, Next is disabled, Cancel stays available, polling stops and the
    ''' error flag is set, so the recording page shows the failure text.
    ''' </summary>
    Private Sub OperationWithDeviceFailed(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True
        Me.SetButtonState(False, True)

        m_DoNotExecuteSetupAnyMore = False
        m_CyclicUpdate = False
        m_CommunicationError = True
        Me.UpdateGUI(True)
    End Sub
    ''' <summary>
    ''' Decides what a completed device transaction means for the current page.
    ''' </summary>
    Private Sub OperationWithDeviceIsSuccessfull() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True
        Select Case m_ActualState
            Case eState.INITIAL
                ' Transactions that finish while on the start page, such as the write issued by
                ' Cancel, report TerminateFinish and leave Next disabled.
                Me.UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                Me.SetButtonState(False, False)

            Case eState.PARTIAL_DISTANCE
                Me.SetButtonState(True, True)

                ' Argument 7 becomes argument 8 minus an offset picked by the string value of
                ' argument 1. For example, "45" with argument 8 at 10.0 gives 9.7, and any
                ' unlisted value leaves argument 7 equal to argument 8.
                Dim UserChoice As Double
                UserChoice = 0.00
                Select Case Me.FunctionArguments(1).Value
                    Case "44" : UserChoice = 0.98
                    Case "45" : UserChoice = 0.3
                    Case "47" : UserChoice = 11.8
                    Case "48" : UserChoice = 30
                    Case "49" : UserChoice = 300
                    Case Else
                End Select
                Me.FunctionArguments(7).DoubleValue = Me.FunctionArguments(8).DoubleValue - UserChoice
                Me.UpdateGUI(True)

            ' Recording runs in two phases. Completion of the trigger write (sub-state 0) switches
            ' to sub-state 1 and starts reading arguments 10 and 11. Each later completion updates
            ' the progress and either reads again or finishes. The sub-state 1 branch is tested
            ' before the switch from 0 to 1, so the trigger completion is never treated as a poll
            ' result.
            Case eState.RECORDING_IN_PROGRESS
                If m_ActualSubState = 0 Then
                Else
                    ' Argument 11 is shown against 200, the same upper figure
                    ' StartSpectrumRecording uses when it fills the bar.
                    Me.HBT_1.ProgBar.SetValue(CDbl(Me.FunctionArguments(11).IntValue), CDbl(200), 0)

                    ' A value of -1 in argument 10 keeps polling. Any other value ends the
                    ' recording, enables Next and shows the result text.
                    If Me.FunctionArguments(10).IntValue = -1 Then
                        Me.StartReadAction(Me.GetPrmsForAction(10, 11), True)
                    Else
                        Me.SetButtonState(True, True)
                        m_CyclicUpdate = False
                        Me.UpdateGUI(True)
                    End If
                End If
                If m_ActualSubState = 0 Then
                    m_ActualSubState = 1
                    Me.StartReadAction(Me.GetPrmsForAction(10, 11), True)
                End If

            Case Else
                Me.SetButtonState(True, True)
        End Select
    End Sub

    ''' <summary>
    ''' Choosing any start action enables both Next and Cancel.
    ''' </summary>
    Private Sub RadioButtons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWithUploading.CheckedChanged, rbWithoutUpDownloading.CheckedChanged, rbWithDownloading.CheckedChanged
        Me.SetButtonState(True, True)
    End Sub

#End Region

#Region " OnUserInput "

    ''' <summary>
    ''' Copies the edited value into its argument. A change to argument 3 or 5 also recomputes via
    ''' JoinSpectrumType over arguments 2, 5 and 3. A standard update is then raised, and errors are
    ''' swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            Me.m_SrcRaiseUpdate = Sender
            With Me.FunctionArguments(Sender.ArgIndex)
                .Value = Val
            End With
            If Sender.ArgIndex = 3 Or Sender.ArgIndex = 5 Then
                Functions.CRanges.JoinSpectrumType(Me.GetPrmsForAction(2, 5, 3), Me.AppEnvironment)
            End If
            Me.UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The button's Tag string ("Next", "Back" or "Cancel") drives SetState.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        If Sender Is Nothing Then Exit Sub
        Me.SetState(CStr(Sender.Tag), a_NewState)
    End Sub

#End Region

#Region " SetState "

    ''' <summary>
    ''' Checks run in this order: Cancel, the setup-mode confirmation, the connection check, Back,
    ''' parameter validation, the action for the page being left, and finally committing a_NewState.
    ''' Each early exit skips the commit, so m_ActualState keeps its previous page.
    ''' </summary>
    Private Sub SetState(ByVal a_ButtonTag As String, ByVal a_NewState As Integer)
        Dim StateInfo As T_StateInfo, ActualState As T_StateInfo, SingleParam As CParameter
        Dim title As String, msg As String
        Try
            m_SrcRaiseUpdate = Nothing

            ' Captures the current page's parameters before any branch changes m_ActualState.
            ActualState = m_ActualStateInfo(m_ActualState)
            If a_ButtonTag = "Cancel" Then
                ' A running block transfer is stopped quietly so that JobFinished shows no error
                ' for it.
                If Me.HBT_1.IsInProgress Then
                    Me.m_SupressErrorMessage = True ' no error message by user request
                    Me.HBT_1.TerminateJob()
                End If

                If m_ActualState = eState.RECORDING_IN_PROGRESS Or m_ActualState = eState.UPLOADING_IN_PROGRESS Then
                    ' Cancelling on the recording or uploading page writes argument 21 to the
                    ' device.
                    Me.WriteToDevice(Me.FunctionArguments(21))
                End If
                If m_ActualState = eState.UP_DOWN_AT_START Then
                    ' Clearing the flag before aborting stops a late 100 percent callback from
                    ' jumping to INFO_2.
                    m_ServeEvent_ProgressPercentEqual_100 = False
                    Me.ICommunication.abortAllAsync()
                    Me.State = 0
                End If

                ' Restores the initial value of every parameter on every page before reporting
                ' TerminateCancel.
                For Each StateInfo In m_ActualStateInfo
                    If StateInfo.Prm Is Nothing Then
                    Else
                        For Each SingleParam In StateInfo.Prm
                            With Me.FunctionArguments(SingleParam.ArgIndex)
                                .Value = SingleParam.InitialValue
                            End With
                        Next
                    End If
                Next
                m_ActualState = eState.INITIAL
                Me.UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                Me.UpdateGUI(False)

                Exit Sub
            End If

            If m_SetupMode = 0 Then
            Else
                If m_ActualState = eState.INITIAL Then
                    If a_ButtonTag = "Next" Then
                        With Me.Translator
                            ' In setup mode, Next on the start page asks for confirmation with No
                            ' as the default. Answering No ends the method with TerminateFinish.
                            If Me.AppEnvironment.ShowMessage(.GetEntry("msg_ES_ShallBeRecorded"), .GetEntry("Ctrl_EmptySpectrumSetup"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                Me.UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                                Exit Sub
                            End If
                        End With
                    End If
                End If
            End If

            ' An empty communication item on argument 1 counts as no device connected, which
            ' returns the wizard to the start page.
            If Me.FunctionArguments(1).CommunicationItem = "" Then
                title = Me.Translator.GetEntry("Ctrl_EmptySpectrumSetup")
                msg = Me.Translator.GetEntry("msg_DeviceIsNotConnected")
                Me.AppEnvironment.ShowMessage(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                If a_NewState = 0 Then
                Else
                    Me.State = 0
                End If
                m_ActualState = eState.INITIAL
                Me.UpdateGUI(True)
                Exit Sub
            End If

            ' Back only resets the displayed state to the current page and exits, so it never
            ' changes m_ActualState.
            If a_ButtonTag = "Back" Then
                Me.State = m_ActualState
                Exit Sub
            End If

            If a_ButtonTag = "Next" Then
                ' Next is refused while any parameter on the current page is flagged invalid.
                If Not ActualState.Prm Is Nothing Then
                    For Each SingleParam In ActualState.Prm
                        If SingleParam.PrmInvalid Then
                            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_InvalidParameter"), Me.Translator.GetEntry("Ctrl_EmptySpectrumSetup"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Me.State = m_ActualState
                            Exit Sub
                        End If
                    Next
                End If
            End If
            ' Performs the action for the page being left. Some branches override a_NewState
            ' before it is committed.
            Select Case m_ActualState
                Case eState.INITIAL
                    Me.rbWithoutUpDownloading.Checked = False
                    Me.rbWithUploading.Checked = False
                    Me.rbWithDownloading.Checked = False

                Case eState.SELECT_ACTION
                    If a_ButtonTag = "Next" Then
                        If Me.rbWithoutUpDownloading.Checked Then
                            ' Without a transfer the wizard jumps straight to INFO_2. An upload or
                            ' download keeps the proposed state, and the progress delegate later
                            ' moves to INFO_2.
                            a_NewState = eState.INFO_2
                            Me.State = eState.INFO_2
                        ElseIf Me.rbWithUploading.Checked Then
                            Me.UploadConfigData()
                        Else
                            Me.DownloadConfigData()
                        End If
                    End If

                Case eState.UP_DOWN_AT_START

                Case eState.TANK_STATUS


                Case eState.INFO_2

                Case eState.RECORDING_MODE
                    If a_ButtonTag = "Next" Then
                        ' Recording mode value 2 reads the distance first and goes on to the
                        ' partial-distance page. Any other mode jumps directly to recording, and
                        ' Me.State is set before the write starts.
                        If Me.FunctionArguments(3).IntValue = 2 Then
                            Me.StartReadingDistance()
                        Else
                            a_NewState = eState.RECORDING_IN_PROGRESS
                            Me.State = a_NewState
                            Me.StartSpectrumRecording()
                        End If

                    End If

                Case eState.PARTIAL_DISTANCE
                    If a_ButtonTag = "Next" Then
                        Me.StartSpectrumRecording()
                    End If

                Case eState.RECORDING_IN_PROGRESS
                    If m_RecordingFailed Then
                    Else
                        If a_ButtonTag = "Next" Then
                            ' Next on the recorded page starts the spectrum port read unless
                            ' recording failed.
                            Me.InitReadingFromPort(C_READ_PORT128)
                        End If
                    End If

                Case eState.UPLOADING_IN_PROGRESS
                    If m_UploadingFailed Then
                    Else
                        If a_ButtonTag = "Next" Then
                            ' Confirming locks the setup, stores the raw spectrum, writes argument
                            ' 13 to the device, sets argument 9 to "1", and reports each step as a
                            ' standard update.
                            m_DoNotExecuteSetupAnyMore = True

                            Me.FunctionArguments(C_ES_RAW_DATA).Value = m_ES_RAW_DATA
                            Me.UpdateDB(False, CLibTypes.eMethodUpdateInfo.StandardUpdate)
                            Me.WriteToDevice(Me.FunctionArguments(13))

                            Me.FunctionArguments(9).Value = "1"
                            Me.UpdateDB(False, CLibTypes.eMethodUpdateInfo.StandardUpdate)
                        End If
                    End If

                Case eState.STORE_SPECTRUM
            End Select
            ' Commits the new page and redraws it.
            m_ActualState = a_NewState
            Me.UpdateGUI(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The cached timestamps overwrite the arguments before the base class passes the data on, so
    ''' only completed transfers change them.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Me.FunctionArguments(C_LastUploadTime).Value = m_LastUploadingTime
        Me.FunctionArguments(C_LastDownloadTime).Value = m_LastDownloadingTime

        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub

    ''' <summary>
    ''' Redraws so the page reflects what the base class just exchanged.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        Me.UpdateGUI(True)
    End Sub

#End Region

#Region " HBT_Job "

    ''' <summary>
    ''' Acts only when this page started the read, i.e. m_DisconnectParentComm is True. On success
    ''' the block is parsed according to m_ActualSubState. A parse failure, or any reason other than
    ''' success, shows a message (unless suppressed or requested by the user) and resets the wizard
    ''' to the start page.
    ''' </summary>
    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        Dim title As String, msg As String
        Dim rb As CRecordsDataBlock
        Dim RawData As String
        Dim Ok As Boolean

        title = Me.Translator.GetEntry("Ctrl_EmptySpectrumSetup")
        msg = Me.Translator.GetEntry("msg_HartBlockTransferError")
        rb = New CRecordsDataBlock
        Ok = True

        If m_DisconnectParentComm = False Then

        Else
            Me.HBT_1.Visible = False
            Me.SetButtonState(True, True)

            If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
                RawData = Me.HBT_1.ExtractedData
                Select Case m_ActualSubState
                    Case C_READ_PORT130
                        rb.Init(CRecordsDataBlock.eBlockID.AnalisisData, Date.Now, RawData)
                        ' Or evaluates every operand, so both GetBlockData calls run even when the
                        ' block is invalid.
                        If rb.IsBlockInvalid Or rb.GetBlockData(m_NumData) = False Or rb.GetBlockData(m_AnSig) = False Then
                            msg = Me.Translator.GetEntry("msg_AnalysisDataFailed")
                            Ok = False
                        Else
                            ' This path closes the transfer control before drawing.
                            ' DisplaySpectrum draws from m_EmptySpect, not from the analysis
                            ' structures.
                            Me.HBT_1.Close()
                            Me.DisplaySpectrum()
                            Ok = True
                        End If

                    Case C_READ_PORT128
                        rb.Init(CRecordsDataBlock.eBlockID.EmptySpectrumData, Date.Now, RawData)
                        If rb.IsBlockInvalid Or rb.GetBlockData(m_EmptySpect) = False Then
                            msg = Me.Translator.GetEntry("msg_ES_UploadFailed")
                            Ok = False
                        Else
                            ' The raw text is kept so that confirming on the uploading page can
                            ' store it.
                            m_ES_RAW_DATA = RawData
                            Me.DisplaySpectrum()
                            Ok = True
                        End If

                    Case Else
                End Select

            End If

            ' Ok with Success needs nothing more. Ok with another reason, or a failed parse,
            ' resets to INITIAL. Communication is aborted only when the message is not suppressed.
            If Ok Then
                If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
                Else
                    If m_SupressErrorMessage Then
                    Else
                        ' A user-requested stop aborts communication without a message.
                        If a_Reason = CHartBlockTransfer.eJobFinishedReason.UserRequest Then
                        Else
                            Me.AppEnvironment.ShowMessage(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        End If
                        Me.AppEnvironment.Communication.abortAllAsync()
                    End If

                    Me.State = 0
                    m_ActualState = eState.INITIAL
                    Me.UpdateGUI(True)
                End If
            Else
                If m_SupressErrorMessage Then
                Else
                    Me.AppEnvironment.ShowMessage(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.AppEnvironment.Communication.abortAllAsync()
                End If

                Me.State = 0
                m_ActualState = eState.INITIAL
                Me.UpdateGUI(True)
            End If
            ' Hands communication events back to the base class once the result has been handled.
            m_DisconnectParentComm = False
        End If
    End Sub

    ''' <summary>
    ''' Prepares HBT_1 and starts either the analysis read (0) or the spectrum read (1). The
    ''' sub-state is recorded and Next disabled only when the read actually started. Any other
    ''' selector returns False and hides the control.
    ''' </summary>
    Private Function InitReadingFromPort(ByVal a_what As Integer) As Boolean
        Dim Rtrn As Boolean = False
        m_SupressErrorMessage = False
        m_DisconnectParentComm = True

        With Me.HBT_1
            .Init(Me.FunctionArguments, Me.AppEnvironment, C_eBlockTransfer)

            Select Case a_what
                Case 0
                    .lblInfo.Text = Me.Translator.GetEntry("txt_ES_ReadAnalysisData")
                    Rtrn = Me.HBT_1.ReadPort130(C_ePort130, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)

                Case 1
                    .lblInfo.Text = Me.Translator.GetEntry("txt_ES_ReadSpectrumCmpx")
                    Rtrn = Me.HBT_1.ReadPort128(C_ePort128_129, CByte(0), CByte(0), m_TelDataLen)
            End Select
            If Rtrn = True Then
                m_ActualSubState = a_what
                .Visible = True

                Me.SetButtonState(False, True)
            Else
                .Visible = False
            End If
        End With

        Return Rtrn
    End Function

#End Region

#Region " SetButtonState() "

    ''' <summary>
    ''' The Back button is not touched here; UpdateGUI controls it.
    ''' </summary>
    Private Sub SetButtonState(ByVal a_NextEnable As Boolean, ByVal a_CancelEnable As Boolean)
        With Me.CJaldetoProgressBar1
            .NextButtonEnabled = a_NextEnable
            .CancelButtonEnabled = a_CancelEnable
        End With
    End Sub
#End Region

#Region " ReadFromDevice / WriteToDevice "

    ''' <summary>
    ''' All four Start*Action wrappers disable Next, set Cancel as requested and clear the error
    ''' flag before the base read or write, so a stale error never colours the next result.
    ''' </summary>
    Private Sub StartReadAction(ByVal a_args As IFunctionArgument, ByVal a_CancelEnable As Boolean)
        Me.SetButtonState(False, a_CancelEnable)
        m_CommunicationError = False
        Me.ReadFromDevice(a_args)
    End Sub
    Private Sub StartReadAction(ByVal a_args() As IFunctionArgument, ByVal a_CancelEnable As Boolean)
        Me.SetButtonState(False, a_CancelEnable)
        m_CommunicationError = False
        Me.ReadFromDevice(a_args)
    End Sub
    Private Sub StartWriteAction(ByVal a_args As IFunctionArgument, ByVal a_CancelEnable As Boolean)
        Me.SetButtonState(False, a_CancelEnable)
        m_CommunicationError = False
        Me.WriteToDevice(a_args)
    End Sub
    Private Sub StartWriteAction(ByVal a_args() As IFunctionArgument, ByVal a_CancelEnable As Boolean)
        Me.SetButtonState(False, a_CancelEnable)
        m_CommunicationError = False
        Me.WriteToDevice(a_args)
    End Sub

    Private Function GetPrmsForAction(ByVal a_1 As Integer) As IFunctionArgument
        Dim EffArgs As IFunctionArgument
        EffArgs = Me.FunctionArguments(a_1)

        Return EffArgs
    End Function
    ''' <summary>
    ''' Packs the given argument indices, in order, into a new array for one device transaction.
    ''' </summary>
    Private Function GetPrmsForAction(ByVal a_1 As Integer, ByVal a_2 As Integer) As IFunctionArgument()
        Dim EffArgs() As IFunctionArgument
        ReDim EffArgs(1)
        EffArgs(0) = Me.FunctionArguments(a_1)
        EffArgs(1) = Me.FunctionArguments(a_2)

        Return EffArgs
    End Function
    Private Function GetPrmsForAction(ByVal a_1 As Integer, ByVal a_2 As Integer, ByVal a_3 As Integer) As IFunctionArgument()
        Dim EffArgs() As IFunctionArgument
        ReDim EffArgs(2)
        EffArgs(0) = Me.FunctionArguments(a_1)
        EffArgs(1) = Me.FunctionArguments(a_2)
        EffArgs(2) = Me.FunctionArguments(a_3)

        Return EffArgs
    End Function
    ''' <summary>
    ''' Resets the recording flags and sets sub-state 0 so that the first completion is recognised
    ''' as the trigger write. It then writes arguments 20, 2 and 7 with Cancel enabled.
    ''' </summary>
    Private Sub StartSpectrumRecording()
        m_RecordingFailed = False
        m_CyclicUpdate = True
        m_ActualSubState = 0

        Me.HBT_1.Visible = True
        ' The bar starts full (200 of 200) until the first poll result arrives.
        Me.HBT_1.ProgBar.SetValue(200, 200, 0)
        Me.HBT_1.lblInfo.Text = Me.Translator.GetEntry("txt_ES_RecordingSpectrum")
        Me.StartWriteAction(Me.GetPrmsForAction(20, 2, 7), True)
    End Sub

    ''' <summary>
    ''' Disables the whole form until a communication callback re-enables it, then reads argument 8
    ''' with Cancel disabled.
    ''' </summary>
    Private Sub StartReadingDistance()
        Me.Enabled = False
        Me.StartReadAction(Me.GetPrmsForAction(8), False)
    End Sub

    ''' <summary>
    ''' Both overloads clear the write-protect flag before every write, including the one issued by
    ''' Cancel.
    ''' </summary>
    Protected Overloads Overrides Sub WriteToDevice(ByVal a_args() As IFunctionArgument)
        m_DeviceInWriteProtectMode = False
        MyBase.WriteToDevice(a_args)
    End Sub
    Protected Overloads Overrides Sub WriteToDevice(ByVal a_args As IFunctionArgument)
        m_DeviceInWriteProtectMode = False
        MyBase.WriteToDevice(a_args)
    End Sub

    ''' <summary>
    ''' Receives progress from the complete-device upload or download. An error message shows the
    ''' error, rolls the cached timestamp back to the argument's value and cancels the wizard.
    ''' Reaching 100 percent moves once to INFO_2 and records a new timestamp.
    ''' </summary>
    Public Sub UpDownLoad_ProcessDelegate(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)
        Dim now2 As Date
        Dim n As String
        If a_strErrorMsg <> "" Then
            'Error Message 
            With Me.Translator
                Me.AppEnvironment.ShowMessage(a_strErrorMsg, .GetEntry("Ctrl_EmptySpectrumSetup"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End With
            If m_CompleteUploading = True Then m_LastUploadingTime = Me.FunctionArguments(C_LastUploadTime).Value Else m_LastDownloadingTime = Me.FunctionArguments(C_LastDownloadTime).Value
            Me.SetState("Cancel", 0)
            Exit Sub
        End If
        ' The bar is updated before the 100 percent check, so the final value is shown as well.
        Me.UpDownLoadProgBar.Value = a_nProgressPercent

        If a_nProgressPercent >= 100 Then
            If m_ServeEvent_ProgressPercentEqual_100 = True Then
                m_ServeEvent_ProgressPercentEqual_100 = False
                m_ActualState = eState.INFO_2
                Me.State = m_ActualState

                now2 = Date.Now
                ' The RFC1123 pattern with the invariant culture gives the same English day and
                ' month names whatever the UI language.
                n = now2.ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture)
                If m_CompleteUploading = True Then m_LastUploadingTime = n Else m_LastDownloadingTime = n

                Me.SetButtonState(True, True)
                Me.UpdateGUI(True)
            End If
        End If

    End Sub

    'Read complete device for upload
    Public Sub UploadConfigData()
        ' Next is disabled during the transfer. The flag is set before the read starts so that its
        ' 100 percent callback is handled.
        Me.SetButtonState(False, True)

        Me.UpDownLoadProgBar.SetValue(0, 0, 100)

        m_ServeEvent_ProgressPercentEqual_100 = True
        m_CompleteUploading = True
        Me.ICommunication.readCompleteDeviceAsync(AddressOf Me.UpDownLoad_ProcessDelegate)
    End Sub

    'write configdata for download
    Public Sub DownloadConfigData()
        ' Same sequence as the upload, except that m_CompleteUploading is False so that the
        ' download timestamp is the one updated.
        Me.SetButtonState(False, True)

        Me.UpDownLoadProgBar.SetValue(0, 0, 100)

        m_ServeEvent_ProgressPercentEqual_100 = True
        m_CompleteUploading = False
        Me.ICommunication.writeCompleteDeviceAsync(AddressOf Me.UpDownLoad_ProcessDelegate)
    End Sub
#End Region

End Class
