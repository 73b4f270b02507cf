Imports System.Linq

''' <summary>The DTM opens its functions from its menu with their arguments, and keeps what they change.</summary>
Public Class DtmMenuTests

    <Fact>
    Public Sub OpensAFunctionWithItsArgumentsFromTheDescriptionAndTheStore()
        ' Offline (False), so no connect runs and only the DTM's store and the opened control are
        ' involved.
        Using s As New DtmSession(False)
            ' The value is set before Open, so it has to reach the function's arguments when the
            ' function opens.
            s.Frame.Dtm.Store("Tank height").Value = "17.5"
            Dim opened As IExternGUIControl = s.Open("Installation setup")

            Assert.IsType(Of CMethodInstallationSetup)(opened)
            Dim described = s.Frame.Dtm.GetFunction("Installation setup").Arguments
            ' One fresh argument is made per described argument, so the indexes line up with the
            ' function's description; UpdateDataFromExternalControl then fills them from the
            ' opened control.
            Dim held() As IFunctionArgument = described.Select(Function(a) CType(New CFunctionArgument, IFunctionArgument)).ToArray()
            opened.UpdateDataFromExternalControl(held, s.Frame.Dtm.Environment)
            ' Argument 1 carries the stored tank height, and arguments 2 and 4 carry values the
            ' function gets from its description.
            Assert.Equal("17.5", held(1).Value)
            Assert.Equal("TankHeight.bmp", held(2).Value)
            Assert.Equal("OutputFunctionTable", held(4).Value)
            Assert.Equal("17.5", DtmSession.Row(opened, 1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub StoresAChangedValueAndFlagsOneOutOfItsRange()
        Using s As New DtmSession(False)
            Dim opened As IExternGUIControl = s.Open("Installation setup")
            ' One Next reaches the page that shows the height row.
            DtmSession.Button(opened, "Next").PerformClick()
            Dim height As CParameter = DtmSession.Row(opened, 1)

            height.TextBox1.Text = "12"
            Assert.Equal("12", s.Stored("Tank height"))
            Assert.Equal(TParameterFlags.modified, s.Frame.Dtm.Store("Tank height").ParameterFlags)

            ' 99 is still stored, but it is flagged invalid as well as modified, and the row shows
            ' the same flag.
            height.TextBox1.Text = "99"
            Assert.Equal("99", s.Stored("Tank height"))
            Assert.Equal(TParameterFlags.modified Or TParameterFlags.invalid, s.Frame.Dtm.Store("Tank height").ParameterFlags)
            Assert.True(DtmSession.Row(opened, 1).PrmInvalid)
        End Using
    End Sub

End Class
