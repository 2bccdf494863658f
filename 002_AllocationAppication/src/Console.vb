' Loads five input files into data kept under slash-separated keys through Session.dh, shows each
' in a grid, and then runs a two-stage overhead allocation whose rows are written to a
' spreadsheet. Each import button clears its keys, maps file field positions to keys through
' Session.alh, reads the file, binds the grid and finally sets an import_or_not flag. The
' allocation button checks only the project and timesheet flags. It then builds standard values
' from the timesheet keyed by department and allocates each department overhead row. Next it adds
' standards keyed by employee and allocates each labour overhead row. After every Execute the
' result rows are appended to allocation/link, which the print step lays out column by column.
Imports AllocationAppication.Common

Public Class Console
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後に初期化処理を追加してください。

    End Sub

    '補助クラスオブジェクト作成
    Private current_session As New Session

#End Region
 
    '******************************
    '* TabPanel menu_bar の処理
    '* 以下  menu_bar の処理 
    '******************************

#Region "MENU EXIT BUTTON"
    ''' <summary>
    ''' End stops the whole application at once rather than closing only this form.
    ''' </summary>
    Private Sub menu_item_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_item_exit.Click
        End
    End Sub
#End Region

#Region "GYOUMU SELECT"
    Private Sub TabPage4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmdImportProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportProject.Click
        ' The same open-file dialog serves every import; picking a file only fills the path box,
        ' and nothing is read until the matching import button is pressed.
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            import_file_project.Text = ofd.FileName()
        End If
    End Sub


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearMessage()
        If export_folder_allocation.Text.Equals("") Then
            ShowMessage("配賦結果出力先が指定されていません")
        End If
    End Sub
#End Region

    Private Sub cmdInportEmployee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInportEmployee.Click
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            import_file_employee.Text = ofd.FileName()
        End If
    End Sub

    Private Sub cmdImportWork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportWork.Click
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            import_file_work.Text = ofd.FileName()
        End If
    End Sub

    Private Sub cmdExportAllocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportAllocation.Click
        ' SelectedPath carries no trailing separator, so the code that builds the output file
        ' names appends "\" itself.
        If fbd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            export_folder_allocation.Text = fbd.SelectedPath()
        End If
    End Sub

    ''' <summary>
    ''' Runs the full allocation: checks the inputs, fills the standard values, allocates both kinds
    ''' of overhead row by row, appends the results to allocation/link, and optionally writes the
    ''' ledger-link file before printing the result list.
    ''' </summary>
    Private Sub cmdAllocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllocation.Click
        Dim oah As New ObcAllocationHandler
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Disabling the form blocks further clicks during the long loops; the Finally block
            ' turns it back on on every path, including the Exit Sub branches inside the Try.
            Me.Enabled = False
            Dim i As Long
            Dim value As Double
            Dim result_counter As Long = 0
            ClearMessage()
            ' Or evaluates both flag reads; the run is refused if either flag is not exactly
            ' "true". The employee and overhead imports set their own flags, but this check does
            ' not read them.
            If Not Session.dh.GetValue("import_or_not/project", 0).Equals("true") Or _
               Not Session.dh.GetValue("import_or_not/work_time", 0).Equals("true") Then
                MsgBox("配賦処理を行う前にプロジェクトデータ、勤怠データを設定する必要があります")
                ' Exit Sub inside the Try still runs the Finally block, so the cursor and the
                ' enabled state are restored.
                Exit Sub
            Else
                If export_folder_allocation.Text.Equals("") Then
                    ' The status text written here is cleared again by the Finally block, so after
                    ' the early exit only the message box remains.
                    ShowMessage("配賦結果出力先が指定されていません")
                    Exit Sub
                End If

                '初期化処理
                oah.AllocationType = AllocationHandler.ALLOCATION_TYPE_WORK_TIME
                ' AllocationType is assigned before this call, so the engine is initialised for
                ' the work-time type.
                oah.InitializeAllocation()   '配賦エンジン(Year)を初期化する
                ' Link rows of an earlier run are dropped, so only this run's rows are printed.
                Session.dh.Clear("allocation/link")
                ' The date text is passed on as typed, without any check or conversion here.
                oah.AllocationDate = allocation_date.Text

                '直課の集計
                '配賦基準を設定 基準はプロジェクトと部門コード 値は時間を集計
                For i = 0 To Session.dh.GetNum("work_time/project_code") - 1
                    ' Progress is shown 1-based; for i = 0 the text reports the first row.
                    status.Text = "配賦基準データの設定を行っています･･･" + CStr(i + 1) + "件目を処理中･･･"
                    ' A blank time becomes 0 because CDbl("") would throw. Text such as "7.5"
                    ' becomes 7.5, and non-numeric text throws and is caught by the Catch below.
                    If Session.dh.GetValue("work_time/time", i).Equals("") Then
                        value = 0
                    Else
                        value = CDbl(Session.dh.GetValue("work_time/time", i))
                    End If
                    ' In this first pass the standard is keyed by project and department code,
                    ' which the department overhead loop below relies on.
                    oah.SetSandardValue(Session.dh.GetValue("work_time/project_code", i), _
                                        Session.dh.GetValue("work_time/department_code", i), _
                                        value)
                Next

                '部門別間接費を配賦基準に従って配賦し、結果を集計
                For i = 0 To Session.dh.GetNum("overhead_department/department_code") - 1
                    status.Text = "部門別間接費の配賦処理を行っています･･･" + CStr(i + 1) + "件目を処理中･･･"

                    ' The same department code serves as both the department and the standard key,
                    ' so it must match the department codes used as keys in the first standard
                    ' loop.
                    oah.AllocationDepartment = Session.dh.GetValue("overhead_department/department_code", i)
                    oah.AllocationStandard = Session.dh.GetValue("overhead_department/department_code", i)
                    oah.SetItemCode(Session.dh.GetValue("overhead_department/item_code", i), _
                                    Session.dh.GetValue("overhead_department/item_name", i), _
                                    "", _
                                    "")
                    ' Per overhead row the order is: item code, result reset, overhead value,
                    ' Execute, copy out. The results are copied before the next row begins.
                    oah.InitializeAllocationResult()
                    ' CInt rounds to the nearest even integer on a tie, so "1234.5" becomes 1234
                    ' and "1235.5" becomes 1236. A blank or non-numeric amount, or one outside the
                    ' Int32 range, throws.
                    oah.SetOverheadValue(Session.dh.GetValue("overhead_department/item_code", i), _
                                         Session.dh.GetValue("overhead_department/item_name", i), _
                                         "", _
                                         "", _
                                         CInt(Session.dh.GetValue("overhead_department/amount", i)))
                    ' Execute spreads the single overhead row set just before it over the standard
                    ' values accumulated so far.
                    oah.Execute()
                    ' The running counter is threaded through every call, so rows from both
                    ' overhead loops land consecutively in allocation/link. If the first Execute
                    ' yields 3 rows they take indexes 0 to 2, and the next call starts at 3.
                    result_counter = OutputAllocationResult(result_counter)
                Next
                '直課の集計
                '配賦基準を設定 基準はプロジェクトと社員コード 値は時間を集計
                For i = 0 To Session.dh.GetNum("work_time/project_code") - 1
                    ' The second pass keys the standard by project and employee code, matching the
                    ' employee_code used as the standard for labour overhead below.
                    status.Text = "配賦基準データの設定を行っています･･･" + CStr(i + 1) + "件目を処理中･･･"
                    If Session.dh.GetValue("work_time/time", i).Equals("") Then
                        value = 0
                    Else
                        value = CDbl(Session.dh.GetValue("work_time/time", i))
                    End If
                    oah.SetSandardValue(Session.dh.GetValue("work_time/project_code", i), _
                                        Session.dh.GetValue("work_time/employee_code", i), _
                                        value)
                Next

                '労務間接費を配賦基準に従って配賦し、結果を集計
                For i = 0 To Session.dh.GetNum("overhead_hr/employee_code") - 1
                    status.Text = "労務間接費の配賦処理を行っています･･･" + CStr(i + 1) + "件目を処理中･･･"
                    ' The department is looked up from the employee import, so labour overhead
                    ' needs that file loaded even though the check at the start does not require
                    ' it.
                    oah.AllocationDepartment = GetDepartmentCodeFromEmployeeCode(Session.dh.GetValue("overhead_hr/employee_code", i))
                    oah.AllocationStandard = Session.dh.GetValue("overhead_hr/employee_code", i)

                    oah.SetItemCode(Session.dh.GetValue("overhead_hr/item_code", i), _
                                    Session.dh.GetValue("overhead_hr/item_name", i), _
                                    "", _
                                    "")
                    oah.InitializeAllocationResult()
                    oah.SetOverheadValue(Session.dh.GetValue("overhead_hr/item_code", i), _
                                         Session.dh.GetValue("overhead_hr/item_name", i), _
                                         "", _
                                         "", _
                                         CInt(Session.dh.GetValue("overhead_hr/amount", i)))
                    ' Execute here uses the employee-keyed standards added in the second standard
                    ' loop.
                    oah.Execute()
                    result_counter = OutputAllocationResult(result_counter)
                Next

                '勘定奉行 ライセンスの場合
                If CType(System.Configuration.ConfigurationSettings.AppSettings("lisence"), String).Equals("writeup") Then
                    'ライトアップファイル用の出力を実施し勘定奉行に自動取込みを行う
                    status.Text = "勘定奉行連動ファイルを作成しています･･････"
                    ' This branch runs only when the "lisence" setting equals "writeup" exactly,
                    ' because String.Equals is case-sensitive. The folder gets a trailing
                    ' backslash because SelectedPath has none.
                    oah.SetFilePath(export_folder_allocation.Text + "\")
                    oah.SendData()
                End If
                status.Text = "配賦結果一覧表を作成しています･･････"
                ' The print step is handed the same object that OutputAllocationResult filled, so
                ' it can read the allocation/link keys.
                Session.ph.data = Session.dh
                ' 出力テンプレートの設定を行う
                Session.ph.SetControlSettings("1", System.Configuration.ConfigurationSettings.AppSettings("template_file"), PrintHandler.DATE_STYLE_DATE2ANDTIMESLASH, PrintHandler.PAGE_STYLE_PAGE_ONLY, 6, 1, 62, 68, "ax", "")
                ' Each detail setting ties one allocation/link key to a spreadsheet column letter;
                ' the first argument "1" matches the id given to SetControlSettings just above.
                Session.ph.SetDetailSettings("1", "allocation/link/journal_date", "A", 0, PrintHandler.ALLIGNMENT_RIGHT, "")

                ' 出力ファイル名を設定する
                Session.ph.OutPutFileName = export_folder_allocation.Text + "\result_" + Format(Now, "yyyyMMddHHmm") + ".xls"

                ' テンプレートファイルの設定
                Session.ph.TemplateFileName = System.Configuration.ConfigurationSettings.AppSettings("template_file")

                'A列　計上日付
                Session.ph.SetDetailSettings("1", "allocation/link/journal_date", "A", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'B列　プロジェクトコード
                Session.ph.SetDetailSettings("1", "allocation/link/project_code", "B", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'C列　プロジェクト名
                Session.ph.SetDetailSettings("1", "allocation/link/project_name", "C", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'D列　貸方部門コード
                Session.ph.SetDetailSettings("1", "allocation/link/left_department_code", "D", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'E列　貸方科目コード
                Session.ph.SetDetailSettings("1", "allocation/link/left_item_code", "E", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'F列　貸方科目名称
                Session.ph.SetDetailSettings("1", "allocation/link/left_item_name", "F", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'G列　貸方補助コード
                Session.ph.SetDetailSettings("1", "allocation/link/left_support_code", "G", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'H列　貸方補助名称
                Session.ph.SetDetailSettings("1", "allocation/link/left_support_name", "H", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'I列　貸方金額
                Session.ph.SetDetailSettings("1", "allocation/link/left_amount", "I", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'J列　貸方消費税
                Session.ph.SetDetailSettings("1", "allocation/link/left_tax", "J", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'K列　借方部門コード
                Session.ph.SetDetailSettings("1", "allocation/link/right_department_code", "K", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'L列　借方科目コード
                Session.ph.SetDetailSettings("1", "allocation/link/right_item_code", "L", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'M列　借方科目名称
                Session.ph.SetDetailSettings("1", "allocation/link/right_item_name", "M", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'N列　借方補助コード
                Session.ph.SetDetailSettings("1", "allocation/link/right_support_code", "N", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'O列　借方補助名称
                Session.ph.SetDetailSettings("1", "allocation/link/right_support_name", "O", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'P列　借方金額
                Session.ph.SetDetailSettings("1", "allocation/link/right_amount", "P", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'Q列　借方消費税
                Session.ph.SetDetailSettings("1", "allocation/link/right_tax", "Q", 0, PrintHandler.ALLIGNMENT_RIGHT, "")
                'R列　摘要
                Session.ph.SetDetailSettings("1", "allocation/link/memo", "R", 0, PrintHandler.ALLIGNMENT_RIGHT, "")

                ' The output name built above includes the year down to the minute, so runs in
                ' different minutes write separate files into the chosen folder.
                Call Session.ph.Print(True)
                ' The success message is reached only if every step above, including Print,
                ' returned without throwing.
                MsgBox("処理が正常に終了しました。", MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            ' The stack trace is shown first and then a generic failure notice; the exception's
            ' own message is not displayed.
            MsgBox(ex.StackTrace, MsgBoxStyle.OkOnly)
            MsgBox("処理が失敗しました。", MsgBoxStyle.OkOnly)
        Finally
            '終了処理
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Clearing the status here also removes any text ShowMessage wrote during this run.
            status.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Copies every row of allocation/result into allocation/link starting at result_counter, and
    ''' fills in the project name from the project import. It returns the next free link index. For
    ''' 4 result rows and result_counter 3, it writes indexes 3 to 6 and returns 7.
    ''' </summary>
    Private Function OutputAllocationResult(ByVal result_counter As Long) As Long
        Dim loop_counter As Long
        ' The number of result rows is taken from the journal_date key alone, so each result row
        ' is expected to have a journal date.
        For loop_counter = 0 To Session.dh.GetNum("allocation/result/journal_date") - 1
            Session.dh.SetValue("allocation/link/journal_date", result_counter, Session.dh.GetValue("allocation/result/journal_date", loop_counter))
            Session.dh.SetValue("allocation/link/project_code", result_counter, Session.dh.GetValue("allocation/result/project_code", loop_counter))
            'プロジェクト名
            Session.dh.SetValue("allocation/link/project_name", result_counter, GetProjectName(Session.dh.GetValue("allocation/result/project_code", loop_counter)))
            'D列　貸方部門コード
            Session.dh.SetValue("allocation/link/left_department_code", result_counter, Session.dh.GetValue("allocation/result/left_department_code", loop_counter))
            'E列　貸方科目コード
            Session.dh.SetValue("allocation/link/left_item_code", result_counter, Session.dh.GetValue("allocation/result/left_item_code", loop_counter))
            'F列　貸方科目名称
            Session.dh.SetValue("allocation/link/left_item_name", result_counter, Session.dh.GetValue("allocation/result/left_item_name", loop_counter))
            'G列　貸方補助コード
            Session.dh.SetValue("allocation/link/left_support_code", result_counter, Session.dh.GetValue("allocation/result/left_support_code", loop_counter))
            'H列　貸方補助名称
            Session.dh.SetValue("allocation/link/left_support_name", result_counter, Session.dh.GetValue("allocation/result/left_support_name", loop_counter))
            'I列　貸方金額
            Session.dh.SetValue("allocation/link/left_amount", result_counter, Session.dh.GetValue("allocation/result/left_amount", loop_counter))
            'J列　貸方消費税
            Session.dh.SetValue("allocation/link/left_tax", result_counter, Session.dh.GetValue("allocation/result/left_tax", loop_counter))
            'K列　借方部門コード
            Session.dh.SetValue("allocation/link/right_department_code", result_counter, Session.dh.GetValue("allocation/result/right_department_code", loop_counter))
            'L列　借方科目コード
            Session.dh.SetValue("allocation/link/right_item_code", result_counter, Session.dh.GetValue("allocation/result/right_item_code", loop_counter))
            'M列　借方科目名称
            Session.dh.SetValue("allocation/link/right_item_name", result_counter, Session.dh.GetValue("allocation/result/right_item_name", loop_counter))
            'N列　借方補助コード
            Session.dh.SetValue("allocation/link/right_support_code", result_counter, Session.dh.GetValue("allocation/result/right_support_code", loop_counter))
            'O列　借方補助名称
            Session.dh.SetValue("allocation/link/right_support_name", result_counter, Session.dh.GetValue("allocation/result/right_support_name", loop_counter))
            'P列　借方金額
            Session.dh.SetValue("allocation/link/right_amount", result_counter, Session.dh.GetValue("allocation/result/right_amount", loop_counter))
            'Q列　借方消費税
            Session.dh.SetValue("allocation/link/right_tax", result_counter, Session.dh.GetValue("allocation/result/right_tax", loop_counter))
            'R列　摘要
            Session.dh.SetValue("allocation/link/memo", result_counter, Session.dh.GetValue("allocation/result/memo", loop_counter))
            ' The link index advances separately from loop_counter, because link rows from earlier
            ' Execute calls already occupy the lower indexes.
            result_counter += 1
        Next
        Return result_counter
    End Function

    ''' <summary>
    ''' Scans the project rows from index 0 and returns the name of the first matching code, so with
    ''' duplicate codes the earliest row wins. If the loop finishes without a match, the function
    ''' ends without Return and yields Nothing.
    ''' </summary>
    Function GetProjectName(ByVal project_code As String) As String
        Dim loop_counter As Long
        For loop_counter = 0 To Session.dh.GetNum("project/project_code")
            If Session.dh.GetValue("project/project_code", loop_counter).Equals(project_code) Then
                Return Session.dh.GetValue("project/project_name", loop_counter)
            End If
        Next
    End Function

    ''' <summary>
    ''' Scans the employee rows from index 0 and returns the department of the first matching code.
    ''' If the loop finishes without a match, the function ends without Return and yields Nothing.
    ''' </summary>
    Function GetDepartmentCodeFromEmployeeCode(ByVal employee_code As String) As String
        Dim loop_counter As Long
        For loop_counter = 0 To Session.dh.GetNum("employee/employee_code")
            If Session.dh.GetValue("employee/employee_code", loop_counter).Equals(employee_code) Then
                Return Session.dh.GetValue("employee/department_code", loop_counter)
            End If
        Next
    End Function

    Private Sub ClearMessage()
        status.Text = ""
    End Sub

    ''' <summary>
    ''' The message appears both as a modal box and in the status bar.
    ''' </summary>
    Private Sub ShowMessage(ByVal message As String)
        MsgBox(message)
        status.Text = message
    End Sub

    ''' <summary>
    ''' ReadFile returns False on failure instead of throwing; the failure is raised here for the
    ''' import's Catch.
    ''' </summary>
    Private Sub ReadImportFile(ByVal file_path As String)
        ' The exception text is the value stored at error/error_message index 0, which the import
        ' handlers' Catch blocks then show through ShowMessage.
        If Not Session.alh.ReadFile(file_path) Then
            Throw New System.IO.IOException(Session.dh.GetValue("error/error_message", 0))
        End If
    End Sub

    ''' <summary>
    ''' Reloads the timesheet. The previous work_time data is cleared before reading, so a failed
    ''' read leaves the grid bound to whatever it showed before, while the timesheet data itself is
    ''' gone.
    ''' </summary>
    Private Sub cmdImportWorkChange2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportWork2.Click
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False

            ClearMessage()

            '入力チェック
            If import_file_work.Text.Equals("") Then
                ShowMessage("勤怠データファイルが指定されていません")
            Else                               '○読込処理
                '表示データを削除
                Session.dh.Clear("work_time")

                'ファイルの読込設定
                Session.alh.ClearFileProperty()
                ' Each position maps one field of the file to a data path. The attribute rows below
                ' list the same fields in the same order.
                Session.alh.SetFileProperty(1, "work_time/project_code")
                ' Positions 1 to 4 are the first four fields of each line, in file order.
                Session.alh.SetFileProperty(2, "work_time/employee_code")
                Session.alh.SetFileProperty(3, "work_time/department_code")
                Session.alh.SetFileProperty(4, "work_time/time")

                'ファイルの読込み
                ReadImportFile(import_file_work.Text)

                Session.dh.SetValue("work_time/attribute", 0, "project_code")
                Session.dh.SetValue("work_time/attribute", 1, "employee_code")
                Session.dh.SetValue("work_time/attribute", 2, "department_code")
                Session.dh.SetValue("work_time/attribute", 3, "time")

                'データグリッドに表示
                work_grid.DataSource = Session.dh.GetDataView("work_time")
                ' This flag is set only after the read and the grid binding succeed, and the
                ' allocation button requires it.
                Session.dh.SetValue("import_or_not/work_time", 0, "true")
            End If
        Catch ex As System.Exception
            ShowMessage(ex.Message)
        Finally
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the project list, which the allocation needs both for the start check and for
    ''' project name lookups.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ClearMessage()

            '入力チェック
            If import_file_project.Text.Equals("") Then
                ShowMessage("プロジェクトデータファイルが指定されていません")
            Else                               '○読込処理
                '表示データを削除
                ' Clear removes every key containing its text; the "/" spares the timesheet's and
                ' the allocation's project_code keys.
                Session.dh.Clear("project/")
                ' The flag is cleared before reading and set again only at the end, so a failed
                ' reload blocks the allocation until a later load succeeds.
                Session.dh.Clear("import_or_not/project")

                'ファイルの読込設定
                Session.alh.ClearFileProperty()
                ' Field 1 of the project file is not mapped; only fields 2 and 3 are kept, as code
                ' and name.
                Session.alh.SetFileProperty(2, "project/project_code")
                Session.alh.SetFileProperty(3, "project/project_name")

                'ファイルの読込み
                ReadImportFile(import_file_project.Text)

                Session.dh.SetValue("project/attribute", 0, "project_code")
                Session.dh.SetValue("project/attribute", 1, "project_name")

                'データグリッドに表示
                project_grid.DataSource = Session.dh.GetDataView("project")
                ' If the read fails, control goes to the Catch block before this line, so the
                ' flag is not set by this attempt.
                Session.dh.SetValue("import_or_not/project", 0, "true")
            End If
        Catch ex As System.Exception
            ShowMessage(ex.Message)
        Finally
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the employee list, which provides the employee-to-department lookup used by the
    ''' labour overhead allocation.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ClearMessage()

            '入力チェック
            If import_file_employee.Text.Equals("") Then
                ShowMessage("従業員データファイルが指定されていません")
            Else                               '○読込処理
                '表示データを削除
                ' The "/" spares the timesheet's and the labour overhead's employee_code keys.
                Session.dh.Clear("employee/")
                Session.dh.Clear("import_or_not/employee")

                'ファイルの読込設定
                Session.alh.ClearFileProperty()
                ' Employee codes read here must match those in the labour overhead file; otherwise
                ' the department lookup finds no row.
                Session.alh.SetFileProperty(1, "employee/employee_code")
                Session.alh.SetFileProperty(2, "employee/employee_name")
                Session.alh.SetFileProperty(3, "employee/department_code")

                'ファイルの読込み
                ReadImportFile(import_file_employee.Text)

                Session.dh.SetValue("employee/attribute", 0, "employee_code")
                Session.dh.SetValue("employee/attribute", 1, "employee_name")
                Session.dh.SetValue("employee/attribute", 2, "department_code")

                'データグリッドに表示
                employee_grid.DataSource = Session.dh.GetDataView("employee")
                Session.dh.SetValue("import_or_not/employee", 0, "true")
            End If
        Catch ex As System.Exception
            ShowMessage(ex.Message)
        Finally
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the department overhead rows; each row becomes one Execute call during the
    ''' allocation.
    ''' </summary>
    Private Sub cmdImportOverheadDeparture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportOverheadDeparture.Click
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ClearMessage()

            '入力チェック
            If overhead_departure.Text.Equals("") Then
                ShowMessage("部門間接費データファイルが指定されていません")
            Else                               '○読込処理
                '表示データを削除
                Session.dh.Clear("overhead_department")

                'ファイルの読込設定
                Session.alh.ClearFileProperty()
                ' Department codes read here are used as both the allocation department and the
                ' standard key when the allocation runs.
                Session.alh.SetFileProperty(1, "overhead_department/department_code")
                Session.alh.SetFileProperty(2, "overhead_department/item_code")
                Session.alh.SetFileProperty(3, "overhead_department/item_name")
                Session.alh.SetFileProperty(4, "overhead_department/amount")

                'ファイルの読込み
                ReadImportFile(overhead_departure.Text)

                Session.dh.SetValue("overhead_department/attribute", 0, "department_code")
                Session.dh.SetValue("overhead_department/attribute", 1, "item_code")
                Session.dh.SetValue("overhead_department/attribute", 2, "item_name")
                Session.dh.SetValue("overhead_department/attribute", 3, "amount")

                'データグリッドに表示
                overhead_departur_grid.DataSource = Session.dh.GetDataView("overhead_department")
                ' The allocation start check does not read this flag.
                Session.dh.SetValue("import_or_not/overhead_department", 0, "true")
            End If
        Catch ex As System.Exception
            ShowMessage(ex.Message)
        Finally
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub cmdFileOverheadDeparture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileOverheadDeparture.Click
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            overhead_departure.Text = ofd.FileName()
        End If
    End Sub

    Private Sub cmdFileOvrheadHR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileOvrheadHR.Click
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            overhead_hr.Text = ofd.FileName()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the labour overhead rows; each row becomes one Execute call in the allocation's
    ''' second stage.
    ''' </summary>
    Private Sub cmdImportOverheadHR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportOverheadHR.Click
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ClearMessage()

            '入力チェック
            If overhead_hr.Text.Equals("") Then
                ShowMessage("労務間接費データファイルが指定されていません")
            Else                               '○読込処理
                '表示データを削除
                Session.dh.Clear("overhead_hr")

                'ファイルの読込設定
                Session.alh.ClearFileProperty()
                ' The employee code in field 1 serves as both the standard key and, through the
                ' employee data, the source of the department.
                Session.alh.SetFileProperty(1, "overhead_hr/employee_code")
                Session.alh.SetFileProperty(2, "overhead_hr/item_code")
                Session.alh.SetFileProperty(3, "overhead_hr/item_name")
                Session.alh.SetFileProperty(4, "overhead_hr/amount")

                'ファイルの読込み
                ReadImportFile(overhead_hr.Text)

                Session.dh.SetValue("overhead_hr/attribute", 0, "employee_code")
                Session.dh.SetValue("overhead_hr/attribute", 1, "item_code")
                Session.dh.SetValue("overhead_hr/attribute", 2, "item_name")
                Session.dh.SetValue("overhead_hr/attribute", 3, "amount")

                'データグリッドに表示
                overhead_hr_grid.DataSource = Session.dh.GetDataView("overhead_hr")
                ' The allocation start check does not read this flag.
                Session.dh.SetValue("import_or_not/overhead_hr", 0, "true")
            End If
        Catch ex As System.Exception
            ShowMessage(ex.Message)
        Finally
            Me.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Pre-fills every path box from the application settings, so the usual files can be imported
    ''' without opening the dialogs.
    ''' </summary>
    Private Sub Console_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        import_file_project.Text = System.Configuration.ConfigurationSettings.AppSettings("import_file_project")
        import_file_employee.Text = System.Configuration.ConfigurationSettings.AppSettings("import_file_employee")
        import_file_work.Text = System.Configuration.ConfigurationSettings.AppSettings("import_file_work")
        overhead_departure.Text = System.Configuration.ConfigurationSettings.AppSettings("overhead_departure")
        overhead_hr.Text = System.Configuration.ConfigurationSettings.AppSettings("overhead_hr")
        export_folder_allocation.Text = System.Configuration.ConfigurationSettings.AppSettings("result_path")
        ' Mid is 1-based, so characters 5 and 6 of "yyyyMMdd" are the month. For month "07", CInt
        ' gives 7 and the index is 6, the seventh entry in the list.
        target_month.SelectedIndex = CInt(Mid(Format(Now(), "yyyyMMdd"), 5, 2)) - 1

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' バージョン画面を起動する
        Session.screen.ShowScreen(1, FormHandler.SHOW_MODE_MODAL, Nothing)
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' マニュアル画面を起動する
        Session.ah.ExecuteApplication("", "", System.Configuration.ConfigurationSettings.AppSettings("help_file"))
    End Sub

    Private Sub tab_project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tab_project.Click

    End Sub
End Class
