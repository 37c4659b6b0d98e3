' Gives derived classes INotifyPropertyChanged support. RaisePropertyChanged raises
' PropertyChanged with this object as sender and the given property name, so listeners bound to it
' can re-read that property.
Imports System.ComponentModel
Imports POCTMng.Common

Public Class ViewModel
    Implements INotifyPropertyChanged

    ''' <summary>イベントハンドラ</summary>
    ''' <remarks></remarks>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>プロパティ変更通知</summary>
    ''' <param name="propertyName"></param>
    ''' <remarks></remarks>
    Public Sub RaisePropertyChanged(ByVal propertyName As String)
        'プロパティの変更を通知
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
