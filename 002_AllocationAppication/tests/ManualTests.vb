''' <summary>
''' Checks that ExecuteApplication, given only a document path, hands that path to xdg-open. It does
''' this by putting a script of that name, which records its arguments, first on PATH.
''' </summary>
Public Class ManualTests

    <Fact>
    Public Sub ManualIsHandedToXdgOpenOnUnix()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim manual As String = Path.Combine(folder, "manual.html")
        File.WriteAllText(manual, "<html></html>")
        ' xdg-open の代わりに引数を記録するスクリプトを PATH の先頭に置く
        File.WriteAllText(Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.tmp"" && mv ""$0.tmp"" ""$0.args""" & vbLf)
        ' WriteAllText sets no execute bit, and the script must be runnable before PATH lookup
        ' reaches it.
        Process.Start("chmod", "+x """ & Path.Combine(folder, "xdg-open") & """").WaitForExit()
        Dim path_before As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", folder & Path.PathSeparator & path_before)
        Try
            Session.ah.ExecuteApplication("", "", manual)

            Dim args As String = Path.Combine(folder, "xdg-open.args")
            ' The script renames its output into place only once it is written, so waiting for the
            ' file, up to 100 × 100 ms, finds a whole line.
            For i As Integer = 1 To 100
                If File.Exists(args) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(manual, File.ReadAllText(args).Trim())
        Finally
            Environment.SetEnvironmentVariable("PATH", path_before)
        End Try
    End Sub

End Class
