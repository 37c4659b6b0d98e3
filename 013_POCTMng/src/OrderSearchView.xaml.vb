Imports System.Windows

''' <summary>
''' オーダー検索ダイアログ（GrdHome.DataContext に OrderSearchViewModel）
''' </summary>
Public Class OrderSearchView

    ''' <summary>
    ''' Shows keyed messages when Decide finds nothing picked.
    ''' </summary>
    Private Messager As New KeyMessage

    ''' <summary>
    ''' 決定（一覧の選択を SaveTarget にして閉じる）
    ''' </summary>
    Private Sub BtnDecide_Click(sender As Object, e As RoutedEventArgs)
        ' Does nothing unless the grid's DataContext is this dialog's view model.
        Dim vm As OrderSearchViewModel = TryCast(GrdHome.DataContext, OrderSearchViewModel)
        If vm Is Nothing Then Return
        If vm.Decide() Then
            ' Setting DialogResult closes the dialog with a positive result.
            DialogResult = True
        Else
            ' Nothing was selected.
            Messager.Show("E020", "Request")
        End If
    End Sub

End Class
