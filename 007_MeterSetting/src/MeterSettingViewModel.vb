' View model for a meter settings screen that tracks whether the user has changed anything and
' gates saving on that. DataSetting builds two MeterSettingModel instances: _model feeds the
' editable MeterInfo and _originmodel feeds the baseline _OriginMeterInfo. Every property change
' on MeterInfo or on one of its five alarm models re-runs a field-by-field comparison against the
' baseline that sets IsEdit. CanWrite requires both IsEdit and MeterInfo.IsUpdate. Writing and
' closing each end by taking the active window's Owner as MainWindow and calling CloseSettingForm.
' Closing first deletes the model's entry for this machine's name.
Imports System.Windows

Public Class MeterSettingViewModel
    Inherits ViewModel

#Region "PrivateField"
    ''' <summary>
    ''' Working copy bound to the screen. Changes to it trigger the edit check.
    ''' </summary>
    Private _meterInfo As MeterSettingInfoViewModel
    ''' <summary>
    ''' Baseline filled from a separate model instance and never edited here, so comparing against
    ''' it shows whether anything differs from the loaded state.
    ''' </summary>
    Private _OriginMeterInfo As MeterSettingInfoViewModel = New MeterSettingInfoViewModel
    Private _originmodel As MeterSettingModel
    Private _model As MeterSettingModel

    Private _IsEdit As Boolean
    Private _IsPageMoveVisible As Visibility = Visibility.Hidden

    Private _cmdWrite As RelayCommand
    Private _cmdClose As RelayCommand
#End Region
    Public Sub New()

        Try
            ' DataSetting must run first, because the edit checks, CanWrite and ErrInfo all read
            ' the fields it fills. Its own errors are shown in a message box rather than thrown.
            DataSetting()

            ' Assigning through the property raises the change notification for CmdWrite.
            CmdWrite = New RelayCommand(AddressOf onWrite, AddressOf CanWrite)

        Catch ex As Exception
            MessageBox.Show("New Err:" + ex.Message)
        End Try
    End Sub
    Public ReadOnly Property Displaymode As Common.DataInfDisplayModeDao.InfDisplayMode
        Get
            Return _model.DisplayMode
        End Get
    End Property
#Region "Properpty"

    Public Property MeterInfo As MeterSettingInfoViewModel
        Get
            Return _meterInfo
        End Get
        Set(value As MeterSettingInfoViewModel)
            _meterInfo = value
            RaisePropertyChanged("MeterInfo")
        End Set
    End Property
    Public ReadOnly Property ErrInfo As String
        Get
            Return _meterInfo.ErrInfo
        End Get
    End Property
    Public ReadOnly Property CloseBtnVisible As Visibility
        Get
            ' Always Hidden whatever the state, so views bound to it never show a close button
            ' from this value.
            Return Visibility.Hidden
        End Get
    End Property
#End Region
    '--------------------------------------------------------------------------------
    '   機能：設定ファイル読み込みおよび、
    '       　画面へのデータバインド
    '--------------------------------------------------------------------------------
    Private Sub DataSetting()
        Try

            ' The working record and the baseline record each come from their own
            ' MeterSettingModel instance, so editing one leaves the other as it was.
            _model = New MeterSettingModel
            MeterInfo = New MeterSettingInfoViewModel
            MeterInfo.Record = _model.Record

            _originmodel = New MeterSettingModel
            _OriginMeterInfo.Record = _originmodel.Record

            ' Page-level changes go to WatchedProperty, and each alarm model's changes go to the
            ' check for its own slot.
            AddHandler MeterInfo.PropertyChanged, AddressOf WatchedProperty
            AddHandler MeterInfo.AlarmSetViewModel1.AlarmSetModel.PropertyChanged, AddressOf EditCheckSettingAlert1
            AddHandler MeterInfo.AlarmSetViewModel2.AlarmSetModel.PropertyChanged, AddressOf EditCheckSettingAlert2
            AddHandler MeterInfo.AlarmSetViewModel3.AlarmSetModel.PropertyChanged, AddressOf EditCheckSettingAlert3
            AddHandler MeterInfo.AlarmSetViewModel4.AlarmSetModel.PropertyChanged, AddressOf EditCheckSettingAlert4
            AddHandler MeterInfo.AlarmSetViewModel5.AlarmSetModel.PropertyChanged, AddressOf EditCheckSettingAlert5
        Catch ex As Exception
            MessageBox.Show("DataSetting Error" + ex.Message)

        End Try
    End Sub

    Private Sub WatchedProperty(sender As Object, e As EventArgs)
        Try

            EditCheckSettingPage1()
            If IsEdit = True Then Exit Sub
        Catch ex As Exception
            MessageBox.Show("WatchedProperty:" + ex.Message)
        End Try
    End Sub
    Private Sub EditCheckSettingAlert1()
        EditCheckAlert(MeterInfo.AlarmSetViewModel1, _OriginMeterInfo.AlarmSetViewModel1)
    End Sub
    Private Sub EditCheckSettingAlert2()
        EditCheckAlert(MeterInfo.AlarmSetViewModel2, _OriginMeterInfo.AlarmSetViewModel2)
    End Sub
    Private Sub EditCheckSettingAlert3()
        EditCheckAlert(MeterInfo.AlarmSetViewModel3, _OriginMeterInfo.AlarmSetViewModel3)
    End Sub
    Private Sub EditCheckSettingAlert4()
        EditCheckAlert(MeterInfo.AlarmSetViewModel4, _OriginMeterInfo.AlarmSetViewModel4)
    End Sub
    Private Sub EditCheckSettingAlert5()
        EditCheckAlert(MeterInfo.AlarmSetViewModel5, _OriginMeterInfo.AlarmSetViewModel5)
    End Sub
    ''' <summary>
    ''' Sets IsEdit to True when this alarm slot differs; otherwise the page fields and the other
    ''' alarm slots decide IsEdit. AlarmOn is compared first and the first difference stops the check.
    ''' </summary>
    Private Sub EditCheckAlert(upDateAlarmSetVM As AlarmSetViewModel, originAlarmSetVM As AlarmSetViewModel)

        ' If slot 2's AlarmTime changed, IsEdit becomes True at once. If the slot matches, the
        ' full page check decides instead, so a slot reverted to its baseline still leaves edits
        ' elsewhere counted.
        If AlarmDiffers(upDateAlarmSetVM, originAlarmSetVM) Then IsEdit = True : Exit Sub
        EditCheckSettingPage1()

    End Sub

    ''' <summary>
    ''' The first field that differs sets IsEdit to True and returns. The alarm slots are compared
    ''' last, so an edit in any slot keeps IsEdit True. Reaching the end with no difference leaves
    ''' it False.
    ''' </summary>
    Private Sub EditCheckSettingPage1()

        If MeterInfo.SetDate <> _OriginMeterInfo.SetDate Then IsEdit = True : Exit Sub
        ' Each False here is provisional and is overwritten by a later difference. If every field
        ' matches, IsEdit ends False.
        IsEdit = False
        If MeterInfo.SetTime <> _OriginMeterInfo.SetTime Then IsEdit = True : Exit Sub
        IsEdit = False

        If MeterInfo.Disp12Setting <> _OriginMeterInfo.Disp12Setting Then IsEdit = True : Exit Sub
        IsEdit = False

        If MeterInfo.FormatDateMonth <> _OriginMeterInfo.FormatDateMonth Then IsEdit = True : Exit Sub
        IsEdit = False


        If MeterInfo.BuzzerSmall <> _OriginMeterInfo.BuzzerSmall Then IsEdit = True : Exit Sub
        IsEdit = False

        If MeterInfo.BuzzerOff <> _OriginMeterInfo.BuzzerOff Then IsEdit = True : Exit Sub
        IsEdit = False
        If MeterInfo.BuzzerSmall <> _OriginMeterInfo.BuzzerSmall Then IsEdit = True : Exit Sub
        IsEdit = False
        If MeterInfo.BuzzerBig <> _OriginMeterInfo.BuzzerBig Then IsEdit = True : Exit Sub
        IsEdit = False


        ' With no current selection the averaging setting counts as unchanged. A selection made
        ' where the baseline has none (an empty or unknown average code) is an edit.
        If MeterInfo.SelectedAvg IsNot Nothing Then
            If _OriginMeterInfo.SelectedAvg Is Nothing OrElse MeterInfo.SelectedAvg.ItemId <> _OriginMeterInfo.SelectedAvg.ItemId Then IsEdit = True : Exit Sub
            IsEdit = False
        End If

        If MeterInfo.MealtimeOn <> _OriginMeterInfo.MealtimeOn Then IsEdit = True : Exit Sub
        IsEdit = False
        If MeterInfo.DateDispOn <> _OriginMeterInfo.DateDispOn Then IsEdit = True : Exit Sub
        IsEdit = False
        If MeterInfo.TimeDispOn <> _OriginMeterInfo.TimeDispOn Then IsEdit = True : Exit Sub
        IsEdit = False


        If MeterInfo.SerialNo <> _OriginMeterInfo.SerialNo Then IsEdit = True : Exit Sub
        IsEdit = False

        If MeterInfo.LowValue <> _OriginMeterInfo.LowValue Then IsEdit = True : Exit Sub
        IsEdit = False

        ' Checked only once all page fields match. For example, if only slot 4's AlarmOn differs,
        ' IsEdit becomes True. If no slot differs, the False set just above stands.
        If AlarmDiffers(MeterInfo.AlarmSetViewModel1, _OriginMeterInfo.AlarmSetViewModel1) OrElse _
            AlarmDiffers(MeterInfo.AlarmSetViewModel2, _OriginMeterInfo.AlarmSetViewModel2) OrElse _
            AlarmDiffers(MeterInfo.AlarmSetViewModel3, _OriginMeterInfo.AlarmSetViewModel3) OrElse _
            AlarmDiffers(MeterInfo.AlarmSetViewModel4, _OriginMeterInfo.AlarmSetViewModel4) OrElse _
            AlarmDiffers(MeterInfo.AlarmSetViewModel5, _OriginMeterInfo.AlarmSetViewModel5) Then IsEdit = True

    End Sub

    Private Function AlarmDiffers(upDateAlarmSetVM As AlarmSetViewModel, originAlarmSetVM As AlarmSetViewModel) As Boolean
        ' Only AlarmOn and AlarmTime count. A change to any other alarm model property triggers
        ' the check but can never mark an edit on its own.
        Return upDateAlarmSetVM.AlarmSetModel.AlarmOn <> originAlarmSetVM.AlarmSetModel.AlarmOn OrElse _
            upDateAlarmSetVM.AlarmSetModel.AlarmTime <> originAlarmSetVM.AlarmSetModel.AlarmTime
    End Function

    Public Property IsEdit As Boolean
        Get
            Return _IsEdit
        End Get
        Set(value As Boolean)
            _IsEdit = value
            RaisePropertyChanged("IsEdit")
        End Set
    End Property
    Public Property IsPageMoveVisible As Visibility
        Get
            Return _IsPageMoveVisible
        End Get
        Set(value As Visibility)
            _IsPageMoveVisible = value
            RaisePropertyChanged("IsPageMoveVisible")
        End Set
    End Property
    Public Property CmdWrite As RelayCommand
        Get
            ' Builds the command on first read if nothing has been assigned yet.
            If _cmdWrite Is Nothing Then
                _cmdWrite = New RelayCommand(AddressOf onWrite, AddressOf CanWrite)
            End If
            Return _cmdWrite
        End Get
        Set(value As RelayCommand)
            _cmdWrite = value
            RaisePropertyChanged("CmdWrite")
        End Set
    End Property
    Private Function CanWrite(parameter As Object) As Boolean
        ' Both conditions must hold: the record reports it can be updated, and something differs
        ' from the baseline.
        If _meterInfo.IsUpdate = False Then Return False
        If IsEdit = False Then Return False
        Return True
    End Function
    Private Sub onWrite(parameter As Object)
        Try

            ' MeterInfo.DataUpdate runs before the same MeterInfo.Record is passed to the model's
            ' update. Any exception, including one from closing, only produces a message box.
            MeterInfo.DataUpdate()
            _model.update(MeterInfo.Record)
            ' The active window is taken to be this settings window. Its Owner is cast to
            ' MainWindow to close the form.
            Dim ownerWindow = Application.Current.Windows.OfType(Of System.Windows.Window)().SingleOrDefault(Function(w) w.IsActive)
            CType(ownerWindow.Owner, MainWindow).CloseSettingForm()
        Catch ex As Exception
            MessageBox.Show("onWrite Err:" + ex.Message)
        End Try
    End Sub

    Public Property CmdClose As RelayCommand
        Get
            If _cmdClose Is Nothing Then
                _cmdClose = New RelayCommand(AddressOf onClose, AddressOf canClose)
            End If
            Return _cmdClose
        End Get
        Set(value As RelayCommand)
            _cmdClose = value
            RaisePropertyChanged("CmdClose")
        End Set
    End Property
    Private Function canClose()
        ' Closing is always allowed, whatever the edit state.
        Return True
    End Function

    '--------------------------------------------------------------------------------
    '   機能：設定を閉じる
    '--------------------------------------------------------------------------------
    Private Sub onClose(parameter As Object)
        'ユーザー情報削除
        _model.delete(System.Environment.MachineName)

        'ViewModelから閉じる場合、Windowsが取得できないので、一旦自分でとる
        Dim ownerWindow = Application.Current.Windows.OfType(Of System.Windows.Window)().SingleOrDefault(Function(w) w.IsActive)
        ' Closes through the owner in the same way as onWrite, after the entry for this machine's
        ' name has been deleted. There is no Try here, unlike in onWrite.
        CType(ownerWindow.Owner, MainWindow).CloseSettingForm()

    End Sub

End Class
