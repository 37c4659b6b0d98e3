' Holds one blood glucose measurement row for data binding and keeps its on-screen state
' consistent. The send check, its enabled state, the edit and time-zone controls and four
' foreground colour indices are recomputed from the mark, the edit-button type and the deletion
' flag whenever those setters run. The Mark setter itself triggers nothing, so the mark must be
' assigned before EditBtnType, IsSend, IsSendEnabled or IsDelete for its blocking to apply.
' Setting IsDelete drives SetIsDelelte, which rebuilds the flags and colours together. The edit
' command opens a modal OrderEditData dialog seeded from this row and copies its results back
' through the same notifying setters.
Imports System.Collections.Generic
Imports System.Windows.Input

Imports LogLib

''' <summary>
''' 試薬Mapデータ(OrderCalcデータ)
''' </summary>
''' <remarks></remarks>
Public Class OrderCalcData
    Inherits ViewModel

    ''' <summary>
    ''' Class name written into the action log when a method or command handler catches an
    ''' exception.
    ''' </summary>
    Private Const CLASS_NAME As String = "OrderCalcData"


    ''' <summary>
    ''' Backing field for the send check; besides this property's setter, the IsSendEnabled setter
    ''' also clears it directly when the mark blocks sending.
    ''' </summary>
    Private _IsSend As Boolean
    ''' <summary>送信チェック</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSend() As Boolean
        Get
            Return _IsSend

        End Get
        Set(ByVal value As Boolean)
            _IsSend = value
            ' A row marked Control, Delete or TmpErr can't be flagged for sending whatever value
            ' is passed in; for example, setting True on a Delete-marked row leaves False. The
            ' check reads _Mark as it is now, so a mark assigned later does not undo an earlier
            ' True.
            Select Case _Mark
                Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                    _IsSend = False
            End Select
            RaisePropertyChanged("IsSend")
        End Set
    End Property

    Private _IsSendEnabled As Boolean
    Public Property IsSendEnabled() As Boolean
        Get
            Return _IsSendEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsSendEnabled = value
            ' Same mark rule as IsSend: a blocking mark disables the check and also clears the
            ' send flag, writing the field directly rather than through IsSend.
            Select Case _Mark
                Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                    _IsSendEnabled = False
                    _IsSend = False
            End Select
            RaisePropertyChanged("IsSendEnabled")
        End Set
    End Property

    Private _PatientId As String
    ''' <summary>患者ID</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(ByVal value As String)
            _PatientId = value
            RaisePropertyChanged("PatientId")
        End Set
    End Property

    Private _PatientName As String
    ''' <summary>患者名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(ByVal value As String)
            _PatientName = value
            ' The patient name colour depends on the name and the current deletion state, so it is
            ' recomputed on every name change; a later IsDelete change recomputes it again through
            ' SetIsDelelte.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            RaisePropertyChanged("PatientName")
        End Set
    End Property

    Private _PatientForeColorIndex As Integer
    ''' <summary>前景色インデックス(患者名)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientForeColorIndex() As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _PatientForeColorIndex = value
            RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property

    Private _UserForeColorIndex As Integer
    ''' <summary>前景色インデックス(測定者)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserForeColorIndex() As Integer
        Get
            Return _UserForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _UserForeColorIndex = value
            RaisePropertyChanged("UserForeColorIndex")
        End Set
    End Property

    Private _CalcDateForeColorIndex As Integer
    ''' <summary>前景色インデックス(測定日時)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcDateForeColorIndex() As Integer
        Get
            Return _CalcDateForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _CalcDateForeColorIndex = value
            RaisePropertyChanged("CalcDateForeColorIndex")
        End Set
    End Property

    Private _CalcId As String
    ''' <summary>測定者ID</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcId() As String
        Get
            Return _CalcId
        End Get
        Set(ByVal value As String)
            _CalcId = value
            RaisePropertyChanged("CalcId")
        End Set
    End Property

    Private _CalcName As String
    ''' <summary>測定者名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcName() As String
        Get
            Return _CalcName
        End Get
        Set(ByVal value As String)
            _CalcName = value
            ' Recomputes the measurer colour the same way PatientName does for the patient.
            SetUserForeColorIndex(_CalcName, _IsDelete)
            RaisePropertyChanged("CalcName")
        End Set
    End Property

    ''' <summary>True:削除</summary>
    ''' <remarks></remarks>
    Private _IsDelete As Boolean
    ''' <summary>
    ''' SetIsDelelte runs before the IsDelete notification goes out, so the send, time-zone and
    ''' edit-button states and all four colour indices already match the new deletion state when
    ''' listeners hear of it.
    ''' </summary>
    Public Property IsDelete() As Boolean
        Get
            Return _IsDelete
        End Get
        Set(ByVal value As Boolean)
            _IsDelete = value
            SetIsDelelte()
            RaisePropertyChanged("IsDelete")
        End Set
    End Property

    ''' <summary>
    ''' Read by SetDateForeColorIndex to choose between date colours 0 and 1; changing it alone does
    ''' not recompute that colour, which is only recomputed when IsDelete is set.
    ''' </summary>
    Private _IsDeleteEnabled As Boolean
    Public Property IsDeleteEnabled() As Boolean
        Get
            Return _IsDeleteEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsDeleteEnabled = value
            RaisePropertyChanged("IsDeleteEnabled")
        End Set
    End Property

    Private _IsAlert As Boolean
    ''' <summary>警告</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsAlert() As Boolean
        Get
            Return _IsAlert
        End Get
        Set(ByVal value As Boolean)
            _IsAlert = value
            RaisePropertyChanged("IsAlert")
        End Set
    End Property

    Private _IsAlertDelete As Boolean
    Public Property IsAlertDelete() As Boolean
        Get
            Return _IsAlertDelete
        End Get
        Set(ByVal value As Boolean)
            _IsAlertDelete = value
            RaisePropertyChanged("IsAlertDelete")
        End Set
    End Property

    Private _IsAlertErrData As Boolean
    Public Property IsAlertErrData() As Boolean
        Get
            Return _IsAlertErrData
        End Get
        Set(ByVal value As Boolean)
            _IsAlertErrData = value
            RaisePropertyChanged("IsAlertErrData")
        End Set
    End Property

    Private _AlertMessage As String
    Public Property AlertMessage() As String
        Get
            Return _AlertMessage
        End Get
        Set(ByVal value As String)
            _AlertMessage = value
            RaisePropertyChanged("AlertMessage")
        End Set
    End Property


    Private _EditBtnType As Structures.EditBtnType
    ''' <summary>EditBtnType</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EditBtnType() As Structures.EditBtnType
        Get
            Return _EditBtnType
        End Get
        Set(ByVal value As Structures.EditBtnType)
            _EditBtnType = value
            ' Each edit-button type sets the send flags, and the mark rule in those setters is
            ' then applied. Reserve, Unread and NG clear the send check but leave its enabled
            ' state as it was. OrderNG and Comp check and enable it. Any other type only enables
            ' it and leaves the check unchanged. For example, Comp on a Control-marked row still
            ' ends with both False.
            Select Case _EditBtnType
                Case Structures.EditBtnType.Reserve, Structures.EditBtnType.Unread, Structures.EditBtnType.NG
                    IsSend = False
                Case Structures.EditBtnType.OrderNG, Structures.EditBtnType.Comp
                    IsSend = True
                    IsSendEnabled = True
                Case Else
                    IsSendEnabled = True
            End Select
            RaisePropertyChanged("EditBtnType")
        End Set
    End Property

    ''' <summary>
    ''' Also gates the edit command through CanEditOpenDetail; SetIsDelelte clears it for deleted
    ''' rows and sets it for live ones.
    ''' </summary>
    Private _IsEditBtnEnabled As Boolean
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
    ''' Items for the time-zone selector; it starts as an empty list rather than Nothing, so
    ''' TimeZoneListIndex accepts indexes even before real items are assigned.
    ''' </summary>
    Private _TimeZoneList As New List(Of CombItem)
    Public Property TimeZoneList() As List(Of CombItem)
        Get
            Return _TimeZoneList
        End Get
        Set(ByVal value As List(Of CombItem))
            _TimeZoneList = value
            RaisePropertyChanged("TimeZoneList")
        End Set
    End Property

    Private _TimeZoneListIndex As Integer
    Public Property TimeZoneListIndex() As Integer
        Get
            Return _TimeZoneListIndex
        End Get
        Set(ByVal value As Integer)
            ' A negative index, such as -1 when a selector has no selection, is ignored, as is any
            ' index while the list is Nothing, so the previous choice survives.
            If _TimeZoneList IsNot Nothing Then
                If value > -1 Then
                    _TimeZoneListIndex = value
                    ' The list position itself becomes the time-zone ID in text form, so index 2
                    ' gives TimeZoneId "2"; the order of the list must therefore line up with the
                    ' IDs. TimeZoneId raises no notification of its own.
                    _TimeZoneId = value
                    RaisePropertyChanged("TimeZoneListIndex")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set True for live rows and False for deleted ones by SetIsDelelte.
    ''' </summary>
    Private _TimeZoneIsEnabled As Boolean
    Public Property TimeZoneIsEnabled() As Boolean
        Get
            Return _TimeZoneIsEnabled
        End Get
        Set(ByVal value As Boolean)
            _TimeZoneIsEnabled = value
            RaisePropertyChanged("TimeZoneIsEnabled")
        End Set
    End Property

    Private _IsErrData As Boolean
    Public Property IsErrData() As Boolean
        Get
            Return _IsErrData
        End Get
        Set(ByVal value As Boolean)
            _IsErrData = value
            RaisePropertyChanged("IsErrData")
        End Set
    End Property

    ''' <summary>
    ''' CalcDate and the plain properties after it, down to PatientAuthType, do not call
    ''' RaisePropertyChanged, so a bound view keeps showing whatever they held when it last read
    ''' them.
    ''' </summary>
    Private _CalcDate As String
    ''' <summary>測定日付</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcDate() As String
        Get
            Return _CalcDate
        End Get
        Set(ByVal value As String)
            _CalcDate = value
        End Set
    End Property

    Private _CalcTime As String
    ''' <summary>測定時間(秒を含む)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcTime() As String
        Get
            Return _CalcTime
        End Get
        Set(ByVal value As String)
            _CalcTime = value
        End Set
    End Property

    Private _CalcDispTime As String
    ''' <summary>測定時間(表示用:HH:mm)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcDispTime() As String
        Get
            Return _CalcDispTime
        End Get
        Set(ByVal value As String)
            _CalcDispTime = value
        End Set
    End Property

    Private _CalcGlucose As Integer
    ''' <summary>血糖値</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcGlucose() As Integer
        Get
            Return _CalcGlucose
        End Get
        Set(ByVal value As Integer)
            _CalcGlucose = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the mark does not re-run the send rules; IsSend, IsSendEnabled, EditBtnType and
    ''' IsDelete read it only when they themselves are set, so assign it first.
    ''' </summary>
    Private _Mark As Structures.MarkDiv
    ''' <summary>マーク区分</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Mark() As Structures.MarkDiv
        Get
            Return _Mark
        End Get
        Set(ByVal value As Structures.MarkDiv)
            _Mark = value
        End Set
    End Property

    Private _MarkDivName As String
    ''' <summary>マーク区分名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MarkDivName() As String
        Get
            Return _MarkDivName
        End Get
        Set(ByVal value As String)
            _MarkDivName = value
        End Set
    End Property

    Private _CauseId As String
    ''' <summary>原因ID</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CauseId() As String
        Get
            Return _CauseId
        End Get
        Set(ByVal value As String)
            _CauseId = value
        End Set
    End Property

    Private _CauseName As String
    ''' <summary>原因名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CauseName() As String
        Get
            Return _CauseName
        End Get
        Set(ByVal value As String)
            _CauseName = value
        End Set
    End Property

    Private _HLDiv As String
    ''' <summary>H/L区分</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HLDiv() As String
        Get
            Return _HLDiv
        End Get
        Set(ByVal value As String)
            _HLDiv = value
        End Set
    End Property

    ''' <summary>
    ''' Written both here and by TimeZoneListIndex; ShowOrderEditData turns it into TimeZoneName
    ''' before opening the editor.
    ''' </summary>
    Private _TimeZoneId As String
    ''' <summary>時間帯区分ID</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeZoneId() As String
        Get
            Return _TimeZoneId
        End Get
        Set(ByVal value As String)
            _TimeZoneId = value
        End Set
    End Property

    Private _TimeZoneName As String
    ''' <summary>時間帯区分名</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeZoneName() As String
        Get
            Return _TimeZoneName
        End Get
        Set(ByVal value As String)
            _TimeZoneName = value
        End Set
    End Property

    Private _LotNo As String
    ''' <summary>ロットNo</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LotNo() As String
        Get
            Return _LotNo
        End Get
        Set(ByVal value As String)
            _LotNo = value
        End Set
    End Property

    Private _CalcSeq As String
    ''' <summary>測定SEQ</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcSeq() As String
        Get
            Return _CalcSeq
        End Get
        Set(ByVal value As String)
            _CalcSeq = value
        End Set
    End Property

    Private _SerialNo As String
    ''' <summary>測定機器No</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(ByVal value As String)
            _SerialNo = value
        End Set
    End Property

    Private _MeasUserAuthType As String
    Public Property MeasUserAuthType() As String
        Get
            Return _MeasUserAuthType
        End Get
        Set(ByVal value As String)
            _MeasUserAuthType = value
        End Set
    End Property

    Private _PatientAuthType As String
    Public Property PatientAuthType() As String
        Get
            Return _PatientAuthType
        End Get
        Set(ByVal value As String)
            _PatientAuthType = value
        End Set
    End Property

    ''' <summary>
    ''' Set True after every edit dialog closes, whether or not anything was saved, and raises a
    ''' change notification each time it is set.
    ''' </summary>
    Private _UpdateMeasUserFlg As Boolean
    Public Property UpdateMeasUserFlg() As Boolean
        Get
            Return _UpdateMeasUserFlg
        End Get
        Set(ByVal value As Boolean)
            _UpdateMeasUserFlg = value
            RaisePropertyChanged("UpdateMeasUserFlg")
        End Set
    End Property


    Private _OrderNo As String
    ''' <summary>オーダーNo</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderNo() As String
        Get
            Return _OrderNo
        End Get
        Set(ByVal value As String)
            _OrderNo = value
            ' The order number colour depends on the deletion flag and on whether the order number
            ' exists, so both this setter and the IsExistsOrderNo setter recompute it.
            SetOrderNoForeColorIndex(_IsDelete)
            RaisePropertyChanged("OrderNo")
        End Set
    End Property

    Private _IsExistsOrderNo As Boolean
    Public Property IsExistsOrderNo() As Boolean
        Get
            Return _IsExistsOrderNo
        End Get
        Set(ByVal value As Boolean)
            _IsExistsOrderNo = value
            SetOrderNoForeColorIndex(_IsDelete)
            RaisePropertyChanged("IsExistsOrderNo")
        End Set
    End Property
    ''' <summary>
    ''' Deletion is checked first: a deleted row gets 5 whatever IsExistsOrderNo says; otherwise an
    ''' existing order gets 0 and a missing one gets 1. The index is assigned through
    ''' OrderNoForeColorIndex so the change is raised.
    ''' </summary>
    Private Sub SetOrderNoForeColorIndex(ByVal prmIsDelete As Boolean)
        If prmIsDelete Then
            ''削除の場合
            Me.OrderNoForeColorIndex = 5
        ElseIf Me._IsExistsOrderNo = True Then
            Me.OrderNoForeColorIndex = 0
        Else
            Me.OrderNoForeColorIndex = 1
        End If

    End Sub

    Private _OrderUnreadFlg As String
    Public Property OrderUnreadFlg() As String
        Get
            Return _OrderUnreadFlg
        End Get
        Set(ByVal value As String)
            _OrderUnreadFlg = value
        End Set
    End Property

    Private _OrderNoForeColorIndex As Integer
    ''' <summary>前景色インデックス(オーダーNo)</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderNoForeColorIndex() As Integer
        Get
            Return _OrderNoForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _OrderNoForeColorIndex = value
            RaisePropertyChanged("OrderNoForeColorIndex")
        End Set
    End Property

    Private _OrderDate As String
    ''' <summary>オーダー情報取得日付</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderDate() As String
        Get
            Return _OrderDate
        End Get
        Set(ByVal value As String)
            _OrderDate = value
            RaisePropertyChanged("OrderDate")
        End Set
    End Property

    ''' <summary>
    ''' Starts False and, like the plain properties above, raises no change notification.
    ''' </summary>
    Private _IsAlertSameOrder As Boolean = False
    ''' <summary>既に同じOrderNoが登録済</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsAlertSameOrder() As Boolean
        Get
            Return _IsAlertSameOrder
        End Get
        Set(ByVal value As Boolean)
            _IsAlertSameOrder = value
        End Set
    End Property


#Region "メソード"

    ''' <summary>
    ''' Recomputes control states and colours from _IsDelete, _EditBtnType and _Mark. A deleted row
    ''' has sending, time zone and edit button all disabled. A live row enables the time zone and
    ''' edit button; for the listed edit-button types it turns sending on, after which the mark may
    ''' turn it off again, while other types such as Reserve, Unread and NG keep the send flags they
    ''' already had. An exception is logged and swallowed, so colours after the failing step are
    ''' left as they were.
    ''' </summary>
    Private Sub SetIsDelelte()
        Try

            If _IsDelete Then
                ''削除の場合
                Me.IsSend = False
                Me.IsSendEnabled = False
                Me.TimeZoneIsEnabled = False
                Me.IsEditBtnEnabled = False
            Else
                '活性
                Me.TimeZoneIsEnabled = True
                Me.IsEditBtnEnabled = True

                Select Case _EditBtnType
                    Case Structures.EditBtnType.None, Structures.EditBtnType.OK, Structures.EditBtnType.OrderNG, Structures.EditBtnType.UnreadOK, Structures.EditBtnType.Comp
                        Me.IsSend = True
                        Me.IsSendEnabled = True

                        ' Control, Delete and TmpErr marks switch sending back off after it was
                        ' turned on above; for example, an OK row marked TmpErr ends with IsSend
                        ' and IsSendEnabled both False. The Exit Select leaves only this inner
                        ' Select.
                        Select Case _Mark
                            Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                                Me.IsSendEnabled = False
                                Me.IsSend = False
                                Exit Select

                        End Select
                End Select

            End If

            ' Colours are recomputed after the flags so they reflect the final deletion state;
            ' this runs for deleted and live rows alike.
            SetPatientForeColorIndex(_PatientName, _IsDelete)
            SetUserForeColorIndex(_CalcName, _IsDelete)
            SetDateForeColorIndex(_IsDelete)
            SetOrderNoForeColorIndex(_IsDelete)
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The patient colour index comes from POCTCommon.GetForeColorIndex given the name and the
    ''' deletion flag, and is assigned through the property so the change is raised.
    ''' </summary>
    Private Sub SetPatientForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    Private Sub SetUserForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean)
        UserForeColorIndex = POCTCommon.GetForeColorIndex(prmName, prmIsDelete)
    End Sub

    ''' <summary>
    ''' 前景色インデックス(測定日時)の取得
    ''' </summary>
    ''' <param name="prmIsDelete"></param>
    ''' <remarks></remarks>
    Private Sub SetDateForeColorIndex(ByVal prmIsDelete As Boolean)
        ' The base date colour is 0 when deletion is allowed and 1 when it is not; a deleted row
        ' then overrides it with 5. For example, IsDeleteEnabled False with IsDelete True ends at
        ' 5, while False with False ends at 1.
        If Me._IsDeleteEnabled Then
            Me.CalcDateForeColorIndex = 0
        Else
            Me.CalcDateForeColorIndex = 1
        End If

        If prmIsDelete Then
            Me.CalcDateForeColorIndex = 5
        End If


    End Sub

#End Region

#Region "コマンドバインダ"

    Private _OnEditOpenDetail As RelayCommand
    Public Property OnEditOpenDetail() As RelayCommand
        Get
            ' The getter builds a fresh RelayCommand on every read, tying execution to
            ' EditOpenDetail and availability to CanEditOpenDetail, so a value given to the setter
            ' is replaced on the next read.
            _OnEditOpenDetail = New RelayCommand(AddressOf EditOpenDetail, AddressOf CanEditOpenDetail)
            Return _OnEditOpenDetail
        End Get
        Set(ByVal value As RelayCommand)
            _OnEditOpenDetail = value
            RaisePropertyChanged("OnEditOpenDetail")
        End Set
    End Property
    ''' <summary>
    ''' The command can run only while IsEditBtnEnabled is True.
    ''' </summary>
    Private Function CanEditOpenDetail(ByVal parameter As Object) As Boolean
        Dim launched As Boolean = False
        launched = IsEditBtnEnabled
        Return launched
    End Function
    Private Sub EditOpenDetail()

        Try
            ' The wait cursor is shown while the editor runs; Finally restores the normal cursor
            ' even if the editor throws, and errors are logged rather than passed to the caller.
            Mouse.OverrideCursor = Cursors.Wait
            ShowOrderEditData()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Form_ApplicationException, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex)
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub

    ''' <summary>編集ボタンの押下処理</summary>
    Private Sub ShowOrderEditData()

        Dim frm As New OrderEditData

        ' TimeZoneName is refreshed from the current TimeZoneId by POCTCommon.SetTimeZoneName, so
        ' the editor receives a name that matches the current selection.
        TimeZoneName = POCTCommon.SetTimeZoneName(TimeZoneId)

        ' Every field is copied into the editor before Load and ShowDialog run.
        frm.OrderNo = OrderNo                               'オーダーNo
        frm.OrderDate = OrderDate                           'オーダー情報取得日付
        frm.IsExistsOrderNo = IsExistsOrderNo
        frm.CalcId = CalcId                                 '測定者ID
        frm.CalcName = CalcName                             '測定者名
        frm.PatientId = PatientId                           '患者ID
        frm.PatientName = PatientName                       '患者名
        frm.EditBtnType = EditBtnType                       '区分(編集ボタン種別)
        frm.OrderUnreadFlg = OrderUnreadFlg                 '未読フラグ
        frm.MeasUserAuthType = MeasUserAuthType             '測定者権限Type
        frm.CalcDate = CalcDate                             '測定日付
        frm.CalcTime = CalcTime                             '測定時間(秒を含む)
        frm.TimeZoneId = TimeZoneId                         '時間帯区分ID
        frm.TimeZoneName = TimeZoneName                       '時間帯区分名
        frm.CalcGlucose = CalcGlucose                       '血糖値
        frm.HLDiv = HLDiv
        frm.Mark = Mark
        frm.CauseId = CauseId
        frm.LotNo = LotNo                                   'ロットNo
        frm.SerialNo = SerialNo

        frm.Load()
        ' ShowDialog blocks until the editor closes, so the checks below see its final values.
        frm.ShowDialog()

        If frm.IsUpdate Then

            ' On a saved edit, EditBtnType is applied first so its send rules run before the rest
            ' is copied back. Each name setter recomputes its own colour, and IsExistsOrderNo and
            ' OrderNo each recompute the order number colour.
            EditBtnType = frm.EditBtnType
            PatientId = frm.PatientId
            PatientName = frm.PatientName
            CalcId = frm.CalcId
            CalcName = frm.CalcName
            IsExistsOrderNo = frm.IsExistsOrderNo
            OrderNo = frm.OrderNo
            OrderUnreadFlg = frm.OrderUnreadFlg
            OrderDate = frm.OrderDate
            MeasUserAuthType = frm.MeasUserAuthType

        Else

            ' Without a save, only display data is taken from the editor, and only where the key
            ' still matches this row: the patient name when the patient ID is unchanged, the
            ' measurer name when the measurer ID is unchanged, and the unread flag and order date
            ' when the order number is unchanged.
            If PatientId = frm.PatientId Then
                PatientName = frm.PatientName
            End If
            '測定者(患者ID,測定者ID)
            If CalcId = frm.CalcId Then
                CalcName = frm.CalcName
            End If
            'オーダーNo
            If OrderNo = frm.OrderNo Then
                OrderUnreadFlg = frm.OrderUnreadFlg
                OrderDate = frm.OrderDate
            End If
        End If
        ' Set for every closed dialog, saved or not.
        UpdateMeasUserFlg = True

    End Sub

#End Region


End Class
