''' <summary>
''' Reads an empty spectrum from the connected device through the HBT_1 block transfer control,
''' shows it in a spectrum chart, and writes the stored spectrum back. The spectrum is a raw string
''' kept in function argument 28 and mirrored in m_ES_DTMRawData; the constructor and a successful
''' upload decode it for display, and a download sends it with WritePort129. m_ActualState records
''' which transfer is running: the click handlers set it only when a transfer starts, and
''' JobFinished sets it back to NoAction. SetButtonsState works out button enablement from that
''' state, the communication item of argument 0 and whether raw data exists, so it runs after each
''' state change.
''' </summary>
Public Class CUpDownEmptySpectrum
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "Constants"
    ''' <summary>
    ''' First argument to both ReadPort128 and WritePort129, so upload and download use the same
    ''' value.
    ''' </summary>
    Private Const C_ePort128_129 As Int32 = 12
    Private Const C_ePort130 As Int32 = 29
    ''' <summary>
    ''' Index into the function arguments that gives the maximum telegram length.
    ''' </summary>
    Private Const C_MaxTelDataLength As Int32 = 35
    ''' <summary>
    ''' Index of the function argument passed to WriteToDevice after a successful download.
    ''' </summary>
    Private Const C_StoreEmptySpectrum As Int32 = 36


    Private Const C_Upload_ND_1_StartOffset As Integer = 8
    Private Const C_Upload_ND_1_BytesCnt As Integer = 2

    ''' <summary>
    ''' Block size requested from ReadPort130 when analysis data is read.
    ''' </summary>
    Private Const SIZE_ANALYSIS_BLOCK As Int32 = 1190

    Private Const C_ND_gloWarning As Int32 = 0
#End Region

#Region "Local types"
    Friend Structure T_EmptySpectrumHeader
        Dim TotalSize As Int32
        Dim Source As Byte
        Dim Type As Byte
        Dim Recording As Byte
        Dim Gain As Byte
        Dim SpectraOptions As Int32
        Dim Range As Single
        Dim DistanceMin As Single
        Dim DistanceMax As Single
        Dim PointsNum As Int32
        Dim SpectrumSize As Int32
    End Structure

    ''' <summary>
    ''' Any value other than NoAction means a transfer job is running, which locks Upload and
    ''' Download and enables Cancel.
    ''' </summary>
    Private Enum eState
        NoAction = 0
        Upload_ES_Absolute = 1
        Upload_ES_Complex = 2
        Upload_AnalysisData = 3
        Download_ES = 4
    End Enum

#End Region

#Region "Variables"
    Private m_RC As New CRawConv
    Private m_SpectrumHeader As T_EmptySpectrumHeader
    ''' <summary>
    ''' Raw spectrum string from argument 28. When it is empty the chart is hidden and Download
    ''' stays disabled.
    ''' </summary>
    Private m_ES_DTMRawData As String

    ''' <summary>
    ''' Close asks the user for confirmation while this is not NoAction.
    ''' </summary>
    Private m_ActualState As eState = eState.NoAction
    ''' <summary>
    ''' Passed as the last argument to every HBT_1 read and write call.
    ''' </summary>
    Private m_TelDataLen As Byte


#End Region

#Region "Constructors"
    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(Me.AppEnvironment.AppPath) = JALDETO.GUI.eStyleGuide.WindowsXP Then
            Me.BackColor = Color.FromKnownColor(KnownColor.Control)
            Me.lblHeader.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
            Me.Label2.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
            Me.btnUpload.StyleGuide = JALDETO.GUI.eStyleGuide.WindowsXP
            Me.btnDownload.StyleGuide = JALDETO.GUI.eStyleGuide.WindowsXP
            Me.btnCancel.StyleGuide = JALDETO.GUI.eStyleGuide.WindowsXP
            Me.Translator.RegisterCtrl(Me.btnUpload)
            Me.Translator.RegisterCtrl(Me.btnDownload)
            Me.Translator.RegisterCtrl(Me.btnCancel)
        End If

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' HBT_1 must be initialised with the arguments before any transfer, and each button
        ' handler does this again before it starts a job.
        HBT_1.Init(a_args, a_env, 0)

        ' The integer is turned into text and then implicitly converted back to Byte on
        ' assignment.
        m_TelDataLen = a_args(C_MaxTelDataLength).IntValue.ToString

        'Get Empty spectrum from DTM
        m_ES_DTMRawData = a_args(28).Value
        ' Stored data is decoded and drawn at once. Otherwise the chart stays hidden until an
        ' upload succeeds.
        If m_ES_DTMRawData <> "" Then
            Me.ctlSpectrumDisplay.Visible = True
            DisplaySpectrum()
        Else
            Me.ctlSpectrumDisplay.Visible = False
        End If


        SetLanguage(a_env.Language)


        SetButtonsState()

        ' With no communication item, SetButtonsState above has already disabled Upload and
        ' Download; the whole form is then disabled after the message.
        If a_args(0).CommunicationItem = "" Then
            a_env.ShowMessage(Me.Translator.GetEntry("msg_DeviceIsNotConnected"), Me.lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Builds only the controls; none of the argument, translator or HBT_1 setup runs here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub
#End Region


    ''' <summary>
    ''' Returns False and keeps the form open when the user declines. Otherwise it cancels the
    ''' running job and aborts asynchronous communication before closing HBT_1 and disposing.
    ''' </summary>
    Public Overrides Function Close() As Boolean

        Dim l_Caption As String = Me.Translator.GetEntry("UpDownES_Header")
        If (m_ActualState <> eState.NoAction) Then
            Dim l_Message As String = Me.Translator.GetEntry("msg_AskTerminateAction")
            If (Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No) Then
                Return False
            End If
            HBT_1.CancelJob(CHartBlockTransfer.eJobFinishedReason.UserRequest)
            Me.AppEnvironment.Communication.abortAllAsync()
        End If
        HBT_1.Close()
        Dispose(True)
        Return MyBase.Close()
    End Function

    ''' <summary>
    ''' Any exception is swallowed. The transfer caption is refreshed so a running job shows its
    ''' text in the new language.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            With Me.Translator
                Me.lblHeader.Text = "  " + .GetEntry("UpDownES_Header")
                Me.btnUpload.Text = .GetEntry("btn_UploadES")
                Me.btnDownload.Text = .GetEntry("btn_DownloadES")
                Me.btnCancel.Text = .GetEntry("btn_CancelES")

                SetActionText(m_ActualState)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' NoAction and Upload_ES_Absolute both fall into Case Else and get the absolute-read text.
    ''' </summary>
    Private Sub SetActionText(ByVal a_State As eState)
        Dim l_Text As String

        Select Case a_State
            Case eState.Download_ES
                l_Text = "txt_ES_WriteSpectrum"
            Case eState.Upload_ES_Complex
                l_Text = "txt_ES_ReadSpectrumCmpx"
            Case eState.Upload_AnalysisData
                l_Text = "txt_ES_ReadAnalysisData"
            Case Else
                l_Text = "txt_ES_ReadSpectrumAbs"
        End Select

        HBT_1.TransferText = Me.Translator.GetEntry(l_Text)
    End Sub

    ''' <summary>
    ''' Starts the read for the requested state. m_ActualState changes only when the start call
    ''' returns True; NoAction performs no call, so l_ResultOK stays True and the state becomes
    ''' NoAction.
    ''' </summary>
    Private Sub SetUploadingState(ByVal a_NewState As eState)
        Dim l_ResultOK As Boolean = True

        Select Case a_NewState
            Case eState.NoAction
            Case eState.Upload_ES_Absolute
                l_ResultOK = HBT_1.ReadPort128(C_ePort128_129, 0, 0, m_TelDataLen)
            Case eState.Upload_ES_Complex
                l_ResultOK = HBT_1.ReadPort128(C_ePort128_129, 0, 0, m_TelDataLen)
            Case eState.Upload_AnalysisData
                l_ResultOK = HBT_1.ReadPort130(C_ePort130, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
        End Select

        If Not l_ResultOK Then
            m_ActualState = eState.NoAction
            Me.AppEnvironment.ShowMessage("Uploading failed", "Up/Down Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Else
            m_ActualState = a_NewState
            SetActionText(m_ActualState)
            HBT_1.Visible = True
        End If

        SetButtonsState()
    End Sub

    Private Sub DisplaySpectrum()

        Dim l_ES As CDeviceTrendStructures.SEmptySpectrum

        Dim l_BlckData As New CRecordsDataBlock
        'Set dummy Date and time 
        l_BlckData.Init(CRecordsDataBlock.eBlockID.EmptySpectrumData, Date.Now, m_ES_DTMRawData)
        l_BlckData.GetBlockData(l_ES)

        Dim l_SpectrumOptions As CSpectrumDisplay.SSpectData
        l_SpectrumOptions.emptyGain = l_ES.Gain
        l_SpectrumOptions.actualGain = l_SpectrumOptions.emptyGain
        l_SpectrumOptions.nSpcVal = Integer.Parse(l_ES.NoOfPoints.ToString)
        ' Two DFT values per spectrum point; for example, 256 points give nDftVal 512.
        l_SpectrumOptions.nDftVal = l_SpectrumOptions.nSpcVal * 2
        Dim l_Signals As CSpectrumDisplay.SSpectSignals
        Dim l_SpectOpt As Integer = Integer.Parse(l_ES.SpectraOptions.ToString)
        ' The low four bits choose the window function, and bits 4–5 halve the signal count. For
        ' example, options &H23 give WinFunc 3, and because &H20 is set, nSigVal = 512 \ 2 = 256.
        l_SpectrumOptions.WinFunc = l_SpectOpt And &HF
        If (l_SpectOpt And &H30) <> 0 Then
            l_SpectrumOptions.nSigVal = l_SpectrumOptions.nDftVal \ 2
        Else
            l_SpectrumOptions.nSigVal = l_SpectrumOptions.nDftVal
        End If
        l_SpectrumOptions.PowerShiftOffset = 2


        ' Each two bytes form one Int16 in machine byte order, and an odd trailing byte is
        ' dropped. For example, 10 bytes give 5 values at indices 0–4.
        Dim l_Cnt As Integer = l_ES.EmptySpectrumData.Length \ 2
        ReDim l_Signals.espCmplx(l_Cnt - 1)
        For i As Integer = 0 To l_Cnt - 1
            l_Signals.espCmplx(i) = BitConverter.ToInt16(l_ES.EmptySpectrumData, i * 2)
        Next


        With Me.ctlSpectrumDisplay
            .SetXAxis(CSpectrumDisplay.EnXAxis.Indices)
            .DrawSpectrum(CSpectrumDisplay.EnSpectrumType.EmptySpectrum, l_SpectrumOptions, l_Signals)

            ' Reads back the Y values that DrawSpectrum placed in series index 1 and uses them to
            ' scale both Y axes.
            Dim l_Abs(.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.Length - 1) As Integer
            .C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1).Y.CopyTo(l_Abs, 0)
            Dim l_max As Integer = 0

            For Each li As Integer In l_Abs
                If (l_max < li) Then
                    l_max = li
                End If
            Next

            ' Adds ten percent headroom with integer division. A maximum of 250 becomes 275, but 5
            ' stays 5 because 5 \ 10 is 0. If no value is positive, the axes top out at 0.
            l_max += l_max \ 10

            .C1Chart1.ChartArea.AxisY.Max = l_max
            .C1Chart1.ChartArea.AxisY.ScrollBar.Max = l_max
            .C1Chart1.ChartArea.AxisY2.Max = l_max
            .C1Chart1.ChartArea.AxisY2.ScrollBar.Max = l_max

            .C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
            .C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1

            .Visible = True
        End With
    End Sub


    ''' <summary>
    ''' Always requests the complex empty spectrum and hides the old chart while the read runs.
    ''' </summary>
    Private Sub btnUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpload.Click

        Me.ctlSpectrumDisplay.Visible = False
        Me.btnUpload.Enabled = False
        HBT_1.Init(FunctionArguments, AppEnvironment, 0)

        Try
            SetUploadingState(eState.Upload_ES_Complex)

            SetButtonsState()
        Catch ex As Exception
            Me.AppEnvironment.ShowMessage("Exception - " & ex.Message, "Read Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub btnDownLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click

        Dim l_Caption As String = Me.Translator.GetEntry("UpDownES_Header")
        Dim l_Message As String = Me.Translator.GetEntry("msg_ES_AreYouSure")

        Dim l_ResultOK As Boolean = False

        ' Button2 (No) is the default, so the write happens only after an explicit Yes.
        If (Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
            Me.btnDownload.Enabled = False
            ' With no stored data no transfer is attempted, so l_ResultOK stays False and the
            ' failure message appears.
            If Not (m_ES_DTMRawData = "") Then
                HBT_1.Init(FunctionArguments, AppEnvironment, 0)
                l_ResultOK = HBT_1.WritePort129(C_ePort128_129, m_ES_DTMRawData, m_TelDataLen)
            End If

            If Not l_ResultOK Then
                m_ActualState = eState.NoAction
                Me.AppEnvironment.ShowMessage("Downloading failed", "Up/Down Empty Spectrum", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Else
                m_ActualState = eState.Download_ES
                SetActionText(m_ActualState)
                HBT_1.Visible = True
            End If

            SetButtonsState()
        End If
    End Sub

    ''' <summary>
    ''' Only stops the job; the state and buttons are reset in JobFinished.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.btnCancel.Enabled = False
        HBT_1.TerminateJob()
    End Sub


    ''' <summary>
    ''' Runs when HBT_1 finishes a job. It branches on the finish reason and on the state that
    ''' started the job, and refreshes the buttons at the end.
    ''' </summary>
    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        Dim l_Arg As MIDETRA.DTM.PrivateFunctions.IFunctionArgument
        Dim l_Caption As String = Me.Translator.GetEntry("UpDownES_Header")
        Dim l_Message As String = Me.Translator.GetEntry("msg_ES_UpOrDownloadFailed")

        HBT_1.Visible = False
        If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
            Select Case m_ActualState
                Case eState.NoAction

                Case eState.Download_ES
                    l_Message = Me.Translator.GetEntry("msg_ES_Downloaded")
                    Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' The state is cleared before WriteToDevice is given argument 36.
                    m_ActualState = eState.NoAction
                    WriteToDevice(Me.FunctionArguments(C_StoreEmptySpectrum))

                Case eState.Upload_ES_Complex
                    Dim l_ES As CHartBlockTransfer.T_EmptySpectrum
                    Dim l_ES_RawToSave As String = HBT_1.ExtractedData
                    Dim l_ES_Test As CHartBlockTransfer.eESDataTest
                    ' GetES checks the uploaded data. Only ES_Correct lets the user keep it.
                    l_ES_Test = HBT_1.GetES(l_ES, l_ES_RawToSave)
                    If l_ES_Test = CHartBlockTransfer.eESDataTest.ES_Correct Then
                        l_Message = Me.Translator.GetEntry("msg_ES_Uploaded")
                        If (Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
                            ' The new spectrum is written to argument 28 and announced with
                            ' RaiseUpdateDataEvent before the local copy is replaced and redrawn.
                            l_Arg = Me.FunctionArguments(28)
                            l_Arg.Value = l_ES_RawToSave
                            RaiseUpdateDataEvent()

                            m_ES_DTMRawData = l_ES_RawToSave
                            If Not (m_ES_DTMRawData = "") Then
                                Me.ctlSpectrumDisplay.Visible = True
                                DisplaySpectrum()
                            End If
                        End If
                    Else    'Receved ES is not correct: 
                        l_Message = Me.Translator.GetEntry("msg_ES_UploadedBad")
                        Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If

                    ' Cleared whether or not the user chose to keep the spectrum.
                    m_ActualState = eState.NoAction
            End Select
        Else
            m_ActualState = eState.NoAction
            ' A user cancel shows no message box here; any other failure reason shows the generic
            ' failure message.
            If a_Reason = CHartBlockTransfer.eJobFinishedReason.UserRequest Then
                'Don't show error message, show it by CHartBlockTransfer to show error bar on the end of progress bar
            Else
                Me.AppEnvironment.ShowMessage(l_Message, l_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            ' Every unsuccessful finish aborts pending asynchronous communication.
            Me.AppEnvironment.Communication.abortAllAsync()
        End If
        SetButtonsState()
    End Sub

    ''' <summary>
    ''' Upload needs only a communication item. Download also needs stored raw data. Cancel is
    ''' enabled only while a job runs.
    ''' </summary>
    Private Sub SetButtonsState()

        Dim l_CommItem As Boolean = Not (FunctionArguments(0).CommunicationItem = "")

        If (m_ActualState = eState.NoAction) Then
            Me.btnUpload.Enabled = l_CommItem
            Me.btnDownload.Enabled = l_CommItem And Not (m_ES_DTMRawData = "")
            Me.btnCancel.Enabled = False
        Else
            Me.btnUpload.Enabled = False
            Me.btnDownload.Enabled = False
            Me.btnCancel.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Reloads the raw data from argument 28 after an external update so that Download enablement
    ''' matches it. The chart is not redrawn here.
    ''' </summary>
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        m_ES_DTMRawData = FunctionArguments(28).Value
        SetButtonsState()
    End Sub

    ''' <summary>
    ''' Only the buttons are refreshed; the local raw data copy is left unchanged.
    ''' </summary>
    Private Sub DataFromExternalControlUpdated() Handles MyBase.UpdateDataFromExternalControlFinished
        SetButtonsState()
    End Sub

End Class
