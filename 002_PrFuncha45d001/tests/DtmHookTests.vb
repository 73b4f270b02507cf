Imports Transmitter

''' <summary>
''' The DTM calls the framework functions its description names: while connecting, after a read,
''' before a write, on a change of a parameter, and for ranges.
''' </summary>
Public Class DtmHookTests

    Private Shared Function Text(ByVal s As DtmSession, ByVal a_Key As String) As String
        Return CExtraction.GetTranslatedString(s.Frame.Dtm.Environment, "PrFunc_ha45d001", a_Key)
    End Function

    ''' <summary>Argument a_Index of the description's hook a_Hook, a constant text.</summary>
    Private Shared Function HookText(ByVal s As DtmSession, ByVal a_Hook As String, ByVal a_Index As Integer) As String
        Return s.Frame.Dtm.Description.Hooks.Find(Function(h) h.Name = a_Hook).Arguments(a_Index).Value
    End Function

    Private Shared Function Connection(ByVal s As DtmSession) As ICommunication
        Return s.Frame.Dtm.Environment.Communication
    End Function

    ''' <summary>Connects and lets the connect run to its end; whether the DTM is online then.</summary>
    Private Shared Function Connect(ByVal s As DtmSession) As Boolean
        s.Connect()
        Return Connection(s) IsNot Nothing
    End Function

    ''' <summary>Reads the items through the DTM's connection, as a function does, and waits for the answers.</summary>
    Private Shared Sub Read(ByVal s As DtmSession, ByVal ParamArray a_Items() As String)
        Dim l_Left As New List(Of String)(a_Items)
        Dim l_Answered As IKS.DTM.PrivateFunctions.ICommunication.ReadAsyncEventEventHandler = Sub(e) l_Left.Remove(e.Item)
        AddHandler Connection(s).ReadAsyncEvent, l_Answered
        Connection(s).readAsyncGroup(a_Items)
        s.WaitUntil(Function() l_Left.Count = 0)
        RemoveHandler Connection(s).ReadAsyncEvent, l_Answered
    End Sub

    ''' <summary>Writes the items through the DTM's connection, as a function does; each item's response code.</summary>
    Private Shared Function Write(ByVal s As DtmSession, ByVal a_Items() As String, ByVal a_Values() As String) As Dictionary(Of String, Byte)
        Dim l_Codes As New Dictionary(Of String, Byte)
        Dim l_Written As IKS.DTM.PrivateFunctions.ICommunication.WriteAsyncEventEventHandler = Sub(e) l_Codes(e.Item) = e.ResponseCode(0)
        Dim l_Failed As IKS.DTM.PrivateFunctions.ICommunication.ErrorAsyncEventEventHandler = Sub(e) l_Codes(e.Item) = e.ResponseCode(0)
        AddHandler Connection(s).WriteAsyncEvent, l_Written
        AddHandler Connection(s).ErrorAsyncEvent, l_Failed
        Connection(s).writeAsyncGroup(a_Items, a_Values)
        s.WaitUntil(Function() l_Codes.Count = a_Items.Length)
        RemoveHandler Connection(s).WriteAsyncEvent, l_Written
        RemoveHandler Connection(s).ErrorAsyncEvent, l_Failed
        Return l_Codes
    End Function

    <Fact>
    Public Sub ConnectingToATransmitterOfAnotherDeviceTypeIsRefused()
        Using s As New DtmSession(False)
            s.Device.Write({"Var.DeviceType"}, {"2"})
            Assert.False(Connect(s))
            Assert.Equal({Text(s, "msg_InvalidDeviceType")}, s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TheConnectChecksRefuseLocalControlAnUnreadDeviceAndAProtectionSetElsewhere()
        Using s As New DtmSession(False)
            s.Device.Write({"Var.LocalControl"}, {"1"})
            Assert.False(Connect(s))
            Assert.Equal({Text(s, "msg_DeviceUnderLocalControl")}, s.Messages)
            s.Device.Write({"Var.LocalControl"}, {"0"})

            ' The read-once question: No stays offline, Yes connects and marks the device data read.
            s.Messages.Clear()
            s.Frame.Dtm.Store("Device data read").Value = ""
            s.Answers.Enqueue(DialogResult.No)
            Assert.False(Connect(s))
            s.Answers.Enqueue(DialogResult.Yes)
            Assert.True(Connect(s))
            Assert.Equal({Text(s, "msg_DeviceConfigNotRead"), Text(s, "msg_DeviceConfigNotRead")}, s.Messages)
            Assert.Equal("DATA_READ", s.Stored("Device data read"))
            Assert.Equal("1", s.Stored("Write protection mode"))
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE Or TTreeItemFlags.ITF_EDITABLE, s.Frame.Dtm.Store("Device parameters").TreeItemFlags)

            ' Write protection set at the device refuses the connect; set through this DTM, it does not.
            s.Frame.Disconnect()
            s.Messages.Clear()
            s.Device.Write({"Var.WriteProtection"}, {"1"})
            Assert.False(Connect(s))
            Assert.Equal({Text(s, "msg_DeviceIsWriteProtected")}, s.Messages)
            s.Device.Write({"Var.WriteProtection"}, {"0"})
            Assert.True(Connect(s))
            s.Answers.Enqueue(DialogResult.Yes)
            Assert.Equal(CTransmitter.RC_SUCCESS, Write(s, {"Var.WriteProtection"}, {"1"})("Var.WriteProtection"))
            Assert.Equal("1", s.Stored("Write protection set here"))
            s.Frame.Disconnect()
            Assert.True(Connect(s))
            Assert.Equal({Text(s, "msg_DeviceIsWriteProtected"), HookText(s, "Confirm the write protection", 1)}, s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AWriteAboveTheUsersLevelIsRefused()
        Using s As New DtmSession()
            s.Frame.Dtm.Environment.UserLevel = 2
            Dim simulation As CCurrentSimulation = CType(s.Open("Current output simulation"), CCurrentSimulation)
            simulation.btnStart.PerformClick()
            s.WaitUntil(Function() s.Messages.Count = 2)
            Assert.Equal(HookText(s, "Fixed current write permission", 3), s.Messages(0))
            Assert.EndsWith(CTransmitter.ResponseText(CTransmitter.RC_WRITE_PROTECTED), s.Messages(1))
            Assert.Equal("0", s.DeviceValue("Cmd40.FixedCurrent"))

            ' At level 1 the item's level (1) is enough.
            s.Frame.Dtm.Environment.UserLevel = 1
            simulation.btnStart.PerformClick()
            s.WaitUntil(Function() s.DeviceValue("Cmd40.FixedCurrent") = "4")
            Assert.Equal(2, s.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedItemsOfAWriteAreNotSentAndTheOthersAre()
        Using s As New DtmSession()
            ' Table size 2: level 1 is inside the table, level 5 is not.
            Dim codes = Write(s, {"Var.TableLevel1", "Var.TableLevel5"}, {"7", "9"})
            Assert.Equal(CTransmitter.RC_SUCCESS, codes("Var.TableLevel1"))
            Assert.Equal(CTransmitter.RC_WRITE_PROTECTED, codes("Var.TableLevel5"))
            Assert.Equal("7", s.DeviceValue("Var.TableLevel1"))
            Assert.Equal("0", s.DeviceValue("Var.TableLevel5"))

            ' The write protection is asked for first; No refuses it.
            s.Answers.Enqueue(DialogResult.No)
            Assert.Equal(CTransmitter.RC_WRITE_PROTECTED, Write(s, {"Var.WriteProtection"}, {"1"})("Var.WriteProtection"))
            Assert.Equal("0", s.DeviceValue("Var.WriteProtection"))
            Assert.Equal("0", s.Stored("Write protection set here"))
        End Using
    End Sub

    <Fact>
    Public Sub ARangeComputedByGetRange_BDLimitsWhatAFunctionAccepts()
        Using s As New DtmSession(False)
            s.Frame.Dtm.Store("Blocking distance").Value = "2"
            Dim opened As IExternGUIControl = s.Open("Installation setup")
            Dim nextButton = DtmSession.Button(opened, "Next")
            nextButton.PerformClick()
            Dim height = Function() DtmSession.Row(opened, 1)

            height().TextBox1.Text = "1.5"
            Assert.Equal("2..30", s.Frame.Dtm.Store("Tank height").Range)
            Assert.True(height().PrmInvalid)
            nextButton.PerformClick()
            Assert.Equal({Text(s, "msg_InvalidParameter")}, s.Messages)

            ' With overfill detection the blocking distance no longer bounds the tank height.
            s.Frame.Dtm.Store("Overfill detection").Value = "1"
            height().TextBox1.Text = "1.6"
            Assert.Equal("0..30", s.Frame.Dtm.Store("Tank height").Range)
            Assert.False(height().PrmInvalid)
        End Using
    End Sub

    <Fact>
    Public Sub AUnitChangeConvertsTheValues()
        Using s As New DtmSession()
            ' The device's unit changes to ft; the threshold read since is already in ft.
            s.Device.Write({"Var.LengthUnit"}, {"44"})
            Read(s, "Var.OverfillThreshold", "Var.LengthUnit")
            Assert.Equal("44", s.Stored("Previous length unit"))
            Assert.Equal("44", s.Stored("Synchronized length unit"))
            Assert.Equal("0", s.Stored("Unit conversion mask"))
            Assert.Equal("0.5", s.Stored("Overfill detection threshold"))
            Assert.Equal(0.2 / 0.3048, CDbl(s.Stored("Minimum plausible window")), 9)
            Assert.Equal(10 / 0.3048, CDbl(s.Stored("Tank height")), 9)
            Assert.Equal(10 / 0.3048, CDbl(s.Stored("L_1")), 9)

            ' The conversion unit: the table values follow, the range values only with a conversion output.
            s.Device.Write({"Var.ConversionUnit"}, {"41"})
            Read(s, "Var.ConversionUnit")
            Assert.Equal("100000", s.Stored("V_1"))
            Assert.Equal("10", s.Stored("Upper range value"))
            s.Frame.Dtm.Store("Output function").Value = "3"
            s.Device.Write({"Var.ConversionUnit"}, {"43"})
            Read(s, "Var.ConversionUnit")
            Assert.Equal("100", s.Stored("V_1"))
            Assert.Equal("0.01", s.Stored("Upper range value"))
        End Using
    End Sub

    <Fact>
    Public Sub WhatHooksChangeReachesTheStoreAndTheOpenFunction()
        Using s As New DtmSession()
            Dim opened As IExternGUIControl = s.Open("Empty spectrum setup")
            s.Device.Write({"Var.PipeEnable", "Var.BlockingDistance", "Var.Tag", "Var.TableSize"}, {"1", "0.1", "tank02", "1"})
            Read(s, "Var.PipeEnable", "Var.BlockingDistance", "Var.Tag", "Var.TableSize")

            Dim held() As IFunctionArgument = Array.ConvertAll(New Object(60) {}, Function(o) CType(New CFunctionArgument, IFunctionArgument))
            opened.UpdateDataFromExternalControl(held, s.Frame.Dtm.Environment)
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE, s.Frame.Dtm.Store("Pipe diameter").TreeItemFlags And TTreeItemFlags.ITF_VISIBLE)
            Assert.Equal(TTreeItemFlags.ITF_VISIBLE, held(17).TreeItemFlags And TTreeItemFlags.ITF_VISIBLE)
            ' The blocking distance is raised to its minimum, after a warning.
            Assert.Equal({Text(s, "msg_BD_SetToNearestValue")}, s.Messages)
            Assert.Equal("0.2", s.Stored("Blocking distance"))
            Assert.Equal("0.2", held(22).Value)
            Assert.Equal("TANK02", s.Stored("Tag"))

            ' A table of one point offers no conversion output functions.
            Assert.Equal("1,2,5", s.Frame.Dtm.Store("Output function").Range)
            opened = s.Open("Installation setup")
            DtmSession.Button(opened, "Next").PerformClick()
            DtmSession.Button(opened, "Next").PerformClick()
            Assert.Equal(3, DtmSession.Row(opened, 3).ComboBox1.Items.Count)
        End Using
    End Sub

End Class
