' Backs an order registration form: it holds the order number, patient ID, patient name, date and
' time zone choice as change-notifying properties, checks them, and writes one order inside a
' database transaction. Setting PatientId pads it with zeros when the master record asks for that
' and looks up the patient name, and the name setter then refreshes the name colour index.
' DataSave runs InputCheck and then RegistOrderData, which inserts the order, updates the
' unregistered-order date and adds a history row, rolling back if any step fails. After a
' successful commit the saved fields are left in ReturnValue as one comma-separated string. The
' patient search and patient registration windows can replace the patient ID and name.
Imports OrderRegist.Common
Imports OrderRegist.Common.DataMasterDao
Imports OrderRegist.Common.DataOrderDao
Imports OrderRegist.Common.DataOrderUnRegistDao
Imports OrderRegist.Common.DataOrderRirekiDao
Imports OrderRegist.Common.DataPatientDao

Public Class OrderRegistModel
    Inherits ViewModel

    Dim Messager As New KeyMessage
    Private _DataOrderDao As Common.DataOrderDao
    Private _DataPatientDao As Common.DataPatientDao
    ''' <summary>
    ''' First row of the master table, read once in the constructor; its IdMaxLength and
    ''' IdZeroPaddingEntry drive patient ID zero padding, so it must be loaded before any non-empty
    ''' PatientId is set.
    ''' </summary>
    Private MasterRec As DataMaster
    Private _DataOrderUnRegistDao As Common.DataOrderUnRegistDao
    Private _DataOrderRirekiDao As Common.DataOrderRirekiDao
    Private POCTCom As POCTCommon

#Region "フィールド"
    Private _OrderId As String
    Private _PatientId As String
    Private _PatientName As String
    Private _PatientForeColorIndex As Integer
    Private _OrderDate As String
    ''' <summary>
    ''' Filled with nine entries whose Id equals their list position (0 to 8), which DefOrderTzIndex
    ''' relies on when it indexes the list by enum value.
    ''' </summary>
    Private _OrderTzList As New List(Of CombItem)
    Private _OrderTzIndex As New CombItem
    Private _DefOrderTzIndex As Structures.TimeZoneDiv
    Private _IsFocusedOrderId As Boolean
    Private _IsFocusedPatientId As Boolean
    Private _RegistModeIns As Integer
    Private _ReturnValue As String
#End Region

#Region "コンストラクタ"
    Public Sub New()
        Try
            POCTCom = New POCTCommon
            _DataOrderDao = New Common.DataOrderDao
            _DataPatientDao = New Common.DataPatientDao
            _DataOrderUnRegistDao = New Common.DataOrderUnRegistDao
            _DataOrderRirekiDao = New Common.DataOrderRirekiDao
            ' Only record 0 of the master data is kept; the Using block disposes the DAO once that
            ' record has been read.
            Using masterdao As DataMasterDao = New DataMasterDao
                masterdao.Load()
                MasterRec = masterdao.GetRecord(0)
            End Using

            ' Assigning through the properties rather than the fields raises change notifications,
            ' and the PatientId setter also runs the patient name lookup once for the empty ID.
            Me.OrderId = String.Empty
            Me.PatientId = String.Empty
            SetTimezoneList()

            ' Now is a Date, so the string property stores its text form; InputCheck later tests
            ' that text with Common.Text.IsDateFormat.
            Me.OrderDate = Now

        Catch ex As Exception
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Throw ex
        End Try
    End Sub

#Region "項目名 - 時間帯"
    Private Sub SetTimezoneList()
        OrderTzList.Clear()
        ' Ids 0 to 8 match the range InputCheck accepts for the time zone.
        For i As Integer = 0 To 8
            OrderTzList.Add(New CombItem With {.Name = Common.Text.GetTimezoneAllNameByID(i), .Id = i})
        Next

        ' Starts with the first entry (Id 0) selected.
        Me.OrderTzIndex = _OrderTzList(0)
    End Sub
#End Region

#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' 依頼番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderId As String
        Get
            Return _OrderId
        End Get
        Set(value As String)
            _OrderId = value
            Me.RaisePropertyChanged("OrderId")
        End Set
    End Property

    ''' <summary>
    ''' 患者ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientId As String
        Get
            Return _PatientId
        End Get
        Set(value As String)
            _PatientId = value
            ' May reassign PatientId with the padded value, which re-enters this setter; the inner
            ' call finds the value already padded and stops, then this outer call looks the name
            ' up again and raises the notification a second time.
            SetPadZeroPatientId()

            SetPatientName()

            Me.RaisePropertyChanged("PatientId")
        End Set
    End Property

    ''' <summary>
    ''' 患者名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientName As String
        Get
            Return _PatientName
        End Get
        Set(value As String)
            _PatientName = value
            ' The colour index is recomputed on every name change, including when the name is the
            ' not-found message from SetPatientName.
            SetPatientForeColorIndex(_PatientName)
            Me.RaisePropertyChanged("PatientName")

        End Set
    End Property

    ''' <summary>
    ''' 霊長類区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientForeColorIndex As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(value As Integer)
            _PatientForeColorIndex = value
            Me.RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property

    Public Property OrderDate As String
        Get
            Return _OrderDate
        End Get
        Set(value As String)
            _OrderDate = value
            Me.RaisePropertyChanged("OrderDate")
        End Set
    End Property

    ''' <summary>
    ''' 時間帯リスト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderTzList As List(Of CombItem)
        Get
            Return _OrderTzList
        End Get
        Set(value As List(Of CombItem))
            _OrderTzList = value
            Me.RaisePropertyChanged("OrderTzList")
        End Set
    End Property

    ''' <summary>
    ''' 時間帯 インデックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OrderTzIndex As CombItem
        Get
            Return _OrderTzIndex
        End Get
        Set(value As CombItem)
            _OrderTzIndex = value
            Me.RaisePropertyChanged("OrderTzIndex")
        End Set
    End Property

    ''' <summary>
    ''' 時間帯 既定インデックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefOrderTzIndex As Structures.TimeZoneDiv
        Get
            Return _DefOrderTzIndex
        End Get
        Set(value As Structures.TimeZoneDiv)
            _DefOrderTzIndex = value
            ' Uses the enum's numeric value as a list position, so it must stay within 0 to 8 or
            ' the list access throws.
            OrderTzIndex = _OrderTzList(_DefOrderTzIndex)
        End Set
    End Property

    ''' <summary>
    ''' 依頼番号のフォーカス状態
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsFocusedOrderId As Boolean
        Get
            Return _IsFocusedOrderId
        End Get
        Set(value As Boolean)
            ' Clearing and notifying first means that setting True while already True still sends
            ' a False then True change, so a bound control can be focused again on each failed
            ' check.
            If _IsFocusedOrderId Then
                _IsFocusedOrderId = False
                RaisePropertyChanged("IsFocusedOrderId")
            End If
            _IsFocusedOrderId = value
            RaisePropertyChanged("IsFocusedOrderId")
        End Set
    End Property

    ''' <summary>
    ''' 患者IDのフォーカス状態
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsFocusedPatientId As Boolean
        Get
            Return _IsFocusedPatientId
        End Get
        Set(value As Boolean)
            If _IsFocusedPatientId Then
                _IsFocusedPatientId = False
                RaisePropertyChanged("IsFocusedPatientId")
            End If
            _IsFocusedPatientId = value
            RaisePropertyChanged("IsFocusedPatientId")
        End Set
    End Property

    ''' <summary>
    ''' 登録モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RegistModeIns As Integer
        Get
            Return _RegistModeIns
        End Get
        Set(value As Integer)
            _RegistModeIns = value
            Me.RaisePropertyChanged("RegistModeIns")
        End Set
    End Property

    ''' <summary>
    ''' 戻り値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReturnValue As String
        Get
            Return _ReturnValue
        End Get
        Set(value As String)
            _ReturnValue = value
        End Set
    End Property

#End Region

#Region "IF - 保存"
    Private Sub SetPadZeroPatientId()
        Try
            If _PatientId IsNot Nothing AndAlso _PatientId <> String.Empty Then
                ' Trim then PadLeft to IdMaxLength: with IdMaxLength 8, "123" becomes "00000123";
                ' a trimmed ID already at or over that length is not shortened, so only trimming
                ' can change it. The inequality test stops the recursive assignment once the value
                ' is in padded form.
                If IsZeroEntrySetting() AndAlso _PatientId <> Trim(_PatientId).PadLeft(MasterRec.IdMaxLength, "0") Then
                    PatientId = Trim(_PatientId).PadLeft(MasterRec.IdMaxLength, "0")
                End If
            End If
        Catch ex As Exception
            MainWindow.ErrLog("SetPadZeroPatientId Error:" & ex.Message)
            Throw ex
        End Try
    End Sub

    Private Function IsZeroEntrySetting() As Boolean
        Try
            Dim entry As Boolean = False
            ' And (not AndAlso) evaluates both tests; padding is on only when a positive maximum
            ' length is set and the flag is the text "1".
            If MasterRec.IdMaxLength > 0 And MasterRec.IdZeroPaddingEntry = "1" Then
                entry = True
            End If
            Return entry
        Catch ex As Exception
            MainWindow.ErrLog("IsZeroEntrySetting Error:" & ex.Message)
            Throw ex
        End Try
    End Function

    Private Sub SetPatientForeColorIndex(ByVal prmName As String)
        Me.PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, False)
    End Sub

    Private Sub SetPatientName()
        ' An empty result from GetPatientName is replaced by a fixed message saying the entered
        ' patient ID does not exist, and that message is shown as the name.
        Dim strPatienName As String = POCTCom.GetPatientName(_PatientId)
        If strPatienName = String.Empty Then
            strPatienName = "入力された患者IDは存在しません"
        End If
        Me.PatientName = strPatienName
    End Sub

    ''' <summary>
    '''  更新する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DataSave() As Boolean
        Dim blnFlg As Boolean = False
        Try
            ' InputCheck shows its own message and sets focus on failure, so nothing more is shown
            ' here.
            If Not InputCheck() Then
                Return blnFlg
            End If
            blnFlg = RegistOrderData()

            If blnFlg Then
                Messager.Show("I001")                  ' 登録が完了しました。
            Else
                Messager.Show("E021", "依頼簡易登録")  '      が失敗しました。
            End If
            Return blnFlg
        Catch ex As Exception
            ' Exceptions are logged and reported as False without showing a message.
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return blnFlg
        End Try
    End Function

    ''' <summary>
    ''' 入力チェック　
    ''' </summary>
    ''' <Returns>Boolean|更新データを設定できた場合 True</Returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Boolean
        ' Checks run in a fixed order and stop at the first failure, showing one message and, for
        ' order number and patient ID problems, setting the matching focus flag.
        Try
            '依頼番号必須チェック
            If _OrderId Is Nothing OrElse Trim(_OrderId) = String.Empty Then
                Messager.Show("E001", "依頼番号")  '["依頼番号"]が入力されていません。
                IsFocusedOrderId = True
                Return False
            End If
            ' 依頼番号は半角英数字以外許容しない
            If Not System.Text.RegularExpressions.Regex.IsMatch(_OrderId, "^[A-Za-z0-9]+$") Then
                Messager.Show("E037", "依頼番号")  '["依頼番号"]は半角英数字で入力してください。
                IsFocusedOrderId = True
                Return False
            End If
            ' 入力文字数オーバー
            If Len(_OrderId) > 15 Then
                Messager.Show("E036", "依頼番号", 15)
                IsFocusedOrderId = True
                Return False
            End If

            '患者ID必須チェック
            If _PatientId Is Nothing OrElse Trim(_PatientId) = String.Empty Then
                Messager.Show("E001", "患者ＩＤ")  '["患者ＩＤ"]が入力されていません。
                IsFocusedPatientId = True
                Return False
            End If
            ' 患者IDは半角英数字以外許容しない
            If Not System.Text.RegularExpressions.Regex.IsMatch(_PatientId, "^[A-Za-z0-9]+$") Then
                Messager.Show("E037", "患者ＩＤ")  '["患者ＩＤ"]は半角英数字で入力してください。
                IsFocusedPatientId = True
                Return False
            End If
            ' 入力文字数オーバー
            If Len(_PatientId) > 15 Then
                Messager.Show("E036", "患者ＩＤ", 15)
                IsFocusedPatientId = True
                Return False
            End If

            '患者存在チェック
            If POCTCom.GetPatientName(_PatientId) = String.Empty Then
                Messager.Show("E013", "患者ＩＤ")  '["患者ＩＤ"]が無効です。
                IsFocusedPatientId = True
                Return False
            End If
            '実施日必須チェック
            If _OrderDate Is Nothing OrElse Trim(_OrderDate) = String.Empty Then
                Messager.Show("E001", "実施日")  '["実施日"]が入力されていません。
                Return False
            End If
            '実施日形式チェック
            If Not Common.Text.IsDateFormat(_OrderDate) Then
                Messager.Show("E007", "実施日")   '["実施日"]が無効です。
                Return False
            End If
            '時間帯フォーマットチェック
            If _OrderTzIndex.Id < 0 OrElse 8 < _OrderTzIndex.Id Then
                Messager.Show("E007", "測定時間帯")  '["測定時間帯"]が無効です。
                Return False
            End If


            '新規登録と複合登録の場合
            If _RegistModeIns = 0 OrElse _RegistModeIns = 2 Then
                ' The date is converted with GetDateYMD, the same form RegistOrderData stores. A
                ' result not listed in any Case falls through and the check passes.
                Select Case _DataOrderDao.GetOrderEntryDiv(_OrderId, Common.Text.GetDateYMD(_OrderDate))
                    Case OrderEntryDiv.OrderNoDate_Complete_OK, OrderEntryDiv.OrderNoDate_Complete_NG
                        '依頼番号と実施日が一致している 　　（完了する）
                        '登録不可
                        Messager.Show("E007", "依頼番号・実施日")  '["依頼番号・実施日"]が無効です。
                        IsFocusedOrderId = True
                        Return False
                    ' Shows a warning box directly instead of through Messager, and blocks saving.
                    Case OrderEntryDiv.OrderNo_Complete_NG_Aru
                        '依頼番号のみ一致。 実施日は異なっている。未完　（削除後再登録する）（依頼番
                        '登録不可
                        System.Windows.MessageBox.Show("未完了の依頼番号データが既に登録されています。", "BRIDETEC SMBG Viewer", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.ServiceNotification)
                        IsFocusedOrderId = True
                        Return False
                    ' These results are allowed and fall through to return True.
                    Case OrderEntryDiv.OrderNo_Complete_NG, OrderEntryDiv.OrderDate_Complete_NG
                        '依頼番号のみ一致。未完。 　　　　　　　　　　　　 　　　　　（削除する）
                        '依頼番号のみ一致。 実施日は異なっている。未完(副依頼番号を登録して、登録した依頼番号に置き換え)
                        '登録可能
                End Select
            End If
        Catch ex As Exception
            ' An exception during checking is treated as a failed check.
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    '''     依頼データを登録する
    ''' </summary>
    ''' <Returns>Boolean</Returns>
    ''' <remarks></remarks>
    Private Function RegistOrderData() As Boolean
        ' Tracks whether a transaction is open so the exception handler rolls back only after
        ' BeginTransaction has run.
        Dim inTran As Boolean = False
        Try
            Dim ret As Boolean = False

            ' New orders start with status "1", the completion-off flag, an empty completion time
            ' and the registration flag on; LastAccessDatetime is the current local time as a
            ' 14-digit yyyyMMddHHmmss string.
            Dim tmpRec As New DataOrderDao.Record
            With tmpRec
                .OrderNo = _OrderId
                .OrderDate = Common.Text.GetDateYMD(_OrderDate)
                .PatientId = _PatientId
                .OrderStatus = "1"
                .OrderTz = _OrderTzIndex.Id
                .CompleteStatus = DataOrderDao.DefCompleteStatusOff
                .LastAccessDatetime = Now.ToString("yyyyMMddHHmmss")
                .RegistKbn = DataOrderDao.DefRegistKbnOn
                .CompleteDatetime = ""
            End With

            '  トランザクション開始
            MainWindow.DB.BeginTransaction()
            inTran = True

            ret = _DataOrderDao.Regist(tmpRec)

            If ret = False Then
                MainWindow.DB.RollbackTransaction()
                Return False
            End If

            ' Passes the already converted YMD date from the record, not the raw OrderDate text.
            ret = _DataOrderUnRegistDao.updateOrderDate(tmpRec.OrderNo, tmpRec.OrderDate)

            If ret = False Then
                MainWindow.DB.RollbackTransaction()
                Return False
            End If

            ret = RegistDataOrderRireki(tmpRec)

            If ret = False Then
                MainWindow.DB.RollbackTransaction()
                Return False
            End If

            '  トランザクション終了
            MainWindow.DB.CommitTransaction()
            inTran = False


            ' ReturnValue is set only after commit, as nine comma-separated fields in record
            ' order: OrderNo, OrderDate, PatientId, OrderStatus, OrderTz, CompleteStatus,
            ' LastAccessDatetime, RegistKbn, CompleteDatetime; the last is empty, so the string
            ' ends with a comma.
            With tmpRec
                Me.ReturnValue = .OrderNo
                Me.ReturnValue = Me.ReturnValue & "," & .OrderDate
                Me.ReturnValue = Me.ReturnValue & "," & .PatientId
                Me.ReturnValue = Me.ReturnValue & "," & .OrderStatus
                Me.ReturnValue = Me.ReturnValue & "," & .OrderTz
                Me.ReturnValue = Me.ReturnValue & "," & .CompleteStatus
                Me.ReturnValue = Me.ReturnValue & "," & .LastAccessDatetime
                Me.ReturnValue = Me.ReturnValue & "," & .RegistKbn
                Me.ReturnValue = Me.ReturnValue & "," & .CompleteDatetime
            End With
            ' ret is True here, since each earlier False has already returned.
            Return ret

        Catch ex As Exception
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            If inTran Then
                MainWindow.DB.RollbackTransaction()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    '''     依頼履歴を登録する
    ''' </summary>
    ''' <Returns>Boolean</Returns>
    ''' <remarks></remarks>
    Private Function RegistDataOrderRireki(ByVal tmpRec As DataOrderDao.Record) As Boolean
        Try
            ' Copies the order record's fields into a history record; CompleteDatetime is not
            ' copied.
            Dim tmpRec2 As New DataOrderRirekiDao.Record
            With tmpRec2
                .OrderNo = tmpRec.OrderNo
                .OrderDate = tmpRec.OrderDate
                ' IndexNo comes from GetMaxIndexNo for the same order number and date.
                .IndexNo = _DataOrderRirekiDao.GetMaxIndexNo(tmpRec.OrderNo, .OrderDate)
                .PatientId = tmpRec.PatientId
                .OrderStatus = tmpRec.OrderStatus
                .OrderTz = tmpRec.OrderTz
                .CompleteStatus = tmpRec.CompleteStatus
                .LastAccessDatetime = tmpRec.LastAccessDatetime
                .RegistKbn = tmpRec.RegistKbn
            End With
            ' The result of Regist is not checked, so this returns False only when an exception is
            ' thrown, which makes RegistOrderData roll back.
            _DataOrderRirekiDao.Regist(tmpRec2)
            Return True
        Catch ex As Exception
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try
    End Function

#End Region

#Region "IF - 患者検索"
    Public Sub SearchPatientUser()
        Try
            ' The trimmed current ID is passed to the search window as its starting value.
            Dim tmpId As String = Trim(_PatientId)
            Dim ShowWin As New PatientSearch.MainWindow
            ShowWin.Display(tmpId)

            ' The window's values are taken unless both the starting ID and the returned ID are
            ' empty; for example a starting "123" with an empty result clears PatientId. Setting
            ' PatientId pads it and looks the name up, and the window's name then overwrites that
            ' looked-up name.
            If tmpId <> ShowWin.PatientId OrElse ShowWin.PatientId <> String.Empty Then
                Me.PatientId = ShowWin.PatientId
                Me.PatientName = ShowWin.PatientName
            End If

        Catch ex As Exception
            ' Errors are only logged, not rethrown, so the form stays open with whatever patient
            ' values were already assigned.
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
        End Try
    End Sub
#End Region

#Region "IF - 新規登録"
    Public Sub DataRegistPatientUser()
        Try

            ' Same flow as SearchPatientUser, using the patient registration window instead of the
            ' search window.
            Dim tmpId As String = Trim(_PatientId)
            Dim ShowWin As New PatientRegist.MainWindow
            ShowWin.Display(tmpId)

            If tmpId <> ShowWin.PatientId OrElse ShowWin.PatientId <> String.Empty Then
                Me.PatientId = ShowWin.PatientId
                Me.PatientName = ShowWin.PatientName
            End If

        Catch ex As Exception
            MainWindow.AddLog(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
        End Try
    End Sub

#End Region

End Class
