' Stand-in for the DTM framework's device connection: the ICommunication the framework hands the
' private functions while the frame is online, here talking to the simulated transmitter.
Imports System.Threading
Imports System.Threading.Tasks
Imports IKS.DTM.PrivateFunctions

Namespace Transmitter

    ''' <summary>
    ''' Every request is answered later, on the thread that created the connection (or the
    ''' invokeControl's), in the order asked, with one event per item to every subscriber. A value
    ''' read is handed to the host's store before its ReadAsyncEvent is raised. abortAllAsync drops
    ''' what is still pending, also the rest of a group whose first items were answered.
    ''' </summary>
    Public Class CTransmitterCommunication
        Implements ICommunication

        Public Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Implements ICommunication.ReadAsyncEvent
        Public Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.WriteAsyncEvent
        Public Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.ErrorAsyncEvent

        ''' <summary>Items of a complete upload or download per step; the progress is reported after each.</summary>
        Private Const ITEMS_PER_STEP As Integer = 10
        ''' <summary>Milliseconds from a request (or the previous answer) to its answer.</summary>
        Private Const TURNAROUND_MS As Integer = 5

        Private m_Device As CTransmitter
        Private m_StoreValue As Action(Of String, String)
        Private m_StoredValue As Func(Of String, String)
        Private m_WriteAllowed As Func(Of String(), String(), Boolean())
        Private m_Marshal As Control
        Private m_InvokeControl As Control
        Private m_Generation As Integer
        Private m_Open As Boolean
        Private m_Lock As New Object
        Private m_Pending As Task = Task.FromResult(0)

        ''' <summary>
        ''' a_storeValue(item, value) stores a value read in the host's parameter store and its bound
        ''' arguments; a_storedValue(item), where given, gives the stored value of an item for
        ''' writeCompleteDeviceAsync; a_writeAllowed(items, values), where given, tells before each
        ''' writeAsyncGroup which of its items may be sent.
        ''' </summary>
        Public Sub New(ByVal a_device As CTransmitter, ByVal a_storeValue As Action(Of String, String), Optional ByVal a_storedValue As Func(Of String, String) = Nothing,
                       Optional ByVal a_writeAllowed As Func(Of String(), String(), Boolean()) = Nothing)
            m_Device = a_device
            m_StoreValue = a_storeValue
            m_StoredValue = a_storedValue
            m_WriteAllowed = a_writeAllowed
            m_Marshal = New Control()
            ' The handle ties the answers to this thread.
            Dim l_Handle As IntPtr = m_Marshal.Handle
        End Sub

        Public Sub openConnection(ByVal a_validate As TValidateType) Implements ICommunication.openConnection
            m_Open = True
        End Sub

        Public Sub closeConnection() Implements ICommunication.closeConnection
            m_Open = False
        End Sub

        Public Sub abortAllAsync() Implements ICommunication.abortAllAsync
            Interlocked.Increment(m_Generation)
        End Sub

        Public WriteOnly Property invokeControl() As Control Implements ICommunication.invokeControl
            Set(ByVal value As Control)
                m_InvokeControl = value
            End Set
        End Property

        Public Sub readAsyncGroup(ByVal a_items() As String) Implements ICommunication.readAsyncGroup
            Dim l_Items As String() = CType(a_items.Clone(), String())
            Post(Sub(a_Generation As Integer)
                     For Each l_Item As String In l_Items
                         If a_Generation <> Generation() Then Return
                         Dim l_Value As String = Nothing
                         Dim l_Rc As Byte = m_Device.Read(l_Item, l_Value)
                         Answer(l_Item, l_Value, l_Rc, False)
                     Next
                 End Sub)
        End Sub

        ''' <summary>A command with a request telegram: the answers come as reads of the response items.</summary>
        Public Sub readAsyncGroup(ByVal a_reqItems() As String, ByVal a_reqValues() As String, ByVal a_resItems() As String) Implements ICommunication.readAsyncGroup
            Dim l_Requests As String() = CType(a_reqItems.Clone(), String())
            Dim l_Values As String() = CType(a_reqValues.Clone(), String())
            Dim l_Responses As String() = CType(a_resItems.Clone(), String())
            Post(Sub(a_Generation As Integer)
                     For i As Integer = 0 To l_Requests.Length - 1
                         If a_Generation <> Generation() Then Return
                         Dim l_Response As String = Nothing
                         Dim l_Rc As Byte = m_Device.Transfer(l_Requests(i), l_Values(i), l_Response)
                         Answer(l_Responses(i), l_Response, l_Rc, False)
                     Next
                 End Sub)
        End Sub

        ''' <summary>An item the host refuses is not sent: it is answered as the device answers a write it refuses (write protected).</summary>
        Public Sub writeAsyncGroup(ByVal a_items() As String, ByVal a_values() As String) Implements ICommunication.writeAsyncGroup
            Dim l_Items As String() = CType(a_items.Clone(), String())
            Dim l_Values As String() = CType(a_values.Clone(), String())
            Dim l_Allowed As Boolean() = If(m_WriteAllowed Is Nothing, Nothing, m_WriteAllowed(l_Items, l_Values))
            Post(Sub(a_Generation As Integer)
                     Dim l_Sent As New List(Of Integer)
                     For i As Integer = 0 To l_Items.Length - 1
                         If l_Allowed Is Nothing OrElse l_Allowed(i) Then l_Sent.Add(i)
                     Next
                     Dim l_Rc As Byte() = m_Device.Write(l_Sent.ConvertAll(Function(i) l_Items(i)).ToArray(), l_Sent.ConvertAll(Function(i) l_Values(i)).ToArray())
                     For i As Integer = 0 To l_Items.Length - 1
                         If a_Generation <> Generation() Then Return
                         Answer(l_Items(i), l_Values(i), If(l_Sent.Contains(i), l_Rc(l_Sent.IndexOf(i)), CTransmitter.RC_WRITE_PROTECTED), True)
                     Next
                 End Sub)
        End Sub

        ''' <summary>Reads every device parameter into the host's store, calling a_progress up to 100.</summary>
        Public Sub readCompleteDeviceAsync(ByVal a_progress As CompleteDeviceProgress) Implements ICommunication.readCompleteDeviceAsync
            CompleteStep(m_Device.DeviceValues(False), 0, False, a_progress)
        End Sub

        ''' <summary>Writes the host's stored value of every writable device parameter, calling a_progress up to 100.</summary>
        Public Sub writeCompleteDeviceAsync(ByVal a_progress As CompleteDeviceProgress) Implements ICommunication.writeCompleteDeviceAsync
            CompleteStep(m_Device.DeviceValues(True), 0, True, a_progress)
        End Sub

        Private Sub CompleteStep(ByVal a_Items As String(), ByVal a_From As Integer, ByVal a_Write As Boolean, ByVal a_progress As CompleteDeviceProgress)
            Post(Sub(a_Generation As Integer)
                     Dim l_To As Integer = Math.Min(a_Items.Length, a_From + ITEMS_PER_STEP)
                     For i As Integer = a_From To l_To - 1
                         Dim l_Value As String = Nothing
                         Dim l_Rc As Byte
                         If a_Write Then
                             If m_StoredValue Is Nothing Then
                                 a_progress(100 * a_From \ Math.Max(a_Items.Length, 1), "No stored values to download")
                                 Return
                             End If
                             l_Value = m_StoredValue(a_Items(i))
                             If l_Value Is Nothing Then Continue For
                             l_Rc = m_Device.Write(New String() {a_Items(i)}, New String() {l_Value})(0)
                         Else
                             l_Rc = m_Device.Read(a_Items(i), l_Value)
                             If CTransmitter.IsCompleted(l_Rc) AndAlso m_StoreValue IsNot Nothing Then m_StoreValue(a_Items(i), l_Value)
                         End If
                         If Not CTransmitter.IsCompleted(l_Rc) Then
                             a_progress(100 * i \ a_Items.Length, a_Items(i) & ": " & CTransmitter.ResponseText(l_Rc))
                             Return
                         End If
                     Next
                     a_progress(If(l_To >= a_Items.Length, 100, 100 * l_To \ a_Items.Length), "")
                     If l_To < a_Items.Length AndAlso a_Generation = Generation() Then CompleteStep(a_Items, l_To, a_Write, a_progress)
                 End Sub)
        End Sub

        ''' <summary>Raises the event for one item's answer: a completed read goes to the store first.</summary>
        Private Sub Answer(ByVal a_Item As String, ByVal a_Value As String, ByVal a_Rc As Byte, ByVal a_Write As Boolean)
            Dim l_Args As New CItemEventArgs(a_Item, If(a_Value, ""), New Byte() {a_Rc, m_Device.FieldDeviceStatus}, CTransmitter.ResponseText(a_Rc))
            If Not CTransmitter.IsCompleted(a_Rc) Then
                RaiseEvent ErrorAsyncEvent(l_Args)
            ElseIf a_Write Then
                RaiseEvent WriteAsyncEvent(l_Args)
            Else
                If m_StoreValue IsNot Nothing Then m_StoreValue(a_Item, l_Args.Value)
                RaiseEvent ReadAsyncEvent(l_Args)
            End If
        End Sub

        ''' <summary>
        ''' Queues a_Answer to the answering thread after the link's turnaround time, in the order asked;
        ''' it gets the generation it was asked in. The pause between answers lets the answering thread
        ''' paint, run its timers and take input while a function keeps the device busy.
        ''' </summary>
        Private Sub Post(ByVal a_Answer As Action(Of Integer))
            Dim l_Generation As Integer = Generation()
            SyncLock m_Lock
                m_Pending = m_Pending.ContinueWith(
                    Sub(a_Previous As Task)
                        Thread.Sleep(TURNAROUND_MS)
                        Dim l_Target As Control = m_InvokeControl
                        If l_Target Is Nothing OrElse l_Target.IsDisposed OrElse Not l_Target.IsHandleCreated Then l_Target = m_Marshal
                        l_Target.BeginInvoke(New MethodInvoker(Sub()
                                                                   If l_Generation = Generation() Then a_Answer(l_Generation)
                                                               End Sub))
                    End Sub)
            End SyncLock
        End Sub

        Private Function Generation() As Integer
            Return Interlocked.CompareExchange(m_Generation, 0, 0)
        End Function

    End Class

    ''' <summary>The answer for one item, as Read-, Write- and ErrorAsyncEvent give it.</summary>
    Public Class CItemEventArgs
        Implements IReadItemEventArgs

        Private m_Item, m_Value, m_Text As String
        Private m_Code As Byte()

        Public Sub New(ByVal a_Item As String, ByVal a_Value As String, ByVal a_Code As Byte(), ByVal a_Text As String)
            m_Item = a_Item
            m_Value = a_Value
            m_Code = a_Code
            m_Text = a_Text
        End Sub

        Public ReadOnly Property Item() As String Implements ICommunicationItemEventArgs.Item
            Get
                Return m_Item
            End Get
        End Property

        ''' <summary>Element 0 is the HART response code, element 1 the field device status.</summary>
        Public ReadOnly Property ResponseCode() As Byte() Implements ICommunicationItemEventArgs.ResponseCode
            Get
                Return m_Code
            End Get
        End Property

        Public ReadOnly Property ResponseCodeClass() As TResponseCodeClass Implements ICommunicationItemEventArgs.ResponseCodeClass
            Get
                Return TResponseCodeClass.rccDevice
            End Get
        End Property

        Public ReadOnly Property ResponseCodeText() As String Implements ICommunicationItemEventArgs.ResponseCodeText
            Get
                Return m_Text
            End Get
        End Property

        Public ReadOnly Property Value() As String Implements IReadItemEventArgs.Value
            Get
                Return m_Value
            End Get
        End Property

        ''' <summary>The value as a whole number; 0 when it is none.</summary>
        Public ReadOnly Property IntValue() As Integer Implements IReadItemEventArgs.IntValue
            Get
                Dim l_Number As Double
                If Double.TryParse(m_Value, NumberStyles.Float, CultureInfo.InvariantCulture, l_Number) _
                   AndAlso Math.Abs(l_Number) <= Integer.MaxValue Then Return CInt(Math.Round(l_Number))
                Return 0
            End Get
        End Property

    End Class

End Namespace
