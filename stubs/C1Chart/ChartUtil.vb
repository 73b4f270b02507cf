' Stand-in for the ComponentOne chart (C1.Win.C1Chart.Util): the utility namespace that CLvlDistTrend
' imports; here it holds the stand-in's own helpers.
Namespace C1.Win.C1Chart.Util

    Public Module ChartUtil
        ''' <summary>Stores value and tells whether it differed, so that writing the current value changes nothing.</summary>
        Friend Function Differs(Of T)(ByRef field As T, ByVal value As T) As Boolean
            If Object.Equals(field, value) Then Return False
            field = value
            Return True
        End Function

        Friend Function Finite(ByVal v As Double) As Boolean
            Return Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v)
        End Function
    End Module

End Namespace
