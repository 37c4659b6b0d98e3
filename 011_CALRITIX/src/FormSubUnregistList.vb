''' <summary>
''' Shows measurement results held as unregistered order data, lets the user filter them, and then
''' register, delete, resend, inspect or print them. On load the form opens one database connection
''' and builds its DAOs on it. ClearForm sets the filters, and LoadData calls SetData to fill
''' SetUnregistList before copying each entry into the unbound grid. Register, delete and resend
''' read the checked or clicked grid rows and find the matching list entry by its key values,
''' because the user can re-sort the grid. Resend and post-register CSV output start an external
''' export program asynchronously. Its Exited handler uses the p_ fields saved before launch to
''' check the outcome and refresh the list.
''' </summary>
Public Class FormSubUnregistList

    '---------------------------------------------------------------------------
    '   Define
    '---------------------------------------------------------------------------
    Public Const CLASS_NAME As String = "FormSubUnregistList"
    ''' <summary>
    ''' The one connection that every DAO below is built on. It is replaced when p_MeasExportExited
    ''' reconnects, and it is closed by the Close button or by FormClosed.
    ''' </summary>
    Private _db As Common.DBCommon
    Private DataOrderUnregistDao As Common.DataOrderUnregistDao
    ''' <summary>
    ''' The filtered result of the last SetData call. LoadData fills grid row i from entry i, so row
    ''' and list order match only until the user sorts the grid.
    ''' </summary>
    Private SetUnregistList As List(Of Common.DataOrderUnregistDao.Record)
    Private DataOrderDao As Common.DataOrderDao
    Private DataHinkaiDao As Common.DataHinkaiDao
    Private MeasUserDao As Common.DataMeasUserDao
    Private PatientDao As Common.DataPatientDao
    ''' <summary>
    ''' Record 0 of the master table, loaded once in DBConnect. Its OmronScSystem value of "1"
    ''' selects MeasExport2.exe instead of MeasExport.exe.
    ''' </summary>
    Private MasterRec As Common.DataMasterDao.DataMaster
    Private DataUnregistRpt001Dao As Common.DataUnregistRpt001Dao
    Private InfPoctByotoDao As Common.InfPoctByotoDao
    Private TimeZoneDao As Common.DataTimeZoneDao
    Private DataHinkaiLogDao As Common.DataHinkaiLogDao
    ''' <summary>
    ''' Options loaded for this machine's name. When CsvOutputFlg2 is "1", the Resend buttons are
    ''' enabled and a CSV export runs after each registered row.
    ''' </summary>
    Private InfkarteOptionRec As Common.DataInfKarteOptionDao.InfkarteOption
    ''' <summary>
    ''' Folder under the application base directory. Its file count before and after an export tells
    ''' p_MeasExportExited whether output ended up here.
    ''' </summary>
    Private PoctUnsendDir As String
    ''' <summary>
    ''' Set while a search runs so that a second click on Search is ignored until the first LoadData
    ''' returns.
    ''' </summary>
    Private IsSearch As Boolean
    Private clsByoto As New MyByoto
    ''' <summary>
    ''' Filled by clsByoto.GetByotoInfo in UpdateByotoList. When UseKbn is "1", ward filtering, the
    ''' ward column lookup and ward IDs are switched on.
    ''' </summary>
    Private _byotoInfo As New MyByoto.ByotoInfo
    ''' <summary>
    ''' The p_ fields are a snapshot taken just before an export is started. p_MeasExportExited
    ''' reads them later, when the process has ended.
    ''' </summary>
    Private p_PoctUnsendDir As String
    Private p_UnSendFileCount As Integer
    Private p_iCount As Integer
    Private p_RowIndex As Integer
    Private p_IsResend As Boolean
    ''' <summary>
    ''' True from a successful export launch until the exit handler finishes. While it is true,
    ''' every grid cell click is ignored.
    ''' </summary>
    Private IsCsvExport As Boolean
    ''' <summary>
    ''' Window state saved before printing minimizes the form. p_Exited restores it.
    ''' </summary>
    Private MyFormWindowState As FormWindowState

    '---------------------------------------------------------------------------
    '   Form Events
    '---------------------------------------------------------------------------
    ''' <summary>
    ''' メイン画面再表示時に再表示する
    ''' </summary>
    Private Sub FormSubUnregistList_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Runs each time this form becomes active again, including after the print program closes.
        Common.Process.PrintMngActivate()
    End Sub

    ''' <summary>
    ''' DBConnect must come first because LoadData queries through the DAOs. ClearForm must run
    ''' before LoadData because SetData reads the filter controls and the ward settings that
    ''' ClearForm fills. If any step throws, the error is logged and shown and the form closes.
    ''' </summary>
    Private Sub List_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor.Current = Cursors.WaitCursor
            DBConnect()
            Call ClearForm()

            StartPosition = FormStartPosition.Manual
            ' Places the form at the main window's position rather than at a default start
            ' position.
            Location = New Point(CInt(MainForm.GetWindowsLocationX()), CInt(MainForm.GetWindowsLocationY()))


            Dim blnIsExist As Boolean
            Dim i As Integer
            blnIsExist = False
            ' Adds the Detail button column only when no column of that name exists yet, so the
            ' grid never gets two of them.
            For i = 0 To dgUnregistList.Columns.Count - 1
                If dgUnregistList.Columns(i).Name = "BtnDetail" Then
                    blnIsExist = True
                End If
            Next
            If blnIsExist = False Then
                ' The cells of this column type carry an Enabled flag. LoadData sets it per row,
                ' and CellClick checks it before acting.
                Dim coloumnButton As New DataGridViewDisableButtonColumn
                coloumnButton.Name = "BtnDetail"
                coloumnButton.HeaderText = "Detail"
                coloumnButton.Text = "Detail"
                coloumnButton.Width = 58
                coloumnButton.FillWeight = 4
                coloumnButton.UseColumnTextForButtonValue = True ' Use the text for the button value.
                dgUnregistList.Columns.Add(coloumnButton)
                dgUnregistList.AllowUserToAddRows = False
                dgUnregistList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' At 125 percent display scaling the button columns are widened so their captions
                ' still fit.
                If Common.Display.IsScreenMagnification125 Then
                    coloumnButton.Width = 70
                End If
            End If

            ' Same pattern as the Detail column: the Resend button column is added only if it is
            ' missing.
            Dim IsResend As Boolean
            IsResend = False
            Dim j As Integer
            For j = 0 To dgUnregistList.Columns.Count - 1
                If dgUnregistList.Columns(j).Name = "BtnResend" Then
                    IsResend = True
                End If
            Next
            If IsResend = False Then
                Dim clmReSend As New DataGridViewDisableButtonColumn
                clmReSend.Name = "BtnResend"
                clmReSend.HeaderText = "Resend"
                clmReSend.Text = "Resend"
                clmReSend.Width = 66
                clmReSend.FillWeight = 5
                clmReSend.UseColumnTextForButtonValue = True ' Use the text for the button value.
                dgUnregistList.Columns.Add(clmReSend)
                dgUnregistList.AllowUserToAddRows = False
                dgUnregistList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                If Common.Display.IsScreenMagnification125 Then
                    clmReSend.Width = 90
                End If
            End If

            ' Widens the designer columns for 125 percent display scaling. The widths are looked
            ' up by each column's Name.
            If Common.Display.IsScreenMagnification125 Then
                With dgUnregistList
                    .Columns(colSelect.Name).Width = 70
                    .Columns(colOrderNo.Name).Width = 160
                    .Columns(colByoto.Name).Width = 120
                    .Columns(colPatientId.Name).Width = 150
                    .Columns(colPatientNm.Name).Width = 120
                    .Columns(colMeasDay.Name).Width = 120
                    .Columns(colMeasTime.Name).Width = 80
                    .Columns(colGlucose.Name).Width = 60
                    .Columns(colSerialNo.Name).Width = 150
                    .Columns(colMeasUserId.Name).Width = 150
                    .Columns(colMeasUserName.Name).Width = 120
                    .Columns(colHostSendFlg.Name).Width = 85
                    .Columns(colEntryType.Name).Width = 85
                End With
            End If

            ' Makes sure the unsent-output folder exists, because resend counts the files in it
            ' before launching an export.
            PoctUnsendDir = AppDomain.CurrentDomain.BaseDirectory & "PoctUnsend\"
            If System.IO.Directory.Exists(PoctUnsendDir) = False Then
                System.IO.Directory.CreateDirectory(PoctUnsendDir)
            End If

            ' Fills the grid with the default filters: today from 00:00 to 23:59, all statuses,
            ' and the preselected ward.
            Call LoadData()

            txtOrderNo.Focus()

        Catch ex As Exception
            ' The log entry uses the method name "DataHinkaiList_Load", not this handler's name.
            MyCommon.OutputLog(CLASS_NAME, "DataHinkaiList_Load", 1, ex.Message)
            MsgBox("Error occurred when displaying unregistered data list. Unable to connect database. Check database and network.", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Error")
            Me.Close()
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the connection and then builds every DAO on it, so they all share one connection and
    ''' one transaction. The master record and this machine's karte options are copied into fields,
    ''' and their DAOs are disposed at once. This method also runs again from p_MeasExportExited on
    ''' Access databases, which reloads those two records.
    ''' </summary>
    Private Sub DBConnect()
        ' DB接続
        _db = New Common.DBCommon()
        _db.SetMdb("")
        _db.ConnectNew()
        DataOrderUnregistDao = New Common.DataOrderUnregistDao(_db)
        DataOrderDao = New Common.DataOrderDao(_db)
        DataHinkaiDao = New Common.DataHinkaiDao(_db)
        MeasUserDao = New Common.DataMeasUserDao(_db)
        ' Only record index 0 of the master table is kept. The Using block disposes the DAO right
        ' after the record is read.
        Using Dao As New Common.DataMasterDao(_db)
            Call Dao.Load()
            MasterRec = Dao.GetRecord(0)
        End Using
        PatientDao = New Common.DataPatientDao(_db)
        DataUnregistRpt001Dao = New Common.DataUnregistRpt001Dao(_db)
        InfPoctByotoDao = New Common.InfPoctByotoDao(_db)
        TimeZoneDao = New Common.DataTimeZoneDao(_db)
        DataHinkaiLogDao = New Common.DataHinkaiLogDao(_db)
        Using Dao As New Common.DataInfKarteOptionDao(_db)
            ' Options are keyed by this computer's machine name, so each terminal can have
            ' different settings.
            Call Dao.LoadByTemId(Environment.MachineName)
            InfkarteOptionRec = Dao.GetRecord()
        End Using
    End Sub

    Private Sub DataHinkaiList_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus to the next control, and Shift+Enter moves it back. Marking the
            ' key handled stops the default Enter processing.
            Me.SelectNextControl(ActiveControl, CBool((e.Modifiers <> Keys.Shift)), True, True, True)
            e.Handled = True
        End If
    End Sub


    '---------------------------------------------------------------------------
    '   Button Events
    '---------------------------------------------------------------------------
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            If IsSearch Then
                Exit Sub
            End If
            IsSearch = True
            Cursor.Current = Cursors.WaitCursor

            Call LoadData()

        Finally
            Cursor.Current = Cursors.Default
            IsSearch = False
        End Try
    End Sub
    ''' <summary>
    ''' The search, clear, register, delete, close and print buttons all follow the same image
    ''' pattern: pressed image on mouse down, hover image on move, and normal image on leave or
    ''' release.
    ''' </summary>
    Private Sub btnSearch_MouseDown(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseDown
        btnSearch.Image = My.Resources.btnPress
    End Sub

    Private Sub btnSearch_MouseLeave(sender As Object, e As EventArgs) Handles btnSearch.MouseLeave
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnSearch_MouseMove(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseMove
        btnSearch.Image = My.Resources.btnOn
    End Sub

    Private Sub btnSearch_MouseUp(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseUp
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Resets every filter and the combo boxes, then reloads. Layout is suspended so the grid is
    ''' not redrawn between the two steps.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            Me.SuspendLayout()
            ClearForm()
            LoadData()
        Finally
            Me.ResumeLayout()
            Me.Refresh()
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

    Private Sub btnRegist_MouseDown(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseDown
        btnRegist.Image = My.Resources.btnPress
    End Sub

    Private Sub btnRegist_MouseLeave(sender As Object, e As EventArgs) Handles btnRegist.MouseLeave
        btnRegist.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnRegist_MouseMove(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseMove
        btnRegist.Image = My.Resources.btnOn
    End Sub

    Private Sub btnRegist_MouseUp(sender As Object, e As MouseEventArgs) Handles btnRegist.MouseUp
        btnRegist.Image = My.Resources.btnNormal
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
        'クローズ
        Try
            ' Errors from disconnecting are ignored. Setting the field to Nothing makes FormClosed
            ' skip a second disconnect.
            _db.Disconnect()
            _db = Nothing
        Catch ex As Exception
        End Try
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

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            ' Any exception that escapes Printout is ignored here. Printout reports its own errors
            ' inside its own catch.
            Call Printout()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPrint_MouseDown(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseDown
        btnPrint.Image = My.Resources.btnPress
    End Sub

    Private Sub btnPrint_MouseLeave(sender As Object, e As EventArgs) Handles btnPrint.MouseLeave
        btnPrint.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnPrint_MouseMove(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseMove
        btnPrint.Image = My.Resources.btnOn
    End Sub

    Private Sub btnPrint_MouseUp(sender As Object, e As MouseEventArgs) Handles btnPrint.MouseUp
        btnPrint.Image = My.Resources.btnNormal
    End Sub

    Private Sub SetDataCount()
        ' Shows the total row count, hidden rows included, followed by a space. Printout strips
        ' that space before it parses the label.
        lblDataCount2.Text = CStr(dgUnregistList.RowCount) & " "
    End Sub

    ''' <summary>
    ''' Rebuilds SetUnregistList from the filter controls. The DAO query runs first. Then two
    ''' in-memory passes remove entries by registration status and by ward, and each of those passes
    ''' queries the database once per entry.
    ''' </summary>
    Private Sub SetData()
        ' If a date picker has focus, focus moves to the patient ID box and back before the picker
        ' values are read below.
        If dtpMeasDate.Focused Then
            txtPatientId.Focus()
            dtpMeasDate.Focus()
        End If

        If dtpMeasDateTo.Focused Then
            txtPatientId.Focus()
            dtpMeasDateTo.Focus()
        End If

        Dim strOrderNo As String
        Dim strOrderDate As String
        Dim strPatientId As String
        Dim strSerialNo As String

        Dim strMeasDate As String
        Dim strMeasTime As String
        Dim strMeasDateTo As String
        Dim strMeasTimeTo As String
        Dim strMeasUserId As String
        strOrderNo = String.Empty
        strOrderDate = String.Empty
        strPatientId = String.Empty
        strSerialNo = String.Empty
        strMeasDate = String.Empty
        strMeasTime = String.Empty
        strMeasDateTo = String.Empty
        strMeasTimeTo = String.Empty
        strMeasUserId = String.Empty

        ' DB取得
        ' 画面入力項目取得
        strOrderNo = Trim(txtOrderNo.Text)
        strPatientId = Trim(txtPatientId.Text)
        strSerialNo = Trim(txtSerialNo.Text)
        ' Dates are passed as yyyyMMdd and times as HHmm. For example, a time picker showing 9:05
        ' gives "0905".
        strMeasDate = Format(dtpMeasDate.Value, "yyyyMMdd")
        strMeasTime = Format(dtpMeasTime.Value, "HHmm")
        strMeasDateTo = Format(dtpMeasDateTo.Value, "yyyyMMdd")
        strMeasTimeTo = Format(dtpMeasTimeTo.Value, "HHmm")
        strMeasUserId = Trim(txtUserId.Text)

        ' Both the registration status index and the ward usage flag are passed to the DAO along
        ' with the typed filters.
        DataOrderUnregistDao.LoadbyKey(strOrderNo, strOrderDate, _byotoInfo.UseKbn, strPatientId, cmbOrderStatus.SelectedIndex, strMeasDate, strMeasTime, strMeasDateTo, strMeasTimeTo, strSerialNo, strMeasUserId)

        SetUnregistList = DataOrderUnregistDao.GetAll
        Dim i As Integer = 0
        Dim iLoop As Integer

        ' Status index 2 keeps every entry. Index 0 keeps only entries whose order is registered,
        ' and index 1 keeps only unregistered ones.
        If cmbOrderStatus.SelectedIndex <> 2 Then
            ' iLoop counts the original number of entries, while i is the current position. After
            ' RemoveAt, i steps back so that the entry which moved into slot i is checked next.
            ' With three entries and the middle one removed, the third pass checks the former
            ' third entry at position 1.
            For iLoop = 0 To SetUnregistList.Count - 1
                Dim OrderRegistDiv As Structures.OrderRegistDiv = GetOrderRegistDiv(SetUnregistList(i).OrderNo, SetUnregistList(i).OrderDate)
                Select Case cmbOrderStatus.SelectedIndex
                    Case 0
                        If OrderRegistDiv <> Structures.OrderRegistDiv.Regist Then
                            SetUnregistList.RemoveAt(i)
                            i -= 1
                        End If
                    Case 1
                        If OrderRegistDiv <> Structures.OrderRegistDiv.UnRegist Then
                            SetUnregistList.RemoveAt(i)
                            i -= 1
                        End If
                End Select
                i += 1
            Next
        End If

        ' Ward filtering runs only when ward usage is on and a specific ward, or "Ward is not
        ' set.", is selected rather than "All".
        If _byotoInfo.UseKbn = "1" Then
            If cmbByoto.Text = "All" Then
            Else
                i = 0
                For iLoop = 0 To SetUnregistList.Count - 1
                    Dim byoto As String
                    Dim patientid As String

                    ' The ward is found from the order's patient ID in the order table, not from
                    ' the patient ID stored in the list entry.
                    patientid = DataOrderDao.GetPatientId(SetUnregistList(i).OrderNo, SetUnregistList(i).OrderDate)
                    byoto = InfPoctByotoDao.GetByotoId(patientid)

                    If byoto = String.Empty Then
                        byoto = "Ward is not set."
                    End If

                    ' The "Ward is not set." combo row has value "-1". Selecting it keeps only
                    ' entries whose patient has no ward.
                    If cmbByoto.SelectedValue = -1 Then

                        If byoto <> "Ward is not set." Then
                            SetUnregistList.RemoveAt(i)
                            i -= 1
                        End If

                    ElseIf byoto <> cmbByoto.SelectedValue Then
                        ' For a named ward, only entries whose ward ID equals the selected combo
                        ' value are kept.
                        SetUnregistList.RemoveAt(i)
                        i -= 1
                    End If
                    i += 1
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls SetData and then sizes the unbound grid to the list, writing row i from entry i. Each
    ''' row costs several lookups: patient, ward, user name, alert check and registration status.
    ''' The date filter checkbox is applied again at the end so row visibility and the count stay
    ''' consistent.
    ''' </summary>
    Private Sub LoadData()
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.SuspendLayout()

            Dim i As Integer
            Dim DB_GetData As String
            DB_GetData = String.Empty
            Dim IsDetailEnabled As Boolean
            Dim IsResendEnabled As Boolean
            IsDetailEnabled = False
            IsResendEnabled = False

            ' DB取得
            Call SetData()

            ' Setting RowCount on the unbound grid creates exactly one empty row per list entry
            ' before the cells are filled.
            dgUnregistList.RowCount = SetUnregistList.Count

            ' リストに表示
            For i = 0 To SetUnregistList.Count - 1
                With dgUnregistList

                    Dim strPatientID As String
                    ' The displayed patient ID comes from the order table by order number and
                    ' order date.
                    strPatientID = DataOrderDao.GetPatientId(SetUnregistList(i).OrderNo, SetUnregistList(i).OrderDate)

                    .Item(colOrderNo.Name, i).Value = SetUnregistList(i).OrderNo
                    .Item(colOrderDate.Name, i).Value = SetUnregistList(i).OrderDate
                    ' The hinkai order date column starts as the list's order date. For registered
                    ' orders with an empty date, it may be replaced further down.
                    .Item(colOrderDateHinkai.Name, i).Value = SetUnregistList(i).OrderDate

                    ' With "All" selected, each row shows its patient's own ward name. Otherwise
                    ' every remaining row belongs to the selected ward, so the combo text is
                    ' copied.
                    If cmbByoto.Text = "All" Then
                        Dim strByotoName As String
                        strByotoName = InfPoctByotoDao.GetByotoName(strPatientID)
                        If strByotoName = String.Empty Then
                            strByotoName = "Ward is not set."
                        End If
                        .Item(colByoto.Name, i).Value = strByotoName
                    Else
                        .Item(colByoto.Name, i).Value = cmbByoto.Text
                    End If

                    .Item(colPatientId.Name, i).Value = strPatientID
                    .Item(colPatientNm.Name, i).Value = PatientDao.GetPatientName(strPatientID)
                    ' Turns the 8-digit measurement day into year/month/day with slashes, and the
                    ' 4-digit time "0905" into "09:05". Detail, delete and register later convert
                    ' these display values back.
                    .Item(colMeasDay.Name, i).Value = Mid(SetUnregistList(i).MeasDay, 1, 4) & "/" & Mid(SetUnregistList(i).MeasDay, 5, 2) & "/" & Mid(SetUnregistList(i).MeasDay, 7, 2)
                    .Item(colMeasTime.Name, i).Value = Mid(SetUnregistList(i).MeasTime, 1, 2) & ":" & Mid(SetUnregistList(i).MeasTime, 3, 2)

                    ' H and L flags show a name from GetHLName in place of the number. The hidden
                    ' glucose value column always keeps the raw number, which is used for lookups
                    ' and deletes.
                    Select Case SetUnregistList(i).HlFlg
                        Case "H", "L"
                            .Item(colGlucose.Name, i).Value = Common.Hinkai.GetHLName(SetUnregistList(i).HlFlg)
                        Case Else
                            .Item(colGlucose.Name, i).Value = SetUnregistList(i).Glucose.ToString
                    End Select

                    .Item(colGlucoseValue.Name, i).Value = SetUnregistList(i).Glucose
                    .Item(colSerialNo.Name, i).Value = SetUnregistList(i).SerialNo
                    .Item(colMeasUserId.Name, i).Value = SetUnregistList(i).MeasUserid
                    .Item(colMeasUserName.Name, i).Value = MeasUserDao.GetMeasUserName(SetUnregistList(i).MeasUserid)
                    ' An empty send flag is shown as UnTarget. Any other value is parsed as an
                    ' integer and cast to KarteSendDiv, so a non-numeric flag throws and is
                    ' reported by the catch below.
                    If SetUnregistList(i).HostSendFlg = "" Then
                        .Item(colHostSendFlg.Name, i).Value = Common.Hinkai.GetHostSendFlgShortName(Structures.KarteSendDiv.UnTarget)
                        .Item(colHostSendFlgValue.Name, i).Value = Structures.KarteSendDiv.UnTarget
                    Else
                        .Item(colHostSendFlg.Name, i).Value = Common.Hinkai.GetHostSendFlgShortName(CType(CInt(SetUnregistList(i).HostSendFlg), Structures.KarteSendDiv))
                        .Item(colHostSendFlgValue.Name, i).Value = SetUnregistList(i).HostSendFlg
                    End If


                    'DATA_BYByO from the same record of the measurement date for different
                    If DataOrderDao.IsExistsAlertOtherMeasDate(SetUnregistList(i).OrderNo, SetUnregistList(i).MeasDay) Then
                        ' Pink marks rows where the alert check for another measurement date is
                        ' true. The same check drives the date filter checkbox and the print
                        ' filter.
                        .Rows(i).DefaultCellStyle.BackColor = Color.Pink
                    Else
                        .Rows(i).DefaultCellStyle.BackColor = Color.White
                    End If

                    '未登録でも実績摘要欄からグレーにする
                    Select Case SetUnregistList(i).Mark
                        ' Mark values 2 and 9 turn the row light gray. This runs after the pink
                        ' test, so it overrides pink.
                        Case CStr(2), CStr(9)
                            .Rows(i).DefaultCellStyle.BackColor = Color.LightGray
                    End Select

                    ' Detail is enabled for every row. Resend depends only on the CsvOutputFlg2
                    ' option, so it is either enabled on all rows or on none.
                    IsDetailEnabled = True
                    '上記条件の場合、詳細ボタンを押下可能にする
                    Dim clsBtnDetail As DataGridViewDisableButtonCell
                    clsBtnDetail = CType(Me.dgUnregistList.Rows(i).Cells.Item("BtnDetail"), DataGridViewDisableButtonCell)
                    clsBtnDetail.Enabled = IsDetailEnabled


                    If InfkarteOptionRec.CsvOutputFlg2 = "1" Then
                        IsResendEnabled = True
                    Else
                        IsResendEnabled = False
                    End If
                    Dim clsBtnReSend As DataGridViewDisableButtonCell
                    clsBtnReSend = CType(Me.dgUnregistList.Rows(i).Cells.Item("BtnResend"), DataGridViewDisableButtonCell)
                    clsBtnReSend.Enabled = IsResendEnabled

                    ' An empty or "0" time zone is shown as "NS". Any other value is read as an
                    ' integer ID and shown by name.
                    If SetUnregistList(i).MeasTz = "" Or SetUnregistList(i).MeasTz = "0" Then
                        .Item(colTimezone.Name, i).Value = "NS"
                    Else
                        Dim tz As Integer
                        tz = CInt(SetUnregistList(i).MeasTz)
                        .Item(colTimezone.Name, i).Value = Common.DataTimeZoneDao.GetTimezoneNameByID(tz)
                    End If

                    ' The entry type column holds the display name of the registration status.
                    ' CheckRegist later compares against that name text.
                    Dim regDiv As Structures.OrderRegistDiv
                    regDiv = GetOrderRegistDiv(SetUnregistList(i).OrderNo, SetUnregistList(i).OrderDate)
                    .Item(colEntryType.Name, i).Value = Common.Text.GetOrderRegistName(regDiv)

                    Select Case regDiv
                        Case Structures.OrderRegistDiv.Regist
                            ' For a registered order with no order date, the date is looked up by
                            ' order number alone. Detail and register then read it from this
                            ' column.
                            If .Item(colOrderDateHinkai.Name, i).Value = String.Empty Then
                                'orderNoだけで照会する
                                .Item(colOrderDateHinkai.Name, i).Value = DataOrderDao.GetOrderDaterCompleteStatusNg(SetUnregistList(i).OrderNo)
                            End If
                        Case Else
                    End Select
                    ' The measurement sequence is kept in a grid column so detail and delete can
                    ' identify the exact result.
                    .Item(colMeasSeq.Name, i).Value = SetUnregistList(i).MeasSeq
                End With
            Next

            ' Reapplies the date filter so that hidden rows and the count label match the checkbox
            ' after every reload.
            SetCheckDiffChecked()

        Catch ex As Exception
            ' The error is logged and shown, but the grid keeps whatever rows were filled before
            ' the failure.
            MyCommon.OutputLog(CLASS_NAME, "LoadData", 1, "Error occurred when obtaining measurement results." & ex.Message)
            MsgBox("Error occurred when obtaining measurement results." & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Error")
        Finally
            Me.ResumeLayout()
            Me.Refresh()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns Regist if the order table has this exact order number and date. It also returns
    ''' Regist if the order number matches through the complete-status lookup. Otherwise it returns
    ''' UnRegist. At most two queries run.
    ''' </summary>
    Private Function GetOrderRegistDiv(prmOrderNo As String, prmOrderDate As String) As Structures.OrderRegistDiv

        GetOrderRegistDiv = Structures.OrderRegistDiv.UnRegist

        If DataOrderDao.IsExistsKey(prmOrderNo, prmOrderDate) Then
            ''既に登録されているデータ
            GetOrderRegistDiv = Structures.OrderRegistDiv.Regist
        Else
            If DataOrderDao.IsExistsKeyOrderCompleteStatusNg(prmOrderNo) Then
                ''既に登録されているデータ
                GetOrderRegistDiv = Structures.OrderRegistDiv.Regist
            Else
                ''未登録データ
                GetOrderRegistDiv = Structures.OrderRegistDiv.UnRegist
            End If
        End If

    End Function


    ''' <summary>
    ''' Clears the text filters and sets the range to today from 00:00 to 23:59. It then rebuilds
    ''' both combos, which also resets their selections.
    ''' </summary>
    Private Sub ClearForm()
        txtOrderNo.Text = String.Empty
        txtPatientId.Text = String.Empty
        txtSerialNo.Text = String.Empty
        dtpMeasDate.Value = Now()
        ' DateTime.Parse with only a time gives today's date at that time. Only the HHmm part is
        ' read later.
        dtpMeasTime.Value = DateTime.Parse("00:00")
        dtpMeasDateTo.Value = Now()
        dtpMeasTimeTo.Value = DateTime.Parse("23:59")
        ' Clearing the current cell means no grid cell stays selected after a reset.
        dgUnregistList.CurrentCell = Nothing
        txtUserId.Text = String.Empty
        Call UpdateByotoList()
        Call UpdateOrderStatusList()

    End Sub

    ''' <summary>
    ''' 病棟リストクラス
    ''' </summary>
    Private Sub UpdateByotoList()
        ' If GetByotoInfo returns -1, the error is shown and the previous combo contents stay in
        ' place. With ward usage on, each ward gets its own row, followed by "Ward is not set."
        ' with value -1 and "All" with value -2. With ward usage off, there is a single row with
        ' value -1.
        Dim i As Integer
        Try
            Dim res As Integer = clsByoto.GetByotoInfo(_byotoInfo)
            If res = -1 Then
                MyCommon.OutputLog(CLASS_NAME, "UpdateByotoList", 1, "Error occurred when obtaining ward information." & clsByoto.Message)
                MessageBox.Show("Error occurred when obtaining ward information." & clsByoto.Message, "CALRITIX")
                Exit Sub
            End If

            Dim ByotoTbl As New DataTable

            ByotoTbl.Columns.Add("ByotoName")
            ByotoTbl.Columns.Add("ByotoID")
            ' Usage flag "1" is the only value that adds wards and the two extra choices. Any
            ' other value produces the single OFF row.
            If _byotoInfo.UseKbn = "1" Then
                ' 使用区分1：ON
                If _byotoInfo.ByotoList.Count > 0 Then
                    For i = 0 To _byotoInfo.ByotoList.Count - 1
                        ByotoTbl.Rows.Add(CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoName, CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoID)
                    Next

                    ''Ward is not set.追加
                    ByotoTbl.Rows.Add("Ward is not set.", "-1")
                    ''All追加
                    ByotoTbl.Rows.Add("All", "-2")
                Else
                    ByotoTbl.Rows.Add("Ward is not set.", "-1")
                    ''All追加
                    ByotoTbl.Rows.Add("All", "-2")
                End If
            Else
                ByotoTbl.Rows.Add("Ward settings are OFF", "-1")
            End If
            ' The data source is set before the display and value members, so the member names
            ' bind to the view's columns.
            cmbByoto.DataSource = ByotoTbl.DefaultView
            cmbByoto.DisplayMember = "ByotoName"
            cmbByoto.ValueMember = "ByotoID"

            ' Index 0 is selected first. With ward usage on, the selection then moves to the ward
            ' from GetByotoInfo when its ID is above 0, or to "Ward is not set." otherwise.
            cmbByoto.SelectedIndex = 0       '何の指定もしない（全件取得）
            If _byotoInfo.UseKbn = "1" Then
                If _byotoInfo.ByotoID > 0 Then
                    cmbByoto.SelectedValue = _byotoInfo.ByotoID
                Else
                    cmbByoto.SelectedValue = "-1"
                End If
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "UpdateByotoList", 1, "UpdateByotoList Error:" & ex.Message)
            MessageBox.Show("UpdateByotoList Error:" & ex.Message, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' 受付状況
    ''' </summary>
    Private Sub UpdateOrderStatusList()
        ' Adds one row for each status value from Regist up to value 2, named by
        ' GetOrderRegistName. Index 2 is selected by default, which SetData treats as no status
        ' filter. Errors are logged under the name "UpdateByotoList".
        Try
            Dim OrderStatusTbl As New DataTable

            OrderStatusTbl.Columns.Add("StatusName")
            OrderStatusTbl.Columns.Add("StatusID")
            For iEnum As Structures.OrderRegistDiv = Structures.OrderRegistDiv.Regist To CType(2, Structures.OrderRegistDiv)
                OrderStatusTbl.Rows.Add(Common.Text.GetOrderRegistName(iEnum), iEnum)
            Next

            cmbOrderStatus.DataSource = OrderStatusTbl.DefaultView
            cmbOrderStatus.DisplayMember = "StatusName"
            cmbOrderStatus.ValueMember = "StatusID"

            cmbOrderStatus.SelectedIndex = 2
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "UpdateByotoList", 1, "UpdateByotoList Error:" & ex.Message)
            MessageBox.Show("UpdateByotoList Error:" & ex.Message, "CALRITIX")
        End Try
    End Sub

    Private Sub checkDiff_CheckedChanged(sender As Object, e As EventArgs) Handles checkDiff.CheckedChanged
        ' Toggling the checkbox only changes row visibility. It does not query the list again.
        SetCheckDiffChecked()
    End Sub

    ''' <summary>
    ''' When the box is unchecked, all rows are shown and the full count is displayed. When it is
    ''' checked, the alert check for another date runs again for each row, using the displayed order
    ''' number and the date converted back from the year/month/day form. Only matching rows stay
    ''' visible, and the label shows how many are visible.
    ''' </summary>
    Private Sub SetCheckDiffChecked()

        If checkDiff.Checked = False Then
            With dgUnregistList

                For i = 0 To .RowCount - 1
                    .Rows(i).Visible = True
                Next
                SetDataCount()
            End With
        ElseIf checkDiff.Checked = True Then
            With dgUnregistList
                Dim DisplayedCount As Integer = 0

                For i = 0 To .RowCount - 1
                    If DataOrderDao.IsExistsAlertOtherMeasDate(.Item(colOrderNo.Name, i).Value, Common.Text.GetDateYMD(.Item(colMeasDay.Name, i).Value)) Then
                        .Rows(i).Visible = True
                        DisplayedCount += 1
                    Else
                        .Rows(i).Visible = False
                    End If
                Next
                lblDataCount2.Text = CStr(DisplayedCount) & " "

            End With
        End If
    End Sub

    ''' <summary>
    ''' Linear search of SetUnregistList by day, time, glucose and patient ID that returns the first
    ''' match. It returns 0 when no entry matches.
    ''' </summary>
    Private Function GetDataHinkaiIndex(ByVal PatientId As String, ByVal MeasDay As String, ByVal MeasTime As String, ByVal Glucose As String) As Integer
        ' データ血糖値一覧からデータをサーチし、indexを返す
        GetDataHinkaiIndex = 0
        Dim i As Integer = 0
        For i = 0 To SetUnregistList.Count - 1
            With SetUnregistList(i)
                If .MeasDay = MeasDay Then
                    If .MeasTime = MeasTime Then
                        If .Glucose = Glucose Then
                            If .PatientId = PatientId Then
                                GetDataHinkaiIndex = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            End With
        Next i

    End Function

    ''' <summary>
    ''' Linear search by day, time, glucose, order number and serial number that returns the first
    ''' match. It returns 0 when nothing matches. Callers strip the separators first, so "09:05" is
    ''' compared as "0905", matching the stored form.
    ''' </summary>
    Private Function GetDgListIndex(ByVal prmPatientId As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmGlucose As String, ByVal prmOrderNo As String, ByVal prmSerialNo As String) As Integer
        ' dgの情報からデータをサーチし、indexを返す
        GetDgListIndex = 0
        Dim i As Integer = 0
        For i = 0 To SetUnregistList.Count - 1
            With SetUnregistList(i)
                If .MeasDay = prmMeasDay Then
                    If .MeasTime = prmMeasTime Then
                        If .Glucose = prmGlucose Then
                            If .OrderNo = prmOrderNo Then
                                If .SerialNo = prmSerialNo Then
                                    GetDgListIndex = i
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next i

    End Function

    Private Sub dgUnregistList_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgUnregistList.CellClick
        Dim blnResult As Boolean
        Dim strSerialNo As String
        Dim strStartDateTime As String
        Dim strEndDateTime As String
        Dim i As Integer
        Dim iRowCnt As Integer
        Dim strMeasDay As String
        Dim strMeasTime As String
        Dim strOrderNo As String
        Dim strHostSendFlg As String
        Dim strOrderDate As String
        Try

            ' While an export process is running, clicks do nothing, so a second resend cannot
            ' overwrite the saved p_ state.
            If IsCsvExport Then
                Exit Sub
            End If

            ' Header clicks have a RowIndex of -1 and are ignored.
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            Select Case dgUnregistList.Columns.Item(e.ColumnIndex).Name
                Case "BtnResend"
                    Dim clsBtnReSend As DataGridViewDisableButtonCell
                    clsBtnReSend = CType(Me.dgUnregistList.Rows(e.RowIndex).Cells.Item("BtnResend"), DataGridViewDisableButtonCell)
                    ' A disabled Resend cell ignores the click, because it only looks disabled and
                    ' still raises the event.
                    If clsBtnReSend.Enabled = False Then
                        Exit Sub
                    End If


                    Cursor.Current = Cursors.WaitCursor
                    With dgUnregistList.Rows(e.RowIndex)
                        iRowCnt = 0
                        ' The unsent-folder file count before launch is saved, and the exit
                        ' handler compares against it.
                        If IO.Directory.Exists(PoctUnsendDir) Then
                            iRowCnt = IO.Directory.GetFiles(PoctUnsendDir).Length
                        End If

                        strSerialNo = .Cells(colSerialNo.Name).Value.ToString
                        strMeasDay = .Cells(colMeasDay.Name).Value.ToString
                        strMeasTime = .Cells(colMeasTime.Name).Value.ToString
                        ' The start and end timestamps are the same 12-digit minute, so the export
                        ' covers just this result. For example, time "09:05" appends "0905" to the
                        ' 8-digit day.
                        strStartDateTime = Replace(strMeasDay, "/", "") & Replace(strMeasTime, ":", "")
                        strEndDateTime = Replace(strMeasDay, "/", "") & Replace(strMeasTime, ":", "")
                        blnResult = False
                        strOrderNo = .Cells(colOrderNo.Name).Value.ToString
                        strHostSendFlg = .Cells(colHostSendFlg.Name).Value.ToString
                        strOrderDate = .Cells(colOrderDate.Name).Value.ToString
                        ' The list index is found by key values because the clicked row may no
                        ' longer be at the same position after sorting.
                        i = GetDgListIndex(.Cells(colPatientId.Name).Value.ToString, Replace(strMeasDay, "/", ""), Replace(strMeasTime, ":", ""), .Cells(colGlucoseValue.Name).Value.ToString, strOrderNo, strSerialNo)

                        ' 送信状態を未送信にする
                        DataOrderUnregistDao.UpdateHostSendFlg(strOrderNo, strOrderDate, Structures.KarteSendDiv.UnSend)

                        ' The send flag is set to UnSend just above, before the export starts. The
                        ' exit handler then sees only the state the export leaves behind.
                        p_PoctUnsendDir = PoctUnsendDir
                        p_UnSendFileCount = iRowCnt
                        p_iCount = i
                        p_RowIndex = e.RowIndex

                        ' Both branches pass resend mode "1" and the order number. The call only
                        ' starts the process, and the outcome is reported later by
                        ' p_MeasExportExited.
                        If MasterRec.OmronScSystem = "1" Then
                            p_IsResend = True
                            blnResult = CsvExportOmron(strSerialNo, strStartDateTime, strEndDateTime, "1", strOrderNo)
                        Else
                            p_IsResend = True
                            blnResult = CsvExport(strSerialNo, strStartDateTime, strEndDateTime, "1", strOrderNo)
                        End If
                    End With

                    Exit Sub

                Case "BtnDetail"

                    Dim clsBtnDetail As DataGridViewDisableButtonCell
                    clsBtnDetail = CType(Me.dgUnregistList.Rows(e.RowIndex).Cells.Item("BtnDetail"), DataGridViewDisableButtonCell)
                    If clsBtnDetail.Enabled = False Then
                        Exit Sub
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    ' The detail form shares this form's open connection. The date and time are
                    ' converted back from their display forms before being passed.
                    Dim frmD As New FormSubUnregistDetail(_db)
                    With dgUnregistList.Rows(e.RowIndex)
                        frmD.OrderNo = .Cells(colOrderNo.Name).Value.ToString
                        frmD.OrderDate = .Cells(colOrderDateHinkai.Name).Value.ToString
                        frmD.SerialNo = .Cells(colSerialNo.Name).Value.ToString
                        frmD.MeasDay = Common.Text.GetDateYMD(CDate(.Cells(colMeasDay.Name).Value.ToString))
                        frmD.MeasTime = Common.Text.GetConvertTimeToString(.Cells(colMeasTime.Name).Value.ToString)
                        frmD.MeasSeq = .Cells(colMeasSeq.Name).Value.ToString
                        frmD.Glucose = .Cells(colGlucoseValue.Name).Value.ToString
                    End With
                    ' After the detail dialog returns OK, the code waits two seconds and reloads
                    ' the list. Any other result leaves the grid as it is.
                    If frmD.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        System.Threading.Thread.Sleep(2000)
                        LoadData()
                    End If
                    frmD.Dispose()
            End Select


        Catch ex As Exception
            ' Errors are logged under the name "dgMeasUserList_CellClick". The wait cursor is
            ' reset here because no Finally block does it.
            MyCommon.OutputLog(CLASS_NAME, "dgMeasUserList_CellClick", 1, "dgMeasUserList_CellClick Error. " & ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts MeasExport.exe with five space-separated arguments and returns True as soon as it has
    ''' started, not when it finishes. Because SynchronizingObject is this form, Exited is raised on
    ''' the UI thread, so the handler can update controls. IsCsvExport becomes True only after Start
    ''' succeeds. On failure the method logs and returns False.
    ''' </summary>
    Private Function CsvExport(prmSerialNo As String, prmStartDateTime As String, prmEndDateTime As String, prmOrderNoregistKarteSend As String, Optional prmOrderNo As String = "") As Boolean
        Try

            IsCsvExport = False

            Dim Process As New System.Diagnostics.Process()
            'prmOrderNoregistKarteSend 0:登録  1:再送
            Process.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & "MeasExport.exe"
            Process.StartInfo.UseShellExecute = False
            Process.StartInfo.RedirectStandardInput = True
            ' The argument order is serial number, start time, end time, mode, then order number.
            ' An order number containing a space would be split into separate arguments.
            Process.StartInfo.Arguments = prmSerialNo & " " & prmStartDateTime & " " & prmEndDateTime & " " & prmOrderNoregistKarteSend & " " & prmOrderNo


            Process.SynchronizingObject = Me
            AddHandler Process.Exited, AddressOf p_MeasExportExited

            ' Exited is only raised when EnableRaisingEvents is True, and it is set before Start.
            Process.EnableRaisingEvents = True
            Process.Start()

            IsCsvExport = True

            Return True

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "CsvExport", 1, "CsvExport Error. " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same launch sequence as CsvExport, but it runs MeasExport2.exe. Both share the same exit
    ''' handler and state fields.
    ''' </summary>
    Private Function CsvExportOmron(prmSerialNo As String, prmStartDateTime As String, prmEndDateTime As String, prmOrderNoregistKarteSend As String, Optional prmOrderNo As String = "") As Boolean
        Try
            IsCsvExport = False

            Dim Process As New System.Diagnostics.Process()

            Process.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & "MeasExport2.exe"
            Process.StartInfo.UseShellExecute = False
            Process.StartInfo.RedirectStandardInput = True
            Process.StartInfo.Arguments = prmSerialNo & " " & prmStartDateTime & " " & prmEndDateTime & " " & prmOrderNoregistKarteSend & " " & prmOrderNo

            Process.SynchronizingObject = Me
            AddHandler Process.Exited, AddressOf p_MeasExportExited

            Process.EnableRaisingEvents = True
            Process.Start()
            IsCsvExport = True

            Return True

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "CsvExportOmron", 1, "CsvExportOmron Error. " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Waits one second, then compares the unsent-folder file count with the count saved before
    ''' launch. A change means the output went to the unsent folder, so the user is told and the
    ''' handler stops without refreshing. Otherwise the list is rebuilt from the database. For a
    ''' resend, the row's send status cell is updated and the outcome is reported from that entry's
    ''' flag.
    ''' </summary>
    Private Sub p_MeasExportExited(sender As Object, e As EventArgs)
        Try

            Threading.Thread.Sleep(1000)
            If IO.Directory.Exists(p_PoctUnsendDir) Then
                If p_UnSendFileCount <> IO.Directory.GetFiles(p_PoctUnsendDir).Length Then
                    MessageBox.Show("It was not output to send destination folder." & vbCrLf & "File is output to unsent folder.", "CALRITIX")
                    IsCsvExport = False
                    Exit Sub
                End If
            End If


            ' On an Access database the connection is closed and reopened so the rows written by
            ' the external program can be read. This also rebuilds every DAO.
            If _db.GetDbType = "ACCESS" Then
                '毎回切断しないと最新データが参照できないため、ここで一度切断する
                _db.Disconnect()
                _db = Nothing
                DBConnect()
            End If

            ' Only SetUnregistList is rebuilt here. Apart from the one cell updated below, the
            ' grid rows are not refreshed.
            SetData()
            If p_IsResend Then
                ' Reads entry p_iCount of the rebuilt list and writes its status into grid row
                ' p_RowIndex. An empty flag makes CInt throw, and the catch logs it and clears
                ' IsCsvExport.
                dgUnregistList.Rows(p_RowIndex).Cells(colHostSendFlg.Name).Value = Common.Hinkai.GetHostSendFlgShortName(CType(CInt(SetUnregistList(p_iCount).HostSendFlg), Structures.KarteSendDiv))
            End If
            ' Error means the resend failed. Send and SendError both count as completed. Any other
            ' flag is reported as not for sending.
            If p_IsResend Then
                Select Case SetUnregistList(p_iCount).HostSendFlg
                    Case CStr(Structures.KarteSendDiv.Error)
                        MsgBox("Unable to resend. ", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "CALRITIX")
                    Case CStr(Structures.KarteSendDiv.Send), CStr(Structures.KarteSendDiv.SendError)
                        MsgBox("Resend process is completed. ", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "CALRITIX")
                    Case Else
                        MsgBox("Not for sending process.", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "CALRITIX")
                End Select
            End If

            ' Clearing these flags makes the grid accept clicks again and keeps the next exit from
            ' being treated as a resend.
            p_IsResend = False
            Cursor.Current = Cursors.Default
            IsCsvExport = False

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "p_MeasExportExited", 1, "p_MeasExportExited Error. " & ex.Message)
            IsCsvExport = False
        End Try
    End Sub

    Private Sub dgMeasUserList_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgUnregistList.CurrentCellDirtyStateChanged
        'DataGridView上でジョブのチェックの状態に変化が生じた時

        If dgUnregistList.IsCurrentCellDirty Then

            ' Commits a checkbox change at once, so Delete, Register and CheckRegist read the new
            ' True or False without the user leaving the cell.
            dgUnregistList.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Writes the list to the report table under one group sequence, then starts PrintMng.exe for
    ''' that group. The form is minimized and its owner hidden until the print program exits. It
    ''' reads SetUnregistList rather than the grid, so printed order follows the list, not the
    ''' grid's sort order.
    ''' </summary>
    Private Sub Printout()
        Try

            If dgUnregistList.Rows.Count = 0 Then

                MessageBox.Show("Print material does not exist.", "CALRITIX")
                Exit Sub

            End If

            ' The count label holds the number of visible rows followed by a space. A count of 0,
            ' for example when the date filter hides every row, means nothing is printed.
            Select Case CDbl(Replace(lblDataCount2.Text, " ", ""))
                Case 0
                    MessageBox.Show("Print material does not exist.", "CALRITIX")
                    Exit Sub
            End Select


            Cursor.Current = Cursors.WaitCursor

            Dim PrintName As String
            Dim rec As Common.DataUnregistRpt001Dao.DataUnregistRpt001
            Dim iGrouQSeq As Integer
            Dim iSeq As Integer
            Dim blnCheckDiff As Boolean

            ' Every row of this print job uses the same group sequence, and that value is passed
            ' to PrintMng so it prints only these rows.
            iGrouQSeq = CInt(DataUnregistRpt001Dao.GetMaxGroupSeqby)

            iSeq = 0
            blnCheckDiff = checkDiff.Checked
            ' DataSeq numbers only the rows actually written, starting at 0. Entries skipped by
            ' the date filter leave no gaps.
            For ll As Integer = 0 To SetUnregistList.Count - 1
                rec = New Common.DataUnregistRpt001Dao.DataUnregistRpt001
                With SetUnregistList(ll)

                    ' Applies the same alert check as the date filter checkbox, so the printout
                    ' matches the rows the grid shows.
                    If blnCheckDiff = True Then
                        If DataOrderDao.IsExistsAlertOtherMeasDate(SetUnregistList(ll).OrderNo, SetUnregistList(ll).MeasDay) = False Then
                            Continue For
                        End If
                    End If

                    rec.TermId = Environment.MachineName
                    rec.GroupSeq = iGrouQSeq
                    rec.DataSeq = iSeq
                    rec.SerialNo = .SerialNo
                    rec.MeasSeq = .MeasSeq
                    ' A patient without a ward gets "UN". For any other ward name, the ID comes
                    ' from GetByotoID, which reads the ward combo selection and not this patient's
                    ' ward.
                    rec.ByotoId = GetSetByotoId(InfPoctByotoDao.GetByotoName(.PatientId))
                    rec.OrderNo = .OrderNo
                    ' The order date is looked up by order number alone through the
                    ' complete-status query.
                    rec.OrderDate = DataOrderDao.GetOrderDateCompleteStatusNg(SetUnregistList(ll).OrderNo)
                    rec.PatientId = .PatientId
                    rec.UserId = .MeasUserid
                    rec.MeasDay = .MeasDay
                    rec.MeasTime = .MeasTime
                    rec.MeasTz = .MeasTz
                    ' Glucose is converted with CInt, so a non-numeric value throws and aborts the
                    ' print with an error message.
                    rec.Glucose = CInt(.Glucose)
                    rec.HostsendFlg = .HostSendFlg
                    rec.HlFlg = .HlFlg
                    rec.Mark = .Mark
                    rec.CauseFlg = .CauseFlg
                    rec.SensorLotno = .SensorLotno
                End With
                iSeq = iSeq + 1
                'insert
                DataUnregistRpt001Dao.Insert(rec)
            Next

            ' Waits 1.5 seconds after the inserts before launching the print program.
            System.Threading.Thread.Sleep(1500)
            Cursor.Current = Cursors.Default

            PrintName = "PrintMng.exe"

            ' If PrintMng.exe is not in the application folder, the report rows stay written but
            ' nothing is printed.
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & PrintName) = False Then

                MsgBox(AppDomain.CurrentDomain.BaseDirectory & PrintName & " does not exist.")

                Exit Sub

            End If

            ' The window state is saved before minimizing so that p_Exited can restore it. The
            ' owner form is hidden until printing ends.
            MyFormWindowState = Me.WindowState
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Me.Owner.Visible = False

            Dim Process As New System.Diagnostics.Process()
            Process.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & PrintName
            Process.StartInfo.UseShellExecute = True
            ' The arguments are "P", the group sequence and "R010", separated by spaces.
            Process.StartInfo.Arguments = "P " & CStr(iGrouQSeq) & " " & "R010"

            ' 画面でプロセスの終了が指定されている
            Process.SynchronizingObject = Me
            ' 外部プロセスの終了を受け取った時に実行するメソッドを指定する
            AddHandler Process.Exited, AddressOf p_Exited

            ' Exitedイベントを発生できるようにする
            Process.EnableRaisingEvents = True

            ' Unlike the exports, this start goes through the shell, and the method returns
            ' without waiting. p_Exited undoes the window changes on the UI thread.
            Process.Start()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "Printout", 1, "Print error" & ex.Message)
            MessageBox.Show("Print error" & ex.Message, "CALRITIX")

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Restores this form's window state and shows the owner form again once the print program has
    ''' exited.
    ''' </summary>
    Private Sub p_Exited(sender As Object, e As EventArgs)
        Me.WindowState = MyFormWindowState
        Me.Owner.Visible = True
    End Sub

    ''' <summary>
    ''' For the glucose column, two numeric texts are compared by value. "85" against "120" gives
    ''' -35, so 85 sorts first instead of in text order. If either cell is "Lo" or "Hi", or
    ''' conversion fails, the default comparison is used.
    ''' </summary>
    Private Sub dgMeasUserList_SortCompare(sender As Object, e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgUnregistList.SortCompare

        If e.Column.Name = colGlucose.Name Then
            Try
                If e.CellValue1 = "Lo" Or e.CellValue1 = "Hi" Then
                    Exit Sub
                End If

                If e.CellValue2 = "Lo" Or e.CellValue2 = "Hi" Then
                    Exit Sub
                End If

                ' The result is the difference of the two integers. Only its sign matters to the
                ' grid.
                e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
                e.Handled = True
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub chbSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chbSelectAll.CheckedChanged
        SetSelectAll()
    End Sub

    ''' <summary>
    ''' Sets the select checkbox on every row, hidden rows included, to match the Select All box.
    ''' With the date filter on, rows that are not shown get checked as well.
    ''' </summary>
    Private Sub SetSelectAll()
        Dim i As Integer
        With dgUnregistList
            For i = 0 To .RowCount - 1
                .Item(colSelect.Name, i).Value = chbSelectAll.Checked
            Next
        End With
    End Sub

    ''' <summary>
    ''' Deletes all checked rows in one transaction, keyed by machine name, serial number, day,
    ''' time, sequence and glucose. The first failure stops the loop and rolls everything back. The
    ''' list is then reloaded and the select state reapplied.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try

            Dim blnExist As Boolean
            Dim i As Integer
            Dim blnResult As Boolean
            Dim strMeasDate As String
            Dim strMeasTime As String
            Dim strMeasSeq As String
            Dim strGlucose As String
            Dim strSerialNo As String

            blnExist = False
            With dgUnregistList
                For i = 0 To .RowCount - 1
                    ' Only checks that at least one row is selected before asking for
                    ' confirmation.
                    If .Item(colSelect.Name, i).Value = True Then
                        blnExist = True
                        Exit For
                    End If
                Next

                If blnExist = False Then
                    MessageBox.Show("Select data to delete.", "CALRITIX")
                    Exit Sub
                End If


                If MsgBox("Are you sure to delete?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, "Check") = MsgBoxResult.Yes Then
                    ' One transaction covers all the selected deletes, so either every selected
                    ' row is removed or none is.
                    _db.BeginTransaction()
                    blnResult = False
                    Try
                        For i = 0 To .RowCount - 1
                            If .Item(colSelect.Name, i).Value = True Then

                                strSerialNo = .Item(colSerialNo.Name, i).Value
                                ' The day and time are converted back from their display forms so
                                ' they match the stored keys.
                                strMeasDate = Common.Text.GetDateYMD(.Item(colMeasDay.Name, i).Value)
                                strMeasTime = Common.Text.GetConvertTimeToString(.Item(colMeasTime.Name, i).Value)
                                strMeasSeq = .Item(colMeasSeq.Name, i).Value
                                strGlucose = .Item(colGlucoseValue.Name, i).Value

                                blnResult = DataOrderUnregistDao.DeleteBy(Environment.MachineName, strSerialNo, strMeasDate, strMeasTime, strMeasSeq, strGlucose)
                                If blnResult = False Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' Commits only when the last delete succeeded. Any failure or exception
                        ' leads to the rollback below.
                        If blnResult Then
                            _db.CommitTransaction()
                        End If
                    Catch ex As Exception
                        MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" & ex.Message)
                        blnResult = False
                    End Try

                    'データ削除
                    If blnResult = False Then
                        'RollBack
                        _db.RollbackTransaction()
                        ' Rollback runs on failure. Any row that was deleted inside the
                        ' transaction comes back.
                        MessageBox.Show("Unable to delete.", "CALRITIX")
                    Else
                        MessageBox.Show("Delete is completed.", "CALRITIX")
                    End If

                    ' リストの再検索
                    Call LoadData()

                    ' After the reload, every row's select box is set again from the Select All
                    ' checkbox.
                    Call SetSelectAll()

                    dgUnregistList.EndEdit()
                End If
            End With

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" & ex.Message)
            MessageBox.Show("Delete error" & ex.Message, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' After CheckRegist passes and the user confirms, each checked row is handled in its own
    ''' transaction. The row removes the unregistered entry, marks the order complete, moves any
    ''' existing result for the order to the log, inserts the new result and commits. A failure
    ''' stops the loop and rolls back only the open transaction, so rows committed earlier stay
    ''' registered.
    ''' </summary>
    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Try
            With dgUnregistList

                If CheckRegist() = False Then
                    Exit Sub
                End If

                'データ血糖，operation_logへ追加
                Dim i As Integer
                Dim blnResult As Boolean
                Dim strSerialNo As String
                Dim strMeasDate As String
                Dim strMeasTime As String
                Dim strMeasSeq As String
                Dim strGlucose As String
                Dim strOrderNo As String
                Dim strOrderDate As String
                Dim blnIsTransacted As Boolean
                Dim rec As Common.DataHinkaiDao.DataHinkai

                ' Nothing is written if the user answers No. The grid is not reloaded in that case
                ' either.
                If MsgBox("Are you sure to register?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, "Check") = MsgBoxResult.Yes Then

                    blnResult = False
                    blnIsTransacted = False
                    Try
                        For i = 0 To .RowCount - 1
                            If .Item(colSelect.Name, i).Value = True Then
                                ' A new transaction starts for each selected row. blnIsTransacted
                                ' records whether one is still open, so the right one is rolled
                                ' back.
                                _db.BeginTransaction()
                                blnIsTransacted = True

                                strSerialNo = .Item(colSerialNo.Name, i).Value
                                strMeasDate = Common.Text.GetDateYMD(.Item(colMeasDay.Name, i).Value)
                                strMeasTime = Common.Text.GetConvertTimeToString(.Item(colMeasTime.Name, i).Value)
                                strMeasSeq = .Item(colMeasSeq.Name, i).Value
                                strGlucose = .Item(colGlucoseValue.Name, i).Value

                                blnResult = DataOrderUnregistDao.DeleteBy(Environment.MachineName, strSerialNo, strMeasDate, strMeasTime, strMeasSeq, strGlucose)
                                If blnResult = False Then
                                    Exit For
                                End If

                                'DataOrderの不備解消を更新 
                                strOrderNo = .Item(colOrderNo.Name, i).Value
                                ' The order date comes from the hinkai order date column, which
                                ' LoadData may have filled by order number lookup.
                                strOrderDate = .Item(colOrderDateHinkai.Name, i).Value

                                ' Marks the order as complete inside the same transaction, so a
                                ' later failure undoes it too.
                                blnResult = DataOrderDao.UpdateComplete(strOrderNo, strOrderDate)

                                If blnResult = False Then
                                    Exit For
                                End If

                                ' The list entry for grid row i is looked up by its keys, so the
                                ' grid's sort order does not matter.
                                ' The patient ID and order date shown in the grid are copied into
                                ' the record so ConvertHinkai writes those values.
                                Dim iList As Integer = GetDgListIndex(.Item(colPatientId.Name, i).Value.ToString, Replace(.Item(colMeasDay.Name, i).Value.ToString, "/", ""), Replace(.Item(colMeasTime.Name, i).Value.ToString, ":", ""), .Item(colGlucoseValue.Name, i).Value.ToString, strOrderNo, strSerialNo)
                                SetUnregistList(iList).PatientId = .Item(colPatientId.Name, i).Value
                                SetUnregistList(iList).OrderDate = .Item(colOrderDateHinkai.Name, i).Value

                                'DataHinkai逆変換 データ血糖,operation_logへ追加する
                                rec = New Common.DataHinkaiDao.DataHinkai
                                ' Builds the result record from the updated list entry. If that
                                ' order number and date already have a result, the old rows are
                                ' copied to the log table and deleted before the new one is
                                ' inserted.
                                rec = ConvertHinkai(SetUnregistList(iList))

                                'INSERT前にすでにREGISTERED_FLG=1のデータが存在するか。 
                                If DataHinkaiDao.IsExistsOrderNo(rec.OrderNo, rec.OrderDate) Then
                                    Dim strMsg As String
                                    strMsg = String.Empty
                                    strMsg = "Request number exists. Add it to DATA_HINKAI_LOG log table:"
                                    strMsg &= "ORDER_NO = " & rec.OrderNo & ","
                                    strMsg &= "ORDER_DATE = " & strOrderDate & ","
                                    strMsg &= "MEAS_DAY = " & rec.MeasDay & ","
                                    strMsg &= "MEAS_TIME = " & rec.MeasTime & ","
                                    strMsg &= "PATIENT_ID = " & rec.PatientId
                                    MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", 2, strMsg)

                                    ' The copy to the log is keyed by order number only, while the
                                    ' delete that follows uses order number and date.
                                    blnResult = DataHinkaiLogDao.SelectInsertfromDataHinkaibyOrderNo(rec.OrderNo)

                                    If blnResult = False Then
                                        Exit For
                                    End If

                                    blnResult = DataHinkaiDao.DeleteByOrderNo(rec.OrderNo, rec.OrderDate)

                                    If blnResult = False Then
                                        Exit For
                                    End If

                                End If

                                ' Inserts the converted result. A False return leaves the loop
                                ' with the transaction still open, and the code after the loop
                                ' rolls it back.
                                blnResult = DataHinkaiDao.Regist(rec)

                                If blnResult = False Then
                                    Exit For
                                End If

                                If blnResult = False Then
                                    '都度RollBack
                                    _db.RollbackTransaction()
                                    blnIsTransacted = False
                                    Exit For
                                Else
                                    ' The commit happens before any CSV export, so the external
                                    ' program sees the registered data.
                                    _db.CommitTransaction()
                                    blnIsTransacted = False
                                End If

                                'CSV出力
                                If InfkarteOptionRec.CsvOutputFlg2 = "1" Then
                                    ' p_IsResend is False, so the exit handler rebuilds the list
                                    ' without a resend message. Each registered row starts its own
                                    ' export with an empty mode and no order number.
                                    If MasterRec.OmronScSystem = "1" Then
                                        p_IsResend = False
                                        ' The start and end times are the same 12-digit minute
                                        ' built from the converted day and time.
                                        Dim Start_DateTime As String = strMeasDate & strMeasTime
                                        Dim EndDateTime As String = Start_DateTime
                                        blnResult = CsvExportOmron(strSerialNo, Start_DateTime, EndDateTime, "")
                                        If blnResult = False Then
                                            Exit For
                                        End If
                                    Else
                                        p_IsResend = False
                                        Dim Start_DateTime As String = strMeasDate & strMeasTime
                                        Dim EndDateTime As String = Start_DateTime
                                        blnResult = CsvExport(strSerialNo, Start_DateTime, EndDateTime, "")
                                        If blnResult = False Then
                                            Exit For
                                        End If
                                    End If
                                End If

                            End If
                        Next

                        'データ登録
                        If blnResult = False Then
                            ' Rolls back only when a row's transaction is still open. Earlier rows
                            ' that were already committed are kept.
                            If blnIsTransacted Then
                                'RollBack
                                _db.RollbackTransaction()
                            End If

                            ' Every failure is reported with the same message. The log holds the
                            ' detail only when an exception was thrown.
                            MessageBox.Show("Unable to register.", "CALRITIX")
                        Else
                            MessageBox.Show("Registry is completed.", "CALRITIX")
                        End If
                    Catch ex As Exception
                        '都度RollBack
                        If blnIsTransacted Then
                            _db.RollbackTransaction()
                        End If
                        MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", 1, "Registry error" & ex.Message)
                        MessageBox.Show("Unable to register.", "CALRITIX")
                    End Try

                    ' リストの再検索
                    Call LoadData()

                    Call SetSelectAll()

                    dgUnregistList.EndEdit()
                End If

            End With
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", 1, "Registry error" & ex.Message)
            MessageBox.Show("Registry error" & ex.Message, "CALRITIX")
        End Try
    End Sub

    ''' <summary>
    ''' Checks every row before reporting, so all offending selected rows are colored coral at once.
    ''' The checks run in this order: nothing selected, a row whose entry type name equals the
    ''' unregistered status name, and a patient ID not found in the patient table.
    ''' </summary>
    Private Function CheckRegist() As Boolean
        Try
            With dgUnregistList

                Dim i As Integer
                Dim blnExist As Boolean

                blnExist = False

                Dim IsUnRegistOrder As Boolean '登録可能な照会No以外が選択されているか
                Dim IsPatientNG As Boolean
                IsUnRegistOrder = False
                IsPatientNG = False
                For i = 0 To .RowCount - 1
                    If .Item(colSelect.Name, i).Value = True Then
                        blnExist = True
                        ' Compares the display name written by LoadData, not the status value
                        ' itself.
                        If .Item(colEntryType.Name, i).Value = Common.Text.GetOrderRegistName(Structures.OrderRegistDiv.UnRegist) Then
                            .Rows(i).DefaultCellStyle.BackColor = System.Drawing.Color.Coral
                            IsUnRegistOrder = True
                        End If
                        ' The patient ID checked is the one shown in the grid, which came from the
                        ' order table.
                        If PatientDao.IsExsitsPatient(.Item(colPatientId.Name, i).Value) = False Then
                            .Rows(i).DefaultCellStyle.BackColor = System.Drawing.Color.Coral
                            IsPatientNG = True
                        End If
                    End If
                Next


                ' The first failing check shows its message and returns False. Coral colors stay
                ' until the next reload.
                If blnExist = False Then
                    MessageBox.Show("Select data to register.", "CALRITIX")
                    CheckRegist = False
                    Exit Function
                End If

                If IsUnRegistOrder Then
                    MessageBox.Show("Unregistered data cannot be registered.", "CALRITIX")
                    CheckRegist = False
                    Exit Function
                End If

                If IsPatientNG Then
                    MessageBox.Show("Unregistered patient cannot be registered.", "CALRITIX")
                    CheckRegist = False
                    Exit Function
                End If




            End With

            Return True

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnRegist_Click", 1, "Registry error" & ex.Message)
            MessageBox.Show("Registry error" & ex.Message, "CALRITIX")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "All" maps to "ALL", and "Ward is not set." or an empty name maps to "UN". Any other name
    ''' takes the ID of the ward currently selected in the combo.
    ''' </summary>
    Private Function GetSetByotoId(ByVal prmByoto As String) As String
        Select Case prmByoto
            Case "All"
                GetSetByotoId = "ALL"
            Case "Ward is not set.", ""
                GetSetByotoId = "UN"
            Case Else
                GetSetByotoId = GetByotoID()
        End Select

    End Function
    ''' <summary>
    ''' 選択されている病棟名から病棟IDを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetByotoID() As String
        ' Reads the ward combo text. With ward usage on, a named ward returns the ID of the first
        ' ward with that name, or an empty string if none matches. "Ward is not set." returns
        ' "-1", and "All" returns "-9". With ward usage off, or on any exception, it returns "-9".
        Try
            Dim strReturnID As String = ""
            Dim strSelectedName As String = ""

            If _byotoInfo.UseKbn = "1" Then
                ' 使用区分ON
                strSelectedName = cmbByoto.Text & ""

                'Ward is not set.All以外の場合ID取得
                If Not strSelectedName.Equals("Ward is not set.") And Not strSelectedName.Equals("All") Then
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        If strSelectedName.Equals(CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoName) Then
                            '1つ見つかったら終わる
                            strReturnID = CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoID
                            Exit For
                        End If
                    Next
                Else
                    'Ward is not set.の場合
                    If strSelectedName.Equals("Ward is not set.") Then
                        'Ward is not set.の場合は未設定ID固定値を設定
                        strReturnID = "-1"
                    Else
                        strReturnID = "-9"
                    End If
                End If
            Else
                '全病棟で固定(DB検索なし)
                strReturnID = "-9"
            End If

            Return strReturnID
        Catch ex As Exception
            Return "-9"
        End Try
    End Function

    ''' <summary>
    ''' Copies an unregistered entry into a result record. It first loads the time zone settings for
    ''' the entry's patient, which the save day and save time zone are computed from. Any exception
    ''' is logged and thrown again, so the caller's catch rolls back that row's transaction.
    ''' </summary>
    Private Function ConvertHinkai(prmData As Common.DataOrderUnregistDao.Record) As Common.DataHinkaiDao.DataHinkai
        Try
            ConvertHinkai = New Common.DataHinkaiDao.DataHinkai

            ' The time zone settings are loaded by patient before GetMeasDate and GetTimeZoneIdx
            ' are called.
            TimeZoneDao.LoadByPatientId(prmData.PatientId)

            With ConvertHinkai

                .PatientId = prmData.PatientId
                .MeasDay = prmData.MeasDay
                .MeasTime = prmData.MeasTime
                .Seq = 0
                .Glucose = CInt(prmData.Glucose)
                .Meal = ""
                ' The 8-digit day is turned into a Date, then adjusted by GetMeasDate using the
                ' measurement time, and stored back as yyyyMMdd.
                Dim dtMeasDay As Date = CDate(Common.Text.GetDateByDigit8(prmData.MeasDay))
                dtMeasDay = TimeZoneDao.GetMeasDate(dtMeasDay, .MeasTime)
                .SaveDay = dtMeasDay.ToString("yyyyMMdd")
                ' When the result carries no time zone, Save_Tz is taken from the table.
                If prmData.MeasTz = "" Then
                    'テーブルから取得
                    Dim tz As String = TimeZoneDao.GetTimeZoneIdx(prmData.MeasTime)
                    ' With no time zone on the entry, the save time zone index is looked up from
                    ' the loaded settings using the measurement time.
                    .Save_Tz = tz
                Else
                    .Save_Tz = prmData.MeasTz
                End If
                .Mark = prmData.Mark
                ' The input flag is always Normal for records created here.
                .InputFlg = Structures.InputFlgDiv.Normal

                '食事 = ○ なら、.MeasTz に 1以上の値をセット　DATA_HINKAIへInsertするため
                If .Meal = "○" Then
                    Select Case .Save_Tz
                        Case 1, 3, 5
                        Case Else
                            .Save_Tz = CDbl(.Save_Tz) + 1
                    End Select
                End If

                .MeasSeq = prmData.MeasSeq
                .SerialNo = prmData.SerialNo

                .CauseFlg = prmData.CauseFlg
                .DtRevisionApply = ""
                .DtRevisionTarget = ""
                .MeasTz = prmData.MeasTz

                .HLFlg = prmData.HlFlg
                .MeasUserId = prmData.MeasUserid
                ' The serial number fills both SerialNo and BcrUnitSerial.
                .BcrUnitSerial = prmData.SerialNo
                .HostSendFlg = prmData.HostSendFlg
                .OrderNo = prmData.OrderNo
                .SensorLotNo = prmData.SensorLotno
                ' Both sync timestamps are the current UTC time as yyyyMMddHHmmssfff, set to the
                ' same value.
                .SyncEnTDateTime = TimeZoneInfo.ConvertTimeToUtc(Now).ToString("yyyyMMddHHmmssfff")
                .SyncKeyDateTime = .SyncEnTDateTime
                .OrderDate = prmData.OrderDate
            End With
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "ConvertHinkai", 1, "ConvertHinkai Error:" & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Disconnects only if the Close button has not already done it. Errors during disconnect are
    ''' ignored so that closing always completes.
    ''' </summary>
    Private Sub FormSubUnregistList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _db IsNot Nothing Then
                _db.Disconnect()
                _db = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
