' Header band for the result list report: the constructor loads the designer layout and fixes the
' band to 1050 by 20, logging any failure instead of throwing.
Imports System.Windows.Controls
Imports LogLib

''' <summary>
''' 結果一覧表ヘッダー部
''' </summary>
Partial Public Class R002Header

    Private Const CLASS_NAME As String = "R002Header"

    Public Sub New()

        Try

            ' この呼び出しはデザイナーで必要です。
            InitializeComponent()

            '------------------------------------------------------------------------------
            ' コンポーネントの初期化を追加
            Me.Height = 20
            ' Fixed size; the header has no other sizing logic.
            Me.Width = 1050
            '------------------------------------------------------------------------------
        Catch ex As Exception
            ' ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.METHOD_EXCEPTION _
                                     , CLASS_NAME _
                                     , EventLogEntryType.Error _
                                     , ex.Message)
        End Try
    End Sub

End Class
