Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Each file of a chain is a 186-byte header followed by blocks. Files are joined by link blocks,
''' one naming the previous file at the start and one naming the next at the end. An instance is
''' either recording, appending and rolling over to new files, or playing, reading blocks from disk
''' on each request.
''' </summary>
Friend Class CRecordsFile
    Public Event AnalysisBlockReadOut()

    ''' <summary>
    ''' Held per file and per block kind. FirstIndex is the session-wide index of this file's first
    ''' record.
    ''' </summary>
    Private Structure T_RECORD_INFO
        Dim FirstIndex As Integer
        Dim RecordsNum As Integer
        Dim FirstTimeStamp As DateTime
        Dim LastTimeStamp As DateTime
    End Structure

    Private Structure T_FILE_INFO
        Dim Stream As System.IO.FileStream
        Dim Length As Long
        Dim Invalid As Boolean
        Dim FileName As String
        Dim PreviousFileName As String
        Dim NextFileName As String
        Dim ConfigurationData As T_RECORD_INFO
        Dim ConversionData As T_RECORD_INFO
        Dim AnalysisData As T_RECORD_INFO
        Dim CommentData As T_RECORD_INFO
        Dim EmptySpectrumData As T_RECORD_INFO

        Public Sub Clear()
            Stream = Nothing
            Length = 0I
            Invalid = True
            FileName = ""
            PreviousFileName = ""
            NextFileName = ""
            ResetRecord(ConfigurationData)
            ResetRecord(ConversionData)
            ResetRecord(AnalysisData)
            ResetRecord(CommentData)
            ResetRecord(EmptySpectrumData)
        End Sub

        Private Sub ResetRecord(ByVal a_rec As T_RECORD_INFO)
            a_rec.RecordsNum = 0I
            a_rec.FirstIndex = 0I
            a_rec.FirstTimeStamp = System.DateTime.Now
            a_rec.LastTimeStamp = a_rec.FirstTimeStamp
        End Sub

        ''' <summary>
        ''' FirstTimeStamp is set only for the first record, LastTimeStamp for every one.
        ''' </summary>
        Public Sub UpdateRecordsInfo(ByRef a_RecInfo As T_RECORD_INFO, ByVal a_TimeStamp As DateTime)
            If a_RecInfo.RecordsNum = 0 Then
                a_RecInfo.FirstTimeStamp = a_TimeStamp
            End If
            a_RecInfo.RecordsNum += 1
            a_RecInfo.LastTimeStamp = a_TimeStamp
        End Sub

        Public Sub UpdateRecordsInfo(ByVal a_DataBlock As CRecordsDataBlock)
            Dim l_RecId As CRecordsDataBlock.eBlockID

            With a_DataBlock
                l_RecId = a_DataBlock.BlockId
                Select Case l_RecId

                    Case CRecordsDataBlock.eBlockID.ConfigurationData
                        UpdateRecordsInfo(ConfigurationData, .TimeStamp)

                    Case CRecordsDataBlock.eBlockID.ConversionData
                        UpdateRecordsInfo(ConversionData, .TimeStamp)

                    Case CRecordsDataBlock.eBlockID.EmptySpectrumData
                        UpdateRecordsInfo(EmptySpectrumData, .TimeStamp)

                    Case CRecordsDataBlock.eBlockID.AnalisisData
                        UpdateRecordsInfo(AnalysisData, .TimeStamp)

                    Case CRecordsDataBlock.eBlockID.CommentData
                        UpdateRecordsInfo(CommentData, .TimeStamp)

                    ' Link blocks are not counted.
                    Case CRecordsDataBlock.eBlockID.LinkData

                End Select
            End With
        End Sub
    End Structure

    Private Enum eRecorderMode
        NotActive = 0
        Recorder = 1
        Player = 2
    End Enum

    Private Enum eRecorderState
        Initial = 0
        UploadingDataSet = 1
        UploadingEmptySpectrum = 2
        ReadingAnalysisData = 3
    End Enum


    ''' <summary>
    ''' Argument ranges follow on from each other: 4 + 42 = 46, 46 + 63 = 109 and 109 + 12 = 121.
    ''' Both port reads start at index 121.
    ''' </summary>
    Private Const CFG_PRMS_OFFSET As Integer = 4
    Private Const CFG_PRMS_NUM As Integer = 42

    Private Const CONVERSION_PRMS_OFFSET As Integer = 46
    Private Const CONVERSION_PRMS_NUM As Integer = 63

    Private Const HBT_PRMS_OFFSET As Integer = 109
    Private Const HBT_PRMS_NUM As Integer = 12

    Private Const PORT_128_OFFSET As Integer = 121
    Private Const PORT_128_NUM As Integer = 17
    ''' <summary>
    ''' Index 137 (73 + 64) of a_args holds the empty-spectrum text, both for recording and for
    ''' ExportData.
    ''' </summary>
    Private Const PORT_128_ESDATA As Integer = 73 + 64

    Private Const EXPORT_ES_STRING As Integer = 73 + 64

    Private Const PORT_130_OFFSET As Integer = 121
    Private Const PORT_130_NUM As Integer = 6

    ''' <summary>
    ''' Used as an index into a_args, not as a length.
    ''' </summary>
    Private Const MAX_TEL_DATA_LEN As Integer = 128

    Structure T_HEADER_DeviceId
        Dim FirmwareVersionConverter As String
        Dim FirmwareVersionSensor As String
        Dim FirmwareVersionHMI As String
        Dim ConvertSerNum As String
    End Structure

    ''' <summary>
    ''' These are byte offsets within the 16-byte block header. Field widths follow from the
    ''' differences: 2, 4, 4 and 2 bytes, then 4 unused.
    ''' </summary>
    Private Enum eHeader_BLOCK
        BlockIdentification = 0
        TimeStamp_ms = 2
        TimeStamp_Date = 6
        DataLength = 10
        Unused = 12
    End Enum


    Structure T_HEADER_InfoSection
        Dim FileIdentification As String
        Dim FileComment As String
        Dim DeviceDecription As String
    End Structure

    Structure T_HEADER_RecDataSection
        Dim ConfigDataBlockNum As Short
        Dim ConversionDataBlockNum As Short
        Dim EmptySpectrumDataBlockNum As Short
        Dim AnalysisDataBlockNum As Short
        Dim CommentDataBlockNum As Short
        Dim Reserved() As Byte
    End Structure

    Structure T_HEADER_SECTION
        Dim Info As T_HEADER_InfoSection
        Dim DeviceId As T_HEADER_DeviceId
        Dim Counters As T_HEADER_RecDataSection
    End Structure

    Private Const SIZE_ANALYSIS_BLOCK As Integer = 1168

    ''' <summary>
    ''' Header layout: info 64 bytes at 0, device ID 96 bytes at 64, counters 26 bytes at 160. 64 +
    ''' 96 + 26 = 186 = FILE_HEADER_LENGTH.
    ''' </summary>
    Private Const HEADER_INFO_SECTION_SIZE As Integer = &H40
    Private Const HEADER_DEVICE_ID_SECTION_SIZE As Integer = &H60
    Private Const HEADER_RECORDING_DATA_SECTION_SIZE As Integer = 26

    Private Const FILE_HEADER_LENGTH As Integer = 186
    ''' <summary>
    ''' BLOCK_HEADER_LENGTH also sets the 16-character width of the file ID and device description
    ''' texts.
    ''' </summary>
    Private Const BLOCK_HEADER_LENGTH As Integer = 16

    Structure T_DISCONNECT_INFO
        Dim ConnectedTime As DateTime
        Dim DisConnectedTime As DateTime
    End Structure

    Private m_RestoreTransactions As Boolean = False
    Private m_TelDataLen As Byte
    Private m_RecMode As eRecorderMode = eRecorderMode.NotActive
    Private m_RecState As eRecorderState = eRecorderState.Initial
    Private m_FileInfo() As T_FILE_INFO
    Private m_SessionInvalid As Boolean
    Private m_MaxDataBlocks As Integer
    Private m_FileDir As String
    Private m_BasicFileName As String
    Private m_RecordedDataBlocks As Integer
    Private m_WritePosition As Integer
    Private m_ReadPosition As Integer

    Private m_HeaderSection As T_HEADER_SECTION
    Private m_HeaderInfo(HEADER_INFO_SECTION_SIZE - 1) As Byte
    Private m_HeaderDeviceID(HEADER_DEVICE_ID_SECTION_SIZE - 1) As Byte
    Private m_HeaderCounters(HEADER_RECORDING_DATA_SECTION_SIZE - 1) As Byte

    Private m_ConfigDataBlock() As Byte
    Private m_ConversionDataBlock() As Byte
    Private m_EmptySpectrumDataBlock() As Byte

    Private m_NumericalData() As CDeviceTrendStructures.SNumericalData
    Private m_TimeStamps() As DateTime

    Private WithEvents m_Timer As System.Timers.Timer
    Private WithEvents m_HBT As New CHBT_2()

    Dim m_DisConnectionInfo() As T_DISCONNECT_INFO
    Dim m_DeviceConnected As Boolean = False

    Public Sub New()
        ' One entry exists from the start, so FileName and Count work before any session.
        m_FileInfo = New T_FILE_INFO(0) {}
        With m_FileInfo(0)
            .FileName = ""
            .PreviousFileName = ""
            .NextFileName = ""
        End With

        With m_HeaderSection.Info
            .FileIdentification = "RADAR  DATA 1.00"
            .FileComment = "Recording file"
            .DeviceDecription = "LR01"
        End With

        With m_HeaderSection.Counters
            .ConfigDataBlockNum = 0
            .ConversionDataBlockNum = 0
            .EmptySpectrumDataBlockNum = 0
            .AnalysisDataBlockNum = 0
            .CommentDataBlockNum = 0
        End With

        '///////////////////////////////////
        m_MaxDataBlocks = 3000
        '///////////////////////////////////

        m_Timer = New System.Timers.Timer
        ' Each ReStartTimer arms a single retry.
        m_Timer.AutoReset = False

    End Sub
    ''' <summary>
    ''' Gets the file name of the first records file.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            FileName = m_FileInfo(0).FileName
        End Get
    End Property

    Public ReadOnly Property ReadFirmwareVersionConverter() As String
        Get
            ReadFirmwareVersionConverter = m_HeaderSection.DeviceId.FirmwareVersionConverter
        End Get
    End Property

    Public ReadOnly Property ReadFirmwareVersionSensor() As String
        Get
            ReadFirmwareVersionSensor = m_HeaderSection.DeviceId.FirmwareVersionSensor
        End Get
    End Property

    Public ReadOnly Property ReadFirmwareVersionHMI() As String
        Get
            ReadFirmwareVersionHMI = m_HeaderSection.DeviceId.FirmwareVersionHMI
        End Get
    End Property

    Public ReadOnly Property ReadDeviceSerialNumber() As String
        Get
            ReadDeviceSerialNumber = m_HeaderSection.DeviceId.ConvertSerNum
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' This value is recorded into the records files and can be re-read from a later analysis
    ''' process of the session. The first three letters give a small number of characters
    ''' that can be used as a file identifier. It is expected that the file ID shall be in
    ''' coherence with the file IDs generated by the other functions in IKSfCom file family
    ''' i.e. IKSfCSV.
    ''' </summary>
    Public Property FileId() As String
        Get
            FileId = m_HeaderSection.Info.FileIdentification
        End Get
        '-------------------------------------------------------------------------------
        Set(ByVal Value As String)
            ' Truncated to the 16-byte field; Value must not be Nothing.
            If Value.Length > BLOCK_HEADER_LENGTH Then
                Value = Value.Substring(0, BLOCK_HEADER_LENGTH)
            End If
            m_HeaderSection.Info.FileIdentification = Value
        End Set
    End Property

    Public Property FileComment() As String
        Get
            FileComment = m_HeaderSection.Info.FileComment
        End Get
        '-------------------------------------------------------------------------------
        Set(ByVal Value As String)
            ' Truncated to the 32-byte comment field.
            If Value.Length > 32 Then
                Value = Value.Substring(0, 32)
            End If
            m_HeaderSection.Info.FileComment = Value
        End Set
    End Property

    Public Property DeviceDescription() As String
        Get
            DeviceDescription = m_HeaderSection.Info.DeviceDecription
        End Get
        '-------------------------------------------------------------------------------
        Set(ByVal Value As String)
            If Value.Length > BLOCK_HEADER_LENGTH Then
                Value = Value.Substring(0, BLOCK_HEADER_LENGTH)
            End If
            m_HeaderSection.Info.DeviceDecription = Value
        End Set
    End Property

    Public Property MaxBlocks() As Integer
        Get
            MaxBlocks = m_MaxDataBlocks
        End Get
        '-------------------------------------------------------------------------------
        Set(ByVal Value As Integer)
            ' There is no range check; 0 or less makes every write start a new file.
            m_MaxDataBlocks = Value
        End Set
    End Property

    ''' <summary>
    ''' Stops retries and the HBT job, then closes every open stream. An exception from one Close
    ''' ends the loop and is discarded, and the result is always True.
    ''' </summary>
    Public Function Close() As Boolean
        m_RestoreTransactions = False
        m_HBT.CancelJob(CHBT_2.eJobFinishedReason.UserRequest)
        m_HBT.Close()
        Select Case m_RecMode
            Case eRecorderMode.Player

            Case eRecorderMode.Recorder

            Case eRecorderMode.NotActive

        End Select

        Try
            If Not (m_FileInfo Is Nothing) Then
                For Each l_fi In m_FileInfo
                    If Not (l_fi.Stream Is Nothing) Then
                        l_fi.Stream.Close()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Close = True
    End Function
    '-----------------------------------------------------------------------------------------------
    'StartRecording function
    '-----------------------------------------------------------------------------------------------
    Public Function StartRecording(ByVal a_AppendToFile As Boolean, ByVal a_WithUploading As Boolean,
                                   ByVal a_FileName As String, ByVal a_FileHeaderInfo() As String,
                                   ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        If m_RecMode = eRecorderMode.Recorder Then
            StartRecording = False
            Exit Function
        End If
        m_DeviceConnected = True
        ' The telegram length must lie in 0..255. Any other value makes Byte.Parse throw outside
        ' any Try, so the exception leaves StartRecording.
        m_TelDataLen = Byte.Parse(a_args(MAX_TEL_DATA_LEN).IntValue.ToString)
        ' Forces exactly three entries for the header texts; extra entries are dropped.
        ReDim Preserve a_FileHeaderInfo(2)

        FileId = a_FileHeaderInfo(0)
        FileComment = a_FileHeaderInfo(1)
        DeviceDescription = a_FileHeaderInfo(2)

        'Determine the file path
        Try
            ' m_FileDir keeps the trailing separator, so "C:\rec\log.dat" gives "log.dat" and
            ' "C:\rec\".
            m_BasicFileName = System.IO.Path.GetFileName(a_FileName)
            m_FileDir = a_FileName.Replace(m_BasicFileName, "")
        Catch ex As Exception
            StartRecording = False
            Exit Function
        End Try
        '------------------------------------------------------------------------------
        'Reset the records counters in header and fiel info arrays
        '------------------------------------------------------------------------------
        With m_HeaderSection.Counters
            .ConfigDataBlockNum = 0
            .ConversionDataBlockNum = 0
            .EmptySpectrumDataBlockNum = 0
            .AnalysisDataBlockNum = 0
            .CommentDataBlockNum = 0
        End With
        '------------------------------------------------------------------------------
        'Create a new file or join an existing session by appending to it
        '------------------------------------------------------------------------------
        Try
            ' A new session starts with FileMode.Create, replacing any file with the base name.
            If Not a_AppendToFile Then
                ReDim m_FileInfo(0)
                m_FileInfo(0).Clear()
                If Not OpenRecordingFile(0) Then
                    StartRecording = False
                    Exit Function
                End If
            Else
                ' Appending rebuilds the whole chain from disk. A broken chain is refused
                ' outright, with no choice offered to the user.
                m_FileInfo = BuildSessionInfo(a_FileName)
                If m_SessionInvalid Then
                    ShowInfoAboutCorruptedFilesAndContinue(Nothing, a_env)
                    StartRecording = False
                    Exit Function
                End If

                Dim l_LastFileIdx As Integer
                Dim l_LastFileName As String

                For Each l_fi In m_FileInfo
                    ' Header counters are Short, so session totals above 32767 throw, and the
                    ' Catch leaves the recorder NotActive.
                    m_HeaderSection.Counters.ConfigDataBlockNum += CShort(l_fi.ConfigurationData.RecordsNum)
                    m_HeaderSection.Counters.ConversionDataBlockNum += CShort(l_fi.ConversionData.RecordsNum)
                    m_HeaderSection.Counters.EmptySpectrumDataBlockNum += CShort(l_fi.EmptySpectrumData.RecordsNum)
                    m_HeaderSection.Counters.AnalysisDataBlockNum += CShort(l_fi.AnalysisData.RecordsNum)
                    m_HeaderSection.Counters.CommentDataBlockNum += CShort(l_fi.CommentData.RecordsNum)
                Next
                l_LastFileIdx = m_FileInfo.Length - 1
                l_LastFileName = m_FileDir & m_FileInfo(l_LastFileIdx).FileName
                ' Only the newest file is reopened, positioned at its end so new blocks follow the
                ' existing ones.
                m_FileInfo(l_LastFileIdx).Stream = New System.IO.FileStream(l_LastFileName, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                m_FileInfo(l_LastFileIdx).Stream.Position = m_FileInfo(l_LastFileIdx).Stream.Length
            End If

            FileHeader_UpdateFileInfo()
            m_HBT.Init(a_args, a_env, HBT_PRMS_OFFSET)

            If a_WithUploading Then
                ' With uploading, the blocks are written only after the upload job completes in
                ' JobFinished, and the empty spectrum is read after that.
                m_HBT.UploadConfigData()
                m_RecState = eRecorderState.UploadingDataSet
            Else
                Dim l_dt As DateTime = DateTime.Now

                ' The two calls write configuration, conversion and empty spectrum, then a second
                ' configuration and conversion pair. All are stamped with the same l_dt and taken
                ' from a_args.
                LoadInitialBlocks(True, True, True, l_dt, a_args)
                LoadInitialBlocks(True, True, False, l_dt, a_args)

                ' Starts analysis polling; each successful job in JobFinished appends a block and
                ' requests the next.
                m_HBT.ReadPort130(PORT_130_OFFSET, 0, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
                m_RecState = eRecorderState.ReadingAnalysisData
            End If
            ' Recorder mode and the retry flag are set only after the first request has gone out.
            ' An exception anywhere above leaves the recorder NotActive.
            m_RecMode = eRecorderMode.Recorder
            m_RestoreTransactions = True
            StartRecording = True

        Catch ex As Exception
            m_RecMode = eRecorderMode.NotActive
        End Try

    End Function
    '-----------------------------------------------------------------------------------------------
    'StopRecording function
    '-----------------------------------------------------------------------------------------------
    Public Function StopRecording() As Boolean
        If m_RecMode <> eRecorderMode.Recorder Then
            StopRecording = False
            Exit Function
        End If

        Try
            ' Clearing the flag first makes a pending timer tick exit without sending a new
            ' request.
            m_RestoreTransactions = False
            m_HBT.CancelJob(CHBT_2.eJobFinishedReason.UserRequest)
            m_HBT.Close()

            ' Only the newest file is still open; earlier files got their header at rollover.
            Dim l_LastInd As Integer = m_FileInfo.Length - 1
            FileHeader_UpdateFileInfo()
            m_FileInfo(l_LastInd).Stream.Position = 0I
            m_FileInfo(l_LastInd).Stream.Write(m_HeaderInfo, 0, m_HeaderInfo.Length)

            FileHeader_UpdateHeaderCounters()
            ' 160 is where the info (64 bytes) and device ID (96 bytes) sections end and the
            ' 26-byte counters start.
            m_FileInfo(l_LastInd).Stream.Position = 160
            m_FileInfo(l_LastInd).Stream.Write(m_HeaderCounters, 0, m_HeaderCounters.Length)
            m_FileInfo(l_LastInd).Stream.Close()

            m_FileInfo(l_LastInd).Stream = Nothing
            m_RecMode = eRecorderMode.NotActive
        Catch ex As Exception

        End Try

    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Opens a records file for both reading out the data and appending 'anlysis' data blocks into
    ''' However the content of the file shall not be changed if opened for viewing.
    ''' </summary>
    ''' <remarks>
    ''' The file handle(s) shall be closed the when the method 'StopRecords' is called after calling this method.
    ''' As a free option, the file open method could be called although a records file is already opened. In this case
    ''' the previously opened records file shall be closed then opened the original one.
    ''' However at least one file shall be closed before a new file is opened
    ''' </remarks>
    Public Function OpenRecords(ByVal a_FileName As String, a_env As IAppEnvironment) As Boolean
        ' While recording, this keeps the recording session and reports success without reading
        ' anything.
        If m_RecMode = eRecorderMode.Recorder Then
            OpenRecords = True
            Exit Function
        End If
        m_FileInfo = BuildSessionInfo(a_FileName)
        If m_SessionInvalid Then
            If Not ShowInfoAboutCorruptedFilesAndContinue(m_FileInfo, a_env) Then
                OpenRecords = False
                Exit Function
            End If
        End If
        ' The first entry is the oldest file of the chain, and its header supplies the info and
        ' device ID texts.
        Const l_Ind = 0
        Try
            ' The file is opened read-only with FileShare.ReadWrite, so a file still being written
            ' can be read. The stream is closed right after the header, and block reads reopen
            ' each file on demand.
            m_FileInfo(l_Ind).Stream = New System.IO.FileStream(m_FileDir & m_FileInfo(l_Ind).FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            m_FileInfo(l_Ind).Stream.Position = 0
            m_FileInfo(l_Ind).Stream.Read(m_HeaderInfo, 0, m_HeaderInfo.Length)
            m_FileInfo(l_Ind).Stream.Read(m_HeaderDeviceID, 0, m_HeaderDeviceID.Length)

            With New CRecordsDataBlock()

                ' Field widths follow the header layout: 16 + 32 + 16 = 64 bytes of info, and four
                ' 24-byte texts make the 96-byte device ID.
                .GetDataFromArr(m_HeaderSection.Info.FileIdentification, m_HeaderInfo, 0, BLOCK_HEADER_LENGTH)
                .GetDataFromArr(m_HeaderSection.Info.FileComment, m_HeaderInfo, BLOCK_HEADER_LENGTH, 32)
                .GetDataFromArr(m_HeaderSection.Info.DeviceDecription, m_HeaderInfo, &H30, BLOCK_HEADER_LENGTH)

                .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionConverter, m_HeaderDeviceID, 0, 24)
                .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionSensor, m_HeaderDeviceID, 24, 24)
                .GetDataFromArr(m_HeaderSection.DeviceId.FirmwareVersionHMI, m_HeaderDeviceID, 48, 24)
                .GetDataFromArr(m_HeaderSection.DeviceId.ConvertSerNum, m_HeaderDeviceID, 72, 24)

            End With
            m_FileInfo(l_Ind).Stream.Close()

            ' Fills the analysis cache that NumericalData(a_idx) checks against Count().
            m_NumericalData = NumericalData()

        Catch ex As Exception
            a_env.ShowMessage(ex.Message, " ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            m_FileInfo(l_Ind).Stream.Close()
        End Try
        m_RecMode = eRecorderMode.Player
        OpenRecords = True
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the number of stored 'analysis' data sets in the logging file.
    ''' </summary>
    ''' <returns></returns>
    Public Function Count() As Integer
        Dim lCounter As Integer = 0
        If Not (m_FileInfo Is Nothing) Then
            For Each l_fi In m_FileInfo
                lCounter += l_fi.AnalysisData.RecordsNum
            Next
        End If
        Count = lCounter
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a list of all stored time stamps of the opend 'analysis' data sets.
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. This allows reading
    ''' more time stamps.
    ''' When a list of all time stamps is requested, all data blocks are interrogated and only
    ''' the requested data blocks' time stamps are returned in a single array.
    ''' </summary>
    ''' <returns>
    ''' The array of all stored times stamps when found any of the requested data block type.
    ''' Otherwise the array is 'nothing'.
    ''' </returns>
    Public Function TimeStamps() As DateTime()
        Dim l_Blocks() As CRecordsDataBlock
        ' This local shadows the field m_TimeStamps, so this overload leaves the cache alone;
        ' TimeStamps(a_idx) stores the result itself.
        Dim m_TimeStamps() As DateTime = Nothing
        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If Not (l_Blocks Is Nothing) Then
                ReDim m_TimeStamps(l_Blocks.Length - 1)
                For i As Integer = 0 To m_TimeStamps.Length - 1
                    m_TimeStamps(i) = l_Blocks(i).TimeStamp
                Next
            End If
        End If
        TimeStamps = m_TimeStamps
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the time stamp of the data set with the requested index in the stored 'analysis'
    ''' data bock.
    ''' </summary>
    ''' <param name="a_idx"></param>
    ''' <returns>
    ''' The requested data set's time stamp when found.
    ''' Otherwise the values 'Nothing' is returned.
    ''' </returns>
    Public Function TimeStamps(ByVal a_idx As Integer) As DateTime
        ' The cache is rebuilt whenever the analysis count changes. A DateTime cannot be Nothing,
        ' so a missing index returns DateTime.MinValue. a_idx must not be negative.
        If (m_TimeStamps Is Nothing) Then
            m_TimeStamps = TimeStamps()
        ElseIf m_TimeStamps.Length <> Count() Then
            m_TimeStamps = TimeStamps()
        End If

        If (Not m_TimeStamps Is Nothing) Then
            If m_TimeStamps.Length > a_idx Then
                TimeStamps = m_TimeStamps(a_idx)
            Else
                TimeStamps = Nothing
            End If
        Else
            TimeStamps = Nothing
        End If

    End Function

    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' The user may store some additional notes during the data logging or data analysis. These notes
    ''' can be re-read for later investigation.
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. This allows reading
    ''' more comments.
    ''' When the comment data is requested all data blocks are interrogated and only the last
    ''' comment data  are returned in a single array as defined in the 'CRecordsFile' interface.
    ''' </summary>
    ''' <returns>
    ''' The array of all stored times stamps when found any of the requested data block type.
    ''' Otherwise the array is 'nothing'.
    ''' </returns>
    ''' <remarks>Be careful with the memory management if the users can store an indefinite requests
    ''' of the comment data.
    ''' </remarks>
    Public Function CommentData() As String
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_CommentData As CRecordsDataBlock.T_COMMENT_DATA
        l_CommentData.TextString = ""

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.CommentData)
            If Not (l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    ' The first comment block that decodes wins. Blocks come oldest file first, so
                    ' this is the earliest readable comment.
                    If l_Blocks(i).GetBlockData(l_CommentData) Then
                        Exit For
                    End If
                Next
            End If
        End If
        CommentData = l_CommentData.TextString
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' with the index (0) of the the configuration parameters block.
    ''' When the configuration parameter data is requested all data blocks are interrogated and only
    ''' the last configuration parameter data  are returned in a single one-dimensional array.
    ''' </summary>
    ''' <returns>
    ''' The array of the of first found configuration parameter data block.
    ''' Otherwise the array is 'Nothing'.
    ''' </returns>
    Public Function Configuration() As CDeviceTrendStructures.SConfiguration
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_Configuration As CDeviceTrendStructures.SConfiguration

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If Not (l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    ' A block that fails to decode resets the result and the next block is tried;
                    ' the first success is kept.
                    If Not l_Blocks(i).GetBlockData(l_Configuration) Then
                        l_Configuration = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SConfiguration)), CDeviceTrendStructures.SConfiguration)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        Configuration = l_Configuration
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' with the index (a_idx) of the the configuration parameters block.
    ''' </summary>
    ''' <param name="a_idx"></param>
    ''' <returns>
    ''' The array of block with the index ('a_idx') of the configuration parameters block. 
    ''' Otherwise the array is 'Nothing'.
    ''' </returns>
    Public Function Configuration(ByVal a_idx As Integer) As CDeviceTrendStructures.SConfiguration
        Dim l_Blocks() As CRecordsDataBlock

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If (Not l_Blocks Is Nothing) AndAlso (l_Blocks.Length > a_idx) Then
                ' The return variable is handed straight to GetBlockData, and a decode failure
                ' falls through to a fresh instance.
                If l_Blocks(a_idx).GetBlockData(Configuration) Then
                    Exit Function
                End If
            End If
        End If
        Configuration = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SConfiguration)), CDeviceTrendStructures.SConfiguration)
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application.
    ''' When the configuration parameter data is requested all data blocks are interrogated and only
    ''' the last configuration parameter data  are returned in a single one-dimensional array.
    ''' </summary>
    ''' <returns>
    ''' Boolean value: True when configuration parameters block exists, False otherwise.
    ''' </returns>
    ''' <remarks>
    ''' It should be considered that the blocks are added to the array ONLY when found a configuration
    ''' data.
    ''' </remarks>
    Public Function Configuration(ByRef a_ConfigArr() As CDeviceTrendStructures.SConfiguration) As Boolean

        Dim l_Blocks() As CRecordsDataBlock
        Dim l_Configuration As CDeviceTrendStructures.SConfiguration

        a_ConfigArr = Nothing
        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If Not (l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    ' Blocks that fail to decode are skipped, so array positions need not match
                    ' block positions in the files.
                    If l_Blocks(i).GetBlockData(l_Configuration) Then
                        If Not (a_ConfigArr Is Nothing) Then
                            ReDim Preserve a_ConfigArr(a_ConfigArr.Length)
                        Else
                            ReDim a_ConfigArr(0)
                        End If
                        a_ConfigArr(a_ConfigArr.Length - 1) = l_Configuration
                    End If
                Next
            End If
        End If
        If Not (a_ConfigArr Is Nothing) Then
            Configuration = True
        Else
            Configuration = False
        End If

    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application.
    ''' When a list of all configuration blocks is requested, all data blocks are interrogated and only
    ''' the found CONFIGURATION blocks are returned in a one-dimensional array.
    ''' </summary>
    ''' <remarks>
    ''' <returns>
    ''' This one-dimensional array may consist of the configuration data blocks of all sessions of
    ''' the logging data.
    ''' </returns>
    ''' </remarks>
    Public Function ConfigurationAllBlocks() As CDeviceTrendStructures.SConfiguration()
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_Configuration As CDeviceTrendStructures.SConfiguration
        Dim l_SConfiguration() As CDeviceTrendStructures.SConfiguration = Nothing

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConfigurationData)
            If Not (l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    If l_Blocks(i).GetBlockData(l_Configuration) Then
                        If Not (l_SConfiguration Is Nothing) Then
                            ReDim Preserve l_SConfiguration(l_SConfiguration.Length)
                        Else
                            ReDim l_SConfiguration(0)
                        End If
                        l_SConfiguration(l_SConfiguration.Length - 1) = l_Configuration
                    End If
                Next
            End If
        End If
        ConfigurationAllBlocks = l_SConfiguration
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' with the index (0) of the the conversiom parameters block.
    ''' When the configuration parameter data is requested all data blocks are interrogated and only
    ''' the last conversion parameter data  are returned in a single one-dimensional array.
    ''' </summary>
    ''' <returns>
    ''' The array of the of first found configuration parameter data block.
    ''' Otherwise the array is 'Nothing'.
    ''' </returns>
    Public Function Conversion() As CDeviceTrendStructures.SConversion
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_Conversion As CDeviceTrendStructures.SConversion

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConversionData)
            If Not (l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    If Not l_Blocks(i).GetBlockData(l_Conversion) Then
                        l_Conversion = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SConversion)), CDeviceTrendStructures.SConversion)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        Conversion = l_Conversion
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' with the index (a_idx) of the the conversiom parameters block.
    ''' </summary>
    ''' <param name="a_idx"></param>
    ''' <returns>
    ''' The array of block with the index ('a_idx') of the conversion parameters block. 
    ''' Otherwise the array is 'Nothing'.
    ''' </returns>
    Public Function Conversion(ByVal a_idx As Integer) As CDeviceTrendStructures.SConversion
        Dim l_Blocks() As CRecordsDataBlock

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.ConversionData)
            If (Not l_Blocks Is Nothing) AndAlso (l_Blocks.Length > a_idx) Then
                If l_Blocks(a_idx).GetBlockData(Conversion) Then
                    Exit Function
                End If
            End If
        End If
        Conversion = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SConversion)), CDeviceTrendStructures.SConversion)
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' from the LAST of the stored 'emotpy spectrum' data block.
    ''' When the block data is requested all data blocks are interrogated and the last 'emotpy spectrum'
    ''' data block is returned in a single array.
    ''' </summary>
    ''' <returns>
    ''' The array of the of the last data 'emotpy spectrum' data block is returned under the one-dimensional byte array 
    ''' Otherwise the array is 'Nothing'.
    ''' </returns>
    ''' <remarks>The byte array 'a_arr' can be used as a buffer array for the method
    ''' 'GetDataBlocks' thus extra Clone array is not needed.
    ''' </remarks>
    Public Function EmptySpectrum(ByRef a_arr() As Byte) As Boolean
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_ArrDone As Boolean = False

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.EmptySpectrumData)
            If (Not l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    ' a_arr receives the first empty-spectrum block that decodes. The result is
                    ' False when none decodes or no session is loaded.
                    l_ArrDone = l_Blocks(i).GetBlockData(a_arr)
                    If l_ArrDone Then
                        Exit For
                    End If
                Next
            End If
        End If
        EmptySpectrum = l_ArrDone
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When a records file is opend only the a reference to the original was created and the file is
    ''' accessed whenever a data set record is requested by the client application. The data is read
    ''' from the LAST of the stored 'emotpy spectrum' data blocks.
    ''' When the block data is requested all data blocks are interrogated and the last 'emotpy spectrum'
    ''' data block is returned in a single array.
    ''' </summary>
    ''' <returns>
    ''' The the last empty spectrum data block is returned under the ST_EMPTYSPECTRUM structure.
    ''' Otherwise the struct is 'Nothing'.
    ''' </returns>
    ''' <remarks>
    ''' The structure 'ST_EMPTYSPECTRUM' can be used as a buffer array for the method
    ''' 'GetDataBlocks' thus extra Clone array is not needed.
    ''' </remarks>
    Public Function EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_EmptySpectrum As CDeviceTrendStructures.SEmptySpectrum
        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.EmptySpectrumData)
            If (Not l_Blocks Is Nothing) Then
                For i As Integer = 0 To l_Blocks.Length - 1
                    If Not l_Blocks(i).GetBlockData(l_EmptySpectrum) Then
                        l_EmptySpectrum = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SEmptySpectrum)), CDeviceTrendStructures.SEmptySpectrum)
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        EmptySpectrum = l_EmptySpectrum
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Function reads all found 'Analysis' records from the files in the records files sesion.
    ''' When an array of all analysis data records is requested all data blocks are interrogated and
    ''' the found 'Analysis' record is added to the array.
    ''' </summary>
    ''' <returns>an array of 'Numerical' structure.</returns>
    ''' <remarks>
    ''' An extra byte array should not be implemented here for reading the records from the analysis
    ''' file since the resolution of the read records cannot be fit in the Byte format.
    ''' </remarks>
    Public Function NumericalData() As CDeviceTrendStructures.SNumericalData()
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_AnalysisData() As CDeviceTrendStructures.SNumericalData

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If Not (l_Blocks Is Nothing) Then
                ReDim l_AnalysisData(l_Blocks.Length - 1)
                For i As Integer = 0 To l_AnalysisData.Length - 1
                    ' All or nothing: a single block that fails to decode discards the whole
                    ' array, and Nothing is returned.
                    If Not l_Blocks(i).GetBlockData(l_AnalysisData(i)) Then
                        l_AnalysisData = Nothing
                        Exit For
                    End If
                Next
            End If
        End If
        NumericalData = l_AnalysisData
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' When the user wants to read a single analysis data record with the index (a_idx), the method
    ''' 'NumericalData()' gets called all data blocks are interrogated and the found 'Analysis' record
    ''' with the index (a_idx) is added to the array.
    ''' </summary>
    ''' <param name="a_idx"></param>
    ''' <returns>
    ''' When analysis data block with the index (a_idx) isn't found the the values of the struct is
    ''' 'nothing'.
    ''' </returns>
    Public Function NumericalData(ByVal a_idx As Integer) As CDeviceTrendStructures.SNumericalData
        ' The cache is rebuilt when missing or when Count() differs from its length. While
        ' NumericalData() keeps returning Nothing, every call re-reads all files.
        If (m_NumericalData Is Nothing) Then
            m_NumericalData = NumericalData()
        ElseIf m_NumericalData.Length <> Count() Then
            m_NumericalData = NumericalData()
        End If

        If (Not m_NumericalData Is Nothing) Then
            If m_NumericalData.Length > a_idx Then
                NumericalData = m_NumericalData(a_idx)
            Else
                NumericalData = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SNumericalData)), CDeviceTrendStructures.SNumericalData)
            End If
        Else
            NumericalData = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SNumericalData)), CDeviceTrendStructures.SNumericalData)
        End If
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function AnalogSignal() As CDeviceTrendStructures.SAnalogSignal()
        Dim l_AnalogSignal() As CDeviceTrendStructures.SAnalogSignal
        Dim l_Blocks() As CRecordsDataBlock

        If Not (m_FileInfo Is Nothing) Then
            l_Blocks = GetDataBlocks(CRecordsDataBlock.eBlockID.AnalisisData)
            If Not (l_Blocks Is Nothing) Then
                ReDim l_AnalogSignal(l_Blocks.Length - 1)
                For i As Integer = 0 To l_AnalogSignal.Length - 1
                    ' Unlike NumericalData(), a failing block is replaced by a fresh instance, so
                    ' entry i always belongs to analysis block i.
                    If Not l_Blocks(i).GetBlockData(l_AnalogSignal(i)) Then
                        l_AnalogSignal(i) = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SAnalogSignal)), CDeviceTrendStructures.SAnalogSignal)
                    End If
                Next
            End If
        End If
        AnalogSignal = l_AnalogSignal
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function AnalogSignal(ByVal a_idx As Integer) As CDeviceTrendStructures.SAnalogSignal
        ' There is no cache: every call decodes all analysis blocks of the chain.
        Dim l_AnalogSignal() As CDeviceTrendStructures.SAnalogSignal = AnalogSignal()
        If Not (l_AnalogSignal Is Nothing) Then
            If l_AnalogSignal.Length >= a_idx + 1 Then
                AnalogSignal = l_AnalogSignal(a_idx)
            Else
                AnalogSignal = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SAnalogSignal)), CDeviceTrendStructures.SAnalogSignal)
            End If
        Else
            AnalogSignal = CType(Activator.CreateInstance(GetType(CDeviceTrendStructures.SAnalogSignal)), CDeviceTrendStructures.SAnalogSignal)
        End If
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function ShowInfoAboutCorruptedFilesAndContinue(ByVal a_FileInfo() As T_FILE_INFO, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_FilesListStr As String
        Dim l_Input As JALDETO.GUI.CJaldetoPrivateGUITranslator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
        l_Input.AddDictionaryFile("PrFunc_ha45d001")
        l_Input.RunTranslation(a_env.Language)
        l_FilesListStr = ""
        Try
            With l_Input
                ' Called with Nothing, this only shows the error for m_BasicFileName and returns
                ' False. StartRecording relies on this to refuse appending to a broken chain.
                If IsNothing(a_FileInfo) Then
                    a_env.ShowMessage(.GetEntry("RecFile_FileIsIncorrect") & vbCrLf & m_BasicFileName, _
                                      .GetEntry("RecFile_Caption"), _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Error, _
                                      MessageBoxDefaultButton.Button1)
                    Return False
                End If
                For Each l_fi In a_FileInfo
                    If l_fi.Invalid Then l_FilesListStr &= """" & l_fi.FileName & """" & vbCrLf
                Next
                ' Invalid files are listed quoted, one per line, in place of $FILES_NAMES$. The
                ' default button is No, and only Yes returns True.
                Dim l_Answer As DialogResult = a_env.ShowMessage(.GetEntry("RecFile_ContinueWithIncorrectFiles").Replace("$FILES_NAMES$", l_FilesListStr),
                                                                 l_Input.GetEntry("RecFile_Caption"),
                                                                 MessageBoxButtons.YesNo,
                                                                 MessageBoxIcon.Error,
                                                                 MessageBoxDefaultButton.Button2)
                If l_Answer = DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End With

        Catch ex As Exception
            ' Any failure while showing the messages counts as No.
            Return False
        End Try
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function BuildFileInfo(ByVal a_FileName As String) As T_FILE_INFO
        Dim l_Blocks() As CRecordsDataBlock
        Dim l_fi As T_FILE_INFO
        Dim l_rs As System.IO.FileStream = Nothing

        Try
            l_fi.Invalid = False
            l_fi.ConfigurationData.RecordsNum = 0I
            l_fi.ConversionData.RecordsNum = 0I
            l_fi.EmptySpectrumData.RecordsNum = 0I
            l_fi.CommentData.RecordsNum = 0I
            l_fi.AnalysisData.RecordsNum = 0I

            If System.IO.File.Exists(a_FileName) Then
                l_fi.FileName = IO.Path.GetFileName(a_FileName)
                l_rs = New System.IO.FileStream(a_FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                l_fi.Length = l_rs.Length
                Dim l_Idx As Integer = 0
                ' Blocks start directly after the 186-byte file header.
                Dim l_Offs As Integer = FILE_HEADER_LENGTH
                Do
                    ReDim Preserve l_Blocks(l_Idx)
                    l_Blocks(l_Idx) = New CRecordsDataBlock()
                    l_Blocks(l_Idx).Init(l_rs, l_Offs)
                    If Not l_Blocks(l_Idx).IsBlockInvalid Then
                        ' Link blocks pass through UpdateRecordsInfo without being counted.
                        l_fi.UpdateRecordsInfo(l_Blocks(l_Idx))
                        l_Blocks(l_Idx).OffsetInFile = l_Offs
                        l_Offs += l_Blocks(l_Idx).BlockLength
                        l_Idx += 1
                    Else
                        Exit Do
                    End If
                Loop
                ' A file is valid only if the scan ended exactly at end of file; a truncated last
                ' block or trailing bytes mark it invalid.
                If l_Offs = l_rs.Length Then
                    ' At least three valid blocks are required, so a file holding only its header,
                    ' or one or two blocks, is invalid. The loop always stores one extra entry,
                    ' the block that failed validation, and the ReDim below drops it.
                    If l_Idx >= 3 Then
                        'LINK-Block, xxx telegrams (as an example null configurations), LINK-Block
                        ReDim Preserve l_Blocks(l_Blocks.Length - 2)
                        ' A link block at the start gives the previous file name and one at the
                        ' end gives the next. A missing link leaves the name empty, which ends the
                        ' chain walk in BuildSessionInfo.
                        Dim l_ld As CRecordsDataBlock.T_LINK_DATA
                        'First file has no previous file, but should have next file
                        If l_Blocks(0).BlockId = CRecordsDataBlock.eBlockID.LinkData Then
                            l_Blocks(0).GetBlockData(l_ld)
                            l_fi.PreviousFileName = l_ld.FileName
                        Else
                            l_fi.PreviousFileName = ""
                        End If
                        'Last file has no next file, but should have previous file
                        If l_Blocks(l_Blocks.Length - 1).BlockId = CRecordsDataBlock.eBlockID.LinkData Then
                            l_Blocks(l_Blocks.Length - 1).GetBlockData(l_ld)
                            l_fi.NextFileName = l_ld.FileName
                        Else
                            l_fi.NextFileName = ""
                        End If
                    Else
                        l_fi.Invalid = True
                    End If
                Else
                    l_fi.Invalid = True
                End If
            Else
                l_fi.Invalid = True
            End If
            l_rs.Close()

        Catch ex As Exception
            l_fi.Invalid = True
            l_rs.Close()
        End Try
        BuildFileInfo = l_fi
    End Function

    Private Function BuildSessionInfo(ByVal a_FileName As String) As T_FILE_INFO()
        Dim l_ForwardPath As Boolean = False
        Dim l_BackwardPath As Boolean = False
        Dim l_Ind As Integer
        Dim l_FileName As String
        Try
            m_SessionInvalid = False
            l_FileName = System.IO.Path.GetFileName(a_FileName)
            ' m_FileDir is the argument minus its file name, so "C:\rec\log.dat" gives "C:\rec\".
            ' Every file of the chain is looked up in that folder.
            m_FileDir = a_FileName.Replace(l_FileName, "")

            Dim l_fi(0) As T_FILE_INFO
            '------------------------------------------------------------------------------
            'Build the sessin file EXchronologically Backward
            '------------------------------------------------------------------------------
            Do
                ' The backward walk follows PreviousFileName until the named file is missing. Each
                ' predecessor found is put at slot 0, so the array ends up oldest first.
                l_fi(0) = BuildFileInfo(m_FileDir & l_FileName)
                If Not l_fi(0).Invalid Then
                    l_FileName = l_fi(0).PreviousFileName
                    ' The first file of a chain has no leading link, so its empty name joined to
                    ' the folder names no file, and the walk stops there.
                    If Not System.IO.File.Exists(m_FileDir & l_FileName) Then
                        l_ForwardPath = True
                    Else
                        ' ReDim grows the array by one, and Array.Copy, which handles the
                        ' overlapping ranges, moves every entry up one slot. The next pass
                        ' overwrites slot 0 with the predecessor.
                        ReDim Preserve l_fi(l_fi.Length)
                        Array.Copy(l_fi, 0, l_fi, 1, l_fi.Length - 1)
                    End If
                Else
                    ' An invalid file ends the walk with m_SessionInvalid set and returns the
                    ' files gathered so far, the invalid one at slot 0. OpenRecords can still go
                    ' on with them if the user agrees.
                    m_SessionInvalid = True
                    BuildSessionInfo = l_fi
                    Exit Function
                End If
            Loop While Not l_ForwardPath
            '------------------------------------------------------------------------------
            'Build the sessin file Chronologically Forward
            '------------------------------------------------------------------------------
            Do
                ' The forward walk starts from the newest known file and follows NextFileName,
                ' appending at the end.
                If Not l_fi(l_fi.Length - 1).Invalid Then
                    l_FileName = l_fi(l_fi.Length - 1).NextFileName
                    If Not System.IO.File.Exists(m_FileDir & l_FileName) Then
                        l_BackwardPath = True
                    Else
                        ReDim Preserve l_fi(l_fi.Length)
                        l_fi(l_fi.Length - 1) = BuildFileInfo(m_FileDir & l_FileName)
                    End If
                Else
                    ' As in the backward walk, an invalid file returns the partial chain with
                    ' m_SessionInvalid set.
                    m_SessionInvalid = True
                    BuildSessionInfo = l_fi
                    Exit Function
                End If
            Loop While Not l_BackwardPath

            If l_fi.Length >= 2 Then
                For l_Ind = 0 To l_fi.Length - 2
                    ' Each neighbouring pair must link to each other in both directions. Any
                    ' mismatch voids the whole session and returns Nothing.
                    If ((l_fi(l_Ind).NextFileName <> l_fi(l_Ind + 1).FileName) Or
                       (l_fi(l_Ind).FileName <> l_fi(l_Ind + 1).PreviousFileName)) Then
                        m_SessionInvalid = True
                        BuildSessionInfo = Nothing
                        Exit Function
                    End If
                    Dim l_Prev As Integer = l_Ind
                    ' FirstIndex is the running sum of records in earlier files. For example,
                    ' analysis counts 3000, 3000 and 120 give FirstIndex 0, 3000 and 6000.
                    l_fi(l_Ind + 1).ConfigurationData.FirstIndex = l_fi(l_Prev).ConfigurationData.FirstIndex + l_fi(l_Prev).ConfigurationData.RecordsNum
                    l_fi(l_Ind + 1).ConversionData.FirstIndex = l_fi(l_Prev).ConversionData.FirstIndex + l_fi(l_Prev).ConversionData.RecordsNum
                    l_fi(l_Ind + 1).EmptySpectrumData.FirstIndex = l_fi(l_Prev).EmptySpectrumData.FirstIndex + l_fi(l_Prev).EmptySpectrumData.RecordsNum
                    l_fi(l_Ind + 1).AnalysisData.FirstIndex = l_fi(l_Prev).AnalysisData.FirstIndex + l_fi(l_Prev).AnalysisData.RecordsNum
                    l_fi(l_Ind + 1).CommentData.FirstIndex = l_fi(l_Prev).CommentData.FirstIndex + l_fi(l_Prev).CommentData.RecordsNum

                Next
            End If
            BuildSessionInfo = l_fi
        Catch ex As Exception
            m_SessionInvalid = True
            BuildSessionInfo = Nothing
        End Try

    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' This method starts the reading the block from the logging file.
    ''' When the data is requested, all data blocks are interrogated and all the found blocks
    ''' are returned in a one-dimensional array.
    ''' This method can additionally be used when a records file is opened.
    ''' </summary>
    ''' <param name="a_FullFileName"></param>
    ''' <returns>
    ''' Since we don't know at the open file situation how many blocks are stored in the file, the
    ''' 'ReDim Preserve' ... statement is used to read the next block the ubound of the Byte array
    ''' is increased by 1.
    ''' </returns>
    Private Function GetDataBlocks(ByVal a_FullFileName As String) As CRecordsDataBlock()
        Dim l_rs As System.IO.FileStream = Nothing
        Dim l_blckList() As CRecordsDataBlock
        Dim l_idx As Integer = FILE_HEADER_LENGTH
        Dim l_cnt As Integer = 0

        Try
            l_rs = New System.IO.FileStream(a_FullFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Do
                ReDim Preserve l_blckList(l_cnt)
                l_blckList(l_cnt) = New CRecordsDataBlock()
                l_blckList(l_cnt).Init(l_rs, l_idx)
                If Not l_blckList(l_cnt).IsBlockInvalid Then
                    l_blckList(l_cnt).OffsetInFile = l_idx
                    l_idx += l_blckList(l_cnt).BlockLength
                    l_cnt += 1
                Else
                    Exit Do
                End If
            Loop

            l_rs.Close()
            ' The scan always appends one failing entry, and this drops it. With no valid block
            ' the array becomes zero-length, not Nothing.
            ReDim Preserve l_blckList(l_blckList.Length - 2)
        Catch ex As Exception
            l_rs.Close()
            ' A read error returns Nothing for this file, so it contributes no blocks to the type
            ' filter.
            Return Nothing
        End Try
        Return l_blckList
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' This method starts the reading the block from the logging file.
    ''' When the data is requested, all data blocks are interrogated and all the found block
    ''' with the same type 'a_type' are returned in an array one-dimensional array.
    ''' This method can additionally be used when a records file is opened.
    ''' </summary>
    ''' <param name="a_FullFileName"></param>
    ''' <param name="a_type"></param>
    ''' <returns>
    ''' Since we don't know at the open file situation how many blocks are stored in the file, the
    ''' 'ReDim Preserve' ... statement is used to read the next block the ubound of the Byte array
    ''' is increased by 1.
    ''' </returns>
    Private Function GetDataBlocks(ByVal a_FullFileName As String, ByVal a_type As CRecordsDataBlock.eBlockID) As CRecordsDataBlock()

        Dim l_blckList(), l_blIn() As CRecordsDataBlock
        Dim l_Ind As Integer = 0
        Dim l_Ind1 As Integer = 0
        l_blIn = GetDataBlocks(a_FullFileName)
        If Not (l_blIn Is Nothing) Then
            For l_Ind = 0 To l_blIn.Length - 1
                If l_blIn(l_Ind).BlockId = a_type Then
                    ReDim Preserve l_blckList(l_Ind1)
                    l_blckList(l_Ind1) = l_blIn(l_Ind)
                    l_Ind1 += 1
                End If
            Next
        End If
        ' Stays Nothing when no block of a_type exists.
        GetDataBlocks = l_blckList
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function GetDataBlocks(ByVal a_type As CRecordsDataBlock.eBlockID) As CRecordsDataBlock()
        Dim l_DataBlocks(), l_DataBlocksTemp() As CRecordsDataBlock
        Dim l_Ind As Integer = 0
        Dim i As Integer = 0
        Dim lDataBlocksCounter As Integer = 0

        ' Every call re-reads all files of the chain from disk, and results come oldest file
        ' first. Nothing is returned when no block matches.
        For i = 0 To m_FileInfo.Length - 1
            l_DataBlocksTemp = GetDataBlocks(m_FileDir & m_FileInfo(i).FileName, a_type)
            If (Not l_DataBlocksTemp Is Nothing) Then
                For l_Ind = 0 To l_DataBlocksTemp.Length - 1
                    If l_DataBlocksTemp(l_Ind).BlockId = a_type Then
                        ReDim Preserve l_DataBlocks(lDataBlocksCounter)
                        l_DataBlocks(lDataBlocksCounter) = l_DataBlocksTemp(l_Ind)
                        lDataBlocksCounter += 1
                    End If
                Next
            End If
        Next
        GetDataBlocks = l_DataBlocks
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function CloseRecordingFile(ByVal a_fi As T_FILE_INFO) As Boolean
        If Not (a_fi.Stream Is Nothing) Then
            a_fi.Stream.Close()
            CloseRecordingFile = True
        Else
            CloseRecordingFile = False
        End If
    End Function
    '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Index of the filename array is increased when this function is called. Necessary data block
    ''' to be added in the beginning of a records file are added in this function.
    ''' </summary>
    ''' <returns>True if the file is opened, false otherwise.</returns>
    Private Function OpenRecordingFile(ByVal a_idx As Integer) As Boolean
        Dim l_bl As New CRecordsDataBlock()
        Dim l_lblock() As Byte
        Try
            If Not (m_FileInfo Is Nothing) Then
                ReDim Preserve m_FileInfo(a_idx)
                With m_FileInfo(a_idx)
                    .Clear()
                    If a_idx = 0 Then
                        .FileName = GetNextFileName("")
                        ' FileMode.Create truncates an existing file of the same name. The
                        ' 186-byte header is reserved as zeros and filled later by
                        ' LoadInitialBlocks or ExportData.
                        .Stream = New System.IO.FileStream(m_FileDir & .FileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
                        .Stream.SetLength(FILE_HEADER_LENGTH)
                        .Stream.Position = .Stream.Length - 1

                        'Do not write any blocks in the file but file header
                    Else
                        ' WriteToFile sets NextFileName on the predecessor just before this call.
                        ' This file's name and both link directions therefore agree, which
                        ' BuildSessionInfo checks pair by pair.
                        .FileName = m_FileInfo(a_idx - 1).NextFileName
                        .PreviousFileName = m_FileInfo(a_idx - 1).FileName
                        ' FirstIndex continues the session-wide numbering. For example, a
                        ' predecessor with FirstIndex 3000 and 3000 analysis records gives 6000
                        ' here.
                        .ConfigurationData.FirstIndex = m_FileInfo(a_idx - 1).ConfigurationData.FirstIndex + m_FileInfo(a_idx - 1).ConfigurationData.RecordsNum
                        .ConversionData.FirstIndex = m_FileInfo(a_idx - 1).ConversionData.FirstIndex + m_FileInfo(a_idx - 1).ConversionData.RecordsNum
                        .EmptySpectrumData.FirstIndex = m_FileInfo(a_idx - 1).EmptySpectrumData.FirstIndex + m_FileInfo(a_idx - 1).EmptySpectrumData.RecordsNum
                        .CommentData.FirstIndex = m_FileInfo(a_idx - 1).CommentData.FirstIndex + m_FileInfo(a_idx - 1).CommentData.RecordsNum
                        .AnalysisData.FirstIndex = m_FileInfo(a_idx - 1).AnalysisData.FirstIndex + m_FileInfo(a_idx - 1).AnalysisData.RecordsNum
                        .Stream = New System.IO.FileStream(m_FileDir & .FileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.Read)
                        .Stream.SetLength(FILE_HEADER_LENGTH)
                        ' Only the device ID section is filled now. The header info at offset 0
                        ' and the counters at 160 stay zero until the next rollover or
                        ' StopRecording writes them.
                        .Stream.Position = HEADER_INFO_SECTION_SIZE
                        .Stream.Write(m_HeaderDeviceID, 0, m_HeaderDeviceID.Length)

                        .Stream.Position = FILE_HEADER_LENGTH
                        ' The leading link block names the predecessor, and BuildFileInfo reads it
                        ' back as PreviousFileName.
                        l_bl.Init(CRecordsDataBlock.eBlockID.LinkData, .PreviousFileName)
                        l_bl.GetBlockData(l_lblock)
                        .Stream.Write(l_lblock, 0, l_lblock.Length)
                        ' Copies of the latest configuration, conversion and empty-spectrum blocks
                        ' are repeated in every follow-on file. Each file thus holds settings of
                        ' its own, and with the leading link block it passes the three-block
                        ' minimum in BuildFileInfo. All three buffers must already be filled by
                        ' AddBlockToFile; a Nothing buffer throws here and the Catch returns
                        ' False.
                        .Stream.Write(m_ConfigDataBlock, 0, m_ConfigDataBlock.Length)
                        .Stream.Write(m_ConversionDataBlock, 0, m_ConversionDataBlock.Length)
                        .Stream.Write(m_EmptySpectrumDataBlock, 0, m_EmptySpectrumDataBlock.Length)

                    End If
                End With
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Sub WriteToFile(ByVal a_FileOff As Integer, ByVal a_arr() As Byte)
        Dim l_bl As New CRecordsDataBlock()
        Dim l_lblock() As Byte

        ' Exceptions are swallowed, so a failed write or rollover gives the caller no signal.
        Try
            If a_arr Is Nothing Then Return
            Dim l_ind As Integer = m_FileInfo.Length - 1

            ' Integer.MaxValue is the append marker; any other value is an absolute offset. Writes
            ' always go to the last entry of m_FileInfo.
            If a_FileOff = Integer.MaxValue Then
                m_FileInfo(l_ind).Stream.Position = m_FileInfo(l_ind).Stream.Length
            Else
                m_FileInfo(l_ind).Stream.Position = a_FileOff
            End If

            m_FileInfo(l_ind).Stream.Write(a_arr, 0, a_arr.Length)
            ' Each write is flushed out of the FileStream buffer, so readers that open the file
            ' separately with FileShare.ReadWrite see it.
            m_FileInfo(l_ind).Stream.Flush()

            ' Rollover counts only the analysis records of the current file. Once that count
            ' reaches MaxBlocks (3000 by default), a link block naming the next file is appended,
            ' the header info and counters are rewritten, the file is closed and the next one is
            ' opened. The counters written here are session totals, not per-file counts.
            If m_FileInfo(l_ind).AnalysisData.RecordsNum >= MaxBlocks Then
                m_FileInfo(l_ind).NextFileName = GetNextFileName(m_FileInfo(l_ind).FileName)
                l_bl.Init(CRecordsDataBlock.eBlockID.LinkData, m_FileInfo(l_ind).NextFileName)
                l_bl.GetBlockData(l_lblock)
                m_FileInfo(l_ind).Stream.Write(l_lblock, 0, l_lblock.Length)

                FileHeader_UpdateFileInfo()
                m_FileInfo(l_ind).Stream.Position = 0I
                m_FileInfo(l_ind).Stream.Write(m_HeaderInfo, 0, m_HeaderInfo.Length)

                FileHeader_UpdateHeaderCounters()
                m_FileInfo(l_ind).Stream.Position = 160
                m_FileInfo(l_ind).Stream.Write(m_HeaderCounters, 0, m_HeaderCounters.Length)

                m_FileInfo(l_ind).Stream.Close()
                m_FileInfo(l_ind).Stream = Nothing
                OpenRecordingFile(m_FileInfo.Length)
            End If

        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Function GetNextFileName(ByVal a_LastName As String) As String
        Dim l_bName As String
        Dim l_ext As String
        Dim l_val As Integer
        Dim l_str As String

        ' With m_BasicFileName "log.dat": "" gives "log.dat", "log.dat" gives "log-0001.dat", and
        ' "log-0001.dat" gives "log-0002.dat".
        If a_LastName = "" Then
            Return m_BasicFileName
        End If
        l_bName = System.IO.Path.GetFileNameWithoutExtension(m_BasicFileName)
        l_ext = System.IO.Path.GetExtension(m_BasicFileName)

        ' Removing the base name and the hyphen leaves only the running number; the bare base name
        ' counts as 0.
        a_LastName = System.IO.Path.GetFileNameWithoutExtension(a_LastName).Replace(l_bName, "")
        If a_LastName = "" Then
            a_LastName = "0"
        Else
            a_LastName = a_LastName.Replace("-", "")
        End If

        Try
            l_val = Integer.Parse(a_LastName)
            ' Numbers already taken in m_FileDir are skipped, so an existing file of the same
            ' series is not overwritten.
            Do
                l_val += 1
                l_str = l_val.ToString
                ' The number is padded to at least four digits; 10000 and above keep their full
                ' width.
                While l_str.Length < 4
                    l_str = "0" & l_str
                End While
                '-- If the next file already exist, then use next value
            Loop While System.IO.File.Exists(m_FileDir & l_bName & "-" & l_str & l_ext)
        Catch ex As Exception
        End Try
        Return l_bName & "-" & l_str & l_ext
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function AddBlockToFile(ByVal a_type As CRecordsDataBlock.eBlockID, ByVal a_TimeStamp As DateTime, ByVal a_args() As IFunctionArgument) As Boolean
        Dim l_db As New CRecordsDataBlock()
        Select Case a_type
            Case CRecordsDataBlock.eBlockID.ConfigurationData
                ' The encoded block is kept in m_ConfigDataBlock as well as written, because
                ' OpenRecordingFile repeats it in every follow-on file. Only analysis blocks raise
                ' the per-file count that drives rollover.
                l_db.Init(a_type, a_TimeStamp, a_args, CFG_PRMS_OFFSET)
                If l_db.IsBlockInvalid Then
                    Return False
                End If
                l_db.GetBlockData(m_ConfigDataBlock)
                m_HeaderSection.Counters.ConfigDataBlockNum += 1
                WriteToFile(Integer.MaxValue, m_ConfigDataBlock)
            Case CRecordsDataBlock.eBlockID.ConversionData
                l_db.Init(a_type, a_TimeStamp, a_args, CONVERSION_PRMS_OFFSET)
                If l_db.IsBlockInvalid Then
                    Return False
                End If
                l_db.GetBlockData(m_ConversionDataBlock)
                m_HeaderSection.Counters.ConversionDataBlockNum += 1
                WriteToFile(Integer.MaxValue, m_ConversionDataBlock)
            Case CRecordsDataBlock.eBlockID.EmptySpectrumData
                ' The empty-spectrum payload comes from the single argument 137 (73 + 64), not
                ' from a parameter range like the two cases above.
                l_db.Init(a_type, a_TimeStamp, a_args(PORT_128_ESDATA).Value)
                If l_db.IsBlockInvalid Then
                    Return False
                End If
                l_db.GetBlockData(m_EmptySpectrumDataBlock)
                m_HeaderSection.Counters.EmptySpectrumDataBlockNum += 1
                WriteToFile(Integer.MaxValue, m_EmptySpectrumDataBlock)
            Case Else
                Return False
        End Select
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function AddBlockToFile(ByVal a_type As CRecordsDataBlock.eBlockID, ByVal a_TimeStamp As DateTime, ByVal a_str As String) As Boolean
        Dim l_db As New CRecordsDataBlock()
        Dim l_lblock() As Byte
        Select Case a_type
            ' Link blocks are written like comments but are not counted in the header.
            Case CRecordsDataBlock.eBlockID.CommentData, CRecordsDataBlock.eBlockID.LinkData
                l_db.Init(a_type, a_str)
                If l_db.IsBlockInvalid Then
                    Return False
                End If
                l_db.GetBlockData(l_lblock)
                If a_type = CRecordsDataBlock.eBlockID.CommentData Then
                    m_HeaderSection.Counters.CommentDataBlockNum += 1
                End If
                WriteToFile(Integer.MaxValue, l_lblock)

            Case CRecordsDataBlock.eBlockID.EmptySpectrumData, CRecordsDataBlock.eBlockID.AnalisisData
                l_db.Init(a_type, a_TimeStamp, a_str)
                If l_db.IsBlockInvalid Then
                    Return False
                End If
                If a_type = CRecordsDataBlock.eBlockID.EmptySpectrumData Then
                    l_db.GetBlockData(m_EmptySpectrumDataBlock)
                    m_HeaderSection.Counters.EmptySpectrumDataBlockNum += 1
                    WriteToFile(Integer.MaxValue, m_EmptySpectrumDataBlock)
                Else
                    l_db.GetBlockData(l_lblock)
                    m_HeaderSection.Counters.AnalysisDataBlockNum += 1
                    Dim l_ind As Integer = m_FileInfo.Length - 1
                    ' The per-file count is raised before the block is written, so the rollover
                    ' test in WriteToFile already sees this block. The 3000th analysis block is
                    ' therefore the last one stored in the current file.
                    m_FileInfo(l_ind).UpdateRecordsInfo(m_FileInfo(l_ind).AnalysisData, a_TimeStamp)
                    WriteToFile(Integer.MaxValue, l_lblock)
                    FileHeader_UpdateHeaderCounters()
                    ' The counters at offset 160 are rewritten after every analysis block, so the
                    ' totals on disk stay current even if StopRecording is never reached. After a
                    ' rollover this write lands in the header of the new file.
                    WriteToFile(160, m_HeaderCounters)
                End If

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Fills m_HeaderInfo only; callers write the buffer to offset 0.
    ''' </summary>
    Private Sub FileHeader_UpdateFileInfo()
        With New CRecordsDataBlock()
            'Convert fileID, file comment and deviec decription to the coresponding arrays in m_HeaderInfo
            .SetDataToArray(m_HeaderInfo, 0, FileId, BLOCK_HEADER_LENGTH)
            .SetDataToArray(m_HeaderInfo, BLOCK_HEADER_LENGTH, FileComment, 32)
            .SetDataToArray(m_HeaderInfo, &H30, DeviceDescription, BLOCK_HEADER_LENGTH)
        End With
    End Sub

    ''' <summary>
    ''' a_args(a_off) to a_args(a_off + 3) fill four 24-byte texts, 4 × 24 = 96 bytes.
    ''' </summary>
    Private Sub FileHeader_UpdateDeviceID(ByVal a_args() As IFunctionArgument, ByVal a_off As Integer)
        With New CRecordsDataBlock()
            'Convert variables to the coresponding arrays in m_HeaderDeviceID
            .SetDataToArray(m_HeaderDeviceID, 0, a_args(a_off + 0).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 24, a_args(a_off + 1).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 48, a_args(a_off + 2).Value, 24)
            .SetDataToArray(m_HeaderDeviceID, 72, a_args(a_off + 3).Value, 24)
        End With
    End Sub
    ''' <summary>
    ''' The five Short counters sit at even offsets from 0 in T_HEADER_RecDataSection order, and the
    ''' end text fills the remaining bytes 10 to 25 (10 + 16 = 26). Exceptions are discarded.
    ''' </summary>
    Private Sub FileHeader_UpdateHeaderCounters()
        With New CRecordsDataBlock()
            Try
                'Convert variables to the coresponding arrays in header counters
                .SetDataToArray(m_HeaderCounters, 0, m_HeaderSection.Counters.ConfigDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 2, m_HeaderSection.Counters.ConversionDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 4, m_HeaderSection.Counters.EmptySpectrumDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 6, m_HeaderSection.Counters.AnalysisDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 8, m_HeaderSection.Counters.CommentDataBlockNum)
                .SetDataToArray(m_HeaderCounters, 10, "Header Section End", 16)
            Catch ex As Exception

            End Try
        End With
    End Sub
    Private Sub LoadInitialBlocks(ByVal a_cfg As Boolean, ByVal a_con As Boolean, ByVal a_es As Boolean, ByVal a_dt As DateTime, ByVal a_args() As IFunctionArgument)
        '-- Put some empty blocks at the very beginning of the buffer file.

        '-- Header info ---------------------------------------------------------
        FileHeader_UpdateFileInfo()
        ' Header info at offset 0 and device ID at 64 are written in place. The blocks that follow
        ' are appended at the end of the file.
        WriteToFile(0, m_HeaderInfo)

        '-- Header deviceID -----------------------------------------------------
        FileHeader_UpdateDeviceID(a_args, 0)
        WriteToFile(HEADER_INFO_SECTION_SIZE, m_HeaderDeviceID)

        '-- Add a null configuration block -------------------------------------
        If a_cfg Then
            AddBlockToFile(CRecordsDataBlock.eBlockID.ConfigurationData, a_dt, a_args)
        End If
        '-- Add a null conversion block -----------------------------------------
        If a_con Then
            AddBlockToFile(CRecordsDataBlock.eBlockID.ConversionData, a_dt, a_args)
        End If
        '-- Add a null empty spectrum block -------------------------------------
        If a_es Then
            AddBlockToFile(CRecordsDataBlock.eBlockID.EmptySpectrumData, a_dt, a_args)
        End If
        '-- Header recording data -----------------------------------------------
        FileHeader_UpdateHeaderCounters()
        ' Counters are written to offset 160 last so they include the blocks added just above.
        WriteToFile(160, m_HeaderCounters)
    End Sub
    ''' <summary>
    ''' Each successful job starts the next, moving from UploadingDataSet to UploadingEmptySpectrum
    ''' to ReadingAnalysisData, where polling repeats without end.
    ''' </summary>
    Private Sub JobFinished(ByVal a_Reason As CHBT_2.eJobFinishedReason) Handles m_HBT.JobFinished
        If a_Reason = CHBT_2.eJobFinishedReason.Success Then
            ' The first success after a disconnect closes the open entry by stamping its
            ' ConnectedTime.
            If Not m_DeviceConnected Then
                m_DeviceConnected = True
                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).ConnectedTime = DateTime.Now
            End If
            Select Case m_RecState
                Case eRecorderState.UploadingEmptySpectrum
                    AddBlockToFile(CRecordsDataBlock.eBlockID.EmptySpectrumData, m_HBT.ActionStartTime, m_HBT.ExtractedData)

                    m_HBT.ReadPort130(PORT_130_OFFSET, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
                    m_RecState = eRecorderState.ReadingAnalysisData

                Case eRecorderState.UploadingDataSet
                    Dim l_dt As DateTime = DateTime.Now

                    LoadInitialBlocks(True, True, False, l_dt, m_HBT.IFA)
                    m_HBT.ReadPort128(PORT_128_OFFSET, 0, 0, m_TelDataLen)
                    m_RecState = eRecorderState.UploadingEmptySpectrum

                Case eRecorderState.ReadingAnalysisData
                    AddBlockToFile(CRecordsDataBlock.eBlockID.AnalisisData, m_HBT.ActionStartTime, m_HBT.ExtractedData)

                    m_HBT.ReadPort130(PORT_130_OFFSET, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)
                    RaiseEvent AnalysisBlockReadOut()

                Case eRecorderState.Initial

            End Select
        Else
            ' A broken connection retries the current state's request after 10 s. Any other
            ' failure, including a user cancel, returns to Initial, where TimeElapsed issues
            ' nothing.
            If a_Reason = CHBT_2.eJobFinishedReason.ConnectionBroken Then
                ReStartTimer()
            Else
                m_RecState = eRecorderState.Initial
            End If
        End If
    End Sub

    Private Sub TimeElapsed(ByVal a_Obj As Object, ByVal a_EventArgs As System.Timers.ElapsedEventArgs) Handles m_Timer.Elapsed

        ' The timer is one-shot, and Elapsed of System.Timers.Timer runs on a thread-pool thread.
        m_Timer.Enabled = False

        ' StopRecording and Close clear this flag, so no request is sent after stopping.
        If Not m_RestoreTransactions Then
            Exit Sub
        End If

        Select Case m_RecState

            Case eRecorderState.Initial

            Case eRecorderState.UploadingEmptySpectrum
                m_HBT.ReadPort128(PORT_128_OFFSET, CByte(0), CByte(0), m_TelDataLen)

            Case eRecorderState.UploadingDataSet
                m_HBT.UploadConfigData()

            Case eRecorderState.ReadingAnalysisData
                m_HBT.ReadPort130(PORT_130_OFFSET, 1, 0, SIZE_ANALYSIS_BLOCK, 0, 0, 0, m_TelDataLen)

        End Select
    End Sub

    Private Sub ReStartTimer()
        With m_Timer
            ' Only the first failure of an outage opens a disconnect entry; further
            ' ConnectionBroken results just re-arm the timer. ConnectedTime starts equal to
            ' DisConnectedTime and is overwritten when a job succeeds again.
            If m_DeviceConnected Then
                m_DeviceConnected = False

                If Not (m_DisConnectionInfo Is Nothing) Then
                    ReDim Preserve m_DisConnectionInfo(m_DisConnectionInfo.Length)
                Else
                    ReDim m_DisConnectionInfo(0)
                End If

                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).DisConnectedTime = DateTime.Now
                m_DisConnectionInfo(m_DisConnectionInfo.Length - 1).ConnectedTime = DateTime.Now

            End If
            ' Disabling before setting Interval restarts the 10000 ms (10 s) countdown from now.
            .Enabled = False
            .Interval = 10000
            .Enabled = True
        End With
    End Sub
    '---------------------------------------------------------------------
    Public Function ExportData(ByVal a_FileName As String, ByVal a_FileHeaderInfo() As String, ByVal a_Comment As String, ByVal a_args() As IFunctionArgument) As Boolean
        ' a_FileHeaderInfo must hold at least three entries; unlike StartRecording, it is not
        ' padded here.
        FileId = a_FileHeaderInfo(0)
        FileComment = a_FileHeaderInfo(1)
        DeviceDescription = a_FileHeaderInfo(2)

        'Determine the file path
        Try
            m_BasicFileName = System.IO.Path.GetFileName(a_FileName)
            m_FileDir = a_FileName.Replace(m_BasicFileName, "")
        Catch ex As Exception
            ExportData = False
            Exit Function
        End Try

        '------------------------------------------------------------------------------
        'Reset the records counters in header and fiel info arrays
        '------------------------------------------------------------------------------
        ReDim m_FileInfo(0)
        m_FileInfo(0).Clear()
        If Not OpenRecordingFile(0) Then
            ExportData = False
            Exit Function
        End If

        ' These preset counters are written to the header before any block is added. The
        ' increments AddBlockToFile makes afterwards stay in memory only.
        With m_HeaderSection.Counters
            .ConfigDataBlockNum = 1
            .ConversionDataBlockNum = 1

            If a_args(EXPORT_ES_STRING).Value <> "" Then
                .EmptySpectrumDataBlockNum = 1
            End If

            If a_Comment <> "" Then
                .CommentDataBlockNum = 1
            End If

        End With

        '------------------------------------------------------------------------------
        'Filling the blocks of the file info
        '------------------------------------------------------------------------------
        '-- Header info ---------------------------------------------------------
        FileHeader_UpdateFileInfo()
        WriteToFile(0, m_HeaderInfo)

        '-- Header deviceID -----------------------------------------------------
        FileHeader_UpdateDeviceID(a_args, 0)
        WriteToFile(HEADER_INFO_SECTION_SIZE, m_HeaderDeviceID)

        '-- Header recording data -----------------------------------------------
        FileHeader_UpdateHeaderCounters()
        WriteToFile(160, m_HeaderCounters)

        Dim l_dt As DateTime = DateTime.Now
        '------------------------------------------------------------------------------
        With New CRecordsDataBlock()
            '-- Configuration --------------------------------------------------
            AddBlockToFile(CRecordsDataBlock.eBlockID.ConfigurationData, l_dt, a_args)

            '-- Conversion -----------------------------------------------------
            AddBlockToFile(CRecordsDataBlock.eBlockID.ConversionData, l_dt, a_args)

            '-- Empty spectrum ------------------------------------------------
            .Init(CRecordsDataBlock.eBlockID.EmptySpectrumData, l_dt, a_args(EXPORT_ES_STRING).Value)
            ' An empty-spectrum argument that does not form a valid block is left out. This block
            ' is written directly and does not touch the counters.
            If Not .IsBlockInvalid Then
                .GetBlockData(m_EmptySpectrumDataBlock)
                WriteToFile(Integer.MaxValue, m_EmptySpectrumDataBlock)
            End If

            '-- Comment -------------------------------------------------------
            If a_Comment <> "" Then
                Dim lblock() As Byte
                .Init(CRecordsDataBlock.eBlockID.CommentData, a_Comment)
                .GetBlockData(lblock)
                WriteToFile(Integer.MaxValue, lblock)
            End If

        End With

        ' The export is one file holding no analysis blocks, so no rollover can occur.
        m_FileInfo(m_FileInfo.Length - 1).Stream.Close()
        ExportData = True

    End Function
End Class
