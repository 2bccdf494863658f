''' <summary>
''' Builds a sample allocation through an ObcAllocationHandler: it sets left item codes, a 10000
''' overhead with blank right-side codes, and nine standard values spread over projects P1 to P3
''' with standard codes 1 to 3, then runs Execute and reports success or failure in a message box.
''' </summary>
Module Main
    Public Sub RunTest()
        Dim test_handler As AllocationHandler
        test_handler = New ObcAllocationHandler
        test_handler.AllocationType = AllocationHandler.ALLOCATION_TYPE_WORK_TIME
        test_handler.SetItemCode("101", "1", "201", "1")
        test_handler.SetOverheadValue("", "", "", "", 10000)
        test_handler.SetSandardValue("P1", "1", 1.1)
        test_handler.SetSandardValue("P1", "2", 1.2)
        test_handler.SetSandardValue("P1", "3", 1.3)
        test_handler.SetSandardValue("P2", "1", 2.1)
        test_handler.SetSandardValue("P2", "2", 2.2)
        test_handler.SetSandardValue("P2", "3", 2.3)
        test_handler.SetSandardValue("P3", "1", 3.1)
        test_handler.SetSandardValue("P3", "2", 3.2)
        test_handler.SetSandardValue("P3", "3", 3.3)
        If test_handler.Execute() Then
            MsgBox("配賦処理完了")
        Else
            MsgBox("配賦処理失敗")
        End If
    End Sub

End Module
