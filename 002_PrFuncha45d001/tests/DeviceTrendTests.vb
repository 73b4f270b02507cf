Imports System.Linq
Imports C1.Win.C1Chart

''' <summary>
''' The device trend as the DTM opens it from its menu: recording from the simulated transmitter,
''' loading, saving, clearing, navigating and playing back records files that the tests write,
''' the trend views and closing. Record files go to a folder of their own, deleted at the end.
''' </summary>
Public Class DeviceTrendTests
    Implements IDisposable

    ''' <summary>
    ''' Every records file goes into this folder, and Dispose deletes it after each test.
    ''' </summary>
    Private ReadOnly m_Folder As New TempFolder()

    ''' <summary>Ten o'clock of a day; blocks of the files written here follow it two seconds apart.</summary>
    Private Shared ReadOnly START As New Date(2024, 1, 15, 10, 0, 0)

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Folder.Dispose()
    End Sub

#Region "Jobs"

    <Fact>
    Public Sub RecordsTheDeviceUntilStoppedAndTheRecordingLoadsAgainInEveryView()
        Dim l_File As String = m_Folder.File("recording.dat")
        Using s As New DtmSession()
            ' The view is opened before recording, which shows it fills while the recording runs.
            Dim trend As CTrendContainer = OpenTrend(s)
            Dim levels As CLvlDistTrend = OpenView(Of CLvlDistTrend)(trend, "Level and Distance Trend")

            ' The queued name answers the file dialog that Record opens.
            s.FileNames.Enqueue(l_File)
            ' Recording sets the stored Trend recording value to 1 and disables loading until it
            ' stops.
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.Equal("1", s.Stored("Trend recording"))
            Assert.False(trend.btn_LoadFile.Enabled)
            ' The device's configuration is uploaded, its empty spectrum read (port 128), then one
            ' analysis block (port 130) after the other; the open view follows.
            s.WaitUntil(Function() CInt(trend.tbx_NoOfBlocks.Text) >= 2, 60000)
            ' The wait allows up to 60 s for two blocks; more can arrive meanwhile, so the count
            ' is read from the box rather than assumed.
            Dim l_Blocks As Integer = CInt(trend.tbx_NoOfBlocks.Text)
            ' While recording, the current block follows the newest one.
            Assert.Equal(CStr(l_Blocks), trend.tbx_ActualBlock.Text)
            Dim l_Level As Double() = Values(levels.CTrendControl1.C1Chart1, 0)
            Assert.Equal(l_Blocks, l_Level.Length)
            ' The last chart point equals the newest block's valLevel divided by 1000, compared to
            ' 9 decimals.
            Assert.Equal(CDbl(trend.GetNumericalData(l_Blocks - 1).valLevel) / 1000, l_Level(l_Blocks - 1), 9)

            ' The second click stops recording: the stored value returns to 0, and saving and
            ' navigation become possible.
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.Equal("0", s.Stored("Trend recording"))
            Assert.True(trend.btn_SaveFile.Enabled)
            Assert.True(trend.CAuxRecordingPanel1.GoFirstButtonEnabled)
            ' The header is finished: its identification and the counters of configuration,
            ' conversion, empty spectrum and analysis blocks.
            Dim l_Bytes As Byte() = IO.File.ReadAllBytes(l_File)
            Assert.Equal("RADAR  DATA 1.00", Text.Encoding.ASCII.GetString(l_Bytes, 0, 16))
            ' Counter i is the Int16 at byte offset 160 + 2i, so the analysis count sits at 166.
            Assert.Equal({1, 1, 1, l_Blocks}, Enumerable.Range(0, 4).Select(Function(i) CInt(BitConverter.ToInt16(l_Bytes, 160 + 2 * i))))

            ' The data is cleared and the file loaded again, which shows the finished file reads
            ' back with the same count.
            trend.btn_ClearAllData.PerformClick()
            Load(s, trend, l_File)
            Assert.Equal(CStr(l_Blocks), trend.tbx_NoOfBlocks.Text)
            ' Views that show a single block put the newest block's time, as given by
            ' Convert.ToString, in their header.
            Dim l_Newest As String = Convert.ToString(trend.GetTimeStamp(l_Blocks - 1))
            For Each l_Caption As String In {"Reflection Trend", "Recording Interval Trend", "Current Output Trend", "Conversion Trend"}
                ' Each time-axis view has one point per block.
                Assert.Equal(l_Blocks, Values(OpenView(Of CLvlDistTrend)(trend, l_Caption).CTrendControl1.C1Chart1, 0).Length)
            Next
            Assert.Equal(l_Blocks, Values(levels.CTrendControl1.C1Chart1, 0).Length)
            Assert.Equal(l_Newest, OpenView(Of CMeasurementValues)(trend, "Measured Values").C1Chart1.Header.Text)
            Assert.Equal(l_Newest, OpenView(Of CTankOverview)(trend, "Tank Overview").C1Chart1.Header.Text)
            Assert.Equal(l_Newest, OpenView(Of CTimeSignal)(trend, "Power and Corrected Spectrum").C1Chart1.Header.Text)
            Assert.Equal(l_Newest, OpenView(Of CEmptySpectrum)(trend, "Empty Spectrum").C1Chart1.Header.Text)
            ' The error trend's scroll bar maximum equals the block count.
            Assert.Equal(CDbl(l_Blocks), OpenView(Of CErrorTrend)(trend, "Error Trend").CErrorTrendArea1.C1Chart1.ChartArea.AxisY.ScrollBar.Max)
            Assert.Empty(s.Errors)
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub RecordIsOfferedOnlineAndAnEmptyRecordingIsDeleted()
        Dim l_File As String = m_Folder.File("empty.dat")
        ' False opens offline, and Record does nothing there.
        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            s.FileNames.Enqueue(l_File)
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.False(trend.CAuxRecordingPanel1.RecordingButtonEnabled)
            ' The file dialog was not asked, so the queued name is still waiting.
            Assert.Equal(1, s.FileNames.Count)

            s.Frame.Connect()
            Assert.True(trend.CAuxRecordingPanel1.RecordingButtonEnabled)
            ' Record creates the file at once, and stopping before any analysis block deletes it
            ' again.
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.True(IO.File.Exists(l_File))
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.False(IO.File.Exists(l_File))
            Assert.False(trend.btn_SaveFile.Enabled)
            Assert.True(trend.btn_LoadFile.Enabled)
            ' Saving stays disabled, loading is enabled again, and the stored flag is back to 0.
            Assert.Equal("0", s.Stored("Trend recording"))

            ' A file in a folder that does not exist records nothing, where otherwise the first
            ' block comes after about 5 s.
            s.FileNames.Enqueue(m_Folder.File("missing/none.dat"))
            ' The queued name points into a folder that does not exist.
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Dim l_Clock As Stopwatch = Stopwatch.StartNew()
            ' Waiting 8 s, beyond the about 5 s a first block takes, makes the count of 0 below
            ' show that nothing was recorded.
            s.WaitUntil(Function() l_Clock.ElapsedMilliseconds > 8000)
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_Record)
            Assert.Equal("0", trend.tbx_NoOfBlocks.Text)
            Assert.False(trend.btn_SaveFile.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LoadsARecordsFileOrAChainOfThem()
        ' Link after the blocks names the next file, and Link before Settings names the previous
        ' one, as the broken-chain test sets out.
        Dim l_File As String = Recording("five.dat", 5)
        ' chain.dat holds blocks 1 to 3 and names chain-0001.dat as next; chain-0001.dat names
        ' chain.dat as previous and holds blocks 4 and 5.
        Rising(New TrendFile().Settings(START), 1, 3).Link("chain-0001.dat").Save(m_Folder.File("chain.dat"))
        Rising(New TrendFile().Link("chain.dat").Settings(START), 4, 5).Save(m_Folder.File("chain-0001.dat"))

        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, l_File)
            ' Loading makes the newest block current, 5 of 5, so only going back is enabled.
            Assert.Equal("5", trend.tbx_NoOfBlocks.Text)
            Assert.Equal("5", trend.tbx_ActualBlock.Text)
            Assert.EndsWith("five.dat", trend.lbl_RecFileName.Text)
            Assert.True(trend.btn_SaveFile.Enabled)
            Assert.True(trend.CAuxRecordingPanel1.GoPreviousButtonEnabled)
            Assert.False(trend.CAuxRecordingPanel1.GoNextButtonEnabled)

            ' Any file of a chain brings the whole chain, oldest block first.
            Load(s, trend, m_Folder.File("chain-0001.dat"))
            Assert.Equal("5", trend.tbx_NoOfBlocks.Text)
            Assert.Equal({1000.0F, 2000.0F, 3000.0F, 4000.0F, 5000.0F}, Enumerable.Range(0, 5).Select(Function(i) trend.GetNumericalData(i).valLevel))
            ' Block 5, at index 4, lies 2 * 5 = 10 s after START.
            Assert.Equal(START.AddSeconds(10), trend.GetTimeStamp(4))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SavesAsClearsNavigatesAndPlaysBackToTheEnd()
        Dim l_File As String = Recording("five.dat", 5)
        Dim l_Copy As String = m_Folder.File("copy.dat")
        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, l_File)
            Dim newest As CMeasurementValues = OpenView(Of CMeasurementValues)(trend, "Measured Values")
            Dim tank As CTankOverview = OpenView(Of CTankOverview)(trend, "Tank Overview")
            Dim panel As CAuxRecordingPanel = trend.CAuxRecordingPanel1
            ' Shown(k) checks both the block box and the Measured Values header, which for block k
            ' is START + 2k seconds.
            Dim Shown As Func(Of Integer, Boolean) = Function(k) trend.tbx_ActualBlock.Text = CStr(k) AndAlso newest.C1Chart1.Header.Text = Convert.ToString(START.AddSeconds(2 * k))

            s.FileNames.Enqueue(l_Copy)
            ' Save as writes a byte-for-byte copy of the loaded file.
            trend.btn_SaveFile.PerformClick()
            Assert.Equal(IO.File.ReadAllBytes(l_File), IO.File.ReadAllBytes(l_Copy))

            ' At the first block, going back is disabled and going last is enabled.
            DtmSession.Click(panel.btn_GoFirst)
            Assert.True(Shown(1))
            Assert.False(panel.GoPreviousButtonEnabled)
            Assert.True(panel.GoLastButtonEnabled)
            DtmSession.Click(panel.btn_GoNext)
            Assert.True(Shown(2))
            DtmSession.Click(panel.btn_GoPrevious)
            Assert.True(Shown(1))
            ' At the last block, going forward is disabled.
            DtmSession.Click(panel.btn_GoLast)
            Assert.True(Shown(5))
            Assert.False(panel.GoNextButtonEnabled)
            ' Typing a block number jumps to that block; 9 lies beyond the last and is held at 5.
            trend.tbx_ActualBlock.Text = "3"
            Assert.True(Shown(3))
            trend.tbx_ActualBlock.Text = "9"
            Assert.True(Shown(5))
            ' Text that is not a number sets the box to 0, and Count then reads 0.
            trend.tbx_ActualBlock.Text = "three"
            Assert.Equal("0", trend.tbx_ActualBlock.Text)
            Assert.Equal(0, trend.Count)

            ' Playback from the first block at the chosen interval stops by itself at the end.
            DtmSession.Click(panel.btn_GoFirst)
            ' 0.1 in the interval box becomes a 100 ms timer interval.
            trend.nud_PlaybackInterval.Value = 0.1D
            Assert.Equal(100, trend.tim_PlaybackIntervalTimer.Interval)
            ' Playback disables going first while it runs.
            DtmSession.Click(panel.btn_Playback)
            Assert.False(panel.GoFirstButtonEnabled)
            ' The timer stops by itself at block 5; that enables going first again and disables
            ' playback.
            s.WaitUntil(Function() Not trend.tim_PlaybackIntervalTimer.Enabled)
            Assert.True(Shown(5))
            Assert.False(panel.PlaybackButtonEnabled)
            Assert.True(panel.GoFirstButtonEnabled)

            ' Clearing empties both counters and disables saving, going first and playback.
            trend.btn_ClearAllData.PerformClick()
            Assert.Equal("0", trend.tbx_NoOfBlocks.Text)
            Assert.Equal("0", trend.tbx_ActualBlock.Text)
            Assert.False(trend.btn_SaveFile.Enabled)
            Assert.False(panel.GoFirstButtonEnabled)
            Assert.False(panel.PlaybackButtonEnabled)
            ' The views draw again without a block.
            Application.DoEvents()
            tank.C1Chart1.Refresh()
            Assert.Empty(s.Errors)
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TheTrendMenuOpensEachViewInItsOwnWindowAndZoomingOneTimeAxisMovesTheOthers()
        Dim l_File As String = Recording("five.dat", 5)
        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, l_File)
            ' Maps each menu caption to the view type it must open.
            Dim l_Views As New Dictionary(Of String, Type) From {
                {"Level and Distance Trend", GetType(CLvlDistTrend)}, {"Reflection Trend", GetType(CReflectionTrend)},
                {"Recording Interval Trend", GetType(CRecordingIntervalTrend)}, {"Current Output Trend", GetType(CCurrentOutputTrend)},
                {"Conversion Trend", GetType(CConversionTrend)}, {"Error Trend", GetType(CErrorTrend)},
                {"Measured Values", GetType(CMeasurementValues)}, {"Tank Overview", GetType(CTankOverview)},
                {"Power and Corrected Spectrum", GetType(CTimeSignal)}, {"Empty Spectrum", GetType(CEmptySpectrum)}}
            For Each l_View As KeyValuePair(Of String, Type) In l_Views
                ' Each entry opens one window with that caption, holding exactly that view type,
                ' and the entry is then disabled.
                MenuEntry(trend, l_View.Key).PerformClick()
                Dim l_Window As CTrendItemForm = Windows(trend).Single(Function(w) w.Text = l_View.Key)
                Assert.IsType(l_View.Value, l_Window.pnl_TrendControl.Controls(0))
                Assert.False(MenuEntry(trend, l_View.Key).Enabled)
            Next
            ' All ten windows stay open side by side.
            Assert.Equal(l_Views.Count, Windows(trend).Count())

            ' A zoom with the mouse (a rubber band dragged with the right button) in one time axis
            ' is taken over by the other trends.
            Dim levels As C1Chart = DtmSession.Find(Of CLvlDistTrend)(trend.pnl_TrendArea, Function(v) v.GetType() Is GetType(CLvlDistTrend)).CTrendControl1.C1Chart1
            ' The levels view above is found by its exact type, because the other time-axis views
            ' also cast to CLvlDistTrend, as the first test's OpenView calls show.
            Dim reflection As CTrendControl = DtmSession.Find(Of CReflectionTrend)(trend.pnl_TrendArea).CTrendControl1
            Dim flags As CErrorTrendArea = DtmSession.Find(Of CErrorTrend)(trend.pnl_TrendArea).CErrorTrendArea1
            ' The band is dragged from a quarter to half of the plot width and from the top to the
            ' bottom, so it covers about a quarter of the X axis.
            Dim l_Plot As New Rectangle(levels.ChartArea.PlotArea.Location, levels.ChartArea.PlotArea.Size)
            ' Mouse raises the chart's mouse handlers with the right button, as a zoom band
            ' dragged by hand would.
            Mouse(levels, "OnMouseDown", l_Plot.Left + l_Plot.Width \ 4, l_Plot.Top + 5)
            Mouse(levels, "OnMouseMove", l_Plot.Left + l_Plot.Width \ 2, l_Plot.Bottom - 5)
            Mouse(levels, "OnMouseUp", l_Plot.Left + l_Plot.Width \ 2, l_Plot.Bottom - 5)
            ' The other views follow after a delay, so the test waits until the reflection trend's
            ' scale falls below 0.9.
            s.WaitUntil(Function() reflection.XScale < 0.9)
            Dim l_Scale As Double = levels.ChartArea.AxisX.ScrollBar.Scale
            ' Scale and position must match to 6 decimals in the reflection and error trends and
            ' in the container's shared settings.
            Assert.Equal(l_Scale, reflection.XScale, 6)
            Assert.Equal(levels.ChartArea.AxisX.ScrollBar.Value, reflection.XValue, 6)
            Assert.Equal(l_Scale, flags.XScale, 6)
            Assert.Equal(l_Scale, trend.XAxisSettings.XScale, 6)

            ' Closing a window gives its menu entry back.
            Windows(trend).Single(Function(w) w.Text = "Reflection Trend").Close()
            Assert.True(MenuEntry(trend, "Reflection Trend").Enabled)
            Assert.Equal(l_Views.Count - 1, Windows(trend).Count())
            Assert.Empty(s.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWithDataAsksFirst()
        Dim l_File As String = Recording("five.dat", 5)
        Using s As New DtmSession(False)
            OpenTrend(s)
            ' With no data, closing asks nothing and goes through.
            Assert.True(s.Frame.GuiControl.CloseFunction())
            Assert.Empty(s.Messages)

            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, l_File)
            ' With data loaded, the question is shown and the queued No cancels the close.
            s.Answers.Enqueue(DialogResult.No)
            Assert.False(s.Frame.GuiControl.CloseFunction())
            Assert.Equal("The recorded data will be lost." & vbCrLf & "Do you really want to quit the trend?", s.Messages.Single())
            Assert.False(trend.IsDisposed)
            ' Yes closes and disposes the trend.
            s.Answers.Enqueue(DialogResult.Yes)
            Assert.True(s.Frame.GuiControl.CloseFunction())
            Assert.True(trend.IsDisposed)
        End Using
    End Sub

#End Region

#Region "The views' values"

    <Fact>
    Public Sub TrendViewsShowEachBlockInTheDisplayUnitsAndTheIntervalPassesMidnight()
        ' Four blocks: 23:59:57, 23:59:59, then past midnight 00:00:02 and 00:00:04; the level
        ' rises 1 m a block, the second and fourth block lose the level.
        Dim l_Times As Date() = {New Date(2024, 1, 15, 23, 59, 57), New Date(2024, 1, 15, 23, 59, 59), New Date(2024, 1, 16, 0, 0, 2), New Date(2024, 1, 16, 0, 0, 4)}
        Dim l_File As New TrendFile()
        l_File.Settings(l_Times(0))
        For i As Integer = 0 To 3
            ' CByte(i Mod 2) gives 0, 1, 0, 1, so the second and fourth blocks carry the
            ' level-lost value.
            l_File.Block(TrendFile.ID_ANALYSIS, l_Times(i), TrendFile.Analysis(1000 * (i + 1), 4 * (i + 1), 100, CByte(i Mod 2)))
        Next
        l_File.Save(m_Folder.File("midnight.dat"))

        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, m_Folder.File("midnight.dat"))

            ' Level and distance in the display unit cm, reflection in %, current in mA.
            Dim levels As C1Chart = OpenView(Of CLvlDistTrend)(trend, "Level and Distance Trend").CTrendControl1.C1Chart1
            ' A level of 1000 in the block shows as 100 cm, and each block adds 100 cm.
            Assert.Equal({100.0, 200, 300, 400}, Values(levels, 0))
            ' Distance falls by the same 100 cm a block.
            Assert.Equal({900.0, 800, 700, 600}, Values(levels, 1))
            Assert.EndsWith("[cm]", levels.ChartArea.AxisY.Text)
            ' Reflection is rounded to 4 decimals before comparing.
            Assert.Equal({41.0, 42, 43, 44}, Values(OpenView(Of CReflectionTrend)(trend, "Reflection Trend").CTrendControl1.C1Chart1, 0).Select(Function(v) Math.Round(v, 4)))
            ' The second Analysis argument, 4(i+1), appears unchanged in the current trend as 4,
            ' 8, 12, 16 mA.
            Assert.Equal({4.0, 8, 12, 16}, Values(OpenView(Of CCurrentOutputTrend)(trend, "Current Output Trend").CTrendControl1.C1Chart1, 0))
            ' Seconds since the block before; across midnight the time of day starts again.
            Assert.Equal({0.0, 2, 3, 2}, Values(OpenView(Of CRecordingIntervalTrend)(trend, "Recording Interval Trend").CTrendControl1.C1Chart1, 0))
            ' Volume and ullage in m3, on an axis up to the conversion table's last volume.
            Dim conversion As C1Chart = OpenView(Of CConversionTrend)(trend, "Conversion Trend").CTrendControl1.C1Chart1
            ' Volume 5..20 and ullage 45..30 add up to 50 in every block, and 50 is the top of the
            ' axis.
            Assert.Equal({5.0, 10, 15, 20}, Values(conversion, 0))
            Assert.Equal({45.0, 40, 35, 30}, Values(conversion, 1))
            Assert.Equal(50, conversion.ChartArea.AxisY.ScrollBar.Max, 6)
            ' The flags count the blocks where an error comes: the level lost twice.
            Dim l_Counts As String() = FlagCounts(OpenView(Of CErrorTrend)(trend, "Error Trend"))
            ' Hardware error and level lost each count two blocks, and all 28 other rows count
            ' none.
            Assert.Equal("Hardware error [2]", l_Counts(IErrorTrend.eErrorTrend.HWERROR))
            Assert.Equal("Level lost [2]", l_Counts(IErrorTrend.eErrorTrend.LEVELLOST_ERROR))
            Assert.Equal(28, l_Counts.Count(Function(c) c.TrimEnd().EndsWith("[0]")))
            Assert.Empty(s.Errors)
        End Using

        ' Two blocks of the same time are 0 s apart, not a day.
        Dim l_Same As New TrendFile()
        ' The same time twice must give an interval of 0 s, not a wrap to a full day.
        l_Same.Settings(l_Times(0))
        l_Same.Block(TrendFile.ID_ANALYSIS, l_Times(0), TrendFile.Analysis(1000, 4, 100, 0))
        l_Same.Block(TrendFile.ID_ANALYSIS, l_Times(0), TrendFile.Analysis(1000, 4, 100, 0))
        l_Same.Save(m_Folder.File("same.dat"))
        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, m_Folder.File("same.dat"))
            Assert.Equal({0.0, 0}, Values(OpenView(Of CRecordingIntervalTrend)(trend, "Recording Interval Trend").CTrendControl1.C1Chart1, 0))
        End Using
    End Sub

    <Fact>
    Public Sub SpectrumAndValueViewsShowTheCurrentBlock()
        Dim l_File As New TrendFile()
        l_File.Settings(START)
        ' Only the first block carries operation request 1 and sensor status &H203; the second
        ' takes the defaults.
        l_File.Block(TrendFile.ID_ANALYSIS, START.AddSeconds(2), TrendFile.Analysis(2000, 8, 150, a_OperationRequest:=1, a_OperationSensor:=&H203))
        l_File.Block(TrendFile.ID_ANALYSIS, START.AddSeconds(4), TrendFile.Analysis(2500, 12, 200))
        l_File.Save(m_Folder.File("two.dat"))

        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, m_Folder.File("two.dat"))
            Dim l_Time As String = Convert.ToString(START.AddSeconds(4))
            ' The expected 512 lines come from TrendFile.SpectrumLine for the newest block's third
            ' Analysis argument, 200.
            Dim l_Spectrum As Double() = Enumerable.Range(0, 512).Select(Function(i) CDbl(TrendFile.SpectrumLine(i, 200))).ToArray()

            ' The measured values of the newest block, as bars in % of their ranges.
            Dim measured As C1Chart = OpenView(Of CMeasurementValues)(trend, "Measured Values").C1Chart1
            Assert.Equal(l_Time, measured.Header.Text)
            Assert.Equal({"Level [250 cm]", "Distance [750 cm]", "Volume [12.5 m3]", "Ullage [37.5 m3]", "Reflection [42.5 %]", "Current Output [12 mA]"},
                         Enumerable.Range(0, 6).Select(Function(i) measured.ChartLabels.LabelsCollection(i).Text))
            ' Worked through: level 250 cm gives 25 %, distance 7000 of 9500, volume 12.5 of 50
            ' gives 25 %, ullage 75 %, reflection 42.5 %, and 12 mA of 4..20 gives 50 %.
            Assert.Equal({25, Math.Round(100 * 7000 / 9500, 4), 25, 75, 42.5, 50}, Values(measured, 0).Select(Function(v) Math.Round(v, 4)))

            ' The tank overview and the corrected spectrum: the newest block's 512 lines with its
            ' windows, the threshold and the peak.
            Dim tank As C1Chart = OpenView(Of CTankOverview)(trend, "Tank Overview").C1Chart1
            Assert.Equal(l_Time, tank.Header.Text)
            Assert.Equal(l_Spectrum, Values(tank, 0))
            ' The first series of group 1 spans X 190 to 210, 21 points, and the third spans X 0
            ' to 30.
            Assert.Equal(Enumerable.Range(190, 21).Select(Function(i) CDbl(i)), Points(tank.ChartGroups.Group1.ChartData.SeriesList(0).X))
            Assert.Equal(Enumerable.Range(0, 31).Select(Function(i) CDbl(i)), Points(tank.ChartGroups.Group1.ChartData.SeriesList(2).X))
            Dim spectrum As C1Chart = OpenView(Of CTimeSignal)(trend, "Power and Corrected Spectrum").C1Chart1
            Assert.Equal(l_Time, spectrum.Header.Text)
            Assert.Equal(l_Spectrum, Values(spectrum, 0))
            ' Every point of the first series of group 1 lies at Y 2000.
            Assert.All(Points(spectrum.ChartGroups.Group1.ChartData.SeriesList(0).Y), Sub(y) Assert.Equal(2000.0, y))

            ' The empty spectrum read before the analysis blocks.
            Dim empty As C1Chart = OpenView(Of CEmptySpectrum)(trend, "Empty Spectrum").C1Chart1
            ' The empty spectrum has 256 lines, compared with TrendFile.EmptySpectrumLine.
            Assert.Equal(Enumerable.Range(0, 256).Select(Function(i) CDbl(TrendFile.EmptySpectrumLine(i))), Values(empty, 0))

            ' The values the views read, as the container gives them for each block.
            Assert.Equal(1, trend.GetNumericalData(0).OperationRequestStatus)
            Assert.Equal(&H203, CInt(trend.GetNumericalData(0).OperationStatusSensor))
            Assert.Equal(0, trend.GetNumericalData(1).OperationRequestStatus)

            ' Going back a block shows that block in every one of them.
            DtmSession.Click(trend.CAuxRecordingPanel1.btn_GoPrevious)
            Dim l_First As Double() = Enumerable.Range(0, 512).Select(Function(i) CDbl(TrendFile.SpectrumLine(i, 150))).ToArray()
            Assert.Equal(Convert.ToString(START.AddSeconds(2)), measured.Header.Text)
            Assert.Equal("Level [200 cm]", measured.ChartLabels.LabelsCollection(0).Text)
            Assert.Equal(l_First, Values(tank, 0))
            Assert.Equal(l_First, Values(spectrum, 0))

            ' A newest block without a spectrum (offset 65535) leaves the tank overview empty.
            Dim l_NoSpectrum As Byte() = TrendFile.Analysis(3000, 16, 250)
            ' Bytes 4 and 5 of the block are set to FF FF, the 65535 offset named in the comment
            ' above.
            l_NoSpectrum(4) = &HFF : l_NoSpectrum(5) = &HFF
            ' l_File still holds the two blocks, so three.dat gets them plus this one as the
            ' newest.
            l_File.Block(TrendFile.ID_ANALYSIS, START.AddSeconds(6), l_NoSpectrum).Save(m_Folder.File("three.dat"))
            Load(s, trend, m_Folder.File("three.dat"))
            Assert.Equal(Convert.ToString(START.AddSeconds(6)), tank.Header.Text)
            ' The header moves to the new block, but its spectrum series is empty.
            Assert.Empty(Values(tank, 0))
            Assert.Empty(s.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub RefusesAFileThatIsNotARecordsFileAndABrokenChain()
        ' Plain text over 400 characters long is not a records file.
        IO.File.WriteAllText(m_Folder.File("notes.dat"), "Not a recording: " & New String("x"c, 400))
        ' chain.dat names chain-0001.dat as the next file, which names another one as its previous.
        Dim l_First As New TrendFile()
        ' chain.dat names chain-0001.dat as next, while chain-0001.dat names other.dat as its
        ' previous, so the chain does not close.
        l_First.Settings(START).Block(TrendFile.ID_ANALYSIS, START.AddSeconds(2), TrendFile.Analysis(1000, 4, 100)).Link("chain-0001.dat").Save(m_Folder.File("chain.dat"))
        Dim l_Second As New TrendFile()
        l_Second.Link("other.dat").Settings(START).Block(TrendFile.ID_ANALYSIS, START.AddSeconds(4), TrendFile.Analysis(2000, 4, 100)).Save(m_Folder.File("chain-0001.dat"))

        Using s As New DtmSession(False)
            Dim trend As CTrendContainer = OpenTrend(s)
            Load(s, trend, m_Folder.File("notes.dat"))
            ' One message names the refused file; no answer is queued, and nothing is loaded.
            Assert.Equal("The following recording files are incorrect:" & vbCrLf & """notes.dat""" & vbCrLf & vbCrLf & "Do you want to continue anyway?", s.Messages.Single())
            Assert.Equal("0", trend.tbx_NoOfBlocks.Text)
            Assert.False(trend.btn_SaveFile.Enabled)

            ' The broken chain adds a second message and loads no block.
            Load(s, trend, m_Folder.File("chain.dat"))
            Assert.Equal(2, s.Messages.Count)
            Assert.StartsWith("The recording file is incorrect:", s.Messages(1))
            Assert.Equal("0", trend.tbx_NoOfBlocks.Text)
            Assert.False(trend.btn_SaveFile.Enabled)
        End Using
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>A records file of a_Blocks analysis blocks two seconds apart, the level rising 1 m a block.</summary>
    Private Function Recording(ByVal a_Name As String, ByVal a_Blocks As Integer) As String
        ' Writes the file and returns its path, so callers can load or compare it.
        Rising(New TrendFile().Settings(START), 1, a_Blocks).Save(m_Folder.File(a_Name))
        Return m_Folder.File(a_Name)
    End Function

    ''' <summary>Adds analysis blocks a_From to a_To: block i comes 2 i seconds after START, at level i m.</summary>
    Private Shared Function Rising(ByVal a_File As TrendFile, ByVal a_From As Integer, ByVal a_To As Integer) As TrendFile
        For i As Integer = a_From To a_To
            ' Block i comes 2i s after START with level 1000i, second argument 4 + i and third
            ' 100; block 3, for example, comes at 6 s with level 3000.
            a_File.Block(TrendFile.ID_ANALYSIS, START.AddSeconds(2 * i), TrendFile.Analysis(1000 * i, 4 + i, 100))
        Next
        Return a_File
    End Function

    Private Shared Function OpenTrend(ByVal s As DtmSession) As CTrendContainer
        ' Opens the trend through the DTM's menu caption, as a user does.
        Return CType(s.Open("Device trend"), CTrendContainer)
    End Function

    Private Shared Sub Load(ByVal s As DtmSession, ByVal a_Trend As CTrendContainer, ByVal a_File As String)
        ' The queued name answers the open dialog that the load button shows.
        s.FileNames.Enqueue(a_File)
        a_Trend.btn_LoadFile.PerformClick()
    End Sub

    Private Shared Function MenuEntry(ByVal a_Trend As CTrendContainer, ByVal a_Caption As String) As MenuItem
        ' Searches one level of submenus; Single throws if the caption is missing or appears
        ' twice.
        Return a_Trend.ctm_TrendSelection.MenuItems.Cast(Of MenuItem)().SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)()).Single(Function(m) m.Text = a_Caption)
    End Function

    ''' <summary>Clicks the view's entry in the trend menu and gives the view of type T that opened.</summary>
    Private Shared Function OpenView(Of T As Control)(ByVal a_Trend As CTrendContainer, ByVal a_Caption As String) As T
        MenuEntry(a_Trend, a_Caption).PerformClick()
        ' The view is the first control of the window's panel, found by the window's caption.
        Return CType(Windows(a_Trend).Single(Function(w) w.Text = a_Caption).pnl_TrendControl.Controls(0), T)
    End Function

    Private Shared Function Windows(ByVal a_Trend As CTrendContainer) As IEnumerable(Of CTrendItemForm)
        ' Only trend windows count; other controls in the area are left out.
        Return a_Trend.pnl_TrendArea.Controls.OfType(Of CTrendItemForm)()
    End Function

    ''' <summary>The Y values of series a_Series of the chart's first group.</summary>
    Private Shared Function Values(ByVal a_Chart As C1Chart, ByVal a_Series As Integer) As Double()
        ' Reads the Y values from group 0.
        Return Points(a_Chart.ChartGroups.Group0.ChartData.SeriesList(a_Series).Y)
    End Function

    Private Shared Function Points(ByVal a_Data As ChartDataArray) As Double()
        ' Copies every point into a plain array so that Assert.Equal can compare the sequences.
        Return Enumerable.Range(0, a_Data.Length).Select(Function(i) CDbl(a_Data(i))).ToArray()
    End Function

    ''' <summary>The error trend's rows, "flag [count of blocks where it came]", in flag order.</summary>
    Private Shared Function FlagCounts(ByVal a_View As CErrorTrend) As String()
        Dim l_Rows As ValueLabelsCollection = a_View.CErrorTrendArea1.C1Chart1.ChartArea.AxisX.ValueLabels
        ' Reads value labels 0 to LAST - 1, one for each error flag.
        Return Enumerable.Range(0, IErrorTrend.eErrorTrend.LAST).Select(Function(i) l_Rows(i).Text).ToArray()
    End Function

    ''' <summary>A mouse event with the right button at (x, y) of the chart.</summary>
    Private Shared Sub Mouse(ByVal a_Chart As C1Chart, ByVal a_Event As String, ByVal x As Integer, ByVal y As Integer)
        ' The handlers are not public, so they are called by reflection on the chart instance.
        a_Chart.GetType().GetMethod(a_Event, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a_Chart, New Object() {New MouseEventArgs(MouseButtons.Right, 1, x, y, 0)})
    End Sub

#End Region

End Class
