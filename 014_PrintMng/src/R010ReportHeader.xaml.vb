' Fills the page header with the current page number, the total page count and the time of
' printing, and fixes its size at 80 by 1053. R010Report reads that size right after calling
' SetPrm.
Imports PrintMng.Common
Imports LogLib

Public Class R010ReportHeader

    '==============================================================================
    '       Const
    '==============================================================================
    Private Const CLASS_NAME As String = "R010ReportHeader"

    ''' <summary>
    ''' レポート印刷用データ設定関数
    ''' </summary> 
    ''' <param name = "prmPageCount">現在のページ数</param>
    ''' <param name = "prmAllPageCount">総ページ数</param>
    ''' <remarks></remarks>
    Public Sub SetPrm(prmPageCount As String, prmAllPageCount As String)

        Try
            'ページ数の設定
            lblPage.Content = prmPageCount
            '総ページ数の設定
            lblAllPage.Content = prmAllPageCount
            '印刷日時の設定
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")


            'ヘッダーの高さ、幅設定
            Me.Height = 80
            ' R010Report uses Height to place the data header and Width as the footer width, so
            ' both must be set here before it reads them.
            Me.Width = 1053

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)

        End Try

    End Sub

End Class
