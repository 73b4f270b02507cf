''' <summary>The current output simulation as the DTM's menu opens it.</summary>
Public Class CurrentSimulationTests

    ''' <summary>Types into a box of the panel as a user does (the panel takes only what is typed into the focused box).</summary>
    Private Shared Sub Type(ByVal a_Box As TextBox, ByVal a_Text As String)
        ' The panel takes only text typed into the focused box, so Focus has to succeed first.
        Assert.True(a_Box.Focus())
        a_Box.Text = a_Text
    End Sub

    <Fact>
    Public Sub FixesTheLoopCurrentOnTheDeviceUntilStopped()
        Using s As New DtmSession()
            Dim panel As CCurrentSimulation = CType(s.Open("Current output simulation"), CCurrentSimulation)
            ' Start uses the value typed into the current box.
            Type(panel.tbxCurrentVal, "12.5")
            panel.btnStart.PerformClick()
            s.WaitUntil(Function() panel.btnStop.Enabled)
            ' The fixed value is shown with three decimals and two spaces before mA.
            Assert.Equal("12.500  mA", panel.lbl_FixedValue.Text)
            Assert.True(panel.pnl_CurrentState.Visible)
            Assert.Equal({"12.5", "12.5"}, {s.DeviceValue("Cmd40.FixedCurrent"), s.DeviceValue("Cmd2.LoopCurrent")})
            ' Bit value 8 of the field device status must be set while the current is fixed.
            Assert.Equal(8, CInt(s.DeviceValue("Var.FieldDeviceStatus")) And 8)

            panel.btnStop.PerformClick()
            s.WaitUntil(Function() panel.btnStart.Enabled)
            Assert.False(panel.btnStop.Enabled)
            Assert.False(panel.pnl_CurrentState.Visible)
            ' Stop sets the fixed current back to 0; the close then asks nothing, and no message
            ' is left.
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))
            Assert.True(s.Frame.GuiControl.CloseFunction())
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ACurrentOutsideTheRangeTurnsRedAndIsNotTaken()
        Using s As New DtmSession()
            Dim panel As CCurrentSimulation = CType(s.Open("Current output simulation"), CCurrentSimulation)
            ' The default output range gives 4 ... 20 mA.
            Assert.Equal("4 ... 20 mA", panel.lbl_CurrentRange.Text)
            Type(panel.tbxCurrentVal, "12")
            ' 12 mA lies halfway through 4..20, which gives process value 5.000 and track bar 500;
            ' 20 mA gives 1000 below.
            Assert.Equal({"5.000", "500"}, {panel.tbxProcessVal.Text, CStr(panel.TrackBar1.Value)})
            Type(panel.tbxCurrentVal, "25")
            ' Any current outside the range turns red, above as well as below.
            Assert.Equal(Color.Red, panel.tbxCurrentVal.ForeColor)
            Type(panel.tbxCurrentVal, "3.9")
            Assert.Equal(Color.Red, panel.tbxCurrentVal.ForeColor)
            ' The process value and the bar keep the values of the last valid entry, 12 mA.
            Assert.Equal({"5.000", "500"}, {panel.tbxProcessVal.Text, CStr(panel.TrackBar1.Value)})
            panel.btnStart.PerformClick()
            s.WaitUntil(Function() panel.btnStop.Enabled)
            ' Start takes the last valid current, 12, not the red 3.9.
            Assert.Equal("12", s.DeviceValue("Cmd40.FixedCurrent"))

            ' A process value outside its range is held at its end and turns blue.
            Type(panel.tbxProcessVal, "11")
            ' A process value of 11 is held at the end of its range, so the current shows 20.000
            ' and the bar 1000.
            Assert.Equal({"20.000", "1000"}, {panel.tbxCurrentVal.Text, CStr(panel.TrackBar1.Value)})
            Assert.Equal(Color.Blue, panel.tbxProcessVal.ForeColor)
            panel.btnStop.PerformClick()
            s.WaitUntil(Function() panel.btnStart.Enabled)

            ' Output range 1 widens the current range; output function 4 (ullage) scales the ullage pair.
            s.Frame.Dtm.Store("Output range").Value = "1"
            s.Frame.Dtm.Store("Output function").Value = "4"
            panel = CType(s.Open("Current output simulation"), CCurrentSimulation)
            ' Output range 1 widens the range to 3.8 ... 20.5 mA, so 3.9 is now valid and shown
            ' black.
            Assert.Equal("3.8 ... 20.5 mA", panel.lbl_CurrentRange.Text)
            Assert.Equal("m3", panel.lbl_ProcessUnit.Text)
            Type(panel.tbxCurrentVal, "3.9")
            Assert.Equal(Color.Black, panel.tbxCurrentVal.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineThePanelSaysTheDeviceIsNotConnectedAndCloses()
        Using s As New DtmSession(False)
            Dim panel As CCurrentSimulation = CType(s.Open("Current output simulation"), CCurrentSimulation)
            ' Offline the panel shows one not-connected message and is disabled.
            Assert.Equal({panel.Translator.GetEntry("msg_DeviceIsNotConnected")}, s.Messages)
            Assert.False(panel.Enabled)

            Assert.True(s.Frame.GuiControl.CloseFunction())
            ' Closing adds no second message.
            Assert.Single(s.Messages)
        End Using
    End Sub

End Class
