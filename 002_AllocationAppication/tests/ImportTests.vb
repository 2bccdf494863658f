<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Session holds the program's shared data, so every test starts from an empty one.
Public Class ImportTests

    Public Sub New()
        Session.dh.Clear("")
    End Sub

    ''' <summary>
    ''' GetTempFileName creates an empty file and returns its path, and WriteAllText replaces its
    ''' content, so each call gives a fresh CSV.
    ''' </summary>
    Private Shared Function WriteCsv(ByVal text As String) As String
        Dim path As String = System.IO.Path.GetTempFileName()
        File.WriteAllText(path, text)
        Return path
    End Function

    <Fact>
    Public Sub ProjectImportReadsColumnsTwoAndThreeIntoTheGrid()
        Session.alh.ClearFileProperty()
        ' Column numbers count from 1: in 1,P001,Alpha, column 2 is P001 and column 3 is Alpha,
        ' while the unmapped column 1 is dropped.
        Session.alh.SetFileProperty(2, "project/project_code")
        Session.alh.SetFileProperty(3, "project/project_name")
        Session.alh.ReadFile(WriteCsv("1,P001,Alpha" & vbCrLf & "2,P002,Beta" & vbCrLf))
        ' The view below is read by the names listed here under project/attribute.
        Session.dh.SetValue("project/attribute", 0, "project_code")
        Session.dh.SetValue("project/attribute", 1, "project_name")

        Dim view As DataView = Session.dh.GetDataView("project")
        Assert.Equal(2, view.Count)
        Assert.Equal("P001", view(0)("project_code"))
        Assert.Equal("Beta", view(1)("project_name"))
    End Sub

    <Fact>
    Public Sub QuotedLinesLoseTheirQuotesAndShortLinesGiveEmptyFields()
        Session.alh.ClearFileProperty()
        Session.alh.SetFileProperty(2, "work/code")
        Session.alh.SetFileProperty(3, "work/name")
        Session.alh.SetFileProperty(4, "work/time")
        ' Each call appends one row under the keys mapped above. Double or single quotes around
        ' fields are stripped, and a quoted comma stays inside its field. A line short of columns
        ' still gets a row with empty values, so all four keys end with four rows.
        CSVFileHandler.GetSplitedDataLine("""1"",""P1"",""Alpha"",""7.5""")
        CSVFileHandler.GetSplitedDataLine("'2','P2','Beta','8'")
        CSVFileHandler.GetSplitedDataLine("3,P3")
        CSVFileHandler.GetSplitedDataLine("""4"",""P4"",""Alpha, Inc."",""""")

        Assert.Equal("P1", Session.dh.GetValue("work/code", 0))
        Assert.Equal("Alpha", Session.dh.GetValue("work/name", 0))
        Assert.Equal("7.5", Session.dh.GetValue("work/time", 0))
        Assert.Equal("P2", Session.dh.GetValue("work/code", 1))
        Assert.Equal("Beta", Session.dh.GetValue("work/name", 1))
        Assert.Equal("8", Session.dh.GetValue("work/time", 1))
        Assert.Equal("P3", Session.dh.GetValue("work/code", 2))
        Assert.Equal("", Session.dh.GetValue("work/name", 2))
        Assert.Equal("Alpha, Inc.", Session.dh.GetValue("work/name", 3))
        Assert.Equal("", Session.dh.GetValue("work/time", 3))
        Assert.Equal(4, Session.dh.GetNum("work/time"))
    End Sub

    <Fact>
    Public Sub ReaderAndWriterEachCloseTheirOwnFile()
        Dim reader As New CSVFileHandler, writer As New CSVFileHandler
        Dim source As String = WriteCsv("a" & vbCrLf), target As String = WriteCsv("")
        ' Each handler has its own file. Closing the reader must leave the writer's file open, so
        ' the target holds only the line written after that.
        reader.OpenFile(source, CSVFileHandler.CSV_MODE_READ)
        writer.OpenFile(target, CSVFileHandler.CSV_MODE_WRITE)
        reader.CloseFile()
        writer.WriteData("b")
        writer.CloseFile()
        Assert.Equal({"b"}, File.ReadAllLines(target))
    End Sub

    <Fact>
    Public Sub StoredValueIsFoundAtItsKeysPosition()
        Dim dh As New DataHandler()
        For Each name As String In {"a", "b", "c"}
            dh.SetValue(name, 0, name & "!")
        Next
        For Each name As String In {"a", "b", "c"}
            ' SearchValue gives the position where a value is stored, and GetKey turns that
            ' position back into the key with its row index, such as b[0].
            Assert.Equal(name & "[0]", dh.GetKey(dh.SearchValue(name, name & "!")))
        Next
    End Sub

    <Fact>
    Public Sub MissingFileIsReportedAsError999()
        ' A path that does not exist is reported through error/error_code with code 999, and no
        ' exception reaches the test.
        Session.alh.ReadFile(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "no_such_file.csv"))
        Assert.Equal("999", Session.dh.GetValue("error/error_code", 0))
    End Sub

End Class
