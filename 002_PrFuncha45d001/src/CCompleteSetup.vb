' Runs a four-step setup wizard: the progress bar's buttons move a state counter from 1 to 5, and
' Next creates the matching setup method's control from CMethods and hosts it inside this form.
' Each method gets a slice of this function's argument array, set by the offset and count in
' m_MethodInfo, with argument 0 as the execution-state slot. When a hosted control raises
' updateDataEvent, the handler reads argument 0, records a result for that method, closes the
' control and re-enters UpdateState, which redraws the four status pictures. Cancel resets the
' results and makes the values captured at construction be written back once no method is loaded.
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports JALDETO.SharedCode.FuncEnv

''' <summary>
''' Wizard host form; the state counter, the per-method results and the loaded child control are
''' kept in the fields below and changed only through UpdateState and the updateDataEvent handler.
''' </summary>
Public Class CCompleteSetup
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

#Region "Private Declarations"

    'OFFSET_PARAMATER
    Const OFFSET_PRM_1 = 1
    ''' <summary>
    ''' The argument array is split into consecutive blocks after the state slot at index 0: block 1
    ''' covers arguments 1 to 45 (offset 1, count 45).
    ''' </summary>
    Const PRM_NUM_1 = 45
    Const OFFSET_PRM_2 = PRM_NUM_1 + OFFSET_PRM_1
    Const PRM_NUM_2 = 33
    ''' <summary>
    ''' OFFSET_PRM_3 is 1 + 45 + 33 = 79; because PRM_NUM_3 is 0, block 3 is empty and OFFSET_PRM_4
    ''' is also 79.
    ''' </summary>
    Const OFFSET_PRM_3 = PRM_NUM_1 + PRM_NUM_2 + OFFSET_PRM_1
    Const PRM_NUM_3 = 0
    Const OFFSET_PRM_4 = PRM_NUM_1 + PRM_NUM_2 + PRM_NUM_3 + OFFSET_PRM_1
    Const PRM_NUM_4 = 60

    ''' <summary>
    ''' Current wizard step, kept in 1 to 5 by UpdateState; Close only succeeds while it is 1.
    ''' </summary>
    Private m_State As Integer

    ''' <summary>
    ''' One entry per eMethodNames value (bounds 0 to 3), indexed by the enum's integer value.
    ''' </summary>
    Private m_MethodInfo(3) As T_METHOD_INFO
    ''' <summary>
    ''' Meaningful only while m_ILoadedControl is not Nothing; selects the argument slice forwarded
    ''' to the child.
    ''' </summary>
    Private m_LoadedMethodName As eMethodNames

    ''' <summary>
    ''' Declared WithEvents so the child's updateDataEvent reaches
    ''' m_LoadedMethod_updateDataEventHandler.
    ''' </summary>
    Private WithEvents m_ILoadedControl As MIDETRA.DTM.PrivateFunctions.IExternGUIControl

    ''' <summary>
    ''' Snapshot of every argument's value and flags taken in PrivateInit; only Value is written
    ''' back on restore.
    ''' </summary>
    Private m_InitialValues() As T_INITIAL_VAL
    Private m_RestoreInitialValue As Boolean
    ''' <summary>
    ''' Set once Next arrives with new state 0 and never cleared in this class, so from then on
    ''' every UpdateState call disables Cancel and Next.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean = False

#End Region

#Region "Types"
    Private Structure T_INITIAL_VAL

        Dim Value As String
        Dim PrmFlags As TParameterFlags

    End Structure

    ''' <summary>
    ''' Indexes m_MethodInfo; the status picture order (Installation, EmptySpectrum, Conversion,
    ''' CurrentOutput) matches the enum values 0 to 3, but the argument block order does not.
    ''' </summary>
    Private Enum eMethodNames As Integer
        InstallationSetup = 0
        EmptySpectrumSetup = 1
        ConversionSetup = 2
        CurrentOutputSetup = 3
    End Enum

    ''' <summary>
    ''' Per-method result shown by the status pictures; GetFileImageName maps each value to an icon.
    ''' </summary>
    Private Enum eExecutionResult As Integer
        Initial = 0
        Success = 1
        Canceled = 2
        Failed = 3
        NotImplemented = 4
    End Enum

    ''' <summary>
    ''' Name repeats the array index so LoadMethod can select the factory; PrmOffset and PrmNum give
    ''' the argument slice.
    ''' </summary>
    Private Structure T_METHOD_INFO
        Dim Name As eMethodNames
        Dim PrmOffset As Integer
        Dim PrmNum As Integer
        Dim ExecutionResult As eExecutionResult
    End Structure
#End Region


#Region "Constructor"
    ''' <summary>
    ''' Only this constructor prepares the method table, the saved values and the initial state
    ''' through PrivateInit.
    ''' </summary>
    Public Sub New(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, _
                   ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.New(a_args, a_env)
        InitializeComponent()
        PrivateInit(a_args, a_env)
    End Sub

    ''' <summary>
    ''' Leaves m_MethodInfo at default values and no saved arguments.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing is refused while a step beyond the first is in progress; the user is informed and
    ''' False is returned so the caller keeps the form open.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dim Ret As Boolean = False

        ' Prevents close of the Method while executing
        If m_State = 1 Then
            Dispose(True)
            Ret = MyBase.Close()
        Else
            With Translator

                AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), _
                                           .GetEntry("Ctrl_CompleteSetup"), _
                                           MessageBoxButtons.OK, _
                                           MessageBoxIcon.Information, _
                                           MessageBoxDefaultButton.Button1)

            End With
            Ret = False
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' The hosted child is translated along with this form so both show the same language.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        MyBase.SetLanguage(a_lng)
        If Not m_ILoadedControl Is Nothing Then
            m_ILoadedControl.SetLanguage(a_lng)
        End If
    End Sub

    Private Sub PrivateInit(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, _
                            ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)

        ' The dictionary must be added before the labels are registered and SetLanguage is forced,
        ' so the first translation already finds its entries.
        Translator.AddDictionaryFile("PrFunc_ha45d001")

        Translator.RegisterCtrl(Label1)
        Translator.RegisterCtrl(Label2)
        Translator.RegisterCtrl(Label3)
        Translator.RegisterCtrl(Label4)

        ' Force Language 
        SetLanguage(a_env.Language)


        'Save Initial Values
        ReDim m_InitialValues(a_args.Length - 1)
        ' Copies each argument's value and flags in order, so index i in m_InitialValues matches
        ' FunctionArguments(i) on restore.
        For i As Integer = 0 To CInt(a_args.Length - 1)

            m_InitialValues(i).Value = a_args(i).Value
            m_InitialValues(i).PrmFlags = a_args(i).ParameterFlags
        Next
        m_RestoreInitialValue = False

        Dim i_methIdx As Integer

        'InstallationSetup
        i_methIdx = eMethodNames.InstallationSetup
        m_MethodInfo(i_methIdx).Name = eMethodNames.InstallationSetup
        m_MethodInfo(i_methIdx).PrmOffset = OFFSET_PRM_1
        m_MethodInfo(i_methIdx).PrmNum = PRM_NUM_1
        m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Initial

        'CurrentOutputSetup
        i_methIdx = eMethodNames.CurrentOutputSetup
        m_MethodInfo(i_methIdx).Name = eMethodNames.CurrentOutputSetup
        ' CurrentOutputSetup takes the second block (arguments 46 to 78) and EmptySpectrumSetup
        ' below takes the fourth (79 to 138), so the block number does not follow the enum order.
        m_MethodInfo(i_methIdx).PrmOffset = OFFSET_PRM_2
        m_MethodInfo(i_methIdx).PrmNum = PRM_NUM_2
        m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Initial


        'ConversionSetup
        i_methIdx = eMethodNames.ConversionSetup
        ' ConversionSetup has no arguments and no factory in LoadMethod, so it starts as
        ' NotImplemented and shows the red arrow icon.
        m_MethodInfo(i_methIdx).Name = eMethodNames.ConversionSetup
        m_MethodInfo(i_methIdx).PrmOffset = OFFSET_PRM_3
        m_MethodInfo(i_methIdx).PrmNum = PRM_NUM_3
        m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.NotImplemented

        'EmptySpectrumSetup
        i_methIdx = eMethodNames.EmptySpectrumSetup
        m_MethodInfo(i_methIdx).Name = eMethodNames.EmptySpectrumSetup
        m_MethodInfo(i_methIdx).PrmOffset = OFFSET_PRM_4
        m_MethodInfo(i_methIdx).PrmNum = PRM_NUM_4
        m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Initial


        ' State 0 is out of range, so UpdateState forces step 1 and shows only the first status
        ' picture.
        UpdateState("", 0)
    End Sub

    ''' <summary>
    ''' Each box gets its new image before the old one is disposed, so a box never shows a disposed
    ''' image; an exception stops the sequence, leaving the remaining boxes with their previous
    ''' images.
    ''' </summary>
    Private Sub LoadImages(ByVal f1 As String, ByVal f2 As String, ByVal f3 As String, ByVal f4 As String)
        Dim AppPath As String

        Try
            AppPath = AppEnvironment.AppPath & "\Resources\PrivateImages\"


            Dim OldImage1 As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = Image.FromFile(CStr(AppPath & f1).Replace("\", "/"))
            If (OldImage1 IsNot Nothing) Then OldImage1.Dispose()
            Dim OldImage2 As System.Drawing.Image = PictureBox2.Image
            PictureBox2.Image = Image.FromFile(CStr(AppPath & f2).Replace("\", "/"))
            If (OldImage2 IsNot Nothing) Then OldImage2.Dispose()
            Dim OldImage3 As System.Drawing.Image = PictureBox3.Image
            PictureBox3.Image = Image.FromFile(CStr(AppPath & f3).Replace("\", "/"))
            If (OldImage3 IsNot Nothing) Then OldImage3.Dispose()
            Dim OldImage4 As System.Drawing.Image = PictureBox4.Image
            PictureBox4.Image = Image.FromFile(CStr(AppPath & f4).Replace("\", "/"))
            If (OldImage4 IsNot Nothing) Then OldImage4.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a result to an icon path relative to the private images folder: Initial gives the
    ''' arrow, Success the hook, Canceled and Failed the red hook, NotImplemented the red arrow.
    ''' </summary>
    Private Function GetFileImageName(ByVal a_MethodResult As eExecutionResult) As String
        Const A_FILE_OFF = "Hook\hook_icon.bmp"
        Const A_FILE_ON = "Hook\navigationarrow.bmp"
        Const A_FILE_OFF_RED = "Hook\hook_iconRED.bmp"
        Const A_FILE_ON_RED = "Hook\navigationarrowRED.bmp"

        Dim Fon As String, Foff As String, FName As String

        Fon = A_FILE_ON
        Foff = A_FILE_OFF

        Select Case a_MethodResult
            Case eExecutionResult.Initial
                FName = Fon
            Case eExecutionResult.Success
                FName = Foff
            Case eExecutionResult.Canceled
                FName = A_FILE_OFF_RED
            Case eExecutionResult.Failed
                FName = A_FILE_OFF_RED
            Case eExecutionResult.NotImplemented
                FName = A_FILE_ON_RED
        End Select

        Return FName

    End Function

    ''' <summary>
    ''' Picture boxes 1 to 4 show the results of InstallationSetup, EmptySpectrumSetup,
    ''' ConversionSetup and CurrentOutputSetup in that order.
    ''' </summary>
    Private Sub SetImageForMethodsState(ByVal a_BaseState As Integer)


        Dim Fon1 As String
        Dim Fon2 As String
        Dim Fon3 As String
        Dim Fon4 As String

        Fon1 = GetFileImageName(m_MethodInfo(eMethodNames.InstallationSetup).ExecutionResult)

        Fon2 = GetFileImageName(m_MethodInfo(eMethodNames.EmptySpectrumSetup).ExecutionResult)

        Fon3 = GetFileImageName(m_MethodInfo(eMethodNames.ConversionSetup).ExecutionResult)

        Fon4 = GetFileImageName(m_MethodInfo(eMethodNames.CurrentOutputSetup).ExecutionResult)

        PictureBox1.Visible = False
        PictureBox2.Visible = False
        PictureBox3.Visible = False
        PictureBox4.Visible = False

        ' Step n shows the first n pictures, for example step 3 shows boxes 1 to 3; steps 4 and 5
        ' show all four, and any other value hides every box.
        Select Case a_BaseState
            Case 1

                PictureBox1.Visible = True

            Case 2

                PictureBox1.Visible = True
                PictureBox2.Visible = True

            Case 3

                PictureBox1.Visible = True
                PictureBox2.Visible = True
                PictureBox3.Visible = True

            Case 4, 5

                PictureBox1.Visible = True
                PictureBox2.Visible = True
                PictureBox3.Visible = True
                PictureBox4.Visible = True

        End Select

        LoadImages(Fon1, Fon2, Fon3, Fon4)

    End Sub

    ''' <summary>
    ''' Copies a_cnt entries from a_In starting at a_InOffset into a_Out starting at a_OutOffset;
    ''' a_Out must hold at least a_OutOffset + a_cnt entries.
    ''' </summary>
    Private Sub GetArguments(ByVal a_Out() As IFunctionArgument, ByVal a_OutOffset As Integer, _
                             ByVal a_In() As IFunctionArgument, ByVal a_InOffset As Integer, _
                             ByVal a_cnt As Integer)

        ' Slot 0 always carries the state argument of the source array, whatever the offsets.
        a_Out(0) = a_In(0)

        For i As Integer = 0 To a_cnt - 1
            a_Out(a_OutOffset + i) = a_In(a_InOffset + i)
        Next

    End Sub

    ''' <summary>
    ''' Replaces any hosted method with the requested one; if the current child refuses to close,
    ''' nothing is loaded and the old child stays.
    ''' </summary>
    Private Function LoadMethod(ByVal a_MethodName As eMethodNames) As Boolean

        Try
            If Not m_ILoadedControl Is Nothing Then

                ' Try last Close if something is left to do
                If m_ILoadedControl.Close() Then

                    Controls.Remove(m_ILoadedControl.ExternControl)

                Else
                    'Not Close till (m_ILoadedControl = Nothing)
                    Return False
                End If

            End If

            ' For CurrentOutputSetup, PrmNum 33 gives 34 entries: slot 0 plus arguments 46 to 78
            ' at positions 1 to 33.
            Dim i_methIdx As Integer = a_MethodName

            ' The bound is PrmNum, so this holds PrmNum + 1 entries: the state slot plus the
            ' method's block. For EmptySpectrumSetup that is 61 entries, filled from arguments 79
            ' to 138.
            Dim iargs(m_MethodInfo(i_methIdx).PrmNum) As IFunctionArgument


            GetArguments(iargs, 1, FunctionArguments, m_MethodInfo(i_methIdx).PrmOffset, m_MethodInfo(i_methIdx).PrmNum)
            ' Marks the state slot before the factory receives the slice.
            iargs(0).IntValue = 1




            ' ConversionSetup creates no control, so m_ILoadedControl stays Nothing and nothing is
            ' hosted for that step.
            Select Case m_MethodInfo(i_methIdx).Name
                Case eMethodNames.InstallationSetup
                    m_ILoadedControl = PrFunc_ha45d001.CMethods.InstallationSetup(iargs, AppEnvironment)
                Case eMethodNames.EmptySpectrumSetup
                    m_ILoadedControl = PrFunc_ha45d001.CMethods.EmptySpectrumSetup_2(iargs, AppEnvironment)
                Case eMethodNames.ConversionSetup
                Case eMethodNames.CurrentOutputSetup
                    m_ILoadedControl = PrFunc_ha45d001.CMethods.CurrentOutputSetup(iargs, AppEnvironment)
            End Select


            ' The form takes the child's size; the resulting Resize event then stretches the child
            ' back to the form's size.
            If Not m_ILoadedControl Is Nothing Then
                m_LoadedMethodName = a_MethodName
                With m_ILoadedControl
                    Me.Controls.Add(.ExternControl)
                    .ExternControl.BringToFront()
                    .ExternControl.Top = 0
                    .ExternControl.Left = 0
                    Me.Height = .ExternControl.Height
                    Me.Width = .ExternControl.Width
                End With
            End If


        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Keeps the hosted child anchored at the top left corner and filling the whole form.
    ''' </summary>
    Private Sub OnResizeEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Try

            If Not m_ILoadedControl Is Nothing Then
                With m_ILoadedControl
                    .ExternControl.Top = 0
                    .ExternControl.Left = 0
                    .ExternControl.Height = Me.Height
                    .ExternControl.Width = Me.Width

                End With
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called with the button's tag and the progress bar's new state; the Select below works on the
    ''' previous step in m_State, and the new state is stored only afterwards.
    ''' </summary>
    Private Sub UpdateState(ByVal ButtonTag As String, ByVal a_NewState As Integer)

        Try

            ' is the cancel pressed ?
            If ButtonTag = "Cancel" Then
                ' The restore flag is consumed in UpdateDataFromExternalControl once no child is
                ' loaded.
                m_RestoreInitialValue = True
                RaiseUpdateDataEvent()


                m_MethodInfo(eMethodNames.InstallationSetup).ExecutionResult = eExecutionResult.Initial
                m_MethodInfo(eMethodNames.EmptySpectrumSetup).ExecutionResult = eExecutionResult.Initial
                m_MethodInfo(eMethodNames.ConversionSetup).ExecutionResult = eExecutionResult.NotImplemented
                m_MethodInfo(eMethodNames.CurrentOutputSetup).ExecutionResult = eExecutionResult.Initial

            End If

            ' The tag is cleared so the Select below loads nothing for this call.
            If ButtonTag = "Next" And a_NewState = 0 Then
                m_DoNotExecuteSetupAnyMore = True
                ButtonTag = ""

                m_MethodInfo(eMethodNames.InstallationSetup).ExecutionResult = eExecutionResult.Initial
                m_MethodInfo(eMethodNames.EmptySpectrumSetup).ExecutionResult = eExecutionResult.Initial
                m_MethodInfo(eMethodNames.ConversionSetup).ExecutionResult = eExecutionResult.NotImplemented
                m_MethodInfo(eMethodNames.CurrentOutputSetup).ExecutionResult = eExecutionResult.Initial
            End If

            ' Values outside 1 to 5 restart the wizard at step 1, for example the initial call
            ' with 0.
            If ((a_NewState <= 0) Or (a_NewState > 5)) Then
                m_State = 1
                a_NewState = 1
            End If

            ' State is set to the previous step first; only the step 3 branch moves it on to the
            ' new value here.
            State = m_State
            CJaldetoProgressBar1.BackButtonEnabled = False
            CJaldetoProgressBar1.CancelButtonEnabled = True

            If m_DoNotExecuteSetupAnyMore Then
                CJaldetoProgressBar1.CancelButtonEnabled = False
                CJaldetoProgressBar1.NextButtonEnabled = False
            End If

            ' Example: Next pressed in step 2 with new state 3 loads EmptySpectrumSetup, then
            ' m_State becomes 3 and three pictures are shown.
            Select Case m_State

                Case 0

                    'Start the Method

                Case 1

                    CJaldetoProgressBar1.BackButtonEnabled = False
                    CJaldetoProgressBar1.CancelButtonEnabled = False

                    'Next to INSTALLATION
                    If ButtonTag = "Next" Then
                        LoadMethod(eMethodNames.InstallationSetup)
                    End If

                Case 2

                    If ButtonTag = "Next" Then

                        'Next to EMPTY SPETTRUM
                        LoadMethod(eMethodNames.EmptySpectrumSetup)

                    End If

                Case 3

                    ' Step 3 has no method to load, so it only refreshes the pictures and advances
                    ' State directly.
                    If ButtonTag = "Next" Then

                        'Next to CONVERSION
                        SetImageForMethodsState(a_NewState)
                        State = a_NewState

                    End If

                Case 4

                    If ButtonTag = "Next" Then

                        'Next o Last
                        LoadMethod(eMethodNames.CurrentOutputSetup)

                    End If

                Case 5

                    'Cancel function

            End Select

            ' Stored after any loading, so a handler that later decrements m_State counts from the
            ' new step.
            m_State = a_NewState

            'll Done

            SetImageForMethodsState(m_State)

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Events without a sending button are ignored; the button's Tag ("Next", "Cancel") decides the
    ''' action.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)

        Try

            If Sender Is Nothing Then
                Exit Sub
            End If

            Dim ButtonTag As String = Sender.Tag

            UpdateState(ButtonTag, a_NewState)

        Catch ex As Exception

        End Try

    End Sub


#Region "IExternGUIControl"

    ''' <summary>
    ''' The saved values are written back only after Cancel and only when no child is hosted; the
    ''' flag is cleared first so this happens once.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)

        'Is the last Method ?
        If (m_ILoadedControl Is Nothing) AndAlso m_RestoreInitialValue Then
            m_RestoreInitialValue = False

            Dim i As Integer

            ' Relies on a_args being as long as FunctionArguments and m_InitialValues.
            For i = 0 To CInt(a_args.Length - 1)

                FunctionArguments(i).Value = m_InitialValues(i).Value

            Next

        End If

        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub

    ''' <summary>
    ''' Passes the hosted method the same slice LoadMethod built: slot 0 plus its block of
    ''' arguments.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        If Not m_ILoadedControl Is Nothing Then

            Dim i_methIdx As Integer = m_LoadedMethodName

            Dim args(m_MethodInfo(i_methIdx).PrmNum) As IFunctionArgument

            GetArguments(args, 1, a_args, m_MethodInfo(i_methIdx).PrmOffset, m_MethodInfo(i_methIdx).PrmNum)

            m_ILoadedControl.UpdateDataToExternalControl(args, a_env)
        End If
    End Sub

    ''' <summary>
    ''' The child reports through the state slot, argument 0 of FunctionArguments.
    ''' </summary>
    Public Sub m_LoadedMethod_updateDataEventHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ILoadedControl.updateDataEvent
        Dim FuncExecState As Integer = FunctionArguments(0).IntValue
        ' A continuing action only passes the update on to this function's host; the child stays
        ' loaded and the step is unchanged.
        If FuncExecState = MIDETRA.DTM.PrivateFunctions.eFuncExecState.feContinueAction Then
            RaiseUpdateDataEvent()
            Exit Sub
        End If

        Dim i_methIdx As Integer = m_LoadedMethodName

        ' Any other state value leaves the recorded result unchanged but still closes the child.
        Select Case FuncExecState

            Case MIDETRA.DTM.PrivateFunctions.eFuncExecState.feSuccessfullStepDone
                m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Success

            Case MIDETRA.DTM.PrivateFunctions.eFuncExecState.feCancelDlg
                m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Initial
                ' Going back one step means the following UpdateState call reloads nothing and
                ' redraws the pictures for the previous step; from step 1 this gives 0, which
                ' UpdateState turns back into 1.
                m_State = m_State - 1

            Case MIDETRA.DTM.PrivateFunctions.eFuncExecState.feErrorDlg
                m_MethodInfo(i_methIdx).ExecutionResult = eExecutionResult.Failed

        End Select

        ' If the child refuses to close it stays hosted and the update event is not raised.
        If m_ILoadedControl.Close() = True Then

            Controls.Remove(m_ILoadedControl.ExternControl)
            m_ILoadedControl = Nothing

            'Update on Cancel Only
            If FuncExecState = MIDETRA.DTM.PrivateFunctions.eFuncExecState.feCancelDlg Then
                RaiseUpdateDataEvent()
            End If

        End If

        ' Called with an empty tag, so no method is loaded; it only stores the step and refreshes
        ' buttons and pictures.
        UpdateState("", m_State)
    End Sub

#End Region

End Class
