''' <summary>
''' Holds one measurement row of the data list as a bindable view-model: patient, measurer, measured
''' date and time, glucose value, mark, time zone, lot and device codes, plus the flags behind the
''' send check, delete check, edit button and text colours. Some setters cascade into others.
''' IsDelete and EditBtnType recompute the send and enable flags, and PatientName, CalcName and
''' IsDelete recompute colour indexes through POCTCommon.GetForeColorIndex. The Mark value is only
''' checked when those flags are set, so Mark must be assigned before them for the Control, Delete
''' and TmpErr veto on sending to apply. The edit command copies the row into a SetEditData dialog,
''' shows it, copies results back and then raises UpdateMeasUserFlg.
''' </summary>
Public Class POCTCalcData : Inherits ViewModel

    '// *****************************************************************
    '// * 各クラス名 
    '// *****************************************************************
    Private Const CLASS_NAME As String = "POCTCalcData"

    '送信フラグ
    Private _IsSend As Boolean

    '送信変更フラグ
    Private _IsSendEnabled As Boolean

    '患者ID
    Private _PatientId As String

    '患者名
    Private _PatientName As String

    '前景色インデックス（患者名）
    Private _PatientForeColorIndex As Integer

    '前景色インデックス（測定者）
    Private _UserForeColorIndex As Integer

    '前景色インデックス（測定日時）
    Private _CalcDateForeColorIndex As Integer

    '測定者ID
    Private _CalcId As String

    '測定者名
    Private _CalcName As String

    '削除フラグ
    Private _IsDelete As Boolean

    '削除変更フラグ
    Private _IsDeleteEnabled As Boolean

    'アラートフラグ
    Private _IsAlert As Boolean

    '削除アラートフラグ
    Private _IsAlertDelete As Boolean

    'エラーデータアラートフラグ
    Private _IsAlertErrData As Boolean

    'アラートメッセージ
    Private _AlertMessage As String

    '編集ボタンタイプ
    Private _EditBtnType As Structures.EditBtnType

    '編集ボタン変更フラグ
    Private _IsEditBtnEnabled As Boolean

    'リスト食後
    Private _TimeZoneList As List(Of CombItem) = New List(Of CombItem)
    ''' <summary>
    ''' Current selection of the time zone combo; its setter also rewrites _TimeZoneId from the
    ''' index.
    ''' </summary>
    Private _TimeZoneListIndex As Integer
    ''' <summary>
    ''' Enabled state of the time zone selector, switched off while the row is marked deleted and
    ''' back on when the mark is cleared.
    ''' </summary>
    Private _TimeZoneIsEnabled As Boolean
    ''' <summary>
    ''' Error-data flag; only stored and notified here, nothing in this class reads it.
    ''' </summary>
    Private _IsErrData As Boolean
    '測定日時
    Private _CalcDate As String
    '測定時刻
    Private _CalcTime As String
    '画面表示用測定時刻
    Private _CalcDispTime As String
    ''' <summary>
    ''' Raw glucose value passed to the edit dialog; the screen shows _CalcGlucose_Disp instead.
    ''' </summary>
    Private _CalcGlucose As Integer
    'マッチング（画面表示用）
    Private _CalcGlucose_Disp As String
    'マークステルス
    Private _Mark As Structures.MarkDiv
    'マークステルス名称
    Private _MarkDivName As String
    '中断理由コード
    Private _CauseId As String
    '中断理由
    Private _CauseName As String
    '患者マッチング設定のHigh/Low
    Private _HLDiv As String
    'タイムゾーン
    Private _TimeZoneId As String
    'タイムゾーン名
    Private _TimeZoneName As String
    'LotNo
    Private _LotNo As String
    '連番
    Private _CalcSeq As String

    '機器コード
    Private _SerialNo As String

    '測定者ログイン権限 
    Private _MeasUserAuthType As String

    '患者変更権限
    Private _PatientAuthType As String

    '選択測定者の更新フラグ
    Private _UpdateMeasUserFlg As Boolean

    '****************************************************************************
    '*　機能：送信フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsSend() As Boolean
        Get
            Return _IsSend
        End Get
        Set(ByVal value As Boolean)
            ' The value is stored first and then possibly overridden, so assigning True on a row
            ' marked Control, Delete or TmpErr still reads back False.
            _IsSend = value
            Select Case _Mark
                Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                    _IsSend = False
            End Select
            ' Notification is raised even when the value was unchanged or overridden, so bindings
            ' re-read the final value.
            RaisePropertyChanged("IsSend")
        End Set
    End Property

    '****************************************************************************
    '*　機能：送信変更フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsSendEnabled() As Boolean
        Get
            Return _IsSendEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Same mark veto as IsSend, but disabling here also clears the send flag itself.
            _IsSendEnabled = value
            Select Case _Mark
                Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                    _IsSendEnabled = False
                    ' Written to the field directly rather than through IsSend, so no IsSend
                    ' change notification is raised from this path.
                    _IsSend = False
            End Select
            RaisePropertyChanged("IsSendEnabled")
        End Set
    End Property

    '****************************************************************************
    '*　機能：患者IDのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(ByVal value As String)
            _PatientId = value
            RaisePropertyChanged("PatientId")
        End Set
    End Property

    '****************************************************************************
    '*　機能：患者名のプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(ByVal value As String)
            _PatientName = value
            ' Colour is recomputed with the current delete flag; a later change of IsDelete
            ' recomputes it again in SetIsDelelte.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            RaisePropertyChanged("PatientName")
        End Set
    End Property

    '****************************************************************************
    '*　機能：患者名の前景色インデックスのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property PatientForeColorIndex() As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _PatientForeColorIndex = value
            RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property

    '****************************************************************************
    '*　機能：測定者の前景色インデックスのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property UserForeColorIndex() As Integer
        Get
            Return _UserForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _UserForeColorIndex = value
            RaisePropertyChanged("UserForeColorIndex")
        End Set
    End Property

    '****************************************************************************
    '*　機能：測定日時の前景色インデックスのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property CalcDateForeColorIndex() As Integer
        Get
            Return _CalcDateForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _CalcDateForeColorIndex = value
            RaisePropertyChanged("CalcDateForeColorIndex")
        End Set
    End Property

    '****************************************************************************
    '*　機能：測定者IDのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property CalcId() As String
        Get
            Return _CalcId
        End Get
        Set(ByVal value As String)
            _CalcId = value
            RaisePropertyChanged("CalcId")
        End Set
    End Property

    '****************************************************************************
    '*　機能：測定者名のプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property CalcName() As String
        Get
            Return _CalcName
        End Get
        Set(ByVal value As String)
            _CalcName = value
            ' Same colour rule as the patient name, applied to the measurer column with the
            ' current delete flag.
            SetUserForeColorIndex(_CalcName, _IsDelete)
            RaisePropertyChanged("CalcName")
        End Set
    End Property

    '****************************************************************************
    '*　機能：削除フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsDelete() As Boolean
        Get
            Return _IsDelete
        End Get
        Set(ByVal value As Boolean)
            ' The field must be updated before SetIsDelelte, which reads _IsDelete rather than
            ' taking it as an argument.
            _IsDelete = value

            ' Recomputes send, time zone, edit button and all three colour indexes; each raises
            ' its own notification before IsDelete's below.
            SetIsDelelte()

            RaisePropertyChanged("IsDelete")
        End Set
    End Property

    '****************************************************************************
    '*　機能：削除変更フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsDeleteEnabled() As Boolean
        Get
            Return _IsDeleteEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsDeleteEnabled = value
            RaisePropertyChanged("IsDeleteEnabled")
        End Set
    End Property

    '****************************************************************************
    '*　機能：アラートフラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsAlert() As Boolean
        Get
            Return _IsAlert
        End Get
        Set(ByVal value As Boolean)
            _IsAlert = value
            RaisePropertyChanged("IsAlert")
        End Set
    End Property

    '****************************************************************************
    '*　機能：削除アラートフラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsAlertDelete() As Boolean
        Get
            Return _IsAlertDelete
        End Get
        Set(ByVal value As Boolean)
            _IsAlertDelete = value
            RaisePropertyChanged("IsAlertDelete")
        End Set
    End Property

    '****************************************************************************
    '*　機能：エラーデータアラートフラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsAlertErrData() As Boolean
        Get
            Return _IsAlertErrData
        End Get
        Set(ByVal value As Boolean)
            _IsAlertErrData = value
            RaisePropertyChanged("IsAlertErrData")
        End Set
    End Property


    '****************************************************************************
    '*　機能：アラートメッセージのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property AlertMessage() As String
        Get
            Return _AlertMessage
        End Get
        Set(ByVal value As String)
            _AlertMessage = value
            RaisePropertyChanged("AlertMessage")
        End Set
    End Property

    '****************************************************************************
    '*　機能：編集ボタンタイプのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property EditBtnType() As Structures.EditBtnType
        Get
            Return _EditBtnType
        End Get
        Set(ByVal value As Structures.EditBtnType)
            ' Stored before the switch because IsSend and IsSendEnabled setters may run and
            ' bindings should see the new type afterwards.
            _EditBtnType = value
            ' The delete flag is not consulted here, so when a deleted row gets a new type,
            ' setting IsDelete again afterwards is what locks sending back down.
            Select Case _EditBtnType
                ' Reserve, Unread and NG clear the send check but leave IsSendEnabled as it was.
                Case Structures.EditBtnType.Reserve, Structures.EditBtnType.Unread, Structures.EditBtnType.NG
                    IsSend = False
                Case Structures.EditBtnType.Comp
                    ' Both go through their setters, so a Control, Delete or TmpErr mark still
                    ' ends with both False.
                    IsSend = True
                    IsSendEnabled = True
                Case Else
                    ' Any other type only enables the check box and keeps the current IsSend
                    ' value.
                    IsSendEnabled = True
            End Select
            RaisePropertyChanged("EditBtnType")
        End Set
    End Property

    '****************************************************************************
    '*　機能：編集ボタン変更フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property IsEditBtnEnabled() As Boolean
        Get
            Return _IsEditBtnEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsEditBtnEnabled = value
            RaisePropertyChanged("IsEditBtnEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Items for the time zone combo; starts as an empty list, and replacing the whole list raises
    ''' a notification.
    ''' </summary>
    Public Property TimeZoneList() As List(Of CombItem)
        Get
            Return _TimeZoneList
        End Get
        Set(value As List(Of CombItem))
            _TimeZoneList = value
            RaisePropertyChanged("TimeZoneList")
        End Set
    End Property

    Public Property TimeZoneListIndex() As Integer
        Get
            Return _TimeZoneListIndex
        End Get
        Set(ByVal value As Integer)
            ' A negative index, as a combo reports with no selection, is ignored so the previous
            ' index and TimeZoneId stay in place.
            If Not _TimeZoneList Is Nothing AndAlso value > -1 Then
                _TimeZoneListIndex = value
                ' TimeZoneId becomes the position as text, e.g. index 2 gives "2", not a value
                ' taken from the CombItem, so list order and id codes are tied together.
                _TimeZoneId = CStr(value)
                RaisePropertyChanged("TimeZoneListIndex")
            End If
        End Set
    End Property

    Public Property TimeZoneIsEnabled() As Boolean
        Get
            Return _TimeZoneIsEnabled
        End Get
        Set(ByVal value As Boolean)
            _TimeZoneIsEnabled = value
            RaisePropertyChanged("TimeZoneIsEnabled")
        End Set
    End Property

    Public Property IsErrData() As Boolean
        Get
            Return _IsErrData
        End Get
        Set(ByVal value As Boolean)
            _IsErrData = value
            RaisePropertyChanged("IsErrData")
        End Set
    End Property

    '測定日時
    Public Property CalcDate() As String
        Get
            Return _CalcDate
        End Get
        Set(ByVal value As String)
            ' From here on the data properties raise no change notification, so changing them
            ' after the row is bound does not refresh the screen.
            _CalcDate = value
        End Set
    End Property

    '測定時刻
    Public Property CalcTime() As String
        Get
            Return _CalcTime
        End Get
        Set(ByVal value As String)
            _CalcTime = value
        End Set
    End Property

    '画面表示用測定時刻
    Public Property CalcDispTime() As String
        Get
            Return _CalcDispTime
        End Get
        Set(ByVal value As String)
            _CalcDispTime = value
        End Set
    End Property

    '測定値（グルコース）
    Public Property CalcGlucose() As Integer
        Get
            Return _CalcGlucose
        End Get
        Set(ByVal value As Integer)
            _CalcGlucose = value
        End Set
    End Property

    'マッチング（画面表示用）
    Public Property CalcGlucose_Disp() As String
        Get
            Return _CalcGlucose_Disp
        End Get
        Set(ByVal value As String)
            _CalcGlucose_Disp = value
        End Set
    End Property

    'マークステルス
    Public Property Mark() As Structures.MarkDiv
        Get
            Return _Mark
        End Get
        Set(ByVal value As Structures.MarkDiv)
            ' Setting the mark does not re-evaluate the send flags; it only takes effect the next
            ' time IsSend, IsSendEnabled, IsDelete or EditBtnType is assigned.
            _Mark = value
        End Set
    End Property

    'マークステルス名称
    Public Property MarkDivName() As String
        Get
            Return _MarkDivName
        End Get
        Set(ByVal value As String)
            _MarkDivName = value
        End Set
    End Property

    '中断理由コード
    Public Property CauseId() As String
        Get
            Return _CauseId
        End Get
        Set(ByVal value As String)
            _CauseId = value
        End Set
    End Property

    '中断理由
    Public Property CauseName() As String
        Get
            Return _CauseName
        End Get
        Set(ByVal value As String)
            _CauseName = value
        End Set
    End Property

    '患者マッチング設定のHigh/Low
    Public Property HLDiv() As String
        Get
            Return _HLDiv
        End Get
        Set(ByVal value As String)
            _HLDiv = value
        End Set
    End Property

    'タイムゾーン
    Public Property TimeZoneId() As String
        Get
            Return _TimeZoneId
        End Get
        Set(ByVal value As String)
            ' Setting the id directly does not move TimeZoneListIndex; only the reverse direction
            ' is linked.
            _TimeZoneId = value
        End Set
    End Property

    'タイムゾーン名
    Public Property TimeZoneName() As String
        Get
            Return _TimeZoneName
        End Get
        Set(ByVal value As String)
            _TimeZoneName = value
        End Set
    End Property

    'LotNo
    Public Property LotNo() As String
        Get
            Return _LotNo
        End Get
        Set(ByVal value As String)
            _LotNo = value
        End Set
    End Property

    '連番
    Public Property CalcSeq() As String
        Get
            Return _CalcSeq
        End Get
        Set(ByVal value As String)
            _CalcSeq = value
        End Set
    End Property

    '機器コード
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(ByVal value As String)
            _SerialNo = value
        End Set
    End Property

    '測定者ログイン権限
    Public Property MeasUserAuthType() As String
        Get
            Return _MeasUserAuthType
        End Get
        Set(ByVal value As String)
            _MeasUserAuthType = value
        End Set
    End Property

    '患者変更権限
    Public Property PatientAuthType() As String
        Get
            Return _PatientAuthType
        End Get
        Set(ByVal value As String)
            _PatientAuthType = value
        End Set
    End Property


    '****************************************************************************
    '*　機能：選択測定者の更新フラグのプロパティ
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Public Property UpdateMeasUserFlg() As Boolean
        Get
            Return _UpdateMeasUserFlg
        End Get
        Set(ByVal value As Boolean)
            ' Set to True after every close of the edit dialog, whether or not the dialog reported
            ' an update.
            _UpdateMeasUserFlg = value
            RaisePropertyChanged("UpdateMeasUserFlg")
        End Set
    End Property

    '****************************************************************************
    '*　機能：削除フラグ変更に伴う画面変更
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub SetIsDelelte()
        Try
            ' A deleted row cannot be sent, have its time zone changed or be edited.
            If _IsDelete Then
                IsSend = False
                IsSendEnabled = False
                TimeZoneIsEnabled = False
                IsEditBtnEnabled = False
            Else
                ' Clearing the delete mark always re-enables time zone and edit button, but
                ' restores sending only for None, OK, UnreadOK and Comp.
                TimeZoneIsEnabled = True
                IsEditBtnEnabled = True
                ' For Reserve, Unread, NG and any other type the send flags keep their previous
                ' values, which after a delete are both False.
                Select Case _EditBtnType
                    Case Structures.EditBtnType.None, Structures.EditBtnType.OK, Structures.EditBtnType.UnreadOK, Structures.EditBtnType.Comp
                        IsSend = True
                        IsSendEnabled = True
                        ' Repeats the setter veto explicitly so the final state is False for these
                        ' marks regardless of order above.
                        Select Case _Mark
                            Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                                IsSendEnabled = False
                                IsSend = False
                        End Select
                End Select
            End If
            ' Colours are recomputed last so they reflect the final delete flag and the current
            ' names.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            SetUserForeColorIndex(_CalcName, _IsDelete)
            SetDateForeColorIndex(_IsDelete)
        Catch ex As Exception
            ' Errors are logged and swallowed, so a failure part way leaves some flags updated and
            ' others not.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    '****************************************************************************
    '*　機能：患者の前景色インデックスのセット
    '*　引数：prmName 名前
    '*　　　：prmIsDelete 削除フラグ
    '*　戻値：
    '****************************************************************************
    Private Sub SetPatientForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        ' The index comes from the shared helper using both the name and the delete flag; the same
        ' helper serves the measurer column.
        PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    '****************************************************************************
    '*　機能：測定者の前景色インデックスのセット
    '*　引数：prmName 名前
    '*　　　：prmIsDelete 削除フラグ
    '*　戻値：
    '****************************************************************************
    Private Sub SetUserForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        UserForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    '****************************************************************************
    '*　機能：測定日時の前景色インデックスのセット
    '*　引数：prmIsDelete 削除フラグ
    '*　戻値：
    '****************************************************************************
    Private Sub SetDateForeColorIndex(ByVal prmIsDelete As Boolean)
        ' Base date colour depends on whether deletion is allowed: 1 when not, 0 when it is.
        If Not _IsDeleteEnabled Then
            CalcDateForeColorIndex = 1
        Else
            CalcDateForeColorIndex = 0
        End If

        ' The delete flag overrides the base value, e.g. a deleted row with deletion enabled goes
        ' 0 then 5.
        If prmIsDelete Then
            CalcDateForeColorIndex = 5
        End If
    End Sub

    '****************************************************************************
    '*　機能：編集ボタン押下のバインディングプロパティ設定
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private _OnEditOpenDetail As RelayCommand
    ''' <summary>
    ''' The getter builds a fresh command on every read, so a value assigned through the setter is
    ''' replaced on the next get.
    ''' </summary>
    Public Property OnEditOpenDetail() As RelayCommand
        Get
            ' Executability is tied to IsEditBtnEnabled through CanEditOpenDetail.
            _OnEditOpenDetail = New RelayCommand(AddressOf EditOpenDetail, AddressOf CanEditOpenDetail)
            Return _OnEditOpenDetail
        End Get
        Set(ByVal value As RelayCommand)
            _OnEditOpenDetail = value
            RaisePropertyChanged("OnEditOpenDetail")
        End Set
    End Property

    '****************************************************************************
    '*　機能：編集ボタンクリア可否判定
    '*　引数：(I)parameter 未使用
    '*　戻値：
    '****************************************************************************
    Private Function CanEditOpenDetail(ByVal parameter As Object) As Boolean
        ' Starts False and becomes True only while the edit button is enabled; the parameter is
        ' ignored.
        CanEditOpenDetail = False

        '変更可能なら
        If IsEditBtnEnabled Then
            CanEditOpenDetail = True
        End If
    End Function

    '****************************************************************************
    '*　機能：編集ボタン押下イベント
    '*　引数：
    '*　戻値：
    '****************************************************************************
    Private Sub EditOpenDetail()
        Try
            Dim objSetEditData As New SetEditData

            ' Refreshes the time zone name from the current id before copying, so the dialog
            ' receives a name matching the row's selection.
            TimeZoneName = POCTCommon.SetTimeZoneName(TimeZoneId)

            objSetEditData.CalcId = CalcId
            objSetEditData.CalcName = CalcName
            objSetEditData.PatientId = PatientId
            objSetEditData.PatientName = PatientName
            objSetEditData.EditBtnType = EditBtnType
            '測定者ログイン権限 
            objSetEditData.MeasUserAuthType = MeasUserAuthType
            '患者変更権限
            objSetEditData.PatientAuthType = PatientAuthType
            ''測定日時
            objSetEditData.CalcDate = CalcDate
            ''測定時刻
            objSetEditData.CalcTime = CalcTime
            ''タイムゾーン
            objSetEditData.TimeZoneId = TimeZoneId
            ''タイムゾーン名
            objSetEditData.TimeZoneName = TimeZoneName
            ''測定値（グルコース）
            objSetEditData.CalcGlucose = CalcGlucose
            ''患者マッチング設定のHigh/Low
            objSetEditData.HLDiv = HLDiv
            ''マークステルス
            objSetEditData.Mark = Mark
            ''中断理由コード
            objSetEditData.CauseId = CauseId
            'LotNo
            objSetEditData.LotNo = LotNo
            '機器コード
            objSetEditData.SerialNo = SerialNo
            ' Load runs only after every input has been copied; the results below are read once
            ' ShowDialog returns.
            objSetEditData.Load()
            objSetEditData.ShowDialog()

            ' EditBtnType is applied first, recalculating send flags; the name setters that follow
            ' recompute the colour indexes.
            If objSetEditData.IsUpdate Then
                EditBtnType = objSetEditData.EditBtnType
                PatientId = objSetEditData.PatientId
                PatientName = objSetEditData.PatientName
                CalcId = objSetEditData.CalcId
                CalcName = objSetEditData.CalcName
                '測定者ログイン権限 
                MeasUserAuthType = objSetEditData.MeasUserAuthType
                '患者変更権限
                PatientAuthType = objSetEditData.PatientAuthType
            Else
                ' Without an update, a refreshed name is taken only when the id is unchanged, e.g.
                ' if the dialog now holds a different PatientId its name is discarded.
                If PatientId = objSetEditData.PatientId Then
                    PatientName = objSetEditData.PatientName
                End If

                ' Same rule for the measurer: the name is only refreshed when the dialog still
                ' holds this row's measurer id.
                If CalcId = objSetEditData.CalcId Then
                    CalcName = objSetEditData.CalcName
                End If
            End If

            '選択測定者の更新フラグ
            UpdateMeasUserFlg = True
        Catch ex As Exception
            ' Failures while opening or applying the dialog are logged and swallowed, leaving the
            ' row as far as it was updated.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Global_CatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

End Class
