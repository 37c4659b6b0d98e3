Namespace My
    ''' <summary>
    ''' My.Application of POCTMng: the DB connection, the error report and the application resources the
    ''' files use through it.
    ''' </summary>
    ''' <remarks>
    ''' A plain class, not the WPF Application, so that the DAOs and models reach My.Application.DB where
    ''' WPF can't load (the tests under Mono).
    ''' </remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MyWpfExtension
        Private ReadOnly s_Application As New MyApplication
        Private s_Computer As Global.Microsoft.VisualBasic.Devices.Computer

        Friend ReadOnly Property Application() As MyApplication
            Get
                Return s_Application
            End Get
        End Property

        ''' <summary>
        ''' コンピュータに関する情報を含みます。
        ''' </summary>
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                If s_Computer Is Nothing Then
                    s_Computer = New Global.Microsoft.VisualBasic.Devices.Computer
                End If
                Return s_Computer
            End Get
        End Property
    End Module

    Friend Class MyApplication
        Private Const CLASS_NAME As String = "Application"

        '-----変数:DB（起動時に接続）-----
        Public Property DB As Common.DBCommon

        Private _AppResource As AppResource

        ''' <summary>
        ''' アプリケーションのリソース（Application.xaml の辞書。WPF が動いていなければ AppResource の文字列）
        ''' </summary>
        Public ReadOnly Property Resources As Object
            Get
                Dim res As Object = Nothing
                Try
                    res = GetWpfResources()
                Catch ex As Exception
                    ' WPF can't load here: the texts of AppResource are used.
                End Try
                If res Is Nothing Then
                    If _AppResource Is Nothing Then
                        _AppResource = New AppResource
                    End If
                    res = _AppResource
                End If
                Return res
            End Get
        End Property

        Private Shared Function GetWpfResources() As Object
            If System.Windows.Application.Current Is Nothing Then
                Return Nothing
            End If
            Return System.Windows.Application.Current.Resources
        End Function

        ''' <summary>
        ''' エラーログ出力とエラーメッセージ表示
        ''' </summary>
        ''' <param name="errMsg">エラー箇所</param>
        ''' <param name="ex">例外</param>
        ''' <param name="prmIsDbErr">DBエラー（True）は DBCommon.DBErrMsg を表示する</param>
        Public Sub ErrMsg(ByVal errMsg As String, ByVal ex As Exception, ByVal prmIsDbErr As Boolean)
            Try
                LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, errMsg & ex.Message)
                Common.Log.AddErrLog(ex, errMsg)

                If prmIsDbErr Then
                    Common.MSGB.OpenMessageForm(Common.DBCommon.DBErrMsg)
                Else
                    Common.MSGB.OpenMessageForm(errMsg & vbCrLf & ex.Message)
                End If
            Catch ex2 As Exception
                ' Reporting an error never throws (no screen where WPF can't load).
            End Try
        End Sub
    End Class
End Namespace
