Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class PrintTests

    ''' <summary>
    ''' The eighteen names map in order to sheet columns A through R, so left_amount, at index 8,
    ''' lands in column I.
    ''' </summary>
    Private Shared ReadOnly Columns As String() = {"journal_date", "project_code", "project_name", "left_department_code", "left_item_code", "left_item_name", "left_support_code", "left_support_name", "left_amount", "left_tax", "right_department_code", "right_item_code", "right_item_name", "right_support_code", "right_support_name", "right_amount", "right_tax", "memo"}

    Public Sub New()
        Session.dh.Clear("")
    End Sub

    ''' <summary>Lays out the result list as the 実行 button does and prints rows link rows.</summary>
    Private Shared Function PrintLinkRows(ByVal projects As String(), ByVal loop_num As Integer, ByVal break_key As String) As ISheet
        ' Row i gets left_amount 100 × (i + 1), so the second row shows 200.
        For i As Integer = 0 To projects.Length - 1
            Session.dh.SetValue("allocation/link/journal_date", i, "2026/12/16")
            Session.dh.SetValue("allocation/link/project_code", i, projects(i))
            Session.dh.SetValue("allocation/link/left_amount", i, 100 * (i + 1))
        Next
        Dim template As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "template.xls")
        Session.ph.data = Session.dh
        Session.ph.SetControlSettings("1", template, PrintHandler.DATE_STYLE_DATE2ANDTIMESLASH, PrintHandler.PAGE_STYLE_PAGE_ONLY, 6, 1, loop_num, 68, "ax", break_key)
        Session.ph.OutPutFileName = Path.Combine(Path.GetTempPath(), "result_" & Guid.NewGuid().ToString() & ".xls")
        Session.ph.TemplateFileName = template
        For i As Integer = 0 To Columns.Length - 1
            Session.ph.SetDetailSettings("1", "allocation/link/" & Columns(i), ChrW(AscW("A"c) + i), 0, PrintHandler.ALLIGNMENT_RIGHT, "")
        Next
        ' Print(False) returns the path of the written book. HSSFWorkbook reads the whole stream
        ' when it is built, so the sheet stays usable after the stream closes.
        Using stream As New FileStream(Session.ph.Print(False), FileMode.Open, FileAccess.Read)
            Return New HSSFWorkbook(stream).GetSheetAt(0)
        End Using
    End Function

    ''' <summary>
    ''' Missing rows and cells read as empty text, so absent cells compare equal to "".
    ''' </summary>
    Private Shared Function Text(ByVal sheet As ISheet, ByVal address As String) As String
        Dim ref As New NPOI.SS.Util.CellReference(address)
        Dim row As IRow = sheet.GetRow(ref.Row)
        Dim cell As ICell = If(row Is Nothing, Nothing, row.GetCell(ref.Col))
        Return If(cell Is Nothing, "", cell.ToString())
    End Function

    <Fact>
    Public Sub ResultListHasOneRowPerJournalLineUnderTheTemplateHeadings()
        Dim sheet As ISheet = PrintLinkRows(New String() {"P1", "P2", "P3"}, 62, "")

        ' Three lines fit on one page: headings in row 5 come from the template, rows 6 to 8 are
        ' filled, row 9 is empty, and there are no page breaks.
        Assert.Equal("計上日付", Text(sheet, "A5"))
        Assert.Equal("P1", Text(sheet, "B6"))
        Assert.Equal("200", Text(sheet, "I7"))
        Assert.Equal(HorizontalAlignment.Right, sheet.GetRow(6).GetCell(8).CellStyle.Alignment)
        Assert.Equal("P3", Text(sheet, "B8"))
        Assert.Equal("", Text(sheet, "B9"))
        ' Only the date part of the printed timestamp is compared: its first eight characters, in
        ' yy/MM/dd form.
        Assert.Equal(DateTime.Now.ToString("yy/MM/dd"), Text(sheet, "O2").Substring(0, 8))
        Assert.Equal("1", Text(sheet, "R2"))
        Assert.Empty(sheet.RowBreaks)
    End Sub

    <Fact>
    Public Sub FullPageAndChangedBreakKeyStartNewPages()
        Dim sheet As ISheet = PrintLinkRows(New String() {"P1", "P1", "P1", "P2"}, 2, "allocation/link/project_code")

        ' With two lines to a page, rows 6 and 7 take the first two P1 lines. The third P1 opens a
        ' page at row 74 because the page is full. P2 opens another page at row 142, with headings
        ' at 141, because the project code changed, leaving row 75 empty.
        Assert.Equal("P1", Text(sheet, "B7"))
        Assert.Equal("P1", Text(sheet, "B74"))
        Assert.Equal("", Text(sheet, "B75"))
        Assert.Equal("P2", Text(sheet, "B142"))
        Assert.Equal("計上日付", Text(sheet, "A141"))
        Assert.Equal("3", Text(sheet, "R70"))
        ' RowBreaks holds 0-based indices, so 67 and 135 are breaks below sheet rows 68 and 136.
        Assert.Equal(New Integer() {67, 135}, sheet.RowBreaks)
    End Sub

    <Fact>
    Public Sub NoRowsGiveError1AndNoFile()
        ' One row is written and then the branch is cleared, so Print meets an empty
        ' allocation/link. It returns no path and sets error code 1.
        Session.dh.SetValue("allocation/link/journal_date", 0, "")
        Session.dh.Clear("allocation/link")
        Session.ph.data = Session.dh
        Session.ph.SetControlSettings("1", "template.xls", PrintHandler.DATE_STYLE_DATE2ANDTIMESLASH, PrintHandler.PAGE_STYLE_PAGE_ONLY, 6, 1, 62, 68, "ax", "")
        Session.ph.SetDetailSettings("1", "allocation/link/journal_date", "A", 0, PrintHandler.ALLIGNMENT_RIGHT, "")

        Assert.Null(Session.ph.Print(False))
        Assert.Equal("1", Session.dh.GetValue("error/error_code", 0))
    End Sub

    Private Class Styles
        Inherits PrintHandler

        ''' <summary>
        ''' Styles exposes PrintHandler's inherited formatting helpers so the test can call them
        ''' directly.
        ''' </summary>
        Public Function DateText(ByVal style As Integer, ByVal d As DateTime) As String
            Return GetDateTimeFormatString(style, d)
        End Function

        Public Function Edit(ByVal value As String, ByVal format As String) As String
            Return EditValue(value, format)
        End Function

        Public Function PageText(ByVal style As Integer, ByVal page As Integer) As String
            ' The page text comes from the stored _page_cnt, so the page number is put there
            ' first.
            _page_cnt = page
            Return GetPageFormatString(style)
        End Function
    End Class

    <Fact>
    Public Sub DateAndPageStyles()
        Dim p As New Styles()
        Dim d As New DateTime(2024, 3, 5, 14, 7, 9)
        Assert.Equal("2024年03月05日", p.DateText(PrintHandler.DATE_STYLE_DATEONLY4KANJI, d))
        Assert.Equal("24年03月05日 14時07分09秒", p.DateText(PrintHandler.DATE_STYLE_DATE2ANDITMEKANJI, d))
        ' 5 March 2024 falls in year 6 of the current Japanese era; only the part after the era
        ' name is checked.
        Assert.EndsWith("06年03月05日", p.DateText(PrintHandler.DATE_STYLE_WREKIDATEONLY, d))
        Assert.Equal("", p.DateText(PrintHandler.DATE_STYLE_NODATETIME, d))
        Assert.Equal("4", p.PageText(PrintHandler.PAGE_STYLE_PAGE_ONLY, 4))
        Assert.Equal("", p.PageText(PrintHandler.PAGE_STYLE_NO_PAGE, 4))
        Assert.Equal("123,456,789", p.Edit("123456789", "#,##0"))
        Assert.Equal("1.5", p.Edit("1.5", "0.0"))
        ' EditValue also reads a date string and rewrites it in the given date format.
        Assert.Equal("2026/12/16", p.Edit("2026-12-16", "yyyy/MM/dd"))
    End Sub

End Class
