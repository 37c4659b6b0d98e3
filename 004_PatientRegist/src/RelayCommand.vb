' Adapts two delegates to WPF's ICommand so a bound control can run an action. CanExecute asks the
' predicate and treats a missing one as always enabled. Change notification is routed through
' CommandManager.RequerySuggested, so WPF re-queries the predicate on its own schedule.
Imports System.Windows.Input

''' <summary>
''' メニューコマンド設定クラス
''' </summary>
''' <remarks>UIからのコマンドを受け付ける</remarks>
Public Class RelayCommand
    Implements ICommand

    Private _canExecuteAction As Func(Of Object, Boolean)
    Private _executeAction As Action(Of Object)

    ''' <summary>
    ''' The execute delegate is invoked without a null check. Without a can-execute delegate the
    ''' command can always run.
    ''' </summary>
    Public Sub New(executeAction As Action(Of Object), canExecuteAction As Func(Of Object, Boolean))
        _executeAction = executeAction
        _canExecuteAction = canExecuteAction

    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        '実行可能かどうかの判定処理
        If _canExecuteAction Is Nothing Then
            Return True
        End If
        Return _canExecuteAction.Invoke(parameter)
    End Function

    ''' <summary>
    ''' Replaces the predicate, not the action. Handlers added while the predicate was Nothing were
    ''' never attached to RequerySuggested, so setting one later does not hook them up.
    ''' </summary>
    Public Sub SetExecuteAction(canExecuteAction As Func(Of Object, Boolean))
        _canExecuteAction = canExecuteAction

    End Sub

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        '実際の処理
        _executeAction.Invoke(parameter)
    End Sub

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            If Not _canExecuteAction Is Nothing Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler

        RemoveHandler(value As EventHandler)
            If Not _canExecuteAction Is Nothing Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
            ' Asks CommandManager to requery every command, not only this one.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
End Class
