' Represents one measurement row of an order list as a bindable view model, and decides from its
' edit type, result mark and delete flag whether the row may be sent, edited or shown as deleted.
' The setters of IsSend, IsSendEnabled, EditBtnType and IsDelete cascade into one another, and
' each reads _Mark at the moment it runs. Mark therefore has to be set before them for the block
' on Control, Delete and TmpErr marks to take effect. The name, order number and delete setters
' recompute the ForeColor indexes that the list uses for its text. Double-clicking a row runs a
' command that copies the row into an OrderEditData dialog, copies edited fields back after it
' closes, and then raises UpdateMeasUserFlg.
Imports LogLib.LogWriter

''' <summary>
''' RaisePropertyChanged comes from ViewModel, and every notifying setter passes its own property
''' name as a literal string, so renaming a property means changing that string as well.
''' </summary>
Public Class OrderReserveCalcData
    Inherits ViewModel

#Region "プロパティ"
    ''' <summary>
    ''' クラス名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CLASS_NAME As String = "OrderReserveCalcData"

    ''' <summary>
    ''' （変更）チェックボックス(ON:true,OFF:false)
    ''' </summary>
    Private _IsSend As Boolean
    ''' <summary>
    ''' A requested True is overridden to False while _Mark is Control, Delete or TmpErr, but the
    ''' notification still fires, so a bound check box snaps back to unchecked.
    ''' </summary>
    Public Property IsSend() As Boolean
        Get
            Return _IsSend
        End Get
        Set(value As Boolean)
            _IsSend = value
            '2017/9/22 MOD START 仕様変更№31
            If _Mark = Structures.MarkDiv.Control OrElse
                _Mark = Structures.MarkDiv.Delete OrElse
                _Mark = Structures.MarkDiv.TmpErr Then
                '2017/9/22 MOD E N D 仕様変更№31
                _IsSend = False
            End If
            RaisePropertyChanged("IsSend")
        End Set
    End Property

    ''' <summary>
    ''' （変更）チェックボックス使用可(ON:true,OFF:false)
    ''' </summary>
    Private _IsSendEnabled As Boolean
    ''' <summary>
    ''' Like IsSend, a forbidden mark forces this to False, and it also clears IsSend through that
    ''' property so a disabled row is never left checked. Setting True on a normal mark leaves
    ''' IsSend as it was.
    ''' </summary>
    Public Property IsSendEnabled() As Boolean
        Get
            Return _IsSendEnabled
        End Get
        Set(value As Boolean)
            _IsSendEnabled = value

            '2017/9/22 MOD START 仕様変更№31
            If _Mark = Structures.MarkDiv.Control OrElse
                _Mark = Structures.MarkDiv.Delete OrElse
                _Mark = Structures.MarkDiv.TmpErr Then
                '2017/9/22 MOD E N D 仕様変更№31

                _IsSendEnabled = False
                IsSend = False
            End If
            RaisePropertyChanged("IsSendEnabled")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）患者ID
    ''' </summary>
    ''' <remarks></remarks>
    Private _PatientId As String
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(value As String)
            _PatientId = value
            RaisePropertyChanged("PatientId")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）機器管理番号
    ''' </summary>
    ''' <remarks></remarks>
    Private _SerialNo As String
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(value As String)
            _SerialNo = value
            RaisePropertyChanged("SerialNo")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）登録日時
    ''' </summary>
    ''' <remarks></remarks>
    Private _RegistDateTime As String
    Public Property RegistDateTime() As String
        Get
            Return _RegistDateTime
        End Get
        Set(value As String)
            _RegistDateTime = value
            RaisePropertyChanged("RegistDateTime")
        End Set
    End Property

    ''' <summary>
    ''' （表示）患者名
    ''' </summary>
    ''' <remarks></remarks>
    Private _PatientName As String
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(value As String)
            _PatientName = value
            ' The patient color is recomputed from the new name and the current _IsDelete through
            ' POCTCommon.GetForeColorIndex, so the name's color stays in step without a separate
            ' call.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            RaisePropertyChanged("PatientName")
        End Set
    End Property

    ''' <summary>
    ''' ListBox内アイテムForeColorインデックス（患者名）
    ''' </summary>
    ''' <remarks></remarks>
    Private _PatientForeColorIndex As Integer
    ''' <summary>
    ''' These ForeColor index properties are normally written by the Set…ForeColorIndex helpers, and
    ''' a value assigned from outside is overwritten the next time the name, order number or delete
    ''' flag changes.
    ''' </summary>
    Public Property PatientForeColorIndex() As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(value As Integer)
            _PatientForeColorIndex = value
            RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property

    ''' <summary>
    ''' ListBox内アイテムForeColorインデックス（測定者名）
    ''' </summary>
    ''' <remarks></remarks>
    Private _UserForeColorIndex As Integer
    Public Property UserForeColorIndex() As Integer
        Get
            Return _UserForeColorIndex
        End Get
        Set(value As Integer)
            _UserForeColorIndex = value
            RaisePropertyChanged("UserForeColorIndex")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）測定者ID
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcId As String
    Public Property CalcId() As String
        Get
            Return _CalcId
        End Get
        Set(value As String)
            _CalcId = value
            RaisePropertyChanged("CalcId")
        End Set
    End Property

    ''' <summary>
    ''' （表示）測定者名
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcName As String
    Public Property CalcName() As String
        Get
            Return _CalcName
        End Get
        Set(value As String)
            _CalcName = value
            ' Same pattern as PatientName: the measurer color is recomputed from the new name and
            ' the current delete flag.
            SetUserForeColorIndex(_CalcName, _IsDelete)
            RaisePropertyChanged("CalcName")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）削除用(ON:true,OFF:false)
    ''' </summary>
    Private _IsDelete As Boolean
    Public Property IsDelete() As Boolean
        Get
            Return _IsDelete
        End Get
        Set(value As Boolean)
            _IsDelete = value
            ' SetIsDelete runs before the notification, so listeners that see IsDelete change
            ' already find the send, time zone and edit flags and all four color indexes matching
            ' the new value.
            SetIsDelete()
            RaisePropertyChanged("IsDelete")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）エラー・Control・Delete(ON:true,OFF:false)
    ''' </summary>
    Private _IsAlert As Boolean
    Public Property IsAlert() As Boolean
        Get
            Return _IsAlert
        End Get
        Set(value As Boolean)
            _IsAlert = value
            RaisePropertyChanged("IsAlert")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）編集 - 選択削除時Error確認(ON:true,OFF:false)
    ''' </summary>
    Private _IsAlertDelete As Boolean
    Public Property IsAlertDelete() As Boolean
        Get
            Return _IsAlertDelete
        End Get
        Set(value As Boolean)
            _IsAlertDelete = value
            RaisePropertyChanged("IsAlertDelete")
        End Set
    End Property

    ''' <summary>
    ''' （非表示）登録 - データエラー拒否チェック（串刺し型データエラー項目確認メッセージ）
    ''' </summary>
    Private _IsAlertErrData As Boolean
    Public Property IsAlertErrData() As Boolean
        Get
            Return _IsAlertErrData
        End Get
        Set(value As Boolean)
            _IsAlertErrData = value
            RaisePropertyChanged("IsAlertErrData")
        End Set
    End Property

    ''' <summary>
    ''' （表示）アラートメッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Private _AlertMessage As String
    Public Property AlertMessage() As String
        Get
            Return _AlertMessage
        End Get
        Set(value As String)
            _AlertMessage = value
            RaisePropertyChanged("AlertMessage")
        End Set
    End Property

    ''' <summary>
    ''' 編集区分
    ''' </summary>
    ''' <remarks></remarks>
    Private _EditBtnType As Structures.EditBtnType
    Public Property EditBtnType() As Structures.EditBtnType
        Get
            Return _EditBtnType
        End Get
        Set(value As Structures.EditBtnType)
            _EditBtnType = value

            '測定結果なしのときは送信不可
            Select Case _EditBtnType
                ' Example: setting Comp on a row with a normal mark ends with IsSend and
                ' IsSendEnabled both True, but with Mark TmpErr both end False because each setter
                ' re-checks _Mark. Reserve, Unread and NG only clear IsSend and leave
                ' IsSendEnabled as it was.
                Case Structures.EditBtnType.Reserve,
                     Structures.EditBtnType.Unread,
                     Structures.EditBtnType.NG
                    IsSend = False

                Case Structures.EditBtnType.Comp,
                     Structures.EditBtnType.OrderNG
                    IsSend = True
                    IsSendEnabled = True

                ' Any other type, such as None or OK, enables the check box but keeps the current
                ' IsSend choice.
                Case Else
                    IsSendEnabled = True
            End Select
            RaisePropertyChanged("EditBtnType")

        End Set
    End Property

    ''' <summary>
    ''' （非表示）編集時OK(ON:true,OFF:false)
    ''' </summary>
    Private _IsEditBtnEnabled As Boolean
    Public Property IsEditBtnEnabled() As Boolean
        Get
            Return _IsEditBtnEnabled
        End Get
        Set(value As Boolean)
            _IsEditBtnEnabled = value
            RaisePropertyChanged("IsEditBtnEnabled")
        End Set
    End Property

    ''' <summary>
    ''' （表示）時間帯（新規）リスト
    ''' </summary>
    ''' <remarks></remarks>
    Private _TimeZoneList As New List(Of CombItem)
    ''' <summary>
    ''' Replacing the list does not reset TimeZoneListIndex or TimeZoneId, so the caller must set
    ''' the index again if the new list differs.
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

    ''' <summary>
    ''' （表示）時間帯（新規）リスト内インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Private _TimeZoneListIndex As Integer
    Public Property TimeZoneListIndex() As Integer
        Get
            Return _TimeZoneListIndex
        End Get
        Set(value As Integer)
            ' A missing list or a negative index, as a cleared selection gives, is ignored and the
            ' previous selection is kept. The index is also stored as the time zone code,
            ' converted to a string: index 2 gives TimeZoneId "2", so the list order has to match
            ' the codes. TimeZoneId raises no notification here.
            If Not _TimeZoneList Is Nothing AndAlso value > -1 Then
                _TimeZoneListIndex = value
                _TimeZoneId = value
                RaisePropertyChanged("TimeZoneListIndex")
            End If
        End Set
    End Property

    ''' <summary>
    ''' （非表示）時間帯使用可(ON:true,OFF:false)
    ''' </summary>
    Private _TimeZoneIsEnabled As Boolean
    Public Property TimeZoneIsEnabled() As Boolean
        Get
            Return _TimeZoneIsEnabled
        End Get
        Set(value As Boolean)
            _TimeZoneIsEnabled = value
            RaisePropertyChanged("TimeZoneIsEnabled")
        End Set
    End Property

    ''' <summary>
    ''' データエラー区分(ON:エラー,OFF:正常)
    ''' </summary>
    Private _IsErrData As Boolean
    Public Property IsErrData() As Boolean
        Get
            Return _IsErrData
        End Get
        Set(value As Boolean)
            _IsErrData = value
            RaisePropertyChanged("IsErrData")
        End Set
    End Property

    ''' <summary>
    ''' 測定開始日
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcDate As String
    ''' <summary>
    ''' This property and the following data fields through PatientAuthType raise no
    ''' PropertyChanged, so a bound view is not refreshed when they are assigned after binding.
    ''' </summary>
    Public Property CalcDate() As String
        Get
            Return _CalcDate
        End Get
        Set(value As String)
            _CalcDate = value
        End Set
    End Property

    ''' <summary>
    ''' 測定開始時間
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcTime As String
    Public Property CalcTime() As String
        Get
            Return _CalcTime
        End Get
        Set(value As String)
            _CalcTime = value
        End Set
    End Property

    ''' <summary>
    ''' 測定開始時刻（表示用）
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcDispTime As String
    Public Property CalcDispTime() As String
        Get
            Return _CalcDispTime
        End Get
        Set(value As String)
            _CalcDispTime = value
        End Set
    End Property

    ''' <summary>
    ''' グルコース値
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcGlucose As Integer
    Public Property CalcGlucose() As Integer
        Get
            Return _CalcGlucose
        End Get
        Set(value As Integer)
            _CalcGlucose = value
        End Set
    End Property

    ''' <summary>
    ''' 結果区分 可変
    ''' </summary>
    ''' <remarks></remarks>
    Private _Mark As Structures.MarkDiv
    ''' <summary>
    ''' Setting Mark does not re-evaluate IsSend or IsSendEnabled. The block on Control, Delete and
    ''' TmpErr only applies when one of those, EditBtnType or IsDelete is set afterwards.
    ''' </summary>
    Public Property Mark() As Structures.MarkDiv
        Get
            Return _Mark
        End Get
        Set(value As Structures.MarkDiv)
            _Mark = value
        End Set
    End Property

    ''' <summary>
    ''' 結果区分（表示）
    ''' </summary>
    ''' <remarks></remarks>
    Private _MarkDivName As String
    Public Property MarkDivName() As String
        Get
            Return _MarkDivName
        End Get
        Set(value As String)
            _MarkDivName = value
        End Set
    End Property

    ''' <summary>
    ''' 原因コード
    ''' </summary>
    Private _CauseId As String
    Public Property CauseId() As String
        Get
            Return _CauseId
        End Get
        Set(value As String)
            _CauseId = value
        End Set
    End Property

    ''' <summary>
    ''' 原因コード名
    ''' </summary>
    Private _CauseName As String
    Public Property CauseName() As String
        Get
            Return _CauseName
        End Get
        Set(value As String)
            _CauseName = value
        End Set
    End Property

    ''' <summary>
    ''' 上下限区分
    ''' </summary>
    Private _HLDiv As String
    Public Property HLDiv() As String
        Get
            Return _HLDiv
        End Get
        Set(value As String)
            _HLDiv = value
        End Set
    End Property

    ''' <summary>
    ''' 時間帯コード
    ''' </summary>
    Private _TimeZoneId As String
    ''' <summary>
    ''' TimeZoneListIndex also writes this field, and EditOpenDetail derives TimeZoneName from it
    ''' before opening the dialog.
    ''' </summary>
    Public Property TimeZoneId() As String
        Get
            Return _TimeZoneId
        End Get
        Set(value As String)
            _TimeZoneId = value
        End Set
    End Property

    ''' <summary>
    ''' 時間帯名
    ''' </summary>
    Private _TimeZoneName As String
    Public Property TimeZoneName() As String
        Get
            Return _TimeZoneName
        End Get
        Set(value As String)
            _TimeZoneName = value
        End Set
    End Property

    ''' <summary>
    ''' ロット番号
    ''' </summary>
    Private _LotNo As String
    Public Property LotNo() As String
        Get
            Return _LotNo
        End Get
        Set(value As String)
            _LotNo = value
        End Set
    End Property

    ''' <summary>
    ''' 測定識別連番
    ''' </summary>
    Private _CalcSeq As String
    Public Property CalcSeq() As String
        Get
            Return _CalcSeq
        End Get
        Set(value As String)
            _CalcSeq = value
        End Set
    End Property

    ''' <summary>
    ''' 測定者名(フラグ)
    ''' </summary>
    ''' <remarks></remarks>
    Private _MeasUserAuthType As String
    Public Property MeasUserAuthType() As String
        Get
            Return _MeasUserAuthType
        End Get
        Set(value As String)
            _MeasUserAuthType = value
        End Set
    End Property

    ''' <summary>
    ''' 患者名(フラグ)
    ''' </summary>
    Private _PatientAuthType As String
    Public Property PatientAuthType() As String
        Get
            Return _PatientAuthType
        End Get
        Set(value As String)
            _PatientAuthType = value
        End Set
    End Property

    ''' <summary>
    ''' （非表示）エラー型データエラー無視した項目(ON:true,OFF:false)
    ''' </summary>
    Private _IsDataHinkai As Boolean
    Public Property IsDataHinkai() As Boolean
        Get
            Return _IsDataHinkai
        End Get
        Set(value As Boolean)
            _IsDataHinkai = value
            RaisePropertyChanged("IsDataHinkai")
        End Set
    End Property

    ''' <summary>
    ''' 測定者更新判定フラグ
    ''' </summary>
    Private _UpdateMeasUserFlg As Boolean
    ''' <summary>
    ''' EditOpenDetail sets this to True after every dialog that completes without an exception, and
    ''' nothing in this class sets it back to False.
    ''' </summary>
    Public Property UpdateMeasUserFlg() As Boolean
        Get
            Return _UpdateMeasUserFlg
        End Get
        Set(value As Boolean)
            _UpdateMeasUserFlg = value
            RaisePropertyChanged("UpdateMeasUserFlg")
        End Set
    End Property

    ''' <summary>
    ''' ListBoxアイテムダブルクリック処理
    ''' </summary>
    Private _OnEditOpenDetail As RelayCommand
    Public Property OnEditOpenDetail() As RelayCommand
        Get
            ' Each read builds a new RelayCommand wired to EditOpenDetail with CanEditOpenDetail
            ' as its guard and overwrites the field, so a command assigned through the setter is
            ' replaced on the next read.
            _OnEditOpenDetail = New RelayCommand(AddressOf EditOpenDetail,
                                                 AddressOf CanEditOpenDetail)
            Return _OnEditOpenDetail
        End Get
        Set(value As RelayCommand)
            _OnEditOpenDetail = value
            RaisePropertyChanged("OnEditOpenDetail")
        End Set
    End Property

    ''' <summary>
    ''' バーコード指示ありアレルギー表示フラグ(表示:true 非表示:false)
    ''' </summary>
    Private _IsVisibleBarcodeId As Boolean
    Public Property IsVisibleBarcodeId() As Boolean
        Get
            Return _IsVisibleBarcodeId
        End Get
        Set(value As Boolean)
            _IsVisibleBarcodeId = value
            RaisePropertyChanged("IsVisibleBarcodeId")
        End Set
    End Property

    ''' <summary>
    ''' オーダ番号
    ''' </summary>
    Private _OrderNo As String
    Public Property OrderNo() As String
        Get
            Return _OrderNo
        End Get
        Set(value As String)
            _OrderNo = value
            ' The color is recomputed on every order number change even though it depends only on
            ' the delete flag and _IsExistsOrderNo, not on the number itself.
            SetOrderNoForeColorIndex(_IsDelete)
            RaisePropertyChanged("OrderNo")
        End Set
    End Property

    ''' <summary>
    ''' Backing flag read by SetOrderNoForeColorIndex to choose between the confirmed and
    ''' unconfirmed order number colors.
    ''' </summary>
    Private _IsExistsOrderNo As Boolean

    ''' <summary>
    ''' オーダーNo有り
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsExistsOrderNo() As Boolean
        Get
            Return _IsExistsOrderNo
        End Get
        Set(value As Boolean)

            _IsExistsOrderNo = value
            ' Changing this flag alone recolors the order number, even when OrderNo itself is
            ' unchanged.
            SetOrderNoForeColorIndex(_IsDelete)
            RaisePropertyChanged("IsExistsOrderNo")

        End Set
    End Property

    ''' <summary>
    ''' ListBox内アイテムForeColorインデックス（オーダーNo）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOrderNoForeColorIndex(prmIsDelete As Boolean)
        ' Delete takes priority: a deleted row gets 5 whether or not an order number exists.
        ' Otherwise the row gets 0 when the order number exists and 1 when it does not.
        If prmIsDelete Then
            OrderNoForeColorIndex = 5       '削除
        ElseIf _IsExistsOrderNo Then
            OrderNoForeColorIndex = 0       '確認済
        Else
            OrderNoForeColorIndex = 1       '未確認
        End If
    End Sub

    ''' <summary>
    ''' オーダー受信フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _OrderUnreadFlg As String

    ''' <summary>
    ''' Carried to the edit dialog and copied back either on update or when the order number is
    ''' unchanged, and never notified to the view.
    ''' </summary>
    Public Property OrderUnreadFlg() As String
        Get
            Return _OrderUnreadFlg
        End Get
        Set(value As String)
            _OrderUnreadFlg = value
        End Set
    End Property

    ''' <summary>
    ''' ListBox内アイテムForeColorインデックス（オーダーNo）
    ''' </summary>
    ''' <remarks></remarks>
    Private _OrderNoForeColorIndex As Integer
    Public Property OrderNoForeColorIndex() As Integer
        Get
            Return _OrderNoForeColorIndex
        End Get
        Set(value As Integer)
            _OrderNoForeColorIndex = value
            RaisePropertyChanged("OrderNoForeColorIndex")
        End Set

    End Property

    ''' <summary>
    ''' オーダー日時
    ''' </summary>
    Private _OrderDate As String
    Public Property OrderDate() As String
        Get
            Return _OrderDate
        End Get
        Set(value As String)
            _OrderDate = value
            RaisePropertyChanged("OrderDate")
        End Set
    End Property

    ''' <summary>
    ''' ListBox内アイテムForeColorインデックス（測定日）
    ''' </summary>
    ''' <remarks></remarks>
    Private _CalcDateForeColorIndex As Integer
    Public Property CalcDateForeColorIndex() As Integer
        Get
            Return _CalcDateForeColorIndex
        End Get
        Set(value As Integer)
            _CalcDateForeColorIndex = value
            RaisePropertyChanged("CalcDateForeColorIndex")
        End Set
    End Property

    ''' <summary>
    ''' 編集 - オーダー番号重複アラート表示済
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsAlertSameOrder() As Boolean = False

    ''' <summary>
    ''' 編集 - オーダーを削除対象にチェックが入っている
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsSameOrderDelete() As Boolean

#End Region

#Region "メソッド"

    ''' <summary>
    ''' （非表示）削除用(ON:true,OFF:false)設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetIsDelete()
        Try
            ' Deleting turns off sending, time zone selection and editing together, and
            ' CanEditOpenDetail reads IsEditBtnEnabled, so a deleted row cannot be double-clicked
            ' open.
            If Me._IsDelete Then

                '削除対象時
                IsSend = False
                ' IsSend is cleared explicitly first, because IsSendEnabled's own setter clears it
                ' only for forbidden marks.
                IsSendEnabled = False
                TimeZoneIsEnabled = False
                IsEditBtnEnabled = False
            Else
                ' Un-deleting re-enables time zone and editing but never sets IsSend back, so a
                ' check that was cleared when the row was deleted stays cleared.
                TimeZoneIsEnabled = True
                IsEditBtnEnabled = True

                '011変更
                Select Case _EditBtnType
                    ' Only these edit types re-enable sending, so for Reserve, Unread and NG
                    ' IsSendEnabled keeps whatever value it had. Example: un-deleting an OK row
                    ' whose mark is TmpErr first sets IsSendEnabled True, and the inner Select
                    ' then forces it and IsSend back to False.
                    Case Structures.EditBtnType.None, Structures.EditBtnType.OK, Structures.EditBtnType.OrderNG, Structures.EditBtnType.Comp
                        IsSendEnabled = True
                        Select Case _Mark
                            Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                                IsSendEnabled = False
                                IsSend = False
                        End Select
                End Select
            End If

            ' The colors are refreshed in both branches, so name, date and order number switch
            ' between index 5 and their normal index in one step.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            SetUserForeColorIndex(_CalcName, _IsDelete)
            SetDateForeColorIndex(_IsDelete)
            SetOrderNoForeColorIndex(_IsDelete)

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the IsDelete setter still raises its
            ' notification even if this method stopped part way.
            WriteActionLog(OccuerdPointID.MethodCatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 患者名前景色インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPatientForeColorIndex(prmName As String, prmIsDelete As Boolean)
        ' The result depends only on the name and flag passed in, and callers pass the current
        ' backing fields.
        PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    ''' <summary>
    ''' 測定者名前景色インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetUserForeColorIndex(prmName As String, prmIsDelete As Boolean)
        UserForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    ''' <summary>
    ''' 測定日時の背景色インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDateForeColorIndex(prmIsDelete As Boolean)
        ' Resetting to 0 first lets un-deleting a row return the date to its normal index.
        CalcDateForeColorIndex = 0
        If prmIsDelete Then
            '削除対象の場合測定者名を灰色
            CalcDateForeColorIndex = 5
        End If
    End Sub

    ''' <summary>
    ''' ListBoxアイテムダブルクリックの有効チェック
    ''' </summary>
    ''' <param name="parameter">Command[True:有効,False:無効]</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanEditOpenDetail(ByVal parameter As Object) As Boolean
        Dim ret As Boolean
        ' Double-click is allowed only while the edit button is enabled, which SetIsDelete turns
        ' off for deleted rows.
        ret = IsEditBtnEnabled

        Return ret
    End Function
    ''' <summary>
    ''' ListBoxアイテムダブルクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditOpenDetail()
        ' TimeZoneName is recalculated from TimeZoneId before the copy, so this row's own
        ' TimeZoneName is overwritten even if the dialog is then cancelled.
        Try
            'データクラス初期化
            Dim editData = New OrderEditData()
            '時間帯名
            TimeZoneName = POCTCommon.SetTimeZoneName(TimeZoneId)
            'データセット()
            editData.OrderNo = Me.OrderNo                          '依頼番号
            editData.OrderDate = Me.OrderDate                      'オーダー日付
            editData.IsExistsOrderNo = Me.IsExistsOrderNo          'オーダー番号有り
            editData.CalcId = Me.CalcId                            '測定者ID
            editData.CalcName = Me.CalcName                        '測定者名
            editData.PatientId = Me.PatientId                      '患者ID
            editData.PatientName = Me.PatientName                  '患者名
            editData.EditBtnType = Me.EditBtnType                  '編集区分
            editData.OrderUnreadFlg = Me.OrderUnreadFlg            'オーダー受信フラグ
            editData.MeasUserAuthType = Me.MeasUserAuthType        '測定者権限タイプ ''' 2015.05.28 取込機能追加対応
            '同時コピー用パラメータ設定 2016.12.05 ST コピー同時対応 ADD START
            editData.CalcDate = CalcDate           '0:測定開始日
            editData.CalcTime = CalcTime           '1:測定開始時間
            editData.TimeZoneId = TimeZoneId       '2:時間帯コード
            editData.TimeZoneName = TimeZoneName   '3:時間帯名
            editData.CalcGlucose = CalcGlucose      '5:グルコース値_GE
            '項目上下限チェック用パラメータ設定
            editData.HLDiv = HLDiv                 '16.上下限区分
            '2017/3/6 串刺し対応 戻し時にデータ変更扱いとなる対策 ADD START
            editData.Mark = Mark                  '16.結果区分
            editData.CauseId = CauseId             '18.原因コード
            '2017/3/6 串刺し対応 戻し時にデータ変更扱いとなる対策 ADD E N D
            'ロット情報をコピー
            editData.LotNo = LotNo               'ロット番号
            editData.SerialNo = SerialNo         'シリアル番号
            ' Load runs after every field is copied, so it sees the row's values. ShowDialog
            ' blocks until the dialog closes, and the code below then reads the dialog's resulting
            ' state.
            editData.Load()
            editData.ShowDialog()

            ' On update, EditBtnType is copied first. Its setter resets IsSend and IsSendEnabled
            ' before the identity fields change. IsExistsOrderNo comes back with the order number,
            ' so the row is saved under the order chosen in the dialog. Mark, CauseId, the date and time, glucose and lot
            ' values are not copied back.
            If editData.IsUpdate Then
                '更新ありの時は、初期化して新規登録
                EditBtnType = editData.EditBtnType         '編集区分
                ' Setting PatientName and CalcName after their IDs also recolors both names, using
                ' the row's current delete flag.
                PatientId = editData.PatientId             '患者ID
                PatientName = editData.PatientName         '患者名
                CalcId = editData.CalcId                   '測定者ID
                CalcName = editData.CalcName               '測定者名
                ' This setter and OrderNo's both recompute the order number color, and the later
                ' call sees the new _IsExistsOrderNo, so the final color matches the dialog's
                ' result.
                IsExistsOrderNo = editData.IsExistsOrderNo
                OrderNo = editData.OrderNo                 'オーダー番号
                OrderUnreadFlg = editData.OrderUnreadFlg   'オーダー受信フラグ
                OrderDate = editData.OrderDate             'オーダー日時
                MeasUserAuthType = editData.MeasUserAuthType ''' 2015.05.28 取込機能追加対応  '測定者権限タイプ
            Else
                ''' <summary>
                ''' 更新前後比較して患者名、測定者名が変わっていれば更新する
                ''' </summary>
                ''' <remarks></remarks>
                If Me.PatientId = editData.PatientId Then
                    ' Without an update, a name is taken only when the ID is unchanged. If the
                    ' dialog returned a different patient ID, the row keeps both its old ID and
                    ' its old name.
                    PatientName = editData.PatientName         '患者名
                End If
                ' The same rule applies to the measurer: a changed CalcId without IsUpdate leaves
                ' CalcId and CalcName untouched.
                If Me.CalcId = editData.CalcId Then
                    CalcName = editData.CalcName               '測定者名
                End If

                ' The order receive flag and order date are refreshed only for the same order
                ' number. Whatever branch runs, UpdateMeasUserFlg is then raised.
                If Me.OrderNo = editData.OrderNo Then
                    OrderUnreadFlg = editData.OrderUnreadFlg
                    OrderDate = editData.OrderDate             'オーダー日時
                End If
            End If
            '最新になったユーザー、患者情報を読込める様にフラグを立てる
            UpdateMeasUserFlg = True

        Catch ex As Exception
            ' An exception skips the copy-back and the UpdateMeasUserFlg flag; it is logged and
            ' not rethrown to the command.
            WriteActionLog(OccuerdPointID.MethodCatchException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        Finally
            ' Clears any override cursor in every outcome, success or exception, so a cursor set
            ' elsewhere before the double-click does not stay after the dialog.
            System.Windows.Input.Mouse.OverrideCursor = Nothing
        End Try

    End Sub

#End Region

End Class
