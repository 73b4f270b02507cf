' Helpers that the function framework calls with a positional array of IFunctionArgument entries
' and an IAppEnvironment. They set bits, build filtered argument arrays for
' CUnitConversion.DoUnitConversion, show yes/no and warning prompts, normalise numeric text,
' format seconds as durations and reduce status flags to a single code. Each function reads and
' writes entries at fixed indexes, so the caller must supply arguments in exactly the expected
' order and count. The three conversion wrappers return False without converting if building the
' array throws, for example on a short argument array; otherwise they return the conversion's own
' result. GetFormattedValue depends on SetDecimalSeparator rewriting its string ByRef before
' parsing.
Imports System.Globalization
Imports JALDETO.Conversion
Imports MIDETRA.DTM.PrivateFunctions
Imports IXRIRIO.CommonTools2

Namespace Functions
''' <summary>
''' Holds only Shared helpers except ConvertSecondToDate, which is an instance member, so most calls
''' need no instance.
''' </summary>
Public Class CUtils


#Region "Declaration"
#End Region

#Region "Public Functions"

    ' set the bit at index a_index in the integer a_value ...
    Public Shared Function SetBitToPrm(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' ORs in a single bit without clearing the others, so repeated calls accumulate bits. For
        ' example, value 5 with index 1 gives 5 Or 2 = 7. VB masks an Integer shift count to its
        ' low five bits, so index 33 sets bit 1.
        a_args(0).IntValue = a_args(0).IntValue Or (CInt(1) << a_args(1).IntValue)
        Return True
    End Function

    ' test - command 125 - synchronize units for all command 125 subtypes
    Public Shared Function SynchronizeUnits(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' The first three arguments always pass through. Each later argument a_args(i + 4) is kept
        ' only when bit i of the mask in a_args(3) is clear, and the mask itself is never passed
        ' on.
        Dim l_args() As IFunctionArgument
        Dim l_index As Integer
        Dim l_parameters As Integer
        Dim l_newIndex As Integer
        Try
            ReDim l_args(2)
            l_args(0) = a_args(0)
            l_args(1) = a_args(1)
            l_args(2) = a_args(2)

            l_parameters = a_args(3).IntValue
            l_newIndex = 0
            ' Upper bound is a_args.Length - 5, so bit i maps to a_args(i + 4). With a_args of
            ' length 4 the loop body never runs and only the three fixed arguments reach the
            ' conversion.
            For l_index = 0 To a_args.Length - 5
                If ((l_parameters And (CInt(1) << l_index)) = 0) Then
                    ' The upper bound becomes the old length, so the array grows by exactly one
                    ' slot before the kept argument is stored. Example: seven arguments and mask 2
                    ' (binary 010) keep a_args(4) and a_args(6), giving l_args = a0, a1, a2, a4,
                    ' a6.
                    ReDim Preserve l_args(l_args.Length)
                    l_args(l_newIndex + 3) = a_args(l_index + 4)
                    l_newIndex = l_newIndex + 1
                End If
            Next l_index
            ' The mask is cleared before the conversion runs, so the next call includes every
            ' argument unless the caller sets bits again.
            a_args(3).IntValue = 0

        Catch exc As Exception
            Return False
        End Try

        Return CUnitConversion.DoUnitConversion(l_args, a_env)
    End Function

    Public Shared Function DoUnitConversionIfFunctionConv(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_argsWithoutFunctionConvFactor() As IFunctionArgument

        Try
            ' VB's Or here is the non-short-circuit boolean form, so all five comparisons are
            ' evaluated. a_args(5) selects the layout and is never copied into the new array.
            If (a_args(5).DoubleValue = 3 Or a_args(5).DoubleValue = 4 Or a_args(5).DoubleValue = 8 Or a_args(5).DoubleValue = 9 Or a_args(5).DoubleValue = 10) Then
                ' For selector values 3, 4, 8, 9 or 10, the array has 35 entries: a_args(0..4)
                ' followed by a_args(6..35), with only a_args(5) dropped.
                ReDim l_argsWithoutFunctionConvFactor(34)
                l_argsWithoutFunctionConvFactor(0) = a_args(0)
                l_argsWithoutFunctionConvFactor(1) = a_args(1)
                l_argsWithoutFunctionConvFactor(2) = a_args(2)
                l_argsWithoutFunctionConvFactor(3) = a_args(3)
                l_argsWithoutFunctionConvFactor(4) = a_args(4)

                l_argsWithoutFunctionConvFactor(5) = a_args(6)
                l_argsWithoutFunctionConvFactor(6) = a_args(7)
                l_argsWithoutFunctionConvFactor(7) = a_args(8)
                l_argsWithoutFunctionConvFactor(8) = a_args(9)
                l_argsWithoutFunctionConvFactor(9) = a_args(10)
                l_argsWithoutFunctionConvFactor(10) = a_args(11)
                l_argsWithoutFunctionConvFactor(11) = a_args(12)
                l_argsWithoutFunctionConvFactor(12) = a_args(13)
                l_argsWithoutFunctionConvFactor(13) = a_args(14)
                l_argsWithoutFunctionConvFactor(14) = a_args(15)
                l_argsWithoutFunctionConvFactor(15) = a_args(16)
                l_argsWithoutFunctionConvFactor(16) = a_args(17)
                l_argsWithoutFunctionConvFactor(17) = a_args(18)
                l_argsWithoutFunctionConvFactor(18) = a_args(19)
                l_argsWithoutFunctionConvFactor(19) = a_args(20)
                l_argsWithoutFunctionConvFactor(20) = a_args(21)
                l_argsWithoutFunctionConvFactor(21) = a_args(22)
                l_argsWithoutFunctionConvFactor(22) = a_args(23)
                l_argsWithoutFunctionConvFactor(23) = a_args(24)
                l_argsWithoutFunctionConvFactor(24) = a_args(25)
                l_argsWithoutFunctionConvFactor(25) = a_args(26)
                l_argsWithoutFunctionConvFactor(26) = a_args(27)
                l_argsWithoutFunctionConvFactor(27) = a_args(28)
                l_argsWithoutFunctionConvFactor(28) = a_args(29)
                l_argsWithoutFunctionConvFactor(29) = a_args(30)
                l_argsWithoutFunctionConvFactor(30) = a_args(31)
                l_argsWithoutFunctionConvFactor(31) = a_args(32)
                l_argsWithoutFunctionConvFactor(32) = a_args(33)
                l_argsWithoutFunctionConvFactor(33) = a_args(34)
                l_argsWithoutFunctionConvFactor(34) = a_args(35)
            Else
                ' For any other selector value, the array has 33 entries: a_args(0..2) followed by
                ' a_args(6..35), so a_args(3), a_args(4) and a_args(5) are all dropped. Either
                ' branch needs at least 36 incoming arguments, or the index error is caught and
                ' False is returned.
                ReDim l_argsWithoutFunctionConvFactor(32)
                l_argsWithoutFunctionConvFactor(0) = a_args(0)
                l_argsWithoutFunctionConvFactor(1) = a_args(1)
                l_argsWithoutFunctionConvFactor(2) = a_args(2)

                l_argsWithoutFunctionConvFactor(3) = a_args(6)
                l_argsWithoutFunctionConvFactor(4) = a_args(7)
                l_argsWithoutFunctionConvFactor(5) = a_args(8)
                l_argsWithoutFunctionConvFactor(6) = a_args(9)
                l_argsWithoutFunctionConvFactor(7) = a_args(10)
                l_argsWithoutFunctionConvFactor(8) = a_args(11)
                l_argsWithoutFunctionConvFactor(9) = a_args(12)
                l_argsWithoutFunctionConvFactor(10) = a_args(13)
                l_argsWithoutFunctionConvFactor(11) = a_args(14)
                l_argsWithoutFunctionConvFactor(12) = a_args(15)
                l_argsWithoutFunctionConvFactor(13) = a_args(16)
                l_argsWithoutFunctionConvFactor(14) = a_args(17)
                l_argsWithoutFunctionConvFactor(15) = a_args(18)
                l_argsWithoutFunctionConvFactor(16) = a_args(19)
                l_argsWithoutFunctionConvFactor(17) = a_args(20)
                l_argsWithoutFunctionConvFactor(18) = a_args(21)
                l_argsWithoutFunctionConvFactor(19) = a_args(22)
                l_argsWithoutFunctionConvFactor(20) = a_args(23)
                l_argsWithoutFunctionConvFactor(21) = a_args(24)
                l_argsWithoutFunctionConvFactor(22) = a_args(25)
                l_argsWithoutFunctionConvFactor(23) = a_args(26)
                l_argsWithoutFunctionConvFactor(24) = a_args(27)
                l_argsWithoutFunctionConvFactor(25) = a_args(28)
                l_argsWithoutFunctionConvFactor(26) = a_args(29)
                l_argsWithoutFunctionConvFactor(27) = a_args(30)
                l_argsWithoutFunctionConvFactor(28) = a_args(31)
                l_argsWithoutFunctionConvFactor(29) = a_args(32)
                l_argsWithoutFunctionConvFactor(30) = a_args(33)
                l_argsWithoutFunctionConvFactor(31) = a_args(34)
                l_argsWithoutFunctionConvFactor(32) = a_args(35)

            End If
        Catch exc As Exception
            Return False
        End Try

        Return CUnitConversion.DoUnitConversion(l_argsWithoutFunctionConvFactor, a_env)

    End Function

    Public Shared Function DoLengthUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Dim l_argsWithoutDeviceType() As IFunctionArgument

        Try
            ' a_args(63) picks the layout and is never forwarded, so the caller must supply at
            ' least 64 arguments.
            If (a_args(63).DoubleValue = 3 Or _
                a_args(63).DoubleValue = 4 Or _
                a_args(63).DoubleValue = 5) Then
                ' For selector 3, 4 or 5, the array has 61 entries: a_args(0..2) then
                ' a_args(5..62), dropping a_args(3) and a_args(4) as well as the selector.
                ReDim l_argsWithoutDeviceType(60)
                l_argsWithoutDeviceType(0) = a_args(0)
                l_argsWithoutDeviceType(1) = a_args(1)
                l_argsWithoutDeviceType(2) = a_args(2)

                l_argsWithoutDeviceType(3) = a_args(5)
                l_argsWithoutDeviceType(4) = a_args(6)
                l_argsWithoutDeviceType(5) = a_args(7)
                l_argsWithoutDeviceType(6) = a_args(8)
                l_argsWithoutDeviceType(7) = a_args(9)
                l_argsWithoutDeviceType(8) = a_args(10)
                l_argsWithoutDeviceType(9) = a_args(11)
                l_argsWithoutDeviceType(10) = a_args(12)
                l_argsWithoutDeviceType(11) = a_args(13)
                l_argsWithoutDeviceType(12) = a_args(14)
                l_argsWithoutDeviceType(13) = a_args(15)
                l_argsWithoutDeviceType(14) = a_args(16)
                l_argsWithoutDeviceType(15) = a_args(17)
                l_argsWithoutDeviceType(16) = a_args(18)
                l_argsWithoutDeviceType(17) = a_args(19)
                l_argsWithoutDeviceType(18) = a_args(20)
                l_argsWithoutDeviceType(19) = a_args(21)
                l_argsWithoutDeviceType(20) = a_args(22)
                l_argsWithoutDeviceType(21) = a_args(23)
                l_argsWithoutDeviceType(22) = a_args(24)
                l_argsWithoutDeviceType(23) = a_args(25)
                l_argsWithoutDeviceType(24) = a_args(26)
                l_argsWithoutDeviceType(25) = a_args(27)
                l_argsWithoutDeviceType(26) = a_args(28)
                l_argsWithoutDeviceType(27) = a_args(29)
                l_argsWithoutDeviceType(28) = a_args(30)
                l_argsWithoutDeviceType(29) = a_args(31)
                l_argsWithoutDeviceType(30) = a_args(32)
                l_argsWithoutDeviceType(31) = a_args(33)
                l_argsWithoutDeviceType(32) = a_args(34)
                l_argsWithoutDeviceType(33) = a_args(35)
                l_argsWithoutDeviceType(34) = a_args(36)
                l_argsWithoutDeviceType(35) = a_args(37)
                l_argsWithoutDeviceType(36) = a_args(38)
                l_argsWithoutDeviceType(37) = a_args(39)
                l_argsWithoutDeviceType(38) = a_args(40)
                l_argsWithoutDeviceType(39) = a_args(41)
                l_argsWithoutDeviceType(40) = a_args(42)
                l_argsWithoutDeviceType(41) = a_args(43)
                l_argsWithoutDeviceType(42) = a_args(44)
                l_argsWithoutDeviceType(43) = a_args(45)
                l_argsWithoutDeviceType(44) = a_args(46)
                l_argsWithoutDeviceType(45) = a_args(47)
                l_argsWithoutDeviceType(46) = a_args(48)
                l_argsWithoutDeviceType(47) = a_args(49)
                l_argsWithoutDeviceType(48) = a_args(50)
                l_argsWithoutDeviceType(49) = a_args(51)
                l_argsWithoutDeviceType(50) = a_args(52)
                l_argsWithoutDeviceType(51) = a_args(53)
                l_argsWithoutDeviceType(52) = a_args(54)
                l_argsWithoutDeviceType(53) = a_args(55)
                l_argsWithoutDeviceType(54) = a_args(56)
                l_argsWithoutDeviceType(55) = a_args(57)
                l_argsWithoutDeviceType(56) = a_args(58)
                l_argsWithoutDeviceType(57) = a_args(59)
                l_argsWithoutDeviceType(58) = a_args(60)
                l_argsWithoutDeviceType(59) = a_args(61)
                l_argsWithoutDeviceType(60) = a_args(62)
            Else
                ' For any other selector value, a_args(0..62) pass through unchanged in position,
                ' and only a_args(63) is removed.
                ReDim l_argsWithoutDeviceType(62)
                l_argsWithoutDeviceType(0) = a_args(0)
                l_argsWithoutDeviceType(1) = a_args(1)
                l_argsWithoutDeviceType(2) = a_args(2)
                l_argsWithoutDeviceType(3) = a_args(3)
                l_argsWithoutDeviceType(4) = a_args(4)
                l_argsWithoutDeviceType(5) = a_args(5)
                l_argsWithoutDeviceType(6) = a_args(6)
                l_argsWithoutDeviceType(7) = a_args(7)
                l_argsWithoutDeviceType(8) = a_args(8)
                l_argsWithoutDeviceType(9) = a_args(9)
                l_argsWithoutDeviceType(10) = a_args(10)
                l_argsWithoutDeviceType(11) = a_args(11)
                l_argsWithoutDeviceType(12) = a_args(12)
                l_argsWithoutDeviceType(13) = a_args(13)
                l_argsWithoutDeviceType(14) = a_args(14)
                l_argsWithoutDeviceType(15) = a_args(15)
                l_argsWithoutDeviceType(16) = a_args(16)
                l_argsWithoutDeviceType(17) = a_args(17)
                l_argsWithoutDeviceType(18) = a_args(18)
                l_argsWithoutDeviceType(19) = a_args(19)
                l_argsWithoutDeviceType(20) = a_args(20)
                l_argsWithoutDeviceType(21) = a_args(21)
                l_argsWithoutDeviceType(22) = a_args(22)
                l_argsWithoutDeviceType(23) = a_args(23)
                l_argsWithoutDeviceType(24) = a_args(24)
                l_argsWithoutDeviceType(25) = a_args(25)
                l_argsWithoutDeviceType(26) = a_args(26)
                l_argsWithoutDeviceType(27) = a_args(27)
                l_argsWithoutDeviceType(28) = a_args(28)
                l_argsWithoutDeviceType(29) = a_args(29)
                l_argsWithoutDeviceType(30) = a_args(30)
                l_argsWithoutDeviceType(31) = a_args(31)
                l_argsWithoutDeviceType(32) = a_args(32)
                l_argsWithoutDeviceType(33) = a_args(33)
                l_argsWithoutDeviceType(34) = a_args(34)
                l_argsWithoutDeviceType(35) = a_args(35)
                l_argsWithoutDeviceType(36) = a_args(36)
                l_argsWithoutDeviceType(37) = a_args(37)
                l_argsWithoutDeviceType(38) = a_args(38)
                l_argsWithoutDeviceType(39) = a_args(39)
                l_argsWithoutDeviceType(40) = a_args(40)
                l_argsWithoutDeviceType(41) = a_args(41)
                l_argsWithoutDeviceType(42) = a_args(42)
                l_argsWithoutDeviceType(43) = a_args(43)
                l_argsWithoutDeviceType(44) = a_args(44)
                l_argsWithoutDeviceType(45) = a_args(45)
                l_argsWithoutDeviceType(46) = a_args(46)
                l_argsWithoutDeviceType(47) = a_args(47)
                l_argsWithoutDeviceType(48) = a_args(48)
                l_argsWithoutDeviceType(49) = a_args(49)
                l_argsWithoutDeviceType(50) = a_args(50)
                l_argsWithoutDeviceType(51) = a_args(51)
                l_argsWithoutDeviceType(52) = a_args(52)
                l_argsWithoutDeviceType(53) = a_args(53)
                l_argsWithoutDeviceType(54) = a_args(54)
                l_argsWithoutDeviceType(55) = a_args(55)
                l_argsWithoutDeviceType(56) = a_args(56)
                l_argsWithoutDeviceType(57) = a_args(57)
                l_argsWithoutDeviceType(58) = a_args(58)
                l_argsWithoutDeviceType(59) = a_args(59)
                l_argsWithoutDeviceType(60) = a_args(60)
                l_argsWithoutDeviceType(61) = a_args(61)
                l_argsWithoutDeviceType(62) = a_args(62)
            End If
        Catch exc As Exception
            Return False
        End Try

        Return CUnitConversion.DoUnitConversion(l_argsWithoutDeviceType, a_env)
    End Function

    ''' <summary>
    ''' Connection is judged only by whether the environment holds a Communication object. When it
    ''' is Nothing, the text in a_args(1) is shown as a warning with a blank caption and False is
    ''' returned.
    ''' </summary>
    Public Shared Function IsDeviceConnected(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        With a_env
            If (.Communication Is Nothing) Then
                .ShowMessage(a_args(1).Value, " ", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return False
            Else
                Return True
            End If
        End With
    End Function

    ' show the a_args(1) to the user (a_args(0) : window title). The value of the message is checked to be sure it's a message of the dtm
    ' (alows calling the function from xml file with "device specific" values ....
    Public Shared Function Show_AreYouSure(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            ' Button2 makes No the preselected answer, so pressing Enter declines. Only an
            ' explicit Yes returns True, and any exception, such as a missing argument, counts as
            ' a refusal.
            If (a_env.ShowMessage(a_args(1).Value, a_args(0).Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Public Functions - DTM specific low-level functions"

    ''' <summary>
    ''' Rewrites a_str in place even when it returns False, because every "." has already been
    ''' replaced by the current culture's separator by then. On success the text is parsed and
    ''' re-rendered with CStr, so it ends up in current-culture form. Example: under a culture whose
    ''' separator is ",", "1.5" becomes "1,5", parses to 1.5 and stays "1,5".
    ''' </summary>
    Friend Shared Function SetDecimalSeparator(ByRef a_str As String) As Boolean
        Dim l_currentSeparator As String
        Dim l_value As Double
        Dim l_return As Boolean = True

        l_currentSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' This replacement runs before every check below, so the later branches test text in which
        ' no "." remains.
        a_str = a_str.Replace(".", l_currentSeparator)

        If (IsNumeric(a_str) = True) Then
            ' nothing to change
        ElseIf IsNumeric(a_str.Replace(",", l_currentSeparator)) = True Then
            ' the valu entered by the user is a decimal value and the default decimal separator is '.'
            a_str = a_str.Replace(",", l_currentSeparator)
        ElseIf IsNumeric(a_str.Replace(".", l_currentSeparator)) = True Then
            ' the valu entered by the user is a decimal value and the default decimal separator is ','
            ' --> Replace "." by "," and check if numeric
            a_str = a_str.Replace(".", l_currentSeparator)
        Else
            l_return = False
        End If

        If (l_return = True) Then
            ' The CDbl and CStr round trip trims the value to VB's default rendering, so "2.50"
            ' under a "." culture returns "2.5".
            l_value = CDbl(a_str)
            a_str = CStr(l_value)
        End If

        Return l_return
    End Function

    ''' <summary>
    ''' a_str is ByVal, so the ByRef rewrite inside SetDecimalSeparator only changes this local
    ''' copy. On a parse failure, that rewritten copy is returned rather than the caller's original
    ''' text.
    ''' </summary>
    Friend Shared Function GetFormattedValue(ByVal a_str As String, ByVal a_format As String) As String
        Dim l_value As Double
        Dim l_strValue As String
        If (SetDecimalSeparator(a_str) = True) Then
            l_value = CDbl(a_str)

            If a_format <> "" Then
                Dim l_strFormat As String

                ' The caller's format is wrapped into a composite format item, so a_format must be
                ' a valid numeric format string. Formatting goes through CAnsiCFormatProvider
                ' rather than the current culture.
                l_strFormat = "{0:" & a_format & "}"
                l_strValue = String.Format(New CAnsiCFormatProvider, l_strFormat, l_value)
            Else
                ' An empty format falls back to CStr, which uses the current culture's default
                ' number rendering.
                l_strValue = CStr(l_value)
            End If

        Else
            l_strValue = a_str
        End If

        ' All spaces are removed from the result in every branch, including the unparsed fallback.
        Return l_strValue.Replace(" ", "")
    End Function


#End Region

#Region "Time function"

    ' converts the value (in second) to date
    Private Function ConvertSecondToDate(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
        ' a_args(0) acts as a switch: zero returns a_args(1) unchanged, while non-zero treats
        ' a_args(1) as a count of seconds and splits it into days, hours, minutes and seconds.
        Dim l_value As Double
        Dim l_day As Integer
        Dim l_hour As Integer
        Dim l_min As Integer
        Dim l_sec As Integer
        Dim l_newDate As String
        Dim tempLong As Double

        If (a_args(0).IntValue <> CInt(0)) Then


            Try

                ' Each stage keeps the remainder in tempLong and uses Int to take the whole part.
                ' Example: 90061 gives 1 day, then 3661 left gives 1 hour, then 61 gives 1 minute,
                ' then 1 second, producing "1D  1H  1'  1'' ".
                l_value = Convert.ToDouble(a_args(1).Value)
                tempLong = l_value
                l_value = l_value / CDbl(86400)
                l_day = CInt(Int(l_value))
                l_value = tempLong - (l_day * 86400)
                tempLong = l_value
                l_value = l_value / CDbl(3600)
                l_hour = CInt(Int(l_value))
                l_value = tempLong - (l_hour * 3600)
                tempLong = l_value
                l_value = l_value / CDbl(60)
                l_min = CInt(Int(l_value))
                l_value = tempLong - (l_min * 60)
                ' Fractional seconds are truncated, so 61.9 reports 1 minute and 1 second.
                l_sec = CInt(Int(l_value))

                l_newDate = (l_day.ToString & "D  " & l_hour.ToString & "H  " & l_min.ToString & "'  " & l_sec.ToString) & "'' "
                Return l_newDate

            Catch ex As Exception
                ' Non-numeric text, or a day count too large for Integer, lands here. It returns a
                ' single space after showing a message box.
                l_newDate = " "
                MessageBox.Show("erreur dans fct convert ", "second to date")
                Return l_newDate

            End Try
        Else
            Return a_args(1).Value
        End If

    End Function

    ''' <summary>
    ''' Uses the same day, hour, minute and second split as ConvertSecondToDate but has no switch
    ''' argument and shows no message. On any parse or overflow error it quietly returns the initial
    ''' single space.
    ''' </summary>
    Friend Shared Function GetValueAsDate(ByVal a_str As String) As String
        Dim l_value As Double
        Dim l_day As Integer
        Dim l_hour As Integer
        Dim l_min As Integer
        Dim l_sec As Integer
        Dim l_newDate As String = " "
        Dim tempLong As Double

        Try

            l_value = Convert.ToDouble(a_str)
            tempLong = l_value
            l_value = l_value / CDbl(86400)
            l_day = CInt(Int(l_value))
            l_value = tempLong - (l_day * 86400)
            tempLong = l_value
            l_value = l_value / CDbl(3600)
            l_hour = CInt(Int(l_value))
            l_value = tempLong - (l_hour * 3600)
            tempLong = l_value
            l_value = l_value / CDbl(60)
            l_min = CInt(Int(l_value))
            l_value = tempLong - (l_min * 60)
            l_sec = CInt(Int(l_value))

            l_newDate = (l_day.ToString & "D  " & l_hour.ToString & "H  " & l_min.ToString & "'  " & l_sec.ToString) & "'' "

        Catch ex As Exception
        End Try

        Return l_newDate
    End Function

#End Region

#Region "Namur error"
    ''' <summary>
    ''' Reduces seven flags to one code string, starting from "0". Checks run in a fixed order and
    ''' the last non-zero match wins, so a_args(0..2) giving "3" outrank a_args(3) giving "1", which
    ''' outranks a_args(4) giving "4", which outranks a_args(5) and a_args(6) giving "7".
    ''' </summary>
    Public Shared Function CalculateDeviceNamurStatus(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
        'Private  Namur Class
        ' 0 --> error  signal 7
        ' 1 -->function check 4
        ' 2 -->set out of specification  3
        ' 3 -->maintienance requuired 1


        Dim l_result As String


        Try

            l_result = "0"


            ' Because later checks overwrite the result, a set a_args(5) yields "7" only when
            ' a_args(0) through a_args(4) are all zero. Example: a_args(5) = 1 and a_args(3) = 1
            ' gives "1".
            If a_args(5).IntValue <> 0 Then
                l_result = "7"

            End If

            If a_args(6).IntValue <> 0 Then
                l_result = "7"

            End If

            If a_args(4).IntValue <> 0 Then
                l_result = "4"
            End If


            If a_args(3).IntValue <> 0 Then
                l_result = "1"
            End If

            If a_args(2).IntValue <> 0 Then
                l_result = "3"
            End If

            If a_args(1).IntValue <> 0 Then
                l_result = "3"

            End If

            If a_args(0).IntValue <> 0 Then
                l_result = "3"

            End If


        Catch ex As Exception
            ' Any exception, such as an array with fewer than seven arguments, produces "255"
            ' instead of a status code.
            l_result = "255"
            Return l_result

        End Try
        Return l_result
    End Function


#End Region


End Class
End Namespace
