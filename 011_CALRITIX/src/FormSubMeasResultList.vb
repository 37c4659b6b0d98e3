' Shows a searchable grid of blood glucose measurement results and offers CSV export, printing and
' a resend button on each row. DBConnect opens one DBCommon connection that all the DAOs share. It
' also loads the master, environment and karte option records, which control the layout, units and
' which features are enabled. When BarCordId is "1", the form filters and labels by order number
' instead of by ward. Each search runs SetDataHinkai to fill mSetDataHinkai from the filter
' controls, then LoadDataHinkaiList copies that list into the grid. Resend and print launch
' external executables, and their Exited handlers run on the form's thread using fields saved
' before the launch.
Imports System.IO
Imports CALRITIX.Common
Imports CALRITIX.Common.DataEnvironmentDao
Imports CALRITIX.Common.DataHinkaiDao
Imports CALRITIX.Common.DataInfKarteOptionDao
Imports CALRITIX.Common.DataMasterDao
Imports CALRITIX.Common.DataMeasUserDao
Imports CALRITIX.Common.DataPatientDao
Imports CALRITIX.Common.DataPoctRpt001Dao
Imports CALRITIX.Common.DataTimeZoneDao
Imports CALRITIX.Common.Hinkai
Imports CALRITIX.Common.InfPoctByotoDao
Public Class FormSubMeasResultList

    Public Const CLASS_NAME As String = "FormSubMeasResultList"

    ''' <summary>
    ''' Name of the resend button column, which is added in code at load. It is used to detect
    ''' whether the column already exists, to reach its cells and to recognise clicks on it.
    ''' </summary>
    Private Const BTN_RESEND As String = "BtnResend"

    ''' <summary>
    ''' Shown both as a ward combo entry (value "-1") and as the ward cell text for a patient with
    ''' no ward. ALL_DATA is the combo entry with value "-2", and LoadDataHinkaiList compares
    ''' cmbByoto.Text against it.
    ''' </summary>
    Public Const NO_ENTRY_DATA = "Ward is not set."      '2014.11.26
    Public Const ALL_DATA = "All"      '2014.11.26

    ''' <summary>
    ''' Single connection shared by every DAO created in DBConnect. It is set to Nothing after an
    ''' explicit close, so FormClosed does not disconnect it a second time.
    ''' </summary>
    Private _db As DBCommon
    Private mclsDataHinkaiDao As DataHinkaiDao
    ''' <summary>
    ''' Result of the latest SetDataHinkai query. Grid rows, CSV lines and print records are all
    ''' taken from this list, and a grid row is mapped back into it through GetDataHinkaiIndex.
    ''' </summary>
    Private mSetDataHinkai As List(Of DataHinkaiDao.DataHinkai)

    Private mclsMeasUserDao As DataMeasUserDao
    Private mclsPatientDao As DataPatientDao

    Private mclsMasterDao As DataMasterDao
    ''' <summary>
    ''' First master record. BarCordId "1" selects order-number mode, UnitFlg "1" shows raw glucose
    ''' values instead of mmol/L, and OmronScSystem "1" picks MeasExport2.exe for resend.
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster
    Private mclsEnvironmentDao As DataEnvironmentDao
    Private EnvironmentRec As DataEnvironmentDao.DataEnvironment
    ''' <summary>
    ''' Karte option record for this machine. Its CsvOutputFlg2 must be "1" before any row's resend
    ''' button is enabled.
    ''' </summary>
    Private InfkarteOptionRec As DataInfKarteOptionDao.InfkarteOption

    Private mclsDataPoctRpt001Dao As DataPoctRpt001Dao
    Private mclsInfPoctByotoDao As InfPoctByotoDao

    ''' <summary>
    ''' Folder named PoctUnsend under the application directory; it is created at load if it does
    ''' not exist. Its file count before and after a resend decides whether the resend is reported
    ''' as failed.
    ''' </summary>
    Private PoctUnsendDir As String

    Dim clsByoto As New MyByoto
    ''' <summary>
    ''' Ward information filled by clsByoto.GetByotoInfo in UpdateByotoList. SetDataHinkai reads
    ''' UseKbn from it in ward mode, so it must be loaded before the first search.
    ''' </summary>
    Dim _byotoInfo As MyByoto.ByotoInfo = Nothing

    ''' <summary>
    ''' The p_ fields hold the resend context (folder, file count, list index and grid row) so
    ''' p_MeasExportExited can finish the work after the external process exits.
    ''' </summary>
    Private p_PoctUnsendDir As String
    Private p_UnSendFileCount As Integer
    Private p_iCount As Integer
    Private p_RowIndex As Integer
    ''' <summary>
    ''' True while a MeasExport2 run started by CsvExportOmron is in progress.
    ''' dgMeasUserList_CellClick ignores clicks while it is set, and every exit path of
    ''' p_MeasExportExited clears it.
    ''' </summary>
    Private IsCsvExport As Boolean
    ''' <summary>
    ''' Window state saved before printing minimizes the form; p_Exited restores it.
    ''' </summary>
    Private MyFormWindowState As FormWindowState

    ''' <summary>
    ''' メニューボタン活性化対策
    ''' </summary>
    Private Sub FormSubMeasResultList_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Common.Process.PrintMngActivate()
    End Sub

    ''' <summary>
    ''' The connection has to be opened first because the layout branches and ClearForm both read
    ''' MasterRec. Any exception, for example a failed connection, is logged, reported and closes
    ''' the form.
    ''' </summary>
    Private Sub DataHinkaiList_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor.Current = Cursors.WaitCursor

            ' DBConnect fills MasterRec, which the next branch uses to pick the layout.
            DBConnect()
            '2015.06.08 時間帯別グルコース設定
            If MasterRec.BarCordId = "1" Then
                ' Order-number mode: the ward column becomes the request number column and takes
                ' over the width of the hidden entry-type column, and the ward combo is swapped
                ' for the order number text box.
                lblcmbByoto.Text = "Request number"
                colByoto.Width += colEntryType.Width
                dgMeasUserList.Columns(colByoto.Name).HeaderText = "Request number"
                dgMeasUserList.Columns(colEntryType.Name).Visible = False
                cmbByoto.Visible = False
                txtOrderNo.Visible = True
            Else
                lblcmbByoto.Text = "Ward"
                dgMeasUserList.Columns(colByoto.Name).HeaderText = "Ward"
                dgMeasUserList.Columns(colEntryType.Name).Visible = True
                cmbByoto.Visible = True
                txtOrderNo.Visible = False
            End If

            ' ClearForm resets the filters and, in ward mode, fills the ward combo; the first
            ' search below depends on that.
            ClearForm()

            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(MainForm.GetWindowsLocationX(), MainForm.GetWindowsLocationY())

            ' The column is added only when it is not already in the grid, so the grid never holds
            ' two resend columns.
            Dim bFlag As Boolean = False

            For i As Integer = 0 To dgMeasUserList.Columns.Count - 1
                If dgMeasUserList.Columns(i).Name = BTN_RESEND Then
                    bFlag = True
                End If
            Next

            If bFlag = False Then

                'Resendボタン列
                Dim col01 As New DataGridViewDisableButtonColumn()
                col01.Name = BTN_RESEND
                col01.HeaderText = "Resend"
                col01.Text = "Resend"
                col01.Width = 67
                col01.FillWeight = 5.0
                col01.UseColumnTextForButtonValue = True
                dgMeasUserList.Columns.Add(col01)

                ' Turning off the new-row line keeps RowCount equal to the number of records,
                ' which SetDataCount reports.
                dgMeasUserList.AllowUserToAddRows = False

                dgMeasUserList.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If

            ' BaseDirectory ends with a separator, so this builds a path of the form application
            ' folder + PoctUnsend\.
            PoctUnsendDir = AppDomain.CurrentDomain.BaseDirectory & "PoctUnsend\"
            If Directory.Exists(PoctUnsendDir) Then
            Else
                Directory.CreateDirectory(PoctUnsendDir)
            End If

            '一覧取得
            LoadDataHinkaiList()
            ' The timezone column follows the checkbox after the first fill as well as whenever
            ' the checkbox changes.
            SetcolTimezone()

            ' Focus starts in the main filter for the current mode: order number or ward.
            If MasterRec.BarCordId = "1" Then
                txtOrderNo.Focus()
            Else
                cmbByoto.Focus()
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "DataHinkaiList_Load", 1, ex.Message)
            MsgBox("Error occurred when displaying measurement result list. Unable to connect database. Check database and network.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "Error")
            Me.Close()
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' All DAOs are built on the same _db. The master record is taken at index 0, and the
    ''' environment and karte option records are loaded by this machine's name. The karte option DAO
    ''' is disposed once its record has been read.
    ''' </summary>
    Private Sub DBConnect()
        _db = New DBCommon
        _db.SetMdb(String.Empty)
        _db.ConnectNew()

        mclsDataHinkaiDao = New DataHinkaiDao(_db)
        mclsMeasUserDao = New DataMeasUserDao(_db)

        mclsMasterDao = New DataMasterDao(_db)
        mclsMasterDao.Load()
        MasterRec = mclsMasterDao.GetRecord(0)
        mclsEnvironmentDao = New DataEnvironmentDao(_db)
        ' Machine name acts as the terminal key, so each PC reads its own environment row.
        mclsEnvironmentDao.LoadByTermId(System.Environment.MachineName)
        EnvironmentRec = mclsEnvironmentDao.GetRecord(0)

        mclsPatientDao = New DataPatientDao(_db)

        mclsDataPoctRpt001Dao = New DataPoctRpt001Dao(_db)
        mclsInfPoctByotoDao = New InfPoctByotoDao(_db)
        Using mclsInfkarteOptionDao As New DataInfKarteOptionDao(_db)
            mclsInfkarteOptionDao.LoadByTemId(System.Environment.MachineName)
            InfkarteOptionRec = mclsInfkarteOptionDao.GetRecord()
        End Using

    End Sub

    ''' <summary>
    ''' Enter moves focus like Tab and Shift+Enter moves it backwards. The last three True arguments
    ''' limit the move to tab stops, include nested controls and wrap around at the ends. Marking
    ''' the key handled stops any further handling of Enter.
    ''' </summary>
    Private Sub DataHinkaiList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim [next] As Boolean = (e.Modifiers <> Keys.Shift)
            SelectNextControl( _
                ActiveControl, _
                [next], _
                True, _
                True, _
                True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Layout is suspended while the grid is refilled. The elapsed search time goes only to the
    ''' console.
    ''' </summary>
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Dim sw As New Stopwatch()
        sw.Start()
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.SuspendLayout()
            LoadDataHinkaiList()
        Finally
            Me.ResumeLayout()
            Me.Refresh()
            Cursor.Current = Cursors.Default
            sw.Stop()
            Console.WriteLine("Search time:" + sw.Elapsed.ToString())
        End Try
    End Sub
    Private Sub btnSearch_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseDown
        btnSearch.Image = My.Resources.btnPress
    End Sub
    Private Sub btnSearch_MouseLeave(sender As Object, e As System.EventArgs) Handles btnSearch.MouseLeave
        btnSearch.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnSearch_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseMove
        btnSearch.Image = My.Resources.btnOn
    End Sub
    Private Sub btnSearch_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseUp
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Resets every filter to its default (today, 00:00 to 23:59, all marks shown) and searches
    ''' again at once.
    ''' </summary>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            Me.SuspendLayout()
            ClearForm()
            LoadDataHinkaiList()
        Finally
            Me.ResumeLayout()
            Me.Refresh()
        End Try
    End Sub
    Private Sub btnClear_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseDown
        btnClear.Image = My.Resources.btnPress
    End Sub
    Private Sub btnClear_MouseLeave(sender As Object, e As System.EventArgs) Handles btnClear.MouseLeave
        btnClear.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnClear_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseMove
        btnClear.Image = My.Resources.btnOn
    End Sub
    Private Sub btnClear_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseUp
        btnClear.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Errors while disconnecting are ignored so the form always closes.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            _db.Disconnect()
            _db = Nothing
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
    Private Sub btnClose_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub
    Private Sub btnClose_MouseLeave(sender As Object, e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnClose_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub
    Private Sub btnClose_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Exceptions are ignored here; OpenOutputCsvDialog reports its own errors.
    ''' </summary>
    Private Sub btnCsv_Click(sender As System.Object, e As System.EventArgs) Handles btnCsv.Click
        Try
            'CSV
            OpenOutputCsvDialog()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnCsv_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnCsv.MouseDown
        btnCsv.Image = My.Resources.btnPress
    End Sub
    Private Sub btnCsv_MouseLeave(sender As Object, e As System.EventArgs) Handles btnCsv.MouseLeave
        btnCsv.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnCsv_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnCsv.MouseMove
        btnCsv.Image = My.Resources.btnOn
    End Sub
    Private Sub btnCsv_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnCsv.MouseUp
        btnCsv.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Exceptions are ignored here; Printout reports its own errors.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Call Printout()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnPrint_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnPrint.MouseDown
        btnPrint.Image = My.Resources.btnPress
    End Sub
    Private Sub btnPrint_MouseLeave(sender As Object, e As System.EventArgs) Handles btnPrint.MouseLeave
        btnPrint.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnPrint_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnPrint.MouseMove
        btnPrint.Image = My.Resources.btnOn
    End Sub
    Private Sub btnPrint_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnPrint.MouseUp
        btnPrint.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Counts every grid row, including hidden ones. It is used only when all rows are visible.
    ''' </summary>
    Private Sub SetDataCount()
        lblDataCount2.Text = dgMeasUserList.RowCount & " "
    End Sub

    ''' <summary>
    ''' Builds the search from the filter controls and replaces mSetDataHinkai. Dates are sent as
    ''' yyyyMMdd and times as HHmm; for example, 9:30 AM becomes "0930".
    ''' </summary>
    Private Sub SetDataHinkai()
        ' Focus leaves the date picker and comes back before its Value is read, so the value read
        ' reflects the picker's current entry.
        If dtpMeasDate.Focused Then
            txtPatientId.Focus()
            dtpMeasDate.Focus()
        End If
        If dtpMeasDateTo.Focused Then
            txtPatientId.Focus()
            dtpMeasDateTo.Focus()
        End If
        Dim sPatientId As String = String.Empty
        Dim sSerialNo As String = String.Empty
        Dim sMeasDate As String = String.Empty
        Dim sMeasTime As String = String.Empty
        Dim sMeasDateTo As String = String.Empty
        Dim sMeasTimeTo As String = String.Empty
        Dim sMeasUser As String = String.Empty
        Dim sByotoCode As String = String.Empty
        Dim sUseKbn As String = String.Empty
        Dim sOrderNo As String = String.Empty

        sPatientId = Trim(txtPatientId.Text)
        sSerialNo = Trim(txtSerialNo.Text)
        sMeasDate = Format(dtpMeasDate.Value, "yyyyMMdd")
        sMeasTime = Format(dtpMeasTime.Value, "HHmm")
        sMeasDateTo = Format(dtpMeasDateTo.Value, "yyyyMMdd")
        sMeasTimeTo = Format(dtpMeasTimeTo.Value, "HHmm")
        sMeasUser = Trim(txtUserId.Text)

        '2015.06.08 時間帯別グルコース設定
        If MasterRec.BarCordId = "1" Then
            sOrderNo = Trim(txtOrderNo.Text)
        Else
            ' Ward mode sends the selected ward ID (including "-1" or "-2" for the special
            ' entries) together with the ward usage flag; the order number stays empty.
            sByotoCode = CStr(cmbByoto.SelectedValue)
            sUseKbn = _byotoInfo.UseKbn
        End If

        ' BarCordId is passed as well, so the DAO can tell which of the two filters applies.
        mclsDataHinkaiDao.LoadByKey(sPatientId, sSerialNo, sMeasDate, sMeasTime, sMeasDateTo, sMeasTimeTo, sMeasUser, sByotoCode, sUseKbn, sOrderNo, MasterRec.BarCordId)

        mSetDataHinkai = mclsDataHinkaiDao.GetAll()

    End Sub

    ''' <summary>
    ''' Refills the whole grid from a fresh query; the grid is not bound to the list. Setting
    ''' RowCount first creates one row per record, and the rows are then filled by index.
    ''' </summary>
    Private Sub LoadDataHinkaiList()
        Try
            Dim tmpByotoName As String = String.Empty
            Dim bSendFlg As Boolean = False

            SetDataHinkai()
            dgMeasUserList.RowCount = mSetDataHinkai.Count
            For i As Integer = 0 To mSetDataHinkai.Count - 1
                With dgMeasUserList

                    '2015.06.08 時間帯別グルコース設定
                    If MasterRec.BarCordId = "1" Then
                        .Item(colByoto.Name, i).Value = mSetDataHinkai(i).OrderNo
                    Else
                        ' When All is selected, each row looks up the ward for its patient and
                        ' shows NO_ENTRY_DATA if none is found. Otherwise every row shows the
                        ' selected ward's name.
                        If cmbByoto.Text = ALL_DATA Then
                            tmpByotoName = mclsInfPoctByotoDao.GetByotoName(mSetDataHinkai(i).PatientId)
                            If tmpByotoName = String.Empty Then
                                tmpByotoName = NO_ENTRY_DATA
                            End If
                            .Item(colByoto.Name, i).Value = tmpByotoName
                        Else
                            .Item(colByoto.Name, i).Value = cmbByoto.Text
                        End If
                    End If

                    .Item(colPatientId.Name, i).Value = mSetDataHinkai(i).PatientId
                    ' Patient and user names are looked up once per row, so a search costs extra
                    ' queries for each record.
                    .Item(colPatientNm.Name, i).Value = mclsPatientDao.GetPatientName(mSetDataHinkai(i).PatientId)
                    ' Day and time are stored as digit strings. Digits 1-4, 5-6 and 7-8 of the day
                    ' are joined with "/", and a time "0930" becomes "09:30". The resend click
                    ' strips these separators again.
                    .Item(colMeasDay.Name, i).Value = Mid(mSetDataHinkai(i).MeasDay, 1, 4) & "/" & Mid(mSetDataHinkai(i).MeasDay, 5, 2) & "/" & Mid(mSetDataHinkai(i).MeasDay, 7, 2)
                    .Item(colMeasTime.Name, i).Value = Mid(mSetDataHinkai(i).MeasTime, 1, 2) & ":" & Mid(mSetDataHinkai(i).MeasTime, 3, 2)

                    ' A record flagged H or L shows the Hi/Lo name instead of a number. Other
                    ' records show the value as stored when UnitFlg is "1", and otherwise the
                    ' mmol/L form.
                    Select Case mSetDataHinkai(i).HLFlg
                        Case "H", "L"
                            .Item(colGlucose.Name, i).Value = Hinkai.GetHLName(mSetDataHinkai(i).HLFlg)
                        Case Else
                            .Item(colGlucose.Name, i).Value = mSetDataHinkai(i).Glucose.ToString
                            If MasterRec.UnitFlg = "1" Then
                                .Item(colGlucose.Name, i).Value = mSetDataHinkai(i).Glucose.ToString
                            Else
                                'mmol/L表示
                                .Item(colGlucose.Name, i).Value = MathCalc.GetTransValuemmolDisp(mSetDataHinkai(i).Glucose)
                            End If
                    End Select

                    ' Hidden column that always holds the raw glucose value. The resend click
                    ' matches on it because the visible cell may be in mmol/L or read Hi/Lo.
                    .Item(colGlucoseValue.Name, i).Value = mSetDataHinkai(i).Glucose

                    .Item(colSerialNo.Name, i).Value = mSetDataHinkai(i).SerialNo
                    '2015.06.08 時間帯別グルコース設定
                    .Item(colLotNo.Name, i).Value = mSetDataHinkai(i).SensorLotNo

                    '2014.11.26
                    .Item(colMeasUserId.Name, i).Value = mSetDataHinkai(i).MeasUserId
                    ' ユーザーテーブルを検索して名前を取得
                    .Item(colMeasUserName.Name, i).Value = mclsMeasUserDao.GetMeasUserName(mSetDataHinkai(i).MeasUserId)
                    ' A Mark of "2" or "9" flags a deleted record. Such rows get a light gray
                    ' background, and chkDelete_CheckedChanged hides them when the checkbox is
                    ' cleared.
                    .Item(colDeleteFlg.Name, i).Value = mSetDataHinkai(i).Mark

                    '2014.11.26
                    If mSetDataHinkai(i).HostSendFlg = "" Then
                        ' An empty send flag is shown as the untargeted state; any other value is
                        ' converted to a number and shown as the matching send state.
                        .Item(colHostSendFlg.Name, i).Value = Hinkai.GetHostSendFlgShortName(Structures.KarteSendDiv.UnTarget)
                    Else
                        .Item(colHostSendFlg.Name, i).Value = Hinkai.GetHostSendFlgShortName(CType(CInt(mSetDataHinkai(i).HostSendFlg), Structures.KarteSendDiv))
                    End If

                    ''2020.03.25 Delete赤色表示対応
                    If Not (.Item(colDeleteFlg.Name, i).Value = "2" OrElse .Item(colDeleteFlg.Name, i).Value = "9") Then
                        .Rows(i).DefaultCellStyle.BackColor = Color.White
                    Else
                        .Rows(i).DefaultCellStyle.BackColor = Color.LightGray
                    End If

                    '2014.11.26
                    If mSetDataHinkai(i).BcrUnitSerial <> "" AndAlso mSetDataHinkai(i).MeasSeq = "" Then
                        'BCRでscanした場合
                        'SCで計測
                        .Item(colEntryType.Name, i).Value = "SC"
                    Else
                        ' SC is shown only for a record with a BCR unit serial and no measurement
                        ' sequence; every other record shows MEQ.
                        .Item(colEntryType.Name, i).Value = "MEQ"
                    End If

                    '刻印 20151106
                    If InfkarteOptionRec.CsvOutputFlg2 = "1" AndAlso mSetDataHinkai(i).BcrUnitSerial <> "" Then
                        '2015.06.08 時間帯別グルコース設定
                        'KARTE送信フラグ
                        bSendFlg = True
                    Else
                        bSendFlg = False
                    End If
                    ' The resend button is enabled only when this terminal's CsvOutputFlg2 is "1"
                    ' and the record has a BCR unit serial. A disabled button is ignored in the
                    ' click handler.
                    Dim cv01 As DataGridViewDisableButtonCell = DirectCast(dgMeasUserList.Rows(i).Cells(BTN_RESEND), DataGridViewDisableButtonCell)
                    cv01.Enabled = bSendFlg

                    ' An empty or "0" timezone shows NS; any other value is looked up by its
                    ' numeric ID.
                    If mSetDataHinkai(i).MeasTz = "" Or mSetDataHinkai(i).MeasTz = "0" Then
                        .Item(colTimezone.Name, i).Value = "NS"
                    Else
                        .Item(colTimezone.Name, i).Value = DataTimeZoneDao.GetTimezoneShortNameByID(CInt(mSetDataHinkai(i).MeasTz))
                    End If

                End With
            Next

            ' Reapplies the deleted-row filter and the count label to the new rows; refilling the
            ' grid alone does not do this.
            chkDelete_CheckedChanged(chkDelete, EventArgs.Empty)

        Catch ex As Exception
            ' Errors are logged and shown, and the rows filled before the failure stay in the
            ' grid.
            MyCommon.OutputLog(CLASS_NAME, "LoadDataHinkaiList", 1, "Error occurred when obtaining measurement results." & ex.Message)
            MsgBox("Error occurred when obtaining measurement results." & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Default range is today from 00:00 to 23:59, with deleted rows shown. The grid's current cell
    ''' is cleared, and in ward mode the ward combo is rebuilt from fresh ward information.
    ''' </summary>
    Private Sub ClearForm()
        txtPatientId.Text = String.Empty
        txtSerialNo.Text = String.Empty
        dtpMeasDate.Value = Now
        dtpMeasTime.Value = DateTime.Parse("00:00")
        dtpMeasDateTo.Value = Now
        dtpMeasTimeTo.Value = DateTime.Parse("23:59")
        dgMeasUserList.CurrentCell = Nothing
        chkDelete.Checked = True
        txtUserId.Text = String.Empty
        '2015.06.08 時間帯別グルコース設定
        If MasterRec.BarCordId = "1" Then
            txtOrderNo.Text = String.Empty
        Else
            UpdateByotoList()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the ward combo. With wards in use, it lists each ward, then "Ward is not set." (-1)
    ''' and "All" (-2). For example, three wards give five entries. If ward information cannot be
    ''' read, the combo is left unchanged.
    ''' </summary>
    Private Sub UpdateByotoList()
        Dim iRet As Integer
        Dim i As Integer
        Dim dt As DataTable

        Try
            iRet = clsByoto.GetByotoInfo(_byotoInfo)

            If iRet = -1 Then
                MyCommon.OutputLog(CLASS_NAME, "UpdateByotoList", 1, "Error occurred when obtaining ward information." & clsByoto.Message)
                Windows.Forms.MessageBox.Show("Error occurred when obtaining ward information." & clsByoto.Message)
                Exit Sub
            End If

            dt = New DataTable
            ' Two string columns back the combo: the display name and the ward ID used as
            ' SelectedValue.
            dt.Columns.Add("ByotoName")
            dt.Columns.Add("ByotoID")

            If _byotoInfo.UseKbn = "1" Then
                If _byotoInfo.ByotoList.Count > 0 Then

                    For i = 0 To _byotoInfo.ByotoList.Count - 1
                        '2016.03.30 病棟名非表示対応
                        dt.Rows.Add(CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoName, CType(_byotoInfo.ByotoList(i), MyByoto.ByotoListInfo).ByotoID)
                    Next
                    dt.Rows.Add(NO_ENTRY_DATA, "-1")
                    dt.Rows.Add(ALL_DATA, "-2")
                Else
                    dt.Rows.Add(NO_ENTRY_DATA, "-1")
                    dt.Rows.Add(ALL_DATA, "-2")
                End If
            Else
                ' With ward usage off, the combo holds a single entry with value -1.
                dt.Rows.Add("Ward settings are OFF", "-1")
            End If

            ' DataSource, DisplayMember and ValueMember are set in that order, and then the first
            ' entry is selected as a fallback.
            cmbByoto.DataSource = dt.DefaultView
            cmbByoto.DisplayMember = "ByotoName"
            cmbByoto.ValueMember = "ByotoID"
            cmbByoto.SelectedIndex = 0

            If _byotoInfo.UseKbn = "1" Then
                ' A positive ward ID for this terminal preselects that ward; otherwise "Ward is
                ' not set." is chosen. CDbl throws on a non-numeric ID, and the catch below logs
                ' and reports that.
                If CDbl(_byotoInfo.ByotoID) > 0 Then
                    cmbByoto.SelectedValue = _byotoInfo.ByotoID
                Else
                    cmbByoto.SelectedValue = "-1"
                End If
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "UpdateByotoList", 1, "UpdateByotoList Error:" & ex.Message)
            MsgBox("UpdateByotoList Error:" & ex.Message)
        End Try
    End Sub
    
    '2016.07.22 Checked更新時のDB接続処理見直し
    Private Sub chkDelete_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDelete.CheckedChanged
        Dim i As Integer
        Dim iDispCnt As Integer

        Select Case chkDelete.Checked
            Case True
                With dgMeasUserList
                    For i = 0 To .RowCount - 1
                        .Rows(i).Visible = True
                    Next
                End With

                SetDataCount()
            Case False
                iDispCnt = 0

                With dgMeasUserList
                    For i = 0 To .RowCount - 1
                        If Not (.Item(colDeleteFlg.Name, i).Value = "2" OrElse .Item(colDeleteFlg.Name, i).Value = "9") Then
                            .Rows(i).Visible = True
                            iDispCnt += 1
                        Else
                            .Rows(i).Visible = False
                        End If
                    Next
                End With

                lblDataCount2.Text = iDispCnt & " "
        End Select

    End Sub

    ''' <summary>
    ''' Does the same as btnClose: disconnect, ignore errors, close the form.
    ''' </summary>
    Private Sub btnCloseDummy_Click(sender As Object, e As EventArgs) Handles btnCloseDummy.Click
        Try
            _db.Disconnect()
            _db = Nothing
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub
    '2014.11.28
    Private Function GetDataHinkaiIndex(PatientId As String, MeasDay As String, MeasTime As String, Glucose As String) As Integer
        ' The grid can be re-sorted, so a row's index does not match the list index; the record is
        ' found by its values instead.
        Dim iIndex As Integer = -1

        For i As Integer = 0 To mSetDataHinkai.Count - 1
            With mSetDataHinkai(i)
                ' Matches on date, time, value and patient and takes the first hit. Two records
                ' with the same four fields resolve to the earlier one. When nothing matches, the
                ' result stays -1.
                If .MeasDay = MeasDay AndAlso .MeasTime = MeasTime AndAlso .Glucose = Glucose AndAlso .PatientId = PatientId Then
                    iIndex = i
                    Exit For
                End If
            End With
        Next
        GetDataHinkaiIndex = iIndex

    End Function

    ''' <summary>
    ''' Resend flow: find the clicked row's record, mark it unsent in the database, save the context
    ''' in the p_ fields and start the export tool. p_MeasExportExited completes the work once the
    ''' tool exits.
    ''' </summary>
    Private Sub dgMeasUserList_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgMeasUserList.CellClick
        Try

            ' Clicks are ignored while an Omron export is running, so a second resend cannot
            ' overwrite the saved context.
            If (IsCsvExport = True) Then
                Exit Sub
            End If
            If dgMeasUserList.Columns(e.ColumnIndex).Name = BTN_RESEND Then

                ' A click on the header row has RowIndex -1 and is ignored.
                If e.RowIndex < 0 Then
                    Exit Sub
                End If

                Dim disableButtonCell As DataGridViewDisableButtonCell = DirectCast(dgMeasUserList.Rows(e.RowIndex).Cells(BTN_RESEND), DataGridViewDisableButtonCell)
                'Buttonの時のみにする
                If disableButtonCell.Enabled Then

                    Cursor.Current = Cursors.WaitCursor

                    Dim iFileSuu As Integer

                    With dgMeasUserList.Rows(e.RowIndex)


                        ' The unsent folder's file count is taken before the export starts. The
                        ' Exited handler compares against it to detect a new unsent file.
                        iFileSuu = 0
                        'unsendディレクトリファイル数取得
                        If Directory.Exists(PoctUnsendDir) Then
                            iFileSuu = Directory.GetFiles(PoctUnsendDir).Length
                        End If

                        Dim ClickSerialNo As String = .Cells(colSerialNo.Name).Value.ToString
                        Dim ClickMeasDay As String = .Cells(colMeasDay.Name).Value.ToString
                        Dim ClickMeasTime As String = .Cells(colMeasTime.Name).Value.ToString

                        ' Start and end are built from the same row, so the range covers exactly
                        ' the clicked minute. For example, day "yyyy/MM/dd" and time "09:30" give
                        ' a 12-digit "yyyyMMdd0930".
                        Dim sMeasDateTime As String = Replace(ClickMeasDay, "/", "") + Replace(ClickMeasTime, ":", "")
                        Dim sEndMeasDateTime As String = Replace(ClickMeasDay, "/", "") + Replace(ClickMeasTime, ":", "")

                        Dim bRet As Boolean = False
                        ' If no record matches, the click does nothing more and the wait cursor is
                        ' cleared.
                        Dim index As Integer = GetDataHinkaiIndex(.Cells(colPatientId.Name).Value.ToString, Replace(ClickMeasDay, "/", ""), Replace(ClickMeasTime, ":", ""), .Cells(colGlucoseValue.Name).Value.ToString)
                        If index < 0 Then
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If

                        ' The record is set to unsent before the export tool runs, so the tool
                        ' picks it up. The tool's result is read back afterwards.
                        mclsDataHinkaiDao.UpdateHinkaiSentData(mSetDataHinkai(index), Structures.KarteSendDiv.UnSend)
                        p_PoctUnsendDir = PoctUnsendDir
                        p_UnSendFileCount = iFileSuu
                        p_iCount = index
                        p_RowIndex = e.RowIndex

                        ' OmronScSystem "1" uses MeasExport2.exe; any other value uses
                        ' MeasExport.exe. Both receive the same serial number and time range.
                        If MasterRec.OmronScSystem = "1" Then
                            bRet = CsvExportOmron(ClickSerialNo, sMeasDateTime, sEndMeasDateTime)
                        Else
                            bRet = CsvExport(ClickSerialNo, sMeasDateTime, sEndMeasDateTime)
                        End If

                    End With

                End If

            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "dgMeasUserList_CellClick", 1, "dgMeasUserList_CellClick Error. " & ex.Message)
            Cursor.Current = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Starts MeasExport2.exe with the serial number, start and end as space-separated arguments,
    ''' then returns without waiting for it to finish. It returns False only if the start throws.
    ''' </summary>
    Private Function CsvExportOmron(ByVal prmSerialNo As String, ByVal prmStartDateTime As String, ByVal prmEndDateTime As String) As Boolean
        Try
            IsCsvExport = False
            Dim p As System.Diagnostics.Process = New System.Diagnostics.Process
            p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & "MeasExport2.exe"
            ' Standard input can be redirected only when UseShellExecute is False.
            p.StartInfo.UseShellExecute = False 'UACで管理者権限昇格通知が

            '出ないため
            p.StartInfo.RedirectStandardInput = True
            '引数の指定
            p.StartInfo.Arguments = prmSerialNo & " " & prmStartDateTime & " " & prmEndDateTime

            ' SynchronizingObject makes Exited run on the form's thread, and EnableRaisingEvents
            ' must be True before Start for Exited to be raised at all.
            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf p_MeasExportExited
            p.EnableRaisingEvents = True
            p.Start()
            ' Set only after a successful start, so a failed start leaves resend clicks enabled.
            IsCsvExport = True

            Return True

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "CsvExportOmron", 1, "CsvExportOmron Error. " & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Handles the end of a resend export. The handler waits one second, then checks the unsent
    ''' folder. If the folder gained or lost files, it reports that the data went to the unsent
    ''' folder and stops. Otherwise it rereads the records and shows the new send state of the
    ''' clicked row.
    ''' </summary>
    Private Sub p_MeasExportExited(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            System.Threading.Thread.Sleep(1000)

            If Directory.Exists(p_PoctUnsendDir) Then
                ' This reads as (saved count = current count) = False, so the branch runs when the
                ' number of files differs from the count taken before the export.
                If p_UnSendFileCount = Directory.GetFiles(p_PoctUnsendDir).Length = False Then

                    MessageBox.Show("It was not output to send destination folder." & vbNewLine & "File is output to unsent folder.", "CALRITIX")
                    IsCsvExport = False
                    Exit Sub
                End If
            End If

            ' With an ACCESS database, the connection is rebuilt before the records are read
            ' again. DBConnect also reloads the master, environment and karte option records.
            If _db.GetDbType = "ACCESS" Then
                _db.Disconnect()
                _db = Nothing
                DBConnect()
            End If

            ' The query reruns with the current filter controls, and p_iCount is then used as the
            ' index into the new list.
            SetDataHinkai()
            dgMeasUserList.Rows(p_RowIndex).Cells(colHostSendFlg.Name).Value = Hinkai.GetHostSendFlgShortName(CType(CInt(mSetDataHinkai(p_iCount).HostSendFlg), Structures.KarteSendDiv))

            ' The Disable state reports that the record cannot be resent; any other state reports
            ' success.
            Select Case mSetDataHinkai(p_iCount).HostSendFlg
                Case CStr(Structures.KarteSendDiv.Disable)
                    MsgBox("Unable to resend. ", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, "CALRITIX")
                Case Else
                    MsgBox("Resend process is completed. ", MsgBoxStyle.OkOnly + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "CALRITIX")
            End Select

            Cursor.Current = Cursors.Default
            IsCsvExport = False

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "p_MeasExportExited", 1, "p_MeasExportExited Error. " & ex.Message)
            IsCsvExport = False

        End Try
    End Sub

    ''' <summary>
    ''' Starts MeasExport.exe through the shell with the same three arguments. p_MeasExportExited
    ''' runs when it exits.
    ''' </summary>
    Private Function CsvExport(ByVal prmSerialNo As String, ByVal prmStartDateTime As String, ByVal prmEndDateTime As String) As Boolean
        Try
            IsCsvExport = False
            Dim p As System.Diagnostics.Process = New System.Diagnostics.Process
            p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & "MeasExport.exe"
            p.StartInfo.UseShellExecute = True

            '引数の指定
            p.StartInfo.Arguments = prmSerialNo & " " & prmStartDateTime & " " & prmEndDateTime

            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf p_MeasExportExited
            p.EnableRaisingEvents = True
            p.Start()

            Return True

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "CsvExport", 1, "CsvExport Error. " & ex.Message)
            Return False

        End Try

    End Function

    '2014.11.26
    '保留
    Private Sub dgMeasUserList_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgMeasUserList.CurrentCellDirtyStateChanged
        ' Commits an edit as soon as the cell becomes dirty, so the new value reaches the grid
        ' without waiting for the cell to lose focus.
        If Me.dgMeasUserList.IsCurrentCellDirty = True Then
            dgMeasUserList.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    ''' <summary>
    ''' Nothing is written when the grid is empty or the dialog is cancelled. The suggested name
    ''' carries the current time, for example Bloodglucosedata_ followed by 14 digits.
    ''' </summary>
    Private Sub OpenOutputCsvDialog()
        Try
            If dgMeasUserList.Rows.Count = 0 Then
                MsgBox("CSV output does not exist.")
                Exit Sub
            End If

            Dim dlg As New SaveFileDialog
            With dlg
                .Filter = "CSV Files(*.CSV)|*.CSV"
                .Title = "Save with a name."
                .FileName = "Bloodglucosedata_" & Now.ToString("yyyyMMddHHmmss") & ".csv"

                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                ' OutputCsv shows its own error message, so only success is reported here.
                If OutputCsv(.FileName) Then
                    MsgBox("CSV output is completed.")
                End If
            End With

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "OpenOutputCsvDialog", 1, "CSV output error" & ex.Message)
            MsgBox("CSV output error" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Queries again from the current filters and writes every record, including rows hidden by the
    ''' delete filter. The header and every field are wrapped in double quotes. Returns True only
    ''' when all lines are written.
    ''' </summary>
    Private Function OutputCsv(ByVal FileName As String) As Boolean
        Try

            Dim bRet As Boolean = False

            SetDataHinkai()

            ' The file is opened for overwrite. Choosing an existing file replaces its content.
            Dim sw As New StreamWriter(FileName, False, Common.Csv.GetEncoding)
            Dim textLine As String = String.Empty
            Dim sHlFlg As String = String.Empty
            Dim sMeasDay As String = String.Empty
            Dim sMeasTime As String = String.Empty

            textLine = textLine & """Meas. date"""
            textLine = textLine & ",""Meas. time"""
            textLine = textLine & ",""Meas. value"""
            textLine = textLine & ",""Mark"""
            textLine = textLine & ",""Serial number"""
            textLine = textLine & ",""Lot number"""
            textLine = textLine & ",""Meas. sequence number """
            textLine = textLine & ",""Hi/Lo flag"""
            '時間帯追加 2016.01.15
            textLine = textLine & ",""Meas. Tzone"""
            textLine = textLine & ",""Patient ID"""
            textLine = textLine & ",""Patient name"""
            textLine = textLine & ",""HCP ID"""
            textLine = textLine & ",""HCP name"""
            textLine = textLine & ",""Order ID"""
            sw.WriteLine(textLine)

            ' Each record becomes one line whose columns follow the same order as the header.
            For i As Integer = 0 To mSetDataHinkai.Count - 1
                textLine = String.Empty

                With mSetDataHinkai(i)
                    ' Same slicing as the grid: day digits become yyyy/MM/dd and "0930" becomes
                    ' "09:30".
                    sMeasDay = Mid(.MeasDay, 1, 4) & "/" & Mid(.MeasDay, 5, 2) & "/" & Mid(.MeasDay, 7, 2)
                    sMeasTime = Mid(.MeasTime, 1, 2) & ":" & Mid(.MeasTime, 3, 2)
                    ' The Hi/Lo flag is written as a code: L gives "1", H gives "2", anything else
                    ' gives "0".
                    Select Case .HLFlg
                        Case "L"
                            sHlFlg = "1"
                        Case "H"
                            sHlFlg = "2"
                        Case Else
                            sHlFlg = "0"
                    End Select

                    textLine = textLine + """" & sMeasDay & """"
                    textLine = textLine + ",""" & sMeasTime & """"

                    ' Units follow UnitFlg as in the grid: the stored value when it is "1",
                    ' otherwise the mmol/L form.
                    If MasterRec.UnitFlg = "1" Then
                        textLine = textLine + ",""" & CStr(.Glucose) & """"
                    Else
                        'mmol/L表示
                        textLine = textLine + ",""" & MathCalc.GetTransValuemmolDisp(.Glucose) & """"
                    End If
                    textLine = textLine + ",""" & CStr(.Mark) & """"
                    textLine = textLine + ",""" & CStr(.SerialNo) & """"
                    textLine = textLine + ",""" & CStr(.SensorLotNo) & """"
                    textLine = textLine + ",""" & CStr(.MeasSeq) & """"
                    textLine = textLine + ",""" & sHlFlg & """"
                    textLine = textLine + ",""" & CStr(.Save_Tz) & """"
                    textLine = textLine + ",""" & .PatientId & """"
                    ' Quotes inside a name are doubled, as CSV quoting requires: a name A"B is
                    ' written as "A""B".
                    textLine = textLine + ",""" & Replace(mclsPatientDao.GetPatientName(.PatientId), """", """""") & """"

                    textLine = textLine + ",""" & CStr(.MeasUserId) & """"
                    textLine = textLine + ",""" & Replace(mclsMeasUserDao.GetMeasUserName(.MeasUserId), """", """""") & """"

                    '2015.06.08 時間帯別グルコース設定
                    If MasterRec.BarCordId = "1" Then
                        ' The Order ID column holds the order number in order-number mode;
                        ' otherwise it is an empty quoted field.
                        textLine = textLine + ",""" & .OrderNo & """"
                    Else
                        textLine = textLine + ","""""
                    End If
                End With

                sw.WriteLine(textLine)
            Next
            sw.Close()

            bRet = True
            Return bRet

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "OutputCsv", 1, "CSV output error" & ex.Message)
            MsgBox("CSV output error" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies every record in mSetDataHinkai into the report table under one group number, keyed by
    ''' this machine's name. It then starts PrintMng.exe for that group, and the form and its owner
    ''' are hidden until the program exits.
    ''' </summary>
    Private Sub Printout()
        Try
            Dim PrepareStr As String
            Dim iCntB As Integer

            Dim maxgroupseq As Integer
            Dim iCount As Integer

            ' The check uses the grid's row count, while the inserts below come from
            ' mSetDataHinkai.
            If dgMeasUserList.Rows.Count = 0 Then
                MsgBox("Print material does not exist.")
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            '最大のグループを取得
            maxgroupseq = CInt(mclsDataPoctRpt001Dao.GetMaxGroupSeqby())

            '2020.05.22 複数ユーザーで同PCから印刷するとエラー対応
            'データを登録
            iCount = 0
            ' DataSeq numbers the rows from 0 in list order; for example, three records get 0, 1
            ' and 2 under the same GroupSeq.
            For iCntB = 0 To mSetDataHinkai.Count - 1
                Dim insertData As New DataPoctRpt001Dao.DataPoctRpt001
                With mSetDataHinkai(iCntB)
                    insertData.TermId = System.Environment.MachineName
                    insertData.GroupSeq = CStr(maxgroupseq)
                    insertData.DataSeq = CStr(iCount)
                    insertData.SerialNo = .SerialNo
                    insertData.MeasSeq = .MeasSeq
                    insertData.PatientId = .PatientId
                    insertData.MeasDay = .MeasDay
                    insertData.MeasTime = .MeasTime
                    insertData.SaveTz = .MeasTz
                    insertData.Glucose = CStr(.Glucose)
                    insertData.HostsendFlg = .HostSendFlg
                    insertData.HlFlg = .HLFlg
                    insertData.Mark = .Mark
                    insertData.CauseFlg = .CauseFlg

                    insertData.MeasUserid = .MeasUserId
                    insertData.SensorLotno = .SensorLotNo
                    ' The send target flag is always stored empty.
                    insertData.SendTargetFlg = ""

                End With
                iCount += 1
                mclsDataPoctRpt001Dao.Insert(insertData)
            Next

            '一旦待機
            System.Threading.Thread.Sleep(1500)

            ' The inserts are followed by a 1.5-second pause before the print program is checked
            ' and started.
            Cursor.Current = Cursors.Default

            ' If PrintMng.exe is missing from the application folder, the inserted rows stay in
            ' the table and nothing is printed.
            PrepareStr = "PrintMng.exe"

            'printファイルの存在を調査
            If File.Exists(AppDomain.CurrentDomain.BaseDirectory & PrepareStr) = False Then
                MsgBox(AppDomain.CurrentDomain.BaseDirectory & PrepareStr + " does not exist.")
                Exit Sub
            End If

            ' The current state is saved so p_Exited can restore it. The owner form is hidden for
            ' the length of the print run.
            Me.MyFormWindowState = Me.WindowState
            Me.WindowState = FormWindowState.Minimized
            Me.Owner.Visible = False

            ' Form をウィンドウスタイルで起動する 
            Dim p As System.Diagnostics.Process = New System.Diagnostics.Process
            p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & PrepareStr
            p.StartInfo.UseShellExecute = True
            ' Arguments are "P", the group number and the report ID R001; for example, group 12
            ' gives "P 12 R001".
            p.StartInfo.Arguments = "P " & CStr(maxgroupseq) & " " & "R001"

            ' Exited is raised on the form's thread, so p_Exited can change the window state and
            ' the owner's visibility directly.
            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf p_Exited
            p.EnableRaisingEvents = True
            p.Start()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "Printout", 1, "Print error" & ex.Message)
            MsgBox("Print error" & ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Restores the window state saved in Printout and shows the owner form again.
    ''' </summary>
    Private Sub p_Exited(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.WindowState = Me.MyFormWindowState
        Me.Owner.Visible = True
    End Sub

    Private Sub dgMeasUserList_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles dgMeasUserList.SortCompare

        ' Only the glucose column gets a numeric comparison. For example, "5.6" sorts before
        ' "12.1", whereas a text comparison would put "12.1" first.
        If e.Column.Name = colGlucose.Name Then

            Try
                If e.CellValue1 = "Lo" Or e.CellValue1 = "Hi" Then
                    Exit Sub
                End If
                If e.CellValue2 = "Lo" Or e.CellValue2 = "Hi" Then
                    Exit Sub
                End If
                ' Both cells are converted with CDbl, so mmol/L decimals are compared as they
                ' are. A Lo/Hi
                ' cell or a failed conversion leaves Handled False, and the grid's default
                ' comparison is used.
                e.SortResult = CDbl(e.CellValue1).CompareTo(CDbl(e.CellValue2))
                e.Handled = True
            Catch ex As Exception
                'エラーの場合デフォルトでソート動作します
            End Try
        End If

    End Sub

    Private Sub chbTimezone_CheckedChanged(sender As Object, e As EventArgs) Handles chbTimezone.CheckedChanged
        SetcolTimezone()
    End Sub
    ''' <summary>
    ''' Shows the timezone column only while the checkbox is checked.
    ''' </summary>
    Private Sub SetcolTimezone()
        If chbTimezone.Checked = True Then
            dgMeasUserList.Columns(colTimezone.Name).Visible = True
        Else
            dgMeasUserList.Columns(colTimezone.Name).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Disconnects only if no close button has already done so; errors during disconnect are
    ''' ignored.
    ''' </summary>
    Private Sub FormSubMeasResultList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _db IsNot Nothing Then
                _db.Disconnect()
                _db = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
