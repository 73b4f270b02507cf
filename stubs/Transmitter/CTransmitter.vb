' Stand-in for the HART radar level transmitter itself: its variables by communication item, the
' commands behind the DTM's functions (log-in and password, fixed current and current trim, empty
' spectrum recording, self-test, error log) and its answers with their HART response codes.
Imports System.Data

Namespace Transmitter

    ''' <summary>
    ''' The simulated transmitter. Its variables start from the defaults of the DTM's description
    ''' (table Parameter of DTMDataModel.xml, columns Item and Default); what is written is read
    ''' back. Measured values, status, spectra and the error log are computed from its state
    ''' (CTransmitter.Process.vb), the block transfer ports are in CTransmitter.Ports.vb.
    ''' The device's own access codes: supervisor 0 (keys 1 1 1 1 1 1; changeable with command
    ''' 137), service 1365 (keys 2 2 2 2 2 2), master 2730 (keys 3 3 3 3 3 3).
    ''' </summary>
    Partial Public Class CTransmitter

        Public Const RC_SUCCESS As Byte = 0
        Public Const RC_INVALID_SELECTION As Byte = 2
        Public Const RC_TOO_LARGE As Byte = 3
        Public Const RC_TOO_SMALL As Byte = 4
        Public Const RC_TOO_FEW_BYTES As Byte = 5
        Public Const RC_WRITE_PROTECTED As Byte = 7
        Public Const RC_LAST_ITEM As Byte = 8
        Public Const RC_WRONG_CURRENT_MODE As Byte = 9
        Public Const RC_PORT_OPEN As Byte = 10
        Public Const RC_ACCESS_RESTRICTED As Byte = 16
        Public Const RC_ACCESS_DENIED As Byte = 31
        Public Const RC_NOT_IMPLEMENTED As Byte = 64

        ''' <summary>Variables the device computes or was built with; a write is refused.</summary>
        Private Shared ReadOnly READ_ONLY As String() = {"Var.FwConverter", "Var.FwSensor", "Var.FwHmi", "Var.SerialNumber",
            "Var.Level", "Var.Distance", "Var.Reflection", "Var.Volume", "Var.Ullage", "Cmd2.LoopCurrent", "Var.Temperature",
            "Var.OperatingHours", "Var.OperatingTime", "Var.SNR", "Var.ActualGain", "Var.EchoAmplitude", "Var.GoodSpectra",
            "Var.DielectricClass", "Var.FieldDeviceStatus", "Var.StatusHardware", "Var.StatusVoltage", "Var.StatusPeakError",
            "Var.StatusMeasurement", "Var.StatusWarning", "Var.StatusInfo", "Var.ESRecordStatus", "Var.ESRecordCount",
            "Var.SelfTestStatus", "Var.SelfTestCount", "Var.SelfTestResult", "Var.CalibrationPointLow",
            "Var.CalibrationPointHigh", "Var.MaxTelegramLength"}

        ''' <summary>Output function code to the name of its 4/20 mA pair (Var.&lt;name&gt;4mA, ...20mA).</summary>
        Private Shared ReadOnly OUTPUT_FUNCTIONS As String() = {"", "Level", "Distance", "Conversion", "Ullage", "Reflection"}

        Private m_Values As New Dictionary(Of String, String)
        Private m_Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()

        Private m_AccessLevel As Integer
        Private m_AccessCodes As Integer() = {0, 0, 1365, 2730}
        Private m_PasswordActive As Boolean = True

        Private m_FixedCurrent As Double         ' 0 = the loop current follows the measurement
        Private m_RecordLeft As Integer = -1     ' spectra still to record, -1 = no recording
        Private m_TestDone As Integer = -1       ' self-test items done, -1 = no test running

        Public Sub New(ByVal a_DataModelFile As String)
            Dim l_Model As New DataSet
            l_Model.ReadXml(a_DataModelFile)
            For Each l_Row As DataRow In l_Model.Tables("Parameter").Rows
                Dim l_Item As String = Text(l_Row("Item"))
                If l_Item <> "" Then m_Values(l_Item) = Text(l_Row("Default"))
            Next
            PowerOn()
        End Sub

        Private Shared Function Text(ByVal a_Cell As Object) As String
            If a_Cell Is Nothing OrElse IsDBNull(a_Cell) Then Return ""
            Return CStr(a_Cell)
        End Function

#Region "Reading and writing by item"

        ''' <summary>Reads one item; returns the HART response code.</summary>
        Public Function Read(ByVal a_Item As String, ByRef a_Value As String) As Byte
            a_Value = ""
            If a_Item Is Nothing OrElse Not m_Values.ContainsKey(a_Item) Then Return RC_NOT_IMPLEMENTED
            Sample()
            Select Case a_Item
                Case "Var.ESRecordStatus"
                    a_Value = RecordingStatus()
                Case "Var.ESRecordCount"
                    a_Value = CStr(Math.Max(m_RecordLeft, 0))
                Case "Var.SelfTestStatus"
                    If m_TestDone < 0 Then Return RC_LAST_ITEM
                    If m_TestDone >= TEST_ITEMS Then
                        ' The status after the last item is no longer valid: the test is over.
                        m_TestDone = -1
                        Return RC_LAST_ITEM
                    End If
                    m_TestDone += 1
                    a_Value = "-1"
                Case "Var.SelfTestCount"
                    a_Value = CStr(Math.Max(m_TestDone, 0))
                Case "Cmd171.AccessLevel"
                    a_Value = CStr(m_AccessLevel)
                Case "Var.LowerRangeValue", "Var.UpperRangeValue"
                    Dim l_Pair As String = ScaleItem(a_Item)
                    a_Value = m_Values(If(l_Pair = "", a_Item, l_Pair))
                Case Else
                    a_Value = Measured(a_Item)
                    If a_Value Is Nothing Then a_Value = m_Values(a_Item)
            End Select
            Return RC_SUCCESS
        End Function

        ''' <summary>
        ''' Writes a group of items as one transaction: the values are taken first, then the commands
        ''' among the items run once. Returns one response code per item; a refused command keeps
        ''' the items' previous values.
        ''' </summary>
        Public Function Write(ByVal a_Items() As String, ByVal a_Values() As String) As Byte()
            Dim l_Rc(a_Items.Length - 1) As Byte
            Dim l_Old As New Dictionary(Of String, String)
            Sample()
            For i As Integer = 0 To a_Items.Length - 1
                Dim l_Item As String = a_Items(i)
                If l_Item Is Nothing OrElse Not m_Values.ContainsKey(l_Item) Then
                    l_Rc(i) = RC_NOT_IMPLEMENTED
                ElseIf Array.IndexOf(READ_ONLY, l_Item) >= 0 Then
                    l_Rc(i) = RC_ACCESS_RESTRICTED
                ElseIf Flag("Var.WriteProtection") AndAlso l_Item <> "Var.WriteProtection" _
                       AndAlso Not l_Item.StartsWith("Cmd171.") AndAlso Not l_Item.StartsWith("Cmd137.") Then
                    l_Rc(i) = RC_WRITE_PROTECTED
                Else
                    If Not l_Old.ContainsKey(l_Item) Then l_Old(l_Item) = m_Values(l_Item)
                    m_Values(l_Item) = If(a_Values(i), "")
                End If
            Next
            Dim l_Run As New List(Of String)
            For i As Integer = 0 To a_Items.Length - 1
                If l_Rc(i) <> RC_SUCCESS Then Continue For
                Dim l_Command As String = CommandOf(a_Items(i))
                If l_Run.Contains(l_Command) Then Continue For
                l_Run.Add(l_Command)
                Dim l_Result As Byte = RunCommand(a_Items(i), l_Command)
                For j As Integer = i To a_Items.Length - 1
                    If l_Rc(j) = RC_SUCCESS AndAlso CommandOf(a_Items(j)) = l_Command Then
                        l_Rc(j) = l_Result
                        If l_Result <> RC_SUCCESS Then m_Values(a_Items(j)) = l_Old(a_Items(j))
                    End If
                Next
            Next
            Sample()
            Return l_Rc
        End Function

        ''' <summary>
        ''' The command an item belongs to: the items of one HART command (e.g. Cmd171.AccessLevel
        ''' and Cmd171.Password) run it once together; every other item is its own.
        ''' </summary>
        Private Shared Function CommandOf(ByVal a_Item As String) As String
            If a_Item.StartsWith("Cmd171.") OrElse a_Item.StartsWith("Cmd137.") Then Return a_Item.Substring(0, 6)
            Return a_Item
        End Function

        Private Function RunCommand(ByVal a_Item As String, ByVal a_Command As String) As Byte
            Select Case a_Command
                Case "Cmd171"
                    Return LogIn(CInt(Num("Cmd171.AccessLevel")), CInt(Num("Cmd171.Password")))
                Case "Cmd137"
                    ' A new password: bit 15 set activates it, without it the password is deactivated.
                    If m_AccessLevel < 1 Then Return RC_ACCESS_RESTRICTED
                    Dim l_Code As Integer = (CInt(Num("Cmd137.PasswordHigh")) And &HFF) << 8 Or (CInt(Num("Cmd137.PasswordLow")) And &HFF)
                    m_PasswordActive = (l_Code And &H8000) <> 0
                    If m_PasswordActive Then m_AccessCodes(1) = l_Code And &H7FFF
                    Return RC_SUCCESS
                Case "Cmd40.FixedCurrent"
                    Dim l_mA As Double = Num(a_Item)
                    If l_mA <> 0 AndAlso l_mA < 3.6 Then Return RC_TOO_SMALL
                    If l_mA > 23 Then Return RC_TOO_LARGE
                    m_FixedCurrent = l_mA
                Case "Cmd45.MeasuredCurrent"
                    If m_FixedCurrent = 0 OrElse Math.Abs(m_FixedCurrent - Num("Var.CalibrationPointLow")) > 0.001 Then Return RC_WRONG_CURRENT_MODE
                Case "Cmd46.MeasuredCurrent"
                    If m_FixedCurrent = 0 OrElse Math.Abs(m_FixedCurrent - Num("Var.CalibrationPointHigh")) > 0.001 Then Return RC_WRONG_CURRENT_MODE
                Case "Var.LowerRangeValue", "Var.UpperRangeValue"
                    Dim l_Pair As String = ScaleItem(a_Item)
                    If l_Pair <> "" Then m_Values(l_Pair) = m_Values(a_Item)
                Case "Act.ESRecord"
                    StartRecording()
                Case "Act.ESStore"
                    If m_WorkES Is Nothing Then Return RC_ACCESS_RESTRICTED
                    StoreES()
                Case "Act.ESCancel"
                    CancelRecording()
                Case "Act.SelfTest"
                    m_TestDone = 0
                Case "Act.ErrorLogClear"
                    If m_AccessLevel < 2 Then Return RC_ACCESS_RESTRICTED
                    ClearLog(CInt(Num(a_Item)))
            End Select
            Return RC_SUCCESS
        End Function

        ''' <summary>Command 171: level 0 logs out, levels 1 to 3 need their access code.</summary>
        Private Function LogIn(ByVal a_Level As Integer, ByVal a_Code As Integer) As Byte
            If a_Level < 0 OrElse a_Level > 3 Then Return RC_INVALID_SELECTION
            If a_Level > 0 AndAlso Not (a_Level = 1 AndAlso Not m_PasswordActive) AndAlso a_Code <> m_AccessCodes(a_Level) Then
                Return RC_ACCESS_DENIED
            End If
            m_AccessLevel = a_Level
            Return RC_SUCCESS
        End Function

        ''' <summary>The 4 or 20 mA item of the selected output function behind the range values.</summary>
        Private Function ScaleItem(ByVal a_Item As String) As String
            Dim l_Function As Integer = CInt(Num("Var.OutputFunction"))
            If l_Function < 1 OrElse l_Function >= OUTPUT_FUNCTIONS.Length Then Return ""
            Return "Var." & OUTPUT_FUNCTIONS(l_Function) & If(a_Item = "Var.LowerRangeValue", "4mA", "20mA")
        End Function

        ''' <summary>
        ''' The items of the device's parameters, for a complete upload (all) or download (the writable
        ''' ones); the state of a running recording or self-test is left out, since reading it moves it on.
        ''' </summary>
        Public Function DeviceValues(ByVal a_WritableOnly As Boolean) As String()
            Dim l_Items As New List(Of String)
            For Each l_Item As String In m_Values.Keys
                If Not (l_Item.StartsWith("Var.") OrElse l_Item.StartsWith("Cmd2.") OrElse l_Item.StartsWith("Cmd40.") _
                        OrElse l_Item.StartsWith("Cmd45.") OrElse l_Item.StartsWith("Cmd46.")) Then Continue For
                If l_Item.StartsWith("Var.ESRecord") OrElse l_Item.StartsWith("Var.SelfTest") Then Continue For
                If a_WritableOnly AndAlso (Array.IndexOf(READ_ONLY, l_Item) >= 0 OrElse l_Item.StartsWith("Cmd")) Then Continue For
                l_Items.Add(l_Item)
            Next
            Return l_Items.ToArray()
        End Function

        ''' <summary>The HART field device status byte sent with every answer.</summary>
        Public ReadOnly Property FieldDeviceStatus() As Byte
            Get
                Return m_FieldStatus
            End Get
        End Property

        ''' <summary>
        ''' Whether an answer with this response code completes the transaction (0; 10 when a port
        ''' is opened twice; 31 when a log-in is refused) rather than failing it.
        ''' </summary>
        Public Shared Function IsCompleted(ByVal a_Rc As Byte) As Boolean
            Return a_Rc = RC_SUCCESS OrElse a_Rc = RC_PORT_OPEN OrElse a_Rc = RC_ACCESS_DENIED
        End Function

        Public Shared Function ResponseText(ByVal a_Rc As Byte) As String
            Select Case a_Rc
                Case RC_SUCCESS : Return "Success"
                Case RC_INVALID_SELECTION : Return "Invalid selection"
                Case RC_TOO_LARGE : Return "Passed parameter too large"
                Case RC_TOO_SMALL : Return "Passed parameter too small"
                Case RC_TOO_FEW_BYTES : Return "Too few data bytes received"
                Case RC_WRITE_PROTECTED : Return "In write protect mode"
                Case RC_LAST_ITEM : Return "No further item"
                Case RC_WRONG_CURRENT_MODE : Return "Loop current not in the proper mode"
                Case RC_PORT_OPEN : Return "Port already open"
                Case RC_ACCESS_RESTRICTED : Return "Access restricted"
                Case RC_ACCESS_DENIED : Return "Access denied"
                Case RC_NOT_IMPLEMENTED : Return "Command not implemented"
            End Select
            Return "Response code " & a_Rc
        End Function

#End Region

#Region "Numbers"

        Private Function Num(ByVal a_Item As String) As Double
            Dim l_Text As String = Nothing
            If Not m_Values.TryGetValue(a_Item, l_Text) Then Return 0
            Return ToNumber(l_Text)
        End Function

        Private Function Flag(ByVal a_Item As String) As Boolean
            Return Num(a_Item) <> 0
        End Function

        ''' <summary>A number written with "." or "," as decimal separator; 0 when it is none.</summary>
        Private Shared Function ToNumber(ByVal a_Text As String) As Double
            Dim l_Number As Double
            If a_Text Is Nothing Then Return 0
            If Double.TryParse(a_Text.Trim().Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, l_Number) Then Return l_Number
            Return 0
        End Function

        Private Shared Function ToText(ByVal a_Number As Double) As String
            Return Math.Round(a_Number, 4).ToString("0.####", CultureInfo.InvariantCulture)
        End Function

#End Region

    End Class

End Namespace
