' Stand-in for the DTM vendor framework's JALDETO.GUI.CJaldetoAuxPrivateGUIComm: a device function's
' control that reads and writes its arguments through the host's device connection.
Imports System.Threading
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.GUI

    ''' <summary>
    ''' Listens to AppEnvironment.Communication and hands its events to the ICommunication_* methods.
    ''' ReadFromDevice/WriteToDevice send the items of the arguments (skipping Nothing and those without
    ''' a CommunicationItem) as one batch; once every item has answered, CommTransactionsFinished
    ''' follows, and on the first error or non-zero response code CommTransactionsFinishedWithError.
    ''' Both are posted to the thread that started the batch, so they come after that call returned.
    ''' </summary>
    Public Class CJaldetoAuxPrivateGUIComm
        Inherits CJaldetoAuxPrivateGUI

        Private WithEvents m_Comm As IKS.DTM.PrivateFunctions.ICommunication
        Private m_Batch() As IFunctionArgument
        Private ReadOnly m_Pending As New List(Of String)
        Private m_Context As SynchronizationContext

        Public Event CommTransactionsFinished()
        Public Event CommTransactionsFinishedWithError(ByVal a_args As ICommunicationItemEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            Attach()
        End Sub

        ''' <summary>The host's device connection; Nothing when offline.</summary>
        Public ReadOnly Property ICommunication() As IKS.DTM.PrivateFunctions.ICommunication
            Get
                Attach()
                Return m_Comm
            End Get
        End Property

        Private Sub Attach()
            Dim l_Comm As IKS.DTM.PrivateFunctions.ICommunication = Nothing
            If AppEnvironment IsNot Nothing Then l_Comm = AppEnvironment.Communication
            If l_Comm IsNot m_Comm Then m_Comm = l_Comm
        End Sub

        Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            Attach()
        End Sub

        Public Overrides Function Close() As Boolean
            m_Comm = Nothing
            m_Pending.Clear()
            Return MyBase.Close()
        End Function

        Protected Sub ReadFromDevice(ByVal a_args As IFunctionArgument)
            ReadFromDevice(New IFunctionArgument() {a_args})
        End Sub

        Protected Sub ReadFromDevice(ByVal a_args() As IFunctionArgument)
            Dim l_Items() As String = StartBatch(a_args)
            If l_Items IsNot Nothing Then m_Comm.readAsyncGroup(l_Items)
        End Sub

        Protected Overridable Overloads Sub WriteToDevice(ByVal a_args As IFunctionArgument)
            WriteToDevice(New IFunctionArgument() {a_args})
        End Sub

        Protected Overridable Overloads Sub WriteToDevice(ByVal a_args() As IFunctionArgument)
            Dim l_Items() As String = StartBatch(a_args)
            If l_Items Is Nothing Then Return
            Dim l_Values(l_Items.Length - 1) As String
            For Each l_Arg As IFunctionArgument In m_Batch
                l_Values(Array.IndexOf(l_Items, l_Arg.CommunicationItem)) = l_Arg.Value
            Next
            m_Comm.writeAsyncGroup(l_Items, l_Values)
        End Sub

        ''' <summary>The batch's distinct items, or Nothing when there is nothing to send (its end is posted).</summary>
        Private Function StartBatch(ByVal a_args() As IFunctionArgument) As String()
            m_Context = SynchronizationContext.Current
            Attach()
            m_Batch = Array.FindAll(a_args, Function(a) a IsNot Nothing AndAlso a.CommunicationItem <> "")
            m_Pending.Clear()
            For Each l_Arg As IFunctionArgument In m_Batch
                If Not m_Pending.Contains(l_Arg.CommunicationItem) Then m_Pending.Add(l_Arg.CommunicationItem)
            Next
            If m_Pending.Count > 0 AndAlso m_Comm Is Nothing Then
                m_Pending.Clear()
                Post(New CNotConnected())
            ElseIf m_Pending.Count = 0 Then
                Post(Nothing)
            Else
                Return m_Pending.ToArray()
            End If
            Return Nothing
        End Function

        Private Sub m_Comm_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
            ICommunication_ReadAsyncEvent(a_args)
        End Sub

        Private Sub m_Comm_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.WriteAsyncEvent
            ICommunication_WriteAsyncEvent(a_args)
        End Sub

        Private Sub m_Comm_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
            ICommunication_ErrorAsyncEvent(a_args)
        End Sub

        ''' <summary>Stores the value read into the batch's arguments of that item.</summary>
        Protected Overridable Sub ICommunication_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
            If Not m_Pending.Contains(a_args.Item) Then Return
            For Each l_Arg As IFunctionArgument In m_Batch
                If l_Arg.CommunicationItem = a_args.Item AndAlso Not Failed(a_args) Then l_Arg.Value = a_args.Value
            Next
            ItemDone(a_args)
        End Sub

        Protected Overridable Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
            If m_Pending.Contains(a_args.Item) Then ItemDone(a_args)
        End Sub

        ''' <summary>Abandons the batch.</summary>
        Protected Overridable Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
            If Not m_Pending.Contains(a_args.Item) Then Return
            m_Pending.Clear()
            Post(a_args)
        End Sub

        ''' <summary>Whether the device answered with a non-zero response code.</summary>
        Private Shared Function Failed(ByVal a_args As ICommunicationItemEventArgs) As Boolean
            Return a_args.ResponseCode IsNot Nothing AndAlso a_args.ResponseCode.Length > 0 AndAlso a_args.ResponseCode(0) <> 0
        End Function

        Private Sub ItemDone(ByVal a_args As ICommunicationItemEventArgs)
            If Failed(a_args) Then
                m_Pending.Clear()
                Post(a_args)
            Else
                m_Pending.Remove(a_args.Item)
                If m_Pending.Count = 0 Then Post(Nothing)
            End If
        End Sub

        ''' <summary>Raises the batch's end (a_error Nothing) or its error on the starting thread, after the current call.</summary>
        Private Sub Post(ByVal a_error As ICommunicationItemEventArgs)
            Dim l_Raise As SendOrPostCallback = Sub(state)
                                                    If IsDisposed Then Return
                                                    If a_error Is Nothing Then RaiseEvent CommTransactionsFinished() Else RaiseEvent CommTransactionsFinishedWithError(a_error)
                                                End Sub
            If m_Context Is Nothing Then m_Context = SynchronizationContext.Current
            If m_Context Is Nothing Then l_Raise(Nothing) Else m_Context.Post(l_Raise, Nothing)
        End Sub

        ''' <summary>The error of a batch sent while no device is connected: a link failure, code 0 (handlers read ResponseCode(0)).</summary>
        Private Class CNotConnected
            Implements ICommunicationItemEventArgs

            Public ReadOnly Property Item As String = "" Implements ICommunicationItemEventArgs.Item
            Public ReadOnly Property ResponseCode As Byte() = New Byte() {0} Implements ICommunicationItemEventArgs.ResponseCode
            Public ReadOnly Property ResponseCodeClass As TResponseCodeClass = TResponseCodeClass.rccCommunication Implements ICommunicationItemEventArgs.ResponseCodeClass
            Public ReadOnly Property ResponseCodeText As String = "Device not connected" Implements ICommunicationItemEventArgs.ResponseCodeText
        End Class

    End Class

End Namespace
