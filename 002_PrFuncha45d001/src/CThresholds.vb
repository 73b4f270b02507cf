' Shows five function arguments as stacked parameter rows and syncs them with the host through a
' flag-driven exchange. A user edit writes the new value into its argument. It then raises the
' update event twice: the first round pulls data, and the second pushes it and redraws. The button
' starts an asynchronous group read of the communication items of arguments 0 to 3. The
' read-complete event triggers one more update round and a redraw.
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

Partial Public Class CThresholds

    ''' <summary>
    ''' The dictionary file has to be added before SetLanguage, or the header and button texts will
    ''' not resolve.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        ' The caption is the reflected type's full name, a dot, and the name of the current
        ' method, which here is the constructor.
        m_Caption = CType(System.Reflection.MethodInfo.GetCurrentMethod, System.Reflection.MemberInfo).ReflectedType.ToString & _
                "." & CType(System.Reflection.MethodInfo.GetCurrentMethod, System.Reflection.MemberInfo).Name
        ' This gives slots 0 to 4 and must run before any AddParameter call.
        ReDim m_Prms(4)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        SetLanguage(a_env.Language)


        ' Each row's local slot equals its argument index.
        AddParameter(0, 0, LibTypesPublic.eParameterType.Value)
        AddParameter(1, 1, LibTypesPublic.eParameterType.Value)
        AddParameter(2, 2, LibTypesPublic.eParameterType.Value)
        AddParameter(3, 3, LibTypesPublic.eParameterType.Value)
        AddParameter(4, 4, LibTypesPublic.eParameterType.Value)

        ' Without communication the whole control is hidden. With it, rows 0, 2 and 3 are
        ' read-only, row 1 is hidden and the update button is enabled.
        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
            Me.Visible = False
        Else
            Me.Visible = True
            m_Prms(0).Enabled = False
            m_Prms(1).Visible = False
            m_Prms(2).Enabled = False
            m_Prms(3).Enabled = False
            btnUpdate.Enabled = True

        End If
        ' Row 4 stays hidden in both cases.
        m_Prms(4).Visible = False

    End Sub

    Private m_Prms() As CParameter
    Private m_SrcRaiseUpdate As CParameter
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53

    ''' <summary>
    ''' Each row is placed under the header at TOP_FOR_FIRST_PARAMETER + Height * index. For
    ''' example, row 2 with a height of 25 sits at 53 + 50 = 103. If construction fails, the
    ''' exception is caught and the slot keeps Nothing.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, _
                                   ByVal a_PrmType As LibTypesPublic.eParameterType)
        Try

            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, Me.FunctionArguments, Me.AppEnvironment, Me.Translator, "")
            Me.Controls.Add(m_Prms(a_LocIdx))
            With m_Prms(a_LocIdx)
                .Left = 0
                .Top = TOP_FOR_FIRST_PARAMETER + .Height * a_LocIdx
                .Width = Me.Width
                AddHandler .ValueChanged, AddressOf ValueChangedByUser
            End With


        Catch excp As Exception

        End Try
    End Sub

    Private WithEvents m_ICommunication As ICommunication

    ''' <summary>
    ''' The ValueChanged handlers are detached before disposing.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        Dim P As CParameter
        For Each P In m_Prms
            RemoveHandler P.ValueChanged, AddressOf ValueChangedByUser
        Next
        m_ICommunication = Nothing
        MyBase.Dispose(True)

        Return MyBase.Close()
    End Function

    ''' <summary>
    ''' Empty slots are skipped. The header text gets two leading spaces.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)
            Dim PrmIdx As Integer
            For PrmIdx = 0 To UBound(m_Prms)
                If Not m_Prms(PrmIdx) Is Nothing Then
                    m_Prms(PrmIdx).SetLanguage(Me.FunctionArguments, a_lng)
                End If
            Next
            With Me.Translator
                Me.lblHeader.Text = "  " & .GetEntry("Ctrl_ThresholdSettings")
                Me.btnUpdate.Text = .GetEntry("btn_ThresholdUpdate")
            End With
        Catch excp As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes the edited value into the argument that the sending row points to, then runs a full
    ''' round trip that includes the pull from the host.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Try
            m_SrcRaiseUpdate = Sender
            Dim arg As IFunctionArgument = Me.FunctionArguments(Sender.ArgIndex)
            arg.Value = Val
            UpdateDB(True)
        Catch excp As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Clears the flag and raises the update event. With upload, it waits until
    ''' UpdateDataFromExternalControl sets the flag, then raises again so the host's second call
    ''' takes the push-and-redraw branch. Without upload it only redraws.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        m_DataFromExternalControlUpdated = False
        RaiseUpdateDataEvent()
        If a_WithUploadFromDB Then
            Do Until m_DataFromExternalControlUpdated
            Loop
            RaiseUpdateDataEvent()
        Else
            UpdateGUI()
        End If
    End Sub


    Private Sub UpdateGUI()
        Dim P As CParameter
        For Each P In m_Prms
            P.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next
    End Sub

    Private m_Caption As String
    Private m_Message As String
    Dim m_DataFromExternalControlUpdated As Boolean
    ''' <summary>
    ''' The first call after the flag is cleared pulls through the base and marks the pull done.
    ''' Later calls push through the base and refresh every row.
    ''' </summary>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        If Not m_DataFromExternalControlUpdated Then
            MyBase.UpdateDataFromExternalControl(a_args, a_env)
            m_DataFromExternalControlUpdated = True
        Else
            MyBase.UpdateDataToExternalControl(a_args, a_env)
            UpdateGUI()

        End If
    End Sub

    ''' <summary>
    ''' Assigning the WithEvents field here hooks or unhooks ReadAsyncEvent, depending on whether
    ''' communication is present.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)
        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            m_ICommunication = Me.AppEnvironment.Communication
        End If
        UpdateGUI()
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Only arguments 0 to 3 are read. The list is built before the communication check.
        Dim lstItems() As String = New String() { _
            Me.FunctionArguments(0).CommunicationItem, _
            Me.FunctionArguments(1).CommunicationItem, _
            Me.FunctionArguments(2).CommunicationItem, _
            Me.FunctionArguments(3).CommunicationItem}

        If m_ICommunication Is Nothing Then Exit Sub

        Me.AppEnvironment.Communication.readAsyncGroup(lstItems)

    End Sub

    ''' <summary>
    ''' After a read completes, one update round followed by a redraw is enough.
    ''' </summary>
    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        UpdateDB(False)
    End Sub

End Class
