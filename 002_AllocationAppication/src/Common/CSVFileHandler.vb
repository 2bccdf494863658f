' Reads a text file line by line or appends lines to one, in the system default encoding. OpenFile
' records the mode and opens the matching stream. ReadData takes one line and passes it to
' GetSplitedDataLine, which splits it by one of three quoting rules and stores the fields by
' configured 1-based positions. When a read fails, including at end of file, ReadData sets
' is_peek, which Peek then reports. Callers open the file, loop ReadData until Peek is True or
' call WriteData, and then call CloseFile, which closes only the stream the recorded mode opened.
Imports System.IO
Namespace Common

Public Class CSVFileHandler

    Private reader As StreamReader
    Private writer As StreamWriter
    ''' <summary>
    ''' Each handler keeps its own end-of-data flag and mode, so a reader and a writer can be open
    ''' at once.
    ''' </summary>
    Public is_peek As Boolean
    Public Const CSV_MODE_READ As Integer = 1
    Public Const CSV_MODE_WRITE As Integer = 2
    ' 開いているモードの記録用
    Public _mode As Integer

    Public Function OpenFile(ByVal path As String, ByVal mode As Integer) As Boolean
        is_peek = False
        ' An unknown mode opens no stream but still returns True, and any later read, write or
        ' close then does nothing useful.
        _mode = mode
        Select Case _mode
            Case CSV_MODE_READ
                reader = New System.IO.StreamReader(path, System.Text.Encoding.Default)
            Case CSV_MODE_WRITE
                ' True appends to an existing file and creates the file when it is absent.
                writer = New System.IO.StreamWriter(path, True, System.Text.Encoding.Default)
        End Select
        Return True
    End Function

    Public Sub SetSessionPoint(ByVal key As String, ByVal point As Integer)

    End Sub

    Public Function ReadData() As Boolean
        Try
            ' At end of file ReadLine returns Nothing, so ToString throws and the catch sets
            ' is_peek. GetSplitedDataLine swallows its own errors, so only a failed read reaches
            ' this catch.
            GetSplitedDataLine(reader.ReadLine.ToString)
        Catch ex As Exception
            is_peek = True
        End Try
    End Function

    ''' <summary>
    ''' True only after a ReadData call has hit the end or failed; that call itself splits nothing.
    ''' </summary>
    Public Function Peek() As Boolean
        If is_peek Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function WriteData(ByVal string_line As String) As Boolean
        writer.WriteLine(string_line)
    End Function

    Public Sub CloseFile()
        'モードをチェック
        'モードごとに動作を切り替える
        Select Case _mode
            Case CSV_MODE_READ
                reader.Close()
                reader = Nothing
            Case CSV_MODE_WRITE
                writer.Close()
                writer = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' CSVデータを分割してデータハンドラーに格納する（仮）
    ''' </summary>
    ''' <param name="target_data">処理対象のデータテキスト</param>
    Public Shared Function GetSplitedDataLine(ByVal target_data As String)
        Try
            Dim array_data() As String
            Dim data_len As Long
            Dim first_delimiter As String
            Dim i As Long

            data_len = Len(target_data)
            ' The first character picks the split rule. An empty line falls to Case Else and
            ' yields one empty field.
            first_delimiter = Mid(target_data, 1, 1)

            ' シングルクォーテーションではじまる場合はシングルクォーテーションだけで区切る
            ' ただし、4つめ以降にデータが残った場合はそのまま
            ' シングルクォーテーションで区切り始めた場合は途中での切り替えがないものとして処理
            Select Case first_delimiter
                Case "'"
                    ' The outer quotes are dropped, then the line splits on "','" into at most 4
                    ' parts, with the rest kept in the fourth: "'a','b','c'" gives "a", "b", "c".
                    array_data = Mid(target_data, 2, data_len - 2).Split(New String() {"','"}, 4, StringSplitOptions.None)
                Case """"
                    ' Splits on the commas outside quotes.
                    array_data = System.Text.RegularExpressions.Regex.Split(target_data, ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                    For i = 0 To array_data.Length - 1
                        ' A field in quotes loses them, so "" becomes empty.
                        If array_data(i).Length >= 2 And array_data(i).StartsWith("""") And array_data(i).EndsWith("""") Then
                            'ダブルクォーテーション除去処理
                            array_data(i) = Strings.Left(array_data(i), array_data(i).Length - 1)
                            ' Left drops the closing quote and Right then drops the opening one,
                            ' so "ab" in quotes becomes ab.
                            array_data(i) = Strings.Right(array_data(i), array_data(i).Length - 1)
                        End If
                    Next
                Case Else
                    ' Quotes are kept here: a,'b' gives a and 'b'.
                    array_data = target_data.Split(",")
            End Select

            ' 分割されたデータをハッシュ化する
            For i = 0 To dh.GetNum("csv_detail_import/point") - 1
                ' Each configured point is a 1-based field number. With 2 fields, point 2 takes
                ' array_data(1), and point 3 stores "" instead of failing.
                If CDbl(dh.GetValue("csv_detail_import/point", i)) <= array_data.Length Then
                    dh.SetValue(dh.GetValue("csv_detail_import/parameter", i), dh.GetNum(dh.GetValue("csv_detail_import/parameter", i)), array_data(CLng(dh.GetValue("csv_detail_import/point", i)) - 1))
                Else
                    dh.SetValue(dh.GetValue("csv_detail_import/parameter", i), dh.GetNum(dh.GetValue("csv_detail_import/parameter", i)), "")
                End If
            Next
        Catch ex As Exception

        End Try
    End Function


    Public Function IsFileExists(ByVal path As String) As Boolean
        IsFileExists = File.Exists(path)
    End Function

End Class

End Namespace
