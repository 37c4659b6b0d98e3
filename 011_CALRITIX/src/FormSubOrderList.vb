''' <summary>
''' Shows a searchable list of orders in a grid, with per-row Detail and Delete buttons and actions
''' to register, print and close. Load opens one database connection, which is shared by all three
''' DAOs and by the detail form, resets the filters through ClearForm and fills the grid through
''' LoadData. LoadData runs SetData, which builds a search record from the filter controls and
''' stores the result in SetOrderList. It then writes one grid row per record and applies the
''' deleted-only filter and the row count through SetCheckDiffChecked. Printing copies the same list
''' into report rows under one group number and then starts an external print program, restoring the
''' window when that program exits.
''' </summary>
Public Class FormSubOrderList
    ''' <summary>
    ''' Passed as the class argument to OutputLog in each error handler here.
    ''' </summary>
    Public Const CLASS_NAME As String = "FormSubOrderList"
    ''' <summary>
    ''' Column names used both to check whether the button columns already exist and to find the
    ''' clicked column in CellClick.
    ''' </summary>
    Private Const BTN_DETAIL As String = "BtnDetail"
    Private Const BTN_DELETE As String = "BtnDelete"
    ''' <summary>
    ''' Single connection owned by this form. It is created in DBConnect, handed to each DAO and to
    ''' the detail form, and released either by btnClose_Click or by FormClosed, whichever runs
    ''' first.
    ''' </summary>
    Private _db As Common.DBCommon
    Private DataOrderDao As Common.DataOrderDao
    ''' <summary>
    ''' Result of the last search. The grid rows, the print output and GetDataHinkaiIndex all read
    ''' from this list, so row i of the grid matches item i of the list until the next LoadData.
    ''' </summary>
    Private SetOrderList As List(Of Common.DataOrderDao.Record)
    Private PatientDao As Common.DataPatientDao
    Private DataOrderRpt001Dao As Common.DataOrderRpt001Dao

    ''' <summary>
    ''' Guard flag that lets btnSearch_Click ignore a click while a search is already running.
    ''' </summary>
    Private IsSearch As Boolean
    ''' <summary>
    ''' Window state saved just before printing minimizes the form, and put back by p_Exited.
    ''' </summary>
    Private MyFormWindowState As System.Windows.Forms.FormWindowState

    ''' <summary>
    ''' Activated
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormSubOrderList_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Common.Process.PrintMngActivate()
    End Sub

    ''' <summary>
    ''' Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub List_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Cursor.Current = Cursors.WaitCursor

            'DBコネクト
            DBConnect()
            '画面初期化
            ClearForm()

            '表示位置は他のフォームが表示されてる位置
            Me.StartPosition = FormStartPosition.Manual
            ' Places this form at the position reported by the main form, so it opens over the
            ' same spot.
            Me.Location = New System.Drawing.Point(CInt(My.Forms.MainForm.GetWindowsLocationX()), CInt(My.Forms.MainForm.GetWindowsLocationY()))

            ' The button columns are added only when no column of that name exists yet, so running
            ' Load again never creates a second Detail or Delete column.
            Dim isExist As Boolean = False
            For i As Integer = 0 To dgOrderList.Columns.Count - 1
                If dgOrderList.Columns(i).Name = BTN_DETAIL Then
                    isExist = True
                End If
            Next
            If Not isExist Then
                Dim btnDetail As New DataGridViewDisableButtonColumn
                btnDetail.Name = BTN_DETAIL
                btnDetail.HeaderText = "Detail"
                btnDetail.Text = "Detail"
                ' Width is 60, widened to 90 when 125% screen magnification is detected.
                btnDetail.Width = 60
                btnDetail.FillWeight = 4
                btnDetail.UseColumnTextForButtonValue = True
                dgOrderList.Columns.Add(btnDetail)
                dgOrderList.AllowUserToAddRows = False
                dgOrderList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If Common.Display.IsScreenMagnification125 Then
                    btnDetail.Width = 90
                End If

            End If
            isExist = False
            For i As Integer = 0 To Me.dgOrderList.Columns.Count - 1
                If Me.dgOrderList.Columns(i).Name = BTN_DELETE Then
                    isExist = True
                End If
            Next

            If Not isExist Then
                Dim btnKaiseki As New DataGridViewDisableButtonColumn
                btnKaiseki.Name = BTN_DELETE
                btnKaiseki.HeaderText = "Delete"
                btnKaiseki.Text = "Delete"
                btnKaiseki.Width = 60
                btnKaiseki.FillWeight = 5
                btnKaiseki.UseColumnTextForButtonValue = True
                Me.dgOrderList.Columns.Add(btnKaiseki)
                Me.dgOrderList.AllowUserToAddRows = False
                Me.dgOrderList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If Common.Display.IsScreenMagnification125 Then
                    btnKaiseki.Width = 90
                End If

            End If

            'データ表示
            LoadData()

            '先に検索値指定
            txtOrderNo.Focus()

        Catch ex As Exception
            ' Any failure during load, including a failed connection, is logged, reported and
            ' closes the form.
            OutputLog(CLASS_NAME, "DataHinkaiList_Load", 1, ex.Message)
            MsgBox("依頼一覧画面表示時にエラーが発生しました。Unable to connect database. Check database and network.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, MsgBoxStyle), "Error")
            Me.Close()
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' DB接続
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DBConnect()
        '接続
        _db = New Common.DBCommon
        ' The connection is set up with an empty string and then opened. All three DAOs below
        ' receive this same object, so they share one connection and its transactions.
        _db.SetMdb(String.Empty)
        _db.ConnectNew()
        DataOrderDao = New Common.DataOrderDao(_db)
        DataOrderRpt001Dao = New Common.DataOrderRpt001Dao(_db)
        PatientDao = New Common.DataPatientDao(_db)

    End Sub

    Private Sub DataHinkaiList_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' Enter moves focus like Tab. Shift+Enter, with Shift as the only modifier, moves to the
        ' previous control instead, and the key is then marked handled.
        If e.KeyCode = Keys.Enter Then
            Dim isTab As Boolean = Not (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(Me.ActiveControl, isTab, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' フォーム[btnSearch]ボタンクリックリックイベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            ' Re-entry guard: a second click while LoadData is running returns at once. The
            ' Finally block still runs on that early exit, so it also resets the cursor and clears
            ' the flag there.
            If Me.IsSearch Then
                Exit Sub
            Else
                Me.IsSearch = True
            End If
            Cursor.Current = Cursors.WaitCursor

            'データ表示
            LoadData()

        Finally
            Cursor.Current = Cursors.Default
            Me.IsSearch = False
        End Try
    End Sub

    '検索ボタン
    Private Sub btnSearch_MouseDown(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseDown
        Me.btnSearch.Image = My.Resources.Resources.btnPress
    End Sub
    Private Sub btnSearch_MouseLeave(sender As Object, e As EventArgs) Handles btnSearch.MouseLeave
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
    End Sub
    Private Sub btnSearch_MouseMove(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseMove
        Me.btnSearch.Image = My.Resources.Resources.btnOn
    End Sub
    Private Sub btnSearch_MouseUp(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseUp
        Me.btnSearch.Image = My.Resources.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Resets every filter to its default and then searches again with those defaults.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            ' Layout is suspended around the reset and reload, then resumed and repainted in
            ' Finally even if an error occurs.
            Me.SuspendLayout()

            ClearForm()

            '画面一覧データクリア・再表示
            LoadData()
        Finally
            Me.ResumeLayout()
            Me.Refresh()
        End Try
    End Sub

    'クリアボタン
    Private Sub btnClear_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClear.MouseDown
        Me.btnClear.Image = My.Resources.Resources.btnPress
    End Sub
    Private Sub btnClear_MouseLeave(sender As Object, e As EventArgs) Handles btnClear.MouseLeave
        Me.btnClear.Image = My.Resources.Resources.btnNormal
    End Sub
    Private Sub btnClear_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClear.MouseMove
        Me.btnClear.Image = My.Resources.Resources.btnOn
    End Sub
    Private Sub btnClear_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClear.MouseUp
        Me.btnClear.Image = My.Resources.Resources.btnNormal
    End Sub

    ' 新規依頼登録マウスイベント
    Private Sub btnRegist_MouseDown(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseDown
        Me.btnRegist.Image = My.Resources.Resources.btnPress
    End Sub
    Private Sub btnRegist_MouseLeave(sender As Object, e As EventArgs) Handles btnRegist.MouseLeave
        Me.btnRegist.Image = My.Resources.Resources.btnNormal
    End Sub
    Private Sub btnRegist_MouseMove(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseMove
        Me.btnRegist.Image = My.Resources.Resources.btnOn
    End Sub
    Private Sub btnRegist_MouseUp(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseUp
        Me.btnRegist.Image = My.Resources.Resources.btnNormal
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            '切断
            _db.Disconnect()
            _db = Nothing

        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    '終了ボタン
    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        Me.btnClose.Image = My.Resources.Resources.btnPress
    End Sub
    Private Sub btnClose_MouseLeave(sender As Object, e As EventArgs) Handles btnClose.MouseLeave
        Me.btnClose.Image = My.Resources.Resources.btnNormal
    End Sub
    Private Sub btnClose_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClose.MouseMove
        Me.btnClose.Image = My.Resources.Resources.btnOn
    End Sub
    Private Sub btnClose_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClose.MouseUp
        Me.btnClose.Image = My.Resources.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' 印刷ボタンクリックリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            ' Printout handles and reports its own errors. Anything that still escapes is dropped
            ' here.
            Printout()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnPrint_MouseDown(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseDown
        Me.btnPrint.Image = My.Resources.Resources.btnPress
    End Sub
    Private Sub btnPrint_MouseLeave(sender As Object, e As EventArgs) Handles btnPrint.MouseLeave
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
    End Sub
    Private Sub btnPrint_MouseMove(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseMove
        Me.btnPrint.Image = My.Resources.Resources.btnOn
    End Sub
    Private Sub btnPrint_MouseUp(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseUp
        Me.btnPrint.Image = My.Resources.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' リストのカウント設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataCount()
        ' RowCount counts hidden rows as well. This is called only when the deleted-only filter is
        ' off, when every row is visible.
        lblDataCount2.Text = dgOrderList.RowCount & " "
    End Sub

    ''' <summary>
    ''' 一覧データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetData()
        ' When the date picker holds focus, focus is moved to the patient ID box and back before
        ' the picker's Value is read, leaving the picker focused afterwards.
        If Me.dtpOrderDate.Focused Then
            Me.txtPatientId.Focus()
            Me.dtpOrderDate.Focus()
        End If
        Dim SearchOrderNo As String = String.Empty
        Dim SearchPatientId As String = String.Empty
        Dim SearchOrderDate As String = String.Empty

        SearchOrderNo = Trim(txtOrderNo.Text)
        SearchPatientId = Trim(txtPatientId.Text)
        ' The search date is always filled in. With the filters just reset, it is today in
        ' yyyy/MM/dd form.
        SearchOrderDate = Format(dtpOrderDate.Value, "yyyy/MM/dd")

        Dim RecordOrder As New Common.DataOrderDao.Record
        With RecordOrder
            .OrderNo = SearchOrderNo
            .OrderDate = SearchOrderDate
            ' Each combo filter is sent as its selected row position turned into text, for example
            ' the third row becomes "2". The value mapping is therefore based on row order, not on
            ' the bound ID column.
            .OrderTz = CStr(Me.cmbOrderTz.SelectedIndex)
            .OrderStatus = CStr(Me.cmbOrderStatus.SelectedIndex)
            .RegistKbn = CStr(Me.cmbRegistKbn.SelectedIndex)
            .CompleteStatus = CStr(Me.cmbCompleteStatus.SelectedIndex)
            .PatientId = SearchPatientId

        End With

        '対象一覧取得
        DataOrderDao.LoadByOrderSearchCondition(RecordOrder)
        Me.SetOrderList = DataOrderDao.GetAll()

    End Sub

    ''' <summary>
    ''' データ取得・表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()
        ' LoadData is the single refresh path. Load, Search, Clear, Register and successful Delete
        ' or Detail edits all end here.
        Dim CellDtl As DataGridViewDisableButtonCell
        Dim CellDelete As DataGridViewDisableButtonCell

        Try
            Me.SuspendLayout()

            Dim errEndActicviy As String = String.Empty
            Dim CanUse As Boolean = False
            Dim CanDelete As Boolean = False

            '検索実行
            SetData()

            '結果をグリッドに表示
            Me.dgOrderList.RowCount = Me.SetOrderList.Count

            '一覧表示
            For i As Integer = 0 To Me.SetOrderList.Count - 1
                With Me.dgOrderList
                    .Item(colOrderNo.Name, i).Value = Me.SetOrderList.Item(i).OrderNo
                    .Item(colOrderDate.Name, i).Value = Common.Text.GetDateByDigit8(Me.SetOrderList.Item(i).OrderDate)
                    .Item(colPatientId.Name, i).Value = Me.SetOrderList.Item(i).PatientId
                    .Item(colPatientNm.Name, i).Value = Me.PatientDao.GetPatientName(Me.SetOrderList.Item(i).PatientId)
                    ' A blank or "0" time zone shows as "NS". Any other value is turned into an
                    ' integer and looked up by ID, so a non-numeric value raises an error and ends
                    ' up in the Catch below.
                    If Me.SetOrderList.Item(i).OrderTz = "" Or Me.SetOrderList.Item(i).OrderTz = "0" Then
                        .Item(colTimezone.Name, i).Value = "NS"
                    Else
                        Dim tDiv As Integer = CInt(Me.SetOrderList.Item(i).OrderTz)
                        .Item(colTimezone.Name, i).Value = Common.DataTimeZoneDao.GetTimezoneNameByID(tDiv)
                    End If
                    .Item(colOrderStatus.Name, i).Value = Common.Text.GetOrderFlgName(CInt(Me.SetOrderList.Item(i).OrderStatus))
                    .Item(colOrderStatusValue.Name, i).Value = Me.SetOrderList.Item(i).OrderStatus
                    .Item(colEntryType.Name, i).Value = Common.Text.GetOrderEntryTypeName(CInt(Me.SetOrderList.Item(i).RegistKbn))
                    .Item(colCompleteStatus.Name, i).Value = Common.Text.GetOrderCompleteStatusName(CInt(Me.SetOrderList.Item(i).CompleteStatus))
                    .Item(colLastAccessDateTime.Name, i).Value = Common.Text.GetDateTimeByDigit14(Me.SetOrderList.Item(i).LastAccessDatetime)
                    .Item(colCompleteDateTime.Name, i).Value = Common.Text.GetDateTimeByDigit14(Me.SetOrderList.Item(i).CompleteDatetime)

                    ' Detail is always enabled.
                    CanUse = True
                    CellDtl = CType(dgOrderList.Rows(i).Cells(BTN_DETAIL), DataGridViewDisableButtonCell)
                    CellDtl.Enabled = CanUse

                    ' Delete is disabled for records whose complete status compares equal to 1.
                    ' Every other status leaves it clickable.
                    If Me.SetOrderList.Item(i).CompleteStatus = 1 Then
                        CanDelete = False
                    Else
                        CanDelete = True
                    End If
                    CellDelete = CType(dgOrderList.Rows(i).Cells(BTN_DELETE), DataGridViewDisableButtonCell)
                    CellDelete.Enabled = CanDelete


                    ' Records whose order status compares equal to 3 get a light gray row. All
                    ' others are set back to white, because rows are reused between searches.
                    If Me.SetOrderList.Item(i).OrderStatus = 3 Then
                        .Rows.Item(i).DefaultCellStyle.BackColor = Color.LightGray
                    Else
                        .Rows.Item(i).DefaultCellStyle.BackColor = Color.White
                    End If
                End With
            Next
            '件数表示
            SetCheckDiffChecked()

        Catch e As Exception
            ' A failure part way through leaves any rows already written in the grid. The error is
            ' logged and shown, and layout is still resumed in Finally.
            OutputLog(CLASS_NAME, "LoadData", 1, "Error occurred when obtaining measurement results." & e.Message)
            MsgBox("Error occurred when obtaining measurement results." & e.Message, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, MsgBoxStyle), "Error")
        Finally
            Me.ResumeLayout()
            Me.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Resets the text filters, sets the date to now, clears the grid selection and rebuilds each
    ''' combo, which also resets its default selection.
    ''' </summary>
    Private Sub ClearForm()
        Me.txtOrderNo.Text = String.Empty
        Me.txtPatientId.Text = String.Empty
        Me.dtpOrderDate.Value = Now

        '表示行クリア
        dgOrderList.CurrentCell = Nothing

        UpdateOrderTzList()

        UpdateOrderStatusList()

        UpdateRegistKgnList()

        UpdateCompleteStatusList()

    End Sub

    ''' <summary>
    ''' Each combo here is filled from a DataTable with Name and ID columns, one row per enum value
    ''' in the loop range. The DataTable's view is bound so the combo shows Name.
    ''' </summary>
    Private Sub UpdateOrderTzList()
        Try
            '空のテーブルを生成
            Dim tbl As New DataTable()
            '列を追加
            tbl.Columns.Add("Name")
            tbl.Columns.Add("ID")
            For i As Structures.TimeZoneDiv = Structures.TimeZoneDiv.None To Structures.TimeZoneDiv.Reserve9
                '行を追加
                tbl.Rows.Add(Common.Text.GetTimezoneAllNameByID(i), i)
            Next
            Me.cmbOrderTz.DataSource = tbl.DefaultView
            Me.cmbOrderTz.DisplayMember = "Name"
            Me.cmbOrderTz.ValueMember = "ID"
            ' SelectedIndex is set to the numeric value of Reserve9 and used as a row position.
            ' This picks the Reserve9 row only if the enum counts up from zero without gaps
            ' starting at None.
            Me.cmbOrderTz.SelectedIndex = Structures.TimeZoneDiv.Reserve9

        Catch ex As Exception
            ' Errors while building a combo are logged and shown but do not stop ClearForm, so the
            ' remaining combos are still built.
            OutputLog(CLASS_NAME, "UpdateOrderTzList", 1, "UpdateOrderTzList Error:" & ex.Message)
            MessageBox.Show("UpdateOrderTzList Error:" & ex.Message, "CALRITIX")
        End Try

    End Sub


    Private Sub UpdateOrderStatusList()
        Try
            '空のテーブルを生成
            Dim tbl As New DataTable()
            '列を追加
            tbl.Columns.Add("Name")
            tbl.Columns.Add("ID")
            For i As Structures.OrderStatusDiv = Structures.OrderStatusDiv.All To Structures.OrderStatusDiv.Delete
                '行を追加
                tbl.Rows.Add(Common.Text.GetOrderStatusName(CInt(i)), i)
            Next
            Me.cmbOrderStatus.DataSource = tbl.DefaultView
            Me.cmbOrderStatus.DisplayMember = "Name"
            Me.cmbOrderStatus.ValueMember = "ID"
            ' Default selection is the All row, based on its numeric value used as a row position.
            Me.cmbOrderStatus.SelectedIndex = Structures.OrderStatusDiv.All

        Catch ex As Exception
            OutputLog(CLASS_NAME, "UpdateOrderStatusList", 1, "UpdateOrderStatusList Error:" & ex.Message)
            MessageBox.Show("UpdateOrderStatusList Error:" & ex.Message, "CALRITIX")
        End Try

    End Sub
    Private Sub UpdateRegistKgnList()
        Try
            '空のテーブルを生成
            Dim tbl As New DataTable()
            '列を追加
            tbl.Columns.Add("Name")
            tbl.Columns.Add("ID")
            For i As Structures.OrderEntryTypeDiv = Structures.OrderEntryTypeDiv.Auto To Structures.OrderEntryTypeDiv.Manual
                '行を追加
                tbl.Rows.Add(Common.Text.GetOrderEntryTypeName(CInt(i)), i)
            Next
            Me.cmbRegistKbn.DataSource = tbl.DefaultView
            Me.cmbRegistKbn.DisplayMember = "Name"
            Me.cmbRegistKbn.ValueMember = "ID"
            ' Default selection is Manual, based on its numeric value used as a row position.
            Me.cmbRegistKbn.SelectedIndex = Structures.OrderEntryTypeDiv.Manual

        Catch ex As Exception
            OutputLog(CLASS_NAME, "UpdateRegistKgnList", 1, "UpdateRegistKgnList Error:" & ex.Message)
            MessageBox.Show("UpdateRegistKgnList Error:" & ex.Message, "CALRITIX")
        End Try

    End Sub
    Private Sub UpdateCompleteStatusList()
        Try
            '空のテーブルを生成
            Dim tbl As New DataTable()
            '列を追加
            tbl.Columns.Add("Name")
            tbl.Columns.Add("ID")
            For i As Structures.OrderCompleteStatusDiv = Structures.OrderCompleteStatusDiv.Ng To Structures.OrderCompleteStatusDiv.Wait
                '行を追加
                tbl.Rows.Add(Common.Text.GetOrderCompleteStatusName(CInt(i)), i)
            Next
            Me.cmbCompleteStatus.DataSource = tbl.DefaultView
            Me.cmbCompleteStatus.DisplayMember = "Name"
            Me.cmbCompleteStatus.ValueMember = "ID"
            ' Default selection is Wait, based on its numeric value used as a row position.
            Me.cmbCompleteStatus.SelectedIndex = Structures.OrderCompleteStatusDiv.Wait

        Catch ex As Exception
            OutputLog(CLASS_NAME, "UpdateCompleteStatusList", 1, "UpdateCompleteStatusList Error:" & ex.Message)
            MessageBox.Show("UpdateCompleteStatusList Error:" & ex.Message, "CALRITIX")
        End Try

    End Sub


    Private Sub checkDiff_CheckedChanged(sender As Object, e As EventArgs) Handles checkDiff.CheckedChanged
        SetCheckDiffChecked()
    End Sub

    Private Sub SetCheckDiffChecked()
        ' Unchecked shows every row and counts all of them. Checked shows only rows whose hidden
        ' status value equals the Delete status and counts just those. For example, 10 rows with 2
        ' deleted give a label of "2 ".
        Select Case checkDiff.Checked
            Case False
                With Me.dgOrderList
                    For i As Integer = 0 To .RowCount - 1
                        .Rows(i).Visible = True
                    Next
                End With
                SetDataCount()
            Case True
                Dim cntDelete As Integer = 0

                With Me.dgOrderList
                    For i As Integer = 0 To .RowCount - 1
                        ' Compares against the hidden status column, not the displayed name, so
                        ' the filter does not depend on display text.
                        If .Item(colOrderStatusValue.Name, i).Value = Structures.OrderFlgDiv.Delete Then
                            .Rows.Item(i).Visible = True
                            cntDelete += 1
                        Else
                            .Rows.Item(i).Visible = False
                        End If
                    Next
                    ' The label keeps a trailing space. Printout strips that space before testing
                    ' the count for zero.
                    lblDataCount2.Text = cntDelete & " "
                End With

        End Select
    End Sub

    ''' <summary>
    ''' データクラスのインデックスを取得
    ''' </summary>
    ''' <param name="prmOrderNo">依頼番号</param>
    ''' <returns>データクラスのインデックス</returns>
    ''' <remarks></remarks>
    Private Function GetDataHinkaiIndex(prmOrderNo As String) As Integer
        ' Returns the first matching position in SetOrderList. When there is no match, or the list
        ' is empty, it returns 0, which cannot be told apart from a match on the first record.
        Dim dataHinkaiIndex As Integer = 0
        For index As Integer = 0 To Me.SetOrderList.Count - 1
            With SetOrderList.Item(index)
                If .OrderNo = prmOrderNo Then
                    dataHinkaiIndex = index
                    Exit For
                End If
            End With
        Next

        Return dataHinkaiIndex
    End Function

    Private Sub dgOrderList_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgOrderList.CellClick
        Try
            ' Header clicks have a negative row index and are ignored, as are clicks in any column
            ' other than the two button columns.
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            Select Case Me.dgOrderList.Columns(e.ColumnIndex).Name
                Case BTN_DELETE
                    Dim cellDel As DataGridViewDisableButtonCell = CType(Me.dgOrderList.Rows(e.RowIndex).Cells(BTN_DELETE), DataGridViewDisableButtonCell)
                    ' Disabled button cells still raise CellClick, so the Enabled flag set in
                    ' LoadData is checked here.
                    If Not cellDel.Enabled Then
                        Exit Sub
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    Dim row As DataGridViewRow = Me.dgOrderList.Rows(e.RowIndex)

                    Dim isDeleteSuccess As Boolean = False

                    ' ダイアログ表示
                    If MsgBox("依頼番号:" & row.Cells(colOrderNo.Name).Value.ToString & vbCrLf & "Are you sure to delete?",
                       CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, MsgBoxStyle), "Check") = MsgBoxResult.Yes Then
                        ' The delete runs inside a transaction on the shared connection. A False
                        ' result from the DAO rolls it back, and True commits it and reloads the
                        ' list.
                        _db.BeginTransaction()

                        ' The displayed date is read back, parsed with CDate and converted to the
                        ' stored form. This round trip depends on the display format from
                        ' GetDateByDigit8 being parseable in the current culture.
                        Dim selDate As String = Common.Text.GetDateYMD(CDate(row.Cells(colOrderDate.Name).Value.ToString))
                        isDeleteSuccess = DataOrderDao.Delete(row.Cells(colOrderNo.Name).Value.ToString, selDate)
                        If Not isDeleteSuccess Then
                            _db.RollbackTransaction()
                            MessageBox.Show("Unable to delete.", "CALRITIX")
                        Else
                            _db.CommitTransaction()
                            MessageBox.Show("Delete is completed.", "CALRITIX")
                            LoadData()
                        End If
                    End If

                    Exit Sub
                Case BTN_DETAIL
                    Dim cellDtl As DataGridViewDisableButtonCell = CType(Me.dgOrderList.Rows(e.RowIndex).Cells(BTN_DETAIL), DataGridViewDisableButtonCell)
                    If Not cellDtl.Enabled Then
                        Exit Sub
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    ' The detail form gets the same connection, so it works on this form's
                    ' database session.
                    Dim frmDetail As New FormSubOrderDetail(_db)
                    Dim row As DataGridViewRow = Me.dgOrderList.Rows(e.RowIndex)

                    frmDetail.OrderNo = row.Cells(colOrderNo.Name).Value.ToString
                    frmDetail.OrderDate = Common.Text.GetDateYMD(CDate(row.Cells(colOrderDate.Name).Value.ToString))
                    Call frmDetail.ShowDialog(Me)

                    ' ReturnValue is read as a comma list. Only with at least nine fields is the
                    ' list reloaded and the matching row rewritten. In that list, field 0 is the
                    ' order number, 1 the 8-digit date, 2 the patient ID, 3 the order status, 4
                    ' the time zone, 5 the complete status, 6 the last access time, 7 the entry
                    ' type and 8 the complete time.
                    Dim ary() As String = Split(frmDetail.ReturnValue, ",")
                    If ary.Length > 8 Then
                        LoadData()
                        row = Nothing
                        ' After the reload, the row is found again by order number plus displayed
                        ' date, since grid positions may have changed.
                        For Each r As DataGridViewRow In Me.dgOrderList.Rows
                            If r.Cells(colOrderNo.Name).Value IsNot Nothing AndAlso r.Cells(colOrderNo.Name).Value.ToString = ary(0) AndAlso CStr(r.Cells(colOrderDate.Name).Value) = Common.Text.GetDateByDigit8(ary(1)) Then
                                row = r
                                Exit For
                            End If
                        Next
                        If row IsNot Nothing Then
                            row.Cells(colOrderNo.Name).Value = ary(0)
                            row.Cells(colOrderDate.Name).Value = Common.Text.GetDateByDigit8(ary(1))
                            row.Cells(colPatientId.Name).Value = ary(2)
                            row.Cells(colPatientNm.Name).Value = Me.PatientDao.GetPatientName(ary(2))
                            ' The time zone here goes through GetTimezoneAllNameByID with no "NS"
                            ' case, unlike LoadData.
                            row.Cells(colTimezone.Name).Value = Common.Text.GetTimezoneAllNameByID(CInt(ary(4)))
                            row.Cells(colOrderStatus.Name).Value = Common.Text.GetOrderFlgName(CInt(ary(3)))
                            row.Cells(colOrderStatusValue.Name).Value = ary(3)
                            row.Cells(colEntryType.Name).Value = Common.Text.GetOrderEntryTypeName(CInt(ary(7)))
                            row.Cells(colLastAccessDateTime.Name).Value = Common.Text.GetDateTimeByDigit14(ary(6))
                            row.Cells(colCompleteDateTime.Name).Value = Common.Text.GetDateTimeByDigit14(ary(8))
                            row.Cells(colCompleteStatus.Name).Value = Common.Text.GetOrderCompleteStatusName(CInt(ary(5)))
                        End If
                    End If

                    frmDetail.Dispose()

                    Exit Sub
            End Select
        Catch ex As Exception
            ' Errors from either button are only logged, and the wait cursor is reset. Any
            ' transaction already begun is not ended in this path.
            OutputLog(CLASS_NAME, "dgMeasUserList_CellClick", 1, "dgMeasUserList_CellClick Error. " & ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' データグリッド内のコンボボックスの選択を一覧に直ぐに反映させる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgMeasUserList_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgOrderList.CurrentCellDirtyStateChanged
        ' Commits a cell edit as soon as the cell turns dirty, so the new value reaches the cell
        ' without waiting for the user to leave it.
        If Me.dgOrderList.IsCurrentCellDirty Then
            Me.dgOrderList.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' 一覧データを印刷する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Printout()
        Try
            ' Nothing is printed when the grid is empty or when the count label, with its trailing
            ' space removed, equals zero. For example, the deleted-only filter can leave rows in
            ' the grid but a count of 0.
            If Me.dgOrderList.Rows.Count = 0 Then
                MessageBox.Show("Print material does not exist.", "CALRITIX")
                Exit Sub
            ElseIf Replace(Me.lblDataCount2.Text, " ", "") = 0 Then
                MessageBox.Show("Print material does not exist.", "CALRITIX")
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor

            ' All report rows from this run share one group number taken from the DAO, and that
            ' same number is passed to the print program so it can find them.
            Dim GroupSeq As Int32 = CInt(Me.DataOrderRpt001Dao.GetMaxGroupSeqby)
            Dim seq As Integer = 0
            Dim isDiff As Boolean = checkDiff.Checked

            ' 出力内容作成
            For i As Integer = 0 To Me.SetOrderList.Count - 1
                Dim recordOrderRpt001 As New Common.DataOrderRpt001Dao.Record
                With SetOrderList(i)
                    ' With the deleted-only filter on, records whose status is not Delete are
                    ' skipped, matching the rows visible in the grid.
                    If isDiff AndAlso .OrderStatus <> Structures.OrderFlgDiv.Delete Then
                        Continue For
                    End If
                    ' Each report row is tagged with this machine's name.
                    recordOrderRpt001.TermId = Environment.MachineName
                    recordOrderRpt001.GroupSeq = GroupSeq
                    ' DataSeq counts only the rows actually inserted, so it runs 0, 1, 2 and so on
                    ' without gaps even when records are skipped.
                    recordOrderRpt001.DataSeq = seq
                    recordOrderRpt001.OrderNo = .OrderNo
                    recordOrderRpt001.OrderDate = .OrderDate
                    recordOrderRpt001.PatientId = .PatientId
                    recordOrderRpt001.OrderStatus = .OrderStatus
                    recordOrderRpt001.OrderTz = .OrderTz
                    recordOrderRpt001.RegistKbn = .RegistKbn
                    recordOrderRpt001.LastAccessDatetime = .LastAccessDatetime
                    recordOrderRpt001.CompleteStatus = .CompleteStatus
                    recordOrderRpt001.CompleteDatetime = .CompleteDatetime
                End With
                seq += 1
                Me.DataOrderRpt001Dao.Insert(recordOrderRpt001)
            Next

            ' Waits 1.5 seconds after the inserts and before the print program is checked for and
            ' started.
            System.Threading.Thread.Sleep(1500)

            '印刷
            Cursor.Current = Cursors.Default
            Dim appFile As String = "PrintMng.exe"

            '処理実行ファイルの存在チェック
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & appFile) = False Then
                MsgBox(System.AppDomain.CurrentDomain.BaseDirectory & appFile & " does not exist.")
                Exit Sub
            End If
            '-------------------------------------------------
            'フォームの状態を記録し、印刷管理を最小化
            '-------------------------------------------------
            Me.MyFormWindowState = Me.WindowState
            Me.WindowState = FormWindowState.Minimized
            Me.Owner.Visible = False

            '印刷プロセス起動
            Dim p As New System.Diagnostics.Process
            p.StartInfo.FileName = System.AppDomain.CurrentDomain.BaseDirectory & appFile
            p.StartInfo.UseShellExecute = True
            ' Arguments are "P", the group number and "R011". For example, a group number of 12
            ' gives "P 12 R011".
            p.StartInfo.Arguments = "P " & GroupSeq & " R011"
            'Process.Exitedイベントが発生した時、
            'フォームで処理させる
            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf p_Exited
            p.EnableRaisingEvents = True
            p.Start()

        Catch ex As Exception
            OutputLog(CLASS_NAME, "Printout", 1, "Print error" & ex.Message)
            MessageBox.Show("Print error" & ex.Message, "CALRITIX")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 印刷終了時処理
    ''' </summary>
    ''' <param name="sender">送信元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub p_Exited(ByVal sender As Object, ByVal e As EventArgs)
        '印刷プロセス終了時に、フォームの状態を元に戻す
        Me.WindowState = Me.MyFormWindowState
        ' Undoes the minimize and the owner hiding done in Printout once the print program ends.
        Me.Owner.Visible = True
    End Sub

    ''' <summary>
    ''' ある列で並べ替える必要があるときに発生する
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub dgMeasUserList_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles dgOrderList.SortCompare
    End Sub

    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Try
            Dim frmSubOrderRegist As New OrderRegist.MainWindow
            ' The list is reloaded after Display returns, so a newly registered order shows up.
            ' Errors are logged and shown.
            frmSubOrderRegist.Display(0, "", "", "", "", 0)

            LoadData()
        Catch ex As Exception
            OutputLog(CLASS_NAME, "btnRegist_Click", 1, "Registry error" & ex.Message)
            MessageBox.Show("Registry error" & ex.Message, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. The connection is then released in FormClosed.
    ''' </summary>
    Private Sub btnCloseDummy_Click(sender As Object, e As EventArgs) Handles btnCloseDummy.Click
        Me.Close()
    End Sub

    Private Sub FormSubOrderList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Runs only if btnClose_Click did not already release the connection. Errors on
            ' disconnect are ignored so closing always finishes.
            If _db IsNot Nothing Then
                _db.Disconnect()
                _db = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
