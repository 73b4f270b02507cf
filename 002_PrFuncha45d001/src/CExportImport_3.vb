' Runs a three-step wizard that either exports the device parameters held in the function
' arguments to a records file or imports such a file back into those arguments. Step0 picks the
' direction and the file. Step1 either reads the empty spectrum from the device through the block
' transfer control (export) or lets the user choose which data groups to import (import). Step2
' shows the header texts and, on finish, writes the file or copies the chosen groups into the
' arguments, converts unit-dependent values and raises the update event. StateChanged moves
' between steps on progress-bar buttons, UpdateGUI redraws the panel for m_ActualState, and
' JobFinished resumes an export once the spectrum upload ends; structures loaded from the file in
' Step0 are kept in fields until DoImport uses them in Step2.
Option Explicit On 
Option Strict On


Imports System.ComponentModel
Imports IKS.DTM.PrivateFunctions


Imports JALDETO.Communication
Imports JALDETO.Conversion

Imports System.IO
Imports JALDETO.HART.Conversion
Imports JALDETO.DTM.Tools.Utils


#Region "Overview"
'Function: ExportImport
'This function includes following states
' One method to import/export all configuration parameters from/to file. For exporting the empty spectrum try to upload it. In case it succeeded export it with other parameters
#Region "States"
' Following states exist in this function
' 0 --> first state with overview of the function
' 1 --> functional state
' 2 --> Summary
#End Region
#End Region
''' <summary>
''' Wizard form whose state lives in m_ActualState and the fields below; every method reads or
''' writes the shared FunctionArguments array by the fixed indices declared in the constants region.
''' </summary>
Public Class CExportImport_3
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

#Region "Members"

    ''' <summary>
    ''' Current wizard step; Close refuses to close the form unless this is Step0, and it is written
    ''' back from a_NewState at the end of StateChanged or directly by Cancel and JobFinished.
    ''' </summary>
    Private m_ActualState As eState
    ''' <summary>
    ''' Firmware versions and serial number read from the import file header; DoImport writes them
    ''' into argument indices 0 to 3 whatever groups are checked.
    ''' </summary>
    Private m_HeaderDeviceID As CDeviceTrendStructures.SDeviceID
    ''' <summary>
    ''' Configuration, conversion and spectrum structures loaded by UploadDataFromFile in Step0 and
    ''' kept unchanged until DoImport reads them in Step2, so going Back and choosing other groups
    ''' reuses the same file data.
    ''' </summary>
    Private m_Configuration As CDeviceTrendStructures.SConfiguration
    Private m_Conversion As CDeviceTrendStructures.SConversion
    Private m_EmptySpectrum As CDeviceTrendStructures.SEmptySpectrum
    ''' <summary>
    ''' Hex text of the spectrum uploaded for export; cleared on every pass through Step0 and at the
    ''' start of JobFinished, so a failed or skipped upload exports an empty spectrum string.
    ''' </summary>
    Private m_EmptySpectrumHex As String = ""
    Private m_LengthUnitFromImportFile As Integer
    ''' <summary>
    ''' Maximum telegram data length passed to the port read; Byte.Parse in the constructor throws
    ''' if the argument holds a value outside 0 to 255.
    ''' </summary>
    Private m_TelDataLen As Byte
    Private m_FileName As String

    ''' <summary>
    ''' Access flags set from the actual access level in the constructor or by a correct code typed
    ''' into the password box; UpdateGUI uses them to enable the service and calibration boxes on
    ''' import.
    ''' </summary>
    Private m_ServicePasswordEntered As Boolean
    Private m_MasterPasswordEntered As Boolean

#End Region

#Region "Enum"

    ''' <summary>
    ''' Wizard steps; the values 0, 1 and 2 match the integer state that the progress-bar buttons
    ''' pass to StateChanged and that Me.State is set to.
    ''' </summary>
    Private Enum eState
        Step0
        Step1
        Step2
    End Enum

#End Region

#Region "Constant values"

    ''' <summary>
    ''' File identifications accepted on import; only C_FILE_IDENTIFICATION is written into the
    ''' header on export.
    ''' </summary>
    Private Const C_JALDETO_IDENTIFICATION As String = "OW5200 DATA 1.00"                                               'Identification of the file format sorting
    Private Const C_FILE_IDENTIFICATION As String = "RADAR  DATA 1.00"
    Private Const C_DEVICE_DESCRIPTION As String = "LR01"
    ''' <summary>
    ''' Indices into the function argument array; offset and count pairs mark contiguous ranges,
    ''' e.g. configuration occupies 4 through 45 (4 plus 42 items), conversion 46 through 108 (46
    ''' plus 63 items), and the four header values start at FIRMWARE_VERSION, so 0 to 3.
    ''' </summary>
    Private Const FIRMWARE_VERSION As Integer = 0
    Private Const CFG_PRMS_OFFSET As Integer = 4
    Private Const CFG_PRMS_NUM As Integer = 42
    Private Const CONVERSION_PRMS_OFFSET As Integer = 46
    Private Const CONVERSION_PRMS_NUM As Integer = 63
    Private Const BLOCK_TRANSFER_OFFSET As Integer = 109
    Private Const BLOCK_TRANSFER_PRMS_NUM As Integer = 12
    Private Const PORT_128_129_OFFSET As Integer = 121
    Private Const PORT_128_129_PRMS_NUM As Integer = 17
    Private Const ES_STRING As Integer = 137
    Private Const MAX_FRAME_LENGTH As Integer = 138
    Private Const ACTUAL_ACCESS_LEVEL As Integer = 139
    Private Const PREVIOUS_UNITS As Integer = 145
    Private Const PREVIOUS_LENGTH_UNIT_CODE As Integer = 146
    Private Const PREVIOUS_CONVERSION_UNIT_CODE As Integer = 147
    Private Const UNIT_DEPENDENT_CONSTANTS As Integer = 148

#End Region


    ''' <summary>
    ''' Reads the frame length, fills the default header texts, limits the optional data boxes by
    ''' user level and maps the access level onto the password flags; the dictionary is added before
    ''' SetLanguage so the translated entries can be found.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, _
                    ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent()
        Me.Translator.AddDictionaryFile(GetType(CExportImport_3).Namespace)
        SetLanguage(a_env.Language)

        m_TelDataLen = Byte.Parse(a_args(MAX_FRAME_LENGTH).IntValue.ToString)


        txtFileIdentification.Text = C_FILE_IDENTIFICATION
        txtDeviceDescr.Text = C_DEVICE_DESCRIPTION

        ' These boxes stay disabled only until UpdateGUI enters Step1 on import, where the
        ' spectrum size and the password flags set them again.
        If a_env.UserLevel < 2 Then
            cbEmptySpectrum.Enabled = False
            cbServiceData.Enabled = False
            cbCalibData.Enabled = False
        End If

        rbActionImport.Checked = True

        ' Level 2 grants service data only, any level above 2 grants service and calibration data,
        ' and lower levels leave both flags False so a code must be typed in Step1.
        If a_args(ACTUAL_ACCESS_LEVEL).IntValue = 2 Then
            m_ServicePasswordEntered = True
        ElseIf a_args(ACTUAL_ACCESS_LEVEL).IntValue > 2 Then
            m_ServicePasswordEntered = True
            m_MasterPasswordEntered = True
        End If

    End Sub

    ''' <summary>
    ''' Builds only the controls; no arguments are read, so m_TelDataLen stays 0 and neither access
    ''' flag is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing is allowed only in Step0; in any later step a warning is shown and False is returned
    ''' so the host keeps the form open while an export, import or upload is under way.
    ''' </summary>
    Public Overloads Overrides Function Close() As Boolean
        Dim treatData As Boolean
        If m_ActualState = eState.Step0 Then
            Dispose(True)
            treatData = MyBase.Close()
        Else
            With Me.Translator()
                Me.AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
            treatData = False
        End If
        Return treatData
    End Function

    ''' <summary>
    ''' Retranslates every fixed caption; the early exit covers a call made before the controls
    ''' exist, and any exception from the translator is swallowed so a missing entry never stops the
    ''' form.
    ''' </summary>
    Public Overloads Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            If IsNothing(rbActionImport) Then
                Exit Sub
            End If


            With Me.Translator


                rbActionImport.Text = .GetEntry("ExpImp_Import")
                rbActionExport.Text = .GetEntry("ExpImp_Export")
                cbxExportES.Text = .GetEntry("ExpImp_WithEmptySpectrum")
                lbl_ExportInfo.Text = .GetEntry("ExpImp_ExportInfo")
                lblFileIdentification.Text = .GetEntry("ExpImp_FileID")
                lblDeviceDescr.Text = .GetEntry("ExpImp_DeviceDescr")
                lblFileComment.Text = .GetEntry("ExpImp_FileComment")
                cbSelectAll.Text = .GetEntry("ExpImp_SelectAll")
                cbConfigData.Text = .GetEntry("ExpImp_ConfigData")
                cbConversionData.Text = .GetEntry("ExpImp_ConversionData")
                cbEmptySpectrum.Text = .GetEntry("ExpImp_EmptySpectrum")
                cbServiceData.Text = .GetEntry("ExpImp_ServiceData")
                cbCalibData.Text = .GetEntry("ExpImp_CalibData")
                lblSelectCalibData.Text = .GetEntry("ExpImp_SelectCalibData")
                HBT_1.TransferText = .GetEntry("txt_ES_ReadSpectrumCmpx")

            End With
            ' Step-dependent texts are set inside UpdateGUI, so calling it here retranslates the
            ' headers of the visible step as well.
            UpdateGUI()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Hides all three step panels first, then fills and shows only the one for m_ActualState, so
    ''' exactly one panel is visible after each call.
    ''' </summary>
    Private Sub UpdateGUI()
        pnl_Step0.Visible = False
        pnl_Step1.Visible = False
        pnl_Step2.Visible = False

        Select Case m_ActualState
            Case eState.Step0
                lbl_Step0_Header.Text = Translator.GetEntry("ExpImp_StartText")
                If rbActionImport.Checked Then
                    cbxExportES.Visible = False
                    lbl_ExportInfo.Visible = False
                Else

                    ' The spectrum upload is offered only when argument 0 is linked to a
                    ' communication item; unchecking a disabled box stops a stale check from
                    ' starting an upload in StateChanged.
                    cbxExportES.Enabled = (FunctionArguments(0).CommunicationItem <> "")
                    If cbxExportES.Enabled = False Then
                        cbxExportES.Checked = False
                    End If
                    cbxExportES.Visible = True
                    lbl_ExportInfo.Visible = True
                End If
                pnl_Step0.Visible = True

            Case eState.Step1

                ' On export Step1 only shows the block transfer control, which runs the spectrum
                ' upload; the selection panel is for import only.
                If rbActionExport.Checked Then
                    lbl_Step1_Header.Visible = False
                    lbl_Step1_Bottom.Visible = False
                    pnl_DataSelector.Visible = False
                    HBT_1.Visible = True

                Else

                    lbl_Step1_Header.Text = Translator.GetEntry("ExpImp_SelectData")
                    lbl_Step1_Bottom.Text = Translator.GetEntry("ExpImp_PressNextToContinue")

                    If Not IsNothing(m_EmptySpectrum) Then
                        ' Spectrum import is offered only when the loaded file holds a spectrum
                        ' with a non-zero SizeOfSpectrum.
                        cbEmptySpectrum.Enabled = (Not m_EmptySpectrum.SizeOfSpectrum.Equals(UShort.Parse("0")))
                    Else
                        cbEmptySpectrum.Enabled = False
                    End If

                    ' Master access enables both service and calibration data, service access
                    ' enables service data only, and with neither the password box is cleared and
                    ' shown so a code can unlock them.
                    If m_MasterPasswordEntered Then
                        cbServiceData.Enabled = True
                        cbCalibData.Enabled = True

                        txtEnterPassword.Visible = False
                        lblSelectCalibData.Visible = False
                    Else
                        If m_ServicePasswordEntered Then
                            cbServiceData.Enabled = True
                            cbCalibData.Enabled = False

                            txtEnterPassword.Visible = False
                            lblSelectCalibData.Visible = False
                        Else
                            cbServiceData.Enabled = False
                            cbCalibData.Enabled = False

                            txtEnterPassword.Text = ""
                            txtEnterPassword.Visible = True
                            lblSelectCalibData.Visible = True
                        End If
                    End If


                    lbl_Step1_Header.Visible = True
                    lbl_Step1_Bottom.Visible = True
                    pnl_DataSelector.Visible = True
                    HBT_1.Visible = False

                End If

                pnl_Step1.Visible = True

            ' Export makes the header texts editable and shows the file identification at the top,
            ' so the remaining controls start 40 lower; import shows the file texts read-only and
            ' moves them up to 0.
            Case eState.Step2
                If rbActionExport.Checked Then
                    lbl_Step2_Header.Text = Translator.GetEntry("ExpImp_ExportFileInfo")
                    lbl_Step2_Bottom.Text = Translator.GetEntry("ExpImp_PressFinishForExport")
                    lblCommentBlock.Text = Translator.GetEntry("ExpImp_ExportCommentBlock")
                    txtFileComment.Enabled = True
                    txtCommentBlock.Enabled = True
                    lblFileIdentification.Visible = True
                    txtFileIdentification.Visible = True
                    AdjustControls(40)

                Else

                    lbl_Step2_Header.Text = Translator.GetEntry("ExpImp_ImportFileInfo")
                    lbl_Step2_Bottom.Text = Translator.GetEntry("ExpImp_PressFinishForImport")
                    lblCommentBlock.Text = Translator.GetEntry("ExpImp_ImportCommentBlock")
                    txtFileComment.Enabled = False
                    txtCommentBlock.Enabled = False
                    lblFileIdentification.Visible = False
                    txtFileIdentification.Visible = False

                    AdjustControls(0)

                End If
                pnl_Step2.Visible = True

        End Select
    End Sub

    ''' <summary>
    ''' Stacks three label and textbox pairs from a_Top, each label 40 below the previous one and
    ''' each textbox directly under its label; for a_Top 40 the labels land at 40, 80 and 120.
    ''' </summary>
    Private Sub AdjustControls(ByVal a_Top As Integer)
        lblDeviceDescr.Top = a_Top
        txtDeviceDescr.Top = lblDeviceDescr.Top + lblDeviceDescr.Height
        lblFileComment.Top = lblDeviceDescr.Top + 40
        txtFileComment.Top = lblFileComment.Top + lblFileComment.Height
        lblCommentBlock.Top = lblFileComment.Top + 40
        txtCommentBlock.Top = lblCommentBlock.Top + lblCommentBlock.Height
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string when the dialog is cancelled, the opened file no
    ''' longer exists or private dialogs are disabled; StateChanged treats the empty string as
    ''' staying in Step0.
    ''' </summary>
    Private Function SelectFileName() As String
        Dim treatDoc As String = ""
        If (Me.AppEnvironment.PrivateDialogEnabled = True) Then
            If rbActionExport.Checked Then
                dlgSaveFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                If (dlgSaveFile.ShowDialog() = DialogResult.OK) Then
                    treatDoc = dlgSaveFile.FileName
                End If
            Else
                dlgOpenFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                If (dlgOpenFile.ShowDialog = DialogResult.OK) Then
                    treatDoc = dlgOpenFile.FileName

                    ' The existence check applies only to import, because the save dialog may name
                    ' a file that is still to be created.
                    If File.Exists(treatDoc) = False Then
                        Me.AppEnvironment.ShowMessage("File not found.", _
                                                      Me.Translator().GetEntry("Ctrl_ExportImport"), _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxIcon.Warning, _
                                                      MessageBoxDefaultButton.Button1)
                        treatDoc = ""
                    End If
                End If
            End If
        Else
            Me.AppEnvironment.ShowMessage(Me.Translator().GetEntry("msg_PrivateDialogDisabled"), _
                                          Me.Translator().GetEntry("Ctrl_ExportImport"), _
                                          MessageBoxButtons.OK, _
                                          MessageBoxIcon.Warning, _
                                          MessageBoxDefaultButton.Button1)

        End If

        Return treatDoc

    End Function

    ''' <summary>
    ''' Builds the three header strings in the order identification, file comment, device
    ''' description and passes them with the comment block and the whole argument array to the
    ''' records file writer.
    ''' </summary>
    Private Function DoExport(ByVal a_FileName As String) As Boolean
        Dim argConfigFile As New CRecordsFile()
        Dim reports(2) As String
        reports(0) = C_FILE_IDENTIFICATION
        reports(1) = txtFileComment.Text
        reports(2) = txtDeviceDescr.Text

        ' Copies the uploaded spectrum into its argument just before writing, so the file carries
        ' the spectrum read in Step1, or an empty string when none was uploaded.
        FunctionArguments(ES_STRING).Value = m_EmptySpectrumHex

        ' A file that cannot be created gives False. An exception from ExportData is not caught
        ' here; it reaches the Catch in StateChanged.
        Return argConfigFile.ExportData(a_FileName, _
                                        reports, _
                                        txtCommentBlock.Text, _
                                        Me.FunctionArguments)
    End Function

    ''' <summary>
    ''' Opens the records file, rejects unknown identifications, then copies the header texts into
    ''' the Step2 textboxes and the data structures and device header values into the fields used
    ''' later by DoImport; returns False on an open error or unknown format.
    ''' </summary>
    Private Function UploadDataFromFile(ByVal a_FileName As String) As Boolean
        Dim argConfigFile As New CRecordsFile()

        If argConfigFile.OpenRecords(a_FileName, Me.AppEnvironment()) Then
            If ((argConfigFile.FileId <> C_FILE_IDENTIFICATION) And _
               (argConfigFile.FileId <> C_JALDETO_IDENTIFICATION)) Then 'Check if actual file format is known
                Return False    'unknown format
            End If
            txtFileComment.Text = argConfigFile.FileComment
            txtDeviceDescr.Text = argConfigFile.DeviceDescription
            txtCommentBlock.Text = argConfigFile.CommentData()
            m_Configuration = argConfigFile.Configuration()
            m_Conversion = argConfigFile.Conversion()
            m_EmptySpectrum = argConfigFile.EmptySpectrum()
            ' Only the header device ID members read here are filled; DoImport later writes these
            ' four into argument indices 0 to 3.
            m_HeaderDeviceID.FirmwareVersionConverter = argConfigFile.ReadFirmwareVersionConverter
            m_HeaderDeviceID.FirmwareVersionSensor = argConfigFile.ReadFirmwareVersionSensor
            m_HeaderDeviceID.FirmwareVersionHMI = argConfigFile.ReadFirmwareVersionHMI
            m_HeaderDeviceID.ConvertSerNum = argConfigFile.ReadDeviceSerialNumber
            argConfigFile.Close()

        Else
            Return False    'File open error
        End If

        If IsNothing(m_Configuration) Or IsNothing(m_Conversion) Or _
            IsNothing(m_EmptySpectrum) Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Copies each checked group from the file structures into the arguments in a fixed order:
    ''' configuration, conversion, spectrum, service data, calibration data; a later group
    ''' overwrites shared indices, e.g. service data rewrites 23 to 25 and 37 to 40 with the same
    ''' file values that configuration already wrote.
    ''' </summary>
    Private Function DoImport(ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, _
                              ByVal a_Conv As CDeviceTrendStructures.SConversion, _
                              ByVal a_Spec As CDeviceTrendStructures.SEmptySpectrum, _
                              ByVal a_DevId As CDeviceTrendStructures.SDeviceID) As Boolean

        Dim ind As Integer
        Dim spectrum As String = ""
        Dim crawconv As CRawConv
        Dim tempNbr As Integer
        Dim ptrData As Integer

        Try
            If cbConfigData.Checked Then
                ' The tag is cut to its first 8 characters, so a 10-character tag keeps characters
                ' 0 to 7 only.
                If a_Cfg.Tag.Length > 8 Then
                    a_Cfg.Tag = CType(a_Cfg.Tag.Substring(0, 8), String)
                End If
                Me.FunctionArguments(CFG_PRMS_OFFSET).Value = a_Cfg.Tag
                ' Indices 5 to 25 take integer codes and 26 to 45 take doubles; 30 and 31 are not
                ' written by the import.
                FunctionArguments(5).IntValue = CType(a_Cfg.LengthUnit, Integer)
                FunctionArguments(6).IntValue = CType(a_Cfg.ConversionUnit, Integer)
                FunctionArguments(7).IntValue = CType(a_Cfg.DisplayLanguage, Integer)
                FunctionArguments(8).IntValue = CType(a_Cfg.DisplayLengthUnit, Integer)
                FunctionArguments(9).IntValue = CType(a_Cfg.DisplayVolumeUnit, Integer)
                FunctionArguments(10).IntValue = CType(a_Cfg.OutputFct, Integer)
                FunctionArguments(11).IntValue = CType(a_Cfg.OutputRange, Integer)
                FunctionArguments(12).IntValue = CType(a_Cfg.OutputErrorDelay, Integer)
                FunctionArguments(13).IntValue = CType(a_Cfg.MeasuringMode, Integer)
                FunctionArguments(14).IntValue = CType(a_Cfg.TankType, Integer)
                FunctionArguments(15).IntValue = CType(a_Cfg.AntennaType, Integer)
                FunctionArguments(16).IntValue = CType(a_Cfg.PipeEnable, Integer)
                FunctionArguments(17).IntValue = CType(a_Cfg.OverfillDetectionEnable, Integer)
                FunctionArguments(18).IntValue = CType(a_Cfg.MultipleReflectionEnable, Integer)
                FunctionArguments(19).IntValue = CType(a_Cfg.EmptySpectrumEnable, Integer)
                FunctionArguments(20).IntValue = CType(a_Cfg.PeakLostAlarm, Integer)
                FunctionArguments(21).IntValue = CType(a_Cfg.TemperatureAlarm, Integer)
                FunctionArguments(22).IntValue = CType(a_Cfg.OverfillAlarm, Integer)
                FunctionArguments(23).IntValue = CType(a_Cfg.MiniAmplitudeRequired, Integer)
                FunctionArguments(24).IntValue = CType(a_Cfg.MaxiAmplitudeRequired, Integer)
                FunctionArguments(25).IntValue = CType(a_Cfg.MiniPeakRequired, Integer)
                FunctionArguments(26).DoubleValue = CType(a_Cfg.TankHeight, Double)
                FunctionArguments(27).DoubleValue = CType(a_Cfg.TimeConstant, Double)
                FunctionArguments(28).DoubleValue = CType(a_Cfg.CurrentScale_Min, Double)
                FunctionArguments(29).DoubleValue = CType(a_Cfg.CurrentScale_Max, Double)
                FunctionArguments(32).DoubleValue = CType(a_Cfg.BlockingDistance, Double)
                FunctionArguments(33).DoubleValue = CType(a_Cfg.PipeDiameter, Double)
                FunctionArguments(34).DoubleValue = CType(a_Cfg.PipeHeight, Double)
                FunctionArguments(35).DoubleValue = CType(a_Cfg.TracingVelocity, Double)
                FunctionArguments(36).DoubleValue = CType(a_Cfg.EpsilonRProduct, Double)
                FunctionArguments(37).DoubleValue = CType(a_Cfg.CorrectionOffset, Double)
                FunctionArguments(38).DoubleValue = CType(a_Cfg.CorrectionFactor, Double)
                FunctionArguments(39).DoubleValue = CType(a_Cfg.OverfillDetectionThreshold, Double)
                FunctionArguments(40).DoubleValue = CType(a_Cfg.MiniPlausibleWindow, Double)
                FunctionArguments(41).DoubleValue = CType(a_Cfg.MiniSweepFrequency, Double)
                FunctionArguments(42).DoubleValue = CType(a_Cfg.MaxiSweepFrequency, Double)
                FunctionArguments(43).DoubleValue = CType(a_Cfg.MaxiTankHeight, Double)
                FunctionArguments(44).DoubleValue = CType(a_Cfg.MiniStillwell, Double)
                FunctionArguments(45).DoubleValue = CType(a_Cfg.MaxiStillwell, Double)

            End If

            If cbConversionData.Checked Then


                FunctionArguments(CONVERSION_PRMS_OFFSET).IntValue = CType(a_Conv.PointsNum, Integer)
                FunctionArguments(47).IntValue = CType(a_Conv.LengthUnit, Integer)
                FunctionArguments(48).IntValue = CType(a_Conv.VolumeUnit, Integer)
                ' Level and volume tables are written only for at least two points; levels start
                ' at index 49 and volumes at 79, so with 3 points the levels go to 49 to 51 and
                ' the volumes to 79 to 81, and the level range holds at most 30 points before
                ' reaching the volume range.
                If a_Conv.PointsNum >= 2 Then
                    For ind = 0 To a_Conv.PointsNum - 1
                        FunctionArguments(49 + ind).DoubleValue = CType(a_Conv.Level(ind), Double)
                        FunctionArguments(79 + ind).DoubleValue = CType(a_Conv.Volume(ind), Double)
                    Next
                End If

            End If

            ' Rebuilds the spectrum as one hex string: header fields in fixed order, then two data
            ' bytes per point; a TotalSize of 0 stores an empty string, clearing the spectrum
            ' argument.
            If cbEmptySpectrum.Checked Then
                crawconv = New CRawConv

                tempNbr = Integer.Parse(a_Spec.TotalSize.ToString)
                If tempNbr = 0 Then
                    spectrum = ""
                Else
                    spectrum = crawconv.ToHex(a_Spec.TotalSize, 0)
                    spectrum &= crawconv.ToHex(a_Spec.Source)
                    spectrum &= crawconv.ToHex(a_Spec.TypeOfEmptySpectrum)
                    spectrum &= crawconv.ToHex(a_Spec.Recording)
                    spectrum &= crawconv.ToHex(a_Spec.Gain)
                    spectrum &= crawconv.ToHex(CType(a_Spec.SpectraOptions, Short), 0)
                    spectrum &= crawconv.ToHex(a_Spec.Range, 0)
                    spectrum &= crawconv.ToHex(a_Spec.DistanceZero, 0)
                    spectrum &= crawconv.ToHex(a_Spec.DistanceMax, 0)
                    spectrum &= crawconv.ToHex(a_Spec.NoOfPoints, 0)
                    spectrum &= crawconv.ToHex(a_Spec.SizeOfSpectrum, 0)
                    tempNbr = Integer.Parse(a_Spec.NoOfPoints.ToString)
                    ' Each point takes the data elements 2 times ptrData and the next one, so
                    ' NoOfPoints 3 reads elements 0 to 5.
                    For ptrData = 0 To tempNbr - 1
                        spectrum &= crawconv.ToHex(a_Spec.EmptySpectrumData(2 * ptrData))
                        spectrum &= crawconv.ToHex(a_Spec.EmptySpectrumData((2 * ptrData) + 1))
                    Next
                End If
                FunctionArguments(ES_STRING).Value = spectrum

            End If
            ' Service data writes only the amplitude, peak, overfill, plausibility and correction
            ' values from the file, then marks arguments 139 and 140 read-only.
            If cbServiceData.Checked Then

                FunctionArguments(25).IntValue = CType(a_Cfg.MiniPeakRequired, Integer)
                FunctionArguments(23).IntValue = CType(a_Cfg.MiniAmplitudeRequired, Integer)
                FunctionArguments(24).IntValue = CType(a_Cfg.MaxiAmplitudeRequired, Integer)
                FunctionArguments(39).DoubleValue = CType(a_Cfg.OverfillDetectionThreshold, Double)
                FunctionArguments(40).DoubleValue = CType(a_Cfg.MiniPlausibleWindow, Double)
                FunctionArguments(37).DoubleValue = CType(a_Cfg.CorrectionOffset, Double)
                FunctionArguments(38).DoubleValue = CType(a_Cfg.CorrectionFactor, Double)

                '----------------------------------------------------------------------------
                ' When class transmitts data into FA tree items flags are uset to READ only mode
                ' This actually should be done in CClasses, however that scopes all classes that are not CFUncLocalMethod
                ' If that part will be implemented then this line can be removed
                FunctionArguments(ACTUAL_ACCESS_LEVEL).TreeItemFlags = FunctionArguments(ACTUAL_ACCESS_LEVEL).TreeItemFlags _
                                                                       Or TTreeItemFlags.ReadOnly

                FunctionArguments(140).TreeItemFlags = FunctionArguments(140).TreeItemFlags _
                                                        Or TTreeItemFlags.ReadOnly
                '----------------------------------------------------------------------------


            End If


            ' Calibration data marks arguments 139, 140 and 142 to 144 read-only and imports only
            ' the peak lost and overfill alarms, indices 20 and 22.
            If cbCalibData.Checked Then


                '----------------------------------------------------------------------------
                ' When class transmitts data into FA tree items flags are uset to READ only mode
                ' This actually should be done in CClasses, however that scopes all classes that are not CFUncLocalMethod
                ' If that part will be implemented then this line can be removed
                FunctionArguments(142).TreeItemFlags = FunctionArguments(142).TreeItemFlags _
                                                       Or TTreeItemFlags.ReadOnly

                FunctionArguments(144).TreeItemFlags = FunctionArguments(144).TreeItemFlags _
                                                       Or TTreeItemFlags.ReadOnly
                FunctionArguments(143).TreeItemFlags = FunctionArguments(143).TreeItemFlags _
                                                       Or TTreeItemFlags.ReadOnly
                FunctionArguments(ACTUAL_ACCESS_LEVEL).TreeItemFlags = FunctionArguments(ACTUAL_ACCESS_LEVEL).TreeItemFlags _
                                                                      Or TTreeItemFlags.ReadOnly
                FunctionArguments(140).TreeItemFlags = FunctionArguments(140).TreeItemFlags _
                                                       Or TTreeItemFlags.ReadOnly
                '----------------------------------------------------------------------------

                FunctionArguments(20).IntValue = CInt(a_Cfg.PeakLostAlarm)
                FunctionArguments(22).IntValue = CInt(a_Cfg.OverfillAlarm)

            End If

            'filling up a temporar values
            FunctionArguments(PREVIOUS_LENGTH_UNIT_CODE).IntValue = FunctionArguments(5).IntValue
            ' The previous unit codes are set from indices 5 and 6 after all groups are written,
            ' so they match whatever units those indices now hold, imported or not.
            FunctionArguments(PREVIOUS_CONVERSION_UNIT_CODE).IntValue = FunctionArguments(6).IntValue

            ' Firmware versions and serial number from the file header are written on every
            ' successful pass, independent of the checked groups.
            FunctionArguments(FIRMWARE_VERSION).Value = a_DevId.FirmwareVersionConverter
            FunctionArguments(FIRMWARE_VERSION + 1).Value = a_DevId.FirmwareVersionSensor
            FunctionArguments(FIRMWARE_VERSION + 2).Value = a_DevId.FirmwareVersionHMI
            FunctionArguments(FIRMWARE_VERSION + 3).Value = a_DevId.ConvertSerNum

        Catch ex As Exception
            ' Any exception ends the import with False; arguments written before it keep their new
            ' values.
            Return False
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Collects the arguments that CUnitConversion.DoUnitConversion works on after an import: index
    ''' 148, the current length unit at index 5, then 149 to 158 when configuration was imported, or
    ''' only 149 when just service or calibration data were.
    ''' </summary>
    Private Sub UpdateUnitDependentValues()
        Dim actValue() As IFunctionArgument

        If cbConfigData.Checked Then

            ReDim actValue(11)
            actValue(0) = FunctionArguments(UNIT_DEPENDENT_CONSTANTS)
            actValue(1) = FunctionArguments(5)
            actValue(2) = FunctionArguments(149)
            actValue(3) = FunctionArguments(150)
            actValue(4) = FunctionArguments(151)
            actValue(5) = FunctionArguments(152)
            actValue(6) = FunctionArguments(153)
            actValue(7) = FunctionArguments(154)
            actValue(8) = FunctionArguments(155)
            actValue(9) = FunctionArguments(156)
            actValue(10) = FunctionArguments(157)
            actValue(11) = FunctionArguments(158)

        ElseIf cbServiceData.Checked Or cbCalibData.Checked Then

            ReDim actValue(2)
            actValue(0) = FunctionArguments(UNIT_DEPENDENT_CONSTANTS)
            actValue(1) = FunctionArguments(5)
            actValue(2) = FunctionArguments(149)    'could be forced here to 0, so that only offset is recalculated, though it will break with old recording
            ' Writes the file's length unit into argument 149 itself, so the conversion treats the
            ' unit the imported values were recorded in as the previous unit.
            actValue(2).IntValue = CInt(m_Configuration.LengthUnit)    ' moves original length unit to previos
        End If


        If Not IsNothing(actValue) Then
            JALDETO.Conversion.CUnitConversion.DoUnitConversion(actValue, Me.AppEnvironment)
        End If
    End Sub

#Region "Eventhandlers"
#Region "CKRohneGUIMethod"
#Region "Eventhandlers"

    ''' <summary>
    ''' Handles every progress-bar button: Cancel and Back change state at once, any other button
    ''' runs the work of the step being left, which may override a_NewState and Me.State to stay or
    ''' jump; exceptions are swallowed, leaving m_ActualState and the GUI unchanged.
    ''' </summary>
    Protected Overloads Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, _
                                                   ByVal a_NewState As Integer)

        Try
            Dim TreatChange As String = CType(Sender.Tag, String)

            If TreatChange = "Cancel" Then
                ' A running spectrum upload is stopped before returning to Step0 so that
                ' JobFinished does not later move the wizard on its own.
                If HBT_1.IsInProgress Then
                    HBT_1.TerminateJob()
                End If
                m_ActualState = eState.Step0
                UpdateGUI()
                Exit Sub
            End If

            If TreatChange = "Back" Then
                m_ActualState = CType(a_NewState, eState)
                UpdateGUI()
                Exit Sub
            End If

            Select Case m_ActualState
                Case eState.Step0
                    ' Each pass out of Step0 clears the selections, comments and uploaded
                    ' spectrum, so nothing from an earlier run reaches this export or import.
                    cbSelectAll.Checked = False
                    cbConfigData.Checked = False
                    cbConversionData.Checked = False
                    cbEmptySpectrum.Checked = False
                    cbServiceData.Checked = False
                    cbCalibData.Checked = False

                    txtFileComment.Text = ""
                    txtCommentBlock.Text = ""
                    m_EmptySpectrumHex = ""

                    If TreatChange = "Next" Then

                        If (Me.AppEnvironment.PrivateDialogEnabled = True) Then
                            m_FileName = CType(SelectFileName(), String)
                            If m_FileName = "" Then
                                a_NewState = 0
                                Me.State = a_NewState
                            Else
                                If rbActionImport.Checked Then

                                    txtDeviceDescr.Text = ""
                                    ' The device description is cleared before loading so a failed
                                    ' load does not leave the previous text; on failure the wizard
                                    ' stays in Step0.
                                    If UploadDataFromFile(m_FileName) = False Then
                                        Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_FileIsCorrupted"), _
                                                                      Me.Translator.GetEntry("ExpImp_Header"), _
                                                                      MessageBoxButtons.OK, _
                                                                      MessageBoxIcon.Error, _
                                                                      MessageBoxDefaultButton.Button1)
                                        a_NewState = 0
                                        Me.State = a_NewState
                                    End If
                                Else
                                    ' With the spectrum option the buttons are disabled and the
                                    ' upload starts; the wizard shows Step1 while it runs and
                                    ' JobFinished later picks Step2 or Step0.
                                    If cbxExportES.Checked Then
                                        CJaldetoProgressBar1.BackButtonEnabled = False
                                        CJaldetoProgressBar1.NextButtonEnabled = False
                                        HBT_1.Init(FunctionArguments, AppEnvironment, BLOCK_TRANSFER_OFFSET)
                                        HBT_1.ReadPort128(PORT_128_129_OFFSET, 0, 0, m_TelDataLen)
                                    Else
                                        ' Without the spectrum option export skips Step1 and goes
                                        ' straight to Step2.
                                        a_NewState = 2
                                        Me.State = a_NewState
                                    End If
                                End If
                            End If
                        Else
                            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_PrivateDialogDisabled"), _
                                                      Me.Translator.GetEntry("ExpImp_Header"), _
                                                      MessageBoxButtons.OK, _
                                                      MessageBoxIcon.Information, _
                                                      MessageBoxDefaultButton.Button1)
                            a_NewState = 0
                            Me.State = a_NewState
                        End If




                    End If
                Case eState.Step1
                    If rbActionImport.Checked Then
                        ' Import cannot leave Step1 until at least one group is checked; otherwise
                        ' a warning is shown and the state is forced back to 1.
                        If (Not cbConfigData.Checked) And _
                            (Not cbConversionData.Checked) And _
                            (Not cbEmptySpectrum.Checked) And _
                            (Not cbServiceData.Checked) And _
                            (Not cbCalibData.Checked) Then
                            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_PleaseSelectData"), _
                                                           Me.Translator.GetEntry("ExpImp_Header"), _
                                                           MessageBoxButtons.OK, _
                                                           MessageBoxIcon.Warning, _
                                                           MessageBoxDefaultButton.Button1)
                            a_NewState = 1
                            Me.State = a_NewState

                        End If
                    End If
                ' Finishing Step2 runs the export or import; after a successful import the
                ' unit-dependent values are converted before the update event so listeners see
                ' converted data.
                Case eState.Step2       'export or import
                    If rbActionExport.Checked Then
                        If Not DoExport(m_FileName) Then
                            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_ExportError"), _
                                                        Me.Translator.GetEntry("ExpImp_Header"), _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxDefaultButton.Button1)
                        End If
                    Else
                        If Not DoImport(m_Configuration, m_Conversion, m_EmptySpectrum, m_HeaderDeviceID) Then
                            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_ImportError"), _
                                            Me.Translator.GetEntry("ExpImp_Header"), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error, _
                                            MessageBoxDefaultButton.Button1)
                        Else

                            UpdateUnitDependentValues()

                            Me.RaiseUpdateDataEvent()

                        End If
                    End If

            End Select

            ' The step becomes whatever a_NewState holds after the overrides above, then the
            ' matching panel is drawn.
            m_ActualState = CType(a_NewState, eState)

            UpdateGUI()

        Catch ex As Exception

        End Try


    End Sub

    Private Sub cbSelectAll_CheckedChanged(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) _
                             Handles cbSelectAll.CheckedChanged
        ' The spectrum, service and calibration data follow Select all only while they are
        ' enabled, so Select all never selects a spectrum the file lacks, nor data above the
        ' password level.
        With cbSelectAll
            cbConfigData.Checked = .Checked
            cbConversionData.Checked = .Checked
            If cbEmptySpectrum.Enabled Then
                cbEmptySpectrum.Checked = .Checked
            End If
            If cbServiceData.Enabled Then
                cbServiceData.Checked = .Checked
            End If
            If cbCalibData.Enabled Then
                cbCalibData.Checked = .Checked
            End If
        End With
    End Sub

    ''' <summary>
    ''' Checks configuration and conversion data, and sets each optional box to its enabled state,
    ''' so disabled groups are also unchecked.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles Button1.Click
        cbConfigData.Checked = True
        cbConversionData.Checked = True
        cbEmptySpectrum.Checked = cbEmptySpectrum.Enabled
        cbServiceData.Checked = cbServiceData.Enabled
        cbCalibData.Checked = cbCalibData.Enabled

    End Sub

    ''' <summary>
    ''' Acts only once exactly six characters are typed; one fixed code grants service access,
    ''' another grants service and master access, and any other six characters show an error and
    ''' leave the text.
    ''' </summary>
    Private Sub txtEnterPassword_TextChanged(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                            Handles txtEnterPassword.TextChanged


        If txtEnterPassword.Text.Length = 6 Then
            If txtEnterPassword.Text = "121314" Then
                m_ServicePasswordEntered = True
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_PasswordAccepted"), _
                                                         Me.Translator.GetEntry("ExpImp_Header"), _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxIcon.Information, _
                                                         MessageBoxDefaultButton.Button1)
                ' Clearing the box fires this handler again with length 0, which is ignored;
                ' UpdateGUI then enables the unlocked boxes and hides the password box.
                txtEnterPassword.Text = ""
                UpdateGUI()
            ElseIf txtEnterPassword.Text = "434241" Then
                m_ServicePasswordEntered = True
                m_MasterPasswordEntered = True
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_PasswordAccepted"), _
                                                         Me.Translator.GetEntry("ExpImp_Header"), _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxIcon.Information, _
                                                         MessageBoxDefaultButton.Button1)
                txtEnterPassword.Text = ""
                UpdateGUI()
            Else
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("ExpImp_PasswordIncorrect"), _
                                                         Me.Translator.GetEntry("ExpImp_Header"), _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxIcon.Error, _
                                                         MessageBoxDefaultButton.Button1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two radio buttons switch together, so this one handler is enough to show or hide the
    ''' spectrum option in Step0.
    ''' </summary>
    Private Sub rbActionImport_CheckedChanged(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) _
                            Handles rbActionImport.CheckedChanged
        UpdateGUI()
    End Sub

#End Region
#End Region
#Region "Eventhandlers"

#Region "CJaldetoAuxGUIMethod"
    Private Sub DataFromExternalControlUpdated() Handles MyBase.UpdateDataFromExternalControlFinished
    End Sub


    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        '' this handler is activated after the main tab-enable item was activated. 
        ''The assignment of the data to the external control item is finished.
        UpdateGUI()
    End Sub
#End Region
#Region "ICommunication"
    ''' <summary>
    ''' Re-enables the form after an asynchronous communication error.
    ''' </summary>
    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Me.Enabled = True
    End Sub
#End Region

#Region "HBT_1"
    ''' <summary>
    ''' Ends the spectrum upload: it falls back to Step0 with no spectrum unless the transfer
    ''' succeeded and GetES reports the data correct or not present, in which case the extracted
    ''' string is kept and the wizard moves to Step2 for export; a failed transfer also aborts all
    ''' pending asynchronous communication.
    ''' </summary>
    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished

        Dim Header As String = Translator.GetEntry("ExpImp_Header")
        Dim ErrMessage As String = Translator.GetEntry("msg_ES_UploadFailed")
        HBT_1.Visible = False
        m_ActualState = eState.Step0
        State = 0
        m_EmptySpectrumHex = ""

        Dim strES As String
        Dim EmptySpc As CHartBlockTransfer.T_EmptySpectrum

        Select Case a_Reason
            Case CHartBlockTransfer.eJobFinishedReason.Success
                strES = HBT_1.ExtractedData
                Select Case HBT_1.GetES(EmptySpc, strES)
                    ' A spectrum that does not exist still counts as success, so the export
                    ' continues with the extracted string; any other GetES result leaves the
                    ' wizard in Step0 without a message.
                    Case CHartBlockTransfer.eESDataTest.ES_Correct, CHartBlockTransfer.eESDataTest.ES_NotExist
                        m_EmptySpectrumHex = strES
                        m_ActualState = eState.Step2
                        Me.State = 2
                End Select
            Case Else

                Me.AppEnvironment.Communication.abortAllAsync()

        End Select

        UpdateGUI()
    End Sub
#End Region


#End Region
#End Region


End Class
