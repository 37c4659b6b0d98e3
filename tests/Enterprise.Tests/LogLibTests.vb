Imports System.IO
Imports Xunit

Public Class LogLibTests

    <Fact>
    Public Sub WriteActionLog_AppendsOneLineWithIdClassLevelAndMessage()
        Dim file As String = LogLib.LogWriter.LogFilePath()
        Dim before As Integer = If(System.IO.File.Exists(file), System.IO.File.ReadAllLines(file).Length, 0)

        LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DBOpen, "LogLibTests", EventLogEntryType.Error, "open failed")

        Dim lines As String() = System.IO.File.ReadAllLines(file)
        Assert.Equal(before + 1, lines.Length)
        Dim cells As String() = lines.Last().Split(ControlChars.Tab)
        Assert.Equal({"DBOpen", "LogLibTests", "Error", "open failed"}, cells.Skip(1).ToArray())
    End Sub

End Class
