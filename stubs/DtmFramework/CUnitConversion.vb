' Stand-in for the DTM vendor framework's JALDETO.Conversion.CUnitConversion: converts values between
' HART engineering unit codes (length, volume, mass, volume flow).
Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.Conversion

    Public Class CUnitConversion

        ''' <summary>
        ''' a_args(0) is the unit table, (1) the new unit code, (2) the previous unit code; the numeric
        ''' values of (3) onward are converted from the previous unit to the new one, which then becomes
        ''' the previous unit. False, with nothing changed, for an unknown code or a change of quantity.
        ''' </summary>
        Public Shared Function DoUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            If a_args Is Nothing OrElse a_args.Length < 3 Then Return False
            Dim l_NewKind, l_OldKind As Char
            Dim l_NewFactor, l_OldFactor As Double
            If Not GetUnit(a_args(1).IntValue, l_NewKind, l_NewFactor) OrElse _
               Not GetUnit(a_args(2).IntValue, l_OldKind, l_OldFactor) OrElse l_NewKind <> l_OldKind Then Return False
            For i As Integer = 3 To a_args.Length - 1
                If a_args(i) IsNot Nothing AndAlso Double.TryParse(a_args(i).Value.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Nothing) Then
                    a_args(i).DoubleValue = a_args(i).DoubleValue * l_OldFactor / l_NewFactor
                End If
            Next
            a_args(2).IntValue = a_args(1).IntValue
            Return True
        End Function

        ''' <summary>The quantity of a unit code (L length, V volume, M mass, F volume flow) and its size in m, l, kg or l/s.</summary>
        Private Shared Function GetUnit(ByVal a_Code As Integer, ByRef a_Kind As Char, ByRef a_Factor As Double) As Boolean
            Const GAL As Double = 3.785411784, IMP_GAL As Double = 4.54609, BBL As Double = 158.987294928, FT3 As Double = 28.316846592
            Select Case a_Code
                Case 44 : a_Kind = "L"c : a_Factor = 0.3048           ' ft
                Case 45 : a_Kind = "L"c : a_Factor = 1                ' m
                Case 47 : a_Kind = "L"c : a_Factor = 0.0254           ' in
                Case 48 : a_Kind = "L"c : a_Factor = 0.01             ' cm
                Case 49 : a_Kind = "L"c : a_Factor = 0.001            ' mm
                Case 40 : a_Kind = "V"c : a_Factor = GAL              ' US gal
                Case 41 : a_Kind = "V"c : a_Factor = 1                ' l
                Case 42 : a_Kind = "V"c : a_Factor = IMP_GAL          ' imperial gal
                Case 43 : a_Kind = "V"c : a_Factor = 1000             ' m3
                Case 46 : a_Kind = "V"c : a_Factor = BBL              ' barrel (42 US gal)
                Case 111 : a_Kind = "V"c : a_Factor = 764.554857984   ' yd3
                Case 112 : a_Kind = "V"c : a_Factor = FT3             ' ft3
                Case 113 : a_Kind = "V"c : a_Factor = 0.016387064     ' in3
                Case 124 : a_Kind = "V"c : a_Factor = 119.240471196   ' liquid barrel (31.5 US gal)
                Case 236 : a_Kind = "V"c : a_Factor = 100             ' hl
                Case 60 : a_Kind = "M"c : a_Factor = 0.001            ' g
                Case 61 : a_Kind = "M"c : a_Factor = 1                ' kg
                Case 62 : a_Kind = "M"c : a_Factor = 1000             ' metric ton
                Case 63 : a_Kind = "M"c : a_Factor = 0.45359237       ' lb
                Case 64 : a_Kind = "M"c : a_Factor = 907.18474        ' short ton
                Case 65 : a_Kind = "M"c : a_Factor = 1016.0469088     ' long ton
                Case 125 : a_Kind = "M"c : a_Factor = 0.028349523125  ' oz
                Case 15 : a_Kind = "F"c : a_Factor = FT3 / 60         ' ft3/min
                Case 16 : a_Kind = "F"c : a_Factor = GAL / 60         ' US gal/min
                Case 17 : a_Kind = "F"c : a_Factor = 1 / 60           ' l/min
                Case 18 : a_Kind = "F"c : a_Factor = IMP_GAL / 60     ' imperial gal/min
                Case 19 : a_Kind = "F"c : a_Factor = 1000 / 3600      ' m3/h
                Case 22 : a_Kind = "F"c : a_Factor = GAL              ' US gal/s
                Case 24 : a_Kind = "F"c : a_Factor = 1                ' l/s
                Case 26 : a_Kind = "F"c : a_Factor = FT3              ' ft3/s
                Case 27 : a_Kind = "F"c : a_Factor = FT3 / 86400      ' ft3/d
                Case 28 : a_Kind = "F"c : a_Factor = 1000             ' m3/s
                Case 29 : a_Kind = "F"c : a_Factor = 1000 / 86400     ' m3/d
                Case 130 : a_Kind = "F"c : a_Factor = FT3 / 3600      ' ft3/h
                Case 131 : a_Kind = "F"c : a_Factor = 1000 / 60       ' m3/min
                Case 136 : a_Kind = "F"c : a_Factor = GAL / 3600      ' US gal/h
                Case 138 : a_Kind = "F"c : a_Factor = 1 / 3600        ' l/h
                Case Else : Return False
            End Select
            Return True
        End Function

    End Class

End Namespace
