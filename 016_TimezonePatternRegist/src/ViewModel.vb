' Base class giving view models INotifyPropertyChanged; they call RaisePropertyChanged with a
' property name from their setters.
Imports System.ComponentModel

Public Class ViewModel
    Implements INotifyPropertyChanged


    Public Event PropertyChanged(
    ByVal sender As Object,
    ByVal e As System.ComponentModel.PropertyChangedEventArgs
    ) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' 値が変更されたときに変更されたプロパティをビューを通知する
    ''' </summary>
    ''' <param name="propertyName">プロパティ名</param>
    ''' <remarks>
    ''' 値が変更されたときにビューモデルからビューを通知する
    ''' </remarks>
    Sub RaisePropertyChanged(ByVal propertyName As String)
        ' Bindings match on this exact name, so a misspelled name updates nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
