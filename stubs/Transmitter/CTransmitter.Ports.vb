' Stand-in for the HART radar level transmitter: its block transfer service. Command 111 opens,
' resets and closes a port, command 112 opens the port's data and moves it in telegrams. Port 128
' gives the empty spectrum, 129 takes one, 130 gives an analysis block, 131 the error log.
Namespace Transmitter

    Partial Public Class CTransmitter

        Private Const FIRST_PORT As Integer = 128
        Private m_PortOpen(3) As Boolean
        Private m_PortData As Byte()() = New Byte(3)() {}  ' what the opened port offers, or what port 129 took

        ''' <summary>
        ''' One block transfer request: a_Request is the request telegram (hex) of the command that
        ''' a_RequestItem stands for; a_Response is the response telegram. The port is the request's
        ''' first byte, so one open item can serve several ports.
        ''' </summary>
        Public Function Transfer(ByVal a_RequestItem As String, ByVal a_Request As String, ByRef a_Response As String) As Byte
            a_Response = ""
            Dim l_Request As Byte() = FromHex(a_Request)
            If a_RequestItem Is Nothing OrElse Not m_Values.ContainsKey(a_RequestItem) Then Return RC_NOT_IMPLEMENTED
            m_Values(a_RequestItem) = If(a_Request, "")
            If l_Request Is Nothing OrElse l_Request.Length < 3 Then Return RC_TOO_FEW_BYTES
            Dim l_Port As Integer = l_Request(0)
            If l_Port < FIRST_PORT OrElse l_Port > FIRST_PORT + 3 Then Return RC_INVALID_SELECTION
            Dim p As Integer = l_Port - FIRST_PORT
            Sample()

            If a_RequestItem = "Cmd111.Req" Then Return PortCommand(p, l_Request, a_Response)

            If Not m_PortOpen(p) Then Return RC_ACCESS_RESTRICTED
            If l_Request.Length < 7 Then Return RC_TOO_FEW_BYTES
            Dim l_Offset As Integer = (CInt(l_Request(5)) << 8) Or l_Request(6)
            Dim l_Header As Byte() = {l_Request(0), l_Request(1), 0, 0, 0, l_Request(5), l_Request(6)}

            If a_RequestItem.StartsWith("Cmd112.P129Write") Then
                ' The open telegram and every data telegram: the data goes to the given offset.
                If l_Port <> 129 Then Return RC_INVALID_SELECTION
                Dim l_Count As Integer = Math.Min(l_Request(2), l_Request.Length - 7)
                Dim l_Data As Byte() = If(m_PortData(p), New Byte() {})
                If l_Offset + l_Count > l_Data.Length Then Array.Resize(l_Data, l_Offset + l_Count)
                Array.Copy(l_Request, 7, l_Data, l_Offset, l_Count)
                m_PortData(p) = l_Data
                a_Response = ToHex(l_Header)
                Return RC_SUCCESS
            End If

            If a_RequestItem.EndsWith("Open") Then
                ' Command 112 opening the port's data: it is taken now and read from offset 0 on.
                Dim l_Extra As Integer = If(l_Request.Length > 7, l_Request(7), 0)
                Select Case l_Port
                    Case 128 : m_PortData(p) = CType(m_WorkES.Clone(), Byte())
                    Case 130 : m_PortData(p) = BuildAnalysisBlock()
                    Case 131 : m_PortData(p) = BuildLog(l_Extra)
                    Case Else : Return RC_INVALID_SELECTION
                End Select
                a_Response = ToHex(l_Header)
                Return RC_SUCCESS
            End If

            If a_RequestItem.StartsWith("Cmd112.Req") Then
                ' A data telegram: up to the telegram length from the offset; byte 1 of the answer is
                ' 3 on the telegram that reaches the end of the data.
                Dim l_Max As Integer = CInt(ToNumber(a_RequestItem.Substring("Cmd112.Req".Length)))
                Dim l_Data As Byte() = m_PortData(p)
                If l_Data Is Nothing OrElse l_Request(1) = 3 Then
                    l_Header(1) = l_Request(1)
                    a_Response = ToHex(l_Header)
                    Return RC_SUCCESS
                End If
                Dim l_Count As Integer = Math.Max(0, Math.Min(l_Max, l_Data.Length - l_Offset))
                l_Header(1) = CByte(If(l_Offset + l_Count >= l_Data.Length, 3, 0))
                l_Header(2) = CByte(l_Count)
                Dim l_Answer(6 + l_Count) As Byte
                Array.Copy(l_Header, l_Answer, 7)
                If l_Count > 0 Then Array.Copy(l_Data, l_Offset, l_Answer, 7, l_Count)
                a_Response = ToHex(l_Answer)
                Return RC_SUCCESS
            End If

            Return RC_NOT_IMPLEMENTED
        End Function

        ''' <summary>Command 111: 1 opens the port (10 when it is open already), 2 resets it to freshly opened, 4 closes it.</summary>
        Private Function PortCommand(ByVal p As Integer, ByVal a_Request As Byte(), ByRef a_Response As String) As Byte
            a_Response = ToHex(a_Request)
            Select Case a_Request(1)
                Case 1
                    If m_PortOpen(p) Then Return RC_PORT_OPEN
                    m_PortOpen(p) = True
                    m_PortData(p) = Nothing
                Case 2
                    m_PortOpen(p) = True
                    m_PortData(p) = Nothing
                Case 3
                Case 4
                    Dim l_Result As Byte = RC_SUCCESS
                    If p = 129 - FIRST_PORT AndAlso m_PortOpen(p) AndAlso m_PortData(p) IsNot Nothing Then l_Result = TakeES(m_PortData(p))
                    m_PortOpen(p) = False
                    m_PortData(p) = Nothing
                    Return l_Result
                Case Else
                    Return RC_INVALID_SELECTION
            End Select
            Return RC_SUCCESS
        End Function

        ''' <summary>
        ''' An empty spectrum written to port 129 becomes the one in use when it is a whole record
        ''' (its sizes agree); command Act.ESStore keeps it.
        ''' </summary>
        Private Function TakeES(ByVal a_Data As Byte()) As Byte
            If a_Data.Length < 24 Then Return RC_TOO_FEW_BYTES
            Dim l_Total As Integer = GetU16(a_Data, 0)
            Dim l_Points As Integer = GetU16(a_Data, 20)
            Dim l_Size As Integer = GetU16(a_Data, 22)
            Dim l_PerPoint As Integer = If(a_Data(3) = 0, 2, 4)
            If l_Points = 0 OrElse l_Size <> l_Points * l_PerPoint OrElse l_Total <> l_Size + 24 Then Return RC_INVALID_SELECTION
            If a_Data.Length < l_Total Then Return RC_TOO_FEW_BYTES
            m_WorkES = New Byte(l_Total - 1) {}
            Array.Copy(a_Data, m_WorkES, l_Total)
            Return RC_SUCCESS
        End Function

        Private Shared Function FromHex(ByVal a_Hex As String) As Byte()
            If a_Hex Is Nothing OrElse a_Hex.Length Mod 2 <> 0 Then Return Nothing
            Dim l_Bytes(a_Hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To l_Bytes.Length - 1
                If Not Byte.TryParse(a_Hex.Substring(2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, l_Bytes(i)) Then Return Nothing
            Next
            Return l_Bytes
        End Function

        Private Shared Function ToHex(ByVal a_Bytes As Byte()) As String
            Return BitConverter.ToString(a_Bytes).Replace("-", "")
        End Function

    End Class

End Namespace
