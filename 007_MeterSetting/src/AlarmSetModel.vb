' Holds one alarm setting and converts between a compact text record and bindable properties.
' Assigning AlarmData parses the record into AlarmOn and AlarmTime, and GetAlarmData rebuilds a
' record from them, so both directions share one layout: an on/off character followed by HHMM.
' Changing AlarmOn or AlarmTime re-evaluates AlarmErrorMessage, which asks for a time while the
' alarm is on and the time is still the placeholder "--:--".
Option Explicit On

Public Class AlarmSetModel
    Inherits ViewModel

    Private _alarmData As String
    Public Property AlarmData As String
        Get
            Return _alarmData
        End Get
        Set(value As String)
            _alarmData = value
            SetData()
        End Set
    End Property

    Private _alarmON As Boolean
    Public Property AlarmOn() As Boolean
        Get
            Return _alarmON
        End Get
        Set(ByVal value As Boolean)
            _alarmON = value
            CheckAlarm()
            Me.RaisePropertyChanged("AlarmOn")
        End Set
    End Property

    Private _alarmTime As String = "--:--"
    Public Property AlarmTime() As String
        Get
            Return _alarmTime
        End Get
        Set(ByVal value As String)
            _alarmTime = value
            CheckAlarm()
            Me.RaisePropertyChanged("AlarmTime")
        End Set
    End Property

    Private _AlarmErrorMessage As String
    Public Property AlarmErrorMessage() As String
        Get
            Return _AlarmErrorMessage
        End Get
        Set(ByVal value As String)
            _AlarmErrorMessage = value
            Me.RaisePropertyChanged("AlarmErrorMessage")
        End Set
    End Property

    Private _isRepeat As Boolean
    Public Property IsRepeat As Boolean
        Get
            Return _isRepeat
        End Get
        Set(value As Boolean)
            _isRepeat = value
            Me.RaisePropertyChanged("IsRepeat")
        End Set
    End Property

    ''' <summary>
    ''' The first character is read unconditionally, so the record must not be empty. AlarmOn is set
    ''' before AlarmTime, so CheckAlarm first runs with the old time and then again with the new
    ''' one, leaving the message consistent with both.
    ''' </summary>
    Private Sub SetData()
        If _alarmData.Substring(0, 1) = "1" Then
            AlarmOn = True
        Else
            AlarmOn = False
        End If
        AlarmTime = GetAlarmTime()
    End Sub

    ''' <summary>
    ''' Characters 1-2 give the hour and 3-4 the minute, so "10730" yields "07:30"; a record shorter
    ''' than five characters makes Substring throw, and the placeholder is returned.
    ''' </summary>
    Private Function GetAlarmTime() As String
        Dim strTime As String = "--:--"

        Try
            Dim strHH As String = _alarmData.Substring(1, 2)
            Dim strMM As String = _alarmData.Substring(3, 2)
            strTime = strHH & ":" & strMM
            Return strTime
        Catch ex As Exception
            Return strTime
        End Try

    End Function


    ''' <summary>
    ''' Hour and minute are taken from fixed positions of an "HH:MM" value, so "07:30" becomes
    ''' "0730" and the placeholder becomes "0000".
    ''' </summary>
    Private Function GetAlarmTimeBit() As String
        Dim strData As String = ""

        If _alarmTime = "--:--" Then
            strData = "0000"
        Else
            strData = _alarmTime.Substring(0, 2) & _alarmTime.Substring(3, 2)
        End If

        Return strData
    End Function

    Public Function GetAlarmData() As String
        Dim strData As String = ""

        If _alarmON Then
            strData += "1"
        Else
            strData += "0"
        End If

        strData += GetAlarmTimeBit()

        Return strData
    End Function

    Private Function CheckAlarm() As Boolean
        If AlarmOn = True AndAlso AlarmTime = "--:--" Then
            AlarmErrorMessage = "Please Set the alarm time"
        Else
            AlarmErrorMessage = ""
        End If
        Return True
    End Function
End Class
