Imports System.Globalization
Imports System.Linq

''' <summary>The display panels of the DTM's menu, online with the simulated transmitter and offline.</summary>
Public Class DisplayPanelTests

    <Fact>
    Public Sub DiagnosticValuesAfterConnectShowWhatTheDeviceAnsweredRoundedAsTheCodeSays()
        ' The session starts with False, as in the offline test. The panel is opened before
        ' Connect, so only the update press below should ask the device for values.
        Using s As New DtmSession(False)
            Dim panel As CDiagnostic = CType(s.Open("Diagnostic values"), CDiagnostic)
            s.Connect()
            ' The handler is attached after Connect, so answers read while connecting are not
            ' collected and the count below sees only what the update press asks for.
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)

            panel.btnUpdate.PerformClick()
            ' Waits for ten distinct items, not ten answers: the dictionary is keyed by item, so
            ' an item answered twice still counts once.
            s.WaitUntil(Function() answered.Count = 10)

            ' Operating hours are compared with the simulator's value as it stands, with no
            ' rounding.
            Assert.Equal(s.DeviceValue("Var.OperatingHours"), Shown(panel, 0))
            ' Temperature is rounded to one decimal. For example, an answer of 21.47 gives 21.5,
            ' the same text the offline test expects from its stored value.
            Assert.Equal(Rounded(answered("Var.Temperature"), 1), Shown(panel, 1))
            Assert.Equal(Rounded(answered("Var.Level"), 3), Shown(panel, 2))
            ' SNR is parsed with the invariant culture and written back through CStr, so a text
            ' such as "12.0" is expected as "12".
            Assert.Equal(CStr(Number(answered("Var.SNR"))), Shown(panel, 3))
            Assert.Equal(Rounded(answered("Cmd2.LoopCurrent"), 3), Shown(panel, 5))
            ' Reflection is taken from the simulator directly, not from the collected answers, and
            ' is rounded to two decimals.
            Assert.Equal(Rounded(s.DeviceValue("Var.Reflection"), 2), Shown(panel, 8))
        End Using
    End Sub

    <Fact>
    Public Sub DielectricSettingsShowTheDevicesValueAndClassText()
        Using s As New DtmSession()
            ' The permittivity is written before the panel opens. The device's class item below is
            ' then expected to follow from it.
            Write(s, "Var.EpsilonR", "2.5")
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)
            Dim panel As CDielectric = CType(s.Open("Dielectric settings"), CDielectric)

            panel.btnUpdate.PerformClick()
            s.WaitUntil(Function() answered.Count = 4)

            ' The permittivity row shows the device's text unchanged.
            Assert.Equal(s.DeviceValue("Var.EpsilonR"), Shown(panel, 1))
            ' DielectricClassTable: class 1 is "1.9 - 4".
            Assert.Equal("1", s.DeviceValue("Var.DielectricClass"))
            Assert.Equal("1.9 - 4", DtmSession.Row(panel, 3).ValueAsText)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorHistoryShowsTheCountersAndTheTimeOfThoseAboveZero()
        Using s As New DtmSession()
            ' An echo below the minimum amplitude is lost: the device counts "no signal" and "no measurement".
            Write(s, "Var.MinAmplitude", "40000")
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)
            Dim panel As CErrorHistory = CType(s.Open("Error history"), CErrorHistory)

            panel.btnUpdate.PerformClick()
            ' Thirty-one distinct items must be answered before the rows are read.
            s.WaitUntil(Function() answered.Count = 31)

            Assert.Equal("0", Shown(panel, 0))
            ' Counter 0 is zero, so its time row stays hidden.
            Assert.False(DtmSession.Row(panel, 1).Visible)
            Assert.Equal(s.DeviceValue("Var.NoSignalCount"), Shown(panel, 2))
            ' Fixing the count at one makes the next row the time row that must become visible.
            Assert.Equal("1", Shown(panel, 2))
            Assert.True(DtmSession.Row(panel, 3).Visible)
            Assert.Equal(DtmSession.Row(panel, 2).Top + 2, DtmSession.Row(panel, 3).Top)
            ' The no-signal time is the simulator's value read as a whole number, so the expected
            ' text is built from it and not fixed.
            Dim t As Integer = CInt(s.DeviceValue("Var.NoSignalTime"))
            Assert.Equal(String.Format("{0}D  {1}H  {2}'  {3}'' ", t \ 86400, t Mod 86400 \ 3600, t Mod 3600 \ 60, t Mod 60), Shown(panel, 3))
        End Using
    End Sub

    <Fact>
    Public Sub ThresholdsShowTheDevicesThresholds()
        Using s As New DtmSession()
            Write(s, "Var.MinAmplitude", "300")
            Write(s, "Var.OverfillThreshold", "0.8")
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)
            Dim panel As CThresholds = CType(s.Open("Thresholds"), CThresholds)
            ' Online, the thresholds panel is visible; the offline test expects it hidden.
            Assert.True(panel.Visible)

            panel.btnUpdate.PerformClick()
            s.WaitUntil(Function() answered.Count = 4)

            Assert.Equal(s.DeviceValue("Var.MinAmplitude"), Shown(panel, 0))
            Assert.Equal(s.DeviceValue("Var.MinPeak"), Shown(panel, 2))
            ' The overfill threshold shows the written text as it is. The minimum peak row is
            ' compared with whatever the device derived.
            Assert.Equal("0.8", Shown(panel, 3))
        End Using
    End Sub

    <Fact>
    Public Sub DeviceStatusHandsTheStatusReadOnOpeningAndOnItsButtonToTheStore()
        ' Column 0 is the store name and column 1 the device item it is read from. Rows 0 to 5 are
        ' walked by index below.
        Dim status As String(,) = {{"Hardware status", "Var.StatusHardware"}, {"Voltage status", "Var.StatusVoltage"},
            {"Peak error status", "Var.StatusPeakError"}, {"Measurement status", "Var.StatusMeasurement"},
            {"Warning status", "Var.StatusWarning"}, {"Info status", "Var.StatusInfo"}}
        Using s As New DtmSession()
            Write(s, "Var.MinAmplitude", "40000")
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)
            Dim panel As CUpdateStatus = CType(s.Open("Device status"), CUpdateStatus)
            ' No button is pressed here: the six statuses must arrive just from opening the panel.
            s.WaitUntil(Function() answered.Count = 6)
            For i As Integer = 0 To 5
                Assert.Equal(s.DeviceValue(status(i, 1)), s.Stored(status(i, 0)))
            Next
            ' With a minimum amplitude of 40000 the echo is lost, so the peak error status is 1.
            Assert.Equal("1", s.Stored("Peak error status"))

            Write(s, "Var.MinAmplitude", "200")
            ' Clearing the answers makes the next count of six come from the button press only.
            answered.Clear()
            panel.btnUpdate.PerformClick()
            s.WaitUntil(Function() answered.Count = 6)
            For i As Integer = 0 To 5
                Assert.Equal(s.DeviceValue(status(i, 1)), s.Stored(status(i, 0)))
            Next
            ' With the amplitude at 200 the echo is found again and the stored peak error status
            ' drops back to 0.
            Assert.Equal("0", s.Stored("Peak error status"))
        End Using
    End Sub

    <Fact>
    Public Sub ParameterPictureShowsTheImageNamedByItsArgument()
        Using s As New DtmSession()
            Dim panel As CShowPrmBitMap = CType(s.Open("Antenna picture"), CShowPrmBitMap)

            Assert.True(panel.Visible)
            ' The image is identified only by its size, compared with the same file loaded from
            ' the installation's private images.
            Assert.Equal(PictureSize(s, "Antenna.bmp"), panel.PictureBox1.Image.Size)
        End Using
    End Sub

    <Fact>
    Public Sub PictureWithTextShowsTheImageAndTheText()
        Using s As New DtmSession()
            Dim panel As CShowPrmBitMapAndText = CType(s.Open("Measuring principle"), CShowPrmBitMapAndText)

            Assert.True(panel.PictureBox1.Visible)
            Assert.Equal(PictureSize(s, "MeasuringPrinciple.bmp"), panel.PictureBox1.Image.Size)
            ' The label text is the description's second argument of this function.
            Assert.Equal(s.Frame.Dtm.GetFunction("Measuring principle").Arguments(1).Value, panel.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SetupSummaryListsTheRowsTheSetupLeftInTheStore()
        Using s As New DtmSession()
            ' Entries are separated by ";" and each is name:value:unit. The trailing ";" leaves an
            ' empty entry that must not become a row.
            s.Frame.Dtm.Store("InstallationSetupSummary").Value = "Tank height:12.5:m;Output function:Level:;"
            Dim panel As CSummaryInfo = CType(s.Open("Installation setup summary"), CSummaryInfo)

            Assert.Equal("  Installation Setup Summary", panel.lblHeader.Text)
            Assert.Equal({"No.", "Parameter", "Value", "Unit"}, panel.ctlSetupInfo.ListView1.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text))
            ' Each row joins number, name, value and unit with single spaces, so an empty unit
            ' leaves a trailing space.
            Assert.Equal({"1 Tank height 12.5 m", "2 Output function Level "}, Listed(panel))
        End Using
    End Sub

    <Fact>
    Public Sub InternalSelfTestRunsTheDevicesTestToItsEndAndShowsTheResult()
        Using s As New DtmSession()
            Dim answered As Dictionary(Of String, String) = DeviceAnswers(s)
            Dim panel As CInternalTest = CType(s.Open("Internal self-test"), CInternalTest)

            panel.btnStartTest.PerformClick()
            ' While the test runs, closing is refused and the in-progress message is shown.
            Assert.False(s.Frame.GuiControl.CloseFunction())
            Assert.Equal({"The method is in progress. Please finish or cancel it first."}, s.Messages)
            ' Both conditions are needed: the result is read before the progress bar is hidden.
            s.WaitUntil(Function() answered.ContainsKey("Var.SelfTestResult") AndAlso Not panel.ProgBar.Visible)

            ' The progress bar ends at 16, its last step.
            Assert.Equal(16.0, panel.ProgBar.Value)
            Dim result As Integer = CInt(s.DeviceValue("Var.SelfTestResult"))
            ' Bit value 2 is the ROM flag and 4 the RAM flag. A result of 6 checks both boxes; a
            ' result of 2 checks only ROM.
            Assert.Equal((result And 2) <> 0, panel.cbxRomErr.Checked)
            Assert.Equal((result And 4) <> 0, panel.cbxRamErr.Checked)
            Assert.True(panel.Enabled)
            Assert.True(s.Frame.GuiControl.CloseFunction())
        End Using
    End Sub

    <Fact>
    Public Sub OfflineThePanelsShowTheStoreAndAskNothing()
        Using s As New DtmSession(False)
            ' Offline, the panel takes this stored text and rounds it to one decimal, 21.47 to
            ' 21.5.
            s.Frame.Dtm.Store("Electronics temperature").Value = "21.47"
            Dim diagnostic As CDiagnostic = CType(s.Open("Diagnostic values"), CDiagnostic)
            diagnostic.btnUpdate.PerformClick()
            Assert.Equal("21.5", Shown(diagnostic, 1))

            Dim dielectric As CDielectric = CType(s.Open("Dielectric settings"), CDielectric)
            dielectric.btnUpdate.PerformClick()
            ' No permittivity is written in this session, so the class text comes from the store's
            ' own class.
            Assert.Equal("4 - 10", DtmSession.Row(dielectric, 3).ValueAsText)

            Dim history As CErrorHistory = CType(s.Open("Error history"), CErrorHistory)
            history.btnUpdate.PerformClick()
            Assert.Equal("0", Shown(history, 2))

            Assert.False(s.Open("Thresholds").ExternControl.Visible)

            CType(s.Open("Device status"), CUpdateStatus).btnUpdate.PerformClick()
            ' The offline status update leaves the store at 0 and shows no message.
            Assert.Equal("0", s.Stored("Peak error status"))
            Assert.Empty(s.Messages)

            Dim test As CInternalTest = CType(s.Open("Internal self-test"), CInternalTest)
            test.btnStartTest.PerformClick()
            ' Offline, the self-test is refused with one message, the progress bar never shows,
            ' and closing stays allowed.
            Assert.Equal({"The device is not connected."}, s.Messages)
            Assert.False(test.ProgBar.Visible)
            Assert.True(s.Frame.GuiControl.CloseFunction())
        End Using
    End Sub

    <Fact>
    Public Sub SummaryListsOnlyEntriesOfNameValueAndUnitUnderTheHeaderItsArgumentNames()
        Using s As New DtmSession(False)
            ' Only three-part entries are listed. "Level at 4 mA:0:5:m" has four parts and "Unit
            ' only" has one, so both are dropped. "Error mode:High:" is kept with an empty unit.
            s.Frame.Dtm.Store("OutputSetupSummary").Value = "Error mode:High:;Level at 4 mA:0:5:m;Unit only;Level at 20 mA:9.5:m"
            Dim output As CSummaryInfo = CType(s.Open("Current output setup summary"), CSummaryInfo)
            Assert.Equal("  Output Setup Summary", output.lblHeader.Text)
            Assert.Equal({"1 Error mode High ", "2 Level at 20 mA 9.5 m"}, Listed(output))

            ' Nothing was stored for the installation summary here, yet the four columns are still
            ' built and the list stays empty.
            Dim empty As CSummaryInfo = CType(s.Open("Installation setup summary"), CSummaryInfo)
            Assert.Equal(4, empty.ctlSetupInfo.ListView1.Columns.Count)
            Assert.Empty(Listed(empty))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingPictureHidesThePictureOnly()
        Using s As New DtmSession(False)
            ' The panel functions are called directly with a file that does not exist, not through
            ' the menu.
            Dim picture As IExternGUIControl = Functions.CGUI.ShowPrmBitMap(Args("NoSuchPicture.bmp"), s.Frame.Dtm.Environment)
            Assert.False(picture.ExternControl.Visible)

            Dim withText As CShowPrmBitMapAndText = CType(Functions.CGUI.ShowPrmBitMapAndText(Args("NoSuchPicture.bmp", "Text"), s.Frame.Dtm.Environment), CShowPrmBitMapAndText)
            Assert.False(withText.PictureBox1.Visible)
            ' Only the picture is hidden; the panel itself and its text stay shown.
            Assert.True(withText.Visible)
            Assert.Equal("Text", withText.Label1.Text)
        End Using
    End Sub

    ''' <summary>The values the device answers from now on, by item, as the DTM's connection reports them.</summary>
    Private Shared Function DeviceAnswers(ByVal s As DtmSession) As Dictionary(Of String, String)
        ' The handler stays attached for the session's lifetime. A later answer for the same item
        ' overwrites the earlier one, so Count is the number of distinct items answered.
        Dim l_Values As New Dictionary(Of String, String)
        AddHandler s.Frame.Dtm.Environment.Communication.ReadAsyncEvent, Sub(e As IReadItemEventArgs) l_Values(e.Item) = e.Value
        Return l_Values
    End Function

    Private Shared Sub Write(ByVal s As DtmSession, ByVal a_Item As String, ByVal a_Value As String)
        ' The simulator must return exactly one zero byte, so a refused write fails the test at
        ' this point.
        Assert.Equal(New Byte() {0}, s.Device.Write({a_Item}, {a_Value}))
    End Sub

    Private Shared Function Number(ByVal a_Text As String) As Double
        ' The invariant culture makes "2.5" parse the same on any machine.
        Return Double.Parse(a_Text, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A device value rounded to whole decimals as the diagnostic panel does (halves to even).</summary>
    Private Shared Function Rounded(ByVal a_Text As String, ByVal a_Decimals As Integer) As String
        ' Scales by ten to the given decimals, rounds with Math.Round's default halves-to-even,
        ' then scales back. For example, "0.125" with 2 gives 12.5, which rounds to 12, giving
        ' 0.12. CStr then formats the result in the current culture and drops trailing zeros.
        Dim l_Scale As Double = 10 ^ a_Decimals
        Return CStr(Math.Round(Number(a_Text) * l_Scale) / l_Scale)
    End Function

    Private Shared Function Shown(ByVal a_Panel As IExternGUIControl, ByVal a_ArgIndex As Integer) As String
        ' The index is the function argument whose row is read, not a screen position.
        Return DtmSession.Row(a_Panel, a_ArgIndex).ValueAsText
    End Function

    Private Shared Function Listed(ByVal a_Summary As CSummaryInfo) As String()
        ' The number subitem comes first, so each string starts with the row number.
        Return a_Summary.ctlSetupInfo.ListView1.Items.Cast(Of ListViewItem)().Select(
            Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray()
    End Function

    Private Shared Function PictureSize(ByVal s As DtmSession, ByVal a_File As String) As Size
        ' The bitmap is disposed as soon as its size has been read.
        Using l_Picture As New Bitmap(IO.Path.Combine(s.Frame.Dtm.InstallationPath, "Resources", "PrivateImages", a_File))
            Return l_Picture.Size
        End Using
    End Function

End Class
