' Holds one row of a POCT measurement list as a bindable view model. Each property wraps a private
' field, and most setters raise PropertyChanged so the bound view refreshes. The send checkbox
' state (IsSend, IsSendEnabled) is not simply stored as given: the setters for EditBtnType,
' IsDelete and the two send flags recompute it from the current Mark and button type, and a Mark
' of Control, Delete or TmpErr forces it off whenever those setters run. The Mark setter triggers
' no recomputation, so Mark must be assigned before EditBtnType or IsDelete for that override to
' apply. The detail command opens a SetEditData dialog with a copy of the row and writes accepted
' edits back through the same setters, so the derived flags and colours update again.
Imports System.Windows.Input
Imports LogLib
Imports POCTMng.Common

Public Class POCTReserveCalcData
    Inherits ViewModel

#Region "定数宣言"

    ''' <summary>
    ''' Used as the source name in action log entries written by the catch blocks below.
    ''' </summary>
    Private Const CLASS_NAME As String = "POCTReserveCalcData"

#End Region

#Region "データ構造"

    '送信フラグ
    Private _IsSend As Boolean
    '送信チェックボックス活性・非活性
    Private _IsSendEnabled As Boolean
    '患者ID
    Private _PatientId As String
    'オーダ連番
    Private _SerialNo As String
    '登録時間
    Private _RegistDateTime As String
    '患者名
    Private _PatientName As String
    '患者名文字色
    Private _PatientForeColorIndex As Integer
    'ユーザー名文字色
    Private _UserForeColorIndex As Integer
    '測定者ID
    Private _CalcId As String
    '測定者名
    Private _CalcName As String
    '削除フラグ
    Private _IsDelete As Boolean
    'アラート
    Private _IsAlert As Boolean
    '削除アラート
    Private _IsAlertDelete As Boolean
    '異常値アラート
    Private _IsAlertErrData As Boolean
    'アラートメッセージ
    Private _AlertMessage As String
    '詳細ボタン名
    Private _EditBtnType As Structures.EditBtnType
    '詳細ボタン活性・非活性
    Private _IsEditBtnEnabled As Boolean
    'タイムゾーンリスト
    Private _TimeZoneList As New List(Of CombItem)
    'タイムゾーンリストインデックス
    Private _TimeZoneListIndex As Integer
    'タイムゾーンボックス活性・非活性
    Private _TimeZoneIsEnabled As Boolean
    '異常値ダイアログ用フラグ
    Private _IsErrData As Boolean

    '測定年月日
    Private _CalcDate As String
    '測定時間
    Private _CalcTime As String
    '測定表示時間
    Private _CalcDispTime As String
    '測定血糖値
    Private _CalcGlucose As Integer
    '測定血糖値（表示用）
    Private _CalcGlucose_Disp As String
    '測定区分
    Private _Mark As Structures.MarkDiv
    '測定区分名
    Private _MarkDivName As String
    '対象原因コード
    Private _CauseId As String
    '対象原因名
    Private _CauseName As String
    'H/Lフラグ
    Private _HLDiv As String
    'タイムゾーンコード
    Private _TimeZoneId As String
    'タイムゾーン名
    Private _TimeZoneName As String
    'ロットD
    Private _LotNo As String
    '測定連番
    Private _CalcSeq As String
    'ユーザー権限
    Private _MeasUserAuthType As String
    '依頼患者権限
    Private _PatientAuthType As String
    'データ変更フラグ
    Private _IsDataHinkai As Boolean
    '測定者が変わったフラグ
    Private _UpdateMeasUserFlg As Boolean

#End Region

#Region "プロパティ"

    '送信フラグ
    Public Property IsSend() As Boolean
        Get
            Return _IsSend
        End Get
        Set(ByVal value As Boolean)
            ' The incoming value is stored first and then overridden. A caller asking for True on
            ' a Control, Delete or TmpErr row still ends with False, and the notification below
            ' reports the overridden value.
            _IsSend = value

            '制御履歴、削除済み、仮入力未データの場合、強制的に送信しない
            Select Case _Mark
                Case Structures.MarkDiv.Control
                    _IsSend = False
                Case Structures.MarkDiv.Delete
                    _IsSend = False
                Case Structures.MarkDiv.TmpErr
                    _IsSend = False
            End Select

            RaisePropertyChanged("IsSend")
        End Set
    End Property

    '送信チェックボックスが活性状態か
    Public Property IsSendEnabled() As Boolean
        Get
            Return _IsSendEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Applies the same Mark override as IsSend but also goes through the IsSend property.
            ' The enabled and checked states therefore drop together, and IsSend raises its own
            ' change notification before this one.
            _IsSendEnabled = value

            '制御履歴、削除済み、仮入力未データの場合、強制的に送信しない
            Select Case _Mark
                Case Structures.MarkDiv.Control
                    _IsSendEnabled = False
                    IsSend = False
                Case Structures.MarkDiv.Delete
                    _IsSendEnabled = False
                    IsSend = False
                Case Structures.MarkDiv.TmpErr
                    _IsSendEnabled = False
                    IsSend = False
            End Select

            RaisePropertyChanged("IsSendEnabled")
        End Set
    End Property

    '患者ID
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(ByVal value As String)
            _PatientId = value
            RaisePropertyChanged("PatientId")
        End Set
    End Property

    'オーダ連番
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(ByVal value As String)
            _SerialNo = value
            RaisePropertyChanged("SerialNo")
        End Set
    End Property

    '登録時間
    Public Property RegistDateTime() As String
        Get
            Return _RegistDateTime
        End Get
        Set(ByVal value As String)
            _RegistDateTime = value
            RaisePropertyChanged("RegistDateTime")
        End Set
    End Property

    '患者名
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(ByVal value As String)
            _PatientName = value
            ' The colour index depends on both the name and the delete flag, so it is recalculated
            ' here whenever the name changes. SetIsDelete covers the case where only the flag
            ' changes.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            RaisePropertyChanged("PatientName")
        End Set
    End Property

    '患者名文字色
    Public Property PatientForeColorIndex() As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _PatientForeColorIndex = value
            RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property

    'ユーザー名文字色
    Public Property UserForeColorIndex() As Integer
        Get
            Return _UserForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _UserForeColorIndex = value
            RaisePropertyChanged("UserForeColorIndex")
        End Set
    End Property

    '測定者ID
    Public Property CalcId() As String
        Get
            Return _CalcId
        End Get
        Set(ByVal value As String)
            _CalcId = value
            RaisePropertyChanged("CalcId")
        End Set
    End Property

    '測定者名
    Public Property CalcName() As String
        Get
            Return _CalcName
        End Get
        Set(ByVal value As String)
            _CalcName = value
            ' Recomputed with the current delete flag, mirroring PatientName.
            SetUserForeColorIndex(_CalcName, _IsDelete)
            RaisePropertyChanged("CalcName")
        End Set
    End Property

    '削除フラグ
    Public Property IsDelete() As Boolean
        Get
            Return _IsDelete
        End Get
        Set(ByVal value As Boolean)
            _IsDelete = value
            ' SetIsDelete runs before this notification, so listeners already see the updated
            ' send, time zone and edit-button flags when IsDelete changes.
            SetIsDelete()
            RaisePropertyChanged("IsDelete")
        End Set
    End Property

    'アラート
    Public Property IsAlert() As Boolean
        Get
            Return _IsAlert
        End Get
        Set(ByVal value As Boolean)
            _IsAlert = value
            RaisePropertyChanged("IsAlert")
        End Set
    End Property

    '削除アラート
    Public Property IsAlertDelete() As Boolean
        Get
            Return _IsAlertDelete
        End Get
        Set(ByVal value As Boolean)
            _IsAlertDelete = value
            RaisePropertyChanged("IsAlertDelete")
        End Set
    End Property

    '異常値アラート
    Public Property IsAlertErrData() As Boolean
        Get
            Return _IsAlertErrData
        End Get
        Set(ByVal value As Boolean)
            _IsAlertErrData = value
            RaisePropertyChanged("IsAlertErrData")
        End Set
    End Property

    'アラートメッセージ
    Public Property AlertMessage() As String
        Get
            Return _AlertMessage
        End Get
        Set(ByVal value As String)
            _AlertMessage = value
            RaisePropertyChanged("AlertMessage")
        End Set
    End Property

    '詳細ボタン名
    Public Property EditBtnType() As Structures.EditBtnType
        Get
            Return _EditBtnType
        End Get
        Set(ByVal value As Structures.EditBtnType)
            _EditBtnType = value

            '仮入力（Reserve）、血糖値未入力（unread）はデフォルト未チェック
            '血糖値入力（Comp）以降はデフォルト送信

            Select Case _EditBtnType
                Case Structures.EditBtnType.Reserve
                    IsSend = False
                Case Structures.EditBtnType.Unread
                    IsSend = False
                Case Structures.EditBtnType.NG
                    IsSend = False
                Case Structures.EditBtnType.Comp
                    IsSend = True
                    IsSendEnabled = True
                Case Else
                    IsSendEnabled = True
            End Select

            RaisePropertyChanged("EditBtnType")

        End Set
    End Property

    '編集ボタン活性・非活性
    Public Property IsEditBtnEnabled() As Boolean
        Get
            Return _IsEditBtnEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsEditBtnEnabled = value
            RaisePropertyChanged("IsEditBtnEnabled")
        End Set
    End Property

    'タイムゾーンリスト
    Public Property TimeZoneList() As List(Of CombItem)
        Get
            Return _TimeZoneList
        End Get
        Set(ByVal value As List(Of CombItem))
            ' Replacing the list does not reset TimeZoneListIndex or TimeZoneId, so the caller
            ' must set the index again if positions differ.
            _TimeZoneList = value
            RaisePropertyChanged("TimeZoneList")
        End Set
    End Property

    'タイムゾーンリストインデックス
    Public Property TimeZoneListIndex() As Integer
        Get
            Return _TimeZoneListIndex
        End Get
        Set(ByVal value As Integer)
            ' A missing list and negative values, such as the -1 a selector reports when nothing
            ' is selected, are ignored and keep the previous selection. The value is not checked
            ' against the list's count.
            If Not _TimeZoneList Is Nothing _
                AndAlso value > -1 Then
                _TimeZoneListIndex = value
                ' The index itself becomes the time zone code by implicit conversion, so index 2
                ' gives TimeZoneId "2". This relies on list positions equalling codes, and
                ' TimeZoneId raises no notification here.
                _TimeZoneId = value
                RaisePropertyChanged("TimeZoneListIndex")
            End If
        End Set
    End Property

    'タイムゾーンボックス活性・非活性
    Public Property TimeZoneIsEnabled() As Boolean
        Get
            Return _TimeZoneIsEnabled
        End Get
        Set(ByVal value As Boolean)
            _TimeZoneIsEnabled = value
            RaisePropertyChanged("TimeZoneIsEnabled")
        End Set
    End Property

    '異常値ダイアログ用フラグ
    Public Property IsErrData() As Boolean
        Get
            Return _IsErrData
        End Get
        Set(ByVal value As Boolean)
            _IsErrData = value
            RaisePropertyChanged("IsErrData")
        End Set
    End Property

    '測定日
    Public Property CalcDate() As String
        Get
            Return _CalcDate
        End Get
        Set(ByVal value As String)
            ' From this property on, the setters raise no PropertyChanged, so a bound view does
            ' not refresh if these values change after binding.
            _CalcDate = value
        End Set
    End Property

    '測定時間
    Public Property CalcTime() As String
        Get
            Return _CalcTime
        End Get
        Set(ByVal value As String)
            _CalcTime = value
        End Set
    End Property

    '測定表示時間
    Public Property CalcDispTime() As String
        Get
            Return _CalcDispTime
        End Get
        Set(ByVal value As String)
            _CalcDispTime = value
        End Set
    End Property

    '測定血糖値
    Public Property CalcGlucose() As Int32
        Get
            Return _CalcGlucose
        End Get
        Set(ByVal value As Int32)
            _CalcGlucose = value
        End Set
    End Property

    '測定血糖値（表示用）
    Public Property CalcGlucose_Disp() As String
        Get
            Return _CalcGlucose_Disp
        End Get
        Set(ByVal value As String)
            _CalcGlucose_Disp = value
        End Set
    End Property

    '測定区分
    Public Property Mark() As Structures.MarkDiv
        Get
            Return _Mark
        End Get
        Set(ByVal value As Structures.MarkDiv)
            ' Setting Mark does not re-evaluate IsSend or IsSendEnabled. Assign it before
            ' EditBtnType or IsDelete so their setters see the right mark.
            _Mark = value
        End Set
    End Property

    '測定区分名
    Public Property MarkDivName() As String
        Get
            Return _MarkDivName
        End Get
        Set(ByVal value As String)
            _MarkDivName = value
        End Set
    End Property

    '対象原因コード
    Public Property CauseId() As String
        Get
            Return _CauseId
        End Get
        Set(ByVal value As String)
            _CauseId = value
        End Set
    End Property

    '対象原因名
    Public Property CauseName() As String
        Get
            Return _CauseName
        End Get
        Set(ByVal value As String)
            _CauseName = value
        End Set
    End Property

    'H/Lフラグ
    Public Property HLDiv() As String
        Get
            Return _HLDiv
        End Get
        Set(ByVal value As String)
            _HLDiv = value
        End Set
    End Property

    'タイムゾーンコード
    Public Property TimeZoneId() As String
        Get
            Return _TimeZoneId
        End Get
        Set(ByVal value As String)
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

    'ロットD
    Public Property LotNo() As String
        Get
            Return _LotNo
        End Get
        Set(ByVal value As String)
            _LotNo = value
        End Set
    End Property

    '測定連番
    Public Property CalcSeq() As String
        Get
            Return _CalcSeq
        End Get
        Set(ByVal value As String)
            _CalcSeq = value
        End Set
    End Property

    'ユーザー権限
    Public Property MeasUserAuthType() As String
        Get
            Return _MeasUserAuthType
        End Get
        Set(ByVal value As String)
            _MeasUserAuthType = value
        End Set
    End Property

    '依頼患者権限
    Public Property PatientAuthType() As String
        Get
            Return _PatientAuthType
        End Get
        Set(ByVal value As String)
            _PatientAuthType = value
        End Set
    End Property

    'データ変更フラグ
    Public Property IsDataHinkai() As Boolean
        Get
            Return _IsDataHinkai
        End Get
        Set(ByVal value As Boolean)
            _IsDataHinkai = value
            RaisePropertyChanged("IsDataHinkai")
        End Set
    End Property

    '測定者が変わったフラグ
    Public Property UpdateMeasUserFlg() As Boolean
        Get
            Return _UpdateMeasUserFlg
        End Get
        Set(ByVal value As Boolean)
            _UpdateMeasUserFlg = value
            RaisePropertyChanged("UpdateMeasUserFlg")
        End Set
    End Property

#End Region

#Region "RelayCommand"

    '詳細ボタンコマンド
    Public Property OnEditOpenDetail() As RelayCommand
        Get
            ' A new RelayCommand is built on every read, replacing whatever the setter stored. Its
            ' CanExecute reads IsEditBtnEnabled, so the button follows that flag.
            _OnEditOpenDetail = New RelayCommand(AddressOf EditOpenDetail, AddressOf CanEditOpenDetail)
            Return _OnEditOpenDetail
        End Get
        Set(ByVal value As RelayCommand)
            _OnEditOpenDetail = value
            RaisePropertyChanged("OnEditOpenDetail")
        End Set
    End Property
    Private _OnEditOpenDetail As RelayCommand
#End Region

#Region "削除フラグをセットする"
    ''' <summary>
    ''' Applies the delete flag to all dependent UI state. A deleted row is unchecked and has its
    ''' send, time zone and edit controls locked. Restoring a row re-enables time zone and edit, and
    ''' re-enables the send box only for the None, OK and Comp buttons, then applies the Mark
    ''' override. IsSend is never set back to True, so an undeleted row stays unchecked.
    ''' </summary>
    Private Sub SetIsDelete()
        Try
            '削除フラグがTrueの時
            If _IsDelete = True Then
                IsSend = False
                IsSendEnabled = False
                TimeZoneIsEnabled = False
                IsEditBtnEnabled = False
            Else
                TimeZoneIsEnabled = True
                IsEditBtnEnabled = True

                '仮未入力（TmpErr）のチェック列は表示するがfalse
                Select Case _EditBtnType
                    ' Reserve, Unread and NG are not listed, so their IsSendEnabled keeps its
                    ' prior value. That value is False if the row had been deleted.
                    Case Structures.EditBtnType.None, Structures.EditBtnType.OK, Structures.EditBtnType.Comp
                        IsSendEnabled = True

                        Select Case _Mark
                            Case Structures.MarkDiv.Control
                                IsSendEnabled = False
                                IsSend = False

                            Case Structures.MarkDiv.Delete
                                IsSendEnabled = False
                                IsSend = False

                            Case Structures.MarkDiv.TmpErr
                                IsSendEnabled = False
                                IsSend = False

                        End Select
                End Select
            End If

            '削除フラグを設定された時にCalcNameとPatientNameの色セット
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            ' Both colour indexes are refreshed because the delete flag feeds GetForeColorIndex
            ' along with each name.
            SetUserForeColorIndex(_CalcName, _IsDelete)

        Catch ex As Exception
            ' エラーログ書き込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Errors are written to both logs and not rethrown, so the IsDelete setter still
            ' raises its notification even if the cascade above stopped partway.
            Log.AddErrLog(ex, "")
        End Try
    End Sub
#End Region

#Region "患者IDをセットする"
    Private Sub SetPatientForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        ' The result is assigned through the property rather than the field so the view is
        ' notified of the new colour.
        Me.PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub
#End Region

#Region "測定者IDをセットする"
    Private Sub SetUserForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        Me.UserForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub
#End Region

#Region "詳細ボタンの入力画面オープン"
    Private Function CanEditOpenDetail(ByVal parameter As Object) As Boolean
        ' The initial False is overwritten at once. The command can execute exactly when
        ' IsEditBtnEnabled is True.
        CanEditOpenDetail = False
        CanEditOpenDetail = Me.IsEditBtnEnabled
    End Function

    Private Sub EditOpenDetail()
        Try
            ' The wait cursor covers dialog construction and Load. It is cleared before ShowDialog
            ' so the modal dialog shows a normal cursor, and cleared again in Finally in case of
            ' an error.
            Mouse.OverrideCursor = Cursors.Wait

            '入力画面生成
            Dim dialog As New SetEditData

            '更新用にタイムゾーン名をセット
            Me.TimeZoneName = POCTCommon.SetTimeZoneName(Me.TimeZoneId)

            ' TimeZoneName was just refreshed from TimeZoneId, so the dialog receives a name that
            ' matches the code. All values are copied before Load is called.
            dialog.CalcId = Me.CalcId                           '測定者ID'
            dialog.CalcName = Me.CalcName                       '測定者名'
            dialog.PatientId = Me.PatientId                     '患者ID'
            dialog.PatientName = Me.PatientName                 '患者氏名'
            dialog.EditBtnType = Me.EditBtnType                 '仮入力フラグ'
            dialog.MeasUserAuthType = Me.MeasUserAuthType       'ユーザー権限'
            dialog.PatientAuthType = Me.PatientAuthType         '依頼患者権限'
            dialog.CalcDate = Me.CalcDate                       '測定年月日'
            dialog.CalcTime = Me.CalcTime                       '測定時間'
            dialog.TimeZoneId = Me.TimeZoneId                   'タイムゾーンID'
            dialog.TimeZoneName = Me.TimeZoneName               'タイムゾーン名'
            dialog.CalcGlucose = Me.CalcGlucose                 '測定血糖値'
            dialog.HLDiv = Me.HLDiv                             'H/Lフラグ'
            dialog.Mark = Me.Mark                               '測定区分'
            dialog.CauseId = Me.CauseId                         '対象原因コード'
            dialog.LotNo = Me.LotNo                             'ロットD'
            dialog.SerialNo = Me.SerialNo                       'オーダ連番'

            'ユーザーコントロール受け渡し用実行情報を読込み
            dialog.Load()

            Mouse.OverrideCursor = Nothing
            ' ShowDialog blocks until the dialog closes, and IsUpdate then tells whether its edits
            ' are accepted.
            dialog.ShowDialog()

            '入力内容を反映する
            If dialog.IsUpdate = True Then
                ' EditBtnType is copied first so its setter recalculates the send flags. The name
                ' setters that follow recompute the colour indexes with the current delete flag.
                Me.EditBtnType = dialog.EditBtnType
                Me.PatientId = dialog.PatientId
                Me.PatientName = dialog.PatientName
                Me.CalcId = dialog.CalcId
                Me.CalcName = dialog.CalcName
                Me.MeasUserAuthType = dialog.MeasUserAuthType
                Me.PatientAuthType = dialog.PatientAuthType
            Else
                ' On cancel, IDs and authority types stay as before. A name is taken from the
                ' dialog only when its ID still matches this row, so a name is never paired with a
                ' different ID.
                If Me.PatientId = dialog.PatientId Then
                    Me.PatientName = dialog.PatientName
                End If

                ' After either branch UpdateMeasUserFlg is set to True, so it marks every dialog
                ' that closed normally, whether or not the edits were accepted.
                If Me.CalcId = dialog.CalcId Then
                    Me.CalcName = dialog.CalcName
                End If
            End If

            '更新したので作成者時間を再取得する
            Me.UpdateMeasUserFlg = True
        Catch ex As Exception
            ' エラーログ書き込み
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.UI, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' An exception skips the UpdateMeasUserFlg assignment. It is logged and swallowed, so
            ' the row keeps whatever values were already written back.
            Log.AddErrLog(ex, "")
        Finally
            ' Clears the wait cursor even when setup, Load or the dialog throws.
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub
#End Region

End Class
