Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions

Friend Class CSummaryInfo

    Private m_MenuName As String

    ''' <summary>
    ''' a_args(0) carries two things: its name picks the header and its value holds the rows.
    ''' </summary>
    Public Sub New(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IFunctionArgument(), ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Translator.AddDictionaryFile("PrFunc_ha45d001")  'dictionary filename must stay as long as the menu is active!!!
        m_MenuName = a_args(0).Name
        MyBase.SetLanguage(a_env.Language)

        'fill all parameters
        InitSummaryInfo(a_args)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Function Close() As Boolean
        Dispose(True)
        Return MyBase.Close
    End Function

    Private Structure T_PrmInfo
        Dim PrmName As String
        Dim PrmValue As String
        Dim PrmUnit As String
    End Structure

    ''' <summary>
    ''' The header and columns are set before the empty check, so they still show when there are no
    ''' rows. Any exception ends filling without a message, and rows added so far stay.
    ''' </summary>
    Private Sub InitSummaryInfo(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IFunctionArgument())

        Try
            With Translator
                If m_MenuName = "InstallationSetupSummary" Then
                    lblHeader.Text = "  " + .GetEntry("InstallationSetupSummary")
                Else
                    ' Any menu name other than "InstallationSetupSummary" gets the output header.
                    lblHeader.Text = "  " + .GetEntry("OutputSetupSummary")
                End If
                Dim cp() As String = {.GetEntry("txt_Parameter"), _
                 .GetEntry("txt_Value"), _
                 .GetEntry("txt_Unit")}

                ctlSetupInfo.InitListView(cp)
            End With
            If a_args(0).Value = "" Then Exit Sub

            Dim arrPar As ArrayList = CExtraction.ValueListToArray(a_args(0).Value)
            Dim N As Integer
            N = arrPar.Count
            For i As Integer = 0 To arrPar.Count - 1
                Dim oneline As String() = arrPar.Item(i)
                ' Entries without exactly name, value and unit are skipped without being shown.
                If oneline.Length = 3 Then
                    ctlSetupInfo.AddParameter(oneline(0), oneline(1), oneline(2))
                End If

            Next i

        Catch objException As Exception

        End Try
    End Sub

End Class
