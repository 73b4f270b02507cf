' Stand-in for the HART radar level transmitter: its measurement. A slowly moving level in the
' tank, the echo spectrum, the empty spectrum, the status bytes, the loop current and the error
' log, all computed from the device's settings and its time since power-on.
Namespace Transmitter

    Partial Public Class CTransmitter

        Private Const LINES As Integer = 512               ' spectrum lines
        Private Const TICK_MS As Double = 21               ' the device's timer tick
        Private Const TEST_ITEMS As Integer = 16           ' items of the internal memory test
        Private Const LEVEL_PERIOD_S As Double = 600       ' the level rises and falls once in ten minutes

        ''' <summary>Error kinds counted in the error history: item name, event group and event name of the log.</summary>
        Private Shared ReadOnly EVENT_KINDS As String() = {"NVRAMError", "NoSignal", "NoMeasurement", "MicrowaveError",
            "VoltageLow", "EmptySpectrumInvalid", "ScanError", "TemperatureHigh", "TankBottomDetected", "CurrentTestMode",
            "MeasurementFrozen", "OverfillDetected", "EmptySpectrumRecording", "SweepLow", "MicrowaveScanError"}
        Private Shared ReadOnly EVENT_CODES As Integer() = {&H0, &H10, &H11, &H12, &H13, &H25, &H2A, &H2D, &H31, &H32,
            &H33, &H36, &H3A, &H42, &H4C}
        Private Const EVENT_READY As Integer = &H4F
        Private Const EVENT_ON As Integer = &H8000

        ' The state at the last sample
        Private m_Seconds As Double
        Private m_LevelM, m_DistanceM, m_HeightM As Double
        Private m_Reflection, m_Amplitude, m_Temperature, m_Current, m_Percent As Double
        Private m_LevelLost, m_Saturated As Boolean
        Private m_Status(5) As Byte                         ' hardware, voltage, peak error, measurement, warning, info
        Private m_FieldStatus As Byte
        Private m_LastGood As UInteger

        Private m_EventOn(EVENT_KINDS.Length - 1) As Boolean
        Private m_EventCount(EVENT_KINDS.Length - 1) As Integer
        Private m_EventTime(EVENT_KINDS.Length - 1) As Integer
        Private m_Log As New List(Of Byte())                ' entries of 8 bytes as port 131 sends them

        Private m_StoredES As Byte()                        ' the empty spectrum kept in the device's memory
        Private m_WorkES As Byte()                          ' the one in use: recorded or downloaded, not yet stored
        Private m_Blocks As Integer                         ' analysis blocks given, seeds the noise

        Private Sub PowerOn()
            Sample()
            AddLog(EVENT_READY Or EVENT_ON)
            ' The spectrum recorded at commissioning, with the tank empty.
            m_StoredES = BuildES(0, 0)
            m_WorkES = m_StoredES
        End Sub

#Region "The measurement"

        ''' <summary>Computes the measured values and status for now and logs the events that came or went.</summary>
        Private Sub Sample()
            m_Seconds = m_Clock.Elapsed.TotalSeconds
            m_HeightM = Num("Var.TankHeight") * MetresPerUnit()
            m_LevelM = m_HeightM * (0.5 + 0.3 * Math.Sin(2 * Math.PI * m_Seconds / LEVEL_PERIOD_S))
            m_DistanceM = m_HeightM - m_LevelM
            Dim l_Root As Double = Math.Sqrt(Math.Max(Num("Var.EpsilonR"), 1))
            m_Reflection = 100 * ((l_Root - 1) / (l_Root + 1)) ^ 2
            m_Amplitude = Math.Min(30000, 200 + 16000 * Math.Sqrt(m_Reflection / 100) * 10 / (10 + m_DistanceM))
            m_LevelLost = m_Amplitude < Num("Var.MinAmplitude")
            m_Temperature = 25 + 3 * Math.Sin(2 * Math.PI * m_Seconds / 1800)
            If Not m_LevelLost Then m_LastGood = Ticks()

            LoopCurrent()

            Dim l_BlockM As Double = Num("Var.BlockingDistance") * MetresPerUnit()
            Dim l_Overfill As Boolean = Flag("Var.OverfillDetection") AndAlso m_DistanceM < l_BlockM + Num("Var.OverfillThreshold") * MetresPerUnit()
            m_Status(0) = 0
            m_Status(1) = 0
            m_Status(2) = CByte(If(m_LevelLost, 1, 0) Or If(m_DistanceM < l_BlockM, 2, 0))
            m_Status(3) = CByte(If(Not Flag("Var.ESEnable"), 4, 0) Or If(m_Amplitude < 2 * Num("Var.MinAmplitude"), 8, 0) _
                Or If(m_Amplitude > Num("Var.MaxAmplitude"), 16, 0) Or If(SNR() < 10, 32, 0) _
                Or If(m_Temperature < -35, 64, 0) Or If(m_Temperature > 75, 128, 0))
            m_Status(4) = CByte(If(l_Overfill, 16, 0) Or If(m_LevelLost, 8, 0) _
                Or If(Flag("Var.TemperatureAlarm") AndAlso (m_Temperature < -20 OrElse m_Temperature > 70), 4, 0))
            m_Status(5) = CByte(If(m_LevelM < 0.02 * m_HeightM, 4, 0) Or If(m_LevelLost, 2, 0))
            m_FieldStatus = CByte(If(m_Status(2) <> 0, &H80, 0) Or If(m_FixedCurrent <> 0, 8, 0) Or If(m_Saturated, 4, 0) _
                Or If(m_LevelLost, 1, 0))
            For Each l_Byte As Byte In m_Status
                If l_Byte <> 0 Then m_FieldStatus = m_FieldStatus Or CByte(&H10)
            Next

            Dim l_Now As Boolean() = {False, m_LevelLost, m_LevelLost, False, False, Not Flag("Var.ESEnable"), False,
                m_Temperature > 75, m_LevelM < 0.02 * m_HeightM, m_FixedCurrent <> 0, m_RecordLeft >= 0, l_Overfill,
                m_RecordLeft >= 0, False, False}
            For i As Integer = 0 To EVENT_KINDS.Length - 1
                If l_Now(i) = m_EventOn(i) Then Continue For
                m_EventOn(i) = l_Now(i)
                AddLog(EVENT_CODES(i) Or If(l_Now(i), EVENT_ON, 0))
                If l_Now(i) Then
                    m_EventCount(i) += 1
                    m_EventTime(i) = CInt(m_Seconds)
                End If
            Next
        End Sub

        ''' <summary>The loop current: fixed, the error current, or the process value scaled by the output function's pair.</summary>
        Private Sub LoopCurrent()
            Dim l_Function As Integer = CInt(Num("Var.OutputFunction"))
            Dim l_Pv As Double
            Select Case l_Function
                Case 2 : l_Pv = m_DistanceM / MetresPerUnit()
                Case 3 : l_Pv = Volume()
                Case 4 : l_Pv = TableMaximum() - Volume()
                Case 5 : l_Pv = m_Reflection
                Case Else : l_Pv = m_LevelM / MetresPerUnit()
            End Select
            Dim l_Low As Double = 4, l_High As Double = 20
            If Num("Var.OutputRange") <> 0 Then
                l_Low = 3.8
                l_High = 20.5
            End If
            m_Percent = 0
            If l_Function >= 1 AndAlso l_Function < OUTPUT_FUNCTIONS.Length Then
                Dim l_4mA As Double = Num("Var." & OUTPUT_FUNCTIONS(l_Function) & "4mA")
                Dim l_20mA As Double = Num("Var." & OUTPUT_FUNCTIONS(l_Function) & "20mA")
                If l_20mA <> l_4mA Then m_Percent = 100 * (l_Pv - l_4mA) / (l_20mA - l_4mA)
            End If
            Dim l_mA As Double = 4 + 0.16 * m_Percent
            m_Saturated = l_mA < l_Low OrElse l_mA > l_High
            l_mA = Math.Min(Math.Max(l_mA, l_Low), l_High)
            If m_FixedCurrent <> 0 Then
                m_Current = m_FixedCurrent
            ElseIf m_LevelLost Then
                Select Case CInt(Num("Var.ErrorMode"))
                    Case 0 : m_Current = 3.6
                    Case 1 : m_Current = 22
                End Select                           ' 2 holds the last current
            Else
                m_Current = l_mA
            End If
        End Sub

        Private Function MetresPerUnit() As Double
            Select Case CInt(Num("Var.LengthUnit"))
                Case 44 : Return 0.3048
                Case 47 : Return 0.0254
                Case 48 : Return 0.01
                Case 49 : Return 0.001
            End Select
            Return 1
        End Function

        ''' <summary>The level converted by the conversion table (0 without a table of two points or more).</summary>
        Private Function Volume() As Double
            Dim l_Size As Integer = CInt(Num("Var.TableSize"))
            If l_Size < 2 Then Return 0
            Dim l_Level As Double = m_LevelM / MetresPerUnit()
            Dim i As Integer = 1
            Do While i < l_Size - 1 AndAlso Num("Var.TableLevel" & i) < l_Level
                i += 1
            Loop
            Dim l_L0 As Double = Num("Var.TableLevel" & (i - 1)), l_L1 As Double = Num("Var.TableLevel" & i)
            Dim l_V0 As Double = Num("Var.TableValue" & (i - 1)), l_V1 As Double = Num("Var.TableValue" & i)
            If l_L1 = l_L0 Then Return l_V1
            ' Outside the table the first or last value holds.
            Return l_V0 + (l_V1 - l_V0) * Math.Min(1, Math.Max(0, (l_Level - l_L0) / (l_L1 - l_L0)))
        End Function

        Private Function TableMaximum() As Double
            Dim l_Size As Integer = CInt(Num("Var.TableSize"))
            If l_Size < 2 Then Return 0
            Return Num("Var.TableValue" & (Math.Min(l_Size, 30) - 1))
        End Function

        ''' <summary>Litres (or kilograms, millimetres) per conversion unit, as the trend views count them.</summary>
        Private Function LitresPerUnit() As Double
            Select Case CInt(Num("Var.ConversionUnit"))
                Case 40 : Return 3.785411784
                Case 42 : Return 4.54609
                Case 43, 45, 19, 62 : Return 1000
                Case 46 : Return 158.98284
                Case 112, 130 : Return 28.3168466
                Case 44 : Return 304.8
                Case 47 : Return 25.4
                Case 48 : Return 10
                Case 64 : Return 907.18
                Case 65 : Return 1016.0469
            End Select
            Return 1
        End Function

        Private Function SNR() As Double
            Return 20 * Math.Log10(m_Amplitude / 130)
        End Function

        Private Function Gain() As Integer
            Return CInt(Math.Min(7, Math.Max(0, Math.Round(Math.Log(30000 / m_Amplitude, 2)))))
        End Function

        Private Function Ticks() As UInteger
            Return CUInt(m_Clock.Elapsed.TotalMilliseconds / TICK_MS)
        End Function

        ''' <summary>The computed values by item; Nothing for an item the device keeps as written.</summary>
        Private Function Measured(ByVal a_Item As String) As String
            Select Case a_Item
                Case "Var.Level" : Return ToText(m_LevelM / MetresPerUnit())
                Case "Var.Distance" : Return ToText(m_DistanceM / MetresPerUnit())
                Case "Var.Reflection" : Return ToText(m_Reflection)
                Case "Var.Volume" : Return ToText(Volume())
                Case "Var.Ullage" : Return ToText(TableMaximum() - Volume())
                Case "Cmd2.LoopCurrent" : Return ToText(m_Current)
                Case "Var.Temperature" : Return ToText(m_Temperature)
                Case "Var.OperatingTime" : Return CStr(CInt(Math.Floor(m_Seconds)))
                Case "Var.OperatingHours" : Return CStr(CInt(Math.Floor(m_Seconds / 3600)))
                Case "Var.SNR" : Return ToText(SNR())
                Case "Var.ActualGain" : Return CStr(Gain())
                Case "Var.EchoAmplitude" : Return CStr(CInt(m_Amplitude))
                Case "Var.GoodSpectra" : Return If(m_LevelLost, "0", "100")
                Case "Var.DielectricClass"
                    Dim l_Epsilon As Double = Num("Var.EpsilonR")
                    Return If(l_Epsilon < 1.9, "0", If(l_Epsilon < 4, "1", If(l_Epsilon < 10, "2", "3")))
                Case "Var.FieldDeviceStatus" : Return CStr(m_FieldStatus)
                Case "Var.StatusHardware" : Return CStr(m_Status(0))
                Case "Var.StatusVoltage" : Return CStr(m_Status(1))
                Case "Var.StatusPeakError" : Return CStr(m_Status(2))
                Case "Var.StatusMeasurement" : Return CStr(m_Status(3))
                Case "Var.StatusWarning" : Return CStr(m_Status(4))
                Case "Var.StatusInfo" : Return CStr(m_Status(5))
                Case "Var.SelfTestResult"
                    ' The memory test reports the converter's ROM (status bit 4) as 2 and its RAM (bit 2) as 4.
                    Return CStr(If((m_Status(0) And 4) <> 0, 2, 0) Or If((m_Status(0) And 2) <> 0, 4, 0))
            End Select
            For i As Integer = 0 To EVENT_KINDS.Length - 1
                If a_Item = "Var." & EVENT_KINDS(i) & "Count" Then Return CStr(m_EventCount(i))
                If a_Item = "Var." & EVENT_KINDS(i) & "Time" Then Return CStr(m_EventTime(i))
            Next
            Return Nothing
        End Function

#End Region

#Region "Spectra"

        ''' <summary>Millimetres per spectrum line: the 512 lines reach a quarter beyond the tank bottom.</summary>
        Private Function LineScale() As Double
            Return Math.Max(20, Math.Ceiling(m_HeightM * 1000 * 1.25 / LINES))
        End Function

        ''' <summary>
        ''' The echo spectrum: noise, the antenna's ringing, the tank bottom and, with a_Product, the
        ''' product's echo and its multiple reflection.
        ''' </summary>
        Private Function Spectrum(ByVal a_Product As Boolean, ByVal a_Noise As Double, ByVal a_Seed As Integer) As Double()
            Dim l_Lines(LINES - 1) As Double
            Dim l_Random As New Random(a_Seed)
            Dim l_Scale As Double = LineScale()
            For i As Integer = 0 To LINES - 1
                l_Lines(i) = a_Noise * (0.7 + 0.6 * l_Random.NextDouble()) + 9000 * Math.Exp(-i / 1.5)
            Next
            Dim l_Bottom As Double = m_HeightM * 1000 / l_Scale
            If a_Product Then
                Dim l_Echo As Double = m_DistanceM * 1000 / l_Scale
                Peak(l_Lines, l_Echo, m_Amplitude)
                Peak(l_Lines, 2 * l_Echo, m_Amplitude * If(Flag("Var.MultipleReflection"), 0.3, 0.15))
                Peak(l_Lines, l_Bottom, 2500 * (1 - m_Reflection / 100) * (1 - m_LevelM / Math.Max(m_HeightM, 0.001)))
            Else
                Peak(l_Lines, l_Bottom, 6000)
            End If
            Return l_Lines
        End Function

        Private Shared Sub Peak(ByVal a_Lines As Double(), ByVal a_At As Double, ByVal a_Amplitude As Double)
            For i As Integer = Math.Max(0, CInt(a_At) - 6) To Math.Min(LINES - 1, CInt(a_At) + 6)
                a_Lines(i) += a_Amplitude * Math.Exp(-(i - a_At) ^ 2 / 4.5)
            Next
        End Sub

        ''' <summary>
        ''' An empty spectrum record as port 128 gives it: 24 header bytes (total size, source, type,
        ''' recording, gain, options, range in mm, first and last distance in m, points, size), then
        ''' 512 points of 2 bytes. A partial recording (types 2 and 3) ends at a_RangeM.
        ''' </summary>
        Private Function BuildES(ByVal a_Type As Integer, ByVal a_RangeM As Double) As Byte()
            Dim l_Lines As Double() = Spectrum(False, If((a_Type And 1) = 0, 190, 120), 1000 + m_EventCount(12))
            Dim l_Partial As Boolean = (a_Type And 2) <> 0
            Dim l_Record(24 + 2 * LINES - 1) As Byte
            Dim l_Scale As Double = LineScale()
            PutU16(l_Record, 0, l_Record.Length)
            l_Record(2) = 0
            l_Record(3) = 0
            l_Record(4) = CByte(a_Type And 3)
            l_Record(5) = CByte(Gain())
            PutU16(l_Record, 6, 1)                                     ' window function 1
            PutSingle(l_Record, 8, If(l_Partial, a_RangeM, m_HeightM) * 1000)
            PutSingle(l_Record, 12, 0)
            PutSingle(l_Record, 16, LINES * l_Scale / 1000)
            PutU16(l_Record, 20, LINES)
            PutU16(l_Record, 22, 2 * LINES)
            For i As Integer = 0 To LINES - 1
                If l_Partial AndAlso i * l_Scale > a_RangeM * 1000 Then Exit For
                PutU16(l_Record, 24 + 2 * i, CInt(Math.Min(32767, l_Lines(i))))
            Next
            Return l_Record
        End Function

        ''' <summary>
        ''' One analysis block as port 130 gives it (1168 bytes): its size, the offset of the spectrum
        ''' (144), the measured values and status from byte 6, and the corrected spectrum, 512 lines of
        ''' Int16, from byte 144.
        ''' </summary>
        Private Function BuildAnalysisBlock() As Byte()
            Sample()
            m_Blocks += 1
            Dim b(1167) As Byte
            Dim l_Scale As Double = LineScale()
            Dim l_Echo As Integer = CInt(m_DistanceM * 1000 / l_Scale)
            Dim l_Bottom As Integer = CInt(m_HeightM * 1000 / l_Scale)
            Dim l_Block As Integer = CInt(Math.Ceiling(Num("Var.BlockingDistance") * MetresPerUnit() * 1000 / l_Scale))
            Dim l_Window As Integer = CInt(Num("Var.MinPlausibleWindow") * MetresPerUnit() * 1000 / l_Scale) + 2
            Dim l_Tbf As Boolean = Num("Var.MeasuringMode") <> 0
            PutU16(b, 0, b.Length)
            PutU16(b, 4, 144)
            Const N As Integer = 6
            PutSingle(b, N + 0, m_LevelM * 1000)
            PutSingle(b, N + 4, m_DistanceM * 1000)
            PutSingle(b, N + 8, m_Reflection)
            PutSingle(b, N + 12, Volume() * LitresPerUnit())
            PutSingle(b, N + 16, (TableMaximum() - Volume()) * LitresPerUnit())
            PutSingle(b, N + 20, m_Current)
            PutSingle(b, N + 24, m_Percent)
            Array.Copy(m_Status, 0, b, N + 28, 6)
            PutU32(b, N + 34, Ticks())
            b(N + 38) = CByte(If(m_LevelLost, 0, 1))
            b(N + 39) = CByte(If(Flag("Var.WriteProtection"), 1, 0))
            b(N + 40) = CByte(If(m_RecordLeft >= 0 OrElse m_TestDone >= 0, 1, 0))
            PutSingle(b, N + 42, m_DistanceM * 1000)
            PutSingle(b, N + 46, m_Reflection)
            PutU16(b, N + 52, Gain())
            PutU16(b, N + 54, CInt(Num("Var.MinAmplitude")))
            PutU16(b, N + 56, CInt(Num("Var.MinAmplitude")) \ 2)
            PutU16(b, N + 58, CInt(Num("Var.MinPeak")))
            PutU16(b, N + 60, CInt(m_Amplitude))
            PutU16(b, N + 62, l_Echo)
            PutU16(b, N + 64, CInt(m_Amplitude))
            PutU16(b, N + 66, Math.Min(65535, l_Echo * 100))
            If l_Tbf Then
                For k As Integer = 0 To 2
                    PutU16(b, N + 68 + 4 * k, 2500)
                    PutU16(b, N + 70 + 4 * k, l_Bottom)
                Next
            End If
            Dim l_Peaks As Integer(,) = {{CInt(m_Amplitude), l_Echo}, {2500, l_Bottom}, {CInt(m_Amplitude * 0.15), 2 * l_Echo}, {9000, 0}}
            For k As Integer = 0 To 3
                PutU16(b, N + 80 + 4 * k, l_Peaks(k, 0))
                PutU16(b, N + 82 + 4 * k, Math.Min(l_Peaks(k, 1), 65535))
            Next
            Dim l_Windows As Integer() = {l_Block, l_Bottom + 8, l_Echo - l_Window, l_Echo + l_Window, l_Bottom - 4, l_Bottom + 4, l_Bottom - 8, l_Bottom + 8}
            For k As Integer = 0 To 7
                PutU16(b, N + 104 + 2 * k, Math.Max(0, Math.Min(LINES - 1, l_Windows(k))))
            Next
            PutU16(b, N + 120, If(m_LevelLost, 0, 100))
            PutU16(b, N + 122, If(l_Tbf, 100, 0))
            PutSingle(b, N + 124, SNR())
            PutSingle(b, N + 128, l_Scale)
            PutU32(b, N + 132, m_LastGood)
            b(N + 136) = b(N + 40)

            Dim l_Lines As Double() = Spectrum(True, 130, m_Blocks)
            For i As Integer = 0 To LINES - 1
                Dim l_Value As Double = l_Lines(i)
                If Flag("Var.ESEnable") Then l_Value -= GetU16(m_WorkES, 24 + 2 * i)
                PutU16(b, 144 + 2 * i, CInt(Math.Min(32767, Math.Max(0, l_Value))))
            Next
            Return b
        End Function

#End Region

#Region "Empty spectrum recording"

        Private Sub StartRecording()
            m_RecordLeft = 200
            Sample()
        End Sub

        ''' <summary>-1 while the recording runs; each look at the status records 20 more spectra.</summary>
        Private Function RecordingStatus() As String
            If m_RecordLeft < 0 Then Return "0"
            m_RecordLeft = Math.Max(0, m_RecordLeft - 20)
            If m_RecordLeft > 0 Then Return "-1"
            m_WorkES = BuildES(CInt(Num("Var.SpectrumType")), Num("Var.ESPartialDistance") * MetresPerUnit())
            m_RecordLeft = -1
            Sample()
            Return "0"
        End Function

        Private Sub CancelRecording()
            m_RecordLeft = -1
            m_WorkES = m_StoredES
            Sample()
        End Sub

        Private Sub StoreES()
            m_StoredES = m_WorkES
            m_Values("Var.ESEnable") = "1"
            m_Values("Var.SpectrumType") = CStr(m_WorkES(4))
        End Sub

#End Region

#Region "Error log"

        ''' <summary>An entry: event time in ticks (UInt32 LE), event code (UInt16 LE), temperature in 1/100 degC (Int16 BE).</summary>
        Private Sub AddLog(ByVal a_Code As Integer)
            Dim l_Entry(7) As Byte
            PutU32(l_Entry, 0, Ticks())
            PutU16(l_Entry, 4, a_Code)
            Dim l_Temperature As Short = CShort(Math.Round(m_Temperature * 100))
            l_Entry(6) = CByte((l_Temperature >> 8) And &HFF)
            l_Entry(7) = CByte(l_Temperature And &HFF)
            m_Log.Add(l_Entry)
        End Sub

        ''' <summary>0 clears every record, 1 the records of earlier power cycles (this device has not been restarted).</summary>
        Private Sub ClearLog(ByVal a_Selector As Integer)
            If a_Selector = 0 Then m_Log.Clear()
        End Sub

        ''' <summary>
        ''' The error log as port 131 gives it: size (UInt16), the timer (UInt32, ticks since power-on),
        ''' revision (UInt16), then the last a_Max entries (all when 0), at most 120.
        ''' </summary>
        Private Function BuildLog(ByVal a_Max As Integer) As Byte()
            Dim l_Count As Integer = Math.Min(m_Log.Count, 120)
            If a_Max > 0 Then l_Count = Math.Min(l_Count, a_Max)
            Dim l_Data(8 + 8 * l_Count - 1) As Byte
            PutU16(l_Data, 0, l_Data.Length)
            PutU32(l_Data, 2, Ticks())
            PutU16(l_Data, 6, 1)
            For i As Integer = 0 To l_Count - 1
                Array.Copy(m_Log(m_Log.Count - l_Count + i), 0, l_Data, 8 + 8 * i, 8)
            Next
            Return l_Data
        End Function

#End Region

#Region "Bytes"

        Private Shared Sub PutU16(ByVal a_Bytes As Byte(), ByVal a_At As Integer, ByVal a_Value As Integer)
            a_Bytes(a_At) = CByte(a_Value And &HFF)
            a_Bytes(a_At + 1) = CByte((a_Value >> 8) And &HFF)
        End Sub

        Private Shared Sub PutU32(ByVal a_Bytes As Byte(), ByVal a_At As Integer, ByVal a_Value As UInteger)
            Array.Copy(BitConverter.GetBytes(a_Value), 0, a_Bytes, a_At, 4)
        End Sub

        Private Shared Sub PutSingle(ByVal a_Bytes As Byte(), ByVal a_At As Integer, ByVal a_Value As Double)
            Array.Copy(BitConverter.GetBytes(CSng(a_Value)), 0, a_Bytes, a_At, 4)
        End Sub

        Private Shared Function GetU16(ByVal a_Bytes As Byte(), ByVal a_At As Integer) As Integer
            If a_Bytes Is Nothing OrElse a_At + 1 >= a_Bytes.Length Then Return 0
            Return a_Bytes(a_At) Or (CInt(a_Bytes(a_At + 1)) << 8)
        End Function

#End Region

    End Class

End Namespace
