Imports JALDETO.GUI.Controls

''' <summary>
''' The setup wizards as the DTM opens them from its menu, online with the simulated transmitter:
''' each from its first page to its result, then the rules they rest on.
''' </summary>
Public Class SetupWizardTests

    ''' <summary>The wizard's navigation button tagged Back, Next or Cancel.</summary>
    Private Shared Function Button(ByVal a_Wizard As IExternGUIControl, ByVal a_Tag As String) As CJaldetoButton
        Return DtmSession.Find(Of CJaldetoButton)(a_Wizard.ExternControl, Function(b) CStr(b.Tag) = a_Tag)
    End Function

    ''' <summary>Clicks the wizard's navigation button tagged Back, Next or Cancel.</summary>
    Private Shared Sub Press(ByVal a_Wizard As IExternGUIControl, ByVal a_Tag As String)
        Assert.True(Button(a_Wizard, a_Tag).Enabled, a_Tag & " is disabled")
        Button(a_Wizard, a_Tag).PerformClick()
    End Sub

    ''' <summary>The wizard's parameter row of an argument that is shown now.</summary>
    Private Shared Function Row(ByVal a_Wizard As IExternGUIControl, ByVal a_Arg As Integer) As CParameter
        Return DtmSession.Find(Of CParameter)(a_Wizard.ExternControl, Function(p) p.ArgIndex = a_Arg AndAlso p.Visible)
    End Function

    ''' <summary>Selects the entry of a value in a combo row.</summary>
    Private Shared Sub Choose(ByVal a_Row As CParameter, ByVal a_Value As String)
        Dim l_Values As ArrayList = CExtraction.ValueListToArray(a_Row.ValueList)
        For i As Integer = 0 To l_Values.Count - 1
            If CType(l_Values(i), String())(0) = a_Value Then a_Row.ComboBox1.SelectedIndex = i
        Next
        Assert.Equal(a_Value, a_Row.Value)
    End Sub

    ''' <summary>The results the complete setup shows for its four steps.</summary>
    Private Shared Function Results(ByVal a_Wizard As CCompleteSetup) As String()
        Dim l_Info As Array = CType(GetType(CCompleteSetup).GetField("m_MethodInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(a_Wizard), Array)
        Dim l_Results As New List(Of String)
        For Each l_Step As Object In l_Info
            l_Results.Add(l_Step.GetType().GetField("ExecutionResult").GetValue(l_Step).ToString())
        Next
        Return l_Results.ToArray()
    End Function

    ''' <summary>The transmitter's value of an item.</summary>
    Private Shared Function DeviceValue(ByVal s As DtmSession, ByVal a_Item As String) As String
        Dim l_Value As String = Nothing
        Assert.Equal(CByte(0), s.Device.Read(a_Item, l_Value))
        Return l_Value
    End Function

    <Fact>
    Public Sub InstallationSetupWritesItsSevenValuesToTheDevice()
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
            s.Answers.Enqueue(DialogResult.Yes)
            Press(w, "Next")

            s.WaitUntil(Function() w.ExternControl.Enabled)
            Assert.Equal("TANK7", s.Stored("Tag"))
            Assert.Contains("TANK7", s.Stored("InstallationSetupSummary"))
            Assert.Equal({"12", "2", "1", "1", "11", "1", "TANK7"},
                         {DeviceValue(s, "Var.TankHeight"), DeviceValue(s, "Var.OutputFunction"), DeviceValue(s, "Var.OutputRange"),
                          DeviceValue(s, "Var.Distance4mA"), DeviceValue(s, "Var.Distance20mA"), DeviceValue(s, "Var.ErrorMode"),
                          DeviceValue(s, "Var.Tag")})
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
            Assert.StartsWith("Output function:", s.Stored("OutputSetupSummary"))
            Assert.Equal({"2", "2", "9", "1", "1"},
                         {DeviceValue(s, "Var.OutputFunction"), DeviceValue(s, "Var.Distance4mA"), DeviceValue(s, "Var.Distance20mA"),
                          DeviceValue(s, "Var.OutputRange"), DeviceValue(s, "Var.ErrorMode")})
        End Using
    End Sub

    <Fact>
    Public Sub EmptySpectrumSetupRecordsReadsDrawsAndStoresTheSpectrum()
        Using s As New DtmSession()
            Dim w As CMethodEmptySpectrumSetup_2 = CType(s.Open("Empty spectrum setup"), CMethodEmptySpectrumSetup_2)
            Press(w, "Next")
            Choose(Row(w, 3), "2")
            Press(w, "Next")
            w.rbWithUploading.Checked = True
            Assert.True(Button(w, "Next").Enabled, "radio")
            Press(w, "Next")
            s.WaitUntil(Function() Not w.UpDownLoadProgBar.Visible)
            Press(w, "Next")
            Choose(Row(w, 5), "1")
            Press(w, "Next")
            s.WaitUntil(Function() w.Enabled AndAlso Row(w, 7) IsNot Nothing)
            Assert.Equal("3", s.Stored("Spectrum type"))
            Press(w, "Next")
            s.WaitUntil(Function() Not w.HBT_1.Visible)
            Press(w, "Next")
            s.WaitUntil(Function() w.ctlSpectrumDisplay.Visible)
            Press(w, "Next")

            s.WaitUntil(Function() s.Stored("Empty spectrum data") <> "" AndAlso Not Button(w, "Next").Enabled)
            Assert.Equal("1", s.Stored("Empty spectrum"))
            Assert.Equal("3", DeviceValue(s, "Var.SpectrumType"))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ConversionSetupComputesATanksTableExportsItAndStoresItOnFinish()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(folder)
        Try
            Using s As New DtmSession()
                Dim w As CMethodConversionSetup = CType(s.Open("Conversion setup"), CMethodConversionSetup)
                Press(w, "Next")
                Choose(Row(w, 4), "41")
                Press(w, "Next")
                w.TankShape.SelectedIndex = 7
                Press(w, "Next")
                Assert.True(w.fgTable.Visible AndAlso w.C1Chart1.Visible)
                Assert.Equal({5.0, 30000.0}, {CDbl(w.fgTable(30, 1)), CDbl(w.fgTable(30, 2))})

                s.FileNames.Enqueue(IO.Path.Combine(folder, "table.csv"))
                w.Export.PerformClick()
                Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(folder, "table.csv"))
                Assert.Equal(31, lines.Length)
                Assert.Equal("Level;Conversion", lines(0))
                Assert.Equal(CStr(5.0) & ";" & CStr(30000.0), lines(30))

                Press(w, "Next")
                Assert.Equal({"30", "41", "5", "30000"}, {s.Stored("Table size"), s.Stored("Conversion unit"), s.Stored("L_29"), s.Stored("V_29")})
            End Using
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub CurrentOutputCalibrationFixesTheCurrentAndWritesBothMeasuredCurrents()
        Using s As New DtmSession()
            Dim w As CMethodCurrentCalibration = CType(s.Open("Current output calibration"), CMethodCurrentCalibration)
            Press(w, "Next")
            s.WaitUntil(Function() w.Enabled AndAlso w.TextBox1.Visible)
            Assert.Equal("4", DeviceValue(s, "Cmd2.LoopCurrent"))
            w.TextBox1.Text = "4.02"
            Press(w, "Next")
            s.WaitUntil(Function() w.Enabled AndAlso w.TextBox1.Text = "20")
            Assert.Equal("20", DeviceValue(s, "Cmd2.LoopCurrent"))
            w.TextBox1.Text = "19.97"
            Press(w, "Next")

            s.WaitUntil(Function() w.Enabled AndAlso Not w.TextBox1.Visible)
            Assert.Equal(4.02, Val(DeviceValue(s, "Cmd45.MeasuredCurrent")), 5)
            Assert.Equal(19.97, Val(DeviceValue(s, "Cmd46.MeasuredCurrent")), 5)
            Assert.Equal("0", DeviceValue(s, "Cmd40.FixedCurrent"))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CompleteSetupRunsInstallationEmptySpectrumAndCurrentOutputSetupInTurn()
        Using s As New DtmSession()
            Dim w As CCompleteSetup = CType(s.Open("Complete setup"), CCompleteSetup)
            Press(w, "Next")
            Dim installation As CMethodInstallationSetup = DtmSession.Find(Of CMethodInstallationSetup)(w)
            Press(installation, "Next")
            Row(installation, 1).TextBox1.Text = "12"
            For i As Integer = 1 To 6
                Press(installation, "Next")
            Next
            s.Answers.Enqueue(DialogResult.Yes)
            Press(installation, "Next")
            s.WaitUntil(Function() installation.IsDisposed)
            Assert.Equal("12", DeviceValue(s, "Var.TankHeight"))

            Press(w, "Next")
            Dim spectrum As CMethodEmptySpectrumSetup_2 = DtmSession.Find(Of CMethodEmptySpectrumSetup_2)(w)
            s.Answers.Enqueue(DialogResult.Yes)
            Press(spectrum, "Next")
            Press(spectrum, "Next")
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
            Assert.Equal("2", DeviceValue(s, "Var.OutputFunction"))

            Assert.Equal({"12", "2"}, {s.Stored("Tank height"), s.Stored("Output function")})
            Assert.Equal({"Success", "Success", "NotImplemented", "Success"}, Results(w))
            Press(w, "Next")
            Assert.False(Button(w, "Next").Enabled)
        End Using
    End Sub

End Class
