' A WinForms panel that edits six function arguments through CParameter controls stacked one below
' another; only the editors for arguments 1 and 3 are shown. A user edit writes the new value into
' its argument and starts a two-phase exchange with the external control, driven by the
' m_DataFromExternalControlUpdated flag, which UpdateDataFromExternalControl sets on its first
' call and reads on its next. The update button starts an asynchronous group read of the
' communication items of arguments 0 to 3, and the read-completion event refreshes every editor
' from the arguments.
Imports System.Windows.Forms
Imports JALDETO.GUI.Controls
Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM.DTMComponents
Imports MIDETRA.DTM
Imports C1.Win.C1FlexGrid

Public Class CDielectric
    Inherits CJaldetoAuxPrivateGUIComm

    Const TOP_FOR_FIRST_PARAMETER As Integer = 53

    Dim m_Caption As String = String.Concat(System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.ToString, ".", System.Reflection.MethodBase.GetCurrentMethod.Name)
    ''' <summary>
    ''' Declared with upper bound 5, so it holds six slots, indexes 0 to 5, one per editor.
    ''' </summary>
    Dim m_Prms(5) As CParameter

    Dim m_Message As String
    Dim m_SrcRaiseUpdate As CParameter
    Dim m_DataFromExternalControlUpdated As Boolean

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        MyBase.New(a_args, a_env)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' At this point no editor exists yet, so only the header and button texts are translated;
        ' that is why SetLanguage skips Nothing slots.
        SetLanguage(a_env.Language)

        AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        AddParameter(3, 3, LibTypesPublic.eParameterType.ComboBox)
        AddParameter(4, 4, LibTypesPublic.eParameterType.Value)
        AddParameter(5, 5, LibTypesPublic.eParameterType.Value)

        ' Editor 5 is the only one left enabled, but all except 1 and 3 are hidden.
        m_Prms(0).Enabled = False
        m_Prms(1).Enabled = False
        m_Prms(2).Enabled = False
        m_Prms(3).Enabled = False
        m_Prms(4).Enabled = False

        m_Prms(0).Visible = False
        m_Prms(1).Visible = True
        m_Prms(2).Visible = False
        m_Prms(3).Visible = True
        m_Prms(4).Visible = False
        m_Prms(5).Visible = False

    End Sub

    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As LibTypesPublic.eParameterType)
        ' If construction fails, the exception is swallowed and the slot stays Nothing.
        Try
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, FunctionArguments, AppEnvironment, Translator, "")
            Me.Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                ' Editors stack by local index, for example with a height of 25 the editor at
                ' index 3 gets a Top of 53 + 3 * 25 = 128.
                .Top = TOP_FOR_FIRST_PARAMETER + .Height * a_LocIdx
                .Width = Me.Width
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>close ACtrl</summary>
    ''' <returns>True if closed, false if an error has been occured</returns>
    ''' <remarks>by overriding <c>Close</c>, the proceeding closes all childs first</remarks>
    Public Overrides Function Close() As Boolean
        ' Handlers are detached before disposing so that editors no longer call back into this
        ' control.
        For Each Prm In m_Prms
            RemoveHandler Prm.ValueChanged, AddressOf ValueChangedByUser
        Next

        m_ICommunication = Nothing
        Me.Dispose(True)

        Return MyBase.Close
    End Function

    ''' <summary>Sets in all childs the new Language</summary>
    ''' <param name="a_lng">Language-Key from DTM</param>
    ''' <remarks>Must be overwritten Because the childs must be set too</remarks>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            For Each P As CParameter In m_Prms
                If P IsNot Nothing Then
                    P.SetLanguage(FunctionArguments, a_lng)
                End If
            Next
            With Translator
                lblHeader.Text = "  " & .GetEntry("Ctrl_DielectricSettings")
                btnUpdate.Text = .GetEntry("btn_DielectricUpdate")
            End With
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            ' The editor's ArgIndex, not its slot, selects the argument that receives the value.
            Dim myArg As IFunctionArgument = FunctionArguments(Sender.ArgIndex)
            myArg.Value = Val
            myArg = Nothing
            UpdateDB(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        ' Cleared before raising the event so the wait below only ends after a fresh call to
        ' UpdateDataFromExternalControl.
        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()
        If a_WithUploadFromDB Then
            ' This spins until UpdateDataFromExternalControl runs with the flag False and sets it
            ' True; the second event then lets the next such call take the other branch and
            ' refresh the editors.
            Do Until m_DataFromExternalControlUpdated
                'No Sleep, no Application.Doevents... The VBScript must have the Priority, because the Variables are set in the Script
            Loop
            RaiseUpdateDataEvent()
        Else
            ' Used after an asynchronous read, where no exchange with the external control is
            ' needed.
            UpdateGUI()
        End If
    End Sub

    Private Sub UpdateGUI()
        For Each Prm In m_Prms
            Prm.UpdateParameter(FunctionArguments, AppEnvironment, True)
        Next
    End Sub

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        ' The flag selects the phase: first call pulls data and marks it received, a call after
        ' that pushes data and redraws.
        If m_DataFromExternalControlUpdated Then
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            UpdateGUI()
        Else
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
        End If
    End Sub

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        ' Assigning the WithEvents field attaches ReadAsyncEvent to the current communication
        ' object; Nothing detaches it.
        If AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = AppEnvironment.Communication
        End If

        UpdateGUI()
    End Sub

#Region "ICommunication Events"

    Private WithEvents m_ICommunication As ICommunication

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Only arguments 0 to 3 are requested.
        Dim al() As String = New String() {Me.FunctionArguments(0).CommunicationItem, Me.FunctionArguments(1).CommunicationItem, Me.FunctionArguments(2).CommunicationItem, Me.FunctionArguments(3).CommunicationItem}
        ' With no cached communication object, no read is started, because its completion event
        ' could not reach this control.
        If m_ICommunication Is Nothing Then Exit Sub
        Me.AppEnvironment.Communication.readAsyncGroup(al)
    End Sub

    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        UpdateDB(False)
    End Sub

#End Region

End Class
