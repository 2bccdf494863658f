''' <summary>
''' Holds the Japanese user-facing text: dialog titles, completion and confirmation prompts, errors
''' for missing input files or data, and progress notices for each processing step.
''' </summary>
Module ResourceDeclareMessage

    ''' <summary>
    ''' Declared as a public variable, not Const, so it can be reassigned at run time, unlike the
    ''' other messages.
    ''' </summary>
    Public msgNoLicense As String = "ライセンスを取得できなかったのでシステムを終了します。"

    Public Const titleConfirm As String = "確認"
    Public Const titleWarning As String = "警告"
    Public Const titleModeNew As String = "新規"
    Public Const titleModeEdit As String = "編集"


    Public Const msgDone As String = "処理が正常に終了しました。"
    Public Const msgFail As String = "処理が失敗しました。"
    Public Const msgDelete As String = "削除しますか？"
    Public Const msgSave As String = "変更を保存しますか？"


    ''' <summary>
    ''' Errors for a required file or output location that is not specified, or for starting
    ''' allocation before project and attendance data are set.
    ''' </summary>
    Public Const ERROR_NON_ALLOCATION_PATH As String = "配賦結果出力先が指定されていません"
    Public Const ERROR_NON_WORK_FILE As String = "勤怠データファイルが指定されていません"
    Public Const ERROR_NON_PROJECT_FILE As String = "プロジェクトデータファイルが指定されていません"
    Public Const ERROR_NON_EMPLOYEE_FILE As String = "従業員データファイルが指定されていません"
    Public Const ERROR_NON_OVERHEAD_DEPARTMENT As String = "部門間接費データファイルが指定されていません"
    Public Const ERROR_NON_OVERHEAD_HR As String = "労務間接費データファイルが指定されていません"
    Public Const ERROR_NON_MASTER_DATA As String = "配賦処理を行う前にプロジェクトデータ、勤怠データを設定する必要があります"
    Public Const ERROR_NON_STANDARD_VALUE As String = "基準値がありません"

    ''' <summary>
    ''' Progress texts, one per processing step; INFORMATION_CREATE_OBC_FILE names the CSV link-file
    ''' step.
    ''' </summary>
    Public Const INFORMATION_SET_STANDARD As String = "配賦基準データの設定を行っています･･･"
    Public Const INFORMATION_SET_OVERHEAD_DEPARTMENT As String = "部門別間接費の配賦処理を行っています･･･"
    Public Const INFORMATION_SET_OVERHEAD_HR As String = "労務間接費の配賦処理を行っています･･･"
    Public Const INFORMATION_CREATE_OBC_FILE As String = "勘定奉行連動ファイルを作成しています･･････"
    Public Const INFORMATION_CREATE_RESULT_LIST As String = "配賦結果一覧表を作成しています･･････"

End Module
