' Spreads one overhead amount across projects in proportion to their standard values and turns the
' result into journal rows. Every input, intermediate and output value lives in the shared
' Session.dh key store under allocation/ paths. Callers first fill the store through SetItemCode,
' SetOverheadValue, SetSandardValue and the department and date properties, then call Execute,
' which sums, splits and writes journal rows in that order and stops at the first failure. A
' failure in the summing or splitting step returns False and records error/error_code and
' error/error_message at index 0 rather than throwing. CSV reading and thin store wrappers work on
' the same shared store.
Imports AllocationAppication.Common

Public Class AllocationHandler

#Region "定数定義"
    Public Const ALLOCATION_TYPE_WORK_TIME As Integer = 1
#End Region

#Region "床変数定義"
    ''' <summary>
    ''' Held as an Integer although AllocationType exposes it as String, so a set converts the
    ''' string and a non-numeric value raises InvalidCastException.
    ''' </summary>
    Private allocation_type As Integer
    ''' <summary>
    ''' Standard code matched against allocation/input/standard_code in SummaryStandardValue; only
    ''' input rows carrying this code add to the project totals.
    ''' </summary>
    Private allocation_standard As String
#End Region

#Region "プロパティ定義"
    Public Property AllocationType() As String
        Get
            Return allocation_type
        End Get
        Set(ByVal Value As String)
            allocation_type = Value
        End Set
    End Property
    Public Property AllocationStandard() As String
        Get
            Return allocation_standard
        End Get
        Set(ByVal Value As String)
            allocation_standard = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept in the store at index 0 rather than in a field, so CreateAllocationJournalData reads
    ''' the same value straight from allocation/input/department_code.
    ''' </summary>
    Public Property AllocationDepartment() As String
        Get
            Return Session.dh.GetValue("allocation/input/department_code", 0)
        End Get
        Set(ByVal Value As String)
            Session.dh.SetValue("allocation/input/department_code", 0, Value)
        End Set
    End Property
    ''' <summary>
    ''' Stored at index 0 of allocation/input/allocation_date, which the journal step copies onto
    ''' every journal row it writes.
    ''' </summary>
    Public Property AllocationDate() As String
        Get
            Return Session.dh.GetValue("allocation/input/allocation_date", 0)
        End Get
        Set(ByVal Value As String)
            Session.dh.SetValue("allocation/input/allocation_date", 0, Value)
        End Set
    End Property
#End Region

#Region "配賦ロジック"
    ''' <summary>
    ''' Left-side codes occupy single slots at index 0 and are copied unchanged onto each
    ''' per-project journal row.
    ''' </summary>
    Public Sub SetItemCode(ByVal left_item_code As String, ByVal left_item_name As String, ByVal left_support_code As String, ByVal left_support_name As String)
        Session.dh.SetValue("allocation/left_item_code", 0, left_item_code)
        Session.dh.SetValue("allocation/left_item_name", 0, left_item_name)
        Session.dh.SetValue("allocation/left_support_code", 0, left_support_code)
        Session.dh.SetValue("allocation/left_support_name", 0, left_support_name)
    End Sub
    ''' <summary>
    ''' Right-side codes and the overhead go to index 0; the overhead is the total that
    ''' CaluclateAllocation splits and the amount placed on journal row 0.
    ''' </summary>
    Public Sub SetOverheadValue(ByVal item_code As String, ByVal item_name As String, ByVal support_code As String, ByVal support_name As String, ByVal value As Integer)
        Session.dh.SetValue("allocation/right_item_code", 0, item_code)
        Session.dh.SetValue("allocation/right_item_name", 0, item_name)
        Session.dh.SetValue("allocation/right_support_code", 0, support_code)
        Session.dh.SetValue("allocation/right_support_name", 0, support_name)
        Session.dh.SetValue("allocation/overhead", 0, value)
    End Sub
    Public Function SetSandardValue(ByVal project_code As String, ByVal standard_code As String, ByVal value As Double) As Boolean
        Try
            Dim p As Long
            ' The next index is the current count of project_code entries, so each call appends
            ' one row and the project, standard code and value lists stay aligned by index. Any
            ' exception returns False without writing an error code.
            p = Session.dh.GetNum("allocation/input/project_code")
            Session.dh.SetValue("allocation/input/project_code", p, project_code)
            Session.dh.SetValue("allocation/input/standard_code", p, standard_code)
            Session.dh.SetValue("allocation/input/standard_value", p, value)
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Each step reads what the previous one wrote: value_sum must exist before splitting, and
    ''' result_value before journal rows are built.
    ''' </summary>
    Public Function Execute() As Boolean
        If Not SummaryStandardValue() Then
            Return False
        End If
        If Not CaluclateAllocation() Then
            Return False
        End If
        ' Runs outside any Try, so an exception here propagates out of Execute instead of becoming
        ' a False return.
        CreateAllocationJournalData()
        Return True
    End Function
    Private Function SummaryStandardValue() As Boolean
        Try
            Dim i As Long
            Dim flag As Boolean
            ' Starts as one empty slot; the first new code fills slot 0 and each later new code
            ' grows the array by one, so codes keep first-seen order without duplicates. With no
            ' input rows the single Nothing slot remains and yields one output entry with a sum of
            ' 0.
            Dim small_project(0) As String
            Dim small_project_total As Double
            i = 0
            For p As Long = 0 To Session.dh.GetNum("allocation/input/project_code") - 1
                flag = True
                For s As Long = 0 To small_project.Length - 1
                    If Not IsNothing(small_project(s)) Then
                        If small_project(s).Equals(Session.dh.GetValue("allocation/input/project_code", p)) Then
                            flag = False
                            Exit For
                        End If
                    End If
                Next
                If flag Then
                    If Not IsNothing(small_project(0)) Then
                        ReDim Preserve small_project(small_project.Length)
                    End If
                    small_project(small_project.Length - 1) = Session.dh.GetValue("allocation/input/project_code", p)
                End If
            Next
            i = 0
            For s As Long = 0 To small_project.Length - 1
                small_project_total = 0
                ' Output index s follows small_project, so value_sum and later result_value line
                ' up with output/project_code.
                Session.dh.SetValue("allocation/output/project_code", s, small_project(s))
                For i = 0 To Session.dh.GetNum("allocation/input/project_code") - 1
                    ' Adds standard_value of each input row for this project and the selected
                    ' standard; with the test data and a standard of "1", P1 sums to 1.1, P2 to
                    ' 2.1 and P3 to 3.1.
                    If Session.dh.GetValue("allocation/input/project_code", i).Equals(small_project(s)) And Session.dh.GetValue("allocation/input/standard_code", i).Equals(allocation_standard) Then
                        small_project_total = small_project_total + Session.dh.GetValue("allocation/input/standard_value", i)
                    End If
                Next
                Session.dh.SetValue("allocation/output/value_sum", s, small_project_total)
            Next
        Catch e As Exception
            Session.dh.SetValue("error/error_code", 0, "101")
            Session.dh.SetValue("error/error_message", 0, e.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Leaves the left_, right_ and overhead keys untouched, so item codes and the overhead survive
    ''' this reset.
    ''' </summary>
    Public Sub InitializeAllocation()
        Me.Clear("allocation/input")
        Me.Clear("allocation/output")
        Me.Clear("allocation/result")
    End Sub
    ''' <summary>
    ''' Clears only the journal rows, keeping inputs and computed output values in the store.
    ''' </summary>
    Public Sub InitializeAllocationResult()
        Me.Clear("allocation/result")
    End Sub
    Private Function CaluclateAllocation() As Boolean
        Try
            Dim i As Long
            Dim deta_sum As Double, Payment As Double, Summerize As Double, PaymentTotal As Double
            Dim ResidualValue As Double, PaymentValue As Double, PercentValue As Double
            Dim LargeIndex As Long, LargeValue As Double
            Summerize = Session.dh.GetValue("allocation/overhead", 0)
            ResidualValue = Summerize
            LargeIndex = 0
            LargeValue = 0
            For i = 0 To Session.dh.GetNum("allocation/output/value_sum") - 1
                deta_sum = deta_sum + Session.dh.GetValue("allocation/output/value_sum", i)
                ' The strict comparison starting from 0 keeps the first index on ties; this entry
                ' later receives the final remainder.
                If LargeValue < Session.dh.GetValue("allocation/output/value_sum", i) Then
                    LargeIndex = i
                    LargeValue = Session.dh.GetValue("allocation/output/value_sum", i)
                End If
            Next
            ' A total below 1, including the all-zero case, is raised and reported as error 102,
            ' so after this point the deta_sum > 0 checks always pass.
            If deta_sum < 1 Then
                Throw New Exception("基準値がありません")
            End If
            i = 0
            For i = 0 To Session.dh.GetNum("allocation/output/value_sum") - 1
                If deta_sum > 0 Then
                    ' Each share is the overhead times the entry's fraction of the total, passed
                    ' to ToRoundDown with 0 digits. Example: overhead 10000 and sums 1.1, 2.1, 3.1
                    ' (total 6.3) give 1746, 3333 and 4920 when rounded down, so 9999 is paid and
                    ' 1 remains.
                    Payment = CommonLibrary.ToRoundDown(Summerize * Session.dh.GetValue("allocation/output/value_sum", i) / deta_sum, 0)
                    Session.dh.SetValue("allocation/output/result_value", i, Payment)
                Else
                    Session.dh.SetValue("allocation/output/result_value", i, 0)
                End If
                ResidualValue = ResidualValue - Payment
                PaymentTotal = PaymentTotal + Payment
            Next
            '最大支払額の数値を変更
            i = 0
            ' Spreads the remainder back in proportion to each rounded share using CInt, which
            ' rounds halves to even; PaymentValue tracks what is still unassigned after those
            ' additions.
            PaymentValue = ResidualValue
            For i = 0 To Session.dh.GetNum("allocation/output/value_sum") - 1
                If deta_sum > 0 Then
                    PercentValue = Session.dh.GetValue("allocation/output/result_value", i)
                    ' Example: a remainder of 1 times 1746/9999, 3333/9999 or 4920/9999 rounds to
                    ' 0, so no entry changes and PaymentValue stays 1.
                    Session.dh.SetValue("allocation/output/result_value", i, Session.dh.GetValue("allocation/output/result_value", i) + CInt(ResidualValue * (PercentValue / PaymentTotal)))
                End If
                PaymentValue = PaymentValue - CInt(ResidualValue * (PercentValue / PaymentTotal))
            Next
            ' Whatever is left goes to the entry with the largest sum so the results add up
            ' exactly to the overhead; in the example P3 becomes 4921, giving 1746 + 3333 + 4921 =
            ' 10000.
            Session.dh.SetValue("allocation/output/result_value", LargeIndex, Session.dh.GetValue("allocation/output/result_value", LargeIndex) + PaymentValue)
        Catch e As Exception
            Session.dh.SetValue("error/error_code", 0, "102")
            Session.dh.SetValue("error/error_message", 0, e.Message)
            Return False
        End Try
        Return True
    End Function
    Private Sub CreateAllocationJournalData()
        Dim index As Long
        Dim p As Long
        index = 0
        ' Row 0 carries the right side only: department, right-side codes and the full overhead,
        ' with every left field blank.
        Session.dh.SetValue("allocation/result/journal_date", 0, Session.dh.GetValue("allocation/input/allocation_date", 0))
        Session.dh.SetValue("allocation/result/project_code", 0, "")
        Session.dh.SetValue("allocation/result/left_department_code", 0, "")
        Session.dh.SetValue("allocation/result/left_item_code", 0, "")
        Session.dh.SetValue("allocation/result/left_item_name", 0, "")
        Session.dh.SetValue("allocation/result/left_support_code", 0, "")
        Session.dh.SetValue("allocation/result/left_support_name", 0, "")
        Session.dh.SetValue("allocation/result/left_amount", 0, "")
        Session.dh.SetValue("allocation/result/left_tax", 0, "")
        Session.dh.SetValue("allocation/result/right_department_code", 0, Session.dh.GetValue("allocation/input/department_code", 0))
        ' p still holds its default of 0 here, so index 0 of the right-side keys is read.
        Session.dh.SetValue("allocation/result/right_item_code", 0, Session.dh.GetValue("allocation/right_item_code", p))
        Session.dh.SetValue("allocation/result/right_item_name", 0, Session.dh.GetValue("allocation/right_item_name", p))
        Session.dh.SetValue("allocation/result/right_support_code", 0, Session.dh.GetValue("allocation/right_support_code", p))
        Session.dh.SetValue("allocation/result/right_support_name", 0, Session.dh.GetValue("allocation/right_support_name", p))
        Session.dh.SetValue("allocation/result/right_amount", 0, Session.dh.GetValue("allocation/overhead", p))
        Session.dh.SetValue("allocation/result/right_tax", 0, "")
        Session.dh.SetValue("allocation/result/memo", 0, "")
        For p = 0 To Session.dh.GetNum("allocation/output/project_code") - 1
            ' Only projects with a positive result get a row, numbered consecutively from 1, so
            ' journal row numbers need not match output indices.
            If CLng(Session.dh.GetValue("allocation/output/result_value", p)) > 0 Then
                index = index + 1
                Session.dh.SetValue("allocation/result/journal_date", index, Session.dh.GetValue("allocation/input/allocation_date", 0))
                Session.dh.SetValue("allocation/result/project_code", index, Session.dh.GetValue("allocation/output/project_code", p))
                Session.dh.SetValue("allocation/result/left_department_code", index, Session.dh.GetValue("allocation/input/department_code", 0))
                Session.dh.SetValue("allocation/result/left_item_code", index, Session.dh.GetValue("allocation/left_item_code", 0))
                Session.dh.SetValue("allocation/result/left_item_name", index, Session.dh.GetValue("allocation/left_item_name", 0))
                Session.dh.SetValue("allocation/result/left_support_code", index, Session.dh.GetValue("allocation/left_support_code", 0))
                Session.dh.SetValue("allocation/result/left_support_name", index, Session.dh.GetValue("allocation/left_support_name", 0))
                Session.dh.SetValue("allocation/result/left_amount", index, Session.dh.GetValue("allocation/output/result_value", p))
                Session.dh.SetValue("allocation/result/left_tax", index, "")
                Session.dh.SetValue("allocation/result/right_department_code", index, "")
                Session.dh.SetValue("allocation/result/right_item_code", index, "")
                Session.dh.SetValue("allocation/result/right_item_name", index, "")
                Session.dh.SetValue("allocation/result/right_support_code", index, "")
                Session.dh.SetValue("allocation/result/right_support_name", index, "")
                Session.dh.SetValue("allocation/result/right_amount", index, "")
                Session.dh.SetValue("allocation/result/right_tax", index, "")
                Session.dh.SetValue("allocation/result/memo", index, "")
            End If
        Next
    End Sub

    Public Overridable Function SendData() As Boolean

    End Function
#End Region

#Region "ファイル処理"
    Public Sub SetFileProperty(ByVal point As Integer, ByVal key As String)
        ' Each call appends point and key at the next index of their own lists, so the two lists
        ' pair up by index only while they are cleared and filled together.
        Session.dh.SetValue("csv_detail_import/point", Session.dh.GetNum("csv_detail_import/point"), point)
        Session.dh.SetValue("csv_detail_import/parameter", Session.dh.GetNum("csv_detail_import/parameter"), key)
    End Sub
    Public Sub ClearFileProperty()
        Session.dh.Clear("csv_detail_import/point")
        Session.dh.Clear("csv_detail_import/parameter")
    End Sub
    ''' <summary>
    ''' Errors are stored as code 999 instead of being thrown, and False is returned.
    ''' </summary>
    Public Function ReadFile(ByVal file_path As String) As Boolean
        Try
            Session.cfh.OpenFile(file_path, CSVFileHandler.CSV_MODE_READ)
            ' Reads records until Peek returns True; what each ReadData call does with its record
            ' is handled inside Session.cfh.
            While Not Session.cfh.Peek
                Session.cfh.ReadData()
            End While
            Session.cfh.CloseFile()
        Catch e As Exception
            Session.dh.SetValue("error/error_code", 0, 999)
            Session.dh.SetValue("error/error_message", 0, e.Message)
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "DataHandler Wrapper処理"
    ''' <summary>
    ''' Pass-throughs to Session.dh so callers can read and write the shared store through the
    ''' handler.
    ''' </summary>
    Public Function GetValue(ByVal key As String, ByVal no As Long) As Object
        Return Session.dh.GetValue(key, no)
    End Function
    Public Sub SetValue(ByVal key As String, ByVal no As Long, ByVal value As Object)
        Session.dh.SetValue(key, no, value)
    End Sub
    Public Function GetNum(ByVal key As String) As Long
        Return Session.dh.GetNum(key)
    End Function
    Public Function Clear(ByVal key As String) As Long
        Session.dh.Clear(key)
    End Function
#End Region

End Class
