Imports PrFunc_ha45d001.LibTypesPublic

Public Class CParameterTests

    <Fact>
    Public Sub ShowsTheValueInTheArgumentsFormatMarksItInvalidAndHandsATypedValueOn()
        Dim env As New CAppEnvironment With {.Language = "eng"}
        Dim args() As IFunctionArgument = {New CFunctionArgument With {.Value = "12.34567", .ParameterFlags = TParameterFlags.invalid},
                                          New CFunctionArgument With {.Value = ""},
                                          New CFunctionArgument With {.Value = "%5.2lf"}}
        Dim changed As New List(Of String)

        ' The third argument's printf format "%5.2lf" shapes the shown value, so 12.34567 appears
        ' as "12.35". The invalid flag on the first argument marks the parameter invalid.
        Using prm As New CParameter(eParameterType.Value, 0, args, env, New JALDETO.GUI.CJaldetoPrivateGUITranslator(env), args(2).Value)
            AddHandler prm.ValueChanged, Sub(sender, value) changed.Add(value)
            Assert.Equal("12.35", prm.Value)
            Assert.True(prm.PrmInvalid)

            Dim box As TextBox = CType(prm.Controls("TextBox1"), TextBox)
            ' ValueChanged fires only for text that reads as a number: "7.5" is reported, "7.5x"
            ' is not.
            box.Text = "7.5"
            box.Text = "7.5x"
            Assert.Equal({"7.5"}, changed)

            ' Clearing the flag and updating with the same arguments clears the invalid mark.
            args(0).ParameterFlags = 0
            prm.UpdateParameter(args, env, True)
            Assert.False(prm.PrmInvalid)
            ' Without a numeric default the menu holds the range's limits only; each gives its own.
            CType(args(0), CFunctionArgument).Range = "2..9"
            prm.UpdateParameter(args, env, True)
            prm.ContextMenu1.MenuItems(0).PerformClick()
            ' Menu items 0 and 1 write the range's lower and upper limit into the box.
            Assert.Equal("2", box.Text)
            prm.ContextMenu1.MenuItems(1).PerformClick()
            Assert.Equal("9", box.Text)
        End Using
    End Sub

End Class
