''' <summary>
''' Runs ObcAllocationHandler through the steps the 実行 button takes and checks what it leaves in the
''' shared Session data. Each test loads hours by project and department with SetSandardValue after
''' InitializeAllocation, then calls Allocate. Results are read back by row index: journal rows from
''' allocation/result, where row 0 carries the right-hand side, one share per project from
''' allocation/output, and failures from error/error_code.
''' </summary>
Public Class AllocationTests

    Public Sub New()
        ' xUnit builds a new instance for every test, so this clear runs before each one.
        Session.dh.Clear("")
    End Sub

    ''' <summary>Spreads one department's overhead by its hours, as the 実行 button does.</summary>
    Private Shared Function Allocate(ByVal oah As ObcAllocationHandler, ByVal department As String, ByVal amount As Integer) As Boolean
        ' Department and standard are the same code, so that department's overhead is spread only
        ' over the hours recorded against it.
        oah.AllocationDepartment = department
        oah.AllocationStandard = department
        oah.SetItemCode("6100", "Rent", "", "")
        oah.InitializeAllocationResult()
        ' The overhead is keyed by the same four item arguments given to SetItemCode.
        oah.SetOverheadValue("6100", "Rent", "", "", amount)
        Return oah.Execute()
    End Function

    <Fact>
    Public Sub DepartmentOverheadIsSpreadByThatDepartmentsHoursIntoJournalRows()
        Dim oah As New ObcAllocationHandler
        oah.AllocationType = AllocationHandler.ALLOCATION_TYPE_WORK_TIME
        oah.InitializeAllocation()
        oah.AllocationDate = "2026/12/16"
        oah.SetSandardValue("P1", "D1", 10)
        oah.SetSandardValue("P2", "D1", 30)
        ' D1 has 10 hours on P1 and 30 on P2, 40 in all; P2's 50 hours on D2 take no share.
        oah.SetSandardValue("P2", "D2", 50)

        Assert.True(Allocate(oah, "D1", 1000))

        ' One right-hand row for the whole 1000 plus one left-hand row per project gives 3 rows:
        ' 1000 × 10/40 = 250 and 1000 × 30/40 = 750.
        Assert.Equal(3, Session.dh.GetNum("allocation/result/journal_date"))
        Assert.Equal("D1", Session.dh.GetValue("allocation/result/right_department_code", 0))
        Assert.Equal("1000", Session.dh.GetValue("allocation/result/right_amount", 0))
        Assert.Equal("P1", Session.dh.GetValue("allocation/result/project_code", 1))
        Assert.Equal("250", Session.dh.GetValue("allocation/result/left_amount", 1))
        Assert.Equal("P2", Session.dh.GetValue("allocation/result/project_code", 2))
        Assert.Equal("750", Session.dh.GetValue("allocation/result/left_amount", 2))
        Assert.Equal("D1", Session.dh.GetValue("allocation/result/left_department_code", 2))
        Assert.Equal("2026/12/16", Session.dh.GetValue("allocation/result/journal_date", 2))

        ' A later run over fewer projects leaves none of the earlier run's rows behind.
        oah.InitializeAllocation()
        oah.SetSandardValue("P3", "D1", 5)
        Assert.True(Allocate(oah, "D1", 1000))
        Assert.Equal(2, Session.dh.GetNum("allocation/result/journal_date"))
        Assert.Equal("1000", Session.dh.GetValue("allocation/result/left_amount", 1))
    End Sub

    <Fact>
    Public Sub RoundedSharesAddUpToTheOverheadWithTheRestOnTheLargest()
        Dim oah As New ObcAllocationHandler
        oah.InitializeAllocation()
        oah.SetSandardValue("P1", "D1", 1)
        oah.SetSandardValue("P2", "D1", 2)
        oah.SetSandardValue("P3", "D1", 1)

        ' Standards 1, 2 and 1 give exact shares of 2500.25, 5000.5 and 2500.25; the expected
        ' 2500, 5001 and 2500 add back to exactly 10001, with the odd unit on P2.
        Assert.True(Allocate(oah, "D1", 10001))

        Assert.Equal("2500", Session.dh.GetValue("allocation/output/result_value", 0))
        Assert.Equal("5001", Session.dh.GetValue("allocation/output/result_value", 1))
        Assert.Equal("2500", Session.dh.GetValue("allocation/output/result_value", 2))
        Assert.Equal(0.29, CommonLibrary.ToRoundDown(0.29, 2))
    End Sub

    <Fact>
    Public Sub NoMatchingStandardFailsWithError102AndNoJournal()
        Dim oah As New ObcAllocationHandler
        oah.InitializeAllocation()
        oah.SetSandardValue("P1", "D1", 10)

        ' There is no standard for D9, so the run fails with code 102 and writes no journal rows.
        Assert.False(Allocate(oah, "D9", 1000))

        Assert.Equal("102", Session.dh.GetValue("error/error_code", 0))
        Assert.Equal(0, Session.dh.GetNum("allocation/result/journal_date"))
    End Sub

End Class
