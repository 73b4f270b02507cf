' Shows ten function arguments as parameter rows, writes user edits into the argument model and
' asks the host to store them. It also reloads values from the device with one grouped
' asynchronous read. An edit runs ValueChangedByUser, then UpdateDB, then RaiseUpdateDataEvent.
' The host answers through UpdateDataFromExternalControl, which sets a flag that UpdateDB waits
' on, and through UpdateDataToExternalControl, which captures the communication object, rounds
' some values and redraws. Option Strict Off lets the Double/UInt32 assignments in the rounding
' code convert implicitly.
Option Strict Off

Imports System.Windows.Forms
Imports System.Drawing
Imports System
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls

Partial Public Class CDiagnostic
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "Constants, variables and properties"
    ''' <summary>
    ''' Vertical offset of row 0. Row i is placed at 53 + i * row height.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53 + 0
    Private m_Caption As String = System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.ToString() & "." & System.Reflection.MethodBase.GetCurrentMethod.Name
    Private m_Message As String
    ''' <summary>
    ''' Ten slots, 0 to 9. Each slot index equals the index of the argument it shows.
    ''' </summary>
    Dim m_Prms(9) As CParameter

    ''' <summary>
    ''' Records which row raised the most recent user edit.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Cleared by UpdateDB before it raises an update, and set by UpdateDataFromExternalControl.
    ''' UpdateDB spins on it when it must wait for the host's reply.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean

    ''' <summary>
    ''' Declared WithEvents, so assigning it in UpdateDataToExternalControl hooks the ReadAsyncEvent
    ''' handler. Setting it to Nothing in Close unhooks it.
    ''' </summary>
    Private WithEvents m_ICommunication As IKS.DTM.PrivateFunctions.ICommunication
#End Region

#Region "Constructors/Destructor"
    Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        Call InitializeComponent()
        ' Under the standard style guide the form and labels are recoloured and the button's style
        ' is changed. After that the button is registered with the translator again.
        If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(Me.AppEnvironment.AppPath) = eStyleGuide.Standard Then
            Me.BackColor = System.Drawing.SystemColors.Control
            lblHeader.BackColor = System.Drawing.SystemColors.ControlDark
            Label2.BackColor = System.Drawing.SystemColors.ControlDark
            btnUpdate.StyleGuide = eStyleGuide.Standard
            '-- translator must be reregistered
            Me.Translator.RegisterCtrl(btnUpdate)

        End If


        ' The dictionary must be loaded before SetLanguage so that GetEntry can resolve the keys.
        ' SetLanguage runs before any row exists, so at this point every m_Prms slot is Nothing.
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001") ' Add dictionary file for translations

        'Set the language
        SetLanguage(a_env.Language)
        ' ### Use one of the eParameterType values to define the parameter type

        Call AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        Call AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        Call AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        Call AddParameter(3, 3, LibTypesPublic.eParameterType.Value)
        Call AddParameter(4, 4, LibTypesPublic.eParameterType.Value)
        Call AddParameter(5, 5, LibTypesPublic.eParameterType.Value)
        Call AddParameter(6, 6, LibTypesPublic.eParameterType.Value)
        Call AddParameter(7, 7, LibTypesPublic.eParameterType.Value)
        Call AddParameter(8, 8, LibTypesPublic.eParameterType.Value)
        Call AddParameter(9, 9, LibTypesPublic.eParameterType.Value)

        ' Rows 0 to 8 stay visible but cannot be edited. Row 9 is hidden entirely.
        m_Prms(0).Enabled = False
        m_Prms(1).Enabled = False
        m_Prms(2).Enabled = False
        m_Prms(3).Enabled = False
        m_Prms(4).Enabled = False
        m_Prms(5).Enabled = False
        m_Prms(6).Enabled = False
        m_Prms(7).Enabled = False
        m_Prms(8).Enabled = False
        m_Prms(9).Visible = False
    End Sub
#End Region

#Region "Other public methods/events"
    ''' <summary>
    ''' Creates the row for an argument, stacks it under the header and subscribes to its edits. For
    ''' example, with a row height of 20, index 3 lands at Top = 53 + 60 = 113. Any exception is
    ''' swallowed, and the slot then stays Nothing.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType)

        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, Me.AppEnvironment, Me.Translator, "")
            Me.Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                .Top = TOP_FOR_FIRST_PARAMETER + .Height * (a_LocIdx)
                .Width = Me.Width
                'Add event handlers
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the row handlers, drops the communication object to unhook its event, disposes the
    ''' form and only then lets the base class close.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dim a_prm As CParameter

        'Remove event handlers
        For Each a_prm In m_Prms
            RemoveHandler a_prm.ValueChanged, AddressOf ValueChangedByUser
        Next

        m_ICommunication = Nothing
        Call Dispose(True)
        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Dim a_prm As CParameter
        Dim Translator As CJaldetoPrivateGUITranslator
        Try
            MyBase.SetLanguage(a_lng)
            For Each a_prm In m_Prms
                ' Skips empty slots, as during the first call from the constructor.
                If a_prm Is Nothing Then Continue For
                Call a_prm.SetLanguage(FunctionArguments, a_lng)
            Next
            Translator = Me.Translator

            ' The two leading spaces indent the header text inside its label.
            lblHeader.Text = "  " & Translator.GetEntry("Ctrl_Diagnostic")
            btnUpdate.Text = Translator.GetEntry("btn_DiagnosticUpdate")

            Translator = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the edited text into the argument at the row's ArgIndex, then starts a store that
    ''' waits for the host's reply. Failures are swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            'Update internal data model
            Dim a_arg As IFunctionArgument = Me.FunctionArguments(Sender.ArgIndex)
            a_arg.Value = Val
            a_arg = Nothing

            'Update database
            UpdateDB(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With a_WithUploadFromDB set, the method busy-waits until UpdateDataFromExternalControl sets
    ''' the flag, then raises a second update. Without it, the method only redraws the rows from the
    ''' current arguments.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        m_DataFromExternalControlUpdated = False
        Call RaiseUpdateDataEvent()

        If a_WithUploadFromDB Then
            ' This loop does not end until the flag is set by UpdateDataFromExternalControl.
            Do
            Loop While m_DataFromExternalControlUpdated = False
            Call RaiseUpdateDataEvent()
        Else
            UpdateGUI()
        End If
    End Sub

    ''' <summary>
    ''' Pushes the current FunctionArguments into every row so that the displayed values match the
    ''' model.
    ''' </summary>
    Private Sub UpdateGUI()
        Dim a_prm As CParameter
        For Each a_prm In m_Prms
            a_prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next
    End Sub

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
        ' This assignment releases the wait loop in UpdateDB.
        m_DataFromExternalControlUpdated = True
    End Sub

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        ' Keeps the host's current communication object, or Nothing, so that the read button and
        ' the read handler follow it.
        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = Me.AppEnvironment.Communication
        End If

        'Round values as requested
        Dim A As Double
        Dim B As UInt32

        ' Argument 1 is rounded to one decimal. The value is scaled by 10, or by -10 when
        ' negative, so the UInt32 only receives a non-negative number. VB rounds that conversion
        ' to the nearest integer, with ties going to even. For example, 12.34 becomes 123.4, then
        ' 123, then 12.3. A value of -12.36 becomes 123.6, then 124, then -12.4.
        A = a_args(1).DoubleValue
        If A >= 0 Then
            A = A * 10
            B = A
            A = B
            A = A / 10
            a_args(1).DoubleValue = A
        Else
            A = A * (-10)
            B = A
            A = B
            A = A / (-10)
            a_args(1).DoubleValue = A
        End If

        ' Arguments 2, 4 and 5 are rounded to three decimals. The magnitude is rounded through
        ' UInt32 and the sign restored. For example, -0.12345 becomes -123.45, then 123, then
        ' -0.123. Zero stays zero because its Sign is 0.
        A = a_args(2).DoubleValue
        A = A * 1000
        B = Math.Abs(A)
        A = Math.Sign(A) * B
        A = A / 1000
        a_args(2).DoubleValue = A

        A = a_args(4).DoubleValue
        A = A * 1000
        B = Math.Abs(A)
        A = Math.Sign(A) * B
        A = A / 1000
        a_args(4).DoubleValue = A

        A = a_args(5).DoubleValue
        A = A * 1000
        B = Math.Abs(A)
        A = Math.Sign(A) * B
        A = A / 1000
        a_args(5).DoubleValue = A

        ' Argument 8 is rounded to two decimals in the same way. For example, 3.14159 becomes
        ' 314.159, then 314, then 3.14.
        A = a_args(8).DoubleValue
        A = A * 100
        B = Math.Abs(A)
        A = Math.Sign(A) * B
        A = A / 100
        a_args(8).DoubleValue = A


        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Collects the communication item names of all ten arguments and requests them in one async
    ''' group read. Nothing is sent until UpdateDataToExternalControl has captured a communication
    ''' object.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim DataForReadAsync(9) As String
        DataForReadAsync(0) = Me.FunctionArguments(0).CommunicationItem
        DataForReadAsync(1) = Me.FunctionArguments(1).CommunicationItem
        DataForReadAsync(2) = Me.FunctionArguments(2).CommunicationItem
        DataForReadAsync(3) = Me.FunctionArguments(3).CommunicationItem
        DataForReadAsync(4) = Me.FunctionArguments(4).CommunicationItem
        DataForReadAsync(5) = Me.FunctionArguments(5).CommunicationItem
        DataForReadAsync(6) = Me.FunctionArguments(6).CommunicationItem
        DataForReadAsync(7) = Me.FunctionArguments(7).CommunicationItem
        DataForReadAsync(8) = Me.FunctionArguments(8).CommunicationItem
        DataForReadAsync(9) = Me.FunctionArguments(9).CommunicationItem
        If m_ICommunication Is Nothing Then
            Exit Sub
        End If
        Me.AppEnvironment.Communication.readAsyncGroup(DataForReadAsync)

    End Sub

    ''' <summary>
    ''' Stores each read result in the first argument, among 0 to 8, whose item name matches. A
    ''' result for argument 9 is not stored. Whether or not the match succeeds or throws, the rows
    ''' are then redrawn without contacting the host.
    ''' </summary>
    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        Dim a_name As String

        Try
            a_name = a_args.Item
            If a_name = Me.FunctionArguments(0).CommunicationItem Then
                Me.FunctionArguments(0).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(1).CommunicationItem) Then
                Me.FunctionArguments(1).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(2).CommunicationItem) Then
                Me.FunctionArguments(2).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(3).CommunicationItem) Then
                Me.FunctionArguments(3).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(4).CommunicationItem) Then
                Me.FunctionArguments(4).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(5).CommunicationItem) Then
                Me.FunctionArguments(5).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(6).CommunicationItem) Then
                Me.FunctionArguments(6).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(7).CommunicationItem) Then
                Me.FunctionArguments(7).Value = a_args.Value
            ElseIf (a_name = Me.FunctionArguments(8).CommunicationItem) Then
                Me.FunctionArguments(8).Value = a_args.Value
            End If
        Catch ex As Exception
        End Try
        UpdateDB(False)
    End Sub
#End Region



End Class
