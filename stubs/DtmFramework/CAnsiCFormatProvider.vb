' Stand-in for IXRIRIO.CommonTools2.CAnsiCFormatProvider: formats a value by the ANSI C printf
' specification placed in a .NET format item, e.g. String.Format(provider, "{0:%5.2lf}", x).
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace IXRIRIO.CommonTools2

    ''' <summary>
    ''' Flags - + space 0 #, width, precision, length modifiers (ignored) and the conversions d i u o x X
    ''' f F e E g G c s %, with "." as the decimal point. A format without "%" is a .NET format.
    ''' </summary>
    Public Class CAnsiCFormatProvider
        Implements IFormatProvider, ICustomFormatter

        Private Shared ReadOnly s_Spec As New Regex("%([-+ 0#]*)(\d*)(?:\.(\d*))?(?:hh|h|ll|l|L|j|z|t|I64|I32)?([diouxXfFeEgGcs%])")
        Private Shared ReadOnly s_Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Function GetFormat(ByVal a_Type As Type) As Object Implements IFormatProvider.GetFormat
            If a_Type Is GetType(ICustomFormatter) Then Return Me
            Return Nothing
        End Function

        Public Function Format(ByVal a_Format As String, ByVal a_Arg As Object, ByVal a_Provider As IFormatProvider) As String Implements ICustomFormatter.Format
            If a_Format Is Nothing OrElse a_Format.IndexOf("%"c) < 0 Then
                If TypeOf a_Arg Is IFormattable Then Return CType(a_Arg, IFormattable).ToString(a_Format, CultureInfo.CurrentCulture)
                Return Convert.ToString(a_Arg, CultureInfo.CurrentCulture)
            End If
            Return s_Spec.Replace(a_Format, Function(m As Match) FormatSpec(m, a_Arg))
        End Function

        Private Shared Function FormatSpec(ByVal a_Spec As Match, ByVal a_Arg As Object) As String
            Dim l_Flags As String = a_Spec.Groups(1).Value
            Dim l_Width As Integer = If(a_Spec.Groups(2).Value = "", 0, CInt(a_Spec.Groups(2).Value))
            Dim l_HasPrec As Boolean = a_Spec.Groups(3).Success
            Dim l_Prec As Integer = If(a_Spec.Groups(3).Value = "", 0, CInt(a_Spec.Groups(3).Value))
            Dim l_Conv As Char = a_Spec.Groups(4).Value(0)
            Dim l_Sign As String = ""
            Dim l_Body As String
            Dim l_Numeric As Boolean = True
            Select Case l_Conv
                Case "%"c
                    Return "%"
                Case "s"c, "c"c
                    l_Numeric = False
                    l_Body = If(l_Conv = "c"c AndAlso Not TypeOf a_Arg Is String, ChrW(Convert.ToInt32(a_Arg)).ToString(), Convert.ToString(a_Arg, s_Inv))
                    If l_HasPrec AndAlso l_Body.Length > l_Prec Then l_Body = l_Body.Substring(0, l_Prec)
                Case "d"c, "i"c, "u"c, "o"c, "x"c, "X"c
                    Dim l_Int As Long = If(TypeOf a_Arg Is Double OrElse TypeOf a_Arg Is Single OrElse TypeOf a_Arg Is Decimal, CLng(Fix(Convert.ToDouble(a_Arg))), Convert.ToInt64(a_Arg))
                    If "di".IndexOf(l_Conv) < 0 AndAlso l_Int < 0 AndAlso l_Int >= Integer.MinValue Then l_Int = l_Int And &HFFFFFFFFL
                    If l_Int < 0 AndAlso "di".IndexOf(l_Conv) >= 0 Then l_Sign = "-" : l_Int = -l_Int
                    Select Case l_Conv
                        Case "o"c : l_Body = Convert.ToString(l_Int, 8)
                        Case "x"c : l_Body = l_Int.ToString("x", s_Inv)
                        Case "X"c : l_Body = l_Int.ToString("X", s_Inv)
                        Case Else : l_Body = l_Int.ToString(s_Inv)
                    End Select
                    If l_HasPrec Then l_Body = l_Body.PadLeft(l_Prec, "0"c) : l_Flags = l_Flags.Replace("0", "")
                    If l_Flags.Contains("#") AndAlso l_Int <> 0 AndAlso "xX".IndexOf(l_Conv) >= 0 Then l_Body = "0" & l_Conv & l_Body
                Case Else
                    Dim l_Value As Double = Convert.ToDouble(a_Arg, s_Inv)
                    If l_Value < 0 OrElse (l_Value = 0 AndAlso Double.IsNegativeInfinity(1 / l_Value)) Then l_Sign = "-"
                    l_Value = Math.Abs(l_Value)
                    If Not l_HasPrec Then l_Prec = 6
                    If Double.IsNaN(l_Value) OrElse Double.IsInfinity(l_Value) Then
                        l_Body = If(Double.IsNaN(l_Value), "nan", "inf")
                        l_Numeric = False
                    ElseIf l_Conv = "f"c OrElse l_Conv = "F"c Then
                        l_Body = l_Value.ToString("F" & l_Prec, s_Inv)
                    ElseIf l_Conv = "e"c OrElse l_Conv = "E"c Then
                        l_Body = Exponential(l_Value, l_Prec)
                    Else
                        If l_Prec = 0 Then l_Prec = 1
                        Dim l_Exp As Integer = CInt(l_Value.ToString("E" & (l_Prec - 1), s_Inv).Split("E"c)(1))
                        If l_Exp < l_Prec AndAlso l_Exp >= -4 Then l_Body = l_Value.ToString("F" & (l_Prec - 1 - l_Exp), s_Inv) Else l_Body = Exponential(l_Value, l_Prec - 1)
                        Dim l_E As Integer = If(l_Body.IndexOf("e"c) < 0, l_Body.Length, l_Body.IndexOf("e"c))
                        If Not l_Flags.Contains("#") AndAlso l_Body.Contains(".") Then l_Body = l_Body.Substring(0, l_E).TrimEnd("0"c).TrimEnd("."c) & l_Body.Substring(l_E)
                    End If
                    If Char.IsUpper(l_Conv) Then l_Body = l_Body.ToUpperInvariant()
            End Select
            If l_Sign = "" AndAlso "difFeEgG".IndexOf(l_Conv) >= 0 Then
                If l_Flags.Contains("+") Then l_Sign = "+" Else If l_Flags.Contains(" ") Then l_Sign = " "
            End If
            If l_Flags.Contains("-") Then Return (l_Sign & l_Body).PadRight(l_Width)
            If l_Flags.Contains("0") AndAlso l_Numeric Then Return l_Sign & l_Body.PadLeft(l_Width - l_Sign.Length, "0"c)
            Return (l_Sign & l_Body).PadLeft(l_Width)
        End Function

        ''' <summary>d.ddde+XX as C writes it: at least two exponent digits.</summary>
        Private Shared Function Exponential(ByVal a_Value As Double, ByVal a_Prec As Integer) As String
            Dim l_Parts() As String = a_Value.ToString("E" & a_Prec, s_Inv).Split("E"c)
            Dim l_Exp As Integer = CInt(l_Parts(1))
            Return l_Parts(0) & "e" & If(l_Exp < 0, "-", "+") & Math.Abs(l_Exp).ToString("00", s_Inv)
        End Function

    End Class

End Namespace
