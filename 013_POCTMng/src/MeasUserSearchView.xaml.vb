Imports System.Windows

''' <summary>
''' 測定者検索ダイアログ（GrdHome.DataContext に MeasUserSearchViewModel）
''' </summary>
Public Class MeasUserSearchView

    Private Messager As New KeyMessage

    ''' <summary>
    ''' 決定（一覧の選択を返して閉じる）
    ''' </summary>
    Private Sub BtnDecide_Click(sender As Object, e As RoutedEventArgs)
        Dim vm As MeasUserSearchViewModel = TryCast(GrdHome.DataContext, MeasUserSearchViewModel)
        If vm Is Nothing Then Return
        ' Decide copies the selected row into the shared RetMeasUserId and RetMeasUserName;
        ' setting DialogResult closes a modally shown window. Without a selection those values
        ' stay unchanged and a message appears.
        If vm.Decide() Then
            DialogResult = True
        Else
            Messager.Show("E020", "HCP")
        End If
    End Sub

End Class
