Imports JALDETO.GUI
Imports PrFunc_ha45d001.LibTypesPublic

Partial Public Class CCalibrationPoint
#Region "  1. Declaration  "
  Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm


  Dim m_RC As New CRawConv
  Dim m_Caption As String
  Dim m_Message As String

  'Parameter
  Dim m_Prms() As CParameter
  Dim m_SrcRaiseUpdate As CParameter

  Const TOP_FOR_FIRST_PARAMETER As Integer = 120
  Const IDX_CMD_40_SET_VALUE As Integer = 0
  Const IDX_CMD_SAVE_CAL_VALUE As Integer = 2
  ''' <summary>
  ''' Sequence: INITIAL, SET_CAL_STATE, ENTER_NEW_VALUE, WRITE_NEW_VALUE, then back to
  ''' ENTER_NEW_VALUE; LEAVE_CAL_STATE leads back to INITIAL.
  ''' </summary>
  Const STATE_INITIAL As Integer = 0
  Const STATE_SET_CAL_STATE As Integer = 2
  Const STATE_ENTER_NEW_VALUE As Integer = 3
  Const STATE_WRITE_NEW_VALUE As Integer = 4
  Const STATE_LEAVE_CAL_STATE As Integer = 5
  Dim m_ActualState As Integer

#End Region ' Declaration

#Region " 2. Constructor/Destructor  "
  Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
    MyBase.New(a_args, a_env)

    m_Caption = Me.GetType().ToString() + "." + System.Reflection.MethodInfo.GetCurrentMethod().Name

    ReDim m_Prms(0)
    InitializeComponent()
    'register the language dictionary
    Translator.AddDictionaryFile("PrFunc_ha45d001")
    SetLanguage(a_env.Language)

    ' Location 0 is bound to function argument 2, the calibration value. m_Prms(0) is also the
    ' entry addressed by IDX_CMD_40_SET_VALUE.
    AddParameter(0, 2, eParameterType.Value)

    'hide value: will be set and calculated in background
    m_Prms(0).Visible = False

    ' change background for hidden controls
    lblHelp.SendToBack()

    ' The CV35 style guide replaces the designer's CV40 colours and button styles.
    If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(AppEnvironment.AppPath) = JALDETO.GUI.eStyleGuide.CV35 Then

      Me.BackColor = System.Drawing.SystemColors.Control
      Label1.BackColor = System.Drawing.SystemColors.ControlDark
      lblHeader.BackColor = System.Drawing.SystemColors.Control

      btnSetCalMode.StyleGuide = JALDETO.GUI.eStyleGuide.CV35
      btnStoreValue.StyleGuide = JALDETO.GUI.eStyleGuide.CV35
      btnExitCal.StyleGuide = JALDETO.GUI.eStyleGuide.CV35

      Translator.RegisterCtrl(btnSetCalMode)
      Translator.RegisterCtrl(btnStoreValue)
      Translator.RegisterCtrl(btnExitCal)

    End If

    ' An empty communication item means no device is connected, so the whole panel is disabled.
    ' DataToExternalControlUpdated checks this again.
    If (a_args(0).CommunicationItem = "") Then
      a_env.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
      Me.Enabled = False
    End If


    m_ActualState = STATE_INITIAL

    UpdateGUI()

  End Sub

  Public Sub New()
    m_Caption = Me.GetType().ToString() + "." + System.Reflection.MethodInfo.GetCurrentMethod().Name


    'This call is required by the Windows Form Designer.
    ReDim m_Prms(0)
    InitializeComponent()

    If Not m_Prms(0) Is Nothing Then
      m_Prms(0).TextBox1.Text = Me.FunctionArguments(2).DefaultValue
    End If


  End Sub

  'This procedure has sense e.g. if user clicks on Close button of Window or presses Alt+F4.
  'If Close is caused by .Close() the user already confirmed this action or it is programmatically executed independant of user.
  Public Overrides Function Close() As Boolean

    'Verify that current action is completed
    If m_ActualState <> STATE_INITIAL Then
      m_Message = Translator.GetEntry("msg_CurrentCalibrationInProgress")
      ' Any state other than STATE_INITIAL means calibration mode may still be active on the
      ' device. Answering No keeps the panel open.
      Dim dr As DialogResult = AppEnvironment.ShowMessage(Translator.GetEntry("msg_CurrentCalibrationInProgress"), lblHeader.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
      If dr = Windows.Forms.DialogResult.No Then
        Return False
      End If
    End If

    ' Handlers are detached so parameter changes no longer reach this panel after it closes.
    For Each Prm As CParameter In m_Prms
      RemoveHandler Prm.ValueChanged, AddressOf ValueChangedByUser
    Next

    Me.Dispose(True)
    Me.AppEnvironment = Nothing
    Return MyBase.Close()

  End Function

  Public Overrides Sub SetLanguage(ByVal a_lng As String)
    Try
      MyBase.SetLanguage(a_lng)

      With Translator

        'Set texts for class members
        Me.lblHeader.Text = "  " & .GetEntry("Ctrl_MethodCurrentCalibration")

        Me.btnSetCalMode.Text = .GetEntry("btn_SetCalMode")
        Me.btnStoreValue.Text = .GetEntry("btn_StoreCalibValue")
        Me.btnExitCal.Text = .GetEntry("btn_ExitCalibration")

        ' Help text changes only in STATE_INITIAL and STATE_ENTER_NEW_VALUE. Other states keep
        ' the previous text. The range is followed by " mA)".
        Select Case m_ActualState
          Case STATE_INITIAL
            lblHelp.Text = .GetEntry("txtCalibrationPoint_Initial") & " """ & Me.btnSetCalMode.Text & """"
          Case STATE_SET_CAL_STATE
          Case STATE_ENTER_NEW_VALUE
            lblHelp.Text = .GetEntry("txtCalibrationPoint_EnterValue") & Me.FunctionArguments(2).Range & " mA)" & _
                            .GetEntry("txtCalibrationPoint_PressButton") & " """ & Me.btnStoreValue.Text & """" & Chr(13) & Chr(10) & _
                            .GetEntry("txtCalibrationPoint_ExitCalibration") & " """ & Me.btnExitCal.Text & """"
          Case STATE_WRITE_NEW_VALUE
          Case STATE_LEAVE_CAL_STATE
        End Select

      End With

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Add 1 parameter to container. The textbox will fill the parent container.
  ''' </summary>
  ''' <param name="a_LocIdx">index in container for arranging</param>
  ''' <param name="a_argIdx">index of function argument of the parameter</param>
  ''' <param name="a_PrmType">Parameter class type.</param>
  Private Sub AddParameter(ByVal a_LocIdx As Integer, _
                           ByVal a_argIdx As Integer, _
                           ByVal a_PrmType As eParameterType)
    Try
      'Parameter
      m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, Me.AppEnvironment, Me.Translator, "%2.3lf")
      Me.Controls.Add(m_Prms(a_LocIdx))
      With m_Prms(a_LocIdx)
        .Left = 0
        ' Each location index moves the control down by one parameter height. Index 0 sits at
        ' Top = 120.
        .Top = TOP_FOR_FIRST_PARAMETER + .Height * a_LocIdx
        .Width = Me.Width
        AddHandler .ValueChanged, AddressOf ValueChangedByUser
      End With

    Catch ex As Exception
    End Try

  End Sub

  Private Sub UpdateGUI()


    For Each Prm As CParameter In m_Prms
      ' When a user edit caused the update, that parameter's text is not regenerated, so typed
      ' input is not overwritten.
      If Not m_SrcRaiseUpdate Is Nothing Then
        If m_SrcRaiseUpdate.ArgIndex = Prm.ArgIndex Then
          'No regeneration of text if raising text based control caused the update
          Prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, False)
        Else
          Prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment)
        End If
      Else
        Prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment)
      End If
    Next

    SetButtonState()

    'set parameters to be invisible
    Select Case m_ActualState
      ' The value field is shown in every state from STATE_ENTER_NEW_VALUE onward.
      Case STATE_INITIAL, STATE_SET_CAL_STATE
        ' no parameters
        m_Prms(IDX_CMD_40_SET_VALUE).Visible = False
      Case Else
        ' value required
        m_Prms(IDX_CMD_40_SET_VALUE).Visible = True
    End Select

    'update label text with factor
    SetLanguage(Me.AppEnvironment.Language)

    If Not m_SrcRaiseUpdate Is Nothing Then
      m_SrcRaiseUpdate.Focus()
    End If

  End Sub

  Private Sub WritePrmsToDevice(ByVal a_arg As MIDETRA.DTM.PrivateFunctions.IFunctionArgument)

    ' The panel stays disabled until CommTransactionsFinished or
    ' CommTransactionsFinishedWithError enables it again, so no second command can start during
    ' a write.
    Enabled = False
    WriteToDevice(a_arg)

  End Sub

  Private Sub WritePrmsToDevice(ByVal a_arg() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument)

    Enabled = False
    WriteToDevice(a_arg)

  End Sub

  ''' <summary>
  ''' Only STATE_INITIAL allows activation. Only STATE_ENTER_NEW_VALUE allows save and exit. All
  ''' other states lock every button while a write is pending.
  ''' </summary>
  Private Sub SetButtonState()

    Select Case m_ActualState
      Case STATE_INITIAL
        SetButtonState(True, False, False)
      Case STATE_ENTER_NEW_VALUE
        SetButtonState(False, True, True)
      Case Else
        SetButtonState(False, False, False)
    End Select

  End Sub

  Private Sub SetButtonState(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean)
    btnSetCalMode.Enabled = b1
    btnStoreValue.Enabled = b2
    btnExitCal.Enabled = b3
  End Sub

#End Region

#Region " 3. Event Handler "
  ''' <summary>
  ''' Handle Event if Device DTM informs GUI that the local data
  ''' have been updated by another access than by DTM. This is e.g.
  ''' the case by execution of Identify/Automatic Mapping.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub DataToExternalControlUpdated() Handles Me.UpdateDataToExternalControlFinished
    Me.Enabled = (Me.FunctionArguments(0).CommunicationItem <> "")
    UpdateGUI()
  End Sub

  ''' <summary>
  ''' Value has been changed by user. Prepare raising the datachanged event of DTM-Server.
  ''' </summary>
  ''' <param name="Sender">Parameter that invokes the changing.</param>
  ''' <param name="Val">New value</param>
  ''' <remarks></remarks>
  Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
    Try
      m_SrcRaiseUpdate = Sender
      Me.FunctionArguments(Sender.ArgIndex).Value = Val
      Me.RaiseUpdateDataEvent()
    Catch ex As Exception
    End Try
  End Sub
#End Region

#Region " 4. Control Event Handler "
  Private Sub btnSetCalMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetCalMode.Click

    ' Activate calibration mode with default current value
    If Me.FunctionArguments(2).DefaultValue = "4" Then
      Me.FunctionArguments(0).DoubleValue = 4
    ElseIf Me.FunctionArguments(2).DefaultValue = "20" Then
      Me.FunctionArguments(0).DoubleValue = 20
    Else
      Me.FunctionArguments(0).DoubleValue = 0
    End If

    ' The state must be set before the write, because the finish handlers branch on
    ' m_ActualState.
    m_ActualState = STATE_SET_CAL_STATE
    WritePrmsToDevice(Me.FunctionArguments(IDX_CMD_40_SET_VALUE))

    SetButtonState()
  End Sub

  Private Sub btnStoreValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStoreValue.Click

    ' For invalid input the state stays STATE_ENTER_NEW_VALUE and nothing is written.
    If Not m_Prms(0).PrmInvalid Then

      'refer new value
      Me.FunctionArguments(2).Value = m_Prms(0).Value

      m_ActualState = STATE_WRITE_NEW_VALUE
      WritePrmsToDevice(Me.FunctionArguments(IDX_CMD_SAVE_CAL_VALUE))

      SetButtonState()

    Else
      AppEnvironment.ShowMessage(Translator.GetEntry("msg_ParameterIsInvalid"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End If

  End Sub

  Private Sub btnExitCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitCal.Click

    ' switch off calibration mode with Current off
    Me.FunctionArguments(0).DoubleValue = 0

    m_ActualState = STATE_LEAVE_CAL_STATE
    WritePrmsToDevice(Me.FunctionArguments(0))
    SetButtonState()

  End Sub

#End Region

#Region " 5. Method Implemetation "
  ''' <summary>
  ''' Advances the calibration sequence once the device writes complete. Both setting the mode and
  ''' saving a value end in STATE_ENTER_NEW_VALUE, so the technician can save again or exit. Only
  ''' a finished exit returns to STATE_INITIAL.
  ''' </summary>
  Private Sub DeviceOperationFinished() Handles Me.CommTransactionsFinished

    Me.Enabled = True

    Select Case m_ActualState
      Case STATE_INITIAL

        ' nothing to handle...

      Case STATE_SET_CAL_STATE

        m_ActualState = STATE_ENTER_NEW_VALUE

      Case STATE_ENTER_NEW_VALUE

        ' nothing to handle...

      Case STATE_WRITE_NEW_VALUE

        m_ActualState = STATE_ENTER_NEW_VALUE

      Case STATE_LEAVE_CAL_STATE

        AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeIsOff"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        m_ActualState = STATE_INITIAL

    End Select

    UpdateGUI()
  End Sub

  ''' <summary>
  ''' A failed activation falls back to STATE_INITIAL. A failed save or a failed exit returns to
  ''' STATE_ENTER_NEW_VALUE, so the device is treated as still in calibration mode and Save and
  ''' Exit are enabled again.
  ''' </summary>
  Private Sub DeviceOperationFinishedWithError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles Me.CommTransactionsFinishedWithError

    Me.Enabled = True

    Select Case m_ActualState
      Case STATE_INITIAL

        ' nothing to handle...

      Case STATE_SET_CAL_STATE

        AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeSetFailed"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        m_ActualState = STATE_INITIAL

      Case STATE_ENTER_NEW_VALUE

        ' nothing to handle...

      Case STATE_WRITE_NEW_VALUE

        AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationValueSaveFailed"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        m_ActualState = STATE_ENTER_NEW_VALUE

      Case STATE_LEAVE_CAL_STATE

        AppEnvironment.ShowMessage(Translator.GetEntry("msg_CalibrationModeExitFailed"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        m_ActualState = STATE_ENTER_NEW_VALUE

    End Select


    UpdateGUI()
  End Sub
#End Region

End Class
