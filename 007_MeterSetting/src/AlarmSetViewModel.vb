' Wraps an AlarmSetModel for a dialog and lets the user pick the alarm time through a
' TimeInputView. A record passed to the constructor is parsed at once by the model's AlarmData
' setter. The command opens the picker modally and writes the chosen value back to the model's
' AlarmTime, which refreshes its error message.
Imports System.Windows

Public Class AlarmSetViewModel
    Inherits ViewModel

    Public Event Setting(sender As Object, e As EventArgs)

    Public Sub New()
        AlarmSetModel = New AlarmSetModel
    End Sub

    Public Sub New(prmData As String)
        AlarmSetModel = New AlarmSetModel
        AlarmSetModel.AlarmData = prmData
    End Sub

    Private _alarmSetModel As AlarmSetModel
    Public Property AlarmSetModel As AlarmSetModel
        Get
            Return _alarmSetModel
        End Get
        Set(value As AlarmSetModel)
            _alarmSetModel = value
            Me.RaisePropertyChanged("AlarmSetModel")
        End Set
    End Property

    Public Property AlarmData As String
        Get
            Return _alarmSetModel.AlarmData
        End Get
        Set(value As String)
            ' An empty record is ignored, so the model never parses a string that has no first
            ' character.
            If value = "" Then
                Return
            End If
            _alarmSetModel.AlarmData = value
            Me.RaisePropertyChanged("AlarmData")
        End Set
    End Property

    Private _cmdTimeSetting As RelayCommand

    Public Property CmdTimeSetting As RelayCommand
        Get

            ' Created on first read, so later reads return the same instance unless the setter
            ' replaces it.
            If _cmdTimeSetting Is Nothing Then
                _cmdTimeSetting = New RelayCommand(AddressOf OpenTimeSetting, AddressOf CanOpen)
            End If

            Return _cmdTimeSetting
        End Get
        Set(value As RelayCommand)
            _cmdTimeSetting = value
            Me.RaisePropertyChanged("CmdTimeSetting")
        End Set
    End Property

    Private Sub OpenTimeSetting()
        Dim w As New TimeInputView(True)
        w.SetInitTimeValue(AlarmSetModel.AlarmTime)

        ' SingleOrDefault gives Nothing when no window is active, leaving the dialog without an
        ' owner, and throws if several report IsActive.
        Dim owner = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(x) x.IsActive)
        w.Owner = owner

        If w.ShowDialog() = True Then
            Me.AlarmSetModel.AlarmTime = w.Result
        End If
    End Sub

    Private Function CanOpen() As Boolean
        Return True
    End Function

End Class
