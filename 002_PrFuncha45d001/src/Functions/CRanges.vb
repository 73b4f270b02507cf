' Computes "min..max" range strings, default values and small value corrections from
' IFunctionArgument arrays, and parses range strings back into numbers. Built ranges always use
' "." as the decimal mark by replacing ",". SplitRange goes the other way: it turns "." into the
' current culture's separator before converting, so both directions work under comma cultures.
' SetValue_BD takes its warning text from CExtraction's translation lookup.
Imports System
Imports System.Globalization

Namespace Functions
Public Class CRanges

#Region " SplitRange "
    ''' <summary>
    ''' Delegates to the numeric overload. On failure both outputs receive the text of Double.NaN.
    ''' </summary>
    Public Shared Function SplitRange(ByVal a_Range As String, ByRef a_Range_0 As String, ByRef a_Range_100 As String) As Boolean
        Dim t As Double
        Dim b As Double
        Dim ret As Boolean
        ret = SplitRange(a_Range, t, b)
        a_Range_0 = t.ToString
        a_Range_100 = b.ToString
        Return ret
    End Function

    Public Shared Function SplitRange(ByVal a_Range As String, ByRef a_Range_0 As Double, ByRef a_Range_100 As Double) As Boolean
        Dim decSep As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim IsOK As Integer
        Try
            ' For example, "0..12.5" gives index 1: start "0", and after removing 3 characters the
            ' end is "12.5". Without ".", IndexOf is -1, Substring throws, and both outputs become
            ' NaN with False.
            IsOK = a_Range.IndexOf("..")
            a_Range_0 = CType(a_Range.Substring(0, IsOK).Replace(".", decSep), Double)
            a_Range_100 = CType(a_Range.Remove(0, IsOK + 2).Replace(".", decSep), Double)
        Catch ex As Exception
            a_Range_0 = Double.NaN
            a_Range_100 = Double.NaN
            Return False
        End Try
        Return True
    End Function
#End Region

#Region " GetRange_ "
    'args: 
    ' 0: Parm.Max 
    ' 1: OutputRange 1
    ' -> Range ="0..Parm.Max"

    Public Shared Function GetRange_AE(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
     ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String
        Dim ParmMax As Double
        Dim Range As String
        Try
            ParmMax = a_args(0).DoubleValue
            ' The upper bound is the smaller of arguments 0 and 1, so 150 and 100 give "0..100".
            If ParmMax > a_args(1).DoubleValue Then
                ParmMax = a_args(1).DoubleValue
            End If
            Range = "0.." & ParmMax.ToString.Replace(",", ".")
        Catch ex As Exception
        End Try
        Return Range
    End Function

    ' args: 
    '   0: SpaceType (2/3)
    '   1: TYN[2]
    '   2: CD_MinBIG
    ' 
    Public Shared Function GetRange_Frequency(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim ymin, ymax As Double

        ' Case 0 fixes the lower bound and takes the upper bound from argument 2 minus 0.5; case 1
        ' does the reverse with argument 1 plus 0.5. Any other value leaves both at 0, giving
        ' "0..0". For example, case 0 with argument 2 = 9.5 gives "8.525..9".
        Select Case a_args(0).IntValue
            Case 0 'Schmal
                ymin = 8.525
                ymax = a_args(2).DoubleValue - 0.5
            Case 1 'Groß
                ymin = a_args(1).DoubleValue + 0.5
                ymax = 10.475

        End Select
        Return ymin.ToString.Replace(",", ".") & ".." & ymax.ToString.Replace(",", ".")

    End Function

    Public Shared Function GetRange_BD(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String
        Dim BDMin As Double

        Try
            ' Arguments: 0 candidate minimum, 1 maximum, 2 selector, 3 base minimum. Only when
            ' argument 2 is 0 is the minimum raised to argument 0. For example, 2, 5, 0, 1 give
            ' "2..5".
            BDMin = a_args(3).DoubleValue
            If a_args(2).IntValue = 0 Then
                If a_args(0).DoubleValue > BDMin Then
                    BDMin = a_args(0).DoubleValue
                End If
            End If
            Return BDMin.ToString.Replace(",", ".") & ".." & a_args(1).DoubleValue.ToString.Replace(",", ".")
        Catch ex As Exception
        End Try
    End Function
    'args: BD_Idx, BD_Unit
    Public Shared Function GetDefault_BD(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String
        Dim ret As Double
        Try
            ' The default is argument 0, raised to argument 2 only when argument 1 is 0. For
            ' example, 0.5 with minimum 1 gives "1". This is the same rule SetValue_BD enforces.
            ret = a_args(0).DoubleValue
            If a_args(1).IntValue = 0 Then
                If ret < a_args(2).DoubleValue Then
                    ret = a_args(2).DoubleValue
                End If
            End If

            Return ret.ToString.Replace(",", ".")
        Catch ex As Exception
        End Try
    End Function

    Public Shared Function SetValue_BD(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        Try
            ' Same condition as GetDefault_BD. A value below the minimum triggers a translated
            ' warning and is overwritten with the minimum. The function returns True whether or
            ' not it changed anything.
            If a_args(1).IntValue = 0 Then
                If a_args(0).DoubleValue < a_args(2).DoubleValue Then
                    a_env.ShowMessage(PrFunc_ha45d001.CExtraction.GetTranslatedString(a_env, "PrFunc_ha45d001", "msg_BD_SetToNearestValue"), "Block Distance", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    a_args(0).DoubleValue = a_args(2).DoubleValue
                End If
            End If

        Catch ex As Exception
        End Try

        Return True
    End Function
#End Region

    'Ausgabe von ProzessParm und AssetParm je nach Scan Type: Ja mit Displacer Nein ohne
    Public Shared Function GetOutputFunctions(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String
        Try
            ' Both results use the syntax ReduceValueListToRange expands. The fallback "1..2,5"
            ' expands to the same set as "1,2,5".
            If a_args(0).IntValue >= 2 Then      'Temperaurkompensation slot
                Return "1..5"
            Else
                Return "1,2,5"
            End If
        Catch ex As Exception
            Return "1..2,5"
        End Try
    End Function


    Public Shared Function JoinSpectrumType(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        ' Stores the sum of arguments 1 and 2 in argument 0, with no error handling.
        a_args(0).IntValue = a_args(1).IntValue + a_args(2).IntValue

        Return True
    End Function

    Public Shared Function CheckIsInsideTable(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        Try
            Dim i As Integer
            ' The index comes from the argument's Name minus its first two characters, so "XY3"
            ' gives 3. The result is True only when that index is below argument 1, and a
            ' non-numeric rest gives False.
            i = CInt(a_args(0).Name.Remove(0, 2))

            If i >= a_args(1).IntValue Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Shared Function ConvertToUpperCase(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        ' Rewrites argument 0 in place and always returns True.
        a_args(0).Value = a_args(0).Value.ToUpper

        Return True
    End Function


End Class
End Namespace
