''' <summary>An environment as the host gives it, installed in the test's folder, that records each message and answers it with the next given answer (OK when none is left).</summary>
Friend Module TestEnvironment

    Friend Function Answering(ByVal a_Messages As List(Of String), ByVal ParamArray a_Answers() As DialogResult) As CAppEnvironment
        Dim l_Answers As New Queue(Of DialogResult)(a_Answers)
        Return New CAppEnvironment With {
            .AppPath = AppDomain.CurrentDomain.BaseDirectory, .Language = "eng",
            .MessageAnswer = Function(text, caption, buttons, icon, defaultButton)
                                 a_Messages.Add(text)
                                 Return If(l_Answers.Count > 0, l_Answers.Dequeue(), DialogResult.OK)
                             End Function}
    End Function

End Module
