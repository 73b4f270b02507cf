''' <summary>The calibration point panel as the DTM's menu opens it (4 mA and 20 mA entries), online with the simulated transmitter.</summary>
Public Class CalibrationPointTests

    <Fact>
    Public Sub SavesTheMeasuredValueWhileTheOutputIsFixedAt4mA()
        ' DtmSession() without False opens online, and the device values read below need that.
        Using s As New DtmSession()
            ' The menu caption selects the 4 mA entry of the panel.
            Dim panel As CCalibrationPoint = CType(s.Open("Calibration point 4 mA"), CCalibrationPoint)
            panel.btnSetCalMode.PerformClick()
            ' The store button becomes enabled only once the calibration mode is set, so the test
            ' waits for it before reading the device.
            s.WaitUntil(Function() panel.btnStoreValue.Enabled)
            ' While the mode is active, the loop current read back is the fixed 4 mA.
            Assert.Equal("4", s.DeviceValue("Cmd2.LoopCurrent"))

            ' Row 2 of the panel holds the box for the measured value.
            DtmSession.Row(panel, 2).TextBox1.Text = "4.05"
            panel.btnStoreValue.PerformClick()
            s.WaitUntil(Function() panel.btnStoreValue.Enabled)
            ' The typed 4.05 reaches command 45 unchanged.
            Assert.Equal("4.05", s.DeviceValue("Cmd45.MeasuredCurrent"))

            panel.btnExitCal.PerformClick()
            s.WaitUntil(Function() panel.btnSetCalMode.Enabled)
            ' Exiting calibration shows exactly one message and sets the fixed current back to 0.
            Assert.Equal({panel.Translator.GetEntry("msg_CalibrationModeIsOff")}, s.Messages)
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))
        End Using
    End Sub

    <Fact>
    Public Sub StepsGoInOrderActivateSaveExit()
        Using s As New DtmSession()
            Dim panel As CCalibrationPoint = CType(s.Open("Calibration point 20 mA"), CCalibrationPoint)
            ' At the start only activation is possible, and the value row stays hidden until the
            ' mode is set.
            Assert.Equal({True, False, False}, {panel.btnSetCalMode.Enabled, panel.btnStoreValue.Enabled, panel.btnExitCal.Enabled})
            Assert.False(DtmSession.Row(panel, 2).Visible)

            ' The device refuses the fixed current while it is write protected: the panel stays at its start.
            s.Device.Write({"Var.WriteProtection"}, {"1"})
            ' The write-protected device refuses: one failure message, and the buttons stay as
            ' they were at the start.
            panel.btnSetCalMode.PerformClick()
            s.WaitUntil(Function() s.Messages.Count = 1)
            Assert.Equal(panel.Translator.GetEntry("msg_CalibrationModeSetFailed"), s.Messages(0))
            Assert.Equal({True, False, False}, {panel.btnSetCalMode.Enabled, panel.btnStoreValue.Enabled, panel.btnExitCal.Enabled})

            s.Device.Write({"Var.WriteProtection"}, {"0"})
            panel.btnSetCalMode.PerformClick()
            s.WaitUntil(Function() panel.btnStoreValue.Enabled)
            ' The 20 mA entry fixes 20 on command 40; storing becomes possible and the row is
            ' shown.
            Assert.Equal("20", s.DeviceValue("Cmd40.FixedCurrent"))
            Assert.Equal({False, True, True}, {panel.btnSetCalMode.Enabled, panel.btnStoreValue.Enabled, panel.btnExitCal.Enabled})
            Assert.True(DtmSession.Row(panel, 2).Visible)

            ' A value outside the parameter's range is flagged invalid by the DTM and not saved.
            DtmSession.Row(panel, 2).TextBox1.Text = "21"
            ' The range check runs at once, with no wait: 21 gives the invalid message and command
            ' 46 still reads 20.
            panel.btnStoreValue.PerformClick()
            Assert.Equal(panel.Translator.GetEntry("msg_ParameterIsInvalid"), s.Messages(1))
            Assert.Equal("20", s.DeviceValue("Cmd46.MeasuredCurrent"))

            ' Closing during calibration asks; No keeps the panel open.
            s.Answers.Enqueue(DialogResult.No)
            ' The queued No answers the question about calibration in progress, so CloseFunction
            ' returns False and the panel stays open.
            Assert.False(s.Frame.GuiControl.CloseFunction())
            Assert.Equal(panel.Translator.GetEntry("msg_CurrentCalibrationInProgress"), s.Messages(2))

            DtmSession.Row(panel, 2).TextBox1.Text = "19.95"
            panel.btnStoreValue.PerformClick()
            ' After a valid value the test waits for the exit button, not the store button.
            s.WaitUntil(Function() panel.btnExitCal.Enabled)
            Assert.Equal("19.95", s.DeviceValue("Cmd46.MeasuredCurrent"))
            panel.btnExitCal.PerformClick()
            s.WaitUntil(Function() panel.btnSetCalMode.Enabled)
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))
            ' After exiting, the close goes through.
            Assert.True(s.Frame.GuiControl.CloseFunction())
        End Using
    End Sub

End Class
