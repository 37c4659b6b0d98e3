' Code-behind for a modal window that lists time-zone patterns. It lets the user pick one pattern,
' or open the registration dialog to insert, update or delete a pattern. The caller supplies the
' list view model, which is kept in vm; the grid selection reaches the handlers through
' vm.SaveTarget and vm.SelectedIndexTarget. Picking a pattern, by double-click or with the
' register button, writes its ID into vm.PatternId and closes with DialogResult True, so the
' caller reads the result from the view model it passed in. After each successful insert, update
' or delete, the list is reloaded, the old row index is restored and the count label is refreshed.
Imports System.Windows.Controls.Primitives

''' <summary>
''' TimezonePatternListView.xaml の相互作用ロジック
''' </summary>
Partial Public Class TimezonePatternListView

    ''' <summary>
    ''' Used as the source name in log entries and as the prefix of the error boxes shown by the
    ''' double-click and constructor handlers.
    ''' </summary>
    Private Const CLASS_NAME As String = "TimezonePatternListView"
    'メッセージハンドラ
    Private Messager As New KeyMessage
    'ビューモデル
    Private vm As New TimezonePatternListViewModel

    ''' <summary>
    ''' DataGridマウスダブルクリック
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub dgTimezonePatternList_PreviewMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles dgTimezonePatternList.PreviewMouseDoubleClick

        Try
            If sender IsNot Nothing AndAlso TypeOf e.OriginalSource Is System.Windows.DependencyObject AndAlso
                TypeOf System.Windows.Controls.ItemsControl.ContainerFromElement(dgTimezonePatternList, DirectCast(e.OriginalSource, System.Windows.DependencyObject)) Is System.Windows.Controls.DataGridRow Then
                ' sender is late-bound, so SelectedItem and SelectedItems are resolved at run
                ' time. A double-click outside a row (header, scrollbar or empty area) is ignored,
                ' and then nothing happens.
                If sender.selecteditem IsNot Nothing Then
                    ' Only the first selected item is used; its PatternId is read late-bound, so
                    ' an item without that member throws and ends in the Catch below.
                    If sender.selecteditems(0) IsNot Nothing Then
                        Dim obj As Object = sender.selecteditems(0)
                        ' A Nothing PatternId leaves the window open with nothing returned.
                        If obj.PatternId IsNot Nothing Then
                            vm.PatternId = obj.PatternId
                            ' DialogResult True tells the code that called ShowDialog that a
                            ' pattern was chosen.
                            DialogResult = True
                            Close()
                        End If
                        obj = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Errors are logged and shown but never rethrown, so a failure leaves the window open.
            Common.MSGB.ShowErrorMSGBox(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Iniciarlizer
    ''' </summary>
    ''' <param name="prmvm"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmvm As TimezonePatternListViewModel)

        Try
            ' この呼び出しはデザイナで必要です。
            InitializeComponent()

            ' InitializeComponent has to run first because lblDataCount does not exist before it;
            ' vm is swapped before the count is read, so a caller list of 12 rows shows 12.
            vm = prmvm
            lblDataCount.Content = vm.TimezonePatternList.Count

        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Initialize, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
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
            ' Clearing SaveTarget also turns IsBtnEnabled off; the window then closes without
            ' DialogResult True, so no pattern is returned.
            vm.SaveTarget = Nothing
            Me.Close()
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(BtnClose.Content & " Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' BtnRegist_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub BtnRegist_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles BtnRegist.Click

        Try
            ' IsDataSave copies the selected pattern's ID into vm.PatternId; with nothing selected
            ' it shows message E020 and returns False, and the window stays open.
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
    ''' btnInsert_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnInsert_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnInsert.Click

        Try
            Dim InsVm As New TimezonePatternRegistViewModel
            ' -1 means there is no row to reselect after the dialog closes.
            Dim sltd As Integer = -1
            InsVm.RegistModeIns = True

            ' Insert mode still passes the selected pattern's ID, if there is one, to the
            ' registration view model; with no selection the ID is empty.
            If vm.SaveTarget Is Nothing Then
                InsVm.PatternId = String.Empty
            Else
                InsVm.PatternId = vm.SaveTarget.PatternId
                sltd = vm.SelectedIndexTarget
            End If
            Dim InsView As New TimezonePatternRegistView(InsVm)
            InsView.GrdHome.DataContext = InsVm
            ' ShowDialog blocks until the registration window closes, and only DialogResult True
            ' triggers a reload.
            InsView.ShowDialog()

            If InsView.DialogResult = True Then
                vm.LoadList()
                ' Example: with row 3 selected before the insert, sltd is 3, and row 3 is selected
                ' again after LoadList rebuilds the list.
                If Not sltd = -1 Then
                    vm.SelectedIndexTarget = sltd
                End If
                lblDataCount.Content = vm.TimezonePatternList.Count
            End If

        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(btnInsert.Content & " Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' btnUpdate_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnUpdate_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnUpdate.Click

        Try
            Dim UpdVm As New TimezonePatternRegistViewModel
            If vm.SaveTarget Is Nothing Then
                ' Without a selection, message E015 is shown and no dialog opens.
                Messager.Show("E015") '一覧から更新するマスタを選択してください。
                Exit Sub
            End If

            'Update呼び出し
            UpdVm.RegistModeIns = False
            UpdVm.PatternId = vm.SaveTarget.PatternId
            Dim prmIdx As Integer = vm.SelectedIndexTarget
            Dim UpdView As New TimezonePatternRegistView(UpdVm)
            'ModelViewの割当
            UpdView.GrdHome.DataContext = UpdVm
            UpdView.ShowDialog()
            If UpdView.DialogResult = True Then
                vm.LoadList()
                ' Unlike insert, the index is restored unconditionally, because a selection was
                ' required to get here.
                vm.SelectedIndexTarget = prmIdx
                lblDataCount.Content = vm.TimezonePatternList.Count
            End If

        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(btnUpdate.Content & " Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' BtnDelete_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDelete.Click

        Try
            Dim proVm As New TimezonePatternRegistViewModel

            If vm.SaveTarget Is Nothing Then
                Messager.Show("E015") '一覧から削除するマスタを選択してください。
                Exit Sub
            End If

            ' Messager.Show returns a Windows Forms DialogResult; any answer other than Yes
            ' cancels the delete.
            If Not Messager.Show("Q002") = System.Windows.Forms.DialogResult.Yes Then '選択された対象を削除しますか？
                Exit Sub
            End If

            Dim sltidx As Integer = vm.SelectedIndexTarget
            proVm.RegistModeIns = False
            proVm.PatternId = vm.SaveTarget.PatternId

            ' The delete runs through IsDelete of a registration view model that holds the
            ' selected ID; only a True result reloads the list.
            If proVm.IsDelete Then
                vm.LoadList()

                If vm.TimezonePatternList.Count > 0 Then
                    ' Clamps the old index now that its row is gone. With 5 rows and index 4
                    ' selected, 4 rows remain, so 4 equals the count and index 3 is chosen. With
                    ' index 2 selected, index 2 now points at the row that followed the deleted
                    ' one. An empty list leaves the index untouched.
                    If sltidx = vm.TimezonePatternList.Count Then
                        vm.SelectedIndexTarget = sltidx - 1
                    Else
                        vm.SelectedIndexTarget = sltidx
                    End If
                End If
                lblDataCount.Content = vm.TimezonePatternList.Count
            End If
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(btnDelete.Content & " Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' btnReleaseSelect_Click
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnReleaseSelect_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnReleaseSelect.Click
        Try
            ' Clearing SaveTarget disables the selection-dependent buttons through IsBtnEnabled;
            ' -1 is the same no-selection value the view model starts with.
            vm.SaveTarget = Nothing
            vm.SelectedIndexTarget = -1
        Catch ex As Exception
            'ログ書込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.MSGB.ShowErrorMSGBox(btnReleaseSelect.Content & " Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' TimezonePatternListView_ContentRendered
    ''' </summary>
    ''' <param name="sender">オブジェクト ソース</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub TimezonePatternListView_ContentRendered(sender As Object, e As System.EventArgs)
        ' Gives the insert button focus once the window content has rendered; since the method has
        ' no Handles clause, it runs only when attached to that event.
        btnInsert.Focus()
    End Sub

End Class
