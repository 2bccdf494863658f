' Writes the allocation link records held in Session.dh to a timestamped CSV file, one row per
' journal-date entry. SetFilePath stores the output location under a fixed key at index 0, and
' SendData reads it back, so the path has to be set before SendData runs. SendData opens the file
' through Session.cfh, builds each row from the values at the same index across the link keys plus
' fixed values from application settings, writes the row, and closes the file. Session values pass
' through CsvField for quoting, while settings values are written as they stand.
Imports AllocationAppication.Common.CommonLibrary
Imports AllocationAppication.Common

Imports System.Configuration

Public Class ObcAllocationHandler
    Inherits AllocationHandler

    ''' <summary>
    ''' Key in Session.dh for the output location; SetFilePath writes it and SendData reads it, both
    ''' at index 0.
    ''' </summary>
    Private Const OBC_FILE_PATH_KEY As String = "obc/file_path"

    Public Sub New()
    End Sub

    Public Sub SetFilePath(ByVal file_path As String)
        ' The value becomes a plain prefix of the file name, so a directory must end with its
        ' separator, or "result_" is joined onto the last folder name.
        Session.dh.SetValue(OBC_FILE_PATH_KEY, 0, file_path)
    End Sub

    ''' <summary>
    ''' Returns True once every row is written and the file is closed, and False if any step throws.
    ''' </summary>
    Public Overrides Function SendData() As Boolean
        ' Holds what OpenFile returned, so the Catch block closes only a file that was opened.
        Dim opened As Boolean = False
        Try
            ' The name carries the time to the second.
            opened = Session.cfh.OpenFile(Session.dh.GetValue(OBC_FILE_PATH_KEY, 0) & "result_" & _
                Format(Now, "yyyyMMddHHmmss") & ".csv", CSVFileHandler.CSV_MODE_WRITE)

            Dim num As Long
            ' The row count comes from the journal-date entries, and every other field is read at
            ' the same index, so each link key needs at least that many values. With zero entries
            ' the loop is skipped, and an empty file is still created, closed and reported as
            ' True.
            For num = 0 To Session.dh.GetNum(ResourceDeclareKey.ALLOCATION_LINK_JOURNAL_DATE) - 1
                Dim line As String = ""

                ' The first column is "*" when the row has a credit-side (right) department code,
                ' and empty otherwise.
                If Not Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_DEPARTMENT_CODE, num).Equals("") Then
                    line = "*"
                Else
                    line = ""
                End If

                '利用区分
                line &= "," & ConfigurationSettings.AppSettings("common_use_class")
                '伝票区分
                line &= "," & ConfigurationSettings.AppSettings("common_journal_class")
                '記票区分
                line &= "," & ConfigurationSettings.AppSettings("common_regist_class")
                '決算仮入力フラグ
                line &= "," & ConfigurationSettings.AppSettings("common_settlement_flag")
                '月日
                line &= "," & lpad(Format(CDate(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_JOURNAL_DATE, num)), "yyMMdd"), 6, "0")
                '伝票No
                line &= "," & ConfigurationSettings.AppSettings("common_journal_no")
                '部課のコード修正
                line &= "," & ConfigurationSettings.AppSettings("common_department_fix")
                '借方科目
                '-部課のコード
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_DEPARTMENT_CODE, num))
                '-科目のコード
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_ITEM_CODE, num))
                '-補助
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_SUPPORT_CODE, num))
                '借方金額
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_AMOUNT, num))
                '消費税
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_TAX, num))
                '課税区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_ITEM_CODE, num).Equals("") Then
                    ' With no debit item code, the three tax columns stay empty but their commas
                    ' are still written, so every row keeps the same column count.
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("left_tax_calculate_class")
                End If
                '税込区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_ITEM_CODE, num).Equals("") Then
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("left_tax_class")
                End If
                '事業区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_LEFT_ITEM_CODE, num).Equals("") Then
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("left_business_class")
                End If

                '貸方科目
                '-部課のコード
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_DEPARTMENT_CODE, num))
                '-科目のコード
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_ITEM_CODE, num))
                '-補助
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_SUPPORT_CODE, num))
                '貸方金額
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_AMOUNT, num))
                '消費税
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_TAX, num))
                '課税区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_ITEM_CODE, num).Equals("") Then
                    ' Same rule for the credit side, keyed on the right item code.
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("right_tax_calculate_class")
                End If
                '税込区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_ITEM_CODE, num).Equals("") Then
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("right_tax_class")
                End If
                '事業区分
                If Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_RIGHT_ITEM_CODE, num).Equals("") Then
                    line &= ","
                Else
                    line &= "," & ConfigurationSettings.AppSettings("right_business_class")
                End If

                'プロジェクトコード
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_PROJECT_CODE, num))

                'オプション選択
                line &= "," & ConfigurationSettings.AppSettings("common_optional_code")
                'コネクション選択コード
                line &= "," & ConfigurationSettings.AppSettings("common_connectioner_code")
                'タグ
                line &= "," & ConfigurationSettings.AppSettings("common_tag")
                '摘要
                line &= "," & CsvField(Session.dh.GetValue(ResourceDeclareKey.ALLOCATION_LINK_MEMO, num))

                ' Rows are written in index order, one per journal-date entry.
                Session.cfh.WriteData(line)

            Next

            ' Closing inside Try means a failure while closing also ends in False.
            Session.cfh.CloseFile()

        Catch ex As Exception
            ' Callers get only False; the exception itself is not kept. An opened file is closed.
            If opened Then Session.cfh.CloseFile()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' A value with a comma or a double quote is put in double quotes, its own quotes doubled.
    ''' </summary>
    Private Shared Function CsvField(ByVal value As String) As String
        ' Values with neither a comma nor a double quote are returned unchanged; an empty string
        ' also passes through as is.
        If value.IndexOfAny(New Char() {","c, """"c}) = -1 Then
            Return value
        End If
        ' Wraps the value and doubles its quotes: a,b becomes "a,b" and say "hi" becomes "say
        ' ""hi""".
        Return """" & value.Replace("""", """""") & """"
    End Function

End Class
