' A modal WPF window for correcting the order number and the measuring user of one measurement
' record. The caller sets the public properties, calls Load to fill the controls, shows the
' window, and reads the properties back after it closes. IsUpdate is True only when OK passes
' CheckInput. Search and registration dialogs and focus-loss lookups refill the fields. Each of
' those paths ends in SetBtnEnable, directly or through SetMeasUser, so the OK button always
' reflects the current field contents. The shared flag POCTCommon.IsUpdateMeasUserFlg is cleared
' when the window is constructed and set only on a confirmed OK.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports LogLib
Imports POCTMng.Common
Imports POCTMng.Common.Structures

''' <summary>
''' Expected order of use: New, then the caller sets the properties, then Load, then the window is
''' shown; Load reads the properties, so setting them after Load has no effect on the display.
''' </summary>
Public Class OrderEditData : Inherits Window

    Private Const CLASS_NAME As String = "OrderEditData"
    Private Messager As KeyMessage
    Private POCTCom As POCTCommon

    ''' <summary>
    ''' Read by the caller after the window closes; only BtnOK_Click sets it to True.
    ''' </summary>
    Public Property IsUpdate As Boolean
    Public Property OrderNo As String
    Public Property OrderDate As String
    Public Property IsExistsOrderNo As String
    Public Property CalcId As String
    Public Property CalcName As String
    Public Property PatientId As String
    Public Property PatientName As String
    Public Property EditBtnType As Structures.EditBtnType
    ''' <summary>
    ''' When this is Unread, the order number is looked up when the order box loses focus, and
    ''' CheckInput requires the order to exist.
    ''' </summary>
    Public Property OrderUnreadFlg As Structures.OrderUnreadDiv
    Public Property CalcDate As String
    Public Property CalcTime As String
    Public Property CalcGlucose As Integer
    Public Property Mark As Structures.MarkDiv
    Public Property MarkDivName As String
    Public Property CauseId As String
    Public Property CauseName As String
    Public Property HLDiv As String
    Public Property TimeZoneId As String
    Public Property TimeZoneName As String
    Public Property LotNo As String
    Public Property CalcSeq As String
    Public Property SerialNo As String
    ''' <summary>
    ''' Compared as text against the CStr of POCTAuthType values in SetMeasUser, and passed to
    ''' GetUserNameStatusUpd on OK.
    ''' </summary>
    Public Property MeasUserAuthType As String

    Private _DataOrderDao As Common.DataOrderDao
    Private _DataInfMeasUserDao As Common.DataInfMeasUserDao
    Private DataInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record

    ''' <summary>
    ''' Cancel leaves IsUpdate False but still copies the displayed user and patient names back, so
    ''' the caller sees any names refreshed while the window was open.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Try
            Me.IsUpdate = False
            Me.CalcName = lblCalcUserName.Text
            Me.PatientName = lblPatientName.Text
            Me.Close()
        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            POCTMng.Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As RoutedEventArgs) Handles BtnOK.Click
        Try

            ' CheckInput has already shown its message and moved focus to the bad field, so the
            ' window simply stays open.
            If CheckInput() = False Then
                Return
            End If

            Me.OrderNo = txtOrderId.Text
            ' Replaces any OrderDate set inside CheckInput with the date parsed back from the
            ' label text.
            Me.OrderDate = Common.Text.GetDate10fromYMDKanji(lblOrderDate.Text)

            Me.IsExistsOrderNo = True

            ' The stored id goes through getConvMeasIdDigit, so CalcId can differ in form from
            ' what was typed.
            Me.CalcId = POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text))

            Me.PatientId = lblPatientId.Text
            Me.PatientName = lblPatientName.Text
            ' The name is fetched again for the converted id and auth type, not copied from the
            ' label.
            Me.CalcName = POCTCom.GetUserNameStatusUpd(Me.CalcId, Me.MeasUserAuthType, True)
            Me.IsUpdate = True
            Me.EditBtnType = Structures.EditBtnType.Comp
            ' Shared flag that other code can read; the constructor resets it, so it only reports
            ' a confirmation made in this window.
            POCTCommon.IsUpdateMeasUserFlg = True
            Me.Close()
        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Passes values to and from the user search dialog through the shared properties of
    ''' MeasUserSearchViewModel: they are seeded before ShowDialog and read back after it, so values
    ''' left unchanged by the dialog come back as seeded.
    ''' </summary>
    Private Sub BtnSetMeasUser_Click(sender As Object, e As RoutedEventArgs) Handles BtnSetMeasUser.Click
        Try
            Dim viewModel As New MeasUserSearchViewModel()
            Dim view As New MeasUserSearchView()

            ' 自分を親にする
            view.Owner = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(w) w.IsActive)

            ' 関連付ける(ViewからViewModelのデータを読み込む’そのため、ViewからViewModelを指定する)
            view.GrdHome.DataContext = viewModel

            MeasUserSearchViewModel.RetMeasUserId = POCTCom.getConvMeasIdDigit(txtMeasUserId.Text)
            MeasUserSearchViewModel.RetMeasUserName = lblCalcUserName.Text

            ' ダイアログ表示
            view.ShowDialog()

            ' ダイアログ結果を取り込む
            txtMeasUserId.Text = MeasUserSearchViewModel.RetMeasUserId
            lblCalcUserName.Text = MeasUserSearchViewModel.RetMeasUserName

            ' Restyles the name label and re-evaluates the OK button for the new user.
            Call SetMeasUser()

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only a non-Nothing SaveTarget changes the fields; closing the search without a selection
    ''' leaves them as they were.
    ''' </summary>
    Private Sub BtnSetOrder_Click(sender As Object, e As RoutedEventArgs) Handles BtnSetOrder.Click
        Try
            Dim viewOrderModel As New OrderSearchViewModel(EnumBtnType.Chk)
            Dim viewOrder As New OrderSearchView()

            ' 自分を親にする
            viewOrder.Owner = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(w) w.IsActive)

            ' 関連付ける(ViewからViewModelのデータを読み込む’そのため、ViewからViewModelを指定する)
            viewOrder.GrdHome.DataContext = viewOrderModel

            ' ダイアログ表示
            viewOrder.ShowDialog()
            If (viewOrderModel.SaveTarget IsNot Nothing) Then
                txtOrderId.Text = viewOrderModel.SaveTarget.OrderNo
                ' The selected order's date is reformatted with GetDateYMDKanjibyStr for display;
                ' BtnOK_Click later parses this label back.
                lblOrderDate.Text = Common.Text.GetDateYMDKanjibyStr(viewOrderModel.SaveTarget.OrderDate)
                lblPatientId.Text = viewOrderModel.SaveTarget.PatientId
                lblPatientName.Text = viewOrderModel.SaveTarget.PatientName
                SetBtnEnable()
            End If

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the user id box loses focus. If IsUserIdOk accepts the id, the name stays empty
    ''' and the label is blanked. Otherwise the converted id is looked up, and a non-empty id with
    ''' no name gets the "SV not registered data" marker, which SetMeasUser colours and SetBtnEnable
    ''' may treat as blocking.
    ''' </summary>
    Private Sub txtMeasUserId_PreviewLostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtMeasUserId.PreviewLostKeyboardFocus
        Try
            Dim userName As String = String.Empty
            If Not POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) Then
                userName = POCTCom.GetUserName(POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text)))
                If userName = String.Empty AndAlso Trim(txtMeasUserId.Text) <> String.Empty Then
                    userName = "SV not registered data"
                End If
            End If

            lblCalcUserName.Text = userName

            Call SetMeasUser()
        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            POCTMng.Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub txtMeasUserId_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMeasUserId.KeyDown
        Try
            ' Enter with no modifier removes the focus-loss handler and adds it again on the
            ' sender; the subscription count ends unchanged. A sender that is not a UIElement
            ' gives Nothing, and the resulting exception is logged.
            If Keyboard.Modifiers = ModifierKeys.None And e.Key = Key.Enter Then
                Dim obj As UIElement = TryCast(sender, UIElement)
                RemoveHandler obj.PreviewLostKeyboardFocus, AddressOf Me.txtMeasUserId_PreviewLostKeyboardFocus
                AddHandler obj.PreviewLostKeyboardFocus, AddressOf Me.txtMeasUserId_PreviewLostKeyboardFocus
            End If
        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            POCTMng.Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub txtOrderId_PreviewLostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtOrderId.PreviewLostKeyboardFocus
        Try
            ' Lookup by order number happens only for unread orders; for other orders the labels
            ' keep what Load or the dialogs set.
            If Me.OrderUnreadFlg = Structures.OrderUnreadDiv.Unread Then
                Dim strOrderDate As String
                Dim strPatientId As String = String.Empty
                ' strPatientId is read after this call as the patient of the found order; an empty
                ' date means the order was not found.
                strOrderDate = _DataOrderDao.GetOrderDatebyOrderNo(Trim(txtOrderId.Text), strPatientId)
                If strOrderDate <> "" Then
                    ' The found date goes through GetDateByDigit8 first and then
                    ' GetDateYMDKanjibyStr for display.
                    lblOrderDate.Text = Common.Text.GetDateYMDKanjibyStr(Common.Text.GetDateByDigit8(strOrderDate))
                    lblPatientId.Text = strPatientId
                    lblPatientName.Text = POCTCom.GetPatientName(strPatientId)
                Else
                    ' An unknown order number clears the date and patient labels, so stale patient
                    ' data is never shown beside a new number.
                    lblOrderDate.Text = String.Empty
                    lblPatientId.Text = String.Empty
                    lblPatientName.Text = String.Empty
                End If

            End If

            ' Runs whether or not a lookup happened, so clearing the order box disables OK at
            ' once.
            Call SetBtnEnable()

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub txtOrderId_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOrderId.KeyDown
        Try
            If Keyboard.Modifiers = ModifierKeys.None And e.Key = Key.Enter Then
                Dim obj As UIElement = TryCast(sender, UIElement)
                RemoveHandler obj.PreviewLostKeyboardFocus, AddressOf Me.txtOrderId_PreviewLostKeyboardFocus
                AddHandler obj.PreviewLostKeyboardFocus, AddressOf Me.txtOrderId_PreviewLostKeyboardFocus
            End If
        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills every control from the properties set by the caller. The wait cursor is restored in
    ''' Finally even when a lookup throws.
    ''' </summary>
    Public Sub Load()
        Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait
        Try
            txtOrderId.Text = Me.OrderNo
            lblOrderDate.Text = Common.Text.GetDateYMDKanjibyStr((Me.OrderDate))
            lblCalcDate.Text = Common.Text.GetDateYMDKanji(CalcDate) & " " & Common.Text.GetFormatTimeKanji(Common.Text.GetConvertTimeToString(Me.CalcTime))
            txtMeasUserId.Text = Me.CalcId
            ' This lookup uses the trimmed id as is; the other paths in this window pass the id
            ' through getConvMeasIdDigit first.
            lblCalcUserName.Text = POCTCom.GetUserName(Trim(txtMeasUserId.Text))
            If Trim(txtMeasUserId.Text) <> String.Empty AndAlso lblCalcUserName.Text = String.Empty Then
                lblCalcUserName.Text = "SV not registered data"
            End If
            lblPatientId.Text = Me.PatientId
            lblPatientName.Text = POCTCom.GetPatientName(Me.PatientId)
            lblTz.Content = Me.TimeZoneName
            lblGlucose.Text = CalcGlucose.ToString()
            lblSerialNo.Text = SerialNo
            lblHiLo.Content = POCTMng.ExSMBG.Hinkai.GetHLFlgName(HLDiv)
            lblHiLo.Foreground = POCTMng.ExSMBG.Hinkai.GetHLFlgFontColor(HLDiv)
            lblMark.Text = POCTMng.ExSMBG.Hinkai.GetDivName(Mark, False)
            lblCause.Text = POCTCommon.GetCauseName(CalcGlucose, CauseId)
            lblLonNo.Text = LotNo
            ' The order number stays editable, with search and register buttons, when it is empty,
            ' when IsOrderNoNoread accepts it, or when the record is Unread. Otherwise it is
            ' locked, grey and unfocusable, and focus starts on the user id.
            If (Trim(txtOrderId.Text) = String.Empty OrElse POCTCom.IsOrderNoNoread(txtOrderId.Text) OrElse Me.OrderUnreadFlg = Structures.OrderUnreadDiv.Unread) Then
                BtnSetOrder.Visibility = System.Windows.Visibility.Visible
                BtnRegistOrder.Visibility = System.Windows.Visibility.Visible
                txtOrderId.IsReadOnly = False
                txtOrderId.Focusable = True
                txtOrderId.Background = Brushes.White
                txtOrderId.Focus()
            Else
                BtnSetOrder.Visibility = System.Windows.Visibility.Collapsed
                BtnRegistOrder.Visibility = System.Windows.Visibility.Collapsed
                txtOrderId.IsReadOnly = True
                txtOrderId.Focusable = False
                txtOrderId.Background = Brushes.LightGray
                txtMeasUserId.Focus()
            End If

            ' Applies the name styling and the initial OK state once all labels are filled.
            Call SetMeasUser()

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks in a fixed order: order required, alphanumeric, at most 15 characters, and present
    ''' when unread; then user id required unless IsUserIdOk accepts it, alphanumeric, at most 15
    ''' characters, and registered when IsCheckNGData is set. The first failure shows its message,
    ''' focuses the field and returns False.
    ''' </summary>
    Private Function CheckInput() As Boolean
        CheckInput = False

        Dim orderNo As String = Trim(txtOrderId.Text)
        If orderNo Is Nothing OrElse Trim(orderNo) = String.Empty Then
            Messager.Show("E001", Application.Current.Resources("lblOrderId"))
            txtOrderId.Focus()
            Return False
        End If

        ' ASCII letters and digits only; for example "AB-12" fails with E037.
        If Not System.Text.RegularExpressions.Regex.IsMatch(orderNo, "^[A-Za-z0-9]+$") Then
            Messager.Show("E037", Application.Current.Resources("lblOrderId"))
            txtOrderId.Focus()
            Return False
        End If

        ' A 16-character number such as "1234567890123456" fails here, and 15 is passed to the
        ' message as the limit.
        If Len(orderNo) > 15 Then
            Messager.Show("E036", CType(Application.Current.Resources("lblOrderId"), String), 15)
            txtOrderId.Focus()
            Return False
        End If

        If Me.OrderUnreadFlg = Structures.OrderUnreadDiv.Unread Then
            If Not POCTCom.IsExistsOrderId(OrderUnreadFlg, orderNo) Then
                ' 未読のオーダー詳細のみ読み込まれている状態なので、他端末で読み込まれたオーダーが登録されていない
                Messager.Show("E013", Application.Current.Resources("lblOrderId"))
                txtOrderId.Focus()
                Return False
            Else
                ' For a known unread order, OrderDate is refreshed from the lookup; BtnOK_Click
                ' overwrites it from the label right after this returns True.
                Me.OrderDate = POCTCom.GetOrderDatebyOrderId(orderNo)
            End If
        End If

        Dim measUserId As String = Trim(txtMeasUserId.Text)
        ' An empty id is accepted only when IsUserIdOk returns True for it.
        If Not POCTCom.IsUserIdOk(measUserId) Then
            If measUserId Is Nothing OrElse measUserId = String.Empty Then
                Messager.Show("E001", lblCalcUserTitle.Content)
                txtMeasUserId.Focus()
                Return False
            End If
        End If

        ' The pattern check is skipped for an empty id that reached this point.
        If Not measUserId = String.Empty AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(measUserId, "^[A-Za-z0-9]+$") Then
            Messager.Show("E037", lblCalcUserTitle.Content)
            txtMeasUserId.Focus()
            Return False
        End If


        If Len(measUserId) > 15 Then
            Messager.Show("E036", lblCalcUserTitle.Content, 15)
            txtMeasUserId.Focus()
            Return False
        End If

        ' With IsCheckNGData set, any id other than empty or GetInitUserId must resolve to a name.
        If POCTCom.IsCheckNGData Then
            If measUserId <> String.Empty AndAlso measUserId <> POCTCom.GetInitUserId Then
                Dim userName As String

                userName = POCTCom.GetUserName(measUserId)
                If userName = String.Empty Then
                    Messager.Show("E013", lblCalcUserTitle.Content)
                    txtMeasUserId.Focus()
                    Return False
                End If

                ' Compares the typed id itself, not the label, against the marker strings.
                Select Case measUserId
                    Case "Unread data", "SV not registered data", "SV not registered data"
                        Messager.Show("E013", lblCalcUserTitle.Content)
                        txtMeasUserId.Focus()
                        Return False

                End Select

            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Styles the name label in two passes. The first sets colour and bold from MeasUserAuthType
    ''' for NG and the two SV types. The second looks at the label text: the marker strings override
    ''' the colour, and any other text turns white but keeps the bold from the first pass. For
    ''' example, auth type NG with an ordinary name ends up white and bold. Empty text keeps
    ''' whatever colour the first pass or an earlier call left.
    ''' </summary>
    Private Sub SetMeasUser()
        lblCalcUserName.FontWeight = System.Windows.FontWeights.Normal
        Select Case MeasUserAuthType
            Case CStr(Structures.POCTAuthType.NG)
                lblCalcUserName.Foreground = Application.Current.Resources.Item("NODataColor")
                lblCalcUserName.FontWeight = System.Windows.FontWeights.Bold

            Case CStr(Structures.POCTAuthType.SVNoLock), CStr(Structures.POCTAuthType.SVLock)
                lblCalcUserName.Foreground = Application.Current.Resources.Item("NGDataColor")
                lblCalcUserName.FontWeight = System.Windows.FontWeights.Bold

        End Select

        Select Case lblCalcUserName.Text
            Case ""
                lblCalcUserName.Text = String.Empty
            Case "Unread data"
                lblCalcUserName.Foreground = Application.Current.Resources.Item("NODataColor")
                lblCalcUserName.FontWeight = System.Windows.FontWeights.Bold
            Case "SV not registered data", "SV not registered data"
                lblCalcUserName.Foreground = Application.Current.Resources.Item("NGDataColor")
                lblCalcUserName.FontWeight = System.Windows.FontWeights.Bold
            Case Else
                lblCalcUserName.Foreground = Brushes.White
        End Select

        ' Every style change can come from new user data, so the OK state is recomputed here as
        ' well.
        SetBtnEnable()

    End Sub

    ''' <summary>
    ''' Starts from enabled and lets each rule switch it off. OK is disabled by an empty order
    ''' number, by an empty name when IsUserIdOk rejects the id, by the "SV not registered data"
    ''' marker when IsCheckNGData is set, and by "Unread data". For example, order "A1" with an
    ''' empty name and an id that IsUserIdOk accepts stays enabled.
    ''' </summary>
    Private Sub SetBtnEnable()
        Dim flgEnable As Boolean = True
        Dim orderNo, userName, name As String

        orderNo = Trim(txtOrderId.Text)
        If orderNo = String.Empty Then
            flgEnable = False
        End If

        userName = Trim(lblCalcUserName.Text)
        If userName = String.Empty Then
            If Not POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) Then
                flgEnable = False
            End If
        End If
        If POCTCom.IsCheckNGData Then
            name = Trim(lblCalcUserName.Text)
            If name = "SV not registered data" OrElse name = "SV not registered data" Then
                flgEnable = False
            End If
        End If

        If Trim(lblCalcUserName.Text) = "Unread data" Then
            flgEnable = False
        End If

        BtnOK.IsEnabled = flgEnable


    End Sub

    ''' <summary>
    ''' Chooses the initial focus by IsEnabled; Load changes IsReadOnly and Focusable on the order
    ''' box, not IsEnabled.
    ''' </summary>
    Private Sub SetEditData_ContentRendered(sender As Object, e As EventArgs)
        Try
            If txtOrderId.IsEnabled Then
                txtOrderId.Focus()
            Else
                txtMeasUserId.Focus()
            End If

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Device, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            POCTMng.Common.Log.AddErrLog(ex, "")
        End Try
    End Sub

    Private Sub BtnRegistMeasUser_Click(sender As Object, e As RoutedEventArgs) Handles BtnRegistMeasUser.Click
        Try
            Dim viewModel As New RegistMeasUserViewModel()
            Dim view As New RegistMeasUserView()

            ' 自分を親にする
            view.Owner = Application.Current.Windows.OfType(Of Window)().SingleOrDefault(Function(w) w.IsActive)

            ' An id shown with "Unread data" is not passed on, so the registration dialog opens
            ' with an empty id.
            Dim measUserId As String = Trim(txtMeasUserId.Text)
            If (Me.lblCalcUserName.Text = "Unread data") Then
                measUserId = String.Empty
            End If
            viewModel.MeasUserId = measUserId

            ' 関連付ける(ViewからViewModelのデータを読み込む’そのため、ViewからViewModelを指定する)
            view.GrdHome.DataContext = viewModel

            ' ダイアログ表示
            view.ShowDialog()

            ' The returned id replaces the box only when the box is empty or marked unread. The
            ' name is then looked up again, and a missing name gets the marker when the id is
            ' non-empty or IsUserIdOk accepts it.
            If view.DialogResult = True Then
                If Me.txtMeasUserId.Text = String.Empty OrElse Me.lblCalcUserName.Text = "Unread data" Then
                    Me.txtMeasUserId.Text = viewModel.MeasUserId
                End If
                Dim name As String = POCTCom.GetUserName(Trim(Me.txtMeasUserId.Text))
                If name = String.Empty Then
                    If POCTCom.IsUserIdOk(Trim(Me.txtMeasUserId.Text)) OrElse Trim(Me.txtMeasUserId.Text) <> String.Empty Then
                        name = "SV not registered data"
                    End If
                End If
                Me.lblCalcUserName.Text = name
                Call SetMeasUser()
            End If

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens order registration prefilled with the current order and patient, and copies its
    ''' OrderId, OrderDate and patient fields back unconditionally once Display returns.
    ''' </summary>
    Private Sub BtnRegistOrder_Click(sender As Object, e As RoutedEventArgs) Handles BtnRegistOrder.Click
        Try
            Dim registOrder As New OrderRegist.MainWindow

            registOrder.Display(0, Trim(txtOrderId.Text), lblPatientId.Text, lblPatientName.Text, "", CType(0, OrderRegist.Structures.TimeZoneDiv))

            txtOrderId.Text = registOrder.OrderId
            lblOrderDate.Text = Common.Text.GetDateYMDKanjibyStr(Common.Text.GetDateByDigit8(registOrder.OrderDate))
            lblPatientId.Text = registOrder.PatientId
            lblPatientName.Text = registOrder.PatientName

            SetBtnEnable()

        Catch ex As Exception
            ' 関数出入り口のログ書き込み
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Documentation, CLASS_NAME, EventLogEntryType.[Error], ex.Message)
            My.Application.ErrMsg("OrderEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared update flag and creates the helpers that every handler uses. The master
    ''' record at index 0 is read inside Using, so that data access object is disposed right after
    ''' loading.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows Form Designer で必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        IsUpdate = False

        POCTCom = New POCTCommon
        Messager = New KeyMessage()

        POCTCommon.IsUpdateMeasUserFlg = False

        _DataOrderDao = New Common.DataOrderDao

        _DataInfMeasUserDao = New Common.DataInfMeasUserDao

        Using DataInfPOCTMasterDao As New Common.DataInfPOCTMasterDao
            DataInfPOCTMasterDao.load()
            DataInfPOCTMasterRec = DataInfPOCTMasterDao.GetRecord(0)
        End Using

    End Sub

End Class
