' Maintains the measuring-user list (labelled HCP in its messages): a grid filled from
' DataInfMeasUserDao sits beside an edit panel holding ID, name, user type and the two last-access
' pickers. Load opens the database, fills the user-type combo and then the grid, and caches the
' records in mSetInfMeasUser. Selecting a row copies its cells into the panel, and SetFormData
' snapshots them so CheckExistChangeData can ask before unsaved edits are dropped. Save inserts or
' updates depending on whether the ID already exists and patches the grid in place; deletion runs
' from the Delete button, the grid's Delete column or the Delete key. mLoad must be False around
' every programmatic selection change so the SelectionChanged handler neither prompts nor reloads
' the panel. Closing runs UpdateSyncUserData, and CSV import and export go through the CSV class.
Imports System.Text.RegularExpressions
Imports System.Globalization

Public Class FormSubMeasUserMaster

    '------------------------------------------------------------------------------
    ' ｸﾗｽ名     ：FormSubMeasUserMaster
    ' 機能      ：計測者一覧画面　クラス
    '------------------------------------------------------------------------------
#Region "定数／メンバ変数"
    ''' <summary>
    ''' Passed as the source name to every MyCommon.OutputLog call in this form, so logged errors
    ''' can be traced back here.
    ''' </summary>
    Private Const CLASS_NAME As String = "FormSubMeasUserMaster"

    ''' <summary>
    ''' Opened in Load and shared with the DAO and the CSV import. The Close button disconnects it
    ''' and sets it to Nothing, and FormClosing disconnects it only when it is still set, so it is
    ''' never disconnected twice.
    ''' </summary>
    Private _db As Common.DBCommon
    ''' <summary>
    ''' Every database read and write for measuring users goes through this object, which is built
    ''' on _db right after the connection opens.
    ''' </summary>
    Private mclsInfMeasUserDao As Common.DataInfMeasUserDao
    ''' <summary>
    ''' Filled from GetAll in LoadMeasUserList. SetMeasUser updates or appends entries here, and
    ''' btnSave then uses mCurrentRowIndex as the index into this list, not into the grid.
    ''' </summary>
    Private mSetInfMeasUser As List(Of Common.DataInfMeasUserDao.DataInfMeasUser) ' ソート済み計測者一覧

    ' 利用者種別
    Private Const UserType2_Value As String = "2"
    ''' <summary>
    ''' Codes stored in User_Type; together with UserType2_Value above they are the combo's
    ''' ValueMember values and the keys GetCmbUserTypeName maps to display text.
    ''' </summary>
    Private Const UserType3_Value As String = "3"
    Private Const UserType9_Value As String = "9"

    ''' <summary>
    ''' Display texts shown in the combo and in grid column 2; SetCtrlFromdgvData puts these texts
    ''' back into cmbUserType.Text, so they must match the combo items exactly.
    ''' </summary>
    Private Const UserType2_Name As String = "Nurse"
    Private Const UserType3_Name As String = "ME"
    Private Const UserType9_Name As String = "Other"

    ''' <summary>
    ''' Snapshot of the edit panel taken by SetFormData; CheckExistChangeData compares only the ID,
    ''' name and type against it, so the two picker snapshots are stored but never compared.
    ''' </summary>
    Private mUserId As String = String.Empty               ' ユーザID
    Private mUserName As String = String.Empty             ' ユーザ名
    Private mUserType As String = String.Empty             ' 利用者種別
    Private mLastAccessDate As String = String.Empty       ' 最終アクセス日付(yyyy/MM/dd)
    Private mLastAccessTime As String = String.Empty       ' 最終アクセス時刻(HH)

    ''' <summary>
    ''' Gate for dgMeasUserList_SelectionChanged: while False, selection changes neither prompt nor
    ''' copy a row into the panel. Code that moves the selection itself sets it False first and
    ''' restores True, mostly in a Finally block.
    ''' </summary>
    Private mLoad As Boolean = False

    ''' <summary>
    ''' -1 means no row is loaded. SetCtrlFromdgvData without arguments, SetMeasUser and the ID
    ''' lookup in TextChanged set it; ClearForm resets it. The overload that takes a row index
    ''' leaves it unchanged.
    ''' </summary>
    Private mCurrentRowIndex As Integer = -1   ' 選択行インデックス  - (Default:-1 未選択)

    Private ROW_IDX_USER_ID As Integer = 0
    ''' <summary>
    ''' Column 5 of the grid holds the text "Delete"; a click in that column is treated as a delete
    ''' request by CellClick.
    ''' </summary>
    Private ROW_IDX_DELETE As Integer = 5

    ''' <summary>
    ''' Keyboard-deletion state shared by UserDeletingRow and UserDeletedRow: rows still expected in
    ''' the current batch, the 14-digit time of the last deleted row, and whether the rest of a
    ''' declined multi-row deletion must be cancelled silently.
    ''' </summary>
    Private mDeleteRowNum As Integer = 0
    Private mDeleteTimeStamp As String = ""
    Private mDeleteCancelFlg As Boolean = False

    ''' <summary>
    ''' Length of the first loaded user ID. TextChanged searches the grid only when the typed ID
    ''' reaches exactly this length; for example, with a 6-character first ID, typing 5 characters
    ''' does nothing and the 6th triggers the lookup. It stays -1 until a non-empty list is loaded,
    ''' so no lookup happens before then.
    ''' </summary>
    Private mUserIDKeta As Integer = -1
    Private mUserIDKetaLast As Integer = -1
    ''' <summary>
    ''' When True, the next TextChanged skips the grid lookup; the handler always resets it to False
    ''' afterwards.
    ''' </summary>
    Private mCellSelectChangeFlg As Boolean = False

    ''' <summary>
    ''' Grid row count captured right after Load; UpdateSyncUserData uses it to decide whether to
    ''' force a sync when no valid maximum update time can be read.
    ''' </summary>
    Private mLoadDataNum As Integer = 0
    ''' <summary>
    ''' Set after any deletion from the grid or the Delete button; it makes UpdateSyncUserData treat
    ''' the user table as newer than the master renew date.
    ''' </summary>
    Private mDeleteFlg As Boolean = False

    ''' <summary>
    ''' Passed to CheckKarteOption in Load; when True, leaving the ID box looks the user up in the
    ''' EHR-linked database, and mKarteDBPath is passed unchanged to GetKarteUserInfo.
    ''' </summary>
    Private mKarteOptionFlg As Boolean
    Private mKarteDBPath As String = ""

    ''' <summary>
    ''' befRowIndex is the last row whose data was accepted into the panel, used to restore the
    ''' selection when the user refuses to discard edits. isSelectionChangedSkip stops that restore
    ''' from re-entering the SelectionChanged handler.
    ''' </summary>
    Private befRowIndex As Integer = -1     ' データグリッドビュー選択インデックスの前回値
    Private isSelectionChangedSkip As Boolean

#End Region


#Region "イベント"

    '------------------------------------------------------------------------------
    ' 関数名    ：FormSubMeasUserMaster_Load
    ' 機能      ：計測者一覧画面　ロード時処理
    ' 返り値    ： 
    ' 引数      ：sender As System.Object
    '           ：e As System.EventArgs
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub FormSubMeasUserMaster_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Order matters: the DAO needs the open connection, and the combo must be filled before
        ' LoadMeasUserList because its ClearForm call sets cmbUserType.Text to the Nurse item.
        Cursor.Current = Cursors.WaitCursor
        Try
            _db = New Common.DBCommon()
            _db.SetMdb("")

            ' データベース接続
            _db.ConnectNew()
            mclsInfMeasUserDao = New Common.DataInfMeasUserDao(_db)

            ' Places the window at the coordinates MainForm reports, instead of the default
            ' position.
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(MainForm.GetWindowsLocationX, MainForm.GetWindowsLocationY)
            ' 利用者種別コンボボックスの作成
            Call SetCmbUserType()

            ' 計測者一覧の作成
            Call LoadMeasUserList()
            ' Captured after the list is built so it reflects the records present when the screen
            ' opened.
            mLoadDataNum = dgMeasUserList.Rows.Count

            ' The Delete button is enabled only when the grid has at least one row.
            Call btnDeleteEnabled()

            Dim ckrCom As New MyPUSetting
            ' An RC of -1 is treated as failure. Me.Close does not leave this method, so the EHR
            ' record check below still runs before the form actually closes.
            Dim RC As Integer = ckrCom.CheckKarteOption(Me.mKarteOptionFlg)
            If RC = -1 Then
                MsgBox("Error occurred when obtaining EHR-linked settings information." & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                Me.Close()
            End If
            Dim errPath As String = ""

            ' A missing EHR option record is also treated as an error that closes the form.
            Dim infkarteoptionrec As Common.DataInfKarteOptionDao.InfkarteOption = ckrCom.GetInfkarteOptionRec
            If infkarteoptionrec Is Nothing Then
                MsgBox("Error occurred when obtaining EHR DB information." & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                Me.Close()
            End If

        Catch ex As Exception
            ' 例外エラー
            Call MyCommon.OutputLog(CLASS_NAME, "FormSubMeasUserMaster_Load", 1, ex.Message)
            ' Any exception during start-up, including a failed connection, is logged and shown,
            ' and the form is closed.
            MsgBox("Error occurred when displaying HCP screen. Unable to connect database. Check database and network.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Error")
            Me.Close()
        Finally
            ' Runs on every path, so the wait cursor never outlives Load.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Called after load, save, delete and at the end of a keyboard deletion batch, so the button
    ''' state follows the current row count.
    ''' </summary>
    Private Sub btnDeleteEnabled()
        If dgMeasUserList.RowCount > 0 Then
            btnDelete.Enabled = True
        Else
            btnDelete.Enabled = False
        End If
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：SetFocusTopControl
    ' 機能      ：フォーカス設定
    ' 返り値    ： 
    ' 引数 arg1  ：
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub SetFocusTopControl()
        Me.txtMeasUserId.Focus()
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control, wrapping around and entering nested containers. Only
    ''' a plain Shift modifier reverses the direction, so Ctrl+Shift+Enter still moves forward.
    ''' e.Handled stops the Enter key from reaching the control.
    ''' </summary>
    Private Sub FormNurseList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enterキーでフォーカスを順次移動
        If e.KeyCode = Keys.Return Then
            ' Shift+Enterキーでは逆方向に移動
            Dim isNext As Boolean = (e.Modifiers <> Keys.Shift)
            Me.SelectNextControl(Me.ActiveControl, isNext, True, True, True)
            e.Handled = True
        End If
        ' After the key has been handled, input method entry is turned off when the name box is
        ' the active control.
        Dim controlName As String = Me.ActiveControl.Name
        '選択されているテキストボックスによって文字種類を制限
        If (controlName = txtMeasUserName.Name) Then
            txtMeasUserName.ImeMode = System.Windows.Forms.ImeMode.Disable
        End If
    End Sub

    ''' <summary>
    ''' Copies the newly selected row into the edit panel, but only after the load gate and the
    ''' re-entry guard pass. Unsaved edits in the panel trigger a confirmation before the move is
    ''' accepted.
    ''' </summary>
    Private Sub dgMeasUserList_SelectionChanged(sender As Object, e As EventArgs) Handles dgMeasUserList.SelectionChanged
        ' ロード中は除く
        If Not mLoad Then Return
        If isSelectionChangedSkip Then Return

        '行が追加された時（～の前）はテキストボックスにデータ表示しない
        If dgMeasUserList.CurrentRow.Index >= 0 Then

            ' Re-selecting the same row (for example, clicking another cell in it) does not reload
            ' the panel or prompt.
            If befRowIndex <> dgMeasUserList.CurrentRow.Index Then
                If CheckExistChangeData() Then
                    ' Yes discards the edits and loads the new row. The overload used here does
                    ' not change mCurrentRowIndex.
                    If MsgBox("Cancel changes." & vbCrLf & "Are you sure?", vbQuestion + vbYesNo + vbSystemModal, "Check") = vbYes Then
                        SetCtrlFromdgvData(dgMeasUserList.CurrentRow.Index)
                    Else
                        ' NOの場合に選択項目を前回に戻す処理
                        Me.isSelectionChangedSkip = True
                        If befRowIndex >= 0 AndAlso befRowIndex < Me.dgMeasUserList.RowCount Then
                            Me.dgMeasUserList.CurrentCell = Me.dgMeasUserList.Item(1, befRowIndex)
                        Else
                            Me.dgMeasUserList.CurrentCell = Nothing
                        End If
                        Me.isSelectionChangedSkip = False
                        Return
                    End If
                Else
                    SetCtrlFromdgvData(dgMeasUserList.CurrentRow.Index)
                End If

            End If
        End If
        ' Reached when the row was accepted or unchanged; it records the row so that a later No
        ' can return to it.
        befRowIndex = Me.dgMeasUserList.CurrentRow.Index

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' The typed ID is kept so the saved row can be found and re-selected after the grid
            ' has been changed.
            Dim userId As String = txtMeasUserId.Text

            ' 入力チェック
            If InputCheck() Then
                If MsgBox("Are you sure to save?", vbQuestion + vbYesNo + vbSystemModal, "Check") = vbYes Then
                    ' Must run before the insert or update: it writes the panel values into
                    ' mSetInfMeasUser and sets mCurrentRowIndex to that entry's position in the
                    ' list.
                    Call SetMeasUser()

                    ' The existence check is made against the database, not the cached list, to
                    ' choose between UpdateData and InsertData.
                    If mclsInfMeasUserDao.isExist(txtMeasUserId.Text) Then
                        ' 計測者が登録されいている場合、データ更新
                        mclsInfMeasUserDao.UpdateData(mSetInfMeasUser(mCurrentRowIndex))

                        Dim i As Integer
                        Dim targetRowIndex As Integer = -1
                        ' データグリッドの対象行取得
                        For i = 0 To (dgMeasUserList.Rows.Count - 1)
                            If txtMeasUserId.Text.Equals(dgMeasUserList.Rows(i).Cells.Item(0).Value) Then
                                targetRowIndex = i
                                Exit For
                            End If
                        Next
                        Try
                            If targetRowIndex >= 0 Then
                                ' データグリッドの対象行置換
                                dgMeasUserList.Rows(targetRowIndex).Cells.Item(0).Value = mSetInfMeasUser(mCurrentRowIndex).User_Id
                                dgMeasUserList.Rows(targetRowIndex).Cells.Item(1).Value = mSetInfMeasUser(mCurrentRowIndex).User_Name
                                dgMeasUserList.Rows(targetRowIndex).Cells.Item(2).Value = GetCmbUserTypeName(mSetInfMeasUser(mCurrentRowIndex).User_Type)
                                Try
                                    ' The stored 14-character yyyyMMddHHmmss value is parsed with
                                    ' the invariant culture and shown as yyyy/MM/dd HH:mm:ss; if
                                    ' parsing fails, the raw string is shown instead. Update_Date
                                    ' is handled the same way with an 8-digit format.
                                    dgMeasUserList.Rows(targetRowIndex).Cells.Item(3).Value = Format(DateTime.ParseExact(mSetInfMeasUser(mCurrentRowIndex).Last_Access_Datetime.ToString(), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd HH:mm:ss")
                                Catch ex As Exception
                                    dgMeasUserList.Rows(targetRowIndex).Cells.Item(3).Value = mSetInfMeasUser(mCurrentRowIndex).Last_Access_Datetime.ToString
                                End Try
                                Try
                                    dgMeasUserList.Rows(targetRowIndex).Cells.Item(4).Value = Format(DateTime.ParseExact(mSetInfMeasUser(mCurrentRowIndex).Update_Date.ToString(), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd")
                                Catch ex As Exception
                                    dgMeasUserList.Rows(targetRowIndex).Cells.Item(4).Value = mSetInfMeasUser(mCurrentRowIndex).Update_Date.ToString
                                End Try
                                dgMeasUserList.Rows(targetRowIndex).Cells.Item(5).Value = "Delete"
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        ' 計測者が未登録の場合、データ挿入
                        mLoad = False
                        mclsInfMeasUserDao.InsertData(mSetInfMeasUser(mCurrentRowIndex))

                        ' データグリッドの新規行追加
                        Dim dr As New DataGridViewRow
                        ' CreateCells gives the row one cell per grid column before the values are
                        ' set by index.
                        dr.CreateCells(dgMeasUserList)
                        With dr
                            .Cells(0).Value = mSetInfMeasUser(mCurrentRowIndex).User_Id
                            .Cells(1).Value = mSetInfMeasUser(mCurrentRowIndex).User_Name
                            .Cells(2).Value = GetCmbUserTypeName(mSetInfMeasUser(mCurrentRowIndex).User_Type)
                            Try
                                .Cells(3).Value = Format(DateTime.ParseExact(mSetInfMeasUser(mCurrentRowIndex).Last_Access_Datetime.ToString(), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd HH:mm:ss")
                            Catch ex As Exception
                                .Cells(3).Value = mSetInfMeasUser(mCurrentRowIndex).Last_Access_Datetime.ToString
                            End Try
                            Try
                                .Cells(4).Value = Format(DateTime.ParseExact(mSetInfMeasUser(mCurrentRowIndex).Update_Date.ToString(), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd")
                            Catch ex As Exception
                                .Cells(4).Value = mSetInfMeasUser(mCurrentRowIndex).Update_Date.ToString
                            End Try
                            .Cells(5).Value = "Delete"
                        End With
                        ' The new row is appended at the bottom rather than placed in the sorted
                        ' order that GetAll returns.
                        dgMeasUserList.Rows.Add(dr)
                        mLoad = True
                    End If

                    ' 件数更新
                    Call UpdateKensuu()
                    Try
                        ' Re-selects the saved row with mLoad off, then SetCtrlFromdgvData reloads
                        ' the panel and takes a new snapshot, so CheckExistChangeData reports no
                        ' changes right after a save.
                        mLoad = False

                        ' データグリッドの対象行にカーソル移動
                        Dim i As Integer
                        For i = 0 To (dgMeasUserList.RowCount - 1)
                            ' A late-bound comparison of the cell object with the ID kept before
                            ' saving.
                            If dgMeasUserList.Item(colUserId.Name, i).Value = userId Then
                                dgMeasUserList.CurrentCell = dgMeasUserList.Item(1, i)
                                SetCtrlFromdgvData()
                                Exit For
                            End If
                        Next
                    Finally
                        mLoad = True
                    End Try

                    Call btnDeleteEnabled()
                End If
            End If

        Catch ex As Exception
            ' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "btnSave_Click", 1, "Error occurred during saving process." & ex.Message)
            ' Save errors raised in this method are logged and shown; the grid may already be
            ' partly updated.
            MsgBox("Error occurred during saving process." & ex.Message, vbCritical + vbOKOnly + vbSystemModal, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Each button cycles images: pressed on MouseDown, hover on every MouseMove, normal on MouseUp
    ''' and MouseLeave. The Clear, Delete, Close, Import and Export buttons use the same pattern.
    ''' </summary>
    Private Sub btnSave_MouseDown(sender As Object, e As MouseEventArgs) Handles btnSave.MouseDown
        btnSave.Image = My.Resources.btnPress
    End Sub

    Private Sub btnSave_MouseLeave(sender As Object, e As EventArgs) Handles btnSave.MouseLeave
        btnSave.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnSave_MouseMove(sender As Object, e As MouseEventArgs) Handles btnSave.MouseMove
        btnSave.Image = My.Resources.btnOn
    End Sub

    Private Sub btnSave_MouseUp(sender As Object, e As MouseEventArgs) Handles btnSave.MouseUp
        btnSave.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            ' mLoad is off because ClearForm clears the grid's current cell, which would otherwise
            ' raise SelectionChanged with the panel in a partial state.
            mLoad = False
            ' 初期化処理
            Call ClearForm()

        Catch ex As Exception
            MsgBox("Error occurred during clear process." & ex.Message, vbCritical + vbOKOnly + vbSystemModal, "Error")
        Finally
            mLoad = True
        End Try
    End Sub

    Private Sub btnClear_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClear.MouseDown
        btnClear.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClear_MouseLeave(sender As Object, e As EventArgs) Handles btnClear.MouseLeave
        btnClear.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClear_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClear.MouseMove
        btnClear.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClear_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClear.MouseUp
        btnClear.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' UserDelete deletes by the ID in the text box; this index only decides which row is
            ' selected after the deletion. Nothing happens when no row is loaded (-1).
            Dim i As Integer = mCurrentRowIndex
            If mCurrentRowIndex > -1 Then
                ' 該当項目がテーブルに存在するか調べてあればDELETE文実行する。
                Call UserDelete(i)
            End If
            Call btnDeleteEnabled()
        Catch ex As Exception
            ' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Error occurred during delete process." & ex.Message)
            MsgBox("Error occurred during delete process." & ex.Message, vbCritical + vbOKOnly + vbSystemModal, "Error")
        End Try
    End Sub

    Private Sub btnDelete_MouseDown(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseDown
        btnDelete.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDelete_MouseLeave(sender As Object, e As EventArgs) Handles btnDelete.MouseLeave
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDelete_MouseMove(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseMove
        btnDelete.Image = My.Resources.btnOn
    End Sub

    Private Sub btnDelete_MouseUp(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseUp
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Unsaved panel edits need confirmation; No leaves the form open with the connection
        ' untouched.
        If CheckExistChangeData() Then
            If MsgBox("Cancel changes." & vbCrLf & "Are you sure?", vbQuestion + vbYesNo + vbSystemModal, "Check") <> vbYes Then
                Return
            End If
        End If

        ' データベース接続解除
        Try
            ' Disconnect errors are ignored so that closing can always go ahead; FormClosing skips
            ' its own disconnect because _db is now Nothing.
            _db.Disconnect()
            _db = Nothing
        Catch ex As Exception
        End Try
        mLoad = False
        ' ClearForm runs with mLoad off; it only touches controls, so it works after the
        ' connection has been released.
        ClearForm()

        mclsInfMeasUserDao = Nothing
        mSetInfMeasUser = Nothing
        mCurrentRowIndex = -1
        ' Me.Close raises FormClosing, which still runs the sync-table update after the DAO and
        ' cache are released here.
        Me.Close()
    End Sub

    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(sender As Object, e As EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub


#End Region

#Region "コントロール　イベント　"

    '------------------------------------------------------------------------------
    ' 関数名    ：LoadMeasUserList
    ' 機能      ：計測者一覧画面の計測者一覧　の作成
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub LoadMeasUserList()
        ' Rebuilds the grid from the database. It runs on load and after a successful CSV import,
        ' and it ends by clearing the edit panel. mLoad is set True again only when the whole
        ' rebuild succeeds; after an exception it stays False.
        Try
            mLoad = False

            ' データロード
            mclsInfMeasUserDao.Load()

            ' ソート済み計測者を取得
            mSetInfMeasUser = mclsInfMeasUserDao.GetAll()

            ' 計測者一覧のクリア
            dgMeasUserList.Rows.Clear()

            Dim count As Integer
            For count = 0 To (mSetInfMeasUser.Count - 1)

                Dim index As Integer = count

                '計測者一覧の新規行追加
                Dim dr As New DataGridViewRow
                dr.CreateCells(dgMeasUserList)

                With dr
                    .Cells(0).Value = mSetInfMeasUser(count).User_Id
                    .Cells(1).Value = mSetInfMeasUser(count).User_Name
                    .Cells(2).Value = GetCmbUserTypeName(mSetInfMeasUser(count).User_Type)
                    Try
                        ' Same display conversion as in Save; on a parse failure the raw value
                        ' object is put in the cell.
                        .Cells(3).Value = Format(DateTime.ParseExact(mSetInfMeasUser(count).Last_Access_Datetime.ToString(), "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd HH:mm:ss")
                    Catch ex As Exception
                        .Cells(3).Value = mSetInfMeasUser(count).Last_Access_Datetime
                    End Try
                    Try
                        .Cells(4).Value = Format(DateTime.ParseExact(mSetInfMeasUser(count).Update_Date.ToString(), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), "yyyy/MM/dd")
                    Catch ex As Exception
                        .Cells(4).Value = mSetInfMeasUser(count).Update_Date
                    End Try
                    .Cells(5).Value = "Delete"
                End With
                dgMeasUserList.Rows.Add(dr)

                ' 計測者IDの桁数チェック用
                If count = 0 Then
                    mUserIDKeta = mSetInfMeasUser(count).User_Id.Length
                End If
            Next

            ' Clearing here also snapshots the empty panel, so a fresh list starts with no pending
            ' changes.
            Call ClearForm()

            ' 件数更新
            Call UpdateKensuu()

            mLoad = True
        Catch ex As Exception
            '' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "LoadMeasUserList", 1, "LoadMeasUserList Error. " & ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：SetMeasUser
    ' 機能      ：計測者更新用の計測者情報生成
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub SetMeasUser()
        ' Builds the record to save from the panel. If an entry with the same ID (exact match) is
        ' in the cache, that entry is reused and overwritten; otherwise a new one is appended.
        ' Either way, mCurrentRowIndex ends up pointing at it.
        Try
            ' 更新対象計測者情報の検索
            Dim index As Integer = -1
            Dim i As Integer = 0
            For i = 0 To (mSetInfMeasUser.Count - 1)
                If mSetInfMeasUser(i).User_Id = txtMeasUserId.Text Then
                    index = i
                    Exit For
                End If
            Next

            ' 更新対象計測者情報の置換
            If index >= 0 Then
                Dim measUser As Common.DataInfMeasUserDao.DataInfMeasUser = mSetInfMeasUser(index)
                measUser.User_Id = txtMeasUserId.Text
                measUser.User_Name = txtMeasUserName.Text
                measUser.User_Type = cmbUserType.SelectedValue
                ' The date comes from one picker and the time from the other, joined into the
                ' 14-character yyyyMMddHHmmss form that the grid display code parses back.
                measUser.Last_Access_Datetime = Format(dtpLastAccessDate.Value, "yyyyMMdd") & Format(dtpLastAccessTime.Value, "HHmmss")
                ' Update_Date is always today's date as yyyyMMdd, whatever is shown in the panel.
                measUser.Update_Date = Format(Now, "yyyyMMdd")

                mCurrentRowIndex = index

                Return
            End If

            ' 更新対象計測者情報生成
            Dim measUserNew As Common.DataInfMeasUserDao.DataInfMeasUser = New Common.DataInfMeasUserDao.DataInfMeasUser
            With measUserNew
                .User_Id = txtMeasUserId.Text
                .User_Name = txtMeasUserName.Text
                .User_Type = cmbUserType.SelectedValue
                .Last_Access_Datetime = Format(dtpLastAccessDate.Value, "yyyyMMdd") & Format(dtpLastAccessTime.Value, "HHmmss")
                .Update_Date = Format(Now, "yyyyMMdd")
            End With
            mSetInfMeasUser.Add(measUserNew)
            ' A new entry is the last in the list, so its index is Count - 1.
            mCurrentRowIndex = mSetInfMeasUser.Count - 1

        Catch ex As Exception
            '' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "SetMeasUser", 1, "SetMeasUser Error. " & ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：SetCmbUserType
    ' 機能      ：利用者種別コンボボックスの作成
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub SetCmbUserType()
        ' The combo is bound to a two-column table: Text is displayed and Value becomes
        ' SelectedValue, which SetMeasUser stores as User_Type. The items are listed Nurse, ME,
        ' Other.
        Dim table As DataTable = New DataTable
        table.Columns.Add("Text")
        table.Columns.Add("Value")

        ' テキストボックス作成
        table.Rows.Add(UserType2_Name, UserType2_Value)
        table.Rows.Add(UserType3_Name, UserType3_Value)
        table.Rows.Add(UserType9_Name, UserType9_Value)

        ' コンボボックスアイテムの作成
        With cmbUserType
            .DataSource = table.DefaultView
            .DisplayMember = "Text"
            .ValueMember = "Value"
        End With
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：GetCmbUserTypeName
    ' 機能      ：利用者種別コンボボックスの取得（Text）
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function GetCmbUserTypeName(Value As Object) As String
        ' Maps a stored type code to its display text: "2" to Nurse, "3" to ME, and both "9" and
        ' an empty code to Other. Any other code gives an empty string, which leaves grid column 2
        ' blank.
        Select Case Value
            Case UserType2_Value
                Return UserType2_Name
            Case UserType3_Value
                Return UserType3_Name
            Case UserType9_Value
                Return UserType9_Name
            Case String.Empty
                Return UserType9_Name
            Case Else
                Return String.Empty
        End Select
    End Function

    '------------------------------------------------------------------------------
    ' 関数名    ：GetCmbUserTypeValue
    ' 機能      ：利用者種別コンボボックスの取得（Value）
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function GetCmbUserTypeValue(Name As Object) As String
        ' Reverse of GetCmbUserTypeName: Nurse gives "2", ME gives "3", and Other or an empty name
        ' gives "9"; unknown names give an empty string.
        Select Case Name
            Case UserType2_Name
                Return UserType2_Value
            Case UserType3_Name
                Return UserType3_Value
            Case UserType9_Name
                Return UserType9_Value
            Case String.Empty
                Return UserType9_Value
            Case Else
                Return String.Empty
        End Select
    End Function

    '------------------------------------------------------------------------------
    ' 関数名    ：InputCheck
    ' 機能      ：データグリッドの入力チェック
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function InputCheck() As Boolean
        ' Checks run in order and stop at the first failure with a message, focusing the field in
        ' most cases. True is returned only when all of them pass. An exception is logged and
        ' counts as a failure.
        Try
            ' 計測者ID
            If Trim(txtMeasUserId.Text) = String.Empty Then
                ' 未入力
                MsgBox("Enter " & lblMeasUserId.Text & ".", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                txtMeasUserId.Focus()
                Return (False)
            End If
            ' The ID must be printable ASCII from ! to ~ with no spaces; "ab-12" passes, while "ab
            ' 12" and any full-width character fail.
            If Not Regex.IsMatch(txtMeasUserId.Text, "^[!-~]+$") Then
                MsgBox("Enter one-byte alphanumeric characters for " & lblMeasUserId.Text & ".", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                Return (False)
            End If
            ' MaxLength limits only typing, so text set by code (such as the EHR lookup in Leave)
            ' can still exceed it and is caught here.
            If Len(txtMeasUserId.Text) > txtMeasUserId.MaxLength Then
                MsgBox(lblMeasUserId.Text & " exceeds " & txtMeasUserId.MaxLength & " digits. ", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                txtMeasUserId.Focus()
                Return (False)
            End If

            ' 氏名(漢字)
            If Trim(txtMeasUserName.Text) = String.Empty Then
                ' 未入力
                MsgBox("Enter " & lblMeasUserName.Text & ".", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                txtMeasUserName.Focus()
                Return (False)
            End If
            ' Len counts characters, not bytes, so the name limit is MaxLength characters.
            If Len(txtMeasUserName.Text) > txtMeasUserName.MaxLength Then
                MsgBox(lblMeasUserName.Text & " exceeds " & txtMeasUserName.MaxLength & " digits. ", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                txtMeasUserName.Focus()
                Return (False)
            End If

            ' 利用者種別
            If Trim(cmbUserType.Text) = String.Empty Then
                ' 未入力
                MsgBox("Select " & lblUserType.Text & ".", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Entry error")
                cmbUserType.Focus()
                Return (False)
            End If

            Return (True)
        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "InputCheck", 1, "InputCheck Error. " & ex.Message)
            Return (False)
        End Try
    End Function

    '------------------------------------------------------------------------------
    ' 関数名    ：ClearForm
    ' 機能      ：操作部クリア（編集フォームの初期化）
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub ClearForm()
        ' テキストボックス初期化
        txtMeasUserId.Text = String.Empty
        ' Clearing the ID raises TextChanged, which also hides the EHR-linked message label.
        txtMeasUserName.Text = String.Empty
        cmbUserType.Text = String.Empty
        ' Both pickers return to the current date and time.
        dtpLastAccessDate.Value = Now
        dtpLastAccessTime.Value = Now

        ' コンボボックス初期化
        cmbUserType.Text = UserType2_Name

        ' After this, Delete does nothing until a row is loaded again.
        mCurrentRowIndex = -1

        ' データグリッドの選択行を解除 ->(自動プロパティ代入ではない)
        dgMeasUserList.CurrentCell = Nothing

        mUserIDKetaLast = -1

        ' The snapshot is taken last, so the cleared panel counts as unchanged.
        SetFormData()
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：SetFormData
    ' 機能      ：編集フォームの現在データの取得
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub SetFormData()
        ' Records the panel as it now stands; CheckExistChangeData later compares the live
        ' controls with the first three fields.
        mUserId = txtMeasUserId.Text               ' ユーザID
        mUserName = txtMeasUserName.Text             ' ユーザ名
        mUserType = cmbUserType.Text             ' 利用者種別
        mLastAccessDate = dtpLastAccessDate.Text       ' 最終アクセス日付(yyyy/MM/dd)
        mLastAccessTime = dtpLastAccessTime.Text      ' 最終アクセス時刻(HH)
    End Sub

    ''' <summary>
    ''' セル操作からコントロールへの反映
    ''' </summary>
    ''' <remarks>編集フォームの現在データの取得</remarks>
    Private Sub SetCtrlFromdgvData()
        ' Loads the grid's current row into the panel and updates mCurrentRowIndex. Cells are read
        ' by column name, so the column order in the designer can change without affecting this
        ' code.
        Try
            mCurrentRowIndex = dgMeasUserList.CurrentRow.Index
            With dgMeasUserList
                txtMeasUserId.Text = .Item(colUserId.Name, mCurrentRowIndex).Value
                txtMeasUserName.Text = .Item(colUserName.Name, mCurrentRowIndex).Value
                cmbUserType.Text = .Item(colUserType.Name, mCurrentRowIndex).Value
                Try
                    ' The cell text is compared with the picker's MaxDate through late-bound
                    ' conversion. Past the maximum, the date is clamped and the time is taken from
                    ' the last 8 characters (HH:mm:ss). Any failure sets only the date picker to
                    ' now and leaves the time picker as it was.
                    If .Item(colLastAccessDateTime.Name, mCurrentRowIndex).Value > dtpLastAccessDate.MaxDate Then
                        dtpLastAccessDate.Value = dtpLastAccessDate.MaxDate
                        dtpLastAccessTime.Value = DateTime.Parse(Strings.Right(.Item(colLastAccessDateTime.Name, mCurrentRowIndex).Value, 8))
                    Else
                        ' Both pickers get the full value; one shows only its date part and the
                        ' other only its time part.
                        dtpLastAccessDate.Value = DateTime.Parse(.Item(colLastAccessDateTime.Name, mCurrentRowIndex).Value)
                        dtpLastAccessTime.Value = DateTime.Parse(.Item(colLastAccessDateTime.Name, mCurrentRowIndex).Value)
                    End If
                Catch ex As Exception
                    dtpLastAccessDate.Value = Now
                End Try
            End With
            ' The loaded values become the new baseline for change detection.
            SetFormData()
        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "SetCtrlFromdgvData", 1, "SetCtrlFromdgvData Error. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' セル操作からコントロールへの反映
    ''' </summary>
    ''' <remarks>編集フォームの現在データの取得</remarks>
    Private Sub SetCtrlFromdgvData(ByVal prmCurrentRowIndex As Integer)
        ' Same as the version without arguments, but it reads the row given by the caller and
        ' leaves mCurrentRowIndex untouched.
        Try
            With dgMeasUserList
                txtMeasUserId.Text = .Item(colUserId.Name, prmCurrentRowIndex).Value
                txtMeasUserName.Text = .Item(colUserName.Name, prmCurrentRowIndex).Value
                cmbUserType.Text = .Item(colUserType.Name, prmCurrentRowIndex).Value
                Try
                    If .Item(colLastAccessDateTime.Name, prmCurrentRowIndex).Value > dtpLastAccessDate.MaxDate Then
                        dtpLastAccessDate.Value = dtpLastAccessDate.MaxDate
                        dtpLastAccessTime.Value = DateTime.Parse(Strings.Right(.Item(colLastAccessDateTime.Name, prmCurrentRowIndex).Value, 8))
                    Else
                        dtpLastAccessDate.Value = DateTime.Parse(.Item(colLastAccessDateTime.Name, prmCurrentRowIndex).Value)
                        dtpLastAccessTime.Value = DateTime.Parse(.Item(colLastAccessDateTime.Name, prmCurrentRowIndex).Value)
                    End If
                Catch ex As Exception
                    dtpLastAccessDate.Value = Now
                End Try
            End With
            SetFormData()
        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "SetCtrlFromdgvData", 1, "SetCtrlFromdgvData Error. " & ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：CheckExistChangeData
    ' 機能      ：データグリッドの変更チェック
    ' 返り値    ： (Boolean)
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function CheckExistChangeData() As Boolean
        ' Only ID, name and type text are compared, so a change made only to the date or time
        ' pickers does not count as an unsaved edit.
        If mUserId <> txtMeasUserId.Text Then Return True
        If mUserName <> txtMeasUserName.Text Then Return True
        If mUserType <> cmbUserType.Text Then Return True
        Return False
    End Function

    '------------------------------------------------------------------------------
    ' 関数名    ：CheckChar
    ' 機能      ：文字列の入力チェック
    ' 返り値    ： (Boolean)
    ' 引数      ：prmKeyChar 入力された文字をチェック
    ' 戻り値
    '       入力可能な文字であればtrueを返します。
    '       入力可能な文字でなければfalseを返します。
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function CheckChar(ByVal prmKeyChar As Char) As Boolean
        ' InStr returns a 1-based position or 0 when the character is absent, so True means the
        ' character is in the allowed set from GetCheckChar.
        Dim strKey As String = GetCheckChar()
        '入力された文字はn番目の条件を含んでいる？
        If InStr(strKey, prmKeyChar) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    '------------------------------------------------------------------------------
    ' 関数名    ：GetCheckChar
    ' 機能      ：文字列の入力可能文字取得
    ' 返り値    ： (String)
    ' 引数      ：なし
    ' 戻り値
    '　引数として与えれた文字列の中に入力された文字列が含まれているかを、
    '　呼び出し元にて判断します。
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function GetCheckChar() As String
        ' Allowed characters are half-width digits, letters and symbols, the apostrophe, and their
        ' full-width equivalents plus some full-width punctuation. The set contains no spaces, and
        ' it is rebuilt on every call.
        Dim strKey As String = ""       '入力チェック用文字
        strKey = strKey & "0123456789"
        strKey = strKey & "abcdefghijklmnopqrstuvwxyz"
        strKey = strKey & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        strKey = strKey & "!#$%&()*+,-./:;<=>?@[\]^_~{|}"
        strKey = strKey & "'"
        strKey = strKey & "０１２３４５６７８９"
        strKey = strKey & "ａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ"
        strKey = strKey & "ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ"
        strKey = strKey & "！＃＄％＆()＊＋、－．／:；＜＝＞？＠「￥」～＾＿｛｜｝。「」・"
        strKey = strKey & "’"
        GetCheckChar = strKey
    End Function

    Private Sub dgMeasUserList_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgMeasUserList.CellClick
        ' Clicks on the header row (index -1) are ignored.
        If e.RowIndex = -1 Then Return

        If e.ColumnIndex = ROW_IDX_DELETE Then
            ' The ID deleted is the one in txtMeasUserId; the clicked row index is used only to
            ' choose which row is selected afterwards.
            Call UserDelete(e.RowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes by the ID in the text box when the database has it, removes
    ''' the matching grid row and then selects a neighbouring row. Example: deleting row 3 selects
    ''' row 2. Deleting row 0 selects the new row 0 if any rows remain; when the grid becomes empty,
    ''' the panel keeps the deleted user's values.
    ''' </summary>
    Private Sub UserDelete(ByVal nRowIndex As Integer)
        Try
            ' 該当項目がテーブルに存在するか調べてあればDELETE文実行する。
            If MsgBox("Are you sure to delete?", vbQuestion + vbYesNo + vbSystemModal, "Check") = vbYes Then
                ' 計測者IDによる検索(存在があるかどうか)
                If mclsInfMeasUserDao.isExist(txtMeasUserId.Text) = False Then
                    '該当する計測者が存在しない場合には何もしない。
                    MsgBox("HCP with the specified ID is not registered.", vbCritical + vbQuestion + vbOKOnly + vbSystemModal, "Message")
                    Return
                End If

                ' mLoad stays off until the re-selection below is done, so removing the row cannot
                ' start the discard prompt.
                mLoad = False
                mclsInfMeasUserDao.DeleteByUserId(txtMeasUserId.Text)

                Dim i As Integer
                Dim targetRowIndex As Integer = -1
                For i = 0 To (dgMeasUserList.Rows.Count - 1)
                    If txtMeasUserId.Text.Equals(dgMeasUserList.Rows(i).Cells.Item(0).Value) Then
                        targetRowIndex = i
                        Exit For
                    End If
                Next
                If targetRowIndex >= 0 Then
                    ' Rows.RemoveAtメソッドを利用すると自動で行削除する
                    dgMeasUserList.Rows.RemoveAt(targetRowIndex)
                End If

                ' 件数更新
                Call UpdateKensuu()
                Call btnDeleteEnabled()

                ' Makes the sync update on close treat the user table as changed.
                mDeleteFlg = True

                Try
                    mLoad = True
                    If nRowIndex = 0 Then
                        ' 先頭削除の場合   
                        If dgMeasUserList.RowCount > 0 Then
                            mLoad = False

                            ' The row is selected with mLoad off, and SetCtrlFromdgvData then
                            ' loads and snapshots it.
                            dgMeasUserList.CurrentCell = dgMeasUserList.Item(1, 0)
                            SetCtrlFromdgvData()
                        End If
                    ElseIf nRowIndex > 0 Then
                        ' 先頭以外削除の場合
                        mLoad = False
                        dgMeasUserList.CurrentCell = dgMeasUserList.Item(1, nRowIndex - 1)
                        SetCtrlFromdgvData()
                    End If
                Finally
                    mLoad = True
                End Try
            End If

        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "UserDelete", 1, "UserDelete Error. " & ex.Message)
        Finally
            ' Restores the gate even when the deletion fails partway.
            mLoad = True
        End Try
    End Sub

    '注意：上行を選択してから下行を選択するとセルの値が編集フォームに入らない
    Private Sub dgMeasUserList_UserDeletingRow(sender As Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgMeasUserList.UserDeletingRow
        If (Not mDeleteTimeStamp.Equals("")) Then
            ' The last deletion time, stored as 14 digits, is passed through
            ' MyCommon.GetDateByDigit14 and parsed.
            Dim timeStamp As System.DateTime = System.DateTime.Parse(MyCommon.GetDateByDigit14(mDeleteTimeStamp))

            ' 前回サイクルから連続しているかどうか
            If DateDiff(DateInterval.Second, timeStamp, Now) <= 1 Then
                ' 連続している場合には時間を記録する
                mDeleteTimeStamp = Now.ToString("yyyyMMddHHmmss")
                ' 先頭行は離さない様に
                If (mDeleteRowNum = 1) Then
                    mLoad = True
                Else
                    mLoad = False
                End If
                ' 同一サイクルに属する場合はDeleteの画面表示で次行の選択を行わない
                Exit Sub
            Else
                ' 押しっぱなしでない場合は無視
            End If
        End If


        '現在操作中の項目がDELETEであるかどうか（セルの走査中にイベントが発生）
        If mDeleteCancelFlg Then
            ' Deleteボタンを押したままの場合
            mDeleteRowNum = mDeleteRowNum - 1
            e.Cancel = True

            '最後の1行が選択された時は次の行リストに移動
            If (mDeleteRowNum = 1) Then
                mDeleteCancelFlg = False
            End If
        Else
            ' １回のクリックの場合
            ' Deleteボタンをクリック中であれば、メッセージを表示する
            If MsgBox("Delete the selected data." & vbCrLf & "Are you sure?", vbQuestion + vbYesNo + vbSystemModal, "Check") = vbYes Then
                ' 処理を続行する場合
                mDeleteRowNum = dgMeasUserList.SelectedRows.Count

                ' 先頭行は消さない様に
                If (mDeleteRowNum = 1) Then
                    mLoad = True
                Else
                    mLoad = False
                End If
                mDeleteFlg = True
                mDeleteCancelFlg = False
            Else
                ' 処理を中止する場合
                e.Cancel = True
                mDeleteRowNum = dgMeasUserList.SelectedRows.Count

                ' 2行以上を選択している場合には、次行の選択を防ぎ連続クリックを不可に
                If mDeleteRowNum > 1 Then
                    mDeleteCancelFlg = True
                End If
            End If
        End If
    End Sub

    Private Sub dgMeasUserList_UserDeletedRow(sender As Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgMeasUserList.UserDeletedRow
        Try
            ' The database row is deleted by the ID in the removed grid row's first cell.
            mclsInfMeasUserDao.DeleteByUserId(e.Row.Cells(0).Value)
            mDeleteRowNum = mDeleteRowNum - 1
            ' When the batch count reaches 0, the button state and count label are refreshed and
            ' the gate is reopened.
            If (mDeleteRowNum = 0) Then
                btnDeleteEnabled()
                UpdateKensuu()
                mLoad = True
            End If
            ' Records the time that the next UserDeletingRow checks to detect a continuing batch.
            mDeleteTimeStamp = Now.ToString("yyyyMMddHHmmss")
            mDeleteCancelFlg = False
        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "dgMeasUserList_UserDeletedRow", 1, "dgMeasUserList_UserDeletedRow Error. " & ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：UpdateKensuu
    ' 機能      ：計測者一覧画面の件数更新
    ' 返り値    ： 
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub UpdateKensuu()
        ' Shows the number of grid rows followed by a trailing space.
        lblDataCount2.Text = dgMeasUserList.RowCount & " "
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：txtMeasUserId_TextChanged
    ' 機能      ：TextChangedイベント
    '
    '　　　　　　 　入力されたテキストと１列目の値が完全一致した場合に
    ' 　　　　　　　その項目にカーソル移動する 
    '
    ' 返り値    ： 
    ' 引数 arg1  ：
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub txtMeasUserId_TextChanged(sender As Object, e As EventArgs) Handles txtMeasUserId.TextChanged
        Try
            ' Any ID change hides the EHR-linked label; Leave sets it visible again only after
            ' writing the ID, so this hiding does not undo it.
            LblMsgKarteDB.Visible = False

            ' The lookup runs only when the ID length equals the first loaded ID's length and the
            ' skip flag is off. The match is exact and case-sensitive on column 0.
            If txtMeasUserId.Text.Length = mUserIDKeta And
                    Not mCellSelectChangeFlg Then

                Dim i As Integer
                Dim findRowIndex As Integer = -1

                For i = 0 To (dgMeasUserList.Rows.Count - 1)
                    If txtMeasUserId.Text.Equals(dgMeasUserList.Rows(i).Cells.Item(0).Value) Then
                        findRowIndex = i
                        Exit For
                    End If
                Next
                'データグリッドにある場合表示する
                If findRowIndex >= 0 Then
                    ' 検索条件に一致した場合のみ移動
                    mLoad = False

                    dgMeasUserList.ClearSelection()
                    dgMeasUserList.Rows(findRowIndex).Selected = True
                    dgMeasUserList.FirstDisplayedScrollingRowIndex = findRowIndex
                    mLoad = True

                    ' コントロールにデータグリッドの値を反映
                    txtMeasUserName.Text = dgMeasUserList.Rows(findRowIndex).Cells.Item(1).Value
                    cmbUserType.Text = dgMeasUserList.Rows(findRowIndex).Cells.Item(2).Value
                    Try
                        If dgMeasUserList.Rows(findRowIndex).Cells.Item(3).Value > dtpLastAccessDate.MaxDate Then
                            dtpLastAccessDate.Value = dtpLastAccessDate.MaxDate
                            dtpLastAccessTime.Value = DateTime.Parse(Strings.Right(dgMeasUserList.Rows(findRowIndex).Cells.Item(3).Value, 8))
                        Else
                            dtpLastAccessDate.Value = DateTime.Parse(dgMeasUserList.Rows(findRowIndex).Cells.Item(3).Value)
                            dtpLastAccessTime.Value = DateTime.Parse(dgMeasUserList.Rows(findRowIndex).Cells.Item(3).Value)
                        End If
                    Catch ex As Exception
                        dtpLastAccessDate.Value = Now
                    End Try

                    ' テキストボックス １行目の行を選択して+ボタンをクリックした時に選択対象が空になる対応
                    mCurrentRowIndex = findRowIndex
                    SetFormData()

                End If
            End If

            ' Runs on every change, whether or not a lookup happened.
            mCellSelectChangeFlg = False
            mUserIDKetaLast = txtMeasUserId.Text.Length
        Catch ex As Exception
            ' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "txtMeasUserId_TextChanged", 1, "txtMeasUserId_TextChanged Error. " & ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：UpdateSyncUserData
    ' 機能      ：同期用ユーザテーブル、同期用マスタ更新時間の更新
    ' 返り値    ：
    ' 引数      ：なし
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Function UpdateSyncUserData() As Boolean
        ' Decides whether the user sync tables need updating by comparing two 14-digit
        ' yyyyMMddHHmmss numbers. It returns False only when a date cannot be read or an exception
        ' occurs; failures of the two update calls are reported but still return True.
        Try
            Dim ckrCom As New MyPUSetting
            Dim RC As Integer
            Dim MDG_POCT_UID_RENEW_DATE As String = "" ' マスタ更新情報の最終更新日(user)
            Dim MDG_POCT_PT_RENEW_DATE As String = ""  ' マスタ更新情報の最終更新日(pt)
            Dim INF_MEAS_USER_MAX_UPD_DATE As String = "" ' 計測者の更新日時の最大値

            'マスタ更新情報の最終更新日(計測者/患者)の取得
            RC = ckrCom.GetMasterRenewInfDate(MDG_POCT_UID_RENEW_DATE, MDG_POCT_PT_RENEW_DATE)
            If RC = -1 Then
                MsgBox("Error occurred when obtaining HCP/patient master update information." & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                Return False
            End If
            ' An unusable renew date is replaced by the lowest value, so any valid user update
            ' time compares as newer.
            If MDG_POCT_UID_RENEW_DATE.Length <> 14 Then
                MDG_POCT_UID_RENEW_DATE = "19000101000000"
            End If

            'INF_MEAS_USERの計測者の更新日時の最大値を取得
            RC = ckrCom.GetUserMaxLastAccessDate(INF_MEAS_USER_MAX_UPD_DATE)
            If RC = -1 Then
                MsgBox("Error occurred when obtaining HCP last update time." & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                Return False
            End If

            ' With no usable maximum, all nines forces a sync when rows existed at load, and the
            ' lowest value (equal to the default renew date, so no sync) is used otherwise. A
            ' deletion also forces the all-nines value. Example: renew "19000101000000" against
            ' "99999999999999" always triggers the update.
            If INF_MEAS_USER_MAX_UPD_DATE.Length <> 14 Then
                If mLoadDataNum > 0 Then
                    INF_MEAS_USER_MAX_UPD_DATE = "99999999999999"
                Else
                    INF_MEAS_USER_MAX_UPD_DATE = "19000101000000"
                End If
            Else
                If mDeleteFlg Then
                    INF_MEAS_USER_MAX_UPD_DATE = "99999999999999"
                End If
            End If
            ' Both values are 14 digits, which fit in a Long; a non-numeric value makes CLng throw
            ' and ends in the catch below.
            If CLng(MDG_POCT_UID_RENEW_DATE) < CLng(INF_MEAS_USER_MAX_UPD_DATE) Then
                ' SYNC_NINFO_USERへ追加

                If Not MainForm.blUpdateSyncNInfoPrecedence("") Then
                    Call MyCommon.OutputLog(CLASS_NAME, "UpdateSyncUserData", 1, "Error occurred during HCP synchronous table update (WORK_POCT_UNAME_SYNC) process.")
                    MsgBox("Error occurred during HCP synchronous table update (WORK_POCT_UNAME_SYNC) process.", vbCritical + vbOKOnly + vbSystemModal, "Error")
                End If

                'MDG_POCT_UID_RENEW_DATEのセット
                If Not MainForm.blUpDateDBIDUpdateInfo(0) Then
                    Call MyCommon.OutputLog(CLASS_NAME, "UpdateSyncUserData", 1, "Error occurred during HCP synchronous master update time update process.")
                    MsgBox("Error occurred during HCP synchronous master update time update process.", vbCritical + vbOKOnly + vbSystemModal, "Error")
                End If
            End If

        Catch ex As Exception
            Call MyCommon.OutputLog(CLASS_NAME, "txtMeasUserId_TextChanged", 1, "Unexpected error occurred during HCP synchronous information update process." & ex.Message)
            MsgBox("Unexpected error occurred during HCP synchronous information update process.", vbCritical + vbOKOnly + vbSystemModal, "Error")
            Return False
        End Try
        Return True
    End Function

    Private Sub FormSubMeasUserMaster_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including closes made during Load; the result is ignored and the
        ' close is never cancelled. It is not given _db and uses its own MyPUSetting.
        Call UpdateSyncUserData()

        ' データベース接続解除
        Try
            ' Disconnects only if the Close button has not already done so.
            If _db IsNot Nothing Then
                _db.Disconnect()
                _db = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：txtMeasUserId_Leave
    ' 機能      ：txtMeasUserId_Leave
    ' 返り値    ： 
    ' 引数 arg1  ：
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub txtMeasUserId_Leave(sender As Object, e As EventArgs) Handles txtMeasUserId.Leave

        ' Nothing happens for an empty ID. With the EHR option on, a user missing from the SV
        ' database is looked up in the EHR-linked database, and on RC 0 the panel is filled from
        ' it. Other RC values besides -1 and 0 leave the panel unchanged.
        Dim userID As String = txtMeasUserId.Text & ""
        If (userID.Length = 0) Then Return

        Dim existFlg As Boolean
        'カルテ連携オプションONの時
        If (mKarteOptionFlg) Then
            Dim ckrCom As New MyPUSetting
            Dim RC As Integer

            Dim uInfo As New MyPUSetting.UserInfo
            'SVデータベースに該当が無いか調べる
            RC = ckrCom.IsExistSVUser(userID, existFlg)
            If RC = -1 Then
                MsgBox("Error occurred when obtaining SVDB HCP information." & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                Exit Sub
            End If
            If existFlg = False Then
                'カルテ連携DBがあればファイル名を利用する
                RC = ckrCom.GetKarteUserInfo(mKarteDBPath, userID, uInfo)
                If RC = -1 Then
                    MsgBox("Error occurred when obtaining EHR-linked DB HCP information. " & vbCrLf & ckrCom.Message, vbOKOnly + MsgBoxStyle.Critical + vbSystemModal, "Error")
                    Exit Sub
                End If
                If RC = 0 Then
                    'カルテ連携項目から値を取り出す
                    txtMeasUserId.Text = uInfo.UserID
                    txtMeasUserName.Text = uInfo.UserName
                    ' Unlike GetCmbUserTypeName, an unknown EHR type code falls back to Nurse
                    ' here, and an empty code gives Other.
                    If uInfo.UserType.Equals("2") Then
                        cmbUserType.Text = UserType2_Name
                    ElseIf uInfo.UserType.Equals("3") Then
                        cmbUserType.Text = UserType3_Name
                    ElseIf uInfo.UserType.Equals("9") Then
                        cmbUserType.Text = UserType9_Name
                    ElseIf uInfo.UserType.Equals(String.Empty) Then
                        cmbUserType.Text = UserType9_Name
                    Else
                        cmbUserType.Text = UserType2_Name
                    End If
                    Try
                        ' Both pickers receive the EHR update time; if it cannot be converted,
                        ' both are set to now.
                        dtpLastAccessDate.Value = Date.Parse(MyCommon.GetDateByDigit14(uInfo.LastUpdDate))
                        dtpLastAccessTime.Value = Date.Parse(MyCommon.GetDateByDigit14(uInfo.LastUpdDate))
                    Catch ex As Exception
                        dtpLastAccessDate.Value = Now
                        dtpLastAccessTime.Value = Now
                    End Try
                    ' SetFormData is not called here, so EHR-filled values count as unsaved
                    ' changes unless the grid lookup above found the ID.
                    LblMsgKarteDB.Visible = True
                End If
            End If
        End If
    End Sub


#End Region

#Region "データグリッドコントロール　イベント"

    Private Sub btnImport_MouseDown(sender As Object, e As MouseEventArgs) Handles btnImport.MouseDown
        btnImport.Image = My.Resources.btnPress
    End Sub

    Private Sub btnImport_MouseLeave(sender As Object, e As EventArgs) Handles btnImport.MouseLeave
        btnImport.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnImport_MouseMove(sender As Object, e As MouseEventArgs) Handles btnImport.MouseMove
        btnImport.Image = My.Resources.btnOn
    End Sub

    Private Sub btnImport_MouseUp(sender As Object, e As MouseEventArgs) Handles btnImport.MouseUp
        btnImport.Image = My.Resources.btnNormal
    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：btnImport_Click
    ' 機能      ：ｲﾝﾎﾟｰﾄボタンクリックイベント
    ' 返り値    ： 
    ' 引数 arg1  ：
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click

        ' Only a Cancel result stops the import; any other result goes on to read the chosen CSV
        ' file.
        Dim openFileDialog As New OpenFileDialog()

        openFileDialog.Filter =
          "CSV Files(*.CSV)|*.CSV"

        openFileDialog.Title = "Select CSV file to use."

        '[キャンセル]ボタンクリック時 ※入れないと[ｷｬﾝｾﾙ]ボタンでも取込実行する（vbNullStringが設定される）
        If openFileDialog.ShowDialog() = DialogResult.Cancel Then Return

        Cursor.Current = Cursors.WaitCursor
        Try
            Dim _CSV As CSV
            Dim _result As CSV.ImportResult
            Dim _dbPath As String
            Dim _dispDetail As String
            Dim _dispErrField As String
            Dim _dispErrReg As String
            Dim _msg As String
            Dim _outLog As Integer

            ' Despite the name, this holds the CSV file path.
            _dbPath = openFileDialog.FileName

            _CSV = New CSV()

            ' The import writes through the form's connection and returns counters, the success
            ' flag and an error message.
            _result = _CSV.MeasUserImport(_dbPath, _db)

            _msg = ""
            _dispDetail = "Import record : "
            _dispErrField = "Error field : "
            _dispErrReg = "Registry error record : "

            _outLog = 0

            '結果表示テキスト作成(取込)
            If _result.ReadCnt > 0 Then
                _msg = _msg &
                                _dispDetail &
                                _result.ReadCnt &
                                " / " &
                                _result.TargetCnt
            End If

            '結果表示テキスト作成(項目エラー)
            If _result.FildErrCnt > 0 Then
                _msg = _msg &
                                vbCrLf
                _msg = _msg &
                                _dispErrField &
                                _result.FildErrCnt &
                                " / " &
                                _result.TargetCnt

            End If

            '結果表示テキスト作成(登録エラー)
            If _result.DateErrCnt > 0 Then
                _msg = _msg &
                                vbCrLf
                _msg = _msg &
                                _dispErrReg &
                                _result.DateErrCnt &
                                " / " &
                                _result.TargetCnt
            End If

            If _result.result = True Then
                MessageBox.Show("Reading of CSV file is completed." & vbCrLf & _msg, "HCP list")

                'リスト再表示
                LoadMeasUserList()
            Else
                ' On failure the grid is not reloaded.
                MessageBox.Show("Unable to import CSV file." & vbCrLf & _result.errorMessage, "HCP list")
            End If

        Catch ex As Exception
            ' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "btnImport_Click", 1, "Unable to import CSV file." & ex.Message)
            MessageBox.Show("Unable to import CSV file." & ex.Message,
                        "Error")
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    '------------------------------------------------------------------------------
    ' 関数名    ：btnExport_Click
    ' 機能      ：ｴｸｽﾎﾟｰﾄボタンクリックイベント
    ' 返り値    ： 
    ' 引数 arg1  ：
    ' 備考      ：
    '------------------------------------------------------------------------------
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click

        Try

            Dim _SaveFileDialog As New SaveFileDialog()

            With _SaveFileDialog
                ' The suggested file name carries the current date in yyyy_MM_dd form.
                .FileName = "HCPlist_" & Now.ToString("yyyy_MM_dd") & ".CSV"
                .Filter =
                        "CSV file(*.CSV)|*.CSV"

                .Title = "Select New folder."
            End With

            ' Only OK starts the export; cancelling the dialog does nothing.
            If _SaveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim _result As Boolean
                Dim _errMsg As String
                Dim _dbPath As String

                _errMsg = ""

                _dbPath = _SaveFileDialog.FileName

                ' The export reads users through the form's DAO and reports failure through the
                ' returned flag together with _errMsg.
                _result = CSV.MeasUserExport(_dbPath, mclsInfMeasUserDao, _errMsg)

                If _result = True Then
                    MessageBox.Show("CSV file creation is completed.", "User list", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Unable to create CSV file." & vbCrLf & _errMsg, "User list", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

        Catch ex As Exception
            ' エラー
            Call MyCommon.OutputLog(CLASS_NAME, "btnExport_Click", 1, "Unable to create CSV file." & ex.Message)
            ' Unexpected exceptions are logged and shown; no file result is reported.
            MessageBox.Show("Unable to create CSV file." & ex.Message,
                            "Error")
        End Try

    End Sub

    Private Sub btnExport_MouseDown(sender As Object, e As MouseEventArgs) Handles btnExport.MouseDown
        btnExport.Image = My.Resources.btnPress
    End Sub

    Private Sub btnExport_MouseLeave(sender As Object, e As EventArgs) Handles btnExport.MouseLeave
        btnExport.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnExport_MouseMove(sender As Object, e As MouseEventArgs) Handles btnExport.MouseMove
        btnExport.Image = My.Resources.btnOn
    End Sub

    Private Sub btnExport_MouseUp(sender As Object, e As MouseEventArgs) Handles btnExport.MouseUp
        btnExport.Image = My.Resources.btnNormal
    End Sub

#End Region

End Class
