' Fills an Excel template with records from a shared data handler, laid out by definition rows
' under the get_print_define keys. SetControlSettings writes the control row at index 0 of
' Session.dh. SetHeaderSettings and SetDetailSettings add header and detail rows after it when the
' report id matches that row. Print reads these rows through the data property, so both sides meet
' only when data is that same handler. Print sorts the rows into PrintHandler/H and PrintHandler/D
' and writes records page by page, each page a copy of the template block placed _max_page_row
' rows lower. It then fills the date and page cells, deletes the template block, sets page breaks
' and closes the book.
Imports ExcelCreator

Namespace Common

''' <summary>
''' 帳票出力クラス
''' </summary>
''' <remarks></remarks>
Public Class PrintHandler
    Implements IDisposable

    ' 共通セクション　フィールドテーブルキー
    ' XML読み込み時の値保持キー
    ' 入力時ドキュメントID
    Public Const CNS_INPUT_DOCUMENT_ID As String = "/input_report_id"
    ' ドキュメントID
    Public Const CNS_DOCUMENT_ID As String = "/report_id"
    ' 行名称区分(H:Header,D:Detail)
    Public Const CNS_DATA_KBN As String = "/data_type"
    ' 項目名
    Public Const CNS_ITEM As String = "/parameter"
    ' 印字位置列
    Public Const CNS_PRINT_COL As String = "/print_col"
    ' 印字位置行
    Public Const CNS_PRINT_ROW As String = "/print_row"
    ' 配置
    Public Const CNS_ALIGNMENT As String = "/char_position"
    ' 編集
    Public Const CNS_FORMAT_STRING As String = "/edit_method"
    ' テンプレートファイル名
    Public Const CNS_TEMPLATE_FILE As String = "/temp_file_name"
    ' 日付編集
    Public Const CNS_DATE_STYLE As String = "/date_edit_style"
    ' ページ数編集
    Public Const CNS_PAGE_STYLE As String = "/page_num_edit_style"
    ' 明細行開始行
    Public Const CNS_DETAIL_START_ROW As String = "/detail_start_row"
    ' 空行
    Public Const CNS_DETAIL_INCREMENT As String = "/detail_increment"
    ' 繰返しカウント
    Public Const CNS_REPEAT_COUNT As String = "/detail_loop_num"
    ' 最大行
    Public Const CNS_MAX_ROW As String = "/page_max_row"
    ' 最大桁数
    Public Const CNS_MAX_COLUMN As String = "/page_max_digit"
    ' コントロールブレイクキー
    Public Const CNS_CTR_BREAK_KEY As String = "/ctl_brk_key"

    ' Page印字区分用KEY
    ' 印字なし
    Public Const PAGE_STYLE_NO_PAGE As Integer = 0
    ' 現在ページのみ印字
    Public Const PAGE_STYLE_PAGE_ONLY As Integer = 1
    ' 現在ページ/総ページ数の印字
    Public Const PAGE_STYLE_PAGE_PER_TOTAL As Integer = 2


    ' 日付編集区分
    ' 印字なし
    Public Const DATE_STYLE_NODATETIME As Integer = 0
    ' 日付のみ("yy/MM/dd")
    Public Const DATE_STYLE_DATEONLY2SLASH As Integer = 1
    ' 日付のみ("yyyy/MM/dd")
    Public Const DATE_STYLE_DATEONLY4SLASH As Integer = 2
    ' 日付のみ("yy年MM月dd日")
    Public Const DATE_STYLE_DATEONLY2KANJI As Integer = 3
    ' 日付のみ("yyyy年MM月dd日")
    Public Const DATE_STYLE_DATEONLY4KANJI As Integer = 4
    ' 日時("yy/MM/dd HH:mm:ss")
    Public Const DATE_STYLE_DATE2ANDTIMESLASH As Integer = 5
    ' 日時("yyyy/MM/dd HH:mm:ss")
    Public Const DATE_STYLE_DATE4ANDTIMESLASH As Integer = 6
    ' 日時("yy年MM月dd日 HH時mm分ss秒")
    Public Const DATE_STYLE_DATE2ANDITMEKANJI As Integer = 7
    ' 日時("yyyy年MM月dd日 HH時mm分ss秒")
    Public Const DATE_STYLE_DATE4ANDTIMEKANJI As Integer = 8
    ' 和暦日付のみ("gggyy年MM月dd日")
    Public Const DATE_STYLE_WREKIDATEONLY As Integer = 9
    ' 和暦時刻("gggyy年mm月dd日 HH時mm分ss秒")
    Public Const DATE_STYLE_WREKIDATEANDTIME As Integer = 10

    ' 印字フォーマット
    Private Const DATEONLY2SLASH_FORM As String = "yy/MM/dd"
    ''' <summary>
    ''' In the slash patterns, / and : are culture separators, so the current culture decides the
    ''' characters printed for the non-era styles.
    ''' </summary>
    Private Const DATEONLY4SLASH_FORM As String = "yyyy/MM/dd"
    Private Const DATEONLY2KANJI_FORM As String = "yy年MM月dd日"
    Private Const DATEONLY4KANJI_FORM As String = "yyyy年MM月dd日"
    Private Const DATE2ANDTIMESLASH_FORM As String = "yy/MM/dd HH:mm:ss"
    Private Const DATE4ANDTIMESLASH_FORM As String = "yyyy/MM/dd HH:mm:ss"
    Private Const DATE2ANDITMEKANJI_FORM As String = "yy年MM月dd日 HH時mm分ss秒"
    Private Const DATE4ANDTIMEKANJI_FORM As String = "yyyy年MM月dd日 HH時mm分ss秒"
    ''' <summary>
    ''' The gg specifier gives an era name only when the culture's calendar is JapaneseCalendar,
    ''' which GetDateTimeFormatString sets before using this pattern and the next one.
    ''' </summary>
    Private Const WREKIDATEONLY_FORM As String = "ggyy年MM月dd日"
    Private Const WREKIDATEANDTIME_FORM As String = "ggyy年MM月dd日 HH時mm分ss秒"

    ' 配置
    Public Const ALLIGNMENT_LEFT As Integer = 21
    ''' <summary>
    ''' These codes are stored per layout row and passed to the Excel library unchanged: DetailPrint
    ''' casts them to xlPosHorz and SetHeaderItem assigns them to PosHorz.
    ''' </summary>
    Public Const ALLIGNMENT_CENTER As Integer = 22
    Public Const ALLIGNMENT_RIGHT As Integer = 23

    ''' <summary>
    ''' The field is typed DataHandler while the data property takes Object, so assigning a value of
    ''' another type fails at the conversion. Every member, including the three file-name
    ''' properties, goes through this field, so data must be set first.
    ''' </summary>
    Private _data As DataHandler
    ''' <summary>
    ''' データハンドラオブジェクトのintance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property data() As Object
        Get
            Return _data
        End Get
        Set(ByVal Value As Object)
            _data = Value
        End Set
    End Property

    ''' <summary>
    ''' This is created with each instance. Dispose sets it to Nothing, so Print cannot run on the
    ''' same instance after Dispose.
    ''' </summary>
    Protected _xlsCrt As New ExcelCreator.XlsCreator()

    ''' <summary>
    ''' Print throws this when OpenBook returns a negative result.
    ''' </summary>
    Public Const ERROR_EXCEL_OPEN As String = "Excelファイルのオープンに失敗しました。"
    ''' <summary>
    ''' This is never thrown. Print stores it in error/error_message with error_code 1 and leaves
    ''' without a file name.
    ''' </summary>
    Public Const ERROR_NOT_EXIST_DATA As String = "帳票印字用データが存在しません。"
    ''' <summary>
    ''' Print throws this when get_print_define holds no report_id entries, meaning there is no
    ''' definition to work from.
    ''' </summary>
    Public Const ERROR_NON_DOCUMENT_ID As String = "指定されたドキュメントIDの情報が存在しません。"
    ' ワーク用
    Protected _max_page_row As Integer = 0
    ' 繰り返しカウント
    Protected _repeat_count As Integer = 0
    ' 明細総ページ数
    Protected _total_page As Integer = 0
    ' 明細繰り返し用数値
    Protected _detail_count As Integer = 0
    ' １データに対するレイアウトの開始行数
    Protected _doc_start_row As Integer = 0
    ' 明細開始行
    Protected _current_detail_row As Integer = 1
    ' 現在ページ
    Protected _page_cnt As Integer = 1

    ' コントロールブレイクキー保持テーブル
    Protected _htCtrBreakKey As New Hashtable()

    ' STATIC（From前提）
    ' 処理出力先ファイル等取得用キー
    ' 出力ファイル路名
    Public Const PRINT_OUTPUT_FILE As String = "PrintHandler/C/output_file_name"
    ' テンプレートファイル路名
    Public Const PRINT_TEMPLATE_FILE As String = "PrintHandler/C/template_file_name"
    ' ワークパス
    Public Const PRINT_WORK_PATH As String = "PrintHandler/C/work_path"

    ''' <summary>
    ''' 出力ファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OutPutFileName() As String
        Get
            ' The output name is kept as record 0 of PrintHandler/C/output_file_name in the data
            ' handler, not in a field of this class.
            Return _data.GetValue(PRINT_OUTPUT_FILE, 0)
        End Get
        Set(ByVal Value As String)
            _data.SetValue(PRINT_OUTPUT_FILE, 0, Value)
        End Set
    End Property

    ''' <summary>
    ''' テンプレートファイル名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TemplateFileName() As String
        Get
            ' Print overwrites this on every call with WorkPath followed by the definition's
            ' temp_file_name before opening the book.
            Return _data.GetValue(PRINT_TEMPLATE_FILE, 0)
        End Get
        Set(ByVal Value As String)
            _data.SetValue(PRINT_TEMPLATE_FILE, 0, Value)
        End Set
    End Property

    ''' <summary>
    ''' ワークパス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WorkPath() As String
        Get
            ' Print joins this directly in front of the template name, adding no separator between
            ' them.
            Return _data.GetValue(PRINT_WORK_PATH, 0)
        End Get
        Set(ByVal Value As String)
            _data.SetValue(PRINT_WORK_PATH, 0, Value)
        End Set
    End Property

    ''' <summary>
    ''' Excel操作モジュールRelease
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the Excel object is released here; the data handler is not touched.
        _xlsCrt.Dispose()
        _xlsCrt = Nothing
    End Sub

    ''' <summary>
    ''' 帳票印字定義取得
    ''' </summary>
    ''' <param name="document_id">document_id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPrintSettings(ByVal document_id As String) As Boolean
        ' This clears the get_print_define table held in data. Any exception from Clear is
        ' reported as False, not rethrown.
        Try
            ' disposable data clearance
            _data.Clear("get_print_define")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 帳票制御情報設定
    ''' </summary>
    ''' <param name="report_id">report_id</param>
    ''' <param name="temp_file_name">temp_file_name</param>
    ''' <param name="date_edit_style">date_edit_style</param>
    ''' <param name="page_num_edit_style">page_num_edit_style</param>
    ''' <param name="detail_start_row">detail_start_row</param>
    ''' <param name="detail_increment">detail_increment</param>
    ''' <param name="detail_loop_num">detail_loop_num</param>
    ''' <param name="page_max_row">page_max_row</param>
    ''' <param name="page_max_digit">page_max_digit</param>
    ''' <param name="ctl_brk_key">ctl_brk_key</param>
    ''' <remarks></remarks>
    Public Sub SetControlSettings(ByVal report_id As String, ByVal temp_file_name As String, _
    ByVal date_edit_style As Integer, ByVal page_num_edit_style As Integer, ByVal detail_start_row As Integer, _
    ByVal detail_increment As Integer, ByVal detail_loop_num As Integer, ByVal page_max_row As Integer, _
    ByVal page_max_digit As String, ByVal ctl_brk_key As String)
        ' The control row always goes to index 0 and is tagged C. SetHeaderSettings and
        ' SetDetailSettings compare against this row's report_id and add their rows after it, so
        ' this call must come first.
        Session.dh.SetValue("get_print_define/report_id", 0, report_id)
        Session.dh.SetValue("get_print_define/data_type", 0, "C")
        Session.dh.SetValue("get_print_define/temp_file_name", 0, temp_file_name)
        Session.dh.SetValue("get_print_define/date_edit_style", 0, date_edit_style)
        Session.dh.SetValue("get_print_define/page_num_edit_style", 0, page_num_edit_style)
        ' Print adds detail_start_row to the page offset to find the first detail row. It adds
        ' detail_increment after each record, and detail_loop_num records fill one page.
        Session.dh.SetValue("get_print_define/detail_start_row", 0, detail_start_row)
        Session.dh.SetValue("get_print_define/detail_increment", 0, detail_increment)
        Session.dh.SetValue("get_print_define/detail_loop_num", 0, detail_loop_num)
        Session.dh.SetValue("get_print_define/page_max_row", 0, page_max_row)
        ' page_max_digit is a column name. SetPageFormat uses it as the right edge of the range it
        ' copies for each page.
        Session.dh.SetValue("get_print_define/page_max_digit", 0, page_max_digit)
        ' This is a comma list of data keys. Print splits it on commas, and IsNewPage starts a
        ' page whenever any key's value changes between records.
        Session.dh.SetValue("get_print_define/ctl_brk_key", 0, ctl_brk_key)
    End Sub

    ''' <summary>
    ''' 帳票制御情報設定
    ''' </summary>
    ''' <param name="report_id">report_id</param>
    ''' <param name="parameter">parameter</param>
    ''' <param name="print_col">print_col</param>
    ''' <param name="print_row">print_row</param>
    ''' <param name="char_position">char_position</param>
    ''' <param name="edit_method">edit_method</param>
    ''' <remarks></remarks>
    Public Sub SetHeaderSettings(ByVal report_id As String, ByVal parameter As String, _
    ByVal print_col As String, ByVal print_row As String, ByVal char_position As String, _
    ByVal edit_method As String)
        ' When report_id differs from the control row's, the call does nothing and raises no
        ' error.
        Dim rec_no As Long
        '見つかった行に明細設定をコピー。
        If Session.dh.GetValue("get_print_define/report_id", 0).Equals(report_id) Then
            ' The new row's index is GetNum of the parameter column, the same count Print uses as
            ' a loop bound over definition rows.
            rec_no = Session.dh.GetNum("get_print_define/parameter")
            'set report_id
            Session.dh.SetValue("get_print_define/report_id", rec_no, report_id)
            'set data_type
            Session.dh.SetValue("get_print_define/data_type", rec_no, "H")
            'set parameter
            Session.dh.SetValue("get_print_define/parameter", rec_no, parameter)
            'set print_col
            Session.dh.SetValue("get_print_define/print_col", rec_no, print_col)
            'set print_row
            Session.dh.SetValue("get_print_define/print_row", rec_no, print_row)
            'set char_alignment
            Session.dh.SetValue("get_print_define/char_position", rec_no, char_position)
            'set Edit Method
            Session.dh.SetValue("get_print_define/edit_method", rec_no, edit_method)
        End If
    End Sub

    ''' <summary>
    ''' 帳票制御情報設定
    ''' </summary>
    ''' <param name="report_id">report_id</param>
    ''' <param name="parameter">parameter</param>
    ''' <param name="print_col">print_col</param>
    ''' <param name="print_row">print_row</param>
    ''' <param name="char_position">char_position</param>
    ''' <param name="edit_method">edit_method</param>
    ''' <remarks></remarks>
    Public Sub SetDetailSettings(ByVal report_id As String, ByVal parameter As String, _
    ByVal print_col As String, ByVal print_row As String, ByVal char_position As String, _
    ByVal edit_method As String)
        Dim rec_no As Long
        '見つかった行に明細設定をコピー。
        If Session.dh.GetValue("get_print_define/report_id", 0).Equals(report_id) Then
            ' This works like SetHeaderSettings except that the row is tagged D, which Print uses
            ' to file the row in the detail table.
            rec_no = Session.dh.GetNum("get_print_define/parameter")
            'set report_id
            Session.dh.SetValue("get_print_define/report_id", rec_no, report_id)
            'set data_type
            Session.dh.SetValue("get_print_define/data_type", rec_no, "D")
            'set parameter
            Session.dh.SetValue("get_print_define/parameter", rec_no, parameter)
            'set print_col
            Session.dh.SetValue("get_print_define/print_col", rec_no, print_col)
            'set print_row
            Session.dh.SetValue("get_print_define/print_row", rec_no, print_row)
            'set char_alignment
            Session.dh.SetValue("get_print_define/char_position", rec_no, char_position)
            'set Edit Method
            Session.dh.SetValue("get_print_define/edit_method", rec_no, edit_method)
        End If
    End Sub

    ''' <summary>
    ''' 帳票印字
    ''' </summary>
    ''' <param name="open_or_not">印字後開くかどうか(True:open、False:openしない)</param>
    ''' <returns>出力ファイル名</returns>
    ''' <remarks></remarks>
    Public Function Print(ByVal open_or_not As Boolean) As String
        ' j is the index within the H or D table for the current definition row. Because it is a
        ' Long, it starts at 0.
        Dim j As Long
        Dim head_max_num As Long
        Dim detail_max_num As Long
        ' This becomes the first non-blank parameter among the definition rows. The number of
        ' records stored under that key decides how many records are printed.
        Dim base_key As String
        Dim obj_key() As String
        Dim obj_key_n As String
        Dim h_d As String
        ' The same counter drives first the definition-row loop and then the record loop.
        Dim loop_counter As Integer

        base_key = String.Empty
        head_max_num = 0
        detail_max_num = 0
        Try
            ' GetNum of report_id counts definition rows. Zero means the document was never
            ' defined for this handler.
            If _data.GetNum("get_print_define/report_id") = 0 Then
                Throw New ApplicationException(ERROR_NON_DOCUMENT_ID)
            End If
            ' 定数セット
            ' 各種パラメータセット
            ' 印字出力の開始位置をセット
            _detail_count = 0
            ' _doc_start_row and _page_cnt start at 0. The first new page raises them to
            ' _max_page_row and 1, so the first page is written below the template block that
            ' holds rows 1 to _max_page_row.
            _doc_start_row = 0
            _current_detail_row = 1
            _page_cnt = 0
            ' 空データでＨとＤをCrear
            _data.Clear("PrintHandler/H")
            ' Both tables are rebuilt from get_print_define on every call, so rows left by an
            ' earlier Print do not mix in.
            _data.Clear("PrintHandler/D")
            If Not _data.GetValue("get_print_define/detail_start_row", 0).Equals("") Then
                ' For example, detail_start_row 3 with _doc_start_row 0 gives 3. The row is
                ' recomputed on each new page after HeaderPrint has moved _doc_start_row, and
                ' those later reads parse the value without a blank check.
                _current_detail_row = _doc_start_row + Integer.Parse(_data.GetValue("get_print_define/detail_start_row", 0))
            End If

            If Not _data.GetValue("get_print_define/page_max_row", 0).Equals("") Then
                ' The field is not reset in Print, so a blank page_max_row keeps the value from an
                ' earlier call.
                _max_page_row = Integer.Parse(_data.GetValue("get_print_define/page_max_row", 0))
            End If

            If Not _data.GetValue("get_print_define/detail_loop_num", 0).Equals("") Then
                ' This is the number of details per page. CalculateTotalPage takes it as a Mod
                ' divisor, so zero makes that call throw DivideByZeroException.
                _repeat_count = Integer.Parse(_data.GetValue("get_print_define/detail_loop_num", 0))
            End If

            ' コントロールブレイクキーのセット()
            Dim s As String = Trim(_data.GetValue("get_print_define/ctl_brk_key", 0))
            ' Trim removes outer spaces only, so keys after a comma keep their leading spaces. An
            ' empty setting splits into one empty key, so IsNewPage still runs its break check,
            ' looking up the empty key for each record.
            obj_key = s.Split(","c)
            ' テーブルクリア
            _htCtrBreakKey.Clear()
            ' 新規キー追加
            If obj_key.Length <> 0 Then
                For Each obj_key_n In obj_key
                    ' Duplicate keys merge into one entry. Each previous value starts empty, and
                    ' the first record opens a page anyway because _detail_count is 0.
                    _htCtrBreakKey(obj_key_n) = String.Empty
                Next
            End If

            ' 帳票制御情報をヘッダーレイアウト情報、ディテールレイアウト情報に振り分け
            For loop_counter = 0 To _data.GetNum("get_print_define/report_id") - 1
                ' ドキュメントＩＤを取得
                If base_key.Equals(String.Empty) Then
                    ' This is re-read on each pass until a row with a non-blank parameter is
                    ' found. A control row that carries no parameter is therefore passed over.
                    base_key = Trim(_data.GetValue("get_print_define/parameter", loop_counter))
                End If
                ' H/D区分を取得
                h_d = _data.GetValue("get_print_define/data_type", loop_counter).ToUpper()
                ' Header detail区分毎にＩｎｄｅｘ取得
                If h_d.Equals("H") Then
                    ' Header and detail rows keep separate running indexes, so the Nth H row lands
                    ' at PrintHandler/H index N-1.
                    j = head_max_num
                    head_max_num = head_max_num + 1
                ElseIf h_d.Equals("D") Then
                    j = detail_max_num
                    detail_max_num = detail_max_num + 1
                Else
                    ' Noting to do
                End If
                ' 先頭H/Dのデータの行数をインデックスとして以降の情報を格納する。
                _data.SetValue("PrintHandler/" & h_d & "/item", j, _data.GetValue("get_print_define/parameter", loop_counter))
                ' A row of any other type, such as the C control row, is still copied under
                ' PrintHandler/<type>, at the index j held from the previous row (0 at the start).
                _data.SetValue("PrintHandler/" & h_d & CNS_PRINT_COL, j, _data.GetValue("get_print_define/print_col", loop_counter))
                _data.SetValue("PrintHandler/" & h_d & CNS_PRINT_ROW, j, _data.GetValue("get_print_define/print_row", loop_counter))
                ' The keys are renamed here: char_position becomes alignment and edit_method
                ' becomes format_string, which are the names HeaderPrint and DetailPrint read.
                _data.SetValue("PrintHandler/" & h_d & "/alignment", j, _data.GetValue("get_print_define/char_position", loop_counter))
                _data.SetValue("PrintHandler/" & h_d & "/format_string", j, _data.GetValue("get_print_define/edit_method", loop_counter))
            Next
            ' レコードなしの場合はエラー情報をセットして終了
            If _data.GetNum(base_key) = 0 Then
                ' No records under base_key is reported through error/error_code 1 rather than an
                ' exception. The function then returns Nothing, and the Finally block still runs.
                _data.SetValue("error/error_code", 0, 1)
                _data.SetValue("error/error_message", 0, ERROR_NOT_EXIST_DATA)
                Exit Function
            End If
            ' OpenBook
            TemplateFileName = Me.WorkPath & _data.GetValue("get_print_define/temp_file_name", 0)
            ' OpenBook receives the output name and the full template path. A negative return is
            ' treated as failure.
            If _xlsCrt.OpenBook(OutPutFileName, TemplateFileName) < 0 Then
                Throw New ApplicationException(ERROR_EXCEL_OPEN)
            End If
            ' 明細出力全体の総ページ数計算
            CalculateTotalPage(_data.GetNum(base_key))

            ' Each record may open a page and is then written at _current_detail_row. That row
            ' then steps by detail_increment, or returns to the start row once _repeat_count
            ' records fill the page.
            For loop_counter = 0 To _data.GetNum(base_key) - 1
                ' 新規ページ判定
                If IsNewPage(loop_counter) Then
                    _page_cnt = _page_cnt + 1
                    HeaderPrint(loop_counter)
                    ' HeaderPrint has already moved _doc_start_row down one block, so this start
                    ' row belongs to the new page. For example, with page_max_row 40 and
                    ' detail_start_row 5, page 1 details start at row 45 and page 2 details at row
                    ' 85.
                    _current_detail_row = _doc_start_row + Integer.Parse(_data.GetValue("get_print_define/detail_start_row", 0))
                End If
                DetailPrint(loop_counter)
                _detail_count = _detail_count + 1
                ' 繰り返し出力数以上の場合、改ページ
                If _detail_count >= _repeat_count Then
                    ' Resetting to 0 is what makes IsNewPage report a new page on the next record.
                    ' For example, with repeat 3 and increment 2 starting at row 45, details go to
                    ' rows 45, 47 and 49, then a new page starts.
                    _detail_count = 0
                    _current_detail_row = _doc_start_row + Integer.Parse(_data.GetValue("get_print_define/detail_start_row", 0))
                Else
                    _current_detail_row = _current_detail_row + Integer.Parse(_data.GetValue("get_print_define/detail_increment", 0))
                End If
            Next

            ' 現在日時は1件のみとする
            _xlsCrt.Cell("**DATE").Value = GetDateTimeFormatString(CInt(_data.GetValue("get_print_define/date_edit_style", 0)), DateTime.Now)
            'ページ数セット(全n頁)
            _xlsCrt.Cell("**PAGE_NUM").Value = GetPageFormatString(CInt(_data.GetValue("get_print_define/page_num_edit_style", 0)))
            'テンプレート行Delete
            DeleteTemplateRow()
            ' 新規ページ制御コントロールをセット
            SetNewPageCtl()
            ' The page string for **PAGE_NUM was built after the loop, so it uses the final
            ' _page_cnt. Error code 0 is set only after every step has succeeded.
            _data.SetValue("error/error_code", 0, 0)
        Catch ex As Exception
            ' The exception reaches the caller after Finally closes the book. Throw ex restarts
            ' the stack trace at this line.
            Throw ex
        Finally
            ' This runs on success, on failure and on the no-data exit alike.
            _xlsCrt.CloseBook(True)
        End Try
        If open_or_not Then
            ' This is reached only when nothing was thrown. The no-data exit leaves before it.
            Call StartupPrint(OutPutFileName)
        End If
        Return OutPutFileName
    End Function

    ''' <summary>
    ''' ヘッダ情報出力
    ''' [ヘッダ情報出力レイアウト上を参照]
    ''' </summary>
    ''' <param name="row_no">印字レコード行番号</param>
    ''' <remarks></remarks>
    Protected Overridable Sub HeaderPrint(ByVal row_no As Integer)
        ' Each call starts a new page. It moves the offset down one block, copies the template
        ' block there, then writes every H item relative to the new offset.
        Dim alignment As Integer
        Dim item As String
        Dim format_string As String
        Dim cell_point As String
        Dim i As Long
        Dim print_row As Integer
        Dim print_col As String
        ' 次ページの印字行開始位置を現在の
        _doc_start_row = _doc_start_row + _max_page_row
        ' ページフォーマットの設定
        SetPageFormat()
        For i = 0 To _data.GetNum("PrintHandler/H/item") - 1
            item = _data.GetValue("PrintHandler/H/item", i)
            print_row = CInt(_data.GetValue("PrintHandler/H/print_row", i))
            print_col = _data.GetValue("PrintHandler/H/print_col", i)
            alignment = CInt(_data.GetValue("PrintHandler/H/alignment", i))
            format_string = _data.GetValue("PrintHandler/H/format_string", i)
            ' For example, print_col "B ", print_row 2 and _doc_start_row 40 give cell B42.
            cell_point = String.Format("{0}{1}", Trim(print_col), _doc_start_row + print_row)
            ' row_no is the record that opened the page, so header fields show that record's
            ' values.
            Me.SetHeaderItem(row_no, cell_point, item, alignment, format_string)
        Next
    End Sub

    ''' <summary>
    ''' 明細情報出力
    ''' </summary>
    ''' <param name="row_no">印字レコード行番号</param>
    ''' <remarks></remarks>
    Protected Overridable Sub DetailPrint(ByVal row_no As Integer)
        ' This writes every D item for record row_no at rows counted from _current_detail_row.
        ' Unlike headers, an item named PAGE gets no special handling here.
        Dim alignment As Integer
        Dim item As String
        Dim format_string As String
        Dim detail_pos As String
        Dim i As Long
        Dim print_row As Integer
        Dim print_col As String
        Dim cell As ExcelCreator.XlsCell
        For i = 0 To _data.GetNum("PrintHandler/D/item") - 1
            item = _data.GetValue("PrintHandler/D/item", i)
            print_row = CInt(_data.GetValue("PrintHandler/D/print_row", i))
            print_col = _data.GetValue("PrintHandler/D/print_col", i)
            alignment = CInt(_data.GetValue("PrintHandler/D/alignment", i))
            format_string = _data.GetValue("PrintHandler/D/format_string", i)
            ' For example, print_col " C", print_row 1 and _current_detail_row 45 give C46.
            detail_pos = GetDetailPos(print_col, print_row)

            cell = _xlsCrt.Cell(detail_pos)
            ' The stored alignment must convert to a whole number. CInt fails on a blank value.
            cell.Attr.PosHorz = CType(alignment, ExcelCreator.xlPosHorz)
            ' The item names a data key. Its value for record row_no is formatted by EditValue
            ' before being written.
            cell.Value = EditValue(_data.GetValue(Trim(item), row_no), format_string)
            cell = Nothing
        Next
    End Sub

    ''' <summary>
    ''' 日付編集区分毎の日付形式文字列取得
    ''' </summary>
    ''' <param name="date_style">日付編集区分</param>
    ''' <param name="src">従元データ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetDateTimeFormatString(ByVal date_style As Integer, ByVal src As DateTime) As String
        ' A ja-JP culture is built on every call but applied only to the two era styles. The other
        ' styles format with the current culture.
        Dim ci As New System.Globalization.CultureInfo("ja-JP")
        Select Case date_style
            Case DATE_STYLE_DATEONLY2SLASH
                Return src.ToString(DATEONLY2SLASH_FORM)
            Case DATE_STYLE_DATEONLY4SLASH
                Return src.ToString(DATEONLY4SLASH_FORM)
            Case DATE_STYLE_DATEONLY2KANJI
                Return src.ToString(DATEONLY2KANJI_FORM)
            Case DATE_STYLE_DATEONLY4KANJI
                Return src.ToString(DATEONLY4KANJI_FORM)
            Case DATE_STYLE_DATE2ANDTIMESLASH
                Return src.ToString(DATE2ANDTIMESLASH_FORM)
            Case DATE_STYLE_DATE4ANDTIMESLASH
                Return src.ToString(DATE4ANDTIMESLASH_FORM)
            Case DATE_STYLE_DATE2ANDITMEKANJI
                Return src.ToString(DATE2ANDITMEKANJI_FORM)
            Case DATE_STYLE_DATE4ANDTIMEKANJI
                Return src.ToString(DATE4ANDTIMEKANJI_FORM)
            Case DATE_STYLE_WREKIDATEONLY
                ' With JapaneseCalendar, gg prints the era and yy the year within that era.
                ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Return src.ToString(WREKIDATEONLY_FORM, ci)
            Case DATE_STYLE_WREKIDATEANDTIME
                ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Return src.ToString(WREKIDATEANDTIME_FORM, ci)
            ' Style 0 and any unknown code print nothing.
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' ページ情報印字用文字列取得
    ''' </summary>
    ''' <param name="page_style"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetPageFormatString(ByVal page_style As Integer) As String
        ' This reads _page_cnt at call time. During HeaderPrint it is the page being written;
        ' after Print's loop it is the last page.
        Select Case page_style
            Case PAGE_STYLE_PAGE_ONLY
                Return _page_cnt.ToString
            Case PAGE_STYLE_PAGE_PER_TOTAL
                Return String.Format("{0}/{1}", _page_cnt, _total_page)
            ' Style 0 and any unknown code give an empty string.
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' [XLSBook上から改ページを行う場合のみ使用]
    ''' 明細行総ページ数計算
    ''' </summary>
    ''' <param name="data_count">明細データ数</param>
    ''' <remarks></remarks>
    Protected Sub CalculateTotalPage(ByVal data_count As Integer)
        ' If _repeat_count is 0, this Mod throws DivideByZeroException.
        If data_count Mod _repeat_count <> 0 Then
            data_count = data_count + 1
        End If

    End Sub

    ''' <summary>
    ''' 新規ページかどうか
    ''' </summary>
    ''' <param name="row_no">印字レコード行番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function IsNewPage(ByVal row_no As Integer) As Boolean
        ' Without break keys, a page starts only when _detail_count is 0, which Print sets at the
        ' start and after each full page.
        If _htCtrBreakKey.Count = 0 Then
            Return _detail_count = 0
        End If
        ' ht collects this record's value for each key. _htCtrBreakKey still holds the previous
        ' record's values for the comparison.
        Dim ht As New Hashtable()
        Dim enu As IDictionaryEnumerator = _htCtrBreakKey.GetEnumerator()
        ' コントロールブレイク判定
        ' htCtrBreakKey.Valueに入っている情報を全部カクニン
        ' 値が異なってたら改頁。
        While enu.MoveNext()
            ' The values go into a separate table because setting entries in _htCtrBreakKey while
            ' enumerating it would invalidate the enumerator.
            ht(enu.Key) = _data.GetValue(CStr(enu.Key), row_no)
        End While
        enu.Reset()
        While enu.MoveNext()
            ' Any changed key resets _detail_count, so Print starts a new page even when the
            ' current page is not full.
            If enu.Value <> ht(enu.Key) Then
                _detail_count = 0
            End If
        End While
        ' The clone becomes the previous values for the next record, whether or not a break
        ' happened.
        _htCtrBreakKey = ht.Clone()

        Return _detail_count = 0
    End Function

    ''' <summary>
    ''' 出力ファイルの起動
    ''' </summary>
    ''' <param name="file_name">出力ファイル名称</param>
    ''' <remarks></remarks>
    Private Sub StartupPrint(ByVal file_name As String)
        ' This opens the written file with its associated program. Any failure to start is
        ' swallowed, so Print still returns the file name.
        Dim process As System.Diagnostics.Process
        Try
            process = New System.Diagnostics.Process()
            process.StartInfo.FileName = file_name
            process.StartInfo.Verb = "Open"
            ' Unixではxdg-openに関連付けられたプログラムで開かせる（パスの\は/に）
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                process.StartInfo.FileName = "xdg-open"
                process.StartInfo.Arguments = Chr(34) & file_name.Replace("\", "/") & Chr(34)
                ' Verb is used only by shell execution, so it has no effect once this is False.
                process.StartInfo.UseShellExecute = False
            End If
            process.Start()
        Catch ex As Exception
            Return
        Finally
            process = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' ページレイアウト設定[XLSBook上から改ページを行う場合のみ使用]
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub SetPageFormat()
        ' 初期化時にデフォルトのＢｏｏｋ2ページにのみ設定をしたらこの処理を行う
        ' そうでない場合にワークブックを作成した場合（i_stTemplateFile = ""）は次のページにも設定
        If TemplateFileName.Length = 0 Then
            Return
        End If
        Dim i As Integer
        Dim cell_point_s As String
        ' 1ページ目の書式を２ページ目以降にコピー
        Dim cell_point As String = "A1:" & Trim(_data.GetValue("get_print_define/page_max_digit", 0)) & _max_page_row.ToString
        Dim row_s As Integer
        ' For example, page_max_row 40 and _doc_start_row 80 copy the block A1:<max column>40 to
        ' A81:<max column>120.
        cell_point_s = "A" & (_doc_start_row + 1) & ":" & Trim(_data.GetValue("get_print_define/page_max_digit", 0)) & (_doc_start_row + _max_page_row)
        ' Copy and paste move the cells. The loop below then sets each row height separately.
        _xlsCrt.Cell(cell_point).Copy()
        _xlsCrt.Cell(cell_point_s).Paste()
        row_s = _doc_start_row + 1
        For i = 1 To _max_page_row
            ' Target row _doc_start_row + i takes the height read from template row i. With a
            ' block of 40 rows and offset 80, row 81 takes row 1's height and row 120 takes row
            ' 40's.
            _xlsCrt.Cell("A" & row_s).RowHeight = _xlsCrt.Cell("A" & i).RowHeight2
            row_s = row_s + 1 'テンプレートからコピーした行分インクリメント
        Next
    End Sub

    ''' <summary>
    ''' ヘッダー項目セット
    ''' </summary>
    ''' <param name="row_counter">印字レコード行番号</param>
    ''' <param name="cell_point">印字セル位置</param>
    ''' <param name="item">印字対象項目</param>
    ''' <param name="alignment">配置</param>
    ''' <param name="format_string">編集</param>
    ''' <remarks></remarks>
    Protected Sub SetHeaderItem(ByVal row_counter As Integer, _
    ByVal cell_point As String, ByVal item As String, _
    ByVal alignment As Integer, ByVal format_string As String)
        ' ページ情報の場合  ｐａｇｅデータセット
        If item.Trim.ToUpper.Equals("PAGE") Then
            ' An item named PAGE, in any letter case and with spaces trimmed, prints the page
            ' string instead of data, and no alignment is applied to it.
            _xlsCrt.Cell(cell_point).Value = _
           GetPageFormatString(CInt(_data.GetValue("get_print_define/page_num_edit_style", 0)))
        Else
            ' テキスト恥じのデータセット
            Dim cell As ExcelCreator.XlsCell
            cell = _xlsCrt.Cell(cell_point)
            ' Here the alignment code is assigned as a plain Integer, while DetailPrint casts it
            ' to xlPosHorz first.
            cell.Attr.PosHorz = alignment
            cell.Value = EditValue(_data.GetValue(Trim(item), row_counter), format_string)
            cell = Nothing
        End If

    End Sub

    ''' <summary>
    ''' ディテール項目の出力開始位置取得
    ''' </summary>
    ''' <param name="print_col">印字位置列</param>
    ''' <param name="print_row">印字位置行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetDetailPos(ByVal print_col As String, ByVal print_row As Integer) As String
        ' The column is trimmed, and the row is the current detail row plus the item's offset.
        Return String.Format("{0}{1}", Trim(print_col), _current_detail_row + print_row)
    End Function

    ''' <summary>
    ''' データ出力書式設定
    ''' </summary>
    ''' <param name="val">出力対象値</param>
    ''' <param name="format_str">出力書式</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function EditValue(ByVal val As String, ByVal format_str As String) As String
        ' The value is parsed as Double, which keeps 15 significant digits. An empty format
        ' leaves the value unchanged.
        If IsNumeric(val) Then
            ' Length is used as a Boolean, so any non-empty format applies. For example, "1234.56"
            ' with "#,##0.0" becomes "1,234.6".
            If format_str.Length Then
                val = Double.Parse(val).ToString(Trim(format_str))
            End If
        ' Only a value that is not a number is formatted as a date.
        ElseIf IsDate(val) Then
            If format_str.Length Then
                ' Unlike the numeric branch, the date format is used untrimmed, so any spaces
                ' around it appear in the output.
                Dim d As System.DateTime = DateTime.Parse(val)
                val = d.ToString(format_str)
            End If
        End If
        ' Values that are neither numbers nor dates, and blank values, come back unchanged.
        Return val
    End Function

    ''' <summary>
    ''' 新規ページ制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub SetNewPageCtl()
        ' A single page needs no break.
        If _page_cnt <= 1 Then
            Return
        End If
        Dim i As Integer
        Dim cell_point As String
        For i = 1 To _page_cnt - 1
            ' Print deletes the template rows before calling this, so breaks fall at the first row
            ' of each later page. With a 40-row block and 3 pages, the breaks are at rows 41 and
            ' 81.
            cell_point = String.Format("A{0}", i * _max_page_row + 1)
            _xlsCrt.Cell(cell_point).Break = True
        Next
    End Sub

    ''' <summary>
    ''' テンプレート行削除
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub DeleteTemplateRow()
        ' This runs only after all pages are written, because SetPageFormat copies every page from
        ' this top block.
        _xlsCrt.RowDelete(0, _max_page_row)
    End Sub

End Class
End Namespace
