Imports System.Windows

''' <summary>
''' 測定者簡易登録ダイアログ（GrdHome.DataContext に RegistMeasUserViewModel）
''' </summary>
Public Class RegistMeasUserView

    ''' <summary>
    ''' Shows the error key and arguments the view model leaves after a failed save.
    ''' </summary>
    Private Messager As New KeyMessage

    ''' <summary>
    ''' 登録（できれば閉じる、できなければ理由を表示）
    ''' </summary>
    Private Sub BtnRegist_Click(sender As Object, e As RoutedEventArgs)
        ' Does nothing unless the grid's DataContext is this dialog's view model.
        Dim vm As RegistMeasUserViewModel = TryCast(GrdHome.DataContext, RegistMeasUserViewModel)
        If vm Is Nothing Then Return
        If vm.DataSave() Then
            DialogResult = True
        Else
            ' ErrKey and ErrArgs are read only after DataSave fails, so they describe this
            ' attempt.
            Messager.Show(vm.ErrKey, vm.ErrArgs)
        End If
    End Sub

End Class
