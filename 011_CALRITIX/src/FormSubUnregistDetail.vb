''' <summary>
''' Detail dialog for one held measurement that has no registered request. It shows the request
''' found by OrderNo and OrderDate beside the measurement found by SerialNo, MeasDay, MeasTime,
''' MeasSeq and Glucose, plus a warning text. The caller must set these properties before the form
''' loads, because Load reads them. Load builds the DAOs on the DBCommon given to the constructor,
''' then fills the request panel, then the measurement panel, then the warning. That order matters,
''' because each later step reads labels filled by the earlier one. After a registration or request
''' deletion, isReload makes btnClose return DialogResult.OK so the caller can refresh.
''' </summary>
Public Class FormSubUnregistDetail
    '連携リクエストの戻り値
    Public Enum OrderReturnDiv
        ''' <summary>
        ''' Positions of the fields in the comma-separated ReturnValue of OrderRegist.MainWindow,
        ''' read by btnRegist_Click after the request window closes.
        ''' </summary>
        OrderNo = 0
        OrderDate = 1
        PatientId = 2
        OrderStatus = 3
        OrderTz = 4
        CompleteStatus = 5
        LastAccessDatetime = 6
        RegistKbn = 7
        CompleteDatetime = 8
        ''' <summary>
        ''' MaxLen equals the last index (8), not a count, so the check "Length &gt; MaxLen"
        ''' requires at least nine fields.
        ''' </summary>
        MaxLen = CompleteDatetime
    End Enum

#Region "定数・変数定義"
    ''' <summary>
    ''' Passed to MyCommon.OutputLog as the class part of each log entry.
    ''' </summary>
    Public Const CLASS_NAME As String = "FormSubUnregistDetail"
#End Region

#Region "プロパティ"
    ''' <summary>オーダー№</summary>
    ''' <remarks>オーダー№</remarks>
    Private _OrderNo As String
    ''' <summary>
    ''' Request number used for the request lookup, the warning classification and request deletion;
    ''' btnRegist_Click replaces it with the id the request window reports.
    ''' </summary>
    Public Property OrderNo() As String
        Get
            Return Me._OrderNo
        End Get
        Set(ByVal value As String)
            Me._OrderNo = value
        End Set
    End Property

    ''' <summary>シリアルNO</summary>
    ''' <remarks>シリアルNO</remarks>
    Private _SerialNo As String
    ''' <summary>
    ''' SerialNo, MeasDay, MeasTime, MeasSeq and Glucose, together with the machine name, are the
    ''' keys passed to LoadbyPri and DeleteBy to find the held measurement.
    ''' </summary>
    Public Property SerialNo() As String
        Get
            Return Me._SerialNo
        End Get
        Set(ByVal value As String)
            Me._SerialNo = value
        End Set
    End Property
    ''' <summary>測定日付</summary>
    ''' <remarks>測定日付</remarks>
    Private _MeasDay As String
    Public Property MeasDay() As String
        Get
            Return Me._MeasDay
        End Get
        Set(ByVal value As String)
            Me._MeasDay = value
        End Set
    End Property

    ''' <summary>測定時刻</summary>
    ''' <remarks>測定時刻</remarks>
    Private _MeasTime As String
    Public Property MeasTime() As String
        Get
            Return Me._MeasTime
        End Get
        Set(ByVal value As String)
            Me._MeasTime = value
        End Set
    End Property
    ''' <summary>SEQ</summary>
    ''' <remarks>SEQ</remarks>
    Private _MeasSeq As String
    Public Property MeasSeq() As String
        Get
            Return Me._MeasSeq
        End Get
        Set(ByVal value As String)
            Me._MeasSeq = value
        End Set
    End Property
    ''' <summary>グルコース</summary>
    ''' <remarks>グルコース</remarks>
    Private _Glucose As String
    Public Property Glucose() As String
        Get
            Return Me._Glucose
        End Get
        Set(ByVal value As String)
            Me._Glucose = value
        End Set
    End Property
    ''' <summary>オーダー日付</summary>
    ''' <remarks>オーダー日付</remarks>
    Private _OrderDate As String
    ''' <summary>
    ''' Raw request date as stored (8-digit form), passed with OrderNo to LoadByOrderNo,
    ''' GetOrderEntryDiv and Delete; replaced after registration and cleared after request deletion.
    ''' </summary>
    Public Property OrderDate() As String
        Get
            Return Me._OrderDate
        End Get
        Set(ByVal value As String)
            Me._OrderDate = value
        End Set
    End Property
#End Region

#Region "変数定義"
    ''DBアクセスインスタンス
    Private _db As Common.DBCommon
    ''アクセスオブジェクト
    Private mclsDataOrderUnregistDao As Common.DataOrderUnregistDao
    ''' <summary>
    ''' All DAOs are created in Load on the shared _db, not in the constructor, so no method using
    ''' them may run before Load.
    ''' </summary>
    Private mclsDataOrderDao As Common.DataOrderDao
    Private mclsMeasUserDao As Common.DataMeasUserDao
    Private mclsPatientDao As Common.DataPatientDao
    Private mclsDataHinkaiDao As Common.DataHinkaiDao
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmdb">DBアクセスインスタンス</param>
    Public Sub New(ByVal prmdb As Common.DBCommon)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _db = prmdb

    End Sub
#End Region

    ''' <summary>
    ''' Set True after a successful registration or request deletion; btnClose_Click reads it to
    ''' report a change to the caller.
    ''' </summary>
    Private isReload As Boolean = False

#Region "フォーム開閉"
    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender">呼び出し元Object</param>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>フォームロード処理</remarks>
    Private Sub FormSubUnregistDetail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any exception rethrown by the three Set methods ends here and is only logged, so the
        ' form still opens with whatever labels were filled before the failure.
        Try
            ''初期処理
            mclsDataOrderDao = New Common.DataOrderDao(_db)
            mclsDataOrderUnregistDao = New Common.DataOrderUnregistDao(_db)
            mclsMeasUserDao = New Common.DataMeasUserDao(_db)
            mclsPatientDao = New Common.DataPatientDao(_db)
            mclsDataHinkaiDao = New Common.DataHinkaiDao(_db)
            '' オーダー設定
            SetOrderDetail()
            '' 計測結果設定
            SetDataDetail()
            '' オーダー設定
            SetOrderDetailErr()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "FormSubUnregistDetail_Load", Common.LOG_TYPE.ERROR, String.Format("FormSubUnregistDetail_Load Error. {0}", ex.Message))
        End Try

    End Sub
#End Region

#Region "内部処理"

    ''' <summary>
    ''' Builds the warning text from a date comparison and the request classification from
    ''' GetOrderEntryDiv. It must run after both panels are filled, because it compares their date
    ''' labels.
    ''' </summary>
    Private Sub SetOrderDetailErr()
        Try

            lblError1.Text = String.Empty
            lblError1.Refresh()

            Dim strError As String = String.Empty
            ' Both labels hold dates formatted by GetDateYMDKanji, so display strings are
            ' compared. SetOrderDetail blanks lblOrderDate when no request is found, and then no
            ' date warning is produced.
            If lblOrderDate.Text <> String.Empty AndAlso lblOrderDate.Text <> lblOrderDateRes.Text Then
                strError = "Request execution date and measurement date are different."

            End If
            ' Each handled classification adds its message, placed after the date message on a new
            ' line when both apply.
            Select Case mclsDataOrderDao.GetOrderEntryDiv(OrderNo, OrderDate)
                Case Common.DataOrderDao.OrderEntryDiv.OrderNo_Nothing      '      1:オーダーNOなし
                    If strError = String.Empty Then
                        strError = "Measurement data with unregistered request number is received."
                    Else
                        strError &= vbCrLf & "Measurement data with unregistered request number is received."
                    End If
                Case Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_OK      '      2:オーダーNoXオーダー年月日XOK
                    If strError = String.Empty Then
                        strError = "This request is for measurement result that is already registered."
                    Else
                        strError &= vbCrLf & "This request is for measurement result that is already registered."
                    End If
                ' Classification 3 adds nothing, leaving only the date message if there is one.
                Case Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_NG      '      3:オーダーNoXオーダー年月日XNG
                Case Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Aru      '      4:オーダーNoＸオーダー年月日無効・名寄せＯK
                    If strError = String.Empty Then
                        strError = "It is auto-aligned to incomplete request information."
                    Else
                        strError &= vbCrLf & "It is auto-aligned to incomplete request information."
                    End If
                Case Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Nai      '      5:オーダーNoＸオーダー年月日無効・名寄せＮＧ
                    If strError = String.Empty Then
                        strError = "Measurement data with unregistered request number is received." & vbCrLf & "(Previous data are all registered.)"
                    Else
                        strError &= vbCrLf & "Measurement data with unregistered request number is received." & vbCrLf & "(Previous data are all registered.)"
                    End If
            End Select

            ' Any classification not listed also leaves just the date message, or an empty label.
            lblError1.Text = strError
            lblError1.Refresh()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the request panel for OrderNo/OrderDate. Every label is cleared first, so a second
    ''' call after request deletion leaves no stale values. Returns True only when a record was
    ''' found; the shown callers ignore the result.
    ''' </summary>
    Private Function SetOrderDetail() As Boolean
        Dim ret As Boolean = False
        Try
            Me.lblOrderNo.Text = OrderNo
            Me.lblOrderDate.Text = OrderDate
            Me.lblPatientId.Text = ""
            Me.lblPatientName.Text = ""
            Me.lblTimeZone.Text = ""
            Me.lblOrderStatus.Text = ""
            Me.lblRegistKbn.Text = ""
            Me.lblEntryDate.Text = ""
            Me.lblCompleteDate.Text = ""
            Me.lblCompleteStatus.Text = ""
            ' The hidden value labels carry raw data for btnRegist_Click. An empty
            ' lblOrderDateValue means no linked request, and lblTimeZoneValue defaults to 0 for
            ' the later cast to TimeZoneDiv.
            Me.lblOrderDateValue.Text = ""
            Me.lblTimeZoneValue.Text = 0
            ' The lookup loads records into the DAO; only the first record is used below.
            mclsDataOrderDao.LoadByOrderNo(OrderNo, OrderDate)
            If mclsDataOrderDao.GetRecordCount > 0 Then
                With mclsDataOrderDao.GetRecord(0)
                    Me.lblOrderDate.Text = Common.Text.GetDateYMDKanji(Common.Text.GetDateByDigit8(.OrderDate))
                    Me.lblPatientId.Text = .PatientId
                    Me.lblPatientName.Text = mclsPatientDao.GetPatientName(.PatientId)
                    Me.lblTimeZone.Text = Common.Text.GetTimezoneAllNameByID(.OrderTz)
                    Me.lblOrderStatus.Text = Common.Text.GetOrderFlgName(.OrderStatus)
                    Me.lblRegistKbn.Text = Common.Text.GetOrderEntryTypeName(.RegistKbn)
                    Me.lblEntryDate.Text = Common.Text.GetFormatYMDTimeKanji(.LastAccessDatetime)
                    Me.lblCompleteDate.Text = Common.Text.GetFormatYMDTimeKanji(.CompleteDatetime)
                    Me.lblCompleteStatus.Text = Common.Text.GetOrderCompleteStatusName(.CompleteStatus)
                    Me.lblTimeZoneValue.Text = .OrderTz
                    Me.lblOrderDateValue.Text = Common.Text.GetDateByDigit8(.OrderDate)

                    ' The request delete button is made visible only for RegistKbn 1; otherwise it
                    ' keeps the visibility it already had.
                    If .RegistKbn = 1 Then
                        Me.btnOrderDelete.Visible = True
                    End If
                End With
                ret = True
            Else

                ' With no request found, the date shown from OrderDate is removed, which
                ' suppresses the date-mismatch warning.
                Me.lblOrderDate.Text = ""
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Fills the measurement panel from the held record matched by the machine name and the five
    ''' key properties.
    ''' </summary>
    Private Sub SetDataDetail()
        Try
            Me.lblOrderNoRes.Text = OrderNo
            Me.lblOrderDateRes.Text = ""
            Me.lblOrderTimeRes.Text = ""
            Me.lblPatientIdRes.Text = ""
            Me.lblPatientNameRes.Text = ""
            Me.lblTimezoneRes.Text = ""
            Me.lblGlucoseRes.Text = ""
            Me.lblUserIdRes.Text = ""
            Me.lblUserNameRes.Text = ""
            Me.lblMarkRes.Text = ""
            Me.lblHlFlgRes.Text = ""
            Me.lblSerialNoRes.Text = ""
            Me.lblLotNoRes.Text = ""
            Me.lblSendFlgRes.Text = ""
            mclsDataOrderUnregistDao.LoadbyPri(System.Environment.MachineName, SerialNo, MeasDay, MeasTime, MeasSeq, Glucose)
            If mclsDataOrderUnregistDao.GetDataCount > 0 Then
                With mclsDataOrderUnregistDao.GetAll().Item(0)
                    ' Date, time and glucose come from the form properties, not from the loaded
                    ' record; the other fields come from the record.
                    Me.lblOrderDateRes.Text = Common.Text.GetDateYMDKanji(Common.Text.GetDateByDigit8(Me.MeasDay))
                    Me.lblOrderTimeRes.Text = Common.Text.GetFormatTimeKanji(Me.MeasTime)
                    ' Patient data is copied from the request panel, so SetOrderDetail must have
                    ' run first.
                    Me.lblPatientIdRes.Text = Me.lblPatientId.Text
                    Me.lblPatientNameRes.Text = Me.lblPatientName.Text
                    Me.lblTimezoneRes.Text = Common.Text.GetTimezoneAllNameByID(.MeasTz)
                    Me.lblGlucoseRes.Text = Me.Glucose & " mg/dL"
                    Me.lblUserIdRes.Text = .MeasUserid
                    Me.lblUserNameRes.Text = mclsMeasUserDao.GetMeasUserName(.MeasUserid)
                    Me.lblMarkRes.Text = Common.Hinkai.GetDivName(.Mark, False)
                    Me.lblHlFlgRes.Text = Common.Hinkai.GetHLName(.HlFlg)
                    Me.lblSerialNoRes.Text = .SerialNo
                    Me.lblLotNoRes.Text = .SensorLotno
                    Me.lblSendFlgRes.Text = Common.Hinkai.GetHostSendFlgName(.HostSendFlg)

                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


#End Region


    ''' <summary>
    ''' 確認処理
    ''' </summary>
    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Try
            ' Opens the request registration window and, if it returns enough fields, refreshes
            ' the request panel from its comma-separated result.
            Dim LogicOrder As OrderRegist.MainWindow = New OrderRegist.MainWindow
            Dim orderSplit() As String
            ' With no linked request (empty hidden date), the window opens as Add_Existing;
            ' otherwise it opens as Update. Both calls pass the same label values.
            If Me.lblOrderDateValue.Text = "" Then

                LogicOrder.Display(OrderRegist.Structures.TransDiv.Add_Existing, Me.OrderNo, Me.lblPatientId.Text, Me.lblPatientName.Text, Me.lblOrderDateValue.Text, CType(Me.lblTimeZoneValue.Text, OrderRegist.Structures.TimeZoneDiv))
            Else

                '■更新の場合
                LogicOrder.Display(OrderRegist.Structures.TransDiv.Update, Me.OrderNo, Me.lblPatientId.Text, Me.lblPatientName.Text, Me.lblOrderDateValue.Text, CType(Me.lblTimeZoneValue.Text, OrderRegist.Structures.TimeZoneDiv))
            End If
            ' OrderNo is taken from the window before the result is checked, so it changes even
            ' when the panel is not refreshed.
            Me.OrderNo = LogicOrder.OrderId
            orderSplit = Split(LogicOrder.ReturnValue, ",")

            ' For example, nine fields give Length 9 > 8 and the panel is refreshed; eight fields
            ' skip the refresh and leave isReload unchanged.
            If orderSplit.Length > CALRITIX.FormSubUnregistDetail.OrderReturnDiv.MaxLen Then
                Me.lblOrderNo.Text = orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderNo)
                Me.lblOrderDate.Text = Common.Text.GetDateYMDKanji(Common.Text.GetDateByDigit8(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderDate)))
                Me.lblPatientId.Text = orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.PatientId)
                Me.lblPatientName.Text = mclsPatientDao.GetPatientName(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.PatientId))
                Me.lblTimeZone.Text = Common.Text.GetTimezoneAllNameByID(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderTz))
                Me.lblOrderStatus.Text = Common.Text.GetOrderFlgName(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderStatus))
                Me.lblRegistKbn.Text = Common.Text.GetOrderEntryTypeName(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.RegistKbn))
                Me.lblEntryDate.Text = Common.Text.GetFormatYMDTimeKanji(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.LastAccessDatetime))
                Me.lblCompleteDate.Text = Common.Text.GetFormatYMDTimeKanji(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.CompleteDatetime))
                Me.lblCompleteStatus.Text = Common.Text.GetOrderCompleteStatusName(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.CompleteStatus))
                Me.lblTimeZoneValue.Text = orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderTz)
                Me.lblOrderDateValue.Text = Common.Text.GetDateByDigit8(orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderDate))
                ' The raw returned date is kept so later classification and request deletion use
                ' the new request.
                Me.OrderDate = orderSplit(CALRITIX.FormSubUnregistDetail.OrderReturnDiv.OrderDate)

                ' The measurement panel shows the request's patient, so it is updated to the new
                ' one.
                Me.lblPatientIdRes.Text = Me.lblPatientId.Text
                Me.lblPatientNameRes.Text = Me.lblPatientName.Text
                Threading.Thread.Sleep(1000)
                '' オーダー設定
                SetOrderDetailErr()

                ' The request delete button is shown here whatever the returned RegistKbn is.
                Me.btnOrderDelete.Visible = True
                isReload = True
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", Common.LOG_TYPE.ERROR, String.Format("Registry error{0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Reports OK to the caller only when isReload shows that request data changed; otherwise the
    ''' form closes without setting DialogResult here.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ''保留データで="20160329"の追記機能
        If isReload = True Then
            DialogResult = DialogResult.OK
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the held measurement in a transaction. The form then returns OK
    ''' and closes whether the delete succeeded or not.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try

            Dim ret As Boolean = False
            Dim rc As MsgBoxResult
            rc = MsgBox("Are you sure to delete?", _
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, _
                        "Check")
            If rc = MsgBoxResult.Yes Then


                ''トランザクション開始
                _db.BeginTransaction()

                ''オーダー削除
                ret = mclsDataOrderUnregistDao.DeleteBy(System.Environment.MachineName, SerialNo, MeasDay, MeasTime, MeasSeq, Glucose)
                If ret = False Then
                    _db.RollbackTransaction()
                    MessageBox.Show("Unable to delete.", "CALRITIX")
                Else
                    ''コミット
                    _db.CommitTransaction()
                    MessageBox.Show("Delete is completed.", "CALRITIX")
                End If


                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            End If
        Catch ex As Exception
            ' An exception is rolled back, logged, and leaves the form open.
            _db.RollbackTransaction()
            MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", Common.LOG_TYPE.ERROR, String.Format("Delete error{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the linked request, then clears the request date on held records for OrderNo, in one
    ''' transaction, so both changes commit together or are rolled back together.
    ''' </summary>
    Private Sub btnOrderDelete_Click(sender As Object, e As EventArgs) Handles btnOrderDelete.Click
        Try

            Dim ret As Boolean = False
            Dim rc As MsgBoxResult
            rc = MsgBox("RequestAre you sure to delete?", _
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, _
                        "Check")
            If rc = MsgBoxResult.Yes Then

                ''トランザクション開始
                _db.BeginTransaction()

                ''オーダー削除
                ret = mclsDataOrderDao.Delete(OrderNo, OrderDate)
                ''直接呼び出し元で更新処理が行われない場合、削除が失敗した場合（レコードが既に削除されていた場合）はそこで処理を終了する
                If ret = False Then
                    _db.RollbackTransaction()
                    MessageBox.Show("RequestUnable to delete.", "CALRITIX")
                    ' When the request delete fails, the transaction is rolled back and the
                    ' handler stops, leaving the panels and isReload unchanged.
                    Exit Sub
                End If
                ''オーダー保留データで"20160329"の追記機能
                ret = mclsDataOrderUnregistDao.updateOrderDateClear(OrderNo)
                If ret = False Then
                    _db.RollbackTransaction()
                    MessageBox.Show("RequestUnable to delete.", "CALRITIX")
                Else
                    ''コミット
                    _db.CommitTransaction()
                    MessageBox.Show("RequestDelete is completed.", "CALRITIX")
                    Me.btnOrderDelete.Visible = False
                    ' OrderDate is cleared before SetOrderDetail, so the reload queries with an
                    ' empty date and the panels are rebuilt from that result.
                    Me.OrderDate = ""
                    SetOrderDetail()
                    ' The measurement panel's patient labels follow the reloaded request panel,
                    ' which may now be blank.
                    Me.lblPatientIdRes.Text = Me.lblPatientId.Text
                    Me.lblPatientNameRes.Text = Me.lblPatientName.Text
                    Threading.Thread.Sleep(1000)
                    '' オーダー設定
                    SetOrderDetailErr()
                    ''保留データで"20160329"の追記機能
                    isReload = True
                End If
            End If
        Catch ex As Exception
            _db.RollbackTransaction()
            MyCommon.OutputLog(CLASS_NAME, "btnOrderDelete_Click", Common.LOG_TYPE.ERROR, String.Format("RequestDelete error{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' These mouse handlers only swap the button image between the pressed, hover and normal
    ''' resources; the same pattern repeats for each button below.
    ''' </summary>
    Private Sub btnDelete_MouseDown(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseDown
        Me.btnDelete.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDelete_MouseLeave(sender As Object, e As EventArgs) Handles btnDelete.MouseLeave
        Me.btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDelete_MouseMove(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseMove
        Me.btnDelete.Image = My.Resources.btnOn
    End Sub

    Private Sub btnDelete_MouseUp(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseUp
        Me.btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        Me.btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(sender As Object, e As EventArgs) Handles btnClose.MouseLeave
        Me.btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClose.MouseMove
        Me.btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClose.MouseUp
        Me.btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnRegist_MouseDown(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseDown
        Me.btnRegist.Image = My.Resources.btnPress
    End Sub

    Private Sub btnRegist_MouseLeave(sender As Object, e As EventArgs) Handles btnRegist.MouseLeave
        Me.btnRegist.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnRegist_MouseMove(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseMove
        Me.btnRegist.Image = My.Resources.btnOn
    End Sub

    Private Sub btnRegist_MouseUp(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseUp
        Me.btnRegist.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnOrderDelete_MouseDown(sender As Object, e As MouseEventArgs) Handles btnOrderDelete.MouseDown
        Me.btnOrderDelete.Image = My.Resources.btnPress
    End Sub

    Private Sub btnOrderDelete_MouseLeave(sender As Object, e As EventArgs) Handles btnOrderDelete.MouseLeave
        Me.btnOrderDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnOrderDelete_MouseMove(sender As Object, e As MouseEventArgs) Handles btnOrderDelete.MouseMove
        Me.btnOrderDelete.Image = My.Resources.btnOn
    End Sub

    Private Sub btnOrderDelete_MouseUp(sender As Object, e As MouseEventArgs) Handles btnOrderDelete.MouseUp
        Me.btnOrderDelete.Image = My.Resources.btnNormal
    End Sub


    ''' <summary>
    ''' Closes without setting DialogResult, so a change recorded in isReload is not reported
    ''' through this path.
    ''' </summary>
    Private Sub btnCloseDummy_Click(sender As Object, e As EventArgs) Handles btnCloseDummy.Click
        Me.Close()
    End Sub

End Class
