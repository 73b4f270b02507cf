' Caches six status strings taken from function arguments 0 to 5 and keeps the host's arguments in
' line with that cache. The first UpdateDataToExternalControl call that finds communication starts
' an asynchronous group read of all six items, and the button repeats that read. Each read result
' is stored in the matching status field. The flag is then cleared and the update event is raised,
' so the host's next UpdateDataFromExternalControl takes the pull branch and copies the cached
' strings back into the arguments.
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

Partial Public Class CUpdateStatus
    Private WithEvents m_ICommunication As ICommunication

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Colors are restyled and the button is registered with the translator only under the
        ' style guide checked here.
        If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(Me.AppEnvironment.AppPath) = eStyleGuide.MIDETRA_DTM Then
            Me.BackColor = SystemColors.Control
            Label2.BackColor = SystemColors.ControlDark
            btnUpdate.StyleGuide = eStyleGuide.MIDETRA_DTM
            Me.Translator.RegisterCtrl(btnUpdate)
        End If

        ' The cache is seeded from the constructor arguments. The automatic read is still pending.
        isInitialReadingOperated = False
        m_args = a_args
        m_env = a_env
        StatusByte_0 = m_args(0).Value
        StatusByte_1 = m_args(1).Value
        StatusByte_2 = m_args(2).Value
        StatusByte_3 = m_args(3).Value
        StatusByte_4 = m_args(4).Value
        StatusByte_5 = m_args(5).Value

        ' The dictionary has to be loaded before SetLanguage, so the button text resolves.
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)

    End Sub

    Public Overrides Function Close() As Boolean
        m_ICommunication = Nothing
        MyBase.Dispose(True)

        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            With Me.Translator
                Me.btnUpdate.Text = .GetEntry("btn_DeviceStatusUpdate")
            End With
        Catch excp As Exception

        End Try
    End Sub

    Dim m_DataFromExternalControlUpdated As Boolean
    ''' <summary>
    ''' In both branches the cached strings overwrite m_args, which is then copied element by
    ''' element into a_args. That array needs at least as many slots as m_args.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        If Not m_DataFromExternalControlUpdated Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
        End If

        m_args(0).Value = StatusByte_0
        m_args(1).Value = StatusByte_1
        m_args(2).Value = StatusByte_2
        m_args(3).Value = StatusByte_3
        m_args(4).Value = StatusByte_4
        m_args(5).Value = StatusByte_5

        Dim I As Integer
        For I = 0 To m_args.Length - 1
            a_args(I) = m_args(I)
        Next
    End Sub

    ''' <summary>
    ''' These are replaced on every UpdateDataToExternalControl call.
    ''' </summary>
    Private m_args() As IFunctionArgument
    Private m_env As IAppEnvironment
    'status byte
    Private StatusByte_0 As String
    Private StatusByte_1 As String
    Private StatusByte_2 As String
    Private StatusByte_3 As String
    Private StatusByte_4 As String
    Private StatusByte_5 As String
    ''' <summary>
    ''' Makes sure the automatic read is issued at most once per instance.
    ''' </summary>
    Private isInitialReadingOperated As Boolean

    ''' <summary>
    ''' Stores the new arguments and environment and rewires the WithEvents communication field. It
    ''' then reloads the cache from the arguments before the optional first read.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        m_args = a_args
        m_env = a_env
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        If m_env.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = m_env.Communication
        End If

        StatusByte_0 = m_args(0).Value
        StatusByte_1 = m_args(1).Value
        StatusByte_2 = m_args(2).Value
        StatusByte_3 = m_args(3).Value
        StatusByte_4 = m_args(4).Value
        StatusByte_5 = m_args(5).Value


        ' Without communication the flag stays False, so a later call retries the read.
        If Not isInitialReadingOperated Then
            Dim lstItems() As String = New String() { _
                m_args(0).CommunicationItem, _
                m_args(1).CommunicationItem, _
                m_args(2).CommunicationItem, _
                m_args(3).CommunicationItem, _
                m_args(4).CommunicationItem, _
                m_args(5).CommunicationItem}
            If Not m_ICommunication Is Nothing Then
                m_env.Communication.readAsyncGroup(lstItems)
                isInitialReadingOperated = True
            End If
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' All six items are read again on demand. The list is built before the communication
        ' check.
        Dim lstItems() As String = New String() { _
            m_args(0).CommunicationItem, _
            m_args(1).CommunicationItem, _
            m_args(2).CommunicationItem, _
            m_args(3).CommunicationItem, _
            m_args(4).CommunicationItem, _
            m_args(5).CommunicationItem}

        If m_ICommunication Is Nothing Then Exit Sub
        m_env.Communication.readAsyncGroup(lstItems)
    End Sub

    ''' <summary>
    ''' The item name is compared with each argument's communication item, and the first match wins.
    ''' An unmatched item changes no field but still raises the update event.
    ''' </summary>
    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        'update data
        Select Case a_args.Item
            Case m_args(0).CommunicationItem
                StatusByte_0 = a_args.Value
            Case m_args(1).CommunicationItem
                StatusByte_1 = a_args.Value
            Case m_args(2).CommunicationItem
                StatusByte_2 = a_args.Value
            Case m_args(3).CommunicationItem
                StatusByte_3 = a_args.Value
            Case m_args(4).CommunicationItem
                StatusByte_4 = a_args.Value
            Case m_args(5).CommunicationItem
                StatusByte_5 = a_args.Value
        End Select
        ' Clearing the flag makes the host's next UpdateDataFromExternalControl call pull first.
        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()
    End Sub

End Class
