<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Console
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents menu_item_exit As System.Windows.Forms.MenuItem
    Friend WithEvents status As System.Windows.Forms.StatusBar
    Friend WithEvents menu_tab As System.Windows.Forms.TabControl
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents allocation_date As System.Windows.Forms.DateTimePicker
    Friend WithEvents import_file_project As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents import_file_employee As System.Windows.Forms.TextBox
    Friend WithEvents import_file_work As System.Windows.Forms.TextBox
    Friend WithEvents cmdImportProject As System.Windows.Forms.Button
    Friend WithEvents cmdInportEmployee As System.Windows.Forms.Button
    Friend WithEvents cmdImportWork As System.Windows.Forms.Button
    Friend WithEvents fbd As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdExportAllocation As System.Windows.Forms.Button
    Friend WithEvents export_folder_allocation As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdAllocation As System.Windows.Forms.Button
    Friend WithEvents cmdImportWork2 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Friend WithEvents project_grid As System.Windows.Forms.DataGrid
    Friend WithEvents employee_grid As System.Windows.Forms.DataGrid
    Friend WithEvents work_grid As System.Windows.Forms.DataGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents overhead_departur_grid As System.Windows.Forms.DataGrid
    Friend WithEvents cmdFileOverheadDeparture As System.Windows.Forms.Button
    Friend WithEvents overhead_departure As System.Windows.Forms.TextBox
    Friend WithEvents cmdImportOverheadDeparture As System.Windows.Forms.Button
    Friend WithEvents cmdFileOvrheadHR As System.Windows.Forms.Button
    Friend WithEvents overhead_hr As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdImportOverheadHR As System.Windows.Forms.Button
    Friend WithEvents overhead_hr_grid As System.Windows.Forms.DataGrid
    Friend WithEvents TabOverheadDepartment As System.Windows.Forms.TabPage
    Friend WithEvents TabOverheadHR As System.Windows.Forms.TabPage
    Friend WithEvents tab_project As System.Windows.Forms.TabPage
    Friend WithEvents tab_employee As System.Windows.Forms.TabPage
    Friend WithEvents tab_work As System.Windows.Forms.TabPage
    Friend WithEvents tab_allocation As System.Windows.Forms.TabPage
    Friend WithEvents target_month As System.Windows.Forms.ComboBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.menu_item_exit = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.status = New System.Windows.Forms.StatusBar
        Me.menu_tab = New System.Windows.Forms.TabControl
        Me.tab_project = New System.Windows.Forms.TabPage
        Me.cmdImportProject = New System.Windows.Forms.Button
        Me.import_file_project = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdImport = New System.Windows.Forms.Button
        Me.project_grid = New System.Windows.Forms.DataGrid
        Me.tab_employee = New System.Windows.Forms.TabPage
        Me.cmdInportEmployee = New System.Windows.Forms.Button
        Me.import_file_employee = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Button5 = New System.Windows.Forms.Button
        Me.employee_grid = New System.Windows.Forms.DataGrid
        Me.tab_work = New System.Windows.Forms.TabPage
        Me.work_grid = New System.Windows.Forms.DataGrid
        Me.cmdImportWork = New System.Windows.Forms.Button
        Me.import_file_work = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdImportWork2 = New System.Windows.Forms.Button
        Me.TabOverheadDepartment = New System.Windows.Forms.TabPage
        Me.overhead_departur_grid = New System.Windows.Forms.DataGrid
        Me.cmdFileOverheadDeparture = New System.Windows.Forms.Button
        Me.overhead_departure = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdImportOverheadDeparture = New System.Windows.Forms.Button
        Me.TabOverheadHR = New System.Windows.Forms.TabPage
        Me.cmdFileOvrheadHR = New System.Windows.Forms.Button
        Me.overhead_hr = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmdImportOverheadHR = New System.Windows.Forms.Button
        Me.overhead_hr_grid = New System.Windows.Forms.DataGrid
        Me.tab_allocation = New System.Windows.Forms.TabPage
        Me.allocation_date = New System.Windows.Forms.DateTimePicker
        Me.Label9 = New System.Windows.Forms.Label
        Me.target_month = New System.Windows.Forms.ComboBox
        Me.cmdExportAllocation = New System.Windows.Forms.Button
        Me.export_folder_allocation = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdAllocation = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.fbd = New System.Windows.Forms.FolderBrowserDialog
        Me.ofd = New System.Windows.Forms.OpenFileDialog
        Me.menu_tab.SuspendLayout()
        Me.tab_project.SuspendLayout()
        CType(Me.project_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_employee.SuspendLayout()
        CType(Me.employee_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_work.SuspendLayout()
        CType(Me.work_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabOverheadDepartment.SuspendLayout()
        CType(Me.overhead_departur_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabOverheadHR.SuspendLayout()
        CType(Me.overhead_hr_grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_allocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menu_item_exit})
        Me.MenuItem1.Text = "ファイル（F）"
        '
        'menu_item_exit
        '
        Me.menu_item_exit.Index = 0
        Me.menu_item_exit.Text = "終了（X）"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem3})
        Me.MenuItem2.Text = "ヘルプ（H）"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "目次（C）"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "バージョン情報（A）"
        '
        'status
        '
        Me.status.Location = New System.Drawing.Point(0, 337)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(400, 24)
        Me.status.TabIndex = 0
        Me.status.Text = "status"
        '
        'menu_tab
        '
        Me.menu_tab.Controls.Add(Me.tab_project)
        Me.menu_tab.Controls.Add(Me.tab_employee)
        Me.menu_tab.Controls.Add(Me.tab_work)
        Me.menu_tab.Controls.Add(Me.TabOverheadDepartment)
        Me.menu_tab.Controls.Add(Me.TabOverheadHR)
        Me.menu_tab.Controls.Add(Me.tab_allocation)
        Me.menu_tab.Location = New System.Drawing.Point(8, 8)
        Me.menu_tab.Name = "menu_tab"
        Me.menu_tab.SelectedIndex = 0
        Me.menu_tab.Size = New System.Drawing.Size(384, 320)
        Me.menu_tab.TabIndex = 1
        '
        'tab_project
        '
        Me.tab_project.Controls.Add(Me.cmdImportProject)
        Me.tab_project.Controls.Add(Me.import_file_project)
        Me.tab_project.Controls.Add(Me.Label4)
        Me.tab_project.Controls.Add(Me.cmdImport)
        Me.tab_project.Controls.Add(Me.project_grid)
        Me.tab_project.Location = New System.Drawing.Point(4, 21)
        Me.tab_project.Name = "tab_project"
        Me.tab_project.Size = New System.Drawing.Size(376, 295)
        Me.tab_project.TabIndex = 0
        Me.tab_project.Text = "プロジェクト*"
        '
        'cmdImportProject
        '
        Me.cmdImportProject.Location = New System.Drawing.Point(328, 8)
        Me.cmdImportProject.Name = "cmdImportProject"
        Me.cmdImportProject.Size = New System.Drawing.Size(32, 24)
        Me.cmdImportProject.TabIndex = 9
        Me.cmdImportProject.Text = "･･･"
        '
        'import_file_project
        '
        Me.import_file_project.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.import_file_project.Location = New System.Drawing.Point(123, 8)
        Me.import_file_project.Name = "import_file_project"
        Me.import_file_project.Size = New System.Drawing.Size(205, 22)
        Me.import_file_project.TabIndex = 8
        Me.import_file_project.Text = ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label4.Location = New System.Drawing.Point(16, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "インポートファイル"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(16, 248)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(64, 24)
        Me.cmdImport.TabIndex = 1
        Me.cmdImport.Text = "取込み"
        '
        'project_grid
        '
        Me.project_grid.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.project_grid.CaptionVisible = False
        Me.project_grid.DataMember = ""
        Me.project_grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.project_grid.Location = New System.Drawing.Point(16, 40)
        Me.project_grid.Name = "project_grid"
        Me.project_grid.ReadOnly = True
        Me.project_grid.Size = New System.Drawing.Size(352, 200)
        Me.project_grid.TabIndex = 0
        '
        'tab_employee
        '
        Me.tab_employee.Controls.Add(Me.cmdInportEmployee)
        Me.tab_employee.Controls.Add(Me.import_file_employee)
        Me.tab_employee.Controls.Add(Me.Label5)
        Me.tab_employee.Controls.Add(Me.Button5)
        Me.tab_employee.Controls.Add(Me.employee_grid)
        Me.tab_employee.Location = New System.Drawing.Point(4, 21)
        Me.tab_employee.Name = "tab_employee"
        Me.tab_employee.Size = New System.Drawing.Size(376, 295)
        Me.tab_employee.TabIndex = 1
        Me.tab_employee.Text = "従業員"
        '
        'cmdInportEmployee
        '
        Me.cmdInportEmployee.Location = New System.Drawing.Point(328, 8)
        Me.cmdInportEmployee.Name = "cmdInportEmployee"
        Me.cmdInportEmployee.Size = New System.Drawing.Size(32, 24)
        Me.cmdInportEmployee.TabIndex = 12
        Me.cmdInportEmployee.Text = "･･･"
        '
        'import_file_employee
        '
        Me.import_file_employee.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.import_file_employee.Location = New System.Drawing.Point(123, 8)
        Me.import_file_employee.Name = "import_file_employee"
        Me.import_file_employee.Size = New System.Drawing.Size(205, 22)
        Me.import_file_employee.TabIndex = 11
        Me.import_file_employee.Text = ""
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label5.Location = New System.Drawing.Point(16, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "インポートファイル"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(16, 243)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 24)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "取込み"
        '
        'employee_grid
        '
        Me.employee_grid.CaptionVisible = False
        Me.employee_grid.DataMember = ""
        Me.employee_grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.employee_grid.Location = New System.Drawing.Point(16, 40)
        Me.employee_grid.Name = "employee_grid"
        Me.employee_grid.ReadOnly = True
        Me.employee_grid.Size = New System.Drawing.Size(352, 192)
        Me.employee_grid.TabIndex = 3
        '
        'tab_work
        '
        Me.tab_work.Controls.Add(Me.work_grid)
        Me.tab_work.Controls.Add(Me.cmdImportWork)
        Me.tab_work.Controls.Add(Me.import_file_work)
        Me.tab_work.Controls.Add(Me.Label1)
        Me.tab_work.Controls.Add(Me.cmdImportWork2)
        Me.tab_work.Location = New System.Drawing.Point(4, 21)
        Me.tab_work.Name = "tab_work"
        Me.tab_work.Size = New System.Drawing.Size(376, 295)
        Me.tab_work.TabIndex = 5
        Me.tab_work.Text = "勤怠*"
        '
        'work_grid
        '
        Me.work_grid.CaptionVisible = False
        Me.work_grid.DataMember = ""
        Me.work_grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.work_grid.Location = New System.Drawing.Point(12, 48)
        Me.work_grid.Name = "work_grid"
        Me.work_grid.ReadOnly = True
        Me.work_grid.Size = New System.Drawing.Size(352, 192)
        Me.work_grid.TabIndex = 16
        '
        'cmdImportWork
        '
        Me.cmdImportWork.Location = New System.Drawing.Point(328, 16)
        Me.cmdImportWork.Name = "cmdImportWork"
        Me.cmdImportWork.Size = New System.Drawing.Size(32, 24)
        Me.cmdImportWork.TabIndex = 15
        Me.cmdImportWork.Text = "･･･"
        '
        'import_file_work
        '
        Me.import_file_work.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.import_file_work.Location = New System.Drawing.Point(123, 16)
        Me.import_file_work.Name = "import_file_work"
        Me.import_file_work.Size = New System.Drawing.Size(205, 22)
        Me.import_file_work.TabIndex = 14
        Me.import_file_work.Text = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 20)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "インポートファイル"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdImportWork2
        '
        Me.cmdImportWork2.Location = New System.Drawing.Point(16, 248)
        Me.cmdImportWork2.Name = "cmdImportWork2"
        Me.cmdImportWork2.Size = New System.Drawing.Size(64, 24)
        Me.cmdImportWork2.TabIndex = 5
        Me.cmdImportWork2.Text = "取込み"
        '
        'TabOverheadDepartment
        '
        Me.TabOverheadDepartment.Controls.Add(Me.overhead_departur_grid)
        Me.TabOverheadDepartment.Controls.Add(Me.cmdFileOverheadDeparture)
        Me.TabOverheadDepartment.Controls.Add(Me.overhead_departure)
        Me.TabOverheadDepartment.Controls.Add(Me.Label2)
        Me.TabOverheadDepartment.Controls.Add(Me.cmdImportOverheadDeparture)
        Me.TabOverheadDepartment.Location = New System.Drawing.Point(4, 21)
        Me.TabOverheadDepartment.Name = "TabOverheadDepartment"
        Me.TabOverheadDepartment.Size = New System.Drawing.Size(376, 295)
        Me.TabOverheadDepartment.TabIndex = 6
        Me.TabOverheadDepartment.Text = "部門間接費"
        '
        'overhead_departur_grid
        '
        Me.overhead_departur_grid.CaptionVisible = False
        Me.overhead_departur_grid.DataMember = ""
        Me.overhead_departur_grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.overhead_departur_grid.Location = New System.Drawing.Point(12, 51)
        Me.overhead_departur_grid.Name = "overhead_departur_grid"
        Me.overhead_departur_grid.ReadOnly = True
        Me.overhead_departur_grid.Size = New System.Drawing.Size(352, 192)
        Me.overhead_departur_grid.TabIndex = 22
        '
        'cmdFileOverheadDeparture
        '
        Me.cmdFileOverheadDeparture.Location = New System.Drawing.Point(328, 19)
        Me.cmdFileOverheadDeparture.Name = "cmdFileOverheadDeparture"
        Me.cmdFileOverheadDeparture.Size = New System.Drawing.Size(32, 24)
        Me.cmdFileOverheadDeparture.TabIndex = 21
        Me.cmdFileOverheadDeparture.Text = "･･･"
        '
        'overhead_departure
        '
        Me.overhead_departure.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.overhead_departure.Location = New System.Drawing.Point(123, 19)
        Me.overhead_departure.Name = "overhead_departure"
        Me.overhead_departure.Size = New System.Drawing.Size(205, 22)
        Me.overhead_departure.TabIndex = 20
        Me.overhead_departure.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label2.Location = New System.Drawing.Point(16, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 20)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "インポートファイル"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdImportOverheadDeparture
        '
        Me.cmdImportOverheadDeparture.Location = New System.Drawing.Point(16, 251)
        Me.cmdImportOverheadDeparture.Name = "cmdImportOverheadDeparture"
        Me.cmdImportOverheadDeparture.Size = New System.Drawing.Size(64, 24)
        Me.cmdImportOverheadDeparture.TabIndex = 18
        Me.cmdImportOverheadDeparture.Text = "取込み"
        '
        'TabOverheadHR
        '
        Me.TabOverheadHR.Controls.Add(Me.cmdFileOvrheadHR)
        Me.TabOverheadHR.Controls.Add(Me.overhead_hr)
        Me.TabOverheadHR.Controls.Add(Me.Label7)
        Me.TabOverheadHR.Controls.Add(Me.cmdImportOverheadHR)
        Me.TabOverheadHR.Controls.Add(Me.overhead_hr_grid)
        Me.TabOverheadHR.Location = New System.Drawing.Point(4, 21)
        Me.TabOverheadHR.Name = "TabOverheadHR"
        Me.TabOverheadHR.Size = New System.Drawing.Size(376, 295)
        Me.TabOverheadHR.TabIndex = 7
        Me.TabOverheadHR.Text = "労務間接費"
        '
        'cmdFileOvrheadHR
        '
        Me.cmdFileOvrheadHR.Location = New System.Drawing.Point(324, 15)
        Me.cmdFileOvrheadHR.Name = "cmdFileOvrheadHR"
        Me.cmdFileOvrheadHR.Size = New System.Drawing.Size(32, 24)
        Me.cmdFileOvrheadHR.TabIndex = 14
        Me.cmdFileOvrheadHR.Text = "･･･"
        '
        'overhead_hr
        '
        Me.overhead_hr.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.overhead_hr.Location = New System.Drawing.Point(119, 15)
        Me.overhead_hr.Name = "overhead_hr"
        Me.overhead_hr.Size = New System.Drawing.Size(205, 22)
        Me.overhead_hr.TabIndex = 13
        Me.overhead_hr.Text = ""
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label7.Location = New System.Drawing.Point(12, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "インポートファイル"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdImportOverheadHR
        '
        Me.cmdImportOverheadHR.Location = New System.Drawing.Point(12, 255)
        Me.cmdImportOverheadHR.Name = "cmdImportOverheadHR"
        Me.cmdImportOverheadHR.Size = New System.Drawing.Size(64, 24)
        Me.cmdImportOverheadHR.TabIndex = 11
        Me.cmdImportOverheadHR.Text = "取込み"
        '
        'overhead_hr_grid
        '
        Me.overhead_hr_grid.CaptionVisible = False
        Me.overhead_hr_grid.DataMember = ""
        Me.overhead_hr_grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.overhead_hr_grid.Location = New System.Drawing.Point(12, 47)
        Me.overhead_hr_grid.Name = "overhead_hr_grid"
        Me.overhead_hr_grid.ReadOnly = True
        Me.overhead_hr_grid.Size = New System.Drawing.Size(352, 200)
        Me.overhead_hr_grid.TabIndex = 10
        '
        'tab_allocation
        '
        Me.tab_allocation.Controls.Add(Me.allocation_date)
        Me.tab_allocation.Controls.Add(Me.Label9)
        Me.tab_allocation.Controls.Add(Me.target_month)
        Me.tab_allocation.Controls.Add(Me.cmdExportAllocation)
        Me.tab_allocation.Controls.Add(Me.export_folder_allocation)
        Me.tab_allocation.Controls.Add(Me.Label8)
        Me.tab_allocation.Controls.Add(Me.cmdAllocation)
        Me.tab_allocation.Controls.Add(Me.Label3)
        Me.tab_allocation.Controls.Add(Me.Label6)
        Me.tab_allocation.Location = New System.Drawing.Point(4, 21)
        Me.tab_allocation.Name = "tab_allocation"
        Me.tab_allocation.Size = New System.Drawing.Size(376, 295)
        Me.tab_allocation.TabIndex = 2
        Me.tab_allocation.Text = "配賦"
        '
        'allocation_date
        '
        Me.allocation_date.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.allocation_date.Location = New System.Drawing.Point(126, 48)
        Me.allocation_date.Name = "allocation_date"
        Me.allocation_date.Size = New System.Drawing.Size(96, 19)
        Me.allocation_date.TabIndex = 31
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label9.Location = New System.Drawing.Point(16, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 20)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "配賦実施日"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'target_month
        '
        Me.target_month.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.target_month.Location = New System.Drawing.Point(125, 16)
        Me.target_month.Name = "target_month"
        Me.target_month.Size = New System.Drawing.Size(40, 20)
        Me.target_month.TabIndex = 28
        '
        'cmdExportAllocation
        '
        Me.cmdExportAllocation.Location = New System.Drawing.Point(328, 80)
        Me.cmdExportAllocation.Name = "cmdExportAllocation"
        Me.cmdExportAllocation.Size = New System.Drawing.Size(32, 24)
        Me.cmdExportAllocation.TabIndex = 27
        Me.cmdExportAllocation.Text = "･･･"
        '
        'export_folder_allocation
        '
        Me.export_folder_allocation.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.export_folder_allocation.Location = New System.Drawing.Point(123, 80)
        Me.export_folder_allocation.Name = "export_folder_allocation"
        Me.export_folder_allocation.Size = New System.Drawing.Size(205, 22)
        Me.export_folder_allocation.TabIndex = 26
        Me.export_folder_allocation.Text = ""
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label8.Location = New System.Drawing.Point(16, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 20)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "配賦結果出力先"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAllocation
        '
        Me.cmdAllocation.Location = New System.Drawing.Point(16, 112)
        Me.cmdAllocation.Name = "cmdAllocation"
        Me.cmdAllocation.Size = New System.Drawing.Size(64, 24)
        Me.cmdAllocation.TabIndex = 24
        Me.cmdAllocation.Text = "実行"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(167, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "月"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label6.Location = New System.Drawing.Point(16, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "対象月"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Console
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(400, 361)
        Me.Controls.Add(Me.menu_tab)
        Me.Controls.Add(Me.status)
        Me.Menu = Me.MainMenu1
        Me.Name = "Console"
        Me.Text = "配賦連動処理 for 勘定奉行"
        Me.menu_tab.ResumeLayout(False)
        Me.tab_project.ResumeLayout(False)
        CType(Me.project_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_employee.ResumeLayout(False)
        CType(Me.employee_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_work.ResumeLayout(False)
        CType(Me.work_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabOverheadDepartment.ResumeLayout(False)
        CType(Me.overhead_departur_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabOverheadHR.ResumeLayout(False)
        CType(Me.overhead_hr_grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_allocation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
