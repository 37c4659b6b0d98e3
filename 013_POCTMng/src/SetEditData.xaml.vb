' Lets the user change the measurer and patient attached to one glucose measurement and returns
' the result through its public properties. The caller fills the properties, and Load copies them
' into the controls; the measurement fields are only shown. Typing an ID and leaving the box, or
' using the search and register dialogs, looks up the name. SetMeasUser or SetPatient then colours
' the name label and calls SetBtnEnable, which decides whether OK is enabled. OK runs CheckInput,
' normalises both IDs, re-reads the names and sets IsUpdate True; Cancel sets it False. The shared
' POCTCommon.IsUpdateMeasUserFlg and the static return fields of MeasUserSearchViewModel are state
' shared with other windows.
Imports LogLib.LogWriter
Imports PatientInfo.DB
Imports POCTMng.Common
Imports System.Text.RegularExpressions
Imports Master.DB
Imports WPFEx
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class SetEditData
    Inherits System.Windows.Window

    ''' <summary>
    ''' Passed to WriteActionLog in every catch block so that logged errors name this window.
    ''' </summary>
    Const CLASS_NAME As String = "SetEditData"

    'No.213 メッセージ管理クラス追加 2013.11.09 Add
    Private Messager As KeyMessage

    '共通クラス
    Private POCTCom As POCTCommon

    ''' <summary>
    ''' Output flag read by the caller after the window closes: the constructor and Cancel leave it
    ''' False, and only a successful OK sets it True.
    ''' </summary>
    Private _IsUpdate As Boolean
    ''' <summary>
    ''' On entry this seeds the measurer ID text box in Load; on OK it is overwritten with the
    ''' trimmed, digit-adjusted text of that box.
    ''' </summary>
    Private _CalcId As String       'No.213 パラメータID(string型に変換) 2013.11.09 Change
    Private _CalcName As String     '測定者名
    ''' <summary>
    ''' On entry this goes through GetZeroEntryPatientId before it is shown; on OK it is replaced by
    ''' the trimmed, digit-adjusted patient ID text.
    ''' </summary>
    Private _PatientId As String       'No.213 パラメータID(string型に変換) 2013.11.09 Change
    Private _PatientName As String     '患者名
    ''' <summary>
    ''' Set to Comp only by a successful OK; otherwise it keeps whatever value the caller assigned.
    ''' </summary>
    Private _EditBtnType As Structures.EditBtnType
    Private _OrderUnreadFlg As Structures.OrderUnreadDiv

    ''' <summary>
    ''' The measurement details from here on are input only: Load shows most of them in labels and
    ''' nothing in this window changes them.
    ''' </summary>
    Private _CalcDate As String            '測定日 2013.06.03
    Private _CalcTime As String            '測定時間
    Private _CalcGlucose As Integer        '測定結果
    Private _Mark As Structures.MarkDiv    '備考
    Private _MarkDivName As String
    Private _CauseId As String
    Private _CauseName As String
    Private _HLDiv As String               '高血糖・低血糖
    Private _TimeZoneId As String          'タイムゾーンＩＤ
    Private _TimeZoneName As String        'タイムゾーンＩＤ名 
    Private _LotNo As String          'Lot.No             'No.312 2013.06.11 Add
    Private _CalcSeq As String        '測定連番 
    Private _SerialNo As String      'シリアルナンバー
    ''' <summary>
    ''' These two hold text but are matched against numeric cases in SetMeasUser and SetPatient, so
    ''' they are expected to contain numeric text; OK also passes them into the name lookups.
    ''' </summary>
    Private _MeasUserAuthType As String  'SV照合結果(測定者用) '
    Private _PatientAuthType As String  'SV照合結果(患者用) '

    'マスタテーブル
    Private MasterRec As DataMasterDao.DataMaster


    Public Property IsUpdate() As Boolean
        Get
            Return _IsUpdate
        End Get
        Set(ByVal value As Boolean)
            _IsUpdate = value
        End Set
    End Property
    'No.213 パラメータID(string型に変換) 2013.11.09 Change
    Public Property CalcId() As String
        Get
            Return _CalcId
        End Get
        Set(ByVal value As String)
            _CalcId = value
        End Set
    End Property
    ''' <summary>
    ''' Read back from the label on Cancel and from GetUserNameStatusUpd on OK, so after close it
    ''' reflects this window, not the caller's original value.
    ''' </summary>
    Public Property CalcName() As String
        Get
            Return _CalcName
        End Get
        Set(ByVal value As String)
            _CalcName = value
        End Set
    End Property
    'No.213 パラメータID(string型に変換) 2013.11.09 Change
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(ByVal value As String)
            _PatientId = value
        End Set
    End Property
    ''' <summary>
    ''' When the incoming value is exactly "Unread data" and no name is found for the ID, Load keeps
    ''' that marker instead of showing the not-registered text.
    ''' </summary>
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(ByVal value As String)
            _PatientName = value
        End Set
    End Property
    Public Property EditBtnType() As Structures.EditBtnType
        Get
            Return _EditBtnType
        End Get
        Set(ByVal value As Structures.EditBtnType)
            _EditBtnType = value
        End Set
    End Property
    Public Property OrderUnreadFlg() As Structures.OrderUnreadDiv
        Get
            Return _OrderUnreadFlg
        End Get
        Set(ByVal value As Structures.OrderUnreadDiv)
            _OrderUnreadFlg = value
        End Set
    End Property

    Public Property CalcDate() As String        '測定日 Setの日付に変更した
        Get
            Return _CalcDate
        End Get
        Set(ByVal value As String)        '測定日 Setの日付に変更した
            _CalcDate = value
        End Set
    End Property

    Public Property CalcTime() As String
        Get
            Return _CalcTime
        End Get
        Set(ByVal value As String)
            _CalcTime = value
        End Set
    End Property
    ''' <summary>
    ''' Shown as is when UnitFlg is "1", otherwise converted by GetTransValuemmolDisp; it also goes
    ''' to GetCauseName together with CauseId.
    ''' </summary>
    Public Property CalcGlucose() As Integer
        Get
            Return _CalcGlucose
        End Get
        Set(ByVal value As Integer)
            _CalcGlucose = value
        End Set
    End Property
    Public Property Mark() As Structures.MarkDiv
        Get
            Return _Mark
        End Get
        Set(ByVal value As Structures.MarkDiv)
            _Mark = value
        End Set
    End Property
    Public Property MarkDivName() As String
        Get
            Return _MarkDivName
        End Get
        Set(ByVal value As String)
            _MarkDivName = value
        End Set
    End Property
    Public Property CauseId() As String
        Get
            Return _CauseId
        End Get
        Set(ByVal value As String)
            _CauseId = value
        End Set
    End Property
    Public Property CauseName() As String
        Get
            Return _CauseName
        End Get
        Set(ByVal value As String)
            _CauseName = value
        End Set
    End Property
    ''' <summary>
    ''' Passed to the Hinkai helpers, which return both the high/low label text and its font colour.
    ''' </summary>
    Public Property HLDiv() As String
        Get
            Return _HLDiv
        End Get
        Set(ByVal value As String)
            _HLDiv = value
        End Set
    End Property

    Public Property TimeZoneId() As String
        Get
            Return _TimeZoneId
        End Get
        Set(ByVal value As String)
            _TimeZoneId = value
        End Set
    End Property


    'タイムゾーンＩＤ名 
    Public Property TimeZoneName() As String
        Get
            Return _TimeZoneName
        End Get
        Set(ByVal value As String)
            _TimeZoneName = value
        End Set
    End Property


    Public Property LotNo() As String       'No.312 2013.06.11 Add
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

    'シリアル番号
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set(ByVal value As String)
            _SerialNo = value
        End Set
    End Property
    'SV照合結果(測定者用) '
    Public Property MeasUserAuthType() As String
        Get
            Return _MeasUserAuthType
        End Get
        Set(ByVal value As String)
            _MeasUserAuthType = value
        End Set
    End Property
    'SV照合結果(患者用) '
    Public Property PatientAuthType() As String
        Get
            Return _PatientAuthType
        End Get
        Set(ByVal value As String)
            _PatientAuthType = value
        End Set
    End Property


    '最終の担当者情報
    Private _DataInfMeasUserDao As DataInfMeasUserDao
    '装置情報
    Private DataInfPOCTMasterRec As DataInfPOCTMasterDao.Record


    ''' <summary>
    ''' The properties start at their defaults and must be set by the caller before Load.
    ''' GetRecord(0) is used on both tables, so each is expected to hold at least one record after
    ''' its Load.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーに必要です。
        InitializeComponent()

        Me.IsUpdate = False

        POCTCom = New POCTCommon
        'No.203 メッセージ管理クラス追加 2013.11.09 Add
        Messager = New KeyMessage

        ' This shared static flag is reset for every new window. It turns True only through OK or
        ' the register buttons, so afterwards it tells other code whether this window changed
        ' measurer or patient data.
        POCTCommon.IsUpdateMeasUserFlg = False

        'マスタ読込
        Using masterDao As New Common.DataMasterDao
            masterDao.Load()
            Me.MasterRec = masterDao.GetRecord(0)
        End Using

        '最終の担当者情報
        _DataInfMeasUserDao = New Common.DataInfMeasUserDao()

        '装置情報の取得
        Using dao As New Common.DataInfPOCTMasterDao
            dao.load()
            Me.DataInfPOCTMasterRec = dao.GetRecord(0)
        End Using

    End Sub

    'キャンセル
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnCancel.Click
        ' CalcName and PatientName take the label text as it stands at close, including any lookup
        ' made while the window was open. IsUpdate False is what marks the result as cancelled.
        Try
            '変更フラグを戻す
            Me.IsUpdate = False
            'キャンセル時は元の値に戻す
            Me.CalcName = lblCalcUserName.Text      '測定者名
            Me.PatientName = lblPatientName.Text

            Me.Close()
        Catch ex As Exception
            ' A failure here is logged with point ID 3 and the handler returns, so the window
            ' stays open if Close was not reached.
            WriteActionLog(CType(3, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try

    End Sub

    'OK
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnOK.Click
        ' The steps run in a fixed order. CheckInput must pass first. The IDs must be normalised
        ' before the name lookups, because those lookups take Me.CalcId and Me.PatientId. The
        ' flags are set only after both names are resolved.
        Try
            'チェック
            If CheckInput() = False Then
                Exit Sub
            End If

            '余分な文字を取って、桁数を調整
            Me.CalcId = POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text))
            Me.PatientId = POCTCom.getConvPatientIdDigit(Trim(txtPatientId.Text))

            ' The returned names replace whatever the labels showed, and the third argument True
            ' is passed to both POCTCom lookups.
            Me.CalcName = POCTCom.GetUserNameStatusUpd(Me.CalcId, MeasUserAuthType, True)
            Me.PatientName = POCTCom.GetPatientNameStatusUpd(Me.PatientId, PatientAuthType, True)

            Me.IsUpdate = True

            Me.EditBtnType = Structures.EditBtnType.Comp
            ' Signals through shared state that measurer or patient data was changed in this
            ' window.
            POCTCommon.IsUpdateMeasUserFlg = True

            Me.Close()
        Catch ex As Exception
            WriteActionLog(CType(3, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Errors are reported through ErrMsg and the window stays open; IsUpdate is already
            ' True if the failure comes after it was set.
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The search dialog takes and returns its values through static properties of
    ''' MeasUserSearchViewModel, so they are seeded just before ShowDialog and read right after it.
    ''' The incoming ID is digit-adjusted without trimming, and the name is the current label text.
    ''' </summary>
    Private Sub BtnSetMeasUser_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnSetMeasUser.Click
        Try

            '測定者検索ダイアログ
            Dim vm As New MeasUserSearchViewModel

            Dim dlg As New MeasUserSearchView

            ' The owner is the window that reports IsActive; SingleOrDefault gives Nothing when
            ' none is active and throws if more than one is.
            dlg.Owner = Application.Current.Windows.OfType(Of Window).SingleOrDefault(Function(w) w.IsActive = True)

            dlg.GrdHome.DataContext = vm

            MeasUserSearchViewModel.RetMeasUserId = POCTCom.getConvMeasIdDigit(txtMeasUserId.Text)
            MeasUserSearchViewModel.RetMeasUserName = lblCalcUserName.Text

            dlg.ShowDialog()

            '戻り値をコントロールに設定
            txtMeasUserId.Text = MeasUserSearchViewModel.RetMeasUserId
            ' Writing the controls directly raises no focus event, so the name comes from the
            ' dialog and is not looked up again; SetMeasUser then recolours the label and
            ' re-evaluates OK.
            lblCalcUserName.Text = MeasUserSearchViewModel.RetMeasUserName

            SetMeasUser()
        Catch ex As Exception
            WriteActionLog(CType(3, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' After SearchPatientUser, the two local variables are written back to the controls as they
    ''' then stand, and SetPatient updates the colour and the OK button.
    ''' </summary>
    Private Sub BtnSetPatient_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnSetPatient.Click
        Try
            Dim searchPatientId = Trim(txtPatientId.Text)
            Dim searchPatientName = lblPatientName.Text

            '患者検索ダイアログ
            POCTCom.SearchPatientUser(searchPatientId, searchPatientName)

            txtPatientId.Text = searchPatientId
            lblPatientName.Text = searchPatientName

            SetPatient()
        Catch ex As Exception
            WriteActionLog(CType(3, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs whenever focus leaves the measurer ID box, including a click on Cancel or OK. If
    ''' IsUserIdOk accepts the trimmed text, no lookup is done and the name label is cleared.
    ''' Otherwise the name is looked up by the digit-adjusted ID, and a failed lookup on a non-empty
    ''' ID shows "SV not registered data".
    ''' </summary>
    Private Sub txtMeasUserId_PreviewLostKeyboardFocus(ByVal sender As Object, ByVal e As System.Windows.Input.KeyboardFocusChangedEventArgs) Handles txtMeasUserId.PreviewLostKeyboardFocus
        '入力終了


        Try
            Dim username As String = String.Empty

            'IDチェックOKか
            If POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) = False Then
                'ユーザー名を取得
                username = POCTCom.GetUserName(POCTCom.getConvMeasIdDigit(Trim(txtMeasUserId.Text)))
                'ユーザー名がない場合
                If username = String.Empty Then
                    'IDチェックOKか、IDが入力されているか
                    If POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) = True _
                        OrElse Trim(txtMeasUserId.Text) <> String.Empty Then
                        '未登録データ
                        username = "SV not registered data"
                    End If
                End If
            End If

            '担当者名
            lblCalcUserName.Text = username

            ' This call is what recolours the label and recomputes the OK button after every edit
            ' of the ID.
            SetMeasUser()

        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Only a plain Enter counts, so Shift+Enter or Ctrl+Enter do nothing. The handler is removed
    ''' before it is added again so that repeated Enter presses never attach it more than once. If
    ''' sender is not a UIElement, TryCast gives Nothing, and the resulting exception is logged.
    ''' </summary>
    Private Sub txtMeasUserId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtMeasUserId.KeyDown
        Try
            If Keyboard.Modifiers = ModifierKeys.None And e.Key = Key.Enter Then
                Dim IsEnterKeyDown As UIElement = TryCast(sender, UIElement)
                RemoveHandler IsEnterKeyDown.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
                AddHandler IsEnterKeyDown.PreviewLostKeyboardFocus, AddressOf txtMeasUserId_PreviewLostKeyboardFocus
            End If
        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Looks the name up by the trimmed ID with no digit adjustment. When nothing is found,
    ''' IsPatientIdNoread picks between "Unread data" and "SV not registered data", and these two
    ''' markers then drive the colours, the OK button and CheckInput.
    ''' </summary>
    Private Sub txtPatientId_PreviewLostKeyboardFocus(ByVal sender As Object, ByVal e As System.Windows.Input.KeyboardFocusChangedEventArgs) Handles txtPatientId.PreviewLostKeyboardFocus
        '入力終了

        Try
            Dim dispPatientName As String = POCTCom.GetPatientName(Trim(txtPatientId.Text))
            '患者名がない場合
            If dispPatientName = String.Empty Then
                'IDが未読取データか
                If POCTCom.IsPatientIdNoread(Trim(txtPatientId.Text)) = True Then
                    '未読取データ
                    dispPatientName = "Unread data"
                Else
                    '未登録データ
                    dispPatientName = "SV not registered data"
                End If
            End If

            '患者名
            lblPatientName.Text = dispPatientName

            SetPatient()

        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Same Enter-key handling as the measurer box, applied to the patient ID lost-focus handler.
    ''' </summary>
    Private Sub txtPatientId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtPatientId.KeyDown
        Try
            If Keyboard.Modifiers = ModifierKeys.None And e.Key = Key.Enter Then
                Dim IsEnterKeyDown As UIElement = TryCast(sender, UIElement)
                RemoveHandler IsEnterKeyDown.PreviewLostKeyboardFocus, AddressOf txtPatientId_PreviewLostKeyboardFocus
                AddHandler IsEnterKeyDown.PreviewLostKeyboardFocus, AddressOf txtPatientId_PreviewLostKeyboardFocus
            End If
        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Fills every control from the properties, so it must run after they are set. A wait cursor is
    ''' shown, and the Finally block restores it even if an exception is reported. SetMeasUser and
    ''' SetPatient run last so that colours and the OK state reflect the labels just filled; the
    ''' second call's SetBtnEnable sees both names.
    ''' </summary>
    Public Sub Load()

        'カーソルの変更
        Mouse.OverrideCursor = Cursors.Wait

        Try


            ' The label combines the date formatted by GetDateYMDKanji with CalcTime converted to
            ' a string and then formatted, joined by a space.
            lblCalcDate.Text = Common.Text.GetDateYMDKanji(Me.CalcDate) + " " + Common.Text.GetFormatTimeKanji(Common.Text.GetConvertTimeToString(Me.CalcTime)) '日付 '

            txtMeasUserId.Text = Me.CalcId

            ' Unlike the lost-focus handler, this looks the name up by the raw trimmed CalcId
            ' without digit adjustment.
            lblCalcUserName.Text = POCTCom.GetUserName(Trim(txtMeasUserId.Text))

            ' An empty ID leaves an empty name. A non-empty ID with no match shows the
            ' not-registered marker, which SetMeasUser colours.
            If Trim(txtMeasUserId.Text) <> String.Empty AndAlso lblCalcUserName.Text = String.Empty Then
                '未登録データ

                lblCalcUserName.Text = "SV not registered data"
            End If


            ' Example: the ID is non-empty, no name is found and PatientName was "Unread data", so
            ' the label keeps "Unread data" and SetBtnEnable disables OK until a resolvable
            ' patient is entered.
            Me.txtPatientId.Text = POCTCom.GetZeroEntryPatientId(Me.PatientId)
            lblPatientName.Text = POCTCom.GetPatientName(Trim(txtPatientId.Text))

            If Trim(txtPatientId.Text) <> String.Empty AndAlso lblPatientName.Text = String.Empty Then
                '患者名がない場合

                If Me.PatientName = "Unread data" Then
                    lblPatientName.Text = Me.PatientName
                Else
                    '未登録データ
                    lblPatientName.Text = "SV not registered data"
                End If
            End If

            ' lblTz is a Label, so the text goes into Content rather than Text.
            lblTz.Content = Me.TimeZoneName

            Dim glucose As Integer = Me.CalcGlucose
            lblGlucose.Text = glucose.ToString()

            ' Any UnitFlg other than "1", including an empty one, switches to the converted value
            ' and the mmol/L unit. Example: glucose 100 with UnitFlg "0" shows
            ' GetTransValuemmolDisp(100) in place of "100".
            If Me.MasterRec.UnitFlg <> "1" Then
                lblGlucose.Text = Common.MathCalc.GetTransValuemmolDisp(glucose)
                lblGlucoseUnit.Content = "mmol/L"
            End If

            lblSerialNo.Text = Me.SerialNo


            lblHiLo.Content = ExSMBG.Hinkai.GetHLFlgName(HLDiv)
            lblHiLo.Foreground = ExSMBG.Hinkai.GetHLFlgFontColor(HLDiv)
            lblMark.Text = ExSMBG.Hinkai.GetDivName(Me.Mark, False)
            lblCause.Text = POCTCommon.GetCauseName(glucose, Me.CauseId)


            lblLonNo.Text = Me.LotNo        'No.312 2013.06.11 Add

            '担当者以外の場合の色設定
            Call SetMeasUser()

            '患者以外の場合の色設定
            Call SetPatient()


        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        Finally
            'カーソルを元に戻す
            Mouse.OverrideCursor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns False at the first failed rule, after showing its message and focusing the box to
    ''' fix. The order is: empty patient name (E001), "Unread data" patient (E017), not-registered
    ''' patient when IsPatientNameCheckKbn (E017), then measurer rules E001, E037, E036 and E013.
    ''' The result is assigned to the function name, so every early Exit Function returns False.
    ''' </summary>
    Private Function CheckInput() As Boolean
        CheckInput = False

        'メッセージで使用するコントロールのタイトルの名前

        '患者名
        Dim inputPatientName As String = Trim(lblPatientName.Text)
        If inputPatientName = String.Empty Then
            'メッセージ表示
            Messager.Show("E001", lblPatientTitle.Content)

            txtPatientId.Focus()
            Exit Function
        End If

        If inputPatientName = "Unread data" Then
            'メッセージ表示
            Messager.Show("E017", lblPatientTitle.Content)

            txtPatientId.Focus()
            Exit Function
        End If

        ' A not-registered patient blocks OK only when IsPatientNameCheckKbn is True, the same
        ' condition SetBtnEnable uses for the button.
        If inputPatientName = "SV not registered data" OrElse inputPatientName = "SV not registered data" Then
            If POCTCom.IsPatientNameCheckKbn() = True Then
                'メッセージ表示
                Messager.Show("E017", lblPatientTitle.Content)

                txtPatientId.Focus()
                Exit Function
            End If
        End If

        '担当者ID
        Dim measUserId As String = Trim(txtMeasUserId.Text)
        'IDの桁チェック
        If POCTCom.IsUserIdOk(measUserId) = False Then
            ' An empty measurer ID is rejected only when IsUserIdOk also rejects it; if IsUserIdOk
            ' accepts empty text, the empty ID passes on.
            If measUserId Is Nothing OrElse measUserId = String.Empty Then
                'メッセージ表示
                Messager.Show("E001", lblCalcUserTitle.Content)
                txtMeasUserId.Focus()
                Exit Function
            End If
        End If

        '半角英数字記号入力
        If measUserId <> String.Empty AndAlso Regex.IsMatch(measUserId, "^[!-~]+$") = False Then
            '形式に誤りがあります。【半角英数と記号】のみ入力可能です。
            'メッセージ表示
            Messager.Show("E037", lblCalcUserTitle.Content)

            txtMeasUserId.Focus()

            Exit Function
        End If
        '入力桁数チェック
        If Len(measUserId) > 15 Then
            'メッセージ表示
            Messager.Show("E036", lblCalcUserTitle.Content, 15)
            txtMeasUserId.Focus()
            Exit Function
        End If

        '登録されていないデータの場合、照合NGか　の場合、チェックする
        If POCTCom.IsCheckNGData = True AndAlso measUserId <> String.Empty AndAlso measUserId <> POCTCom.GetInitUserId Then
            Dim username As String = POCTCom.GetUserName(measUserId)
            '該当なしの場合
            If username = String.Empty Then
                'メッセージ表示
                Messager.Show("E013", lblCalcUserTitle.Content)

                txtMeasUserId.Focus()

                Exit Function
            Else
                Select Case measUserId
                    Case "Unread data", "SV not registered data", "SV not registered data"
                        'メッセージ表示
                        Messager.Show("E013", lblCalcUserTitle.Content)

                        txtMeasUserId.Focus()

                        Exit Function
                End Select
            End If

        End If


        CheckInput = True
    End Function

    ''' <summary>
    ''' Colours the measurer name in two passes. The first pass sets colour and bold from
    ''' MeasUserAuthType: 3 gives NODataColor, 1 or 2 give NGDataColor. The second pass overrides
    ''' the colour by label text, so the auth colour survives only on an empty label. Example: auth
    ''' type "1" with a found name shows white text that stays bold.
    ''' </summary>
    Private Sub SetMeasUser()

        '担当者名の色
        lblCalcUserName.FontWeight = FontWeights.Normal
        Select Case MeasUserAuthType
            Case 3
                lblCalcUserName.Foreground = My.Application.Resources("NODataColor")
                lblCalcUserName.FontWeight = FontWeights.Bold
            Case 1, 2
                lblCalcUserName.Foreground = My.Application.Resources("NGDataColor")
                lblCalcUserName.FontWeight = FontWeights.Bold
        End Select

        ' The marker strings get fixed colours. Any other non-empty name turns white without
        ' resetting the font weight set above.
        Select Case lblCalcUserName.Text
            Case ""
                lblCalcUserName.Text = String.Empty
            Case "Unread data"
                lblCalcUserName.Foreground = My.Application.Resources("NODataColor")
                lblCalcUserName.FontWeight = FontWeights.Bold
            Case "SV not registered data"
                lblCalcUserName.Foreground = My.Application.Resources("ErrDataColor")
                lblCalcUserName.FontWeight = FontWeights.Bold
            Case "SV not registered data"
                lblCalcUserName.Foreground = My.Application.Resources("NGDataColor")
                lblCalcUserName.FontWeight = FontWeights.Bold
            Case Else
                lblCalcUserName.Foreground = Brushes.White
        End Select

        ' Each recolour also re-evaluates the OK button, so the button state always follows the
        ' latest label text.
        SetBtnEnable()
    End Sub
    ''' <summary>
    ''' Same two-pass colouring as SetMeasUser, except that only auth types 3 and 1 are coloured and
    ''' the not-registered marker uses NGDataColor.
    ''' </summary>
    Private Sub SetPatient()

        '患者の色
        lblPatientName.FontWeight = FontWeights.Normal
        Select Case PatientAuthType
            Case 3
                lblPatientName.Foreground = My.Application.Resources("NODataColor")
                lblPatientName.FontWeight = FontWeights.Bold
            Case 1
                lblPatientName.Foreground = My.Application.Resources("NGDataColor")
                lblPatientName.FontWeight = FontWeights.Bold
        End Select

        Select Case lblPatientName.Text
            Case ""
                lblPatientName.Text = String.Empty
            Case "Unread data"
                lblPatientName.Foreground = My.Application.Resources("NODataColor")
                lblPatientName.FontWeight = FontWeights.Bold
            Case "SV not registered data", "SV not registered data"
                lblPatientName.Foreground = My.Application.Resources("NGDataColor")
                lblPatientName.FontWeight = FontWeights.Bold
            Case Else
                lblPatientName.Foreground = Brushes.White
        End Select
        SetBtnEnable()
    End Sub

    ''' <summary>
    ''' OK starts enabled and any one rule disables it. The measurer name is empty and IsUserIdOk
    ''' rejects the ID. IsCheckNGData is set and the measurer label shows the not-registered marker.
    ''' The measurer label shows "Unread data". The patient is empty or "Unread data". The patient
    ''' is not registered while IsPatientNameCheckKbn holds. These mirror the CheckInput rules.
    ''' </summary>
    Private Sub SetBtnEnable()

        'OKボタン
        Dim enableOK As Boolean = True

        '担当者名
        Dim measUserName = Trim(lblCalcUserName.Text)
        If measUserName = String.Empty AndAlso POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) = False Then
            enableOK = False
        End If

        If POCTCom.IsCheckNGData = True Then
            Select Case Trim(lblCalcUserName.Text)
                Case "SV not registered data", "SV not registered data"
                    enableOK = False
                    If Me.DataInfPOCTMasterRec.MeasUserAuthKbn = "1" Then

                    End If
            End Select

        End If

        Select Case Trim(lblCalcUserName.Text)
            Case "Unread data"
                enableOK = False
        End Select

        '患者名
        Select Case Trim(lblPatientName.Text)
            Case String.Empty, "Unread data"
                enableOK = False
            ' Example: a found measurer and a not-registered patient with IsPatientNameCheckKbn
            ' False leave OK enabled, and CheckInput accepts the same case.
            Case "SV not registered data", "SV not registered data"
                If POCTCom.IsPatientNameCheckKbn() = True Then
                    enableOK = False
                End If
        End Select
        '(1)Name　は　空　の場合は、「Set」及び「OK]　ボタンをdisable
        '(2)Name に　未登録データ、エラーデータ　が入っている場合の場合は、
        'SV照合区分によって以下の動作をする

        BtnOK.IsEnabled = enableOK
    End Sub

    ''' <summary>
    ''' Focuses the measurer ID box when it is enabled, otherwise the patient ID box.
    ''' </summary>
    Private Sub SetEditData_ContentRendered(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If txtMeasUserId.IsEnabled = True Then
                txtMeasUserId.Focus()
            Else
                txtPatientId.Focus()
            End If

        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A measurer shown as "Unread data" is sent to the dialog with an empty ID. On a True result,
    ''' the dialog's ID is taken only when the box was empty or the label showed "Unread data";
    ''' otherwise the typed ID is kept. The name is then looked up again, and the shared flag is set
    ''' on every True result.
    ''' </summary>
    Private Sub BtnRegistMeasUser_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnRegistMeasUser.Click
        Try
            '測定者登録ダイアログ
            Dim vm As New RegistMeasUserViewModel
            Dim dlg As New RegistMeasUserView

            dlg.Owner = Application.Current.Windows.OfType(Of Window).SingleOrDefault(Function(w) w.IsActive = True)

            Dim measUserId As String = Trim(txtMeasUserId.Text)
            If lblCalcUserName.Text = "Unread data" Then
                measUserId = String.Empty
            End If
            vm.MeasUserId = measUserId

            dlg.GrdHome.DataContext = vm


            dlg.ShowDialog()

            ' DialogResult is a nullable Boolean, so a dialog closed without a result gives
            ' Nothing here, which the If treats as False.
            If dlg.DialogResult = True Then
                If txtMeasUserId.Text = String.Empty OrElse lblCalcUserName.Text = "Unread data" Then
                    txtMeasUserId.Text = vm.MeasUserId
                End If

                '選択内容をコントロールに設定
                Dim userName As String = POCTCom.GetUserName(Trim(txtMeasUserId.Text))
                If userName = String.Empty Then
                    'IDチェックOKか
                    If POCTCom.IsUserIdOk(Trim(txtMeasUserId.Text)) = True _
                        OrElse Trim(txtMeasUserId.Text) <> String.Empty Then
                        '未登録データ
                        userName = "SV not registered data"
                    End If
                End If
                lblCalcUserName.Text = userName
                SetMeasUser()

                POCTCommon.IsUpdateMeasUserFlg = True
            End If


        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' RegistPatientUser gets the trimmed ID and the current name. The shared flag is set when
    ''' either value differs from the controls after the call. The comparison uses the untrimmed
    ''' text box, so surrounding spaces alone also set it. The values are then written back, and
    ''' SetPatient refreshes colour and OK.
    ''' </summary>
    Private Sub BtnRegistPatient_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnRegistPatient.Click
        Try
            '患者登録
            Dim registPatientId As String = Trim(txtPatientId.Text)
            Dim registPatientName As String = lblPatientName.Text
            POCTCom.RegistPatientUser(registPatientId, registPatientName)

            If txtPatientId.Text <> registPatientId _
                OrElse lblPatientName.Text <> registPatientName Then
                POCTCommon.IsUpdateMeasUserFlg = True
            End If

            txtPatientId.Text = registPatientId
            lblPatientName.Text = registPatientName

            SetPatient()


        Catch ex As Exception
            WriteActionLog(CType(1, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("SetEditData." + System.Reflection.MethodInfo.GetCurrentMethod().Name + " Error:", ex, False)
            Exit Sub
        End Try
    End Sub

End Class
