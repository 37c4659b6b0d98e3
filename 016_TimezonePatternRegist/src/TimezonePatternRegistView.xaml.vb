''' <summary>
''' TimezonePatternRegistView.xaml の相互作用ロジック
''' </summary>
Partial Public Class TimezonePatternRegistView

    Private Const CLASS_NAME As String = "TimezonePatternRegistView"
    'ビューモデル
    Private vm As TimezonePatternRegistViewModel

    ''' <summary>
    ''' Iniciarlizer
    ''' </summary>
    ''' <param name="prmvm"></param>
    ''' <remarks>The caller binds GrdHome to prmvm, as for the list view.</remarks>
    Public Sub New(ByVal prmvm As TimezonePatternRegistViewModel)
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        vm = prmvm
    End Sub

    ''' <summary>
    ''' BtnRegist_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub BtnRegist_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnRegist.Click
        Try
            ' A refused or failed save has shown its message; the dialog stays open.
            If vm.IsDataSave() = True Then
                DialogResult = True
                Close()
            End If
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(BtnRegist.Content & " Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' btnClose_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnClose.Click
        Try
            ' DialogResult is left unset, so the list is not reloaded.
            Me.Close()
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(BtnClose.Content & " Error:" & ex.Message)
        End Try
    End Sub

End Class
