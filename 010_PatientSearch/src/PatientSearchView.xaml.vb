''' <summary>
''' PatientSearchView.xaml の相互作用ロジック
''' </summary>
Partial Public Class PatientSearchView

    Private Const CLASS_NAME As String = "PatientSearchView"
    'モデル
    Private vm As PatientSearchModel

    ''' <summary>
    ''' Iniciarlizer
    ''' </summary>
    ''' <param name="prmvm"></param>
    Public Sub New(ByVal prmvm As PatientSearchModel)
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' 呼び出し側が GrdHome.DataContext に prmvm をセットする
        vm = prmvm
    End Sub

    ''' <summary>
    ''' 検索ボタン
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnSearch.Click
        Try
            ' Search clears the list before it queries, so an exception from the query leaves the
            ' grid empty and nothing selected.
            vm.Search()
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' The button's caption is used as the prefix of the error text.
            Common.MSGB.ShowErrorMSGBox(btnSearch.Content & " Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' DataGridダブルクリック：その行で決定
    ''' </summary>
    Private Sub dgPatientList_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles dgPatientList.MouseDoubleClick
        ' 見出しや空白部分など、行の外のダブルクリックでは何もしない
        If vm.SelectedPatient IsNot Nothing AndAlso TypeOf System.Windows.Controls.ItemsControl.ContainerFromElement(dgPatientList, e.OriginalSource) Is System.Windows.Controls.DataGridRow Then
            ' Reusing the confirm handler sends a double-click through the same IsDataSave check
            ' and closing steps as the button.
            BtnRegist_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' 決定ボタン
    ''' </summary>
    Private Sub BtnRegist_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnRegist.Click
        Try
            ' 未選択ならメッセージを出して画面は開いたまま
            If vm.IsDataSave() = True Then
                ' Display takes the model's chosen patient only when this is True.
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
    ''' 閉じるボタン（DialogResult 未設定で閉じ、呼び出し側には空を返す）
    ''' </summary>
    Private Sub BtnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnClose.Click
        ' DialogResult is left unset here, so Display keeps the ID and name it set before opening
        ' the view.
        Me.Close()
    End Sub

    Private Sub PatientSearchView_ContentRendered(sender As Object, e As System.EventArgs)
        ' Focusing and selecting the ID box lets a typed ID replace the preset text straight away.
        txtPatientId.Focus()
        txtPatientId.SelectAll()
    End Sub

End Class
