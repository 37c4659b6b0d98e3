Imports System.Windows
Imports LogLib

''' <summary>
''' PrintMng.exe &lt;P|D&gt; &lt;groupSeq&gt; &lt;ReportId&gt;: reads the command line, opens the database and
''' starts MainWindow (StartupUri), which builds the report, previews (P) or prints (D) it and
''' deletes the group's staged rows when it closes.
''' </summary>
Class Application

    Private Const CLASS_NAME As String = "Application"

    ''' <summary>プレビューモード P:プレビュー D:ダイレクト印刷</summary>
    Public PreviewMode As String = ""
    ''' <summary>帳票グループSEQ</summary>
    Public ReportGroupSeq As String = ""
    ''' <summary>帳票ID(R001～R013)</summary>
    Public ReportId As String = ""
    ''' <summary>DB接続</summary>
    Public DB As Common.DBCommon

    ''' <summary>
    ''' 起動引数の取得とDB接続
    ''' </summary>
    Private Sub Application_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        Try
            If e.Args.Length > 0 Then PreviewMode = e.Args(0)
            If e.Args.Length > 1 Then ReportGroupSeq = e.Args(1)
            If e.Args.Length > 2 Then ReportId = e.Args(2)

            DB = New Common.DBCommon
            DB.Connect()
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' DB切断
    ''' </summary>
    Private Sub Application_Exit(ByVal sender As Object, ByVal e As ExitEventArgs) Handles Me.Exit
        If DB IsNot Nothing Then DB.Dispose()
    End Sub

    ''' <summary>
    ''' Built from the executing assembly; PrintViewer names the print job after its AssemblyName.
    ''' </summary>
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
