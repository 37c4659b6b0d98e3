' Adapts a pair of delegates to WPF's ICommand so that controls can bind to actions. Execute runs
' the action, and CanExecute asks the predicate or answers True when none is set. Subscriptions to
' CanExecuteChanged are forwarded to CommandManager.RequerySuggested, so WPF asks CanExecute again
' whenever it requeries command state.
Imports System.Windows.Input

Public Class RelayCommand
    Implements ICommand
    Private _canExecuteAction As Func(Of Object, Boolean)
    Private _executeAction As Action(Of Object)

    Public Sub New(executeAction As Action(Of Object), canExecuteAction As Func(Of Object, Boolean))
        _executeAction = executeAction
        _canExecuteAction = canExecuteAction
    End Sub

    ''' <summary>
    ''' 実行可能かどうかを取得します
    ''' </summary>
    ''' <param name="parameter">パラメータ</param>
    ''' <returns>実行可能かの真偽値</returns>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        ' Without a can-execute function, the command can always run.
        If _canExecuteAction Is Nothing Then
            Return True
        End If
        Return _canExecuteAction.Invoke(parameter)
    End Function

    ''' <summary>
    ''' 実行可能かをセットする処理を設定します
    ''' </summary>
    ''' <param name="canExecuteAction">実行可能なアクション</param>
    Public Sub SetExecuteAction(canExecuteAction As Func(Of Object, Boolean))
        ' Setting a predicate here does not reattach handlers that subscribed while it was
        ' Nothing, because those handlers were never forwarded.
        _canExecuteAction = canExecuteAction
    End Sub

    ''' <summary>
    ''' 実行します
    ''' </summary>
    ''' <param name="parameter"></param>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        _executeAction.Invoke(parameter)
    End Sub

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            If _canExecuteAction IsNot Nothing Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(value As EventHandler)
            If _canExecuteAction IsNot Nothing Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            ' Raising the event calls no handler directly. It asks CommandManager to requery,
            ' which raises RequerySuggested for every command.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
End Class
