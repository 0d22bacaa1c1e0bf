' Checks that sfPS.Run starts /bin/sh under the current user name, with and without a fourth
' argument, and answers "OK". It also checks that a missing program yields some other, non-empty
' text.
Imports System.IO

Public Class PsTests
    <Fact>
    Public Sub RunStartsProgramAsUser()
        Dim cFile = Path.Combine(Path.GetTempPath(), "ps" & Guid.NewGuid().ToString("N"))
        Dim oPS As New sfPS
        Assert.Equal("OK", oPS.Run("/bin/sh", "-c ""echo ran > " & cFile & """", Environment.UserName))
        Assert.Equal("OK", oPS.Run("/bin/sh", "-c ""echo ran >> " & cFile & """", Environment.UserName, "secret"))
        Dim dEnd = DateTime.Now.AddSeconds(30)
        ' Run may return before the shell has written, so the test polls for up to 30 seconds for
        ' both appended lines.
        Do Until File.Exists(cFile) AndAlso File.ReadAllLines(cFile).Length = 2 OrElse DateTime.Now > dEnd
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal({"ran", "ran"}, File.ReadAllLines(cFile))
    End Sub

    <Fact>
    Public Sub RunReportsErrorText()
        Dim cText = New sfPS().Run(Path.Combine(Path.GetTempPath(), "missing" & Guid.NewGuid().ToString("N")), "", Environment.UserName)
        Assert.NotEqual("OK", cText)
        Assert.NotEmpty(cText)
    End Sub
End Class
