' Runs a block transfer from a device port as a state machine driven by the asynchronous events of
' an ICommunication object, and decodes the hex strings it returns. Init binds the function
' arguments, environment and connection. ReadPort128 or ReadPort130 fill the task definition, and
' InitJob sends command 111 to open the port. ReadAsyncEvent and ErrorAsyncEvent then move
' m_JobCtrl.State through open, an optional reset and reopen, repeated command 112 reads that
' append to a hex string, and a close step, after which JobFinished is raised. A new job
' overwrites the shared request arrays and task records, so a job must finish or be cancelled
' before the next one starts; the result is read through ExtractedData and decoded with GetAD or
' GetES.
Imports MIDETRA.DTM.PrivateFunctions
Class CHBT_2

    ''' <summary>
    ''' Highest index of m_FunArgs scanned by UploadConfigData.
    ''' </summary>
    Private Const C_PARAMETERS_FOR_UPLOAD As Integer = 100
    ''' <summary>
    ''' Equals the 1168 bytes that GetAD decodes.
    ''' </summary>
    Private Const C_ANALYSIS_DATA_BLOCK_SIZE As Integer = 1168

    ''' <summary>
    ''' Declared WithEvents so that its ReadAsyncEvent and ErrorAsyncEvent drive the job; Close sets
    ''' it to Nothing, which also detaches those handlers.
    ''' </summary>
    Private WithEvents m_Comm As ICommunication
    Private m_RC As New CRawConv
    ''' <summary>
    ''' Set when the first command 112 is sent and returned by ActionStartTime.
    ''' </summary>
    Private m_TimeStamp As DateTime '2009.04.27

    ''' <summary>
    ''' Single-element request, value and response arrays reused by every SendCommand_* method;
    ''' NextTransfer compares m_Req_Item(0) with Cmd112_Req1_Item to tell the first 112 reply from
    ''' the data replies.
    ''' </summary>
    Private m_Req_Item() As String = New String(0) {}
    Private m_Req_Val() As String = New String(0) {}
    Private m_Res_Item() As String = New String(0) {}
    ''' <summary>
    ''' Replies still expected after UploadConfigData; lowered in ReadAsyncEvent once per matching
    ''' argument.
    ''' </summary>
    Private m_ParameterCounter As Integer

    Private m_JobDef As T_TASK_DEFINITION
    Private m_JobCtrl As T_TASK_CONTROL

    ''' <summary>
    ''' Base index of the block-transfer items in m_FunArgs: +0 and +1 are the command 111 request
    ''' and response items, +2 to +6 the command 112 request items and +7 to +11 the response items
    ''' for telegram sizes 8 to 128.
    ''' </summary>
    Private m_BT_StartIdx As Integer
    Private m_FunArgs() As IFunctionArgument
    Private m_AppEnv As IAppEnvironment

    Friend Event JobFinished(ByVal a_Reason As eJobFinishedReason)

    ''' <summary>
    ''' Cancels a running job first, which raises JobFinished with UserRequest, then closes the
    ''' connection and drops the references, so Init must run again before another job. Always
    ''' returns True.
    ''' </summary>
    Friend Function Close() As Boolean
        If m_JobCtrl.State <> CHBT_2.eStates.NoAction Then
            CancelJob(eJobFinishedReason.UserRequest)
        End If
        If m_Comm Is Nothing Then
        Else
            m_Comm.closeConnection()
        End If
        m_FunArgs = Nothing
        m_AppEnv = Nothing
        m_Comm = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Any exception returns False; fields assigned before the failure keep their new values.
    ''' </summary>
    Friend Function Init(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_StartIdx As Integer) As Boolean
        Try
            m_FunArgs = a_args
            m_AppEnv = a_env
            m_Comm = a_env.Communication
            m_Comm.openConnection(TValidateType.NoValidation)
            m_BT_StartIdx = a_StartIdx
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets up a read of port 128 and starts it through InitJob. Returns False for a telegram size
    ''' other than 8, 16, 32, 64 or 128, or when InitJob rejects the job. The first 112 request
    ''' carries the two bytes a_SrcES and a_TypeES as extra data.
    ''' </summary>
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, ByVal a_DataStartAddr As Integer, ByVal a_DataLen As Integer, ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
        Dim TEMP1 As Integer, TEMP2 As Integer, TEMP3 As Integer
        '
        '20090623
        '1) Pro pripad TelDataLen = 255 -> nefunguje prenos AD spektra (ObjPAl v terminalu), ani ES spektra. 
        'Problem je ze pokud se jedna o HAR19.EXE (protokol), tak se po 160 polozkach uvolni komunikace , toto se ma nastavit z pracovnich vykonu.
        '
        'v HABT.bas se nerozlisuje zadna typ pro tyto dva prenosy, ale zda je to pro ES pro River nebo Mainland 
        '
        m_JobDef.PortNo = 128
        m_JobDef.TelDataLen = a_TelDataLen
        ' Segment length is the telegram data length plus 9, so 32 gives 41; it is sent with every
        ' command 111.
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen
        '
        m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
        m_JobDef.Cmd112_Req1_ExtraVal = m_RC.ToHex(a_SrcES) & m_RC.ToHex(a_TypeES)
        '
        Select Case a_TelDataLen
            Case 8
                TEMP1 = 2
                TEMP2 = 1
                TEMP3 = 7
            Case 16
                TEMP1 = 3
                TEMP2 = 2
                TEMP3 = 8
            Case 32
                TEMP1 = 4
                TEMP2 = 3
                TEMP3 = 9
            Case 64
                TEMP1 = 5
                TEMP2 = 4
                TEMP3 = 10
            Case 128
                TEMP1 = 6
                TEMP2 = 5
                TEMP3 = 11
            Case Else
                Return False
        End Select
        '
        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + TEMP1).CommunicationItem
        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + TEMP2).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + TEMP3).CommunicationItem
        '
        Return InitJob()


    End Function
    Public Function ReadPort128(ByVal a_PrmStartIdx As Integer, ByVal a_SrcES As Byte, ByVal a_TypeES As Byte, ByVal a_TelDataLen As Byte) As Boolean
        ' Reads 1280 bytes (8 × 160) from offset 0, which passes InitJob's unsigned 16-bit range
        ' check.
        Return ReadPort128(a_PrmStartIdx, 0, 8 * 160, a_SrcES, a_TypeES, a_TelDataLen)
    End Function
    ''' <summary>
    ''' Same setup as ReadPort128 for port 130, except that the first 112 request carries no extra
    ''' data, so its length byte is 0.
    ''' </summary>
    Public Function ReadPort130(ByVal a_PrmStartIdx As Integer, ByVal a_DataSrc As Byte, ByVal a_DataStartAddr As Integer, ByVal a_DataLen As Integer, ByVal a_MaxLines As Byte, ByVal a_TransLines As Byte, ByVal a_MaxAmpl As Integer, ByVal a_TelDataLen As Byte) As Boolean
        Dim TEMP1 As Integer, TEMP2 As Integer, TEMP3 As Integer
        m_JobDef.PortNo = 130
        m_JobDef.TelDataLen = a_TelDataLen
        m_JobDef.SegLen = CByte(a_TelDataLen + 9)
        m_JobDef.DataStartOffset = a_DataStartAddr
        m_JobDef.DataLength = a_DataLen
        '
        m_JobDef.Port130_Src = a_DataSrc
        ' Port130_Src is stored, but every source value takes the same branch.
        Select Case m_JobDef.Port130_Src
            Case Else
                m_JobDef.Cmd112_Req1_Item = m_FunArgs(a_PrmStartIdx + 0).CommunicationItem
                m_JobDef.Cmd112_Req1_ExtraVal = ""
        End Select
        Select Case a_TelDataLen
            Case 8
                TEMP1 = 2
                TEMP2 = 1
                TEMP3 = 7
            Case 16
                TEMP1 = 3
                TEMP2 = 2
                TEMP3 = 8
            Case 32
                TEMP1 = 4
                TEMP2 = 3
                TEMP3 = 9
            Case 64
                TEMP1 = 5
                TEMP2 = 4
                TEMP3 = 10
            Case 128
                TEMP1 = 6
                TEMP2 = 5
                TEMP3 = 11
            Case Else
                Return False
        End Select

        '
        m_JobDef.Cmd112_ReqItem = m_FunArgs(m_BT_StartIdx + TEMP1).CommunicationItem
        m_JobDef.Cmd112_Res1_Item = m_FunArgs(a_PrmStartIdx + TEMP2).CommunicationItem
        m_JobDef.Cmd112_ResItem = m_FunArgs(m_BT_StartIdx + TEMP3).CommunicationItem
        '
        Return InitJob()
    End Function
    ''' <summary>
    ''' Decodes the first 1168 bytes of a hex string into a_ArrB. The string needs at least 2336
    ''' characters, and anything past them is ignored. Returns False at the first pair that does not
    ''' decode, leaving the array partly filled.
    ''' </summary>
    Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        '2009.04.28
        Dim i As Integer
        If a_Src Is Nothing Then Return False
        If a_Src.Length < 2336 Then Return False
        '
        With Me
            ' Because a_ArrB is ByRef, the caller receives a new 1168-element array.
            ReDim a_ArrB(1167)
            '
            For i = 0 To 1167
                If Not m_RC.FromHex(a_ArrB(i), a_Src, i * 2) Then
                    Return False
                End If
            Next
            Return True
        End With
    End Function
    '
    '2008.12.18
    Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        '
        Dim ArrItems As Integer
        Dim i As Integer
        '
        If a_Src Is Nothing Then Return False
        ' At least 24 bytes (48 hex characters) are required, the size of the header read by the
        ' other GetES overload.
        If a_Src.Length < 48 Then Return False
        '
        With Me
            ' Drops the first four bytes and decodes the rest. For example, 48 characters give 24
            ' bytes and a 20-element array; an odd trailing character is lost to the integer
            ' division.
            ArrItems = a_Src.Length \ 2 - 4 '-EsTotalSize {2}, Source-type {1}, Recording{1} 
            ReDim a_ArrB(ArrItems - 1)
            '
            For i = 0 To a_ArrB.Length - 1
                ' Index (i + 4) * 2 steps over the 8 skipped hex characters; a bad pair returns
                ' False with the array partly filled.
                If Not m_RC.FromHex(a_ArrB(i), a_Src, (i + 4) * 2) Then
                    Return False
                End If
            Next
            '
            Return True
        End With
    End Function
    '
    '2008.12.18
    Friend Structure T_EmptySpectrum
        ''' <summary>
        ''' ES_Data holds one entry per 16-bit value of the spectrum, SpectrumSize / 2 entries in
        ''' all.
        ''' </summary>
        Public Header As T_EmptySpectrumHeader
        Public ES_Data() As Integer
    End Structure
    '
    '2008.12.18
    Friend Structure T_EmptySpectrumHeader
        ''' <summary>
        ''' Byte positions in the 24-byte header as GetES reads them: TotalSize 0, Source 2, Type 3,
        ''' Recording 4, Gain 5, SpectraOptions 6, Range 8, DistanceMin 12, DistanceMax 16,
        ''' PointsNum 20, SpectrumSize 22.
        ''' </summary>
        Dim TotalSize As Integer
        Dim Source As Byte 'db
        Dim Type As Byte 'db
        Dim Recording As Byte 'db
        Dim Gain As Byte 'db
        Dim SpectraOptions As Integer
        Dim Range As Single
        Dim DistanceMin As Single
        Dim DistanceMax As Single
        Dim PointsNum As Integer
        Dim SpectrumSize As Integer
    End Structure
    '
    '2008.12.18
    Friend Enum eESDataTest As Integer
        ''' <summary>
        ''' Results of the structure overload of GetES; a_ES_Out is filled only with ES_Correct.
        ''' </summary>
        ES_Correct = 0
        ES_NotExist = 1
        ES_WrongPointsNum = 2
        ES_WrongSpectrumSize = 3
        ES_WrongDataSize = 4
        ES_WrongLengthOfString = 5
        ES_WrongSpectrumType = 6
    End Enum
    ''' <summary>
    ''' Checks the header against itself and against the string length, in this order: total size,
    ''' point count, type, spectrum size, data size, then an empty spectrum. a_ES_Out is assigned
    ''' only after every check passes and is left unchanged otherwise.
    ''' </summary>
    Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest
        '
        Dim m_ES As T_EmptySpectrum
        Dim TEMP1 As Integer
        '
        If a_Src.Length < 48 Then Return eESDataTest.ES_WrongLengthOfString
        '
        With Me
            '
            m_ES.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)
            m_RC.FromHex(m_ES.Header.Type, a_Src, 3 * 2)
            m_ES.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 10 * 4)
            m_ES.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 11 * 4)
            '
            If m_ES.Header.TotalSize <> m_ES.Header.SpectrumSize + 24 Then
                Return eESDataTest.ES_WrongLengthOfString
            End If
            '
            If Not (m_ES.Header.PointsNum = 0 Or _
                    m_ES.Header.PointsNum = 64 Or _
                    m_ES.Header.PointsNum = 128 Or _
                    m_ES.Header.PointsNum = 256 Or _
                    m_ES.Header.PointsNum = 512 Or _
                    m_ES.Header.PointsNum = 1024) Then
                Return eESDataTest.ES_WrongPointsNum
            End If
            '
            Select Case m_ES.Header.Type
                Case 0
                    TEMP1 = m_ES.Header.PointsNum * 2
                Case 1
                    TEMP1 = m_ES.Header.PointsNum * 4
                Case Else
                    Return eESDataTest.ES_WrongSpectrumType
            End Select
            '
            If TEMP1 <> m_ES.Header.SpectrumSize Then
                Return eESDataTest.ES_WrongSpectrumSize
            End If
            '
            TEMP1 = a_Src.Length \ 2 - 24
            If TEMP1 <> m_ES.Header.SpectrumSize Then
                Return eESDataTest.ES_WrongDataSize
            End If
            '
            If m_ES.Header.PointsNum = 0 Then
                Return eESDataTest.ES_NotExist
            End If
            '
            m_RC.FromHex(m_ES.Header.Source, a_Src, 2 * 2)
            m_RC.FromHex(m_ES.Header.Recording, a_Src, 4 * 2)
            m_RC.FromHex(m_ES.Header.Gain, a_Src, 5 * 2)
            m_ES.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 6 * 2)
            ' Range is read as an unsigned 16-bit integer and widened to Single.
            m_ES.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 8 * 2)
            '
            m_RC.FromHex(m_ES.Header.DistanceMin, a_Src, 12 * 2, 0)
            m_RC.FromHex(m_ES.Header.DistanceMax, a_Src, 16 * 2, 0)
            '
            '
            'Get spectra
            '
            ReDim m_ES.ES_Data(m_ES.Header.SpectrumSize \ 2 - 1)
            For TEMP1 = 0 To m_ES.ES_Data.Length - 1
                '
                '2009.07.14
                'Pokud probehne synchronizace spekter..
                '
                'OPET POPVEDENI ODDELENI MOMENTALNICH HODNOT !!!
                Select Case m_ES.Header.Type
                    Case 0 'IB/IG
                        ' Value i starts at character 48 + 4 * i, just past the header. Type 0
                        ' reads it unsigned and type 1 signed.
                        m_ES.ES_Data(TEMP1) = m_RC.GetIntegerFromUint16(a_Src, 12 * 4 + TEMP1 * 4)
                    Case 1 'Temperature (Signed value!!!)
                        m_ES.ES_Data(TEMP1) = m_RC.GetIntegerFromInt16(a_Src, (12 * 4) + (TEMP1 * 4))
                End Select
            Next
            '
            a_ES_Out = m_ES
            '
            Return eESDataTest.ES_Correct
        End With
    End Function

    ''' <summary>
    ''' Cast to Byte as the function code of commands 111 and 112, so the declaration order fixes
    ''' the values TransferData = 0 through PortClosed = 4.
    ''' </summary>
    Private Enum eFct
        TransferData
        OpenPort
        ResetPort
        ReadyToClose
        PortClosed
    End Enum

    ''' <summary>
    ''' A read job goes OpenPort, then ResetPort, ReOpenPort and back to OpenPort when the device
    ''' answers 10, then Transfer, ClosePort for port 129 only, RaiseJobFinishEvent and finally
    ''' NoAction. CompleteUpload is used only by UploadConfigData.
    ''' </summary>
    Private Enum eStates
        NoAction
        OpenPort
        ResetPort
        Transfer
        ClosePort
        CompleteUpload
        RaiseJobFinishEvent
        ReOpenPort
    End Enum

    ''' <summary>
    ''' Builds command 111 from the port, function code, segment length and start count in hex, and
    ''' sends it as a one-item asynchronous read on base items +0 and +1. Nothing is sent once the
    ''' task has failed. Exceptions are shown as a message and leave the state unchanged.
    ''' </summary>
    Private Sub SendCommand_111(ByVal a_PortNum As Byte, ByVal a_Fct As eFct, ByVal a_SegLen As Byte, ByVal a_StartCnt As Short)
        Try
            If m_JobCtrl.TaskFailed Then Return
            '
            m_Req_Item(0) = m_FunArgs(m_BT_StartIdx + 0).CommunicationItem
            m_Res_Item(0) = m_FunArgs(m_BT_StartIdx + 1).CommunicationItem
            With m_RC
                m_Req_Val(0) = .ToHex(a_PortNum) & .ToHex(CByte(a_Fct)) & .ToHex(a_SegLen) & .ToHex(a_StartCnt, 0)
            End With
            m_Comm.openConnection(TValidateType.NoValidation)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 111 " & vbNewLine & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' First command 112 of a job. It is sent with function 0, a length byte equal to the extra
    ''' data's byte count (2 for port 128, 0 for port 130), two zero words and the extra data.
    ''' </summary>
    Private Sub SendCommand_112_1()
        Try
            '
            If m_JobCtrl.TaskFailed Then Return
            '
            m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item
            m_Res_Item(0) = m_JobDef.Cmd112_Res1_Item
            '
            With m_RC
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & .ToHex(CByte(0)) & .ToHex(CByte(m_JobDef.Cmd112_Req1_ExtraVal.Length \ 2)) & .ToHex(CShort(0), 1) & .ToHex(CShort(0), 1) & m_JobDef.Cmd112_Req1_ExtraVal
            End With
            '
            If m_JobDef.PortNo = 130 Then
                ' For port 130 the calling thread is blocked for four seconds before the request
                ' goes out.
                System.Threading.Thread.Sleep(4000)
            End If
            '
            m_Comm.openConnection(TValidateType.NoValidation)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
            m_TimeStamp = Now() '2009.04.27
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112_1 " & vbNewLine & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Requests data at a_Offset, which is sent as an unsigned 16-bit word; InitJob keeps the start
    ''' plus the length within that range.
    ''' </summary>
    Private Sub SendCommand_112_Read(ByVal a_fct As eFct, ByVal a_Offset As Integer)
        Try
            '
            If m_JobCtrl.TaskFailed Then Return
            '
            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem

            With m_RC
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & .ToHex(CByte(a_fct)) & .ToHex(CByte(0)) & .ToHex(CShort(0), 1) & .ToHex(.IntToUInt16(a_Offset), 1)
            End With
            '
            m_Comm.openConnection(TValidateType.NoValidation)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbNewLine & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Sends one telegram of TelDataLen bytes taken from a_HexExtraData at a_Offset, with the
    ''' offset repeated in both word fields.
    ''' </summary>
    Private Sub SendCommand_112_Write(ByVal a_fct As eFct, ByVal a_Offset As Integer, ByVal a_HexExtraData As String)
        Dim Data As String
        Try
            '
            If m_JobCtrl.TaskFailed Then Return
            '
            m_Req_Item(0) = m_JobDef.Cmd112_ReqItem
            m_Res_Item(0) = m_JobDef.Cmd112_ResItem

            ' a_Offset counts bytes, two hex characters each. With less than one telegram left,
            ' the offset moves back so the last telegram ends at the data end.
            If (a_HexExtraData.Length - 2 * a_Offset) < m_JobDef.TelDataLen * 2 Then
                a_Offset = (a_HexExtraData.Length - m_JobDef.TelDataLen * 2) \ 2
            End If
            ' For example, 100 hex characters with TelDataLen 32 and offset 40 leave 100 - 80 = 20
            ' < 64, so the offset becomes 18 and bytes 18 to 49 are sent.
            Data = a_HexExtraData.Substring(a_Offset * 2, m_JobDef.TelDataLen * 2)
            '
            With m_RC
                m_Req_Val(0) = .ToHex(m_JobDef.PortNo) & .ToHex(CByte(a_fct)) & .ToHex(m_JobDef.TelDataLen) & .ToHex(.IntToUInt16(a_Offset), 1) & .ToHex(.IntToUInt16(a_Offset), 1) & Data
            End With
            '
            m_Comm.openConnection(TValidateType.NoValidation)
            m_Comm.readAsyncGroup(m_Req_Item, m_Req_Val, m_Res_Item)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error execution of Cmd 112 " & vbNewLine & ex.Message, "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Function InitJob() As Boolean
        ' An empty command 111 request item returns False without sending anything.
        If m_FunArgs(m_BT_StartIdx + 0).CommunicationItem = "" Then
            m_AppEnv.ShowMessage("Device is not connected", "HART Block Transfer", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End If
        ' Offsets go out as unsigned 16-bit words, so a start of 65000 with length 1280 ends at
        ' 66280, above 65535, and is rejected.
        If m_JobDef.DataStartOffset < 0 Or _
           m_JobDef.DataLength > UInt16.MaxValue Or _
           m_JobDef.DataLength < 0 Then
            Return False
        Else
            If m_JobDef.DataStartOffset + m_JobDef.DataLength > UInt16.MaxValue Then Return False
        End If

        ' Clearing TaskFailed lets the SendCommand_* methods send again after an earlier cancel.
        m_JobCtrl.CancelJob = False
        m_JobCtrl.TaskFailed = False
        m_JobCtrl.PortOpened = False
        m_JobCtrl.State = eStates.OpenPort
        m_JobCtrl.ActualDataOffset = m_JobDef.DataStartOffset
        ' DataString starts as OutputData, and NextTransfer clears it when the first data reply
        ' arrives.
        m_JobCtrl.DataString = m_JobDef.OutputData
        '
        SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0)
        '
        Return True
    End Function
    ''' <summary>
    ''' Handles one command 112 reply in the Transfer state. Returns True when another request was
    ''' sent or the job was cancelled. Returns False when the data is complete or the device marks
    ''' the end, which makes ReadAsyncEvent start closing.
    ''' </summary>
    Private Function NextTransfer(ByVal a_args As IReadItemEventArgs) As Boolean
        Dim TerminateAddr As Byte
        Dim CurDataLen As Byte
        Dim Data As String
        Dim TEMP As String
        '
        Data = a_args.Value
        '
        Try
            ' Byte 1 of the reply is the terminate marker and byte 2 the number of data bytes in
            ' this telegram.
            m_RC.FromHex(TerminateAddr, Data, 1 * 2)
            m_RC.FromHex(CurDataLen, Data, 2 * 2)
            '
            If m_Req_Item(0) = m_JobDef.Cmd112_Req1_Item Then
                m_JobCtrl.WaitPortHeader = True
                SendCommand_112_Read(eFct.TransferData, 0)
                Return True
            End If
            '
            TEMP = Data.Remove(0, 14)
            TEMP = TEMP.Remove(CurDataLen * 2, TEMP.Length - CurDataLen * 2)
            '
            If m_JobCtrl.WaitPortHeader Then
                m_JobCtrl.WaitPortHeader = False
                m_JobCtrl.DataString = ""
            End If
            '
            m_JobCtrl.DataString = m_JobCtrl.DataString + TEMP
            '
            m_JobCtrl.ActualDataOffset = m_JobCtrl.ActualDataOffset + CurDataLen
            ' The job is complete once the hex string holds DataLength bytes, for example 2560
            ' characters for 1280 bytes; a terminate marker of 3 ends it earlier.
            If m_JobDef.DataLength * 2 > m_JobCtrl.DataString.Length Then
                If TerminateAddr <> 3 Then
                    SendCommand_112_Read(eFct.TransferData, m_JobCtrl.ActualDataOffset)
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            ' An exception ends the job as a transfer error. True is returned so ReadAsyncEvent
            ' does not start the close sequence that reports Success.
            Me.CancelJob(eJobFinishedReason.TranfserError)
            Return True
        End Try
        '
        Return True
    End Function
    ''' <summary>
    ''' A major error without a usable response code ends the job as ConnectionBroken. Otherwise the
    ''' state decides: code 10 while opening starts a port reset, as in ReadAsyncEvent, and other
    ''' errors while opening, resetting or closing cancel the job. Errors in CompleteUpload and
    ''' ReOpenPort are ignored, and any exception here is swallowed.
    ''' </summary>
    Private Sub ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
        With Me
            Try
                If a_args.ResponseCodeClass = TResponseCodeClass.CCMajorError Then
                    If a_args.ResponseCode Is Nothing Then
                        .CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    ElseIf a_args.ResponseCode.Length = 0 Then
                        .CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    ElseIf a_args.ResponseCode(0) = 0 Then
                        .CancelJob(eJobFinishedReason.ConnectionBroken)
                        Return
                    End If
                End If
                '
                Select Case m_JobCtrl.State
                    Case eStates.CompleteUpload
                    Case eStates.RaiseJobFinishEvent
                        .CancelJob(eJobFinishedReason.TranfserError)
                    Case eStates.OpenPort
                        ' Only errors on the command 111 response item count in this state.
                        If a_args.Item = m_Res_Item(0) Then
                            If a_args.ResponseCode(0) = 10 Then
                                .m_JobCtrl.State = eStates.ResetPort
                                .SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0)
                            Else
                                .CancelJob(eJobFinishedReason.OpenPortFailed)
                            End If
                        End If
                    Case eStates.ResetPort
                        .CancelJob(eJobFinishedReason.OpenPortFailed)
                    Case eStates.ClosePort
                        .CancelJob(eJobFinishedReason.TranfserError)
                    ' An error during transfer leads into the normal close sequence, not a cancel.
                    ' That sequence then reports the transfer error.
                    Case eStates.Transfer
                        .m_JobCtrl.State = eStates.ClosePort
                        .m_JobCtrl.FinishReason = eJobFinishedReason.TranfserError
                        If m_JobDef.PortNo = 129 Then
                            .SendCommand_112_Write(eFct.ReadyToClose, .m_JobCtrl.DataString.Length \ 2, .m_JobCtrl.DataString)
                        Else
                            .SendCommand_112_Read(eFct.ReadyToClose, 0)
                        End If
                End Select
            Catch ex As Exception
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Moves the job forward on each successful reply. Sending the next command and setting the
    ''' next state both happen here, so every step waits for the previous reply.
    ''' </summary>
    Private Sub ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
        With Me
            Select Case m_JobCtrl.State
                Case eStates.CompleteUpload
                    Dim a_FunArg As IFunctionArgument
                    ' Every argument with a matching item receives the value and lowers the
                    ' counter, so an item shared by several arguments counts once per argument.
                    For Each a_FunArg In m_FunArgs
                        If a_FunArg.CommunicationItem = a_args.Item Then
                            a_FunArg.Value = a_args.Value
                            m_ParameterCounter = m_ParameterCounter - 1
                        End If
                    Next
                    ' Success is raised only when the counter reaches exactly 0.
                    If m_ParameterCounter = 0 Then
                        .m_JobCtrl.State = eStates.NoAction
                        RaiseEvent JobFinished(eJobFinishedReason.Success)
                    End If
                Case eStates.RaiseJobFinishEvent
                    .m_JobCtrl.State = eStates.NoAction
                    RaiseEvent JobFinished(.m_JobCtrl.FinishReason)
                Case eStates.OpenPort
                    ' Replies on other items are ignored while opening. Code 10 in the first
                    ' response byte triggers the reset and reopen; any other code begins the
                    ' transfer.
                    If m_FunArgs(m_BT_StartIdx + 1).CommunicationItem = a_args.Item Then
                        If a_args.ResponseCode(0) = 10 Then
                            .m_JobCtrl.State = eStates.ResetPort
                            .SendCommand_111(m_JobDef.PortNo, eFct.ResetPort, m_JobDef.SegLen, 0)
                        Else
                            .m_JobCtrl.State = eStates.Transfer
                            .SendCommand_112_1()
                        End If
                    End If
                ' Reset, port closed and reopen are sent one after another, each on the previous
                ' reply.
                Case eStates.ResetPort
                    .m_JobCtrl.State = eStates.ReOpenPort
                    .SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0)
                Case eStates.ReOpenPort
                    .m_JobCtrl.State = eStates.OpenPort
                    .SendCommand_111(m_JobDef.PortNo, eFct.OpenPort, m_JobDef.SegLen, 0)
                Case eStates.ClosePort
                    ' The finish reason was set when the close sequence began.
                    .SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0)
                    ' The reply to PortClosed then raises JobFinished in the RaiseJobFinishEvent
                    ' state.
                    .m_JobCtrl.State = eStates.RaiseJobFinishEvent
                Case eStates.Transfer
                    ' Checked before each data reply is processed; when set, the job ends as
                    ' UserRequest.
                    If .m_JobCtrl.CancelJob Then
                        .CancelJob(eJobFinishedReason.UserRequest)
                        Return
                    End If
                    '
                    If .NextTransfer(a_args) = False Then

                        ' Port 129 first writes the last telegram with ReadyToClose and passes
                        ' through ClosePort; other ports send PortClosed directly.
                        Select Case m_JobDef.PortNo
                            Case 129
                                .SendCommand_112_Write(eFct.ReadyToClose, .m_JobCtrl.DataString.Length \ 2, .m_JobCtrl.DataString)
                                .m_JobCtrl.State = eStates.ClosePort
                                .m_JobCtrl.FinishReason = eJobFinishedReason.Success
                            Case Else
                                .SendCommand_111(m_JobDef.PortNo, eFct.PortClosed, m_JobDef.SegLen, 0)
                                .m_JobCtrl.State = eStates.RaiseJobFinishEvent
                                .m_JobCtrl.FinishReason = eJobFinishedReason.Success
                        End Select

                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads every non-empty item among m_FunArgs(0) to m_FunArgs(100) in one asynchronous group
    ''' read and switches to CompleteUpload, where ReadAsyncEvent copies each value into its
    ''' argument. m_FunArgs must hold at least 101 elements.
    ''' </summary>
    Public Sub UploadConfigData()
        Dim items() As String
        Dim str_i As Integer
        Dim i As Integer
        Do
            If m_FunArgs(i).CommunicationItem <> "" Then
                ReDim Preserve items(str_i)
                items(str_i) = m_FunArgs(i).CommunicationItem
                '
                str_i += 1
            End If
            i = i + 1
        Loop Until i > C_PARAMETERS_FOR_UPLOAD
        '
        m_ParameterCounter = items.Length
        m_Comm.openConnection(TValidateType.NoValidation)
        m_Comm.readAsyncGroup(items)
        m_JobCtrl.State = eStates.CompleteUpload
    End Sub

    ''' <summary>
    ''' Run-time state of the current job, reset by InitJob and updated by the event handlers and
    ''' CancelJob.
    ''' </summary>
    Private Structure T_TASK_CONTROL
        Dim CancelJob As Boolean
        '
        Dim TaskFailed As Boolean

        '
        Dim FinishReason As eJobFinishedReason
        Dim State As eStates
        ''' <summary>
        ''' True from the first 112 reply until the first data reply, which clears the hex string.
        ''' </summary>
        Dim WaitPortHeader As Boolean
        Dim WaitPort130_BlockDataStart As Boolean

        '
        Dim PortOpened As Boolean
        Dim PortTotalSize As Integer
        Dim BlockStartOffset As Integer
        Dim BlockSize As Integer
        Dim ActualDataOffset As Integer
        Dim DataString As String
        '
        Dim PortHeader As String
    End Structure

    ''' <summary>
    ''' Job parameters set by ReadPort128 or ReadPort130 and read by InitJob and the send methods.
    ''' </summary>
    Private Structure T_TASK_DEFINITION
        Dim PortNo As Byte
        Dim DataStartOffset As Integer
        Dim DataLength As Integer

        Dim SegLen As Byte
        Dim TelDataLen As Byte

        '
        Dim OutputData As String
        '
        Dim Port130_Src As Byte
        '
        'Port 128 - 1. Prikaz ktery se vola je 112
        Dim Cmd112_Req1_Item As String
        Dim Cmd112_Req1_ExtraVal As String
        '
        Dim Cmd112_Res1_Item As String
        '
        Dim Cmd112_ReqItem As String
        Dim Cmd112_ResItem As String
    End Structure
    Friend Enum eJobFinishedReason
        Success
        OpenPortFailed
        BlockDataMissing
        BlockDataSmall
        TranfserError
        UserRequest
        ConnectionBroken
    End Enum
    '
    Public ReadOnly Property ExtractedData() As String
        Get
            ' Hex text of the received bytes after a read job, two characters per byte.
            Return m_JobCtrl.DataString
        End Get
    End Property
    Public ReadOnly Property IsInProgress() As Boolean
        Get
            ' State returns to NoAction before each JobFinished is raised.
            Return m_JobCtrl.State <> eStates.NoAction
        End Get
    End Property
    Public ReadOnly Property ActionStartTime() As Date '2009.04.27
        Get
            Return m_TimeStamp
        End Get
    End Property
    ''' <summary>
    ''' JobFinished is raised immediately, and State returns to NoAction.
    ''' </summary>
    Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)
        ' TaskFailed makes every SendCommand_* method return without sending until InitJob clears
        ' it, so late replies cannot send further commands.
        m_JobCtrl.TaskFailed = True
        m_JobCtrl.FinishReason = a_reason
        m_JobCtrl.State = eStates.NoAction
        If Not (m_Comm Is Nothing) Then
            m_Comm.abortAllAsync()
        End If
        RaiseEvent JobFinished(m_JobCtrl.FinishReason)
    End Sub

    Public ReadOnly Property IFA() As IFunctionArgument()
        Get
            ' Returns the array held by this class itself.
            Return m_FunArgs
        End Get
    End Property
End Class
