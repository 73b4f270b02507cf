' Runs one HART block transfer per job, either reading data from device port 128, 130 or 131 or
' writing a hex string to port 129, and reports the end of the job through the JobFinished event.
' Init must come first: it stores the function arguments and the environment's communication
' object. A public ReadPort/WritePort call then fills m_JobDef, and InitJob sends cmd 111
' OpenPort. After that, each asynchronous response reaches ReadAsyncEvent or ErrorAsyncEvent, and
' the next command depends on m_JobCtrl.State. The sequence runs OpenPort, optional ResetPort,
' Transfer (cmd 112 packets), ClosePort and then RaiseJobFinishEvent. GetAD and GetES decode hex
' strings returned by finished jobs.
Option Strict On
Option Explicit On 
Imports IKS.DTM.PrivateFunctions
Friend Class CHartBlockTransfer

    ''' <summary>
    ''' Styles the progress bar that InitJob and NextTransfer later drive with byte counts of hex
    ''' characters.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        With Me.ProgBar
            .PB_BackColor = Me.BackColor
            .PB_ForeColor = Color.Blue
            .lblPercent.ForeColor = Color.Black
            .Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End With
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so ReadAsyncEvent and ErrorAsyncEvent are attached only while this
    ''' field holds an object, between Init and Close.
    ''' </summary>
    Private WithEvents m_Comm As IKS.DTM.PrivateFunctions.ICommunication
#Region "Properties"
    ''' <summary>
    ''' Holds the accumulated hex string of the last job. For port 129 it is the data being written;
    ''' for reads it begins with the port header and grows by each packet's payload.
    ''' </summary>
    Public ReadOnly Property ExtractedData() As String
        Get
            Return m_JobCtrl.DataString
        End Get
    End Property

    ''' <summary>
    ''' True from InitJob until the job ends through CancelJob or the RaiseJobFinishEvent step
    ''' resets State to NoAction.
    ''' </summary>
    Public ReadOnly Property IsInProgress() As Boolean
        Get
            Return m_JobCtrl.State <> eStates.NoAction
        End Get
    End Property

    ''' <summary>
    ''' Set when the opening cmd 112 request is sent, not when Init or InitJob runs.
    ''' </summary>
    Public ReadOnly Property ActionStartTime() As Date
        Get
            Return m_TimeStamp
        End Get
    End Property

    Public ReadOnly Property IFA() As IFunctionArgument()
        Get
            Return m_FunArgs
        End Get
    End Property

    Public Property TransferText() As String
        Get
            Return Me.lblInfo.Text
        End Get
        Set(ByVal Value As String)
            Me.lblInfo.Text = Value
        End Set
    End Property
#End Region


#Region "Communication"
    ''' <summary>
    ''' A running job is cancelled first, so JobFinished is raised with UserRequest before the
    ''' connection is closed and the references are dropped.
    ''' </summary>
    Friend Function Close() As Boolean
        If m_JobCtrl.State <> eStates.NoAction Then Me.CancelJob(eJobFinishedReason.UserRequest)
        If Not m_Comm Is Nothing Then m_Comm.closeConnection()
        m_FunArgs = Nothing
        m_AppEnv = Nothing
        m_Comm = Nothing
        Return True
    End Function

    'must be called for starting of BT-module
    Friend Function Init(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_StartIdx As Integer) As Boolean
        ' Any exception, for example a null a_env, returns False, and the fields assigned before
        ' the failure keep their new values.
        Try
            m_FunArgs = a_args
            m_AppEnv = a_env
            m_Comm = a_env.Communication
            m_BT_StartIdx = a_StartIdx
            ' The same open call is repeated before every send, so each command works on an open
            ' connection.
            m_Comm.openConnection(TValidateType.vtParameter)
            Return True
        Catch exc As Exception
            Return False
        End Try
    End Function
#End Region

    
#Region " command distribution "
    ''' <summary>
    ''' Each of the 1-, 2- and 4-argument read setups (ports 128, 130, 131) fills m_JobDef the same
    ''' way. Item 0 of the parameter block carries the opening request. The telegram length selects
    ''' three further items: one relative to a_PrmStartIdx and two relative to m_BT_StartIdx. For
    ''' example, with a_TelDataLen 16 the read request uses m_FunArgs(m_BT_StartIdx+3), the open
    ''' response m_FunArgs(a_PrmStartIdx+2) and the segment response m_FunArgs(m_BT_StartIdx+8).
    ''' </summary>
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, ByVal a_DataStartAddr As Integer, ByVal a_DataLen As Integer, ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
        m_JobDef.PortNo = 128
        m_JobDef.TelDataLen = a_TelDataLen
        ' The segment length is always the telegram data length plus 9, so 8 gives 17 and 128
        ' gives 137, which still fits in a Byte.
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_SrcES) & m_RC.ToHex(a_TypeES)
        Dim l_req As Integer
        Dim l_res As Integer
        Dim l_seg As Integer
        ' Only the five telegram sizes 8, 16, 32, 64 and 128 are accepted. Any other value returns
        ' False before InitJob, so no command is sent.
        Select Case a_TelDataLen
            Case 8
                l_req = 2
                l_res = 1
                l_seg = 7
            Case 16
                l_req = 3
                l_res = 2
                l_seg = 8
            Case 32
                l_req = 4
                l_res = 3
                l_seg = 9
            Case 64
                l_req = 5
                l_res = 4
                l_seg = 10
            Case 128
                l_req = 6
                l_res = 5
                l_seg = 11
            Case Else
                ' this cannot really happen
                Return False
        End Select

        ' The request and segment items come from the block-transfer argument range given to Init,
        ' not from the caller's parameter range.
        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + l_req).CommunicationItem
        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + l_res).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + l_seg).CommunicationItem
        Return Me.InitJob()
    End Function
    ''' <summary>
    ''' Reads 1280 bytes starting at offset 0.
    ''' </summary>
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
        Return Me.ReadPort128(a_PrmStartIdx, 0, 1280, a_SrcES, a_TypeES, a_TelDataLen)
    End Function

    ''' <summary>
    ''' Sets up a write of the hex string a_src to port 129. Each item is picked from the caller's
    ''' parameter block by telegram size: for 32, the request is a_PrmStartIdx+8 and the response
    ''' a_PrmStartIdx+13.
    ''' </summary>
    Public Function WritePort129(ByVal a_PrmStartIdx As Integer, ByVal a_src As String, ByVal a_TelDataLen As Byte) As Boolean
        m_JobDef.PortNo = 129
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = 0
        ' Two hex characters make one byte, so 200 characters give a DataLength of 100. An odd
        ' trailing character is not counted.
        m_JobDef.DataLength = a_src.Length \ 2
        m_JobDef.OutputData = a_src

        ' Unlike the read setups, the request and response items for the open step and the data
        ' steps are the same (set after the Select), so NextTransfer treats every response of this
        ' job as a write acknowledgement.
        Select Case a_TelDataLen
            Case 8
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 6).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 11).CommunicationItem
            Case 16
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 7).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 12).CommunicationItem
            Case 32
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 8).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 13).CommunicationItem
            Case 64
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 9).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 14).CommunicationItem
            Case 128
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 10).CommunicationItem
                m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + 15).CommunicationItem
            Case Else
                ' this cannot really happen
                Return False
        End Select
        ' The first telegram's worth of data goes into the open request itself. With telegram size
        ' 32 this is the first 64 hex characters, so a_src must be at least that long or Substring
        ' throws.
        m_JobDef.Cmd112_Req1_ExtraVal = a_src.Substring(0, a_TelDataLen * 2)
        m_JobDef.Cmd112_ReqItem = m_JobDef.Cmd112_Req1_Item
        m_JobDef.Cmd112_ResItem = m_JobDef.Cmd112_Res1_Item
        Return Me.InitJob()
    End Function

    ''' <summary>
    ''' Same pattern as ReadPort128. The open request carries the source, line counts and amplitude,
    ''' and Port130_Src records the source in the job definition.
    ''' </summary>
    Public Function ReadPort130(ByVal a_PrmStartIdx As Integer, ByVal a_DataSrc As Byte, ByVal a_DataStartAddr As Integer, ByVal a_DataLen As Integer, ByVal a_MaxLines As Byte, ByVal a_TransLines As Byte, ByVal a_MaxAmpl As Integer, ByVal a_TelDataLen As Byte) As Boolean
        m_JobDef.PortNo = 130
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen
        m_JobDef.Port130_Src = a_DataSrc
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        ' Builds 5 bytes of extra data: three single bytes followed by the amplitude as a 16-bit
        ' value. SendCommand_112_1 later sends the length 5 in front of this data.
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_DataSrc) & _
         m_RC.ToHex(a_MaxLines) & m_RC.ToHex(a_TransLines) & _
         m_RC.ToHex(m_RC.IntToUInt16(a_MaxAmpl), 1)
        Dim l_req As Integer
        Dim l_res As Integer
        Dim l_seg As Integer
        Select Case a_TelDataLen
            Case 8
                l_req = 2
                l_res = 1
                l_seg = 7
            Case 16
                l_req = 3
                l_res = 2
                l_seg = 8
            Case 32
                l_req = 4
                l_res = 3
                l_seg = 9
            Case 64
                l_req = 5
                l_res = 4
                l_seg = 10
            Case 128
                l_req = 6
                l_res = 5
                l_seg = 11
            Case Else
                ' this cannot really happen
                Return False
        End Select

        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + l_req).CommunicationItem
        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + l_res).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + l_seg).CommunicationItem
        Return Me.InitJob()
    End Function

    ''' <summary>
    ''' Same pattern as ReadPort128, but the open request carries only a_MaxNum as one byte.
    ''' </summary>
    Public Function ReadPort131(ByVal a_PrmStartIdx As Integer, ByVal a_DataStartAddr As Integer, ByVal a_DataLen As Integer, ByVal a_MaxNum As Byte, ByVal a_TelDataLen As Byte) As Boolean
        m_JobDef.PortNo = 131
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_MaxNum)
        Dim l_req As Integer
        Dim l_res As Integer
        Dim l_seg As Integer
        ' This port has no 128 case, so a telegram size of 128 returns False.
        Select Case a_TelDataLen
            Case 8
                l_req = 2
                l_res = 1
                l_seg = 7
            Case 16
                l_req = 3
                l_res = 2
                l_seg = 8
            Case 32
                l_req = 4
                l_res = 3
                l_seg = 9
            Case 64
                l_req = 5
                l_res = 4
                l_seg = 10
            Case Else
                ' this cannot really happen
                Return False
        End Select
        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + l_req).CommunicationItem
        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + l_res).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + l_seg).CommunicationItem
        Return Me.InitJob()
    End Function


    ''' <summary>
    ''' Converts a hex string into a byte array. It then reverses the byte order of each multi-byte
    ''' field in place so later BitConverter reads, such as the one at byte 2 below, see the
    ''' intended values. Fields are 2 or 4 bytes wide at fixed offsets from 0 up to byte 225, then
    ''' at a variable revision directory. It returns False on null, on input that is too short or on
    ''' any unparsable byte pair; in that case a_ArrB may already be partly filled.
    ''' </summary>
    Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        If a_Src Is Nothing Then Return False
        ' 452 hex characters make 226 bytes, which is exactly the span of the fixed fields swapped
        ' below (the last 4-byte group at 222 ends at 225).
        If a_Src.Length < 452 Then Return False

        Dim l_AdrDir As Integer
        Dim l_LenAD As Integer
        Dim p As Integer

        ' Every byte of the input is decoded, so bytes beyond 225 are kept unchanged unless they
        ' fall inside the revision directory.
        l_LenAD = a_Src.Length \ 2
        ReDim a_ArrB(l_LenAD - 1)
        For p = 0 To l_LenAD - 1
            If Not m_RC.FromHex(a_ArrB(p), a_Src, CInt(p * 2)) Then Return False
        Next

        ' Bytes 0 to 11 hold six 16-bit words. After this loop, bytes 2 and 3 hold the directory
        ' address read below.
        For p = 0 To 5
            Array.Reverse(a_ArrB, CInt(2 * p), 2)
        Next
        Array.Reverse(a_ArrB, 12, 4)          'Serial Number
        For p = 0 To 6
            Array.Reverse(a_ArrB, CInt(16 + 2 * p), 2)  'Maker ID
        Next
        For p = 0 To 27
            Array.Reverse(a_ArrB, CInt(32 + 2 * p), 2)  'Tag
        Next
        For p = 0 To 18
            Array.Reverse(a_ArrB, CInt(88 + 4 * p), 4)  'RevISO
        Next
        For p = 0 To 9
            Array.Reverse(a_ArrB, CInt(164 + 2 * p), 2) 'B
        Next
        For p = 0 To 2
            Array.Reverse(a_ArrB, CInt(184 + 4 * p), 4) 'V
        Next
        Array.Reverse(a_ArrB, 196, 2)           'BINF1
        Array.Reverse(a_ArrB, 198, 4)           'BINF2
        ' distance L...P
        For p = 0 To 3
            Array.Reverse(a_ArrB, CInt(202 + 2 * p), 2)
        Next

        For p = 0 To 3
            Array.Reverse(a_ArrB, CInt(210 + 4 * p), 4)
        Next
        ' BT status
        l_AdrDir = Integer.Parse(System.BitConverter.ToUInt16(a_ArrB, 2).ToString)
        ' 65535 marks a missing directory. Otherwise the four words at the address are swapped,
        ' but only when the array is longer than address plus 8 bytes, which keeps Array.Reverse
        ' inside the array.
        If l_AdrDir <> 65535 Then
            If l_LenAD > l_AdrDir + 8 Then  ' revision directory exists
                For p = 0 To 3
                    Array.Reverse(a_ArrB, l_AdrDir + 2 * p, 2)
                Next
                'all other values only for information no conversion needed
            End If
        End If


        Return True
    End Function
#End Region

#Region "Empty spectrum"
    ''' <summary>
    ''' Returns the raw bytes after the first 4 bytes (8 hex characters) of the source. The
    ''' 48-character minimum gives at least 20 bytes. No header field is checked.
    ''' </summary>
    Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        'Version without checking if conditions are met
        If a_Src Is Nothing Then Return False
        If a_Src.Length < 48 Then Return False

        Dim l_LenES As Integer
        ' For a 48-character input: 24 bytes minus 4 gives 20, and byte p is read from hex
        ' position (p+4)*2.
        l_LenES = (a_Src.Length \ 2) - 4
        ReDim a_ArrB(l_LenES - 1)
        Dim p As Integer
        For p = 0 To l_LenES - 1
            If Not m_RC.FromHex(a_ArrB(CInt(p)), a_Src, CInt((p + 4) * 2)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Parses and checks an empty-spectrum header; the positions below are hex-character offsets,
    ''' so 40 is byte 20. a_ES_Out is written only when the result is ES_Correct. The checks run in
    ''' a fixed order, so a bad string reports the first failing rule. A zero point count passes the
    ''' first checks and then returns ES_NotExist.
    ''' </summary>
    Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest
        Dim l_ES As T_EmptySpectrum
        Dim l As Integer
        Dim l_ES_Points As Integer

        If a_Src.Length < 48 Then Return eESDataTest.ES_WrongLengthOfString
        l_ES.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)
        m_RC.FromHex(l_ES.Header.Type, a_Src, 6)
        l_ES.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 40)
        l_ES.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 44)

        ' The total size must equal the spectrum size plus the 24-byte header.
        If l_ES.Header.TotalSize <> l_ES.Header.SpectrumSize + 24 Then Return eESDataTest.ES_WrongLengthOfString
        ' The point count must be 0, 64, 128, 256, 512 or 1024. `And` evaluates every comparison,
        ' which does no harm here.
        If l_ES.Header.PointsNum <> 0 And l_ES.Header.PointsNum <> 64 And l_ES.Header.PointsNum <> 128 And _
           l_ES.Header.PointsNum <> 256 And l_ES.Header.PointsNum <> 512 And l_ES.Header.PointsNum <> 1024 Then _
            Return eESDataTest.ES_WrongPointsNum

        ' Type 0 needs a spectrum size of 2 bytes per point and type 1 needs 4. For example, 128
        ' points of type 0 require SpectrumSize 256 and TotalSize 280.
        Select Case l_ES.Header.Type
            Case 0 '1-byte
                l_ES_Points = l_ES.Header.PointsNum * 2
            Case 1 '2-byte
                l_ES_Points = l_ES.Header.PointsNum * 4
            Case Else
                Return eESDataTest.ES_WrongSpectrumType
        End Select
        ' Here l_ES_Points is a byte count derived from the header, not a point count.
        If l_ES_Points <> l_ES.Header.SpectrumSize Then Return eESDataTest.ES_WrongSpectrumSize

        ' The variable is reused for the number of data bytes that follow the 24-byte header. For
        ' the 128-point example the string must have at least (24+256)*2 = 560 characters.
        l_ES_Points = a_Src.Length \ 2 - 24
        If l_ES_Points < l_ES.Header.SpectrumSize Then Return eESDataTest.ES_WrongDataSize
        ' The size checks come before this test, so an empty spectrum with inconsistent sizes
        ' reports the size error rather than ES_NotExist.
        If l_ES.Header.PointsNum = 0 Then Return eESDataTest.ES_NotExist

        m_RC.FromHex(l_ES.Header.Source, a_Src, 4)
        m_RC.FromHex(l_ES.Header.Recording, a_Src, 8)
        m_RC.FromHex(l_ES.Header.Gain, a_Src, 10)
        l_ES.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 12)
        l_ES.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 16)
        m_RC.FromHex(l_ES.Header.DistanceMin, a_Src, 24, 0)
        m_RC.FromHex(l_ES.Header.DistanceMax, a_Src, 32, 0)
        ' Entries are 2 bytes each, read every 4 hex characters from position 48. Type 0 is read
        ' unsigned and type 1 signed. A SpectrumSize of 256 gives 128 entries.
        ReDim l_ES.ES_Data(l_ES.Header.SpectrumSize \ 2 - 1)
        For l = 0 To l_ES.ES_Data.Length - 1
            Select Case l_ES.Header.Type
                Case 0
                    l_ES.ES_Data(l) = m_RC.GetIntegerFromUint16(a_Src, CInt(48 + (l * 4)))
                Case 1
                    l_ES.ES_Data(l) = m_RC.GetIntegerFromInt16(a_Src, CInt(48 + (l * 4)))
            End Select
        Next
        a_ES_Out = l_ES
        Return eESDataTest.ES_Correct
    End Function

#End Region

#Region " request technique "
    ''' <summary>
    ''' Sends a cmd 111 port-control request (open, reset or close) through the first two
    ''' block-transfer items. Errors are shown to the user and do not change the job state, so the
    ''' job then waits for an event that may never come.
    ''' </summary>
    Private Sub SendCommand_111(ByVal a_PortNum As Byte, ByVal a_Fct As eFct, ByVal a_SegLen As Byte, ByVal a_StartCnt As Short)
        Try
            ' Once TerminateJob has set the flag, nothing is sent. The cancel takes effect in the
            ' next event handler.
            If m_JobCtrl.CancelJobFlag Then Return

            m_Req_Item(0) = m_FunArgs(m_BT_StartIdx + 0).CommunicationItem
            m_Res_Item(0) = m_FunArgs(m_BT_StartIdx + 1).CommunicationItem
            With m_RC
                ' Request layout: port number, function code, segment length, then the start
                ' counter as a 16-bit value.
                m_Req_Val(0) = .ToHex(a_PortNum) & .ToHex(CByte(a_Fct)) & .ToHex(a_SegLen) & .ToHex(a_StartCnt, 0)
            End With
            m_Comm.openConnection(TValidateType.vtParameter)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)

        Catch exc As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 111 " & vbCrLf & exc.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the opening cmd 112 request of the Transfer state. Its length byte is the extra data's
    ''' byte count, followed by two zero words and the extra data. For port 128 the extra data is 2
    ''' bytes, so the length is 2.
    ''' </summary>
    Private Sub SendCommand_112_1()
        Try
            If m_JobCtrl.CancelJobFlag Then Return

            m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item
            m_Res_Item(0) = m_JobDef.Cmd112_Res1_Item
            With m_RC
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & _
                               .ToHex(CByte(0)) & _
                               .ToHex(CByte(m_JobDef.Cmd112_Req1_ExtraVal.Length \ 2)) & _
                               .ToHex(0S, 1) & _
                               .ToHex(0S, 1) & _
                               m_JobDef.Cmd112_Req1_ExtraVal
            End With
            ' Blocks the calling thread for 4 seconds before a port 130 open request.
            If m_JobDef.PortNo = 130 Then
                System.Threading.Thread.Sleep(4000)
            End If
            m_Comm.openConnection(TValidateType.vtParameter)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
            ' Recorded after the request is queued, so ActionStartTime marks the start of the
            ' transfer step.
            m_TimeStamp = Date.Now
        Catch exc As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112_1 " & vbCrLf & exc.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Requests one read segment at a_Offset with zero length and zero count fields. The response
    ''' item decides which telegram size the device answers with.
    ''' </summary>
    Private Sub SendCommand_112_Read(ByVal a_fct As eFct, ByVal a_Offset As Integer)
        Try
            If m_JobCtrl.CancelJobFlag Then Return

            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem
            With m_RC
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & _
                               .ToHex(CByte(a_fct)) & _
                               .ToHex(CByte(0)) & _
                               .ToHex(0S, 1) & _
                               .ToHex(.IntToUInt16(a_Offset), 1)
            End With

            m_Comm.openConnection(TValidateType.vtParameter)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)

        Catch exc As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & exc.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one telegram of a_HexExtraData starting at byte a_Offset, with the offset written in
    ''' both 16-bit fields.
    ''' </summary>
    Private Sub SendCommand_112_Write(ByVal a_fct As eFct, ByVal a_Offset As Integer, ByVal a_HexExtraData As String)
        Try
            If m_JobCtrl.CancelJobFlag Then Return
            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem
            ' When fewer than one telegram remains, the offset is moved back so a full telegram
            ' still fits. With 100 bytes and size 32, offset 96 becomes (200-64)\2 = 68, so bytes
            ' 68 to 99 are sent. The ReadyToClose call with offset 100 is handled the same way.
            If a_HexExtraData.Length - 2 * a_Offset < m_JobDef.TelDataLen * 2 Then
                a_Offset = CInt(a_HexExtraData.Length - m_JobDef.TelDataLen * 2) \ 2
            End If
            Dim l_Val As String = a_HexExtraData.Substring(a_Offset * 2, m_JobDef.TelDataLen * 2)
            With Me.m_RC
                ' Unlike the read request, the length byte here is the telegram data length.
                Me.m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & _
                                  .ToHex(CByte(a_fct)) & _
                                  .ToHex(m_JobDef.TelDataLen) & _
                                  .ToHex(.IntToUInt16(a_Offset), 1) & _
                                  .ToHex(.IntToUInt16(a_Offset), 1) & _
                                  l_Val
            End With

            m_Comm.openConnection(TValidateType.vtParameter)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch exc As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbCrLf & exc.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

#Region " ctrl structure "
    Private m_AppEnv As IAppEnvironment

    Friend Event JobFinished(ByVal a_Reason As eJobFinishedReason)

    Private m_RC As New CRawConv

    Private m_TimeStamp As Date

    ''' <summary>
    ''' Single-element item groups for readAsyncGroup. NextTransfer compares m_Req_Item(0) with the
    ''' open item to tell which request a response answers, so each send must overwrite these before
    ''' its call.
    ''' </summary>
    Private m_Req_Item(0) As String
    Private m_Req_Val(0) As String
    Private m_Res_Item(0) As String

    ''' <summary>
    ''' Filled by GetES from fixed hex positions in the source string.
    ''' </summary>
    Friend Structure T_EmptySpectrumHeader
        Public TotalSize As Integer
        Public Source As Byte
        Public Type As Byte
        Public Recording As Byte
        Public Gain As Byte
        Public SpectraOptions As Integer
        Public Range As Single 'in [mm]
        Public DistanceMin As Single 'in[m]
        Public DistanceMax As Single 'in[m]
        Public PointsNum As Integer
        Public SpectrumSize As Integer 'size of the ES data in bytes
    End Structure

    Friend Structure T_EmptySpectrum
        Public Header As T_EmptySpectrumHeader
        Public ES_Data() As Integer
    End Structure

    ''' <summary>
    ''' Mutable job state shared by InitJob, NextTransfer, CancelJob and both event handlers.
    ''' TaskFailed and PortOpened are only ever written in this class.
    ''' </summary>
    Private Structure T_TASK_CONTROL
        Public CancelJobFlag As Boolean
        Public TaskFailed As Boolean            'True: Die BT-TASK muss wegen eines Fehlers abgebrochen (1. Cancel-Anwenderanforderung, 2. Timeout, 3. Transferfehler)
        Public FinishReason As eJobFinishedReason
        Public State As eStates
        Public WaitPortHeader As Boolean
        Public PortOpened As Boolean            'nur bei Dauerlesen: Wenn Port einmal geöffnet wurde, wird True
        Public PortTotalSize As Integer         'Portheader nur wenn PortOpened=True
        Public BlockStartOffset As Integer      'Start der Blocktransfer-Daten im Portangebot
        Public BlockSize As Integer
        Public ActualDataOffset As Integer      'aktuelle DataOffset
        Public DataString As String             'Nutzdaten-Hexstring
        Public PortHeader As String             'Port-Header Hexstring mit 14Bytes
    End Structure
    Private m_JobCtrl As T_TASK_CONTROL

    ''' <summary>
    ''' Filled by a ReadPort/WritePort call and read unchanged for the rest of the job.
    ''' </summary>
    Private Structure T_TASK_DEFINITION
        Public PortNo As Byte
        Public DataStartOffset As Integer       'Beginn des Ausgabe-Ausschnittes im Portangebot in Bytes
        Public DataLength As Integer            'Bytes
        Public SegLen As Byte
        Public TelDataLen As Byte               'byte
        Public OutputData As String
        Public Port130_Src As Byte
        'Alles Funadressen als string
        Public Cmd112_Req1_Item As String       'cmd 112 im Open-Request-Paket: z.B. Port128-FunAdrse (StartCommunication)
        Public Cmd112_Req1_ExtraVal As String   '              --"--             Hexstring, 2Bytes-ES-src, Type
        Public Cmd112_Res1_Item As String       'cmd 112 im Open-Response-Paket
        Public Cmd112_ReqItem As String         'cmd 112 im Read/Write-Request-Paket: z.B. Port 8/16/32-Byte-FunAdr
        Public Cmd112_ResItem As String         '              --"--                  Response-Paket
    End Structure
    Private m_JobDef As T_TASK_DEFINITION

    Private m_BT_StartIdx As Integer

    Friend Enum eESDataTest As Integer
        ES_Correct
        ES_NotExist
        ES_WrongPointsNum
        ES_WrongSpectrumSize
        ES_WrongDataSize
        ES_WrongLengthOfString
        ES_WrongSpectrumType
    End Enum

    ''' <summary>
    ''' The values are sent as a byte through CByte, so their order sets the function codes on the
    ''' wire: TransferData 0 up to PortClosed 4.
    ''' </summary>
    Private Enum eFct As Integer
        TransferData
        OpenPort
        ResetPort
        ReadyToClose
        PortClosed
    End Enum

    Friend Enum eJobFinishedReason As Integer
        Success
        OpenPortFailed
        BlockDataMissing
        BlockDataSmall
        TranfserError
        UserRequest
        ConnectionBroken
    End Enum

    ''' <summary>
    ''' The state names the command whose response is awaited next. CompleteUpload is handled in
    ''' ErrorAsyncEvent only, and no code here sets it.
    ''' </summary>
    Private Enum eStates As Integer
        NoAction
        OpenPort
        ResetPort
        Transfer
        ClosePort
        CompleteUpload
        RaiseJobFinishEvent
    End Enum

#End Region

#Region " task/packet cmd - control "
    Private m_FunArgs() As IFunctionArgument

    ''' <summary>
    ''' Ends the job immediately, without the port close sequence. It aborts pending asynchronous
    ''' requests and raises JobFinished synchronously with a_reason.
    ''' </summary>
    Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)
        m_JobCtrl.TaskFailed = True
        m_JobCtrl.FinishReason = a_reason
        m_JobCtrl.State = eStates.NoAction
        ' The flag is cleared so that the next job does not start already cancelled.
        m_JobCtrl.CancelJobFlag = False

        If Me.m_Comm Is Nothing = False Then
            m_Comm.abortAllAsync()
        End If

        RaiseEvent JobFinished(m_JobCtrl.FinishReason)
    End Sub

    ''' <summary>
    ''' Checks the job definition and starts the state machine. It returns False, without sending
    ''' anything, when the first block-transfer item is empty or the range leaves 0 to 65535.
    ''' </summary>
    Private Function InitJob() As Boolean
        If m_FunArgs(m_BT_StartIdx + 0).CommunicationItem = "" Then
            'wenn Inbetriebnahme: Abfrage 
            m_AppEnv.ShowMessage("Device is not connected", "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' `Or` evaluates every test. A negative start, or a length outside 0 to 65535, is
        ' rejected.
        If m_JobDef.DataStartOffset < 0 Or m_JobDef.DataLength > 65535 Or m_JobDef.DataLength < 0 Then
            'Error: Field is not initialized or has wrong type. !Prüfung, ob Konsistenz hergestellt wurde!
            'Error: ...output data is too short
            Return False
        End If

        If m_JobDef.DataStartOffset + m_JobDef.DataLength > 65535 Then
            'Konsistenz zwischen Reportausschnitt (Start, Länge) und
            'FunArgArray ist nicht gegeben
            'TransferConsistError
            Return False
        End If
        ' Resets only the fields a new job depends on. PortHeader and PortTotalSize are
        ' overwritten when the first read packet arrives.
        m_JobCtrl.CancelJobFlag = False
        m_JobCtrl.TaskFailed = False
        m_JobCtrl.PortOpened = False
        m_JobCtrl.State = eStates.OpenPort
        m_JobCtrl.ActualDataOffset = m_JobDef.DataStartOffset
        m_JobCtrl.DataString = m_JobDef.OutputData
        ' The maximum is set in hex characters, twice the byte length, to match how ProgBar.Value
        ' is fed later.
        ProgBar.SetValue(0R, 0R, CDbl(m_JobDef.DataLength * 2))
        SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0S)
        Return True
    End Function

    ''' <summary>
    ''' Handles one Transfer response and returns True while more packets follow. False tells
    ''' ReadAsyncEvent to start closing the port with Success. The response hex starts with port
    ''' number, result code and the payload byte count.
    ''' </summary>
    Private Function NextTransfer(ByVal a_args As IReadItemEventArgs) As Boolean
        Dim l_rc As Byte
        Dim l_portNr As Byte
        Dim l_sts As Byte
        Dim l_raw As String

        Dim l_val As String = a_args.Value

        Try
            ' The values are read at hex offsets 0, 2 and 4, i.e. bytes 0, 1 and 2.
            m_RC.FromHex(l_portNr, l_val, 0)
            m_RC.FromHex(l_rc, l_val, 2)
            m_RC.FromHex(l_sts, l_val, 4)

            '   Send write-port data rep. Get Port data
            If m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item Then
                ' This branch runs for the response to the opening cmd 112 request, and for every
                ' response of a port 129 job because its data item equals the open item.
                Select Case l_portNr
                    Case 129
                        ProgBar.Value = CDbl(m_JobCtrl.ActualDataOffset * 2)    'ES hat nur 1 Byte
                        ' Sends the next telegram and advances by the telegram size. With 100
                        ' bytes and size 32, sends happen at 0, 32, 64 and 96 (moved back to 68),
                        ' then 128 ends the writing.
                        If m_JobCtrl.ActualDataOffset < m_JobDef.DataLength Then
                            SendCommand_112_Write(eFct.TransferData, m_JobCtrl.ActualDataOffset, m_JobCtrl.DataString)
                            m_JobCtrl.ActualDataOffset += m_JobDef.TelDataLen
                        Else
                            Return False
                        End If
                    Case Else
                        'Portheader als erstes abfragen, weil es die Länge enthält
                        m_JobCtrl.WaitPortHeader = True
                        ' The first read is always at offset 0, and its payload is taken as the
                        ' port header.
                        SendCommand_112_Read(eFct.TransferData, 0I)
                End Select
                Return True
            End If
            ' Drops the first 14 hex characters (7 bytes) of the response, leaving the payload.
            l_raw = l_val.Remove(0I, 14I)
            ' Cuts the data to l_sts bytes. If fewer chars arrived than l_sts announces, Remove
            ' throws and the Catch below cancels the job.
            l_raw = l_raw.Remove(CInt(l_sts * 2), l_raw.Length - CInt(l_sts * 2))   'remove trash offset:
            ' The header packet resets DataString, sets the progress maximum from the header's
            ' first 16-bit size, and is then appended like any other payload, so ExtractedData
            ' starts with it.
            If m_JobCtrl.WaitPortHeader Then
                m_JobCtrl.WaitPortHeader = False
                m_JobCtrl.PortHeader = l_raw    'nur Kopie, darf sich nicht ausräumen
                m_JobCtrl.DataString = ""
                Dim l_tsize As UInt16
                m_RC.FromHex(l_tsize, m_JobCtrl.PortHeader, 0I, 0)
                m_JobCtrl.PortTotalSize = m_RC.UInt16ToInt(l_tsize)
                ProgBar.SetValue(0R, 0R, CDbl(m_JobCtrl.PortTotalSize * 2))
            End If
            ' The offset advances by the bytes actually received, starting from the
            ' DataStartOffset set in InitJob.
            m_JobCtrl.DataString &= l_raw
            m_JobCtrl.ActualDataOffset += l_sts

            ProgBar.Value = CDbl(m_JobCtrl.DataString.Length)
            ' Reading continues until DataLength bytes have arrived, or stops early when the
            ' result code is 3. With the default 1280 bytes, 2560 hex characters are needed.
            If m_JobDef.DataLength * 2I > m_JobCtrl.DataString.Length Then          '2 Byte Portdaten in einem Hexsting
                If 3 <> l_rc Then
                    SendCommand_112_Read(eFct.TransferData, m_JobCtrl.ActualDataOffset)
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch exc As Exception
            ' An exception ends the job as a transfer error. True is returned so ReadAsyncEvent
            ' does not start the close sequence that reports Success.
            Me.CancelJob(eJobFinishedReason.TranfserError)
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Only sets the flag. Sends are suppressed, and the next response or error event ends the job
    ''' with UserRequest.
    ''' </summary>
    Public Sub TerminateJob()
        m_JobCtrl.CancelJobFlag = True
    End Sub

    ''' <summary>
    ''' Error responses are handled by state. Communication-class errors with no code or a zero
    ''' first code end the job as ConnectionBroken before the state is looked at.
    ''' </summary>
    Private Sub ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
        If m_JobCtrl.CancelJobFlag Then
            Me.CancelJob(eJobFinishedReason.UserRequest)
            Return
        End If
        Try
            ' Each of the three tests returns after CancelJob, so ResponseCode(0) is never read
            ' from a null or empty array.
            If a_args.ResponseCodeClass = TResponseCodeClass.rccCommunication Then

                If ((a_args.ResponseCode Is Nothing)) Then
                    Me.CancelJob(eJobFinishedReason.ConnectionBroken)
                    Return
                End If
                If (a_args.ResponseCode.Length = 0) Then
                    Me.CancelJob(eJobFinishedReason.ConnectionBroken)
                    Return
                End If
                If (a_args.ResponseCode(0) = 0) Then
                    Me.CancelJob(eJobFinishedReason.ConnectionBroken)
                    Return
                End If
            End If

            ' Any exception in here, for example from ResponseCode(0) on an empty array in another
            ' class, is swallowed and leaves the state unchanged.
            Select Case m_JobCtrl.State

                ' Errors in this state are ignored.
                Case eStates.CompleteUpload

                Case eStates.RaiseJobFinishEvent
                    Me.CancelJob(eJobFinishedReason.TranfserError)

                ' Only an error on the awaited open response counts. Code 10 leads to a port
                ' reset, as in ReadAsyncEvent; any other code ends the job as OpenPortFailed.
                Case eStates.OpenPort
                    If (a_args.Item = m_Res_Item(0)) Then
                        If (a_args.ResponseCode(0) = 10) Then
                            m_JobCtrl.State = eStates.ResetPort
                            SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0S)
                        Else
                            CancelJob(eJobFinishedReason.OpenPortFailed)
                        End If
                    End If

                Case eStates.ResetPort
                    CancelJob(eJobFinishedReason.OpenPortFailed)

                Case eStates.ClosePort
                    CancelJob(eJobFinishedReason.TranfserError)

                ' An error during the transfer does not cancel the job. It starts the normal close
                ' sequence, so the port is still released, and the job ends as a transfer error.
                Case eStates.Transfer
                    m_JobCtrl.State = eStates.ClosePort
                    m_JobCtrl.FinishReason = eJobFinishedReason.TranfserError
                    If m_JobDef.PortNo = 129 Then
                        SendCommand_112_Write(eFct.ReadyToClose, CInt(m_JobCtrl.DataString.Length \ 2), m_JobCtrl.DataString)
                    Else
                        SendCommand_112_Read(eFct.ReadyToClose, 0I)
                    End If
            End Select
        Catch exc As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Advances the state machine for each successful response. The command that produces the next
    ''' response is sent before or after the state change, but the response always arrives after
    ''' this handler returns.
    ''' </summary>
    Private Sub ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
        If m_JobCtrl.CancelJobFlag Then
            Me.CancelJob(eJobFinishedReason.UserRequest)
            Return
        End If

        ' RaiseJobFinishEvent is the last step. It reports FinishReason as set when closing began:
        ' Success, or TranfserError from the Transfer case in ErrorAsyncEvent.
        Select Case m_JobCtrl.State
            Case eStates.RaiseJobFinishEvent
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(m_JobCtrl.FinishReason)

            ' Any other response code lets the transfer start directly with the opening cmd 112
            ' request.
            Case eStates.OpenPort
                If a_args.ResponseCode(0) = 10 Then  ' 10 port yet open  = normal, continue but first we must reset the port
                    m_JobCtrl.State = eStates.ResetPort
                    SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0S)
                Else
                    m_JobCtrl.State = eStates.Transfer
                    SendCommand_112_1()
                End If

            Case eStates.ResetPort
                m_JobCtrl.State = eStates.Transfer
                SendCommand_112_1()

            Case eStates.ClosePort
                ' Close sequence: after ReadyToClose is confirmed, cmd 111 PortClosed is sent, and
                ' its response raises JobFinished with the reason set when the sequence began.
                SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0S)
                m_JobCtrl.State = eStates.RaiseJobFinishEvent

            Case eStates.Transfer
                ' Checks the cancel flag again, although the top of this handler has already done
                ' so.
                If m_JobCtrl.CancelJobFlag Then
                    Me.CancelJob(eJobFinishedReason.UserRequest)
                Else
                    ' On completion, port 129 first sends ReadyToClose and waits for its
                    ' confirmation in ClosePort. Read ports skip that step and send PortClosed at
                    ' once.
                    If Not Me.NextTransfer(a_args) Then
                        Select Case m_JobDef.PortNo
                            Case 129
                                SendCommand_112_Write(eFct.ReadyToClose, CInt(m_JobCtrl.DataString.Length \ 2), m_JobCtrl.DataString)
                                m_JobCtrl.State = eStates.ClosePort
                                m_JobCtrl.FinishReason = eJobFinishedReason.Success
                            Case Else
                                SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0S)
                                m_JobCtrl.State = eStates.RaiseJobFinishEvent
                                m_JobCtrl.FinishReason = eJobFinishedReason.Success
                        End Select
                    End If
                End If
        End Select
    End Sub
#End Region

End Class
