''' <summary>
''' Runs the event-log set-up program under Mono with MONO_EVENTLOG_TYPE sending its local event
''' store into a chosen folder, then reads the result word the program writes to initResult.txt in
''' its working folder. Registration must give OK on two runs and leave an Application source
''' folder, and a store path under an ordinary file must give NG.
''' </summary>
Public Class InitLogTests
    Private Function RunInitLog(work As String, logFolder As String) As String
        RunProgram(Path.Combine(OutputFolder, InitLogName), {}, work, New Dictionary(Of String, String) From {{"MONO_EVENTLOG_TYPE", "local:" & logFolder}})
        Return File.ReadAllText(Path.Combine(work, "initResult.txt"))
    End Function

    <Fact>
    Public Sub RegistersTheSourceOnceAndReportsOK()
        Dim work = NewFolder()
        Dim logFolder = Path.Combine(work, "eventlog")
        Assert.Equal("OK", RunInitLog(work, logFolder))
        Assert.True(Directory.Exists(Path.Combine(logFolder, "Application", "ScannerStorageHelper")))
        ' Started again, the source is already there and is left as it is.
        Assert.Equal("OK", RunInitLog(work, logFolder))
    End Sub

    <Fact>
    Public Sub ReportsNGWhenTheSourceCannotBeRegistered()
        Dim work = NewFolder()
        Dim blocker = Path.Combine(work, "file")
        File.WriteAllText(blocker, "")
        Assert.Equal("NG", RunInitLog(work, Path.Combine(blocker, "eventlog")))
    End Sub
End Class
