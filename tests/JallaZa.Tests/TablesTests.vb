Imports JallaZa
Imports Xunit

''' <summary>
''' The deco tables and repetitive groups through DecoTableManager, as the planning code reads them.
''' The tables are the sample data shipped with the library (not the published tables).
''' </summary>
Public Class TablesTests

    <Fact>
    Public Sub EachFamilySelectsItsTablesAndLoadsThem()
        For Each fam As TableFamily In {TableFamily.DCIEM_Ft, TableFamily.DCIEM_M, TableFamily.MT92, TableFamily.Norwegian, TableFamily.USN, TableFamily.TelriNex}
            Dim mgr As New DecoTableManager(fam)
            Dim changes As Integer = 0
            AddHandler mgr.TableChanged, Sub(s, e) changes += 1
            For Each table As String In mgr.FamilyDetail.FamilyTables
                mgr.SelectedTable = table
                Assert.Equal(table, mgr.SelectedTable)
                Assert.False(mgr.DivingTableData.LoadFailed, fam.ToString & " " & table)
                Dim d As String = Nothing, dv As Double, oor As Boolean = True, lb As Double
                mgr.DivingTableData.GetScheduleDepth(1, 0, d, dv, oor, lb)
                Assert.False(oor, fam.ToString & " " & table)
            Next
            Assert.Equal(mgr.FamilyDetail.FamilyTables.Count - 1, changes)
            ' A name the family does not list falls back to its first table.
            mgr.SelectedTable = "no such table"
            Assert.Equal(mgr.FamilyDetail.FamilyTables(0), mgr.SelectedTable)
        Next

        Dim none As New DecoTableManager(TableFamily.Norwegian)
        none.Family = TableFamily.None
        Assert.Null(none.DivingTableData)
        Assert.Equal({"-"}, none.TableGroups)
        none.UnitIfUnspecified = DepthUnit.MSW
        Assert.Equal(DepthUnit.MSW, none.FamilyDetail.DepthUnit)
    End Sub

    <Fact>
    Public Sub TableLookups()
        Dim data = New DecoTableManager(TableFamily.DCIEM_M, DepthUnit.MSW, "Short Standard Air Table1S").DivingTableData
        Dim d As String = Nothing, dv As Double, oor As Boolean, lb As Double

        ' Depth bracket (9, 15]: the next deeper row, with the shallower row as lower bound.
        data.GetScheduleDepth(10.5, 0, d, dv, oor, lb)
        Assert.Equal({"15", "15", "False", "9"}, {d, dv.ToString, oor.ToString, lb.ToString})
        data.GetScheduleDepth(9, 0, d, dv, oor, lb)
        Assert.Equal({"9", "0"}, {d, lb.ToString})
        data.GetScheduleDepth(9, 1, d, dv, oor, lb)
        Assert.Equal("15", d)
        data.GetScheduleDepth(36.1, 0, d, dv, oor, lb)
        Assert.True(oor)
        Assert.Equal("", d)
        Assert.True(Double.IsNaN(dv) And Double.IsNaN(lb))

        Dim bt As String = Nothing, btv As Double
        data.GetScheduleBottomTime("15", 41, 0, bt, btv, oor, lb)
        Assert.Equal({"60", "60", "False", "40"}, {bt, btv.ToString, oor.ToString, lb.ToString})
        data.GetScheduleBottomTime("15", 101, 0, bt, btv, oor, lb)
        Assert.True(oor)
        data.GetScheduleBottomTime("16", 10, 0, bt, btv, oor, lb)
        Assert.True(oor)

        Assert.Equal(75.0, data.GetNoDLimit("15", 0))
        Assert.Equal(70.0, data.GetNoDLimit("15", 5))
        Assert.True(Double.IsNaN(data.GetNoDLimit("16", 0)))
        Assert.Equal("C", data.GetScheduleGroup("15", "60"))
        Assert.Equal("", data.GetScheduleGroup("15", "61"))
        Assert.Equal(60.0, data.GetScheduleBottomTimeValFromGroup("15", "c"))
        Assert.True(Double.IsNaN(data.GetScheduleBottomTimeValFromGroup("36", "E")))
        Assert.True(Double.IsNaN(data.GetScheduleBottomTimeValFromGroup("15", "")))

        ' The decompression row's stops, copied into a schedule.
        Dim sched As New DecoSchedule
        data.FillSchedule("15", "100", sched)
        Assert.Equal(1, sched.Steps.Count)
        Assert.Equal({"Stop", "3", "15"}, {sched.Steps(0).Name, sched.Steps(0).Depth.ToString, sched.Steps(0).TotalTime.ToString})
        Assert.True(sched.Decompression And sched.IsStrenuous)
        data.FillSchedule("15", "60", sched)
        Assert.False(sched.Decompression Or sched.IsStrenuous)

        Assert.True(data.GetNextScheduleBottomTime("15", "60", 2, bt, btv))
        Assert.Equal("100", bt)
        Assert.False(data.GetNextScheduleBottomTime("15", "75", 2, bt, btv))

        ' A file that is not shipped leaves an empty table instead of throwing.
        Dim missing As New DecoTableData("no_such_file", TableFamily.MT92)
        Assert.True(missing.LoadFailed)
        missing.GetScheduleDepth(10, 0, d, dv, oor, lb)
        Assert.True(oor)
    End Sub

    <Fact>
    Public Sub RepetitiveGroupsAfterSurfaceInterval()
        ' Norwegian: groups A..O; the last group drops one letter per threshold (minutes) passed.
        Dim nor As New DecoTableManager(TableFamily.Norwegian)
        Assert.Equal(15, nor.TableGroups.Count)
        Assert.Equal("N", nor.TableGroups(13))
        Dim grp As String = Nothing
        nor.TableData_NorwegianRepetitive.GetAjustedGroup("f", 30, grp)
        Assert.Equal("F", grp)
        nor.TableData_NorwegianRepetitive.GetAjustedGroup("F", 100, grp)
        Assert.Equal("E", grp)
        nor.TableData_NorwegianRepetitive.GetAjustedGroup("F", 300, grp)
        Assert.Equal("-", grp)
        nor.TableData_NorwegianRepetitive.GetAjustedGroup("Z", 30, grp)
        Assert.Equal("", grp)

        ' The penalty row is keyed by the diving table's depth text.
        Dim pen As Double
        nor.TableData_NorwegianRepetitive.GetPenality("15", "E", pen)
        Assert.Equal(23.0, pen)
        nor.TableData_NorwegianRepetitive.GetPenality("16", "E", pen)
        Assert.True(Double.IsNaN(pen))
        ' Every depth of the air table has its group N limit and a penalty row.
        For Each depth As String In {"9", "15", "21", "30", "36"}
            Assert.False(Double.IsNaN(nor.DivingTableData.GetScheduleBottomTimeValFromGroup(depth, "N")))
            nor.TableData_NorwegianRepetitive.GetPenality(depth, "O", pen)
            Assert.False(Double.IsNaN(pen))
        Next

        ' DCIEM, feet and metres: the same adjustment rule; the penalty comes from the diving table.
        For Each fam As TableFamily In {TableFamily.DCIEM_Ft, TableFamily.DCIEM_M}
            Dim dciem As New DecoTableManager(fam)
            Assert.Equal("A", dciem.TableGroups(0))
            Assert.Equal("G", dciem.TableGroups.Last)
            dciem.TableData_DCIEMRepetitive.GetAjustedGroup("C", 59, grp)
            Assert.Equal("C", grp)
            dciem.TableData_DCIEMRepetitive.GetAjustedGroup("C", 120, grp)
            Assert.Equal("A", grp)
            dciem.TableData_DCIEMRepetitive.GetAjustedGroup("C", 150, grp)
            Assert.Equal("-", grp)
        Next

        ' Families without repetitive data still list one group.
        Assert.Equal({"-"}, New DecoTableManager(TableFamily.MT92).TableGroups)
    End Sub

End Class
