''' <summary>
''' Shows the details of one order and the measurement record matched to it, and lets the user
''' register or re-open the order and view its history. The caller sets OrderNo and OrderDate, then
''' shows the form. Load creates the DAOs over the DB object given to the constructor, then fills
''' the order labels and after that the measurement labels. The value labels lblOrderDateValue and
''' lblTimeZoneValue keep the raw date and time zone, which the register and history buttons read
''' back. Registering repaints the order labels from the comma-separated result of the order window,
''' and errors in Load and Register are logged, not shown.
''' </summary>
Public Class FormSubOrderDetail

#Region "CONST"
    ''' <summary>
    ''' Class tag passed to MyCommon.OutputLog, so log lines from this form can be told apart.
    ''' </summary>
    Public Const CLASS_NAME As String = "FormSubOrderDetail"
#End Region
#Region "Member"
    '-----------------------------------
    '   変数
    '-----------------------------------
    Private _db As Common.DBCommon              ' DBアクセスクラス

    'Dao
    Private mclsDataOrderDao As Common.DataOrderDao
    ''' <summary>
    ''' These DAOs, like the order DAO above, are Nothing until Load creates them over _db, so
    ''' SetOrderDetail and SetDataDetail only work after that point.
    ''' </summary>
    Private mclsMeasUserDao As Common.DataMeasUserDao
    Private mclsPatientDao As Common.DataPatientDao
    Private mclsDataHinkaiDao As Common.DataHinkaiDao

#End Region
    ''' <summary>
    ''' The order key used for lookup and passed to the order window; btnRegist_Click overwrites it
    ''' with the window's OrderId.
    ''' </summary>
    Property OrderNo() As String
        Get
            Return _OrderNo
        End Get
        Set(ByVal value As String)
            _OrderNo = value
        End Set
    End Property
    ''' <summary>
    ''' Passed unchanged to both DAO queries; registering does not update it.
    ''' </summary>
    Property OrderDate() As String
        Get
            Return _OrderDate
        End Get
        Set(ByVal value As String)
            _OrderDate = value
        End Set
    End Property
    Private _OrderNo As String
    Private _OrderDate As String
    ''' <summary>
    ''' Raw comma-separated string from the order window, kept so the caller can read it after the
    ''' form closes.
    ''' </summary>
    Private _ReturnValue As String
    Property ReturnValue() As String
        Get
            Return _ReturnValue
        End Get
        Set(ByVal value As String)
            _ReturnValue = value
        End Set
    End Property
    ''' <summary>
    ''' The DB object is only stored here; every DAO made in Load shares it.
    ''' </summary>
    Public Sub New(ByVal prmdb As Common.DBCommon)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _db = prmdb
    End Sub

#Region "検査結果時系列"


    ''' <summary>
    ''' The order matters: DAOs first, then order labels, then data labels. If SetOrderDetail
    ''' throws, SetDataDetail never runs and the error is only logged. SetOrderDetail's Boolean
    ''' result is ignored.
    ''' </summary>
    Private Sub FormSubOrderDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Dao
            mclsDataOrderDao = New Common.DataOrderDao(_db)
            mclsMeasUserDao = New Common.DataMeasUserDao(_db)
            mclsPatientDao = New Common.DataPatientDao(_db)
            mclsDataHinkaiDao = New Common.DataHinkaiDao(_db)
            SetOrderDetail()

            SetDataDetail()
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "FormSubOrderDetail_Load", 1, "FormSubOrderDetail_Load Error. " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 検査結果詳細情報画面表示
    ''' </summary>
    Private Function SetOrderDetail() As Boolean
        ' Becomes True only when at least one order row is found.
        Dim ret As Boolean = False
        Try
            Me.lblOrderNo.Text = _OrderNo
            lblOrderDate.Text = _OrderDate

            ' Cleared first so that an order which is not found shows blanks and not designer
            ' text.
            lblPatientId.Text = ""
            lblPatientName.Text = ""
            lblTimeZone.Text = ""
            lblOrderStatus.Text = ""
            lblRegistKbn.Text = ""
            lblEntryDate.Text = ""
            lblCompleteDate.Text = ""
            lblCompleteStatus.Text = ""
            ' An empty value here marks "no order loaded"; the register and both history buttons
            ' check it.
            lblOrderDateValue.Text = ""
            ' The number 0 is turned into the text "0" by implicit conversion.
            lblTimeZoneValue.Text = 0
            ' Only the first returned record is used below.
            mclsDataOrderDao.LoadByOrderNo(OrderNo, _OrderDate)
            If mclsDataOrderDao.GetRecordCount() > 0 Then

                Dim record As Common.DataOrderDao.Record = mclsDataOrderDao.GetRecord(0)
                ' The stored date goes through GetDateByDigit8 to a date string, then to the kanji
                ' year-month-day form for display.
                lblOrderDate.Text = Common.Text.GetDateYMDKanji(Common.Text.GetDateByDigit8(record.OrderDate))
                lblPatientId.Text = record.PatientId
                lblPatientName.Text = mclsPatientDao.GetPatientName(record.PatientId)
                lblTimeZone.Text = Common.Text.GetTimezoneAllNameByID(record.OrderTz)
                lblOrderStatus.Text = Common.Text.GetOrderFlgName(record.OrderStatus)
                lblRegistKbn.Text = Common.Text.GetOrderEntryTypeName(record.RegistKbn)
                lblEntryDate.Text = Common.Text.GetFormatYMDTimeKanji(record.LastAccessDatetime)
                lblCompleteDate.Text = Common.Text.GetFormatYMDTimeKanji(record.CompleteDatetime)
                lblCompleteStatus.Text = Common.Text.GetOrderCompleteStatusName(record.CompleteStatus)
                lblTimeZoneValue.Text = record.OrderTz
                lblOrderDateValue.Text = Common.Text.GetDateByDigit8(record.OrderDate)
                ' The register button is only made visible when CompleteStatus is 0; this code
                ' never hides it, so otherwise its designer visibility stands.
                If record.CompleteStatus = 0 Then
                    btnRegist.Visible = True
                End If
                record = Nothing


                ret = True
            End If
            Return ret
        Catch ex As Exception
            ' Rethrown to the Load handler, which logs it.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' データ詳細情報画面表示
    ''' </summary>
    Private Sub SetDataDetail()
        Try

            Me.lblOrderNoRes.Text = _OrderNo
            lblOrderDateRes.Text = ""
            lblOrderTimeRes.Text = ""
            lblPatientIdRes.Text = ""
            lblPatientNameRes.Text = ""
            lblTimezoneRes.Text = ""
            lblGlucoseRes.Text = ""
            lblUserIdRes.Text = ""
            lblUserNameRes.Text = ""
            lblMarkRes.Text = ""
            lblHlFlgRes.Text = ""
            lblSerialNoRes.Text = ""
            lblLotNoRes.Text = ""
            lblSendFlgRes.Text = ""

            ' The lookup is filtered by this PC's machine name as well as the order number and
            ' date, so records from other machines do not appear.
            mclsDataHinkaiDao.LoadbyOrderNo(System.Environment.MachineName, _OrderNo, _OrderDate)

            If mclsDataHinkaiDao.GetDataCount() > 0 Then

                ' Only the first matching measurement record is displayed.
                Dim dataHinkai As Common.DataHinkaiDao.DataHinkai = mclsDataHinkaiDao.GetAll()(0)

                lblOrderDateRes.Text = Common.Text.GetDateYMDKanji(Common.Text.GetDateByDigit8(dataHinkai.MeasDay))
                lblOrderTimeRes.Text = Common.Text.GetFormatTimeKanji(dataHinkai.MeasTime)
                lblPatientIdRes.Text = dataHinkai.PatientId
                lblPatientNameRes.Text = mclsPatientDao.GetPatientName(dataHinkai.PatientId)
                lblTimezoneRes.Text = Common.Text.GetTimezoneAllNameByID(dataHinkai.MeasTz)
                ' The glucose value is shown with its unit added as text.
                lblGlucoseRes.Text = dataHinkai.Glucose & " mg/dL"
                lblUserIdRes.Text = dataHinkai.MeasUserId
                lblUserNameRes.Text = mclsMeasUserDao.GetMeasUserName(dataHinkai.MeasUserId)
                lblMarkRes.Text = Common.Hinkai.GetDivName(dataHinkai.Mark, False)
                lblHlFlgRes.Text = Common.Hinkai.GetHLName(dataHinkai.HLFlg)
                lblSerialNoRes.Text = dataHinkai.SerialNo
                lblLotNoRes.Text = dataHinkai.SensorLotNo
                lblSendFlgRes.Text = Common.Hinkai.GetHostSendFlgName(dataHinkai.HostSendFlg)

                dataHinkai = Nothing
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens the order window in mode 2 when no order was loaded (empty date value) and mode 1
    ''' otherwise, passing the current labels as starting values. OrderId and ReturnValue are read
    ''' right after Display returns.
    ''' </summary>
    Private Sub btnRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegist.Click
        Try
            Dim objWin As New OrderRegist.MainWindow
            If lblOrderDateValue.Text = "" Then
                objWin.Display(2, OrderNo, lblPatientId.Text, lblPatientName.Text, lblOrderDateValue.Text, lblTimeZoneValue.Text)
            Else
                objWin.Display(1, OrderNo, lblPatientId.Text, lblPatientName.Text, lblOrderDateValue.Text, lblTimeZoneValue.Text)
            End If
            OrderNo = objWin.OrderId
            ReturnValue = objWin.ReturnValue
            ' Expected fields: 0 order no, 1 date digits, 2 patient id, 3 order status, 4 time
            ' zone, 5 complete status, 6 entry datetime, 7 entry type, 8 complete datetime. At
            ' least 9 fields are needed. An empty result splits to one element, so the labels stay
            ' unchanged, yet OrderNo and ReturnValue have already been overwritten.
            Dim ReturnResult() As String = Split(objWin.ReturnValue, ",")
            If ReturnResult.Length > 8 Then
                'Order
                lblOrderNo.Text = ReturnResult(0)
                lblOrderDate.Text = CALRITIX.Common.Text.GetDateYMDKanji(CALRITIX.Common.Text.GetDateByDigit8(ReturnResult(1)))
                lblPatientId.Text = ReturnResult(2)
                lblPatientName.Text = mclsPatientDao.GetPatientName(ReturnResult(2))
                lblTimeZone.Text = CALRITIX.Common.Text.GetTimezoneAllNameByID(ReturnResult(4))
                lblOrderStatus.Text = CALRITIX.Common.Text.GetOrderFlgName(ReturnResult(3))
                lblRegistKbn.Text = CALRITIX.Common.Text.GetOrderEntryTypeName(ReturnResult(7))
                lblEntryDate.Text = CALRITIX.Common.Text.GetFormatYMDTimeKanji(ReturnResult(6))
                lblCompleteDate.Text = CALRITIX.Common.Text.GetFormatYMDTimeKanji(ReturnResult(8))
                lblCompleteStatus.Text = CALRITIX.Common.Text.GetOrderCompleteStatusName(ReturnResult(5))
                lblTimeZoneValue.Text = ReturnResult(4)
                ' Refreshed so the history buttons use the newly registered date.
                lblOrderDateValue.Text = CALRITIX.Common.Text.GetDateByDigit8(ReturnResult(1))
            End If

        Catch ex As Exception
            ' Any failure from the order window or from parsing its result is logged at level 1
            ' and the form stays open.
            MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", 1, "Registry error" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' btnCloseDummy below closes the form the same way.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        ' Button images follow one pattern: press on mouse down, on while moving, normal on mouse
        ' up or leave. The other buttons repeat it.
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnRegist_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegist.MouseDown
        btnRegist.Image = My.Resources.btnPress
    End Sub

    Private Sub btnRegist_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegist.MouseLeave
        btnRegist.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnRegist_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegist.MouseMove
        btnRegist.Image = My.Resources.btnOn
    End Sub

    Private Sub btnRegist_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRegist.MouseUp
        btnRegist.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnCloseDummy_Click(sender As Object, e As EventArgs) Handles btnCloseDummy.Click
        Close()
    End Sub

#Region "Processing"

    Private Sub btnDataOrderRireki_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataOrderRireki.MouseDown
        btnDataOrderRireki.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDataOrderRireki_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDataOrderRireki.MouseLeave
        btnDataOrderRireki.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDataOrderRireki_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataOrderRireki.MouseMove
        btnDataOrderRireki.Image = My.Resources.btnOn
    End Sub

    Private Sub btnDataOrderRireki_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataOrderRireki.MouseUp
        btnDataOrderRireki.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDataOrderRireki_Click(sender As Object, e As EventArgs) Handles btnDataOrderRireki.Click

        ' Returns early when no order is loaded, since CDate on an empty string would throw.
        If lblOrderDateValue.Text = "" Then Return
        ' Uses the order number in the label, which may come from a registration, not the OrderNo
        ' property; the date value is parsed with CDate and reformatted by GetDateYMD.
        Dim objWin As New FormSubDataOrderRireki(_db, lblOrderNo.Text, Common.Text.GetDateYMD(CDate(lblOrderDateValue.Text)))
        ' Shown modally with this form as owner, so this form waits until the history window
        ' closes.
        objWin.ShowDialog(Me)

    End Sub
    Private Sub btnDataHinkaiLog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataHinkaiLog.MouseDown
        btnDataHinkaiLog.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDataHinkaiLog_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDataHinkaiLog.MouseLeave
        btnDataHinkaiLog.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDataHinkaiLog_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataHinkaiLog.MouseMove
        btnDataHinkaiLog.Image = My.Resources.btnOn
    End Sub

    Private Sub btnDataHinkaiLog_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDataHinkaiLog.MouseUp
        btnDataHinkaiLog.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDataHinkaiLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDataHinkaiLog.Click

        ' Same guard as the history button: nothing opens until an order date value has been
        ' loaded.
        If lblOrderDateValue.Text = "" Then Return
        ' Same arguments as the order history window, but opens the log window for the measurement
        ' data.
        Dim objWin As New FormSubDataHinkaiLog(_db, lblOrderNo.Text, Common.Text.GetDateYMD(CDate(lblOrderDateValue.Text)))
        objWin.ShowDialog(Me)

    End Sub

#End Region
#End Region
End Class
