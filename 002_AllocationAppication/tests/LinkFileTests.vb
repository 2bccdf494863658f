''' <summary>
''' Fills three rows under allocation/link: a right-hand row, a left-hand row with a project, and a
''' memo row. It then checks the CSV file that SendData writes into a given folder, including its
''' name, field positions, the star on the first row and the quoting of the memo.
''' </summary>
Public Class LinkFileTests

    Public Sub New()
        Session.dh.Clear("")
    End Sub

    <Fact>
    Public Sub SendDataWritesOneLinePerJournalRowWithTheCreditRowStarred()
        ' A fresh folder for each run means the single result_*.csv found below is the one
        ' SendData just wrote.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Session.dh.SetValue("allocation/link/journal_date", 0, "2026/12/16")
        Session.dh.SetValue("allocation/link/right_department_code", 0, "D1")
        Session.dh.SetValue("allocation/link/right_item_code", 0, "6100")
        Session.dh.SetValue("allocation/link/right_amount", 0, "1000")
        Session.dh.SetValue("allocation/link/journal_date", 1, "2026/12/16")
        Session.dh.SetValue("allocation/link/project_code", 1, "P1")
        Session.dh.SetValue("allocation/link/left_department_code", 1, "D1")
        Session.dh.SetValue("allocation/link/left_item_code", 1, "6100")
        Session.dh.SetValue("allocation/link/left_amount", 1, "1000")
        Session.dh.SetValue("allocation/link/journal_date", 2, "2026/12/16")
        Session.dh.SetValue("allocation/link/memo", 2, "Rent, ""March""")

        Dim oah As New ObcAllocationHandler
        oah.SetFilePath(folder & Path.DirectorySeparatorChar)
        Assert.True(oah.SendData())

        Dim link_file As String = Directory.GetFiles(folder, "result_*.csv").Single()
        Assert.Matches("result_\d{14}\.csv$", link_file)
        Dim lines As String() = File.ReadAllLines(link_file)
        Assert.Equal(3, lines.Length)
        Dim credit As String() = lines(0).Split(","c)
        Dim debit As String() = lines(1).Split(","c)
        Assert.Equal(29, credit.Length)
        Assert.Equal(29, debit.Length)
        Assert.Equal("*", credit(0))
        Assert.Equal("261216", credit(5))
        Assert.Equal({"D1", "6100", "", "1000"}, credit.Skip(16).Take(4))
        Assert.Equal("", debit(0))
        Assert.Equal({"D1", "6100", "", "1000"}, debit.Skip(8).Take(4))
        Assert.Equal("P1", debit(24))
        ' The memo holds a comma, so it is written quoted with its inner quotes doubled, and it is
        ' checked as text rather than split.
        Assert.EndsWith(",""Rent, """"March""""""", lines(2))
    End Sub

End Class
