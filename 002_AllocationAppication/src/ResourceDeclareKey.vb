''' <summary>
''' Defines the string keys that name values in the program's shared data store, plus a few fixed
''' names, so code that writes a value and code that reads it agree by using the same constant. Most
''' keys are slash-separated paths, and grouped keys are built at compile time by joining a group
''' prefix with "/" and a field name. The allocation keys form stages named input, output, result
''' and link, and ObcAllocationHandler reads the link keys, one index per CSV row.
''' </summary>
Module ResourceDeclareKey
    ''' <summary>
    ''' Domain names carry no slash; ERROR_CODE and ERROR_MESSAGE below start with one, so joined
    ''' after a domain they read, for example, "error/error_code".
    ''' </summary>
    Public Const COMMON_DOMAIN As String = "common"
    Public Const ERROR_DOMAIN As String = "error"

    Public Const GET_PRINT_DEFINE As String = "get_print_define"

    Public Const PAGE_ITEM As String = "PAGE"


    ''' <summary>
    ''' These begin with "/", so they form a full path only after a prefix such as a domain.
    ''' </summary>
    Public Const ERROR_CODE As String = "/error_code"
    Public Const ERROR_MESSAGE As String = "/error_message"


    ''' <summary>
    ''' Group prefix; changing it renames every key built from it, e.g. KEY_PROJECT_CODE evaluates
    ''' to "project/project_code".
    ''' </summary>
    Public Const KEY_PROJECT As String = "project"
    Public Const KEY_PROJECT_CODE As String = KEY_PROJECT & "/project_code"
    Public Const KEY_PROJECT_NAME As String = KEY_PROJECT & "/project_name"

    ''' <summary>
    ''' KEY_EMPLOYEE_DEPARTMENT_CODE evaluates to "employee/department_code", separate from the work
    ''' group's "work_time/department_code".
    ''' </summary>
    Public Const KEY_EMPLOYEE As String = "employee"
    Public Const KEY_EMPLOYEE_CODE As String = KEY_EMPLOYEE & "/employee_code"
    Public Const KEY_EMPLOYEE_NAME As String = KEY_EMPLOYEE & "/employee_name"
    Public Const KEY_EMPLOYEE_DEPARTMENT_CODE As String = KEY_EMPLOYEE & "/department_code"

    ''' <summary>
    ''' The prefix is "work_time", not "work", so KEY_WORK_TIME is "work_time/time".
    ''' </summary>
    Public Const KEY_WORK As String = "work_time"
    Public Const KEY_WORK_PROJECT_CODE As String = KEY_WORK & "/project_code"
    Public Const KEY_WORK_EMPLOYEE_CODE As String = KEY_WORK & "/employee_code"
    Public Const KEY_WORK_DEPARTMENT_CODE As String = KEY_WORK & "/department_code"
    Public Const KEY_WORK_TARGET_DATE As String = KEY_WORK & "/target_date"
    Public Const KEY_WORK_TIME As String = KEY_WORK & "/time"

    ''' <summary>
    ''' The two overhead groups differ only in their owner field: department overhead has a
    ''' department code, and HR overhead has an employee code; both share item code, item name and
    ''' amount.
    ''' </summary>
    Public Const KEY_OVERHEAD_DEPARTMENT As String = "overhead_department"
    Public Const KEY_OVERHEAD_DEPARTMENT_DEPARTMENT_CODE As String = KEY_OVERHEAD_DEPARTMENT & "/department_code"
    Public Const KEY_OVERHEAD_DEPARTMENT_ITEM_CODE As String = KEY_OVERHEAD_DEPARTMENT & "/item_code"
    Public Const KEY_OVERHEAD_DEPARTMENT_ITEM_NAME As String = KEY_OVERHEAD_DEPARTMENT & "/item_name"
    Public Const KEY_OVERHEAD_DEPARTMENT_AMOUNT As String = KEY_OVERHEAD_DEPARTMENT & "/amount"

    Public Const KEY_OVERHEAD_HR As String = "overhead_hr"
    Public Const KEY_OVERHEAD_HR_EMPLOYEE_CODE As String = KEY_OVERHEAD_HR & "/employee_code"
    Public Const KEY_OVERHEAD_HR_ITEM_CODE As String = KEY_OVERHEAD_HR & "/item_code"
    Public Const KEY_OVERHEAD_HR_ITEM_NAME As String = KEY_OVERHEAD_HR & "/item_name"
    Public Const KEY_OVERHEAD_HR_AMOUNT As String = KEY_OVERHEAD_HR & "/amount"

    ''' <summary>
    ''' Allocation setting keys are literal strings, not built from a prefix constant, so renaming
    ''' the "allocation" part means editing each line.
    ''' </summary>
    Public Const ALLOCATION_TYPE_KEY As String = "allocation/allocation_type"
    Public Const ALLOCATION_STANDARD_CODE As String = "allocation/standard_code"
    Public Const ALLOCATION_OVERHEAD_KEY As String = "allocation/overhead"
    ''' <summary>
    ''' Left and right each have item and support code-and-name pairs; the same pairs recur in the
    ''' result and link stages.
    ''' </summary>
    Public Const ALLOCATION_LEFT_ITEM_CODE As String = "allocation/left_item_code"
    Public Const ALLOCATION_LEFT_ITEM_NAME As String = "allocation/left_item_name"
    Public Const ALLOCATION_LEFT_SUPPORT_CODE As String = "allocation/left_support_code"
    Public Const ALLOCATION_LEFT_SUPPORT_NAME As String = "allocation/left_support_name"
    Public Const ALLOCATION_RIGHT_ITEM_CODE As String = "allocation/right_item_code"
    Public Const ALLOCATION_RIGHT_ITEM_NAME As String = "allocation/right_item_name"
    Public Const ALLOCATION_RIGHT_SUPPORT_CODE As String = "allocation/right_support_code"
    Public Const ALLOCATION_RIGHT_SUPPORT_NAME As String = "allocation/right_support_name"


    ''' <summary>
    ''' Input stage keys sit one level deeper, under "allocation/input/".
    ''' </summary>
    Public Const ALLOCATION_INPUT_PROJECT_CODE As String = "allocation/input/project_code"
    Public Const ALLOCATION_INPUT_STANDARD_CODE As String = "allocation/input/standard_code"
    Public Const ALLOCATION_INPUT_STANDARD_VALUE As String = "allocation/input/standard_value"
    Public Const ALLOCATION_INPUT_DEPARTMENT_CODE As String = "allocation/input/department_code"
    Public Const ALLOCATION_INPUT_ALLOCATION_DATE As String = "allocation/input/allocation_date"

    ''' <summary>
    ''' Output stage keys sit under "allocation/output/".
    ''' </summary>
    Public Const ALLOCATION_OUTPUT_PROJECT_CODE As String = "allocation/output/project_code"
    Public Const ALLOCATION_OUTPUT_VALUE_SUM As String = "allocation/output/value_sum"
    Public Const ALLOCATION_OUTPUT_RESULT_VALUE As String = "allocation/output/result_value"

    ''' <summary>
    ''' Result keys mirror the link keys field for field, with "result" in place of "link".
    ''' </summary>
    Public Const ALLOCATION_RESULT_JOURNAL_DATE As String = "allocation/result/journal_date"
    Public Const ALLOCATION_RESULT_PROJECT_CODE As String = "allocation/result/project_code"

    ''' <summary>
    ''' The left side has department, item and support codes and names, amount and tax.
    ''' </summary>
    Public Const ALLOCATION_RESULT_LEFT_DEPARTMENT_CODE As String = "allocation/result/left_department_code"
    Public Const ALLOCATION_RESULT_LEFT_ITEM_CODE As String = "allocation/result/left_item_code"
    Public Const ALLOCATION_RESULT_LEFT_ITEM_NAME As String = "allocation/result/left_item_name"
    Public Const ALLOCATION_RESULT_LEFT_SUPPORT_CODE As String = "allocation/result/left_support_code"
    Public Const ALLOCATION_RESULT_LEFT_SUPPORT_NAME As String = "allocation/result/left_support_name"
    Public Const ALLOCATION_RESULT_LEFT_AMOUNT As String = "allocation/result/left_amount"
    Public Const ALLOCATION_RESULT_LEFT_TAX As String = "allocation/result/left_tax"

    ''' <summary>
    ''' The right side has the same seven fields as the left.
    ''' </summary>
    Public Const ALLOCATION_RESULT_RIGHT_DEPARTMENT_CODE As String = "allocation/result/right_department_code"
    Public Const ALLOCATION_RESULT_RIGHT_ITEM_CODE As String = "allocation/result/right_item_code"
    Public Const ALLOCATION_RESULT_RIGHT_ITEM_NAME As String = "allocation/result/right_item_name"
    Public Const ALLOCATION_RESULT_RIGHT_SUPPORT_CODE As String = "allocation/result/right_support_code"
    Public Const ALLOCATION_RESULT_RIGHT_SUPPORT_NAME As String = "allocation/result/right_support_name"
    Public Const ALLOCATION_RESULT_RIGHT_AMOUNT As String = "allocation/result/right_amount"
    Public Const ALLOCATION_RESULT_RIGHT_TAX As String = "allocation/result/right_tax"

    Public Const ALLOCATION_RESULT_MEMO As String = "allocation/result/memo"

    ''' <summary>
    ''' Link keys are what the CSV writer reads; the number of journal-date values sets its row
    ''' count, and every other link key is read at the same indexes.
    ''' </summary>
    Public Const ALLOCATION_LINK_JOURNAL_DATE As String = "allocation/link/journal_date"
    Public Const ALLOCATION_LINK_PROJECT_CODE As String = "allocation/link/project_code"
    Public Const ALLOCATION_LINK_PROJECT_NAME As String = "allocation/link/project_name"

    ''' <summary>
    ''' Left values fill the debit columns; an empty left item code leaves that side's three tax
    ''' columns blank.
    ''' </summary>
    Public Const ALLOCATION_LINK_LEFT_DEPARTMENT_CODE As String = "allocation/link/left_department_code"
    Public Const ALLOCATION_LINK_LEFT_ITEM_CODE As String = "allocation/link/left_item_code"
    Public Const ALLOCATION_LINK_LEFT_ITEM_NAME As String = "allocation/link/left_item_name"
    Public Const ALLOCATION_LINK_LEFT_SUPPORT_CODE As String = "allocation/link/left_support_code"
    Public Const ALLOCATION_LINK_LEFT_SUPPORT_NAME As String = "allocation/link/left_support_name"
    Public Const ALLOCATION_LINK_LEFT_AMOUNT As String = "allocation/link/left_amount"
    Public Const ALLOCATION_LINK_LEFT_TAX As String = "allocation/link/left_tax"

    ''' <summary>
    ''' Right values fill the credit columns; a non-empty right department code also makes the row
    ''' start with "*".
    ''' </summary>
    Public Const ALLOCATION_LINK_RIGHT_DEPARTMENT_CODE As String = "allocation/link/right_department_code"
    Public Const ALLOCATION_LINK_RIGHT_ITEM_CODE As String = "allocation/link/right_item_code"
    Public Const ALLOCATION_LINK_RIGHT_ITEM_NAME As String = "allocation/link/right_item_name"
    Public Const ALLOCATION_LINK_RIGHT_SUPPORT_CODE As String = "allocation/link/right_support_code"
    Public Const ALLOCATION_LINK_RIGHT_SUPPORT_NAME As String = "allocation/link/right_support_name"
    Public Const ALLOCATION_LINK_RIGHT_AMOUNT As String = "allocation/link/right_amount"
    Public Const ALLOCATION_LINK_RIGHT_TAX As String = "allocation/link/right_tax"

    ''' <summary>
    ''' Written last in each CSV row, quoted by CsvField when it holds a comma or a double quote.
    ''' </summary>
    Public Const ALLOCATION_LINK_MEMO As String = "allocation/link/memo"

End Module
