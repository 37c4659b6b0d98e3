' Adapts two delegates to WPF's ICommand. Execute forwards to the action and CanExecute to the
' predicate. CanExecuteChanged is routed to CommandManager.RequerySuggested, so WPF rechecks
' CanExecute on its own schedule.
Imports System.Windows.Input

''' <summary>
''' Command実装クラス
''' </summary>
Public Class RelayCommand
    Implements ICommand
    ''' <summary>実行チェックメソッドを呼ぶためのLambda式</summary>
    Private _canExecuteAction As Func(Of Object, Boolean)

    ''' <summary>実行メソッドを呼ぶためのLambda式</summary>
    Private _executeAction As Action(Of Object)

    ''' <summary>
    ''' Execute calls its delegate directly, so it must be set before Execute runs. CanExecute
    ''' reports True when no predicate is set.
    ''' </summary>
    Public Sub New(executeAction As Action(Of Object), canExecuteAction As Func(Of Object, Boolean))
        Me._executeAction = executeAction
        Me._canExecuteAction = canExecuteAction
    End Sub

    ''' <summary>実行可否をチェックし、その結果を返します</summary>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        If Me._canExecuteAction Is Nothing Then
            Return True
        End If
        Return Me._canExecuteAction(parameter)
    End Function

    ''' <summary>
    ''' Replaces the predicate only. Handlers that subscribed to CanExecuteChanged while the
    ''' predicate was Nothing were never attached and stay unattached.
    ''' </summary>
    Public Sub SetExecuteAction(canExecuteAction As Func(Of Object, Boolean))
        Me._canExecuteAction = canExecuteAction

    End Sub
    ''' <summary>関連付けられているメソッドを実行します</summary>
    ''' <remarks>このメソッド内でやりたいことを表現します</remarks>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        Me._executeAction(parameter)
    End Sub

    ''' <summary>ICommand.CanExecuteChanged イベント</summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            ' Handlers are attached only if a predicate exists at the time of subscription;
            ' without one, CanExecute is a constant True and there is nothing to recheck.
            If Me._canExecuteAction IsNot Nothing Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(value As EventHandler)
            If Me._canExecuteAction IsNot Nothing Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            ' Raising the event calls no handler directly; it asks CommandManager to requery every
            ' command.
            Call CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event

End Class
