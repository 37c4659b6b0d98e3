' Backs a meter settings screen: it loads one WorkMeterSetup record into bindable properties,
' checks edits through IDataErrorInfo, and writes the edits back into that record. Assigning
' Record calls RecordChenge, which picks MeterType from the product code. SetRecord then splits
' the record's coded fields into date and time text, pairs of Boolean flags, a low value, an
' average choice and the data of five AlarmSetViewModel instances. Edits to SetDate, SetTime,
' SerialNo and LowValue go through ChkDate, which clears ErrInfo and sets IsUpdate True; the Item
' indexer sets IsUpdate False when a check fails. DataUpdate reverses the path and packs the
' properties into the same record object, so Record must be set before DataUpdate, SelectGraphData
' or SelectGraphTerm is used.
Imports System.ComponentModel
Imports System.Windows
Public Class MeterSettingInfoViewModel
    Inherits ViewModel
    Implements IDataErrorInfo

    Public Sub New()
        ' The five alarm view models are created here, before any Record is assigned, because
        ' SetRecord writes AlarmData into them and DataUpdate reads their AlarmSetModel. Each
        ' receives a text id from "0" to "4".
        AlarmSetViewModel1 = New AlarmSetViewModel("0")
        AlarmSetViewModel2 = New AlarmSetViewModel("1")
        AlarmSetViewModel3 = New AlarmSetViewModel("2")
        AlarmSetViewModel4 = New AlarmSetViewModel("3")
        AlarmSetViewModel5 = New AlarmSetViewModel("4")
    End Sub

    ''' <summary>
    ''' 設定した機器の種類
    ''' </summary>
    Public Property MeterType As MeterType

    ''' <summary>
    ''' 機器データ
    ''' </summary>
    Public Property Record As Common.DataWorkMeterSetupDao.WorkMeterSetup
        Get
            Return _record
        End Get
        Set(value As Common.DataWorkMeterSetupDao.WorkMeterSetup)
            ' The field is stored before RecordChenge runs because RecordChenge and SetRecord read
            ' _record directly. Every derived property is refilled by the time Record's own change
            ' notice is raised.
            _record = value
            '初期処理
            RecordChenge()

            Me.RaisePropertyChanged("Record")

        End Set
    End Property
    Private _record As Common.DataWorkMeterSetupDao.WorkMeterSetup

    ''' <summary>
    ''' Each setter in this block raises PropertyChanged with the property's name as literal text,
    ''' such as "Buzzer1Visibillty". Renaming a property therefore also requires changing its
    ''' string, or bindings stop updating.
    ''' </summary>
    Public Property DateFormatVisibility As Visibility
        Get
            Return _dateFormatVisibility
        End Get
        Set(value As Visibility)
            _dateFormatVisibility = value
            RaisePropertyChanged("DateFormatVisibility")
        End Set
    End Property
    Private _dateFormatVisibility As Visibility

    Public Property Buzzer1Visibillty As Visibility
        Get
            Return _buzzer1Visibillty
        End Get
        Set(value As Visibility)
            _buzzer1Visibillty = value
            RaisePropertyChanged("Buzzer1Visibillty")
        End Set
    End Property
    Private _buzzer1Visibillty As Visibility

    Public Property Buzzer2Visibillty As Visibility
        Get
            Return _buzzer2Visibillty
        End Get
        Set(value As Visibility)
            _buzzer2Visibillty = value
            RaisePropertyChanged("Buzzer2Visibillty")
        End Set
    End Property
    Private _buzzer2Visibillty As Visibility

    Public Property Buzzer3Visibillty As Visibility
        Get
            Return _buzzer3Visibillty
        End Get
        Set(value As Visibility)
            _buzzer3Visibillty = value
            RaisePropertyChanged("Buzzer3Visibillty")
        End Set
    End Property
    Private _buzzer3Visibillty As Visibility

    Public Property AvgVisibillty As Visibility
        Get
            Return _avgVisibillty
        End Get
        Set(value As Visibility)
            _avgVisibillty = value
            RaisePropertyChanged("AvgVisibillty")
        End Set
    End Property
    Private _avgVisibillty As Visibility

    Public Property Avg7Visibility As Visibility
        Get
            Return _avg7Visibility
        End Get
        Set(value As Visibility)
            _avg7Visibility = value
            RaisePropertyChanged("Avg7Visibility")
        End Set
    End Property
    Private _avg7Visibility As Visibility

    Public Property Avg90Visibility As Visibility
        Get
            Return _avg90Visibility
        End Get
        Set(value As Visibility)
            _avg90Visibility = value
            RaisePropertyChanged("Avg90Visibility")
        End Set
    End Property
    Private _avg90Visibility As Visibility


    ''' <summary>
    ''' Buzzer3OffEnable starts as True and Set1840Visibillty starts as Collapsed. Other flags in
    ''' this class start with their type defaults until SetRecord assigns them.
    ''' </summary>
    Private _Buzzer3OffEnable As Boolean = True
    Public Property Buzzer3OffEnable As Boolean
        Get
            Return _Buzzer3OffEnable
        End Get
        Set(value As Boolean)
            _Buzzer3OffEnable = value
            RaisePropertyChanged("Buzzer3OffEnable")
        End Set
    End Property
    Private _Set1840Visibillty As Visibility = Visibility.Collapsed
    Public Property Set1840Visibillty As Visibility
        Get
            Return _Set1840Visibillty
        End Get
        Set(value As Visibility)
            _Set1840Visibillty = value
            RaisePropertyChanged("Set1840Visibillty")
        End Set
    End Property

    Public Property IsUseCalcColor As Boolean
        Get
            Return _IsUseCalcColor
        End Get
        Set(value As Boolean)
            _IsUseCalcColor = value
            RaisePropertyChanged("IsUseCalcColor")
        End Set
    End Property
    Private _IsUseCalcColor As Boolean

    ''' <summary>
    ''' 機器日付
    ''' </summary>
    Public Property SetDate As String
        Get
            Return _setDate
        End Get
        Set(value As String)
            ' ChkDate runs before the change notice, so IsUpdate is already True when the binding
            ' asks the Item indexer to check "SetDate".
            _setDate = value
            ChkDate()
            RaisePropertyChanged("SetDate")
        End Set
    End Property
    Private _setDate As String

    ''' <summary>
    ''' 機器時刻
    ''' </summary>
    Public Property SetTime As String
        Get
            Return _setTime
        End Get
        Set(value As String)
            _setTime = value
            ChkDate()
            RaisePropertyChanged("SetTime")
        End Set
    End Property
    ''' <summary>
    ''' The starting text "----" is not the "--:--" placeholder, so chkMeterTime accepts it until
    ''' SetRecord replaces it.
    ''' </summary>
    Private _setTime As String = "----"

    ''' <summary>
    ''' Disp12Setting/Disp24Setting, UnitDL/UnitMol, FormatMonthDate/FormatDateMonth, and the buzzer
    ''' and on/off pairs below act as radio groups. SetRecord sets each group from one coded record
    ''' field, and DataUpdate decodes the chosen flag back into that field.
    ''' </summary>
    Public Property Disp12Setting As Boolean
        Get
            Return _disp12Setting
        End Get
        Set(value As Boolean)
            _disp12Setting = value
            RaisePropertyChanged("Disp12Setting")
        End Set
    End Property
    Private _disp12Setting As Boolean

    Public Property Disp24Setting As Boolean
        Get
            Return _disp24Setting
        End Get
        Set(value As Boolean)
            _disp24Setting = value
            RaisePropertyChanged("Disp24Setting")
        End Set
    End Property
    Private _disp24Setting As Boolean

    Public Property UnitDL As Boolean
        Get
            Return _unitDL
        End Get
        Set(value As Boolean)
            _unitDL = value
            RaisePropertyChanged("UnitDL")
        End Set
    End Property
    Private _unitDL As Boolean

    Public Property UnitMol As Boolean
        Get
            Return _unitMol
        End Get
        Set(value As Boolean)
            _unitMol = value
            RaisePropertyChanged("UnitMol")
        End Set
    End Property
    Private _unitMol As Boolean

    Public Property FormatMonthDate As Boolean
        Get
            Return _formatMonthDate
        End Get
        Set(value As Boolean)
            _formatMonthDate = value
            RaisePropertyChanged("FormatMonthDate")
        End Set
    End Property
    Private _formatMonthDate As Boolean

    Public Property FormatDateMonth As Boolean
        Get
            Return _formatDateMonth
        End Get
        Set(value As Boolean)
            _formatDateMonth = value
            RaisePropertyChanged("FormatDateMonth")
        End Set
    End Property
    Private _formatDateMonth As Boolean

    Public Property BuzzerOn As Boolean
        Get
            Return _buzzerOn
        End Get
        Set(value As Boolean)
            _buzzerOn = value
            RaisePropertyChanged("BuzzerOn")
        End Set
    End Property
    Private _buzzerOn As Boolean

    Public Property BuzzerOff As Boolean
        Get
            Return _buzzerOff
        End Get
        Set(value As Boolean)
            _buzzerOff = value
            RaisePropertyChanged("BuzzerOff")
        End Set
    End Property
    Private _buzzerOff As Boolean

    Public Property BuzzerSmall As Boolean
        Get
            Return _buzzerSmall
        End Get
        Set(value As Boolean)
            _buzzerSmall = value
            RaisePropertyChanged("BuzzerSmall")
        End Set
    End Property
    Private _buzzerSmall As Boolean

    Public Property BuzzerNormal As Boolean
        Get
            Return _buzzerNormal
        End Get
        Set(value As Boolean)
            _buzzerNormal = value
            RaisePropertyChanged("BuzzerNormal")
        End Set
    End Property
    Private _buzzerNormal As Boolean

    Public Property BuzzerBig As Boolean
        Get
            Return _buzzerBig
        End Get
        Set(value As Boolean)
            _buzzerBig = value
            RaisePropertyChanged("BuzzerBig")
        End Set
    End Property
    Private _buzzerBig As Boolean

    Public Property MealtimeOn As Boolean
        Get
            Return _mealtimeOn
        End Get
        Set(value As Boolean)
            _mealtimeOn = value
            RaisePropertyChanged("MealtimeOn")
        End Set
    End Property
    Private _mealtimeOn As Boolean

    Public Property MealtimeOff As Boolean
        Get
            Return _mealTimeOff
        End Get
        Set(value As Boolean)
            _mealTimeOff = value
            RaisePropertyChanged("MealtimeOff")
        End Set
    End Property
    Private _mealTimeOff As Boolean

    Public Property DateDispOn As Boolean
        Get
            Return _dateDispOn
        End Get
        Set(value As Boolean)
            _dateDispOn = value
            RaisePropertyChanged("DateDispOn")
        End Set
    End Property
    Private _dateDispOn As Boolean

    Public Property DateDispOff As Boolean
        Get
            Return _dateDispOff
        End Get
        Set(value As Boolean)
            _dateDispOff = value
            RaisePropertyChanged("DateDispOff")
        End Set
    End Property
    Private _dateDispOff As Boolean

    Public Property TimeDispOn As Boolean
        Get
            Return _timeDispOn
        End Get
        Set(value As Boolean)
            _timeDispOn = value
            RaisePropertyChanged("TimeDispOn")
        End Set
    End Property
    Private _timeDispOn As Boolean

    Public Property TimeDispOff As Boolean
        Get
            Return _timeDispOff
        End Get
        Set(value As Boolean)
            _timeDispOff = value
            RaisePropertyChanged("TimeDispOff")
        End Set
    End Property
    Private _timeDispOff As Boolean

    Public Property SerialNo As String
        Get
            Return _serlalNo
        End Get
        Set(value As String)
            ' Changing the serial number also clears errors through ChkDate. DataUpdate copies
            ' this value into NewSerialNo.
            _serlalNo = value
            ChkDate()
            Me.RaisePropertyChanged("SerialNo")
        End Set
    End Property
    Private _serlalNo As String

    Public Property AlarmSetViewModel1 As AlarmSetViewModel
        Get
            Return _alarmSetViewModel1
        End Get
        Set(value As AlarmSetViewModel)
            _alarmSetViewModel1 = value
            RaisePropertyChanged("AlarmSetViewModel1")
        End Set
    End Property
    Private _alarmSetViewModel1 As AlarmSetViewModel

    Public Property AlarmSetViewModel2 As AlarmSetViewModel
        Get
            Return _alarmSetViewModel2
        End Get
        Set(value As AlarmSetViewModel)
            _alarmSetViewModel2 = value
            RaisePropertyChanged("AlarmSetViewModel2")
        End Set
    End Property
    Private _alarmSetViewModel2 As AlarmSetViewModel

    Public Property AlarmSetViewModel3 As AlarmSetViewModel
        Get
            Return _alarmSetViewModel3
        End Get
        Set(value As AlarmSetViewModel)
            _alarmSetViewModel3 = value
            RaisePropertyChanged("AlarmSetViewModel3")
        End Set
    End Property
    Private _alarmSetViewModel3 As AlarmSetViewModel

    Public Property AlarmSetViewModel4 As AlarmSetViewModel
        Get
            Return _alarmSetViewModel4
        End Get
        Set(value As AlarmSetViewModel)
            _alarmSetViewModel4 = value
            RaisePropertyChanged("AlarmSetViewModel4")
        End Set
    End Property
    Private _alarmSetViewModel4 As AlarmSetViewModel

    Public Property AlarmSetViewModel5 As AlarmSetViewModel
        Get
            Return _alarmSetViewModel5
        End Get
        Set(value As AlarmSetViewModel)
            _alarmSetViewModel5 = value
            RaisePropertyChanged("AlarmSetViewModel5")
        End Set
    End Property
    Private _alarmSetViewModel5 As AlarmSetViewModel

    ''' <summary>
    ''' IsUpdate is set True by ChkDate on each checked edit and set False by the Item indexer when
    ''' any check fails. While it is False, the "SetDate" check also reports an error even if the
    ''' date itself is valid, until another checked property is edited.
    ''' </summary>
    Public Property IsUpdate As Boolean

        Get
            Return _isUpdate
        End Get
        Set(value As Boolean)
            _isUpdate = value
            RaisePropertyChanged("IsUpdate")

        End Set
    End Property
    Private _isUpdate As Boolean

    '入力チェック順序
    'SetDate
    'SetTime
    'AlarmSetModel.AlarmTime
    'LowValue

    Public Property ErrInfo As String

        Get
            Return _errInfo
        End Get
        Set(value As String)
            _errInfo = value
            ' In Visual Basic, Nothing compares equal to "", so assigning either value clears
            ' HasError. Any other text sets it.
            If value = "" Then
                HasError = False
            Else
                HasError = True
            End If
            RaisePropertyChanged("ErrInfo")

        End Set
    End Property
    Private _errInfo As String


    Public Property HasError As Boolean
        Get
            Return _hasError
        End Get
        Set(ByVal value As Boolean)
            _hasError = value
            RaisePropertyChanged("HasError")
        End Set
    End Property
    Private _hasError As Boolean


    ''' <summary>
    ''' TermList, GraphDispList and GraphDataList only hold combo item lists for the view; no code
    ''' in this class fills them.
    ''' </summary>
    Public Property TermList As List(Of cmbItem)

        Get
            Return _termList
        End Get
        Set(value As List(Of cmbItem))
            _termList = value
            RaisePropertyChanged("TermList")

        End Set
    End Property
    Private _termList As List(Of cmbItem)

    Public Property GraphDispList As List(Of cmbItem)
        Get
            Return _graphDispList
        End Get
        Set(ByVal value As List(Of cmbItem))
            _graphDispList = value
            RaisePropertyChanged("GraphDispList")

        End Set
    End Property
    Private _graphDispList As List(Of cmbItem)   'グラフ表示 Current or Past

    Public Property GraphDataList As List(Of cmbItem)
        Get
            Return _graphDataList
        End Get
        Set(ByVal value As List(Of cmbItem))
            _graphDataList = value
            RaisePropertyChanged("GraphDataList")

        End Set
    End Property
    Private _graphDataList As List(Of cmbItem)   '測定データ   Glucose or Ketone

    ''' <summary>
    ''' GraphDisp is two characters: the first holds the term and the second holds the data choice.
    ''' For "12", SelectGraphTerm reads 1 and SelectGraphData reads 2; setting SelectGraphData to 5
    ''' rebuilds the text as "15". SetRecord resets any other length to "00", so both readers assume
    ''' SetRecord has run.
    ''' </summary>
    Public Property SelectGraphData As Integer
        Get
            Return CType(_record.GraphDisp.Substring(1, 1), Integer)
        End Get
        Set(ByVal value As Integer)
            _record.GraphDisp = _record.GraphDisp.Substring(0, 1) & value.ToString
            RaisePropertyChanged("SelectGraphData")
        End Set
    End Property
    Public Property SelectGraphTerm As Integer
        Get
            Return CType(_record.GraphDisp.Substring(0, 1), Integer)
        End Get
        Set(ByVal value As Integer)
            _record.GraphDisp = value.ToString & _record.GraphDisp.Substring(1, 1)
            RaisePropertyChanged("SelectGraphTerm")
        End Set
    End Property

    Public Property LowValue As String
        Get
            Return _lowValue
        End Get
        Set(value As String)
            _lowValue = value
            ChkDate()
            Me.RaisePropertyChanged("LowValue")
        End Set
    End Property
    Private _lowValue As String

    Public Property AvgList As List(Of cmbItem)
        Get
            Return _avgList
        End Get
        Set(ByVal value As List(Of cmbItem))
            _avgList = value
            RaisePropertyChanged("AvgList")

        End Set
    End Property
    Private _avgList As List(Of cmbItem)

    Public Property SelectedAvg As cmbItem
        Get
            Return _selectedAvg
        End Get
        Set(ByVal value As cmbItem)
            _selectedAvg = value
            RaisePropertyChanged("SelectedAvg")
        End Set
    End Property
    Private _selectedAvg As cmbItem

    ''' <summary>
    ''' LowLimitValue exposes the lower bound used by ChkLowValue. The upper bound of 120 in that
    ''' check is written as a literal, not taken from the two fields below.
    ''' </summary>
    Public ReadOnly Property LowLimitValue As Integer
        Get
            Return _lowLimitValue
        End Get
    End Property
    Private _lowLimitValue As Integer = 10
    Private _HiValueUpperLimit As Integer = 600
    Private _HiValueLowerLimit As Integer = 120
    ''' <summary>
    ''' DataErrorのForce Set
    ''' </summary>

    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            ' No whole-object error is reported. All checking happens per property through the
            ' Item indexer.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' DataErrorのForce Set Proc
    ''' </summary>
    Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            ' WPF calls the indexer with a bound property path. Only the four listed names are
            ' checked, and any other name returns Nothing, meaning no error. Each failure also
            ' sets IsUpdate False, which affects the "SetDate" check as well.
            Select Case columnName
                Case "SetDate"
                    If chkMeterDate() = False Then
                        IsUpdate = False
                        Return "Enter date. "
                    Else
                        '何か入力された場合
                        If IsUpdate = False Then
                            Return "Enter date. "
                        End If
                    End If
                Case "SetTime"
                    If chkMeterTime() = False Then
                        IsUpdate = False
                        Return "Enter time. "
                    End If
                ' This path is checked only against AlarmSetViewModel1, through chkeAlarm(1).
                Case "AlarmSetModel.AlarmTime"
                    If chkeAlarm(1) = False Then
                        IsUpdate = False
                        Return "Please Set the alarm time"
                    End If
                Case "LowValue"
                    If ChkLowValue() = False Then
                        IsUpdate = False
                        ' Empty text, non-numeric text and numbers outside 10 to 120 all produce
                        ' this message; see ChkLowValue.
                        Return "Please input value 10 ～ 120."
                    End If
            End Select

            Return Nothing

        End Get

    End Property

    Public Property CmdTimeSetting As RelayCommand
        Get
            ' The command is created on first read and reused afterward. It opens the time dialog
            ' and is always enabled through CanOpen.
            If _CmdTimeSetting Is Nothing Then
                _CmdTimeSetting = New RelayCommand(AddressOf OpenTimeSetting, AddressOf CanOpen)
            End If
            Return _CmdTimeSetting
        End Get
        Set(ByVal value As RelayCommand)
            _CmdTimeSetting = value
            Me.RaisePropertyChanged("CmdTimeSetting")
        End Set
    End Property
    Private _CmdTimeSetting As RelayCommand

    Private Sub OpenTimeSetting()
        Dim w As TimeInputView = New TimeInputView(True)
        ' The dialog is seeded with the current time text. Because a successful result is assigned
        ' through the SetTime property, it passes through ChkDate and the "SetTime" check.
        w.SetInitTimeValue(SetTime)
        ' The dialog is owned by whichever application window is active. If no window is active,
        ' SingleOrDefault returns Nothing and the dialog has no owner.
        Dim activeWin As Window = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(x) x.IsActive)
        w.Owner = activeWin
        Dim dlgResult = w.ShowDialog()
        If dlgResult = True Then
            Me.SetTime = w.Result
        End If

    End Sub

    Private Function CanOpen() As Boolean
        Return True
    End Function

    Private Sub OpenTimeBlockSetting(ByVal parameter As Object)
        Dim istime As Boolean = True
        ' Any non-empty parameter opens the dialog with False instead of True. The comparison is
        ' late-bound because parameter is typed Object.
        If parameter <> "" Then
            istime = False
        End If
        Dim w As TimeInputView = New TimeInputView(istime)
        Dim activeWin As Window = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(x) x.IsActive)
        w.Owner = activeWin
        Dim dlgResult = w.ShowDialog()
        If dlgResult = True Then


        End If

    End Sub

    Private Sub OpenPaternSetting()
        ' Failures while showing the pattern window are reported in a message box instead of being
        ' passed to the caller.
        Try
            Dim mainWin As New TimezonePatternRegist.MainWindow()
            mainWin.Display(True)
            If mainWin.ReturnValue IsNot Nothing Then
                ' The window's return value is split on commas into separate fields.
                Dim AA() As String = Split(mainWin.ReturnValue, ",")
            End If
        Catch ex As Exception
            MessageBox.Show("OpenPaternSetting Error:" & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' 日付設定チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChkDate()
        ' ChkDate does not check a date. It resets the shared error state so the Item indexer can
        ' decide again after the edit.
        ErrInfo = ""
        IsUpdate = True
    End Sub

    ''' <summary>
    ''' A date is accepted only if it is not Nothing, is exactly 10 characters long and parses with
    ''' IsDate. Shorter forms without leading zeros fail the length test even when they parse.
    ''' </summary>
    Private Function chkMeterDate() As Boolean
        If IsNothing(SetDate) Then
            Return False
        End If
        If SetDate.Length <> 10 Then
            Return False
        End If
        If Not IsDate(SetDate) Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' 時刻入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkMeterTime() As Boolean

        ' Only the placeholder "--:--" counts as missing. Any other text passes, including text
        ' that is not a time.
        If SetTime = "--:--" Then
            Return False

        End If
        Return True

    End Function
    ''' <summary>
    ''' アラームチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkeAlarm(ByVal prmIdx As Integer) As Boolean
        ' Only index 1 selects a view model. Callers must pass 1, because any other index leaves
        ' alarmViewModel as Nothing before it is read.
        Dim alarmViewModel As AlarmSetViewModel = Nothing
        Select Case prmIdx
            Case 1
                alarmViewModel = AlarmSetViewModel1
        End Select

        If alarmViewModel.AlarmSetModel.AlarmTime = "--:--" Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' アラーム詳細のアラーム時刻チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Function chkAlarmTime() As Boolean

        ' This check always passes.
        Return True
    End Function

    Private Function ChkSerialNo() As Boolean
        ' A serial number that is Nothing, empty or only whitespace fails, for example "   ".
        If IsNothing(SerialNo) Then
            Return False
        End If
        If SerialNo.Trim = "" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 任意設定画面のエラーチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChkCustomDispTime() As Boolean


        ' This check always passes.
        Return True
    End Function

    ''' <summary>
    ''' 境界値下値チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChkLowValue() As Boolean
        ' The checks go from cheapest to strictest. For example, "abc" fails at TryParse, "9"
        ' fails because it is below 10, and "10" and "120" both pass because both bounds are
        ' inclusive.
        If IsNothing(LowValue) Then
            Return False
        End If

        If LowValue = "" Then
            Return False
        End If
        Dim lowNum As Integer
        If Not Integer.TryParse(LowValue, lowNum) Then
            Return False
        End If
        If _lowLimitValue > lowNum Or _
            120 < lowNum Then
            Return False
        End If


        Return True
    End Function

    Private Sub RecordChenge()
        Dim prodCode As String = ""
        ' Only the first four characters of ProductCode choose the meter type. A shorter code
        ' gives an empty prefix, which matches no case.
        If Record.ProductCode.Length >= 4 Then
            prodCode = _record.ProductCode.Substring(0, 4)
        End If
        Select Case prodCode
            Case "7110"
                ' In Visual Basic, _meterType is the backing field of the MeterType auto-property,
                ' so this sets MeterType without raising a change notice. Product codes with other
                ' prefixes leave MeterType unchanged.
                _meterType = MeterType.GT7110

        End Select
        SetVisibillty()
        SetRecord()
    End Sub

    Private Sub SetRecord()
        Try
            ' Any GraphDisp that is not exactly two characters is reset to "00", so the fixed
            ' Substring calls in SelectGraphData and SelectGraphTerm stay in range.
            If _record.GraphDisp.Length <> 2 Then
                _record.GraphDisp = "00"
            End If

            ' The eight-digit MeterDate is turned into a Date, and assigning it to the String
            ' property converts it to text using the current culture. That text must be 10
            ' characters long to pass chkMeterDate.
            SetDate = CDate(Common.Text.GetDateByDigit8(_record.MeterDate))

            If _record.MeterTime = "" Then
                SetTime = "--:--"
            Else

                ' A stored "0930" becomes "09:30", which is the form DataUpdate slices back. An
                ' empty MeterTime becomes the "--:--" placeholder that chkMeterTime rejects.
                SetTime = _record.MeterTime.Substring(0, 2) & ":" & _record.MeterTime.Substring(2)
            End If

            ' NewSerialNo starts as a copy of SerialNo, so a record saved without edits keeps the
            ' same number.
            _record.NewSerialNo = _record.SerialNo
            SerialNo = _record.NewSerialNo

            '時刻表示 
            Dim valu As String = "0001"
            Dim settingValue As Boolean = common.MathCalc.BitCalculate(_record.TimeDisp, valu)
            ' The one Boolean from BitCalculate sets both radio options as opposites, so exactly
            ' one of them is True.
            Disp24Setting = settingValue
            Disp12Setting = Not settingValue
            '単位　mg/dL or mmol/L 
            UnitDL = (_record.UnitDisp = "0")
            ' Codes "0" and "1" map to the two unit flags. Any other code leaves both flags False,
            ' and the buzzer group below behaves the same way for codes other than "0" to "3".
            UnitMol = (_record.UnitDisp = "1")
            'Format　Month Date OR Date Month
            FormatMonthDate = (_record.YYMMDisp = "0")
            FormatDateMonth = (_record.YYMMDisp = "1")

            'Buzzer InitialValue Setting
            BuzzerOff = (_record.BuzzerVolume = "0")
            BuzzerSmall = (_record.BuzzerVolume = "1")
            BuzzerNormal = (_record.BuzzerVolume = "2")
            BuzzerBig = (_record.BuzzerVolume = "3")

            MakeAvgList()
            ' The average list is rebuilt first, then the entry whose ItemId equals AverageDisp is
            ' selected. If nothing matches, SelectedAvg keeps its earlier value.
            For ii As Integer = 0 To _avgList.Count - 1
                If _record.AverageDisp = _avgList(ii).ItemId Then
                    SelectedAvg = _avgList(ii)
                    Exit For
                End If
            Next
            AlarmSetViewModel1.AlarmData = _record.Alarm2_1
            AlarmSetViewModel2.AlarmData = _record.Alarm2_2
            AlarmSetViewModel3.AlarmData = _record.Alarm2_3
            AlarmSetViewModel4.AlarmData = _record.Alarm2_4
            AlarmSetViewModel5.AlarmData = _record.Alarm2_5

            ' This runs last and catches its own errors, so a malformed low value does not stop
            ' the alarm data from loading.
            SetLowGlucoseSetting()


        Catch ex As Exception
            MessageBox.Show("SetRecord Error: " & ex.Message)
        End Try
    End Sub

    Private Sub SetLowGlucoseSetting()
        Try
            ' Assigning the Integer 0 converts it to the text "0", which is the value left when
            ' TargetValLower is empty.
            LowValue = 0
            If _record.TargetValLower = "" Then
                Exit Sub
            End If
            ' TargetValLower holds a one-character flag followed by three digits. For "1070",
            ' LowValue becomes "70" and the flag "1" sets MealtimeOn. Only the matching flag is
            ' set True; the other flag keeps its earlier value.
            LowValue = Integer.Parse(_record.TargetValLower.Substring(1, 3)).ToString
            Select Case _record.TargetValLower.Substring(0, 1)
                Case "1"
                    MealtimeOn = True
                Case Else
                    MealtimeOff = True
            End Select
        Catch ex As Exception
            MessageBox.Show("SetLowGlucoseSetting Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This field holds the alarm view model that last raised OpenWeekSetting.
    ''' </summary>
    Dim _targetAlarmViewModel As AlarmSetViewModel

    Private Sub OpenWeekSetting(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender must be an AlarmSetViewModel, or DirectCast throws.
        Dim viewModel As AlarmSetViewModel = DirectCast(sender, AlarmSetViewModel)
        _targetAlarmViewModel = viewModel

    End Sub

    Private Sub MakeAvgList()
        ' The list has five entries with ItemId "0" to "4". These ids are compared with and
        ' written to the record's AverageDisp.
        Dim aList As New List(Of cmbItem)
        Dim output As cmbItem

        Dim str As cmbItem = New cmbItem
        str.ItemId = "0"
        str.ItemName = "07 days"
        output = str
        aList.Add(output)

        str = New cmbItem
        str.ItemId = "1"
        str.ItemName = "14 days"
        output = str
        aList.Add(output)

        str = New cmbItem
        str.ItemId = "2"
        str.ItemName = "30 days"
        output = str
        aList.Add(output)

        str = New cmbItem
        str.ItemId = "3"
        str.ItemName = "60 days"
        output = str
        aList.Add(output)

        str = New cmbItem
        str.ItemId = "4"
        str.ItemName = "90 days"
        output = str
        aList.Add(output)


        AvgList = aList

    End Sub


    Private Sub SetVisibillty()
    End Sub

    Public Sub DataUpdate()

        ' DataUpdate expects SetDate to parse as a date and SetTime to be at least five characters
        ' in the "HH:mm" shape. It updates _record in place and does not run the IDataErrorInfo
        ' checks itself.
        With _record
            .Status = "1"                                       '送信済み
            .WriteDateTime = Now.ToString("yyyyMMddHHmmss")     'C#P1-5158
            .MeterDate = CDate(_setDate).ToString("yyyyMMdd")
            ' "09:30" becomes "0930" by taking characters 0–1 and 3–4. The placeholder "--:--"
            ' becomes "----".
            .MeterTime = _setTime.Substring(0, 2) & _setTime.Substring(3, 2)
            .NewSerialNo = SerialNo

            .TimeDisp = common.Text.BooleanToValue(Disp24Setting)           '時刻表示
            .YYMMDisp = common.Text.BooleanToValue(FormatDateMonth)         '日付書式

            ' The first True flag in the order Off, Small, Normal, Big wins. If none is True,
            ' BuzzerVolume keeps its loaded value.
            If BuzzerOff = True Then
                .BuzzerVolume = "0"
            ElseIf BuzzerSmall = True Then
                .BuzzerVolume = "1"
            ElseIf BuzzerNormal = True Then
                .BuzzerVolume = "2"
            ElseIf BuzzerBig = True Then
                .BuzzerVolume = "3"
            End If

            ' When no average is selected, AverageDisp keeps the record's value.
            If SelectedAvg IsNot Nothing Then
                .AverageDisp = SelectedAvg.ItemId                'PB(4-0)と同じ　
            End If
            ' This mirrors the parse in SetLowGlucoseSetting: the flag text followed by LowValue
            ' zero-padded to three characters, so "70" is stored as "070" after the flag.
            .TargetValLower = common.Text.BooleanToValue(MealtimeOn) & LowValue.PadLeft(3, "0"c)

            ' Each alarm slot is rebuilt from its own AlarmSetModel, in the same slot order that
            ' SetRecord used to load them.
            .Alarm2_1 = _alarmSetViewModel1.AlarmSetModel.GetAlarmData
            .Alarm2_2 = _alarmSetViewModel2.AlarmSetModel.GetAlarmData
            .Alarm2_3 = _alarmSetViewModel3.AlarmSetModel.GetAlarmData
            .Alarm2_4 = _alarmSetViewModel4.AlarmSetModel.GetAlarmData
            .Alarm2_5 = _alarmSetViewModel5.AlarmSetModel.GetAlarmData

        End With

    End Sub
End Class
