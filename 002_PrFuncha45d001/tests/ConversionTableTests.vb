Imports System.IO
Imports System.Linq
Imports C1.Win.C1FlexGrid

''' <summary>The conversion table editor as the DTM's menu opens it: cells typed into its grid, points inserted and deleted, CSV import, Accept and Delete table.</summary>
Public Class ConversionTableTests

    <Fact>
    Public Sub EditedTableIsAcceptedAndReachesTheDevice()
        Using s As New DtmSession()
            Dim table As CConversionTable_2 = CType(s.Open("Conversion table"), CConversionTable_2)
            Dim grid As C1FlexGrid = table.fgTable
            ' Each column header joins name and unit with four spaces and square brackets.
            Assert.Equal("Level    [m]", grid.Item(0, 1))
            Assert.Equal("Volume    [m3]", grid.Item(0, 2))
            ' Accept stays disabled until the table is edited.
            Assert.False(table.btnAccept.Enabled)

            ' Row 2 holds level 10 before this edit, so 20 and 200 rise above it.
            DtmSession.EditCell(grid, 3, 1, "20")
            DtmSession.EditCell(grid, 3, 2, "200")
            grid.Select(2, 1)
            ' Insert opens an empty row at the selected row 2 and moves 10 and 20 down to rows 3
            ' and 4.
            table.btnInsert.PerformClick()
            Assert.Null(grid.Item(2, 1))
            DtmSession.EditCell(grid, 2, 1, "5")
            DtmSession.EditCell(grid, 2, 2, "50")
            grid.Select(1, 1)
            ' Deleting row 1 moves every row up: 5, 10, 20 end up in rows 1 to 3.
            table.btnDelete.PerformClick()
            Assert.Equal({5.0, 10.0, 20.0}, {CDbl(grid.Item(1, 1)), CDbl(grid.Item(2, 1)), CDbl(grid.Item(3, 1))})
            table.btnAccept.PerformClick()

            ' Accept stores the size and the pairs L_i and V_i counted from 0, so grid row 1
            ' becomes L_0 and grid row 3 becomes L_2.
            Assert.Equal("3", s.Stored("Table size"))
            Assert.Equal({"5", "50", "20", "200"}, {s.Stored("L_0"), s.Stored("V_0"), s.Stored("L_2"), s.Stored("V_2")})
            ' The download runs in the background, and the frame caption ending in 100 % marks it
            ' as finished.
            s.Frame.Download()
            s.WaitUntil(Function() s.Frame.Text.EndsWith("download 100 %"))
            Assert.Equal({"3", "5", "50", "20", "200"}, {s.DeviceValue("Var.TableSize"), s.DeviceValue("Var.TableLevel0"),
                                                          s.DeviceValue("Var.TableValue0"), s.DeviceValue("Var.TableLevel2"), s.DeviceValue("Var.TableValue2")})
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTableEmptiesItAndTakesTheCurrentOutputOffTheConversion()
        ' False opens offline, so only stored parameters are checked.
        Using s As New DtmSession(False)
            ' Output function 3 is set before opening, which makes deleting the table leave the
            ' current output inconsistent.
            s.Frame.Dtm.Store("Output function").Value = "3"
            Dim table As CConversionTable_2 = CType(s.Open("Conversion table"), CConversionTable_2)
            table.btn_DeleteTable.PerformClick()

            Assert.Equal({table.Translator.GetEntry("ConversionTable_CurrOutFunctionBecamesInconsistent")}, s.Messages)
            ' Delete table sets the size to 0 and switches the output function to 1, with a single
            ' message about it.
            Assert.Equal({"0", "1"}, {s.Stored("Table size"), s.Stored("Output function")})
            Assert.Null(table.fgTable.Item(1, 1))
            Assert.False(table.btn_DeleteTable.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TypedLevelsAndValuesMustRise()
        Using s As New DtmSession(False)
            Dim table As CConversionTable_2 = CType(s.Open("Conversion table"), CConversionTable_2)
            Dim grid As C1FlexGrid = table.fgTable
            Dim small As String = table.Translator.GetEntry("ConversionTable_ValueIsSmall")

            ' Row 2 holds level 10 and volume 100, so 8 and 90 are refused with the small-value
            ' message followed by that bound; -1 gets the below-zero message instead.
            DtmSession.EditCell(grid, 3, 1, "8")
            DtmSession.EditCell(grid, 3, 2, "90")
            DtmSession.EditCell(grid, 3, 2, "-1")
            Assert.Equal({small & "10", small & "100", table.Translator.GetEntry("ConversionTable_ValueLessZero")}, s.Messages)
            ' Refused entries leave the cells empty.
            Assert.Null(grid.Item(3, 1))
            Assert.Null(grid.Item(3, 2))

            ' Raising row 2 to 12 first lets 12.5 and 150 into row 3, and no message is added
            ' beyond the three before.
            DtmSession.EditCell(grid, 2, 1, "12")
            DtmSession.EditCell(grid, 3, 1, "12.5")
            DtmSession.EditCell(grid, 3, 2, "150")
            Assert.Equal({12.0, 12.5, 150.0}, {CDbl(grid.Item(2, 1)), CDbl(grid.Item(3, 1)), CDbl(grid.Item(3, 2))})
            Assert.Equal(3, s.Messages.Count)
            Assert.True(table.btnAccept.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ImportTakesAtMostThirtyRowsAndStopsAtAFallingLine()
        Using folder As New TempFolder()
            Dim longFile As String = folder.File("long.csv")
            File.WriteAllLines(longFile, {"Level;Volume"}.Concat(Enumerable.Range(1, 35).Select(Function(i) i & ";" & (i * 10) & ".5")))
            Dim falling As String = folder.File("falling.csv")
            ' The fourth data line's volume, 25, falls below the 30 before it.
            File.WriteAllLines(falling, {"Level;Volume", "1;10", "2;20", "3;30", "4;25", "5;50"})

            Using s As New DtmSession(False)
                Dim table As CConversionTable_2 = CType(s.Open("Conversion table"), CConversionTable_2)
                Dim grid As C1FlexGrid = table.fgTable
                s.FileNames.Enqueue(longFile)
                table.ButtonImport.PerformClick()
                ' Only the first 30 data lines are taken, so row 30 holds 30 and 300.5.
                Assert.Equal({30.0, 300.5}, {CDbl(grid.Item(30, 1)), CDbl(grid.Item(30, 2))})
                table.btnAccept.PerformClick()
                Assert.Equal({"30", "30", "300.5"}, {s.Stored("Table size"), s.Stored("L_29"), s.Stored("V_29")})
                ' Over the longer table, the falling line leaves its point as it was.
                s.FileNames.Enqueue(falling)
                ' Over the 30-row table, rows 1 to 3 take the file's values and the import stops
                ' at the falling line; row 4 keeps 4 and 40.5 from the long file, and the size
                ' stays 30.
                table.ButtonImport.PerformClick()
                table.btnAccept.PerformClick()
                Assert.Equal({"30", "4", "40.5"}, {s.Stored("Table size"), s.Stored("L_3"), s.Stored("V_3")})

                table.btn_DeleteTable.PerformClick()
                s.FileNames.Enqueue(falling)
                ' After Delete table the same file gives three rows, and nothing from the falling
                ' line on is entered.
                table.ButtonImport.PerformClick()
                Assert.Equal({3.0, 30.0}, {CDbl(grid.Item(3, 1)), CDbl(grid.Item(3, 2))})
                Assert.Null(grid.Item(4, 1))
                Assert.Null(grid.Item(4, 2))
                Assert.Null(grid.Item(5, 1))
                table.btnAccept.PerformClick()
                Assert.Equal({"3", "3", "30"}, {s.Stored("Table size"), s.Stored("L_2"), s.Stored("V_2")})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheSpecialUnitShowsTheDisplaysUnitInTheValueColumn()
        Using s As New DtmSession(False)
            ' With the special conversion unit 242, the value column takes the display volume
            ' unit's stored value, here 5, as its bracketed unit.
            s.Frame.Dtm.Store("Conversion unit").Value = "242"
            s.Frame.Dtm.Store("Display volume unit").Value = "5"
            Dim table As CConversionTable_2 = CType(s.Open("Conversion table"), CConversionTable_2)
            Assert.Equal("Volume    [5]", table.fgTable.Item(0, 2))
        End Using
    End Sub

End Class
