' Appends one timestamped test message, tagged with the machine name, to QC_Test.log in the
' application's base directory. Any failure is passed to LogLib's action log as an error instead
' of reaching the caller.
Namespace Common

    Public Class Log

        Private Const CLASS_NAME As String = "Log"

        ''' <summary>
        ''' テストログ出力
        ''' </summary>
        ''' <param name="Msg">ログメッセージ</param>
        ''' <remarks></remarks>
        Public Shared Sub AddTestLog(ByVal Msg As String)
            Dim logDir As String
            Dim logName As String
            Dim logPath As String
            Dim logLine As String
            Try
                logDir = AppDomain.CurrentDomain.BaseDirectory
                logName = "QC_Test.log"
                logPath = logDir & logName
                ' The message follows the bracketed timestamp with no space between them, then "
                ' Term:" and the machine name, so lines from different terminals can be told
                ' apart.
                logLine = "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "]" & Msg & " Term:" & Environment.MachineName
                Using writer As New System.IO.StreamWriter(logPath, True, System.Text.Encoding.Default)
                    writer.WriteLine(logLine)
                End Using
            Catch ex As Exception
                LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Common, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            End Try
        End Sub

    End Class

End Namespace
