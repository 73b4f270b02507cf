Imports System.IO
Imports System.Linq

''' <summary>
''' The functions that move data blocks with the device (HART block transfer) and files: error records,
''' empty spectrum upload and download, configuration export and import; online with the simulated transmitter.
''' </summary>
Public Class BlockJobsTests

    <Fact>
    Public Sub ErrorRecordsListTheDeviceLogAndClearItWithServiceAccess()
        Using s As New DtmSession()
            LogIn(s, 2, "222222")
            Dim records As CErrorRecords = CType(s.Open("Error records"), CErrorRecords)

            records.btnUpdate.PerformClick()
            s.WaitUntil(Function() records.FG.Visible)
            Assert.Equal({"1", "Sensor", "Ready", "On"}, Enumerable.Range(0, 4).Select(Function(c) CStr(records.FG.Rows(1)(c))))
            Assert.EndsWith(" °C", CStr(records.FG.Rows(1)(6)))
            Assert.StartsWith("1000", s.Stored("Error log data"))
            ' The log read under a culture with other date separators opens again with its rows.
            Assert.True(s.Frame.GuiControl.CloseFunction())
            s.Frame.Dtm.Store("Error log time").Value = s.Stored("Error log time").Replace("/", ".")
            records = CType(s.Open("Error records"), CErrorRecords)
            Assert.Equal("Sensor", CStr(records.FG.Rows(1)(1)))

            s.Answers.Enqueue(DialogResult.Yes)                            ' the DTM asks before the device is reset
            records.btnClearErrors.PerformClick()
            s.WaitUntil(Function() s.Messages.Contains(records.Translator.GetEntry("msg_ErrorDeletingSuccess")))
            records.btnUpdate.PerformClick()
            s.WaitUntil(Function() s.Messages.Contains(records.Translator.GetEntry("msg_NoErrorRecords")))
        End Using
    End Sub

    <Fact>
    Public Sub EmptySpectrumUploadedIsShownNextTimeAndDownloadsToTheDevice()
        Using s As New DtmSession()
            Dim es As CUpDownEmptySpectrum = CType(s.Open("Empty spectrum upload and download"), CUpDownEmptySpectrum)
            Assert.False(es.btnDownload.Enabled)
            s.Answers.Enqueue(DialogResult.Yes)
            es.btnUpload.PerformClick()
            s.WaitUntil(Function() s.Stored("Empty spectrum data") <> "")
            Dim uploaded As String = s.Stored("Empty spectrum data")
            Assert.Equal("1804", uploaded.Substring(0, 4))                ' 24 header bytes and 512 points of 2 bytes
            Assert.Equal(1048, uploaded.Length \ 2)

            es = CType(s.Open("Empty spectrum upload and download"), CUpDownEmptySpectrum)
            Assert.True(es.ctlSpectrumDisplay.Visible)
            Assert.True(es.btnDownload.Enabled)

            ' The DTM keeps a spectrum other than the device's; Download makes it the device's.
            Dim kept As String = uploaded.Substring(0, 48) & "3412" & uploaded.Substring(52)
            s.Frame.Dtm.Store("Empty spectrum data").Value = kept
            s.Device.Write({"Var.ESEnable"}, {"0"})                       ' the store command after Download sets it again
            es = CType(s.Open("Empty spectrum upload and download"), CUpDownEmptySpectrum)
            s.Answers.Enqueue(DialogResult.Yes)
            es.btnDownload.PerformClick()
            s.WaitUntil(Function() s.Messages.Contains(es.Translator.GetEntry("msg_ES_Downloaded")))
            s.WaitUntil(Function() s.DeviceValue("Var.ESEnable") = "1")

            s.Answers.Enqueue(DialogResult.Yes)
            es.btnUpload.PerformClick()
            s.WaitUntil(Function() s.Messages.Where(Function(m) m = es.Translator.GetEntry("msg_ES_Uploaded")).Count() = 2)
            Assert.Equal(kept, s.Stored("Empty spectrum data"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurationExportedWithTheEmptySpectrumImportsBackTheSameValues()
        Using folder As New TempFolder(), s As New DtmSession()
            Dim file As String = folder.File("tank.cfg")
            Dim es As CUpDownEmptySpectrum = CType(s.Open("Empty spectrum upload and download"), CUpDownEmptySpectrum)
            s.Answers.Enqueue(DialogResult.Yes)
            es.btnUpload.PerformClick()
            s.WaitUntil(Function() s.Stored("Empty spectrum data") <> "")
            Dim spectrum As String = s.Stored("Empty spectrum data")
            Dim values As Dictionary(Of String, String) = ConfigurationValues(s)
            Export(s, file, "round trip")
            Assert.Equal("RADAR  DATA 1.00round trip", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file), 0, 26))

            s.Frame.Dtm.Store("Tag").Value = "OTHER"
            s.Frame.Dtm.Store("Tank height").Value = "21.5"
            s.Frame.Dtm.Store("Length unit").Value = "49"
            s.Frame.Dtm.Store("L_1").Value = "7.5"
            s.Frame.Dtm.Store("Empty spectrum data").Value = ""
            Dim wizard As CExportImport_3 = StartImport(s, file)
            wizard.cbConfigData.Checked = True
            wizard.cbConversionData.Checked = True
            wizard.cbEmptySpectrum.Checked = True
            DtmSession.Button(wizard, "Next").PerformClick()
            Assert.Equal("round trip", wizard.txtFileComment.Text.Trim())
            DtmSession.Button(wizard, "Next").PerformClick()

            For Each l_Value In values
                Assert.True(SameValue(l_Value.Value, s.Stored(l_Value.Key)), l_Value.Key & ": " & l_Value.Value & " <> " & s.Stored(l_Value.Key))
            Next
            ' The spectrum read from the device on export; the file keeps no source and type (import gives 0 and 1).
            Assert.Equal(spectrum.Remove(4, 4), s.Stored("Empty spectrum data").Remove(4, 4))
        End Using
    End Sub

    <Fact>
    Public Sub AnExportThatCannotBeWrittenIsReported()
        Using folder As New TempFolder(), s As New DtmSession()
            Dim wizard As CExportImport_3 = CType(s.Open("Configuration export and import"), CExportImport_3)
            wizard.rbActionExport.Checked = True
            s.FileNames.Enqueue(folder.File("missing/tank.cfg"))
            DtmSession.Button(wizard, "Next").PerformClick()
            DtmSession.Button(wizard, "Next").PerformClick()
            Assert.Equal({wizard.Translator.GetEntry("ExpImp_ExportError")}, s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ClearingIsRefusedWithoutServiceAccess()
        Using s As New DtmSession()
            Dim records As CErrorRecords = CType(s.Open("Error records"), CErrorRecords)
            records.btnClearErrors.PerformClick()
            Assert.Equal({records.Translator.GetEntry("msg_EnterServicePassword")}, s.Messages)
            records.btnUpdate.PerformClick()
            s.WaitUntil(Function() records.FG.Visible)
            Assert.Equal("Ready", CStr(records.FG.Rows(1)(2)))

            ' Changing the password logs the device in as supervisor again, while the DTM keeps service access.
            LogIn(s, 2, "222222")
            Dim change As CPassWord = AccessTests.ChangePassword(s, "111111", "111111", "111111")
            s.WaitUntil(Function() s.Messages.Contains(change.Translator.GetEntry("msg_NewPasswordAccepted")))
            records = CType(s.Open("Error records"), CErrorRecords)
            s.Answers.Enqueue(DialogResult.Yes)
            records.btnClearErrors.PerformClick()
            Dim l_Refused As String = records.Translator.GetEntry("msg_ErrorDeletingFailed") & vbCrLf & "Response code - 16"
            s.WaitUntil(Function() s.Messages.Contains(l_Refused))
        End Using
    End Sub

    <Fact>
    Public Sub ImportLeavesOutThePartsNotSelected()
        Using folder As New TempFolder(), s As New DtmSession()
            Dim file As String = folder.File("tank.dat")
            Export(s, file, "")
            Dim level As String = s.Stored("L_1")
            s.Frame.Dtm.Store("Tank height").Value = "21.5"
            s.Frame.Dtm.Store("L_1").Value = "7.5"

            Dim wizard As CExportImport_3 = StartImport(s, file)
            Assert.True(wizard.cbEmptySpectrum.Visible AndAlso wizard.cbEmptySpectrum.Enabled)
            Assert.False(wizard.cbServiceData.Enabled OrElse wizard.cbCalibData.Enabled)
            Assert.True(wizard.txtEnterPassword.Visible)
            DtmSession.Button(wizard, "Next").PerformClick()
            Assert.Equal(wizard.Translator.GetEntry("ExpImp_PleaseSelectData"), s.Messages.Last())
            Assert.True(wizard.pnl_Step1.Visible)

            wizard.cbConfigData.Checked = True
            DtmSession.Button(wizard, "Next").PerformClick()
            DtmSession.Button(wizard, "Back").PerformClick()
            Assert.True(wizard.pnl_Step1.Visible)
            wizard.cbConfigData.Checked = False
            wizard.cbConversionData.Checked = True
            DtmSession.Button(wizard, "Next").PerformClick()
            DtmSession.Button(wizard, "Next").PerformClick()

            Assert.Equal(level, s.Stored("L_1"))
            Assert.Equal("21.5", s.Stored("Tank height"))
            Assert.Equal("", s.Stored("Empty spectrum data"))

            ' Select all on a file without a spectrum leaves the stored spectrum as it is.
            file = folder.File("plain.dat")
            Export(s, file, "", False)
            s.Frame.Dtm.Store("Empty spectrum data").Value = "0102"
            wizard = StartImport(s, file)
            Assert.False(wizard.cbEmptySpectrum.Enabled)
            wizard.cbSelectAll.Checked = True
            DtmSession.Button(wizard, "Next").PerformClick()
            DtmSession.Button(wizard, "Next").PerformClick()
            Assert.Equal("0102", s.Stored("Empty spectrum data"))
        End Using
    End Sub

    ''' <summary>
    ''' Logs in through the DTM's log-in function at a level, the password entered with the pad's keys
    ''' (1 to 4); the frame's user (user level 2, as --userlevel 2 gives it) is offered service and master.
    ''' </summary>
    Private Shared Sub LogIn(ByVal s As DtmSession, ByVal a_Level As Integer, ByVal a_Keys As String)
        s.Frame.Dtm.Environment.UserLevel = 2
        Dim login As CPassWord = CType(s.Open("Log in and log out"), CPassWord)
        login.ComboBox1.SelectedIndex = a_Level
        AccessTests.PadKeys(s, login, login.txtEnterPassword, a_Keys)
        s.WaitUntil(Function() s.Stored("Access level") = CStr(a_Level))
    End Sub

    ''' <summary>Exports through the export and import wizard, by default with the empty spectrum read from the device; the wizard ends at its first step.</summary>
    Private Shared Sub Export(ByVal s As DtmSession, ByVal a_File As String, ByVal a_Comment As String, Optional ByVal a_EmptySpectrum As Boolean = True)
        Dim wizard As CExportImport_3 = CType(s.Open("Configuration export and import"), CExportImport_3)
        wizard.rbActionExport.Checked = True
        wizard.cbxExportES.Checked = a_EmptySpectrum
        s.FileNames.Enqueue(a_File)
        DtmSession.Button(wizard, "Next").PerformClick()
        s.WaitUntil(Function() wizard.pnl_Step2.Visible)
        wizard.txtFileComment.Text = a_Comment
        DtmSession.Button(wizard, "Next").PerformClick()
        Assert.True(File.Exists(a_File))
        Assert.Equal(0, wizard.State)
    End Sub

    ''' <summary>Opens the export and import wizard on the file to import; it shows the parts to select.</summary>
    Private Shared Function StartImport(ByVal s As DtmSession, ByVal a_File As String) As CExportImport_3
        Dim wizard As CExportImport_3 = CType(s.Open("Configuration export and import"), CExportImport_3)
        s.FileNames.Enqueue(a_File)
        DtmSession.Button(wizard, "Next").PerformClick()
        Assert.True(wizard.pnl_Step1.Visible)
        Return wizard
    End Function

    ''' <summary>The store's values of the parameters the configuration and conversion parts of a file hold.</summary>
    Private Shared Function ConfigurationValues(ByVal s As DtmSession) As Dictionary(Of String, String)
        Dim l_Values As New Dictionary(Of String, String)
        Dim l_Arguments = s.Frame.Dtm.GetFunction("Configuration export and import").Arguments
        For i As Integer = 4 To 108
            If i <> 30 AndAlso i <> 31 Then l_Values(l_Arguments(i).Parameter) = s.Stored(l_Arguments(i).Parameter)
        Next
        Return l_Values
    End Function

    ''' <summary>The same text (the file pads it with spaces), or the same number as the file's Single holds it.</summary>
    Private Shared Function SameValue(ByVal a_Expected As String, ByVal a_Actual As String) As Boolean
        Dim l_Expected, l_Actual As Double
        If a_Expected = a_Actual.TrimEnd() Then Return True
        Return Double.TryParse(a_Expected, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, l_Expected) AndAlso
            Double.TryParse(a_Actual, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, l_Actual) AndAlso
            CSng(l_Expected) = CSng(l_Actual)
    End Function

End Class
