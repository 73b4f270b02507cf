''' <summary>
''' The setup wizards as the DTM opens them from its menu, online with the simulated transmitter:
''' each from its first page to its result, then the rules they rest on.
''' </summary>
Public Class SetupWizardTests

    ''' <summary>Clicks the wizard's navigation button tagged Back, Next or Cancel.</summary>
    Private Shared Sub Press(ByVal a_Wizard As IExternGUIControl, ByVal a_Tag As String)
        ' Checking Enabled first makes a refused step fail here, with the button's tag in the
        ' message, rather than letting a click on a disabled button pass silently.
        Assert.True(DtmSession.Button(a_Wizard, a_Tag).Enabled, a_Tag & " is disabled")
        DtmSession.Button(a_Wizard, a_Tag).PerformClick()
    End Sub

    ''' <summary>The wizard's parameter row of an argument that is shown now.</summary>
    Private Shared Function Row(ByVal a_Wizard As IExternGUIControl, ByVal a_Arg As Integer) As CParameter
        ' With True, rows of other pages that stay in the control tree but are hidden are skipped,
        ' so an argument index finds only the row on the current page.
        Return DtmSession.Row(a_Wizard, a_Arg, True)
    End Function

    ''' <summary>Selects the entry of a value in a combo row.</summary>
    Private Shared Sub Choose(ByVal a_Row As CParameter, ByVal a_Value As String)
        ' Each value-list entry comes back as a string array whose first element is the value, and
        ' the combo index of the matching entry is selected.
        Dim l_Values As ArrayList = CExtraction.ValueListToArray(a_Row.ValueList)
        For i As Integer = 0 To l_Values.Count - 1
            ' The loop does not stop at a match, so with duplicate values the last one is
            ' selected; with no match the selection stays as it was, and the assert below fails.
            If CType(l_Values(i), String())(0) = a_Value Then a_Row.ComboBox1.SelectedIndex = i
        Next
        ' This confirms that the selection reached the row's value, not just the combo.
        Assert.Equal(a_Value, a_Row.Value)
    End Sub

    ''' <summary>The results the complete setup shows for its four steps.</summary>
    Private Shared Function Results(ByVal a_Wizard As CCompleteSetup) As String()
        ' m_MethodInfo is private and is read by reflection; each element's public ExecutionResult
        ' field is turned into text, keeping the array's order.
        Dim l_Info As Array = CType(GetType(CCompleteSetup).GetField("m_MethodInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(a_Wizard), Array)
        Dim l_Results As New List(Of String)
        For Each l_Step As Object In l_Info
            l_Results.Add(l_Step.GetType().GetField("ExecutionResult").GetValue(l_Step).ToString())
        Next
        Return l_Results.ToArray()
    End Function

    ''' <summary>Through the installation setup with the tank height 12 and its other values as they are, answering its last step's question with a_Answer.</summary>
    Private Shared Sub InstallTankHeight12(ByVal s As DtmSession, ByVal w As IExternGUIControl, ByVal a_Answer As DialogResult)
        ' The first Next leaves the start page, the height is typed on the first value page, six
        ' more Nexts pass pages unchanged, and the last Next raises the question.
        Press(w, "Next")
        Row(w, 1).TextBox1.Text = "12"
        For i As Integer = 1 To 6
            Press(w, "Next")
        Next
        ' The answer is queued before the click because the question is shown during the click;
        ' Answer takes the head of the queue, or OK when it is empty.
        s.Answers.Enqueue(a_Answer)
        Press(w, "Next")
    End Sub

    <Fact>
    Public Sub InstallationSetupWritesItsSevenValuesToTheDevice()
        ' The default session is online, connected to the simulated transmitter.
        Using s As New DtmSession()
            Dim w As IExternGUIControl = s.Open("Installation setup")
            Press(w, "Next")
            Row(w, 1).TextBox1.Text = "12"
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Next")
            Choose(Row(w, 5), "1")
            Press(w, "Next")
            Row(w, 7).TextBox1.Text = "1"
            Row(w, 9).TextBox1.Text = "11"
            Press(w, "Next")
            Choose(Row(w, 11), "1")
            Press(w, "Next")
            Row(w, 13).TextBox1.Text = "tank7"
            Press(w, "Next")
            ' Yes answers the question of the last step, and the values are then written to the
            ' device.
            s.Answers.Enqueue(DialogResult.Yes)
            Press(w, "Next")

            ' The function's control is disabled while it writes, so it being enabled again means
            ' the write has ended.
            s.WaitUntil(Function() w.ExternControl.Enabled)
            ' tank7 was typed in lower case, but it comes back as TANK7 in the store, the summary
            ' and on the device.
            Assert.Equal("TANK7", s.Stored("Tag"))
            Assert.Contains("TANK7", s.Stored("InstallationSetupSummary"))
            ' Each value is read back from the transmitter itself, in the order the pages asked
            ' for them.
            Assert.Equal({"12", "2", "1", "1", "11", "1", "TANK7"},
                         {s.DeviceValue("Var.TankHeight"), s.DeviceValue("Var.OutputFunction"), s.DeviceValue("Var.OutputRange"),
                          s.DeviceValue("Var.Distance4mA"), s.DeviceValue("Var.Distance20mA"), s.DeviceValue("Var.ErrorMode"),
                          s.DeviceValue("Var.Tag")})
        End Using
    End Sub

    <Fact>
    Public Sub CurrentOutputSetupWritesTheFunctionItsRangePairAndModesToTheDevice()
        Using s As New DtmSession()
            Dim w As IExternGUIControl = s.Open("Current output setup")
            Assert.IsType(Of CMethodCurrentOutputSetup)(w)
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Next")
            ' Rows 13 and 15 hold the range pair, which is checked below as Var.Distance4mA and
            ' Var.Distance20mA.
            Row(w, 13).TextBox1.Text = "2"
            Row(w, 15).TextBox1.Text = "9"
            Press(w, "Next")
            Choose(Row(w, 5), "1")
            Press(w, "Next")
            Choose(Row(w, 7), "1")
            Press(w, "Next")
            s.Answers.Enqueue(DialogResult.Yes)
            Press(w, "Next")

            s.WaitUntil(Function() w.ExternControl.Enabled)
            ' Only the start of the summary text is checked.
            Assert.StartsWith("Output function:", s.Stored("OutputSetupSummary"))
            Assert.Equal({"2", "2", "9", "1", "1"},
                         {s.DeviceValue("Var.OutputFunction"), s.DeviceValue("Var.Distance4mA"), s.DeviceValue("Var.Distance20mA"),
                          s.DeviceValue("Var.OutputRange"), s.DeviceValue("Var.ErrorMode")})
        End Using
    End Sub

    <Fact>
    Public Sub EmptySpectrumSetupRecordsReadsDrawsAndStoresTheSpectrum()
        Using s As New DtmSession()
            ' The cast gives access to the wizard's own controls: the radio buttons, progress bar,
            ' busy control and spectrum display.
            Dim w As CMethodEmptySpectrumSetup_2 = CType(s.Open("Empty spectrum setup"), CMethodEmptySpectrumSetup_2)
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Next")
            ' With uploading chosen, the next step runs a transfer shown by the progress bar, and
            ' the test waits until the bar is hidden.
            w.rbWithUploading.Checked = True
            Press(w, "Next")
            s.WaitUntil(Function() Not w.UpDownLoadProgBar.Visible)
            Press(w, "Next")
            Choose(Row(w, 5), "1")
            Press(w, "Next")
            ' The wizard is disabled while it works, and row 7 only exists once the following page
            ' is built.
            s.WaitUntil(Function() w.Enabled AndAlso Row(w, 7) IsNot Nothing)
            ' Partly filled (2 on row 3) with recording mode 1 gives spectrum type 3, which
            ' matches the 2 + mode rule checked in the per-unit test.
            Assert.Equal("3", s.Stored("Spectrum type"))
            Press(w, "Next")
            s.WaitUntil(Function() Not w.HBT_1.Visible)
            Press(w, "Next")
            s.WaitUntil(Function() w.ctlSpectrumDisplay.Visible)
            Press(w, "Next")

            ' The last step has finished once the spectrum data is stored and Next is disabled.
            s.WaitUntil(Function() s.Stored("Empty spectrum data") <> "" AndAlso Not DtmSession.Button(w, "Next").Enabled)
            Assert.Equal("1", s.Stored("Empty spectrum"))
            Assert.NotEqual("", s.Stored("Last upload time"))
            Assert.Equal("3", s.DeviceValue("Var.SpectrumType"))
            ' An empty Messages list means no message or question appeared during the whole run.
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ConversionSetupComputesATanksTableExportsItAndStoresItOnFinish()
        ' Both resources are disposed in reverse order, so the session closes before the folder
        ' holding the exported file is deleted.
        Using folder As New TempFolder(), s As New DtmSession()
            Dim w As CMethodConversionSetup = CType(s.Open("Conversion setup"), CMethodConversionSetup)
            Press(w, "Next")
            Choose(Row(w, 4), "41")
            Press(w, "Next")
            w.TankShape.SelectedIndex = 7
            Press(w, "Next")
            Assert.True(w.fgTable.Visible AndAlso w.C1Chart1.Visible)
            ' Grid row 30 is the table's last row: level 5 and conversion 30000.
            Assert.Equal({5.0, 30000.0}, {CDbl(w.fgTable(30, 1)), CDbl(w.fgTable(30, 2))})

            ' The file name is queued before the click; the session's timer types it into the
            ' dialog and confirms it, and with an empty queue the dialog would be cancelled.
            s.FileNames.Enqueue(folder.File("table.csv"))
            w.Export.PerformClick()
            Dim lines() As String = IO.File.ReadAllLines(folder.File("table.csv"))
            Assert.Equal(31, lines.Length)
            Assert.Equal("Level;Conversion", lines(0))
            ' CStr formats the numbers the same way the export does under the current culture.
            Assert.Equal(CStr(5.0) & ";" & CStr(30000.0), lines(30))

            Press(w, "Next")
            ' The stored entries start at 0, so L_29 and V_29 hold grid row 30; 30 and 41 are the
            ' table size and the unit chosen on row 4.
            Assert.Equal({"30", "41", "5", "30000"}, {s.Stored("Table size"), s.Stored("Conversion unit"), s.Stored("L_29"), s.Stored("V_29")})
        End Using
    End Sub

    <Fact>
    Public Sub CurrentOutputCalibrationFixesTheCurrentAndWritesBothMeasuredCurrents()
        Using s As New DtmSession()
            Dim w As CMethodCurrentCalibration = CType(s.Open("Current output calibration"), CMethodCurrentCalibration)
            Press(w, "Next")
            ' After the first Next the device's loop current reads 4, and the entry box appears
            ' for the measured value.
            s.WaitUntil(Function() w.Enabled AndAlso w.TextBox1.Visible)
            Assert.Equal("4", s.DeviceValue("Cmd2.LoopCurrent"))
            w.TextBox1.Text = "4.02"
            Press(w, "Next")
            ' The box is reset to 20 for the second point, and the device's loop current moves to
            ' 20.
            s.WaitUntil(Function() w.Enabled AndAlso w.TextBox1.Text = "20")
            Assert.Equal("20", s.DeviceValue("Cmd2.LoopCurrent"))
            w.TextBox1.Text = "19.97"
            Press(w, "Next")

            s.WaitUntil(Function() w.Enabled AndAlso Not w.TextBox1.Visible)
            ' Each typed current, 4.02 and 19.97, is written to its own device item and compared
            ' to 5 decimals.
            Assert.Equal(4.02, Val(s.DeviceValue("Cmd45.MeasuredCurrent")), 5)
            Assert.Equal(19.97, Val(s.DeviceValue("Cmd46.MeasuredCurrent")), 5)
            ' Once the calibration ends, Cmd40.FixedCurrent reads 0 again.
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CompleteSetupRunsInstallationEmptySpectrumAndCurrentOutputSetupInTurn()
        Using s As New DtmSession()
            ' The complete setup hosts each step's wizard inside its own control, and Find reaches
            ' that wizard there.
            Dim w As CCompleteSetup = CType(s.Open("Complete setup"), CCompleteSetup)
            Press(w, "Next")
            Dim installation As CMethodInstallationSetup = DtmSession.Find(Of CMethodInstallationSetup)(w)
            InstallTankHeight12(s, installation, DialogResult.Yes)
            ' A hosted wizard is disposed when it finishes, which is the sign that the step is
            ' done.
            s.WaitUntil(Function() installation.IsDisposed)
            Assert.Equal("12", s.DeviceValue("Var.TankHeight"))

            Press(w, "Next")
            Dim spectrum As CMethodEmptySpectrumSetup_2 = DtmSession.Find(Of CMethodEmptySpectrumSetup_2)(w)
            ' Queued before the spectrum wizard's first Next, because a question is asked there in
            ' this hosted run.
            s.Answers.Enqueue(DialogResult.Yes)
            Press(spectrum, "Next")
            Press(spectrum, "Next")
            ' Without transfer, three Nexts pass with no progress bar to wait for.
            spectrum.rbWithoutUpDownloading.Checked = True
            For i As Integer = 1 To 3
                Press(spectrum, "Next")
            Next
            s.WaitUntil(Function() Not spectrum.HBT_1.Visible)
            Press(spectrum, "Next")
            s.WaitUntil(Function() spectrum.ctlSpectrumDisplay.Visible)
            Press(spectrum, "Next")
            s.WaitUntil(Function() spectrum.IsDisposed)
            Assert.Equal("1", s.Stored("Empty spectrum"))

            ' Two Nexts pass the third step, which Results reports as NotImplemented.
            Press(w, "Next")
            Press(w, "Next")
            Dim output As CMethodCurrentOutputSetup = DtmSession.Find(Of CMethodCurrentOutputSetup)(w)
            Press(output, "Next")
            Choose(Row(output, 3), "2")
            For i As Integer = 1 To 4
                Press(output, "Next")
            Next
            s.Answers.Enqueue(DialogResult.Yes)
            Press(output, "Next")
            s.WaitUntil(Function() output.IsDisposed)
            Assert.Equal("2", s.DeviceValue("Var.OutputFunction"))

            Assert.Equal({"12", "2"}, {s.Stored("Tank height"), s.Stored("Output function")})
            ' The results follow the four steps in order.
            Assert.Equal({"Success", "Success", "NotImplemented", "Success"}, Results(w))
            Press(w, "Next")
            ' After the last step, Next stays disabled.
            Assert.False(DtmSession.Button(w, "Next").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NextIsRefusedOnAnInvalidValueOrInput()
        Using s As New DtmSession()
            Dim w As IExternGUIControl = s.Open("Installation setup")
            Press(w, "Next")
            ' 99 is the same out-of-range height that the store flags invalid.
            Row(w, 1).TextBox1.Text = "99"
            Press(w, "Next")
            ' The refusal is the only message, and row 1 still being shown means the page did not
            ' advance.
            Assert.Equal({CType(w, CMethodInstallationSetup).Translator.GetEntry("msg_InvalidParameter")}, s.Messages)
            Assert.NotNull(Row(w, 1))
            Press(w, "Cancel")

            Dim c As CMethodCurrentCalibration = CType(s.Open("Current output calibration"), CMethodCurrentCalibration)
            Press(c, "Next")
            s.WaitUntil(Function() c.Enabled AndAlso c.TextBox1.Visible)
            ' abc is refused as incorrect input, and 9 is refused as out of range with 4..8
            ' appended to the message.
            c.TextBox1.Text = "abc"
            Press(c, "Next")
            c.TextBox1.Text = "9"
            Press(c, "Next")
            ' Index 0 holds the installation setup's refusal from the first half of this test, so
            ' the calibration's two messages are at indexes 1 and 2.
            Assert.Equal({c.Translator.GetEntry("msg_IncorrectInput"), c.Translator.GetEntry("MethodCurrentCalibration_ValueOutOfRange") & "4..8"},
                         s.Messages.GetRange(1, 2))
            ' Neither refused input was written, so the measured current stays at 4.
            Assert.Equal("4", s.DeviceValue("Cmd45.MeasuredCurrent"))
            Press(c, "Cancel")
            ' Cancel runs device work with the wizard disabled, and afterwards Cmd40.FixedCurrent
            ' reads 0.
            s.WaitUntil(Function() c.Enabled)
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyValueIsRefusedAndNotWritten()
        Using s As New DtmSession()
            Dim w As IExternGUIControl = s.Open("Current output setup")
            Press(w, "Next")
            Press(w, "Next")
            ' The emptied row 11 is refused, the page stays, and Var.Level20mA on the device keeps
            ' 10.
            Row(w, 11).TextBox1.Text = ""
            Press(w, "Next")
            Assert.Equal({CType(w, CMethodCurrentOutputSetup).Translator.GetEntry("msg_InvalidParameter")}, s.Messages)
            Assert.NotNull(Row(w, 11))
            Assert.Equal("10", s.DeviceValue("Var.Level20mA"))
        End Using
    End Sub

    <Fact>
    Public Sub ALengthUnitChangedInAFunctionIsTheUnitOfTheConvertedLengths()
        Using s As New DtmSession(False)
            Dim w As CMethodConversionSetup = CType(s.Open("Conversion setup"), CMethodConversionSetup)
            Press(w, "Next")
            ' Choosing 48 on row 0 immediately rewrites the stored L_1 as 1000.
            Choose(Row(w, 0), "48")
            Assert.Equal("1000", s.Stored("L_1"))
            Press(w, "Next")
            ' Row 88 then shows 500 with the unit name cm.
            Assert.Equal({"500", "cm"}, {DtmSession.Row(w, 88).Value, DtmSession.Row(w, 88).UnitName})
            Press(w, "Next")
            Press(w, "Next")

            Dim installation As IExternGUIControl = s.Open("Installation setup")
            Press(installation, "Next")
            ' The installation setup, opened later, shows the tank height (10 in the other tests)
            ' as 1000 cm, so the unit change is kept in the store.
            Assert.Equal({"1000", "cm"}, {Row(installation, 1).Value, Row(installation, 1).UnitName})
        End Using
    End Sub

    <Fact>
    Public Sub CancelRestoresTheValuesTheWizardChanged()
        Using s As New DtmSession()
            Dim w As IExternGUIControl = s.Open("Installation setup")
            Press(w, "Next")
            Row(w, 1).TextBox1.Text = "12"
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Cancel")
            ' Cancel puts the store back to 10 and 1, and the wizard returns to its start page:
            ' Next is enabled and row 3 is gone.
            Assert.Equal({"10", "1"}, {s.Stored("Tank height"), s.Stored("Output function")})
            Assert.True(DtmSession.Button(w, "Next").Enabled AndAlso Row(w, 3) Is Nothing)

            w = s.Open("Current output setup")
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Next")
            Row(w, 13).TextBox1.Text = "3"
            Press(w, "Cancel")
            ' Both the store and the device keep their earlier values after Cancel.
            Assert.Equal({"1", "0"}, {s.Stored("Output function"), s.Stored("Distance at 4 mA")})
            Assert.Equal({"10", "1", "0"}, {s.DeviceValue("Var.TankHeight"), s.DeviceValue("Var.OutputFunction"), s.DeviceValue("Var.Distance4mA")})

            Dim complete As CCompleteSetup = CType(s.Open("Complete setup"), CCompleteSetup)
            Press(complete, "Next")
            Dim installation As CMethodInstallationSetup = DtmSession.Find(Of CMethodInstallationSetup)(complete)
            ' Answering No keeps 12 in the store only, and cancelling the complete setup then
            ' takes the height back to 10.
            InstallTankHeight12(s, installation, DialogResult.No)
            Assert.Equal("12", s.Stored("Tank height"))
            Press(complete, "Cancel")
            Assert.Equal("10", s.Stored("Tank height"))
        End Using
    End Sub

    <Fact>
    Public Sub OutputRangeOneTakesErrorModeTwoBackToZero()
        Using s As New DtmSession()
            ' Error mode 2 is preset so that the range rule below has a value to act on.
            s.Frame.Dtm.Store("Error mode").Value = "2"
            Dim w As IExternGUIControl = s.Open("Current output setup")
            For i As Integer = 1 To 3
                Press(w, "Next")
            Next
            ' Choosing output range 1 immediately stores error mode 0.
            Choose(Row(w, 5), "1")
            Assert.Equal("0", s.Stored("Error mode"))
            Press(w, "Next")
            Assert.Equal("0", Row(w, 7).Value)
            Choose(Row(w, 7), "2")
            ' Going back and choosing range 0 restores the error mode 2 that was there before.
            Press(w, "Back")
            Choose(Row(w, 5), "0")
            Assert.Equal("2", s.Stored("Error mode"))
        End Using
    End Sub

    ''' <summary>To the partial distance page of the empty spectrum setup, with the tank partly filled and the recording mode given.</summary>
    Private Shared Sub ToPartialDistance(ByVal s As DtmSession, ByVal w As CMethodEmptySpectrumSetup_2, ByVal a_RecordingMode As String)
        Press(w, "Next")
        Choose(Row(w, 3), "2")
        Press(w, "Next")
        w.rbWithoutUpDownloading.Checked = True
        Press(w, "Next")
        Press(w, "Next")
        Choose(Row(w, 5), a_RecordingMode)
        Press(w, "Next")
        s.WaitUntil(Function() w.Enabled AndAlso Row(w, 7) IsNot Nothing)
    End Sub

    <Fact>
    Public Sub EmptySpectrumJoinsTheSpectrumTypeAndOffsetsThePartialDistancePerLengthUnit()
        Using s As New DtmSession()
            ' Each unit key has its offset, and mode alternates 1, 0, 1, 0, 1 across the five
            ' units.
            Dim offsets As New Dictionary(Of String, Double) From {{"44", 0.98}, {"45", 0.3}, {"47", 11.8}, {"48", 30}, {"49", 300}}
            Dim mode As Integer = 0
            For Each unit As String In offsets.Keys
                s.Frame.Dtm.Store("Length unit").Value = unit
                ' The unit is set in both the store and the device so that the wizard sees the
                ' same unit either way.
                s.Device.Write({"Var.LengthUnit"}, {unit})
                Dim w As CMethodEmptySpectrumSetup_2 = CType(s.Open("Empty spectrum setup"), CMethodEmptySpectrumSetup_2)
                mode = 1 - mode
                ToPartialDistance(s, w, CStr(mode))
                ' Spectrum type is 2 + mode: mode 1 gives 3 and mode 0 gives 2.
                Assert.Equal(CStr(2 + mode), s.Stored("Spectrum type"))
                ' Row 7 must equal row 8 minus the unit's offset to within 0.0011; for example,
                ' with 48 row 7 is row 8 minus 30.
                Assert.InRange(Val(Row(w, 7).Value) - (Val(Row(w, 8).Value) - offsets(unit)), -0.0011, 0.0011)
                ' Cancel closes each run, so the next Open starts again from the first page.
                Press(w, "Cancel")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ConversionTableOfAHorizontalCylinderAndAParshallFlumeRefusesANegativeOrFallingEntry()
        Using s As New DtmSession()
            Dim w As CMethodConversionSetup = CType(s.Open("Conversion setup"), CMethodConversionSetup)
            Press(w, "Next")
            Press(w, "Next")
            w.TankShape.SelectedIndex = 0
            Press(w, "Next")
            ' Shape 0's table runs from level 0 and conversion 0 to level 2 and conversion 15.708.
            Assert.Equal({0.0, 0.0, 2.0, 15.708}, {CDbl(w.fgTable(1, 1)), CDbl(w.fgTable(1, 2)), CDbl(w.fgTable(30, 1)), CDbl(w.fgTable(30, 2))})

            ' A negative conversion is refused, then a level of 0.1 is refused with a message
            ' naming 0.207, and the cell keeps 0.276.
            DtmSession.EditCell(w.fgTable, 5, 2, "-1")
            DtmSession.EditCell(w.fgTable, 5, 1, "0.1")
            Assert.Equal({w.Translator.GetEntry("ConversionTable_ValueLessZero"), w.Translator.GetEntry("ConversionTable_ValueIsSmall") & CStr(CSng(0.207))},
                         s.Messages)
            Assert.Equal(0.276, CDbl(w.fgTable(5, 1)))

            Press(w, "Back")
            Press(w, "Back")
            ' After 19 is chosen on row 4, the shape page preselects flume type 5.
            Choose(Row(w, 4), "19")
            Press(w, "Next")
            Assert.Equal(5, w.FlumeType.SelectedIndex)
            Press(w, "Next")
            ' The flume's table ends at level 1 and 2444.4, with 807.469 at row 15.
            Assert.Equal({1.0, 2444.4, 807.469}, {CDbl(w.fgTable(30, 1)), CDbl(w.fgTable(30, 2)), CDbl(w.fgTable(15, 2))})
        End Using
    End Sub

    <Fact>
    Public Sub OfflineTheDeviceIsNotConnectedAndValuesAreOnlyStored()
        Using s As New DtmSession(False)
            ' Offline, each of the two wizards shows the not-connected message on its first Next.
            Dim e As IExternGUIControl = s.Open("Empty spectrum setup")
            Press(e, "Next")
            Dim c As IExternGUIControl = s.Open("Current output calibration")
            Press(c, "Next")
            Dim notConnected As String = CType(c, CMethodCurrentCalibration).Translator.GetEntry("msg_DeviceIsNotConnected")
            Assert.Equal({notConnected, notConnected}, s.Messages)

            Dim w As IExternGUIControl = s.Open("Installation setup")
            InstallTankHeight12(s, w, DialogResult.No)
            ' Message 2 comes after the two not-connected messages: values are stored in the DTM
            ' only.
            Assert.Equal(CType(w, CMethodInstallationSetup).Translator.GetEntry("msg_DataStoredInDBOnly"), s.Messages(2))
            Assert.Equal("12", s.Stored("Tank height"))
            ' Next is disabled at the end, as it is after an online run.
            Assert.False(DtmSession.Button(w, "Next").Enabled)
        End Using
    End Sub

End Class
