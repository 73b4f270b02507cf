''' <summary>Function arguments holding the given values, as the host hands them to a function.</summary>
Friend Module Arguments

    Friend Function Args(ByVal ParamArray a_Values() As String) As IFunctionArgument()
        Return Array.ConvertAll(a_Values, Function(v) CType(New CFunctionArgument With {.Value = v}, IFunctionArgument))
    End Function

End Module
