Imports System.Diagnostics
Imports System.Diagnostics.Process
''' <summary>
''' アプリケーション・ハンドラー
''' </summary>
Public Class ApplicationHandler

    ''' <summary>
    ''' アプリケーションを実行します
    ''' </summary>
    ''' <param name="argument">引数</param>
    ''' <param name="work_directory">作業ディレクトリ</param>
    ''' <param name="file_name">ファイル名</param>
    Public Sub ExecuteApplication(ByVal argument As String, ByVal work_directory As String, ByVal file_name As String)
        'プロセス
        Dim process As New System.Diagnostics.Process()
        ' Settings written here go into the process's own StartInfo, so process.Start uses
        ' them without passing info.
        Dim info As System.Diagnostics.ProcessStartInfo

        'ProcessStartInfoオブジェクトを取得する
        info = process.StartInfo

        '起動するファイルの指定
        info.FileName = file_name
        '実行時の引数
        info.Arguments = argument
        '作業ディレクトリの指定
        info.WorkingDirectory = work_directory
        'Unixではxdg-openに関連付けられたプログラムで開かせる（パスの\は/に、引数はファイルの後）
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            info.FileName = "xdg-open"
            info.Arguments = (Chr(34) & file_name.Replace("\", "/") & Chr(34) & " " & argument).Trim()
            info.UseShellExecute = False
        End If

        ' On Windows UseShellExecute keeps its .NET Framework default of True, so file_name may also be a
        ' document opened by its associated program.
        Try
            ' Both handlers rethrow to the caller; nothing is logged here.
            process.Start()
        Catch ex As ComponentModel.Win32Exception
            'ファイルが見つからない等のエラーの場合
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            process.Dispose()
        End Try

    End Sub

End Class
