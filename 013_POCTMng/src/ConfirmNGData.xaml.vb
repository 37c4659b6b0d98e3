' Shows one flagged blood-glucose record in a confirmation dialog and writes the user's choice
' back into the BGDataUnitDetail object shared with the caller. The caller sets CurrentCount,
' ToTalCount and BGDataUnitDetail, then calls Load before showing the window. The OK, Reserve and
' Delete buttons record their choice, clear IsFormClose and close. Any other close keeps
' IsFormClose True, so Closing asks the Q035 question and marks the record NG. A one-second
' DispatcherTimer repeatedly gives the OK button focus while the window is foreground, and it is
' stopped on Closed.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Imports POCTMng.POCTDataDao
Imports POCTMng.Structures
Imports POCTMng.ExSMBG
Imports POCTMng.Common
Imports LogLib


''' <summary>
''' NGデータ確定Form処理
''' </summary>
''' <remarks></remarks>
Public Class ConfirmNGData
    Private Const CLASS_NAME As String = "ConfirmNGData"

    ''' <summary>
    ''' Used only by the Closing handler to ask the Q035 yes/no question.
    ''' </summary>
    Private Messager As KeyMessage

    ''' <summary> 処理件数 </summary>
    Private _CurrentCount As Integer
    ''' <summary>
    ''' Read once by Load when it builds the title, so setting it after Load has no visible effect.
    ''' </summary>
    Public Property CurrentCount As Integer
        Get
            Return _CurrentCount
        End Get
        Set(value As Integer)
            _CurrentCount = value
        End Set
    End Property

    ''' <summary> 総件数 </summary>
    Private _ToTalCount As Integer
    Public Property ToTalCount As Integer
        Get
            Return _ToTalCount
        End Get
        Set(value As Integer)
            _ToTalCount = value
        End Set
    End Property

    ''' <summary> NGデータ情報明細 </summary>
    Private _BGDataUnitDetail As BGDataUnit.BGDataDetail
    ''' <summary>
    ''' Load reads this record, and the buttons and Closing write into it; it must be set before
    ''' Load, or each handler's access throws and the catch only logs it.
    ''' </summary>
    Public Property BGDataUnitDetail As BGDataUnit.BGDataDetail
        Get
            Return _BGDataUnitDetail
        End Get
        Set(value As BGDataUnit.BGDataDetail)
            _BGDataUnitDetail = value
        End Set
    End Property

    ''' <summary> TRUE：正常クロース/ FALSE：ユーザークロース </summary>
    Private _IsFormClose As Boolean
    ''' <summary>
    ''' True means the window is closing by some route other than a button, which triggers the
    ''' confirmation in Closing; the buttons set it False just before closing.
    ''' </summary>
    Public Property IsFormClose As Boolean
        Get
            Return _IsFormClose
        End Get
        Set(value As Boolean)
            _IsFormClose = value
        End Set
    End Property

    Private _timer As DispatcherTimer

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        Me.InitializeComponent()

        ' Defaults to True so that any close not started by a button goes through the
        ' confirmation.
        Me.IsFormClose = True

        Me.Messager = New KeyMessage()

        Me._timer = New DispatcherTimer()
        ' Ticks every second for as long as the window is open.
        Me._timer.Interval = New TimeSpan(0, 0, 1) ' 表示内容の更新間隔を指定
        AddHandler Me._timer.Tick, AddressOf TimerTick ' Tickイベントハンドラーを登録
        Me._timer.Start() ' ここでタイマーをスタート

    End Sub

    ''' <summary>
    ''' Stopping and unhooking the timer keeps TimerTick from running against a closed window.
    ''' </summary>
    Private Sub ConfirmNGData_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        Me._timer.Stop()
        RemoveHandler Me._timer.Tick, AddressOf TimerTick
    End Sub

    Private Sub ConfirmNGData_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Try
            ' EditBtnType is set to NG on this path whatever the answer, so a cancelled close
            ' still leaves NG in the record until a button overwrites it.
            If Me.IsFormClose Then
                ' 値が変わっていた場合、変更確認メッセージをだして確認する
                If Not Me.Messager.Show("Q035", My.Application.Resources("TitleConfirmNGData")) = Forms.DialogResult.Yes Then
                    ' いいえ押された場合、閉じるのをやめる
                    e.Cancel = True
                End If

                '処理の種類
                BGDataUnitDetail.EditBtnType = EditBtnType.NG
            End If

        Catch ex As Exception
            ' Any exception is only logged; Cancel stays as set before the throw, so the close
            ' normally goes ahead.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' 削除ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelete_Click(sender As Object, e As RoutedEventArgs) Handles BtnDelete.Click
        Try
            ' Delete sets only IsDelete and leaves EditBtnType as it was.
            BGDataUnitDetail.IsDelete = True
            ' Clearing the flag before Close makes the Closing handler skip the confirmation.
            IsFormClose = False
            Me.Close()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Button, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' OKボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnOK_Click(sender As Object, e As RoutedEventArgs) Handles BtnOK.Click

        Try
            BGDataUnitDetail.EditBtnType = EditBtnType.OK
            IsFormClose = False
            Me.Close()
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Button, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 予備ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnReserve_Click(sender As Object, e As RoutedEventArgs) Handles BtnReserve.Click

        Try

            BGDataUnitDetail.EditBtnType = EditBtnType.Reserve
            IsFormClose = False
            Me.Close()
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Button, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 表示準備
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load()

        ' The wait cursor is restored in Finally, so it is reset even when loading fails.
        Mouse.OverrideCursor = Cursors.Wait

        Try

            ' With CurrentCount 3 and ToTalCount 10 this appends "( 3 / 10 )" to the resource
            ' title; TimerTick passes this same title to the foreground check.
            Me.Title = My.Application.Resources("TitleConfirmNGData") & "( " & Me.CurrentCount & " / " & Me.ToTalCount & " )"
            Me.lblCalcDate.Text = BGDataUnitDetail.CalcDateValue.GetDateYMDKanji & " " & BGDataUnitDetail.CalcTimeValue.GetFormatTimeKanji
            Me.lblCalcUserNo.Text = BGDataUnitDetail.CalcUserId
            Me.lblCalcUserName.Text = BGDataUnitDetail.MeasUserName
            Me.lblPatientNo.Text = BGDataUnitDetail.PatientId
            '測定者IDチェック
            If Trim(Me.lblPatientNo.Text) <> String.Empty Then
                Me.lblPatientName.Text = BGDataUnitDetail.PatientName
            End If

            'Hi/Low区分名称
            Me.lblHiLo.Text = Hinkai.GetHLFlgName(BGDataUnitDetail.HiLoDiv)
            Me.lblHiLo.Foreground = Hinkai.GetHLFlgFontColor(BGDataUnitDetail.HiLoDiv)

            Dim desc As String = ExSMBG.Hinkai.GetDivName(BGDataUnitDetail.Mark, False)
            If Trim(desc) <> String.Empty Then
                Me.lblMark.Content = desc
                Me.lblMark.Foreground = MarkForegroundConvert(BGDataUnitDetail.Mark)
            Else
                ' With no mark description, a zero width collapses the mark border instead of
                ' showing an empty box.
                Me.brdMark.Width = 0
            End If

            Me.lblTz.Text = BGDataUnitDetail.TimeZoneName

            Dim val As Integer
            val = BGDataUnitDetail.GlucoseValue
            Me.lblGlucose.Text = val.ToString()

            ''血糖単位区分取得
            Using DMDao As New DataMasterDao()
                DMDao.Load()
                ' Only the first data master record is checked; a UnitFlg of "1" keeps the integer
                ' value and the unit label set in the XAML, and any other value shows the
                ' converted mmol/L text.
                If DMDao.GetRecord(0).UnitFlg <> "1" Then
                    '単位をmmol/L時は画面表示用の血糖値
                    Me.lblGlucose.Text = MathCalc.GetTransValuemmolDisp(val)
                    Me.lblGlucoseUnit.Text = "mmol/L"
                End If
            End Using

            'OKボタン活性非活性設定
            SetCtrlEnable()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Load errors are reported through ErrMsg with the method name instead of being thrown
            ' to the caller.
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & " Error:", ex, False)
        Finally
            Mouse.OverrideCursor = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' 計測者IDと対象者IDの値設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCtrlEnable()
        ' OK starts enabled; either ID with auth type NO or NG, or an unread order flag, disables
        ' it, and any one of these is enough. For example, a measurer of NG_OK with a patient of
        ' NO gives both names bold and coloured, and OK disabled by the patient.
        Dim isEnabled As Boolean = True
        Dim CalcUserForeColor As SolidColorBrush = Brushes.White
        Dim PatientForeColor As SolidColorBrush = Brushes.White

        '計測者用  測定者IDチェック
        Me.lblCalcUserName.FontWeight = FontWeights.Normal
        Select Case BGDataUnitDetail.MeasUserAuthType
            Case POCTAuthType.NO
                CalcUserForeColor = My.Application.Resources("NODataColor")
                isEnabled = False
                Me.lblCalcUserName.FontWeight = FontWeights.Bold
            Case POCTAuthType.NG
                isEnabled = False
                CalcUserForeColor = My.Application.Resources("NGDataColor")
                Me.lblCalcUserName.FontWeight = FontWeights.Bold
            ' NG_OK only colours and bolds the name; it leaves OK enabled.
            Case POCTAuthType.NG_OK
                CalcUserForeColor = My.Application.Resources("NGDataColor")
                Me.lblCalcUserName.FontWeight = FontWeights.Bold
        End Select

        '測定者用
        Me.lblPatientName.FontWeight = FontWeights.Normal

        Select Case BGDataUnitDetail.PatientAuthType
            Case POCTAuthType.NO
                isEnabled = False
                PatientForeColor = My.Application.Resources("NODataColor")
                Me.lblPatientName.FontWeight = FontWeights.Bold
            Case POCTAuthType.NG
                isEnabled = False
                PatientForeColor = My.Application.Resources("NGDataColor")
                Me.lblPatientName.FontWeight = FontWeights.Bold
            Case POCTAuthType.NG_OK
                PatientForeColor = My.Application.Resources("NGDataColor")
                Me.lblPatientName.FontWeight = FontWeights.Bold
        End Select

        ' 測定終了、未読み込みチェック
        If BGDataUnitDetail.OrderUnreadFlg = 1 Then
            isEnabled = False
        End If

        Me.BtnOK.IsEnabled = isEnabled
        'User用
        Me.lblCalcUserName.Foreground = CalcUserForeColor
        'Patient用
        Me.lblPatientName.Foreground = PatientForeColor


        ' デフォールトでフォーカスをセット
        SetFocusDefault()

    End Sub

    ''' <summary>
    ''' Delete and SoftDel both map to gray, and any mark not listed returns Transparent.
    ''' </summary>
    Private Function MarkForegroundConvert(ByVal value As Object) As Brush
        Dim foreColor As Brush = Brushes.Transparent

        Select Case value
            Case MarkDiv.Control
                foreColor = Brushes.Orange
            Case MarkDiv.Delete
                foreColor = Brushes.Gray
            Case MarkDiv.TmpErr
                foreColor = Brushes.Green
            Case MarkDiv.SoftDel
                foreColor = Brushes.Gray
        End Select

        Return foreColor

    End Function

    ''' <summary>
    ''' フォーカスのデフォルト設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFocusDefault()
        '値設定可否チェック
        If Me.BtnOK.IsEnabled Then
            Me.BtnOK.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Exceptions are logged and the timer keeps running, so the check is tried again on the next
    ''' tick.
    ''' </summary>
    Private Sub TimerTick()

        Try
            'ウィンドウフォーカス制御
            If Common.Process.IsSetFocusForegroundWindow(Me.Title) Then
                SetFocusDefault()
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
        End Try

    End Sub

End Class
