' Drives the quality control list screen. It loads ward and meter lists from QCDB into two combo
' boxes, turns the chosen display period into yyyyMMdd start and end dates, and fills GridQCData
' with the matching measurements, counting pass and NG results. Selection changes chain together:
' a ward change rebuilds the serial number list and reloads the grid, and a period change
' recomputes the dates first. The selected ward, serial number and date range are shared state.
' CSV export and printing re-query QCDB with them rather than reading the grid, and the graph and
' aggregate dialogs receive them as arguments. Printing stages rows through DataQcRpt001Dao and
' hands them to PrintMng.exe, keeping this form hidden until that process exits.
Imports System.IO
Imports System.Threading

Public Class FrmQCMain

    Private Const CLASS_NAME As String = "FrmQCMain"

    ''' <summary>
    ''' Shown in the ward combo for records without a ward. GetByotoID, GetSetByotoId and the grid
    ''' all compare against this exact text, so the display text and the selection logic must change
    ''' together.
    ''' </summary>
    Public Const NO_ENTRY_DATA As String = "Ward is not set"
    ''' <summary>
    ''' Last ward combo entry when wards are in use. It is selected by default when the configured
    ''' ward name is empty and is mapped by its text to the all-wards ID.
    ''' </summary>
    Public Const ALL_DATA As String = "All"

    ' カラム番号固定
    Private Const ROW_IDX_QC_LIST_KEY As Integer = 0                    ' キー
    ''' <summary>
    ''' Grid column positions. UpdateGridData writes cells by the literal indices 0 to 12 in this
    ''' same order, so moving a column means changing both places.
    ''' </summary>
    Private Const ROW_IDX_QC_LIST_BYOTO_NAME As Integer = 1             ' 病棟名
    Private Const ROW_IDX_QC_LIST_SERIAL_NO As Integer = 2              ' シリアル番号
    Private Const ROW_IDX_QC_LIST_MACHINE_NAME As Integer = 3           ' メーカーID
    Private Const ROW_IDX_QC_LIST_MEAS_DAY As Integer = 4               ' 測定日
    Private Const ROW_IDX_QC_LIST_MEAS_TIME As Integer = 5              ' 測定時間
    Private Const ROW_IDX_QC_LIST_MEAS_VALUE As Integer = 6             ' 測定値
    Private Const ROW_IDX_QC_LIST_QC_PASS As Integer = 7                ' QC判定
    Private Const ROW_IDX_QC_LIST_REAGENT_TYPE As Integer = 8           ' レンジ種別
    Private Const ROW_IDX_QC_LIST_USER_ID As Integer = 9                ' 測定者ID 
    Private Const ROW_IDX_QC_LIST_USER_NAME As Integer = 10             ' 測定者名 
    Private Const ROW_IDX_QC_LIST_INFO As Integer = 11                  ' 情報
    Private Const ROW_IDX_QC_LIST_DELETE As Integer = 12                ' 削除

    ''' <summary>
    ''' Period start as a yyyyMMdd string. It is set by the period combo handler or SetDate and
    ''' passed unchanged to every QCDB query, the print rows, and the graph and aggregate dialogs.
    ''' </summary>
    Private _startDate As String

    ''' <summary>
    ''' Period end in the same yyyyMMdd form; for the fixed periods it is always today.
    ''' </summary>
    Private _endDate As String

    ''' <summary>
    ''' Cleared before a child dialog opens and read after it closes. Only a true value left behind,
    ''' for example through SetUpdateFlg, makes the caller reload the grid or accept a new date
    ''' range.
    ''' </summary>
    Private _dataUpdateFlg As Boolean

    ''' <summary>
    ''' Ward settings and list from the last UpdateByotoList call. GetByotoID maps combo text back
    ''' to an ID through it, so it has to be loaded before any ID lookup.
    ''' </summary>
    Private _byotoInfo As QCDB.ByotoInfo

    ''' <summary>
    ''' Loaded once in FrmQCMain_Load. The ByotoUseKbn of its first record decides how the ward
    ''' column reads in the grid and in the CSV output.
    ''' </summary>
    Private _DataInfPOCTMasterDao As DataInfPOCTMasterDao
    ''' <summary>
    ''' "1" keeps measured values and limits as stored. Any other value, including the empty
    ''' fallback after a load failure, sends them through GetTransValuemmolDisp.
    ''' </summary>
    Private _UnitFlg As String

    ''' <summary>
    ''' Border style and size saved by Printout before the form is shrunk and hidden; p_Exited
    ''' restores them when the print program ends.
    ''' </summary>
    Private MyFormBorderStyle As System.Windows.Forms.FormBorderStyle
    Private MySize As System.Drawing.Size

    ''' <summary>
    ''' Public setter for the period. It stores the strings without checking them, and the grid is
    ''' not reloaded until something calls UpdateGridData.
    ''' </summary>
    Public Sub SetDate(ByVal strStrDate As String, ByVal strEndDate As String)
        _startDate = strStrDate
        _endDate = strEndDate
    End Sub

    ''' <summary>
    ''' Lets another form set the refresh flag that the dialog callers here check after ShowDialog
    ''' returns.
    ''' </summary>
    Public Sub SetUpdateFlg(ByVal updateFlg As Boolean)
        _dataUpdateFlg = updateFlg
    End Sub

    ''' <summary>
    ''' Order matters. The master DAO must be loaded before QCInit, because the grid fill triggered
    ''' by the combo selections reads its first record, and the unit flag must be known before any
    ''' values are formatted.
    ''' </summary>
    Private Sub FrmQCMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me._DataInfPOCTMasterDao = New DataInfPOCTMasterDao()
            Me._DataInfPOCTMasterDao.load()


            Try
                Dim dao1 As DataMasterDao


                ' A failure reading the unit flag is not fatal: the catch leaves _UnitFlg empty,
                ' so values are shown converted.
                dao1 = New DataMasterDao()

                _UnitFlg = dao1.GetUnitFlg()

                dao1.Disconnect()

            Catch ex As Exception
                _UnitFlg = ""
            End Try

            ' Copies the current culture with a yyyy/MM/dd short date pattern and installs it on
            ' the UI thread, so short date formatting on this thread uses that pattern from here
            ' on.
            Dim newCulture As System.Globalization.CultureInfo
            newCulture = System.Globalization.CultureInfo.CreateSpecificCulture(System.Globalization.CultureInfo.CurrentCulture.Name)
            newCulture.DateTimeFormat.ShortDatePattern = "yyyy/MM/dd"
            System.Threading.Thread.CurrentThread.CurrentCulture = newCulture

            ' DisplayInit runs before QCInit, so the grid is sized and shown before the combo
            ' selections start filling it.
            DisplayInit()

            QCInit()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "FrmQCMain_Load", ErrorLevel.ErrorLevel1, "Quality control screen display error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Quality control screen display error" + ex.Message, Nothing)
        End Try
    End Sub

    Private Sub DisplayInit()
        Try
            ' Panel and grid are hidden while the window size changes and shown again at the end;
            ' if an exception occurs they stay hidden.
            Me.PnlHeader.Visible = False
            Me.GridQCData.Visible = False

            Dim db As QCDB = New QCDB()
            ' Mode 0 gives a fixed 1280 by 720 window; any other value maximizes it.
            Dim mode As Integer = db.GetDisplayMode()

            If 0 = mode Then
                Me.Width = 1280
                Me.Height = 720
            Else
                Me.WindowState = FormWindowState.Maximized
            End If

            ' Sizes come from the form size at this moment. For 1280 by 720 the grid is 1238 wide
            ' and 582 high (720 - 115 - 23).
            Me.GridQCData.Width = Me.Width - 42                            ' ボタンの横幅 + グリッドの余白（左右分）
            Me.GridQCData.Height = Me.Height - 115 - 23                    ' ヘッダー　+ フッター + グリッドの余白（上下分）

            ' Buttons are placed from the right edge. At width 1280 the left positions are 855 for
            ' CSV and aggregate, 993 for graph and print, and 1127 for close, so each pair shares
            ' a left position.
            lblBtnCSV.Left = Me.Width - 425                               ' ボタン左位置
            lblBtnGraph.Left = Me.Width - 287                               ' ボタン左位置
            lblBtnClose.Left = Me.Width - 153                               ' ボタン左位置
            lblBtnPrint.Left = Me.Width - 287                               ' ボタン左位置
            lblBtnAggregateData.Left = Me.Width - 425                               ' ボタン左位置

            Me.PnlHeader.Visible = True
            Me.GridQCData.Visible = True

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "DisplayInit", ErrorLevel.ErrorLevel1, "Screen size initialization error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Screen size initialization error" + ex.Message, Nothing)
        End Try
    End Sub

    Public Function GetWindowsLocationX() As Single
        Return Me.Location.X
    End Function

    Public Function GetWindowsLocationY() As Single
        Return Me.Location.Y
    End Function

    ''' <summary>
    ''' Fills the lists and then selects the first period. That selection raises
    ''' CmbDispKikan_SelectedIndexChanged, which sets a one-month range and loads the grid.
    ''' </summary>
    Private Sub QCInit()
        Try
            ' The ward list must come first because UpdateSerialNoList asks GetByotoID for the
            ' selected ward.
            UpdateByotoList()
            UpdateSerialNoList()
            CmbDispKikan.Items.Clear()
            CmbDispKikan.Items.Add("1 month")
            CmbDispKikan.Items.Add("3 months")
            CmbDispKikan.Items.Add("6 months")
            CmbDispKikan.Items.Add("User settings")
            CmbDispKikan.SelectedIndex = 0
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "QCInit", ErrorLevel.ErrorLevel1, "Quality control screen initialization error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Quality control screen initialization error" + ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the ward combo from QCDB.GetByotoInfo. With wards in use and at least one ward, the
    ''' items are the ward names followed by NO_ENTRY_DATA and ALL_DATA. With no wards there is only
    ''' NO_ENTRY_DATA, and with wards off there is a single placeholder. Setting SelectedIndex
    ''' raises CmbByoto_SelectedIndexChanged, which rebuilds the serial list and reloads the grid.
    ''' </summary>
    Private Sub UpdateByotoList()
        Try
            Dim db As New QCDB

            ' A new ByotoInfo is created on every call, so the previous list is dropped even when
            ' the query fails.
            _byotoInfo = New QCDB.ByotoInfo
            Dim ret As Integer = db.GetByotoInfo(_byotoInfo)

            If ret = QCDB.DB_RET_ERR Then
                LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when obtaining ward information." + QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "UpdateByotoList", ErrorLevel.ErrorLevel1, "Error occurred when obtaining ward information." + QCDB.Message())
                Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining ward information." + QCDB.Message(), Nothing)
                Exit Sub
            End If

            Me.CmbByoto.Items.Clear()

            If Me._byotoInfo.UseKbn = "1" Then

                If _byotoInfo.ByotoList.Count > 0 Then

                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        Me.CmbByoto.Items.Add(CType(_byotoInfo.ByotoList.Item(i), QCDB.ByotoListInfo).ByotoName)

                        '病棟が設定されている場合
                        If _byotoInfo.UseKbn = "1" Then
                            ' Preselects the ward whose name equals the configured ByotoName. If
                            ' several names match, the last match wins because the loop keeps
                            ' going.
                            If Me._byotoInfo.ByotoName.Equals(CType(_byotoInfo.ByotoList.Item(i), QCDB.ByotoListInfo).ByotoName) Then
                                Me.CmbByoto.SelectedIndex = i
                            End If
                        End If

                    Next i

                    Me.CmbByoto.Items.Add(NO_ENTRY_DATA)
                    Me.CmbByoto.Items.Add(ALL_DATA)

                    ' An empty configured ward name selects ALL_DATA. With three wards the names
                    ' sit at indices 0-2, NO_ENTRY_DATA at 3 and ALL_DATA at 4, and Count + 1 = 4.
                    ' A non-empty name that matches no ward leaves nothing selected.
                    If Me._byotoInfo.ByotoName.Equals("") Then
                        Me.CmbByoto.SelectedIndex = _byotoInfo.ByotoList.Count + 1
                    End If
                Else
                    Me.CmbByoto.Items.Add(NO_ENTRY_DATA)
                    Me.CmbByoto.SelectedIndex = 0
                End If
            Else

                ' Wards off: this placeholder is the only item, and GetByotoID ignores the text
                ' and returns BYOTO_ID_OFF.
                Me.CmbByoto.Items.Add("Ward settings are OFF")
                Me.CmbByoto.SelectedIndex = 0

            End If

        Catch ex As Exception
            ' Unlike the DB error path, an exception here is only logged; no message box is shown.
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "UpdateByotoList", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the meter combo for the selected ward: a "Show all" entry at index 0, then the
    ''' entries QCDB returns, then index 0 is selected. Index 0 always means no serial filter, which
    ''' is why callers test SelectedIndex &gt; 0 before parsing a serial number.
    ''' </summary>
    Private Sub UpdateSerialNoList()
        Try
            Dim serialNoList As New ArrayList
            Dim db As New QCDB
            Dim byotoId As String = ""

            byotoId = GetByotoID()

            Dim ret As Integer = db.GetSerialNoList(byotoId, serialNoList)

            If ret = QCDB.DB_RET_ERR Then
                LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when obtaining serial No list." + QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "UpdateSerialNoList", ErrorLevel.ErrorLevel1, "Error occurred when obtaining serial No list." + QCDB.Message())
                Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining serial No list." + QCDB.Message(), Nothing)
                Exit Sub
            End If

            Me.CmbSerialNo.Items.Clear()
            Me.CmbSerialNo.Items.Add("Show all")

            If serialNoList.Count > 0 Then

                For i As Integer = 0 To serialNoList.Count - 1

                    Me.CmbSerialNo.Items.Add(serialNoList.Item(i))

                Next
            End If
            ' Setting index 0 raises CmbSerialNo_SelectedIndexChanged whenever it changes the
            ' selection, and that handler reloads the grid. The ward handler then also calls
            ' UpdateGridData itself.
            Me.CmbSerialNo.SelectedIndex = 0

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "UpdateSerialNoList", ErrorLevel.ErrorLevel1, "Serial No list update error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Serial No list update error" + ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads GridQCData from QCDB.GetQCDataList for the current serial filter, ward ID and
    ''' _startDate/_endDate, then writes the period text and the pass and NG counts. Rows are
    ''' cleared before the query, so on a DB error the grid stays empty while the counters keep
    ''' their previous values.
    ''' </summary>
    Private Sub UpdateGridData()
        Try
            Dim ret As Boolean
            Dim dtset As New DataSet
            Dim db As New QCDB
            Dim iPassCnt As Integer = 0
            Dim iNGCnt As Integer = 0
            Dim byotoId As String = ""
            Dim serialNo As String = ""

            ret = False

            If Me.CmbSerialNo.SelectedIndex > 0 Then
                serialNo = GetSerialNo()
            Else
                serialNo = ""
            End If

            ' The graph is enabled only when the meter list holds more than the "Show all" entry,
            ' whether or not a meter is selected.
            If Me.CmbSerialNo.Items.Count > 1 Then
                Me.BtnQCGraph.Enabled = True
                lblBtnGraph.Enabled = True
            Else
                Me.BtnQCGraph.Enabled = False
                lblBtnGraph.Enabled = False
            End If

            Me.GridQCData.Rows.Clear()

            byotoId = GetByotoID()

            ' i first holds the QCDB status and is then reused as the row index. The empty sort
            ' argument leaves ordering to QCDB.
            Dim i As Integer = db.GetQCDataList(serialNo, byotoId, _startDate, _endDate, dtset, "")

            If i = QCDB.DB_RET_ERR Then
                LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when obtaining quality control data." + QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "UpdateGridData", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." + QCDB.Message())
                Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." + QCDB.Message(), Nothing)
                Exit Sub
            End If

            For i = 0 To dtset.Tables(0).Rows.Count - 1

                Dim row As New DataGridViewRow
                Dim pInfo As New QCDB.QCDataInfo

                ' pInfo is filled from the data row by QCDB, and the cell values below are taken
                ' from it rather than from the DataSet columns directly.
                db.SetQCDataInfo(dtset.Tables(0).Rows(i), pInfo)

                row.CreateCells(Me.GridQCData)

                With row
                    ' Cell 0 holds the record key that the Delete and Detail actions read back
                    ' later.
                    .Cells(0).Value = pInfo.Key
                    .Cells(2).Value = pInfo.SerialNo

                    ' The ward column uses the POCT master setting rather than _byotoInfo. With
                    ' the setting on, an empty ward name is shown as NO_ENTRY_DATA.
                    If Me._DataInfPOCTMasterDao.GetRecord(0).ByotoUseKbn = "1" Then
                        If pInfo.ByotoName = String.Empty Then
                            .Cells(1).Value = NO_ENTRY_DATA
                        Else
                            .Cells(1).Value = pInfo.ByotoName
                        End If
                    Else
                        .Cells(1).Value = "Ward settings are OFF"
                    End If

                    .Cells(3).Value = pInfo.MachineName
                    ' The date is shown with its weekday from QCCommon.GetYoubiString appended in
                    ' parentheses.
                    .Cells(4).Value = pInfo.MeasDayConv + " (" + QCCommon.GetYoubiString(pInfo.MeasDayConv) + ")"
                    .Cells(5).Value = pInfo.MeasTimeConv
                    If Me._UnitFlg = "1" Then
                        .Cells(6).Value = pInfo.MeasValue
                    Else
                        .Cells(6).Value = Common.MathCalc.GetTransValuemmolDisp(pInfo.MeasValue)
                    End If

                    .Cells(7).Value = pInfo.QCPassName
                    .Cells(8).Value = pInfo.ReagentTypeName
                    .Cells(9).Value = pInfo.MeasUserID
                    .Cells(10).Value = pInfo.MeasUserName
                    .Cells(11).Value = "Detail"
                    .Cells(12).Value = "Delete"

                    ' QCPass 1 is NG. The judgement cell turns red and bold, and ret marks the row
                    ' for a pink background once it has been added; any other value keeps black
                    ' text.
                    If pInfo.QCPass = 1 Then
                        .Cells(7).Style.ForeColor = Color.Red
                        .Cells(7).Style.Font = New Font(Me.GridQCData.Font, Me.GridQCData.Font.Style Or FontStyle.Bold)
                        ret = True
                    Else
                        .Cells(7).Style.ForeColor = Color.Black
                        ret = False
                    End If

                End With

                ' Only 0 and 1 are counted, so a row with any other QCPass value appears in
                ' neither total.
                If pInfo.QCPass = 0 Then 'OK
                    iPassCnt = iPassCnt + 1
                ElseIf pInfo.QCPass = 1 Then 'NG
                    iNGCnt = iNGCnt + 1
                End If

                Me.GridQCData.Rows.Add(row)

                If ret = True Then
                    ' Rows(i) is the row just added: the grid was cleared above and one row is
                    ' added per data row, so grid and data indices stay equal.
                    Me.GridQCData.Rows(i).DefaultCellStyle.BackColor = Color.Pink
                End If

            Next

            ' The period text is built from the stored yyyyMMdd strings, not from the rows, so it
            ' is shown even when no rows match.
            Me.TxtDispKikan.Text = "( " + QCCommon.DateConvert(Me._startDate, True) + " ～ " + QCCommon.DateConvert(Me._endDate, True) + " )"
            Me.TxtPassNum.Text = iPassCnt
            Me.TxtNGNum.Text = iNGCnt


        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "UpdateGridData", ErrorLevel.ErrorLevel1, "Quality control data error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Quality control data error" + ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The serial list depends on the ward, so it is rebuilt before the grid reload.
    ''' </summary>
    Private Sub CmbByoto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbByoto.SelectedIndexChanged
        UpdateSerialNoList()
        UpdateGridData()
    End Sub

    Private Sub CmbSerialNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbSerialNo.SelectedIndexChanged
        UpdateGridData()
    End Sub

    ''' <summary>
    ''' Turns the selected period into dates. Fixed periods compute them from today. "User settings"
    ''' opens FrmQCDateSelect with the current range, and the grid reloads only if _dataUpdateFlg
    ''' was set true while that dialog was open.
    ''' </summary>
    Private Sub CmbDispKikan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDispKikan.SelectedIndexChanged
        Try
            Dim month As Integer

            month = GetDispMonth()

            If month = -1 Then

                _dataUpdateFlg = False
                FrmQCDateSelect.SetDate(_startDate, _endDate)
                FrmQCDateSelect.ShowDialog()
                ' When the range dialog is cancelled, the old dates and grid stay, although the
                ' combo now shows "User settings".
                If _dataUpdateFlg = False Then
                    Exit Sub
                End If

            Else

                ' The start is today minus the chosen months plus one day, so the range covers
                ' that many months ending today. With one month on the 15th, the start is the 16th
                ' of the previous month.
                _startDate = (DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Month, -1 * month, Now))).ToString("yyyyMMdd")
                _endDate = Now.ToString("yyyyMMdd")

            End If

            UpdateGridData()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "CmbDispKikan_SelectedIndexChanged", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the ward ID, the ward combo text, the full meter combo text and the current range to
    ''' the default FrmQCGraph instance and shows it modally.
    ''' </summary>
    Private Sub BtnQCGraph_Click(sender As Object, e As EventArgs) Handles BtnQCGraph.Click
        Try

            Dim byotoId As Integer = Me.GetByotoID()
            Dim byotoName As String
            Dim meter As String

            Try
                ' Reading the selected ward text throws when nothing is selected (index -1); the
                ' name then falls back to empty.
                byotoName = Me.CmbByoto.Items.Item(Me.CmbByoto.SelectedIndex).ToString
            Catch ex As Exception
                byotoName = ""
            End Try

            If Me.CmbSerialNo.SelectedIndex > 0 Then
                meter = Me.CmbSerialNo.Items.Item(Me.CmbSerialNo.SelectedIndex).ToString
            Else
                meter = ""
            End If


            Dim month As Integer

            month = GetDispMonth()

            FrmQCGraph.SetGraphData(byotoId, byotoName, meter, _startDate, _endDate)
            FrmQCGraph.ShowDialog()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "BtnQCGraph_Click", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles clicks on the Delete and Detail columns, identified by column Name. Both act on the
    ''' key in cell 0 of CurrentRow rather than of e.RowIndex, relying on the click having made that
    ''' row current.
    ''' </summary>
    Private Sub GridQCData_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridQCData.CellContentClick

        Try
            Dim qcDataGrid As DataGridView
            Dim index As Integer

            qcDataGrid = DirectCast(sender, DataGridView)

            index = e.RowIndex

            If qcDataGrid.Columns(e.ColumnIndex).Name = "ColDelete" Then

                If MessageBox.Show("Are you sure to delete this data?", "Check delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    ' The key is split on commas into measurement day, serial number and ward ID,
                    ' in that order. A key with fewer than three parts throws, and the exception
                    ' is only logged.
                    Dim value As String = qcDataGrid.CurrentRow.Cells(0).Value

                    Dim measDay As String = value.Split(","c)(0)
                    Dim serialNo As String = value.Split(","c)(1)
                    Dim byotoId As String = value.Split(","c)(2)

                    Dim db As New QCDB
                    Dim ret As Integer

                    ret = db.DeleteQCData(measDay, serialNo, byotoId)

                    If ret = QCDB.DB_RET_ERR Then
                        LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when deleting data." + QCDB.Message())
                        QCCommon.OutputLog(CLASS_NAME, "GridQCData_CellContentClick", ErrorLevel.ErrorLevel1, "Error occurred when deleting data." + QCDB.Message())
                        Common.MSGB.ShowErrorMSGBox("Error occurred when deleting data." + QCDB.Message(), Nothing)
                        Exit Sub
                    End If

                    ' The grid reloads before the success message, so the deleted row is already
                    ' gone when the message appears.
                    UpdateGridData()

                    Common.MSGB.ShowInfoMSGBox("Data is deleted.")

                End If

            ElseIf qcDataGrid.Columns(e.ColumnIndex).Name = "ColInfo" Then

                Dim value As String = qcDataGrid.CurrentRow.Cells(0).Value

                ' The flag is cleared first so that only a change made during FrmQCInfo triggers
                ' the reload.
                Me._dataUpdateFlg = False
                FrmQCInfo.SetDataKey(value, Me._UnitFlg)
                FrmQCInfo.ShowDialog()
                If _dataUpdateFlg = True Then
                    UpdateGridData()
                End If

            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GridQCData_CellContentClick", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking any data cell opens the same detail dialog as the Detail column; header
    ''' double-clicks (row -1) are ignored.
    ''' </summary>
    Private Sub GridQCData_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridQCData.CellDoubleClick
        Try
            Dim qcDataGrid As DataGridView
            Dim index As Integer

            qcDataGrid = DirectCast(sender, DataGridView)

            index = e.RowIndex

            If index >= 0 Then

                Dim value As String = qcDataGrid.CurrentRow.Cells(0).Value

                Me._dataUpdateFlg = False
                FrmQCInfo.SetDataKey(value, Me._UnitFlg)
                FrmQCInfo.ShowDialog()
                If _dataUpdateFlg = True Then
                    UpdateGridData()
                End If

            End If


        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GridQCData_CellDoubleClick", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the period combo index to months: 0 gives 1, 1 gives 3 and 2 gives 6. Index 3, no
    ''' selection (-1) or any other index gives -1, which callers treat as a user-defined range.
    ''' </summary>
    Private Function GetDispMonth() As Integer
        Select Case Me.CmbDispKikan.SelectedIndex

            '直近１ヶ月が選択された
            Case 0
                Return 1

                '直近３ヶ月が選択された
            Case 1
                Return 3

                '直近６ヶ月が選択された
            Case 2
                Return 6

                'ユーザー設定が選択された
            Case 3
                Return -1

            Case Else
                Return -1

        End Select
    End Function

    ''' <summary>
    ''' Ward value for the print rows. The special entries are matched by combo text and sent as
    ''' "ALL" or "UN"; anything else goes through GetByotoID.
    ''' </summary>
    Private Function GetSetByotoId() As String
        Dim strByotoText As String = Me.CmbByoto.Text

        If strByotoText = ALL_DATA Then
            ' 全てが選択されていた場合
            Return "ALL"
        ElseIf strByotoText = NO_ENTRY_DATA Then
            ' 未登録が選択されていた場合
            Return "UN"
        Else
            ' 通常
            Return GetByotoID()
        End If
    End Function

    ''' <summary>
    ''' Meter value for the print rows: "ALL" for the "Show all" entry, the parsed serial number for
    ''' any later entry, and empty when nothing is selected.
    ''' </summary>
    Private Function GetSetMeter() As String
        Dim item As Object = Me.CmbSerialNo.SelectedItem

        If item = "Show all" Then
            ' 全てが選択されていた場合
            Return "ALL"
        ElseIf Me.CmbSerialNo.SelectedIndex > 0 Then
            ' 通常
            Return GetSerialNo()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' F5 refreshes only the meter list. Its reset to "Show all" can in turn reload the grid
    ''' through the serial combo handler.
    ''' </summary>
    Private Sub FrmQCMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.F5
                ' 最新の情報に更新
                UpdateSerialNoList()
        End Select
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The label buttons share one pattern: the pressed image on MouseDown, the hover image on
    ''' MouseEnter, and the normal image on MouseLeave and MouseUp.
    ''' </summary>
    Private Sub lblBtnCSV_MouseDown(sender As Object, e As MouseEventArgs) Handles lblBtnCSV.MouseDown
        lblBtnCSV.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnCSV_MouseEnter(sender As Object, e As EventArgs) Handles lblBtnCSV.MouseEnter
        lblBtnCSV.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnCSV_MouseLeave(sender As Object, e As EventArgs) Handles lblBtnCSV.MouseLeave
        lblBtnCSV.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' The action runs only if the pointer is still over the label on release, so dragging off the
    ''' label cancels the click.
    ''' </summary>
    Private Sub lblBtnCSV_MouseUp(sender As Object, e As MouseEventArgs) Handles lblBtnCSV.MouseUp
        lblBtnCSV.Image = My.Resources.btnNormal

        If lblBtnCSV.ClientRectangle.Contains(lblBtnCSV.PointToClient(Cursor.Position)) Then
            OpenOutputCsvDialog()
        End If
    End Sub

    ''' <summary>
    ''' Graph label images change only while the meter list has entries beyond "Show all", matching
    ''' the enabled state set in UpdateGridData.
    ''' </summary>
    Private Sub lblBtnGraph_MouseDown(sender As Object, e As MouseEventArgs) Handles lblBtnGraph.MouseDown
        If Me.CmbSerialNo.Items.Count > 1 Then
            lblBtnGraph.Image = My.Resources.btnPress
        End If
    End Sub

    Private Sub lblBtnGraph_MouseEnter(sender As Object, e As EventArgs) Handles lblBtnGraph.MouseEnter
        If Me.CmbSerialNo.Items.Count > 1 Then
            lblBtnGraph.Image = My.Resources.btnOn
        End If
    End Sub

    Private Sub lblBtnGraph_MouseLeave(sender As Object, e As EventArgs) Handles lblBtnGraph.MouseLeave
        If Me.CmbSerialNo.Items.Count > 1 Then
            lblBtnGraph.Image = My.Resources.btnNormal
        End If
    End Sub

    ''' <summary>
    ''' Collects the same values as BtnQCGraph_Click, but shows a new FrmQCGraph owned by this form
    ''' and disposes it after it closes, so that instance holds nothing between openings.
    ''' </summary>
    Private Sub lblBtnGraph_MouseUp(sender As Object, e As MouseEventArgs) Handles lblBtnGraph.MouseUp
        Try
            lblBtnGraph.Image = My.Resources.btnNormal
            ' The release is ignored when the meter list holds only "Show all", even though the
            ' image was reset above.
            If Me.CmbSerialNo.Items.Count > 1 Then
                If lblBtnGraph.ClientRectangle.Contains(lblBtnGraph.PointToClient(Cursor.Position)) Then

                    Dim byotoId As String = Me.GetByotoID()
                    Dim byotoName As String
                    Dim meter As String


                    Try
                        byotoName = Me.CmbByoto.Items.Item(Me.CmbByoto.SelectedIndex).ToString
                    Catch ex As Exception
                        byotoName = ""
                    End Try

                    If Me.CmbSerialNo.SelectedIndex > 0 Then
                        meter = Me.CmbSerialNo.Items.Item(Me.CmbSerialNo.SelectedIndex).ToString
                    Else
                        meter = ""
                    End If

                    Dim month As Integer

                    month = GetDispMonth()

                    Dim fmQCGraph As New FrmQCGraph

                    fmQCGraph.SetGraphData(byotoId, byotoName, meter, _startDate, _endDate)
                    fmQCGraph.ShowDialog(Me)
                    fmQCGraph.Dispose()
                End If
            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "PicBtnGraph_MouseUp", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    Private Sub lblBtnPrint_MouseDown(sender As Object, e As MouseEventArgs) Handles lblBtnPrint.MouseDown
        lblBtnPrint.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnPrint_MouseEnter(sender As Object, e As EventArgs) Handles lblBtnPrint.MouseEnter
        lblBtnPrint.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnPrint_MouseLeave(sender As Object, e As EventArgs) Handles lblBtnPrint.MouseLeave
        lblBtnPrint.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnPrint_MouseUp(sender As Object, e As MouseEventArgs) Handles lblBtnPrint.MouseUp
        lblBtnPrint.Image = My.Resources.btnNormal

        If lblBtnPrint.ClientRectangle.Contains(lblBtnPrint.PointToClient(Cursor.Position)) Then
            Printout()
        End If
    End Sub

    Private Sub lblBtnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles lblBtnClose.MouseDown
        lblBtnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnClose_MouseEnter(sender As Object, e As EventArgs) Handles lblBtnClose.MouseEnter
        lblBtnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnClose_MouseLeave(sender As Object, e As EventArgs) Handles lblBtnClose.MouseLeave
        lblBtnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnClose_MouseUp(sender As Object, e As MouseEventArgs) Handles lblBtnClose.MouseUp
        lblBtnClose.Image = My.Resources.btnNormal

        If lblBtnClose.ClientRectangle.Contains(lblBtnClose.PointToClient(Cursor.Position)) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The serial number is the text before the first space of the selected meter entry, so an
    ''' entry "A1 B" gives "A1". With no space, IndexOf returns -1, Substring throws, and the catch
    ''' returns an empty string, which callers pass on just like the no-filter case.
    ''' </summary>
    Private Function GetSerialNo() As String
        Try

            Dim str As String = Me.CmbSerialNo.Items.Item(Me.CmbSerialNo.SelectedIndex).ToString

            Return str.Substring(0, str.IndexOf(" "))

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetSerialNo", ErrorLevel.ErrorLevel1, ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the ward combo selection to an ID. With wards in use, a ward name is looked up in
    ''' _byotoInfo.ByotoList and the first matching name wins, while NO_ENTRY_DATA and ALL_DATA map
    ''' to BYOTO_ID_UNSET and BYOTO_ID_ALL. With wards off, the text is not read and BYOTO_ID_OFF is
    ''' returned.
    ''' </summary>
    Private Function GetByotoID() As String
        Try
            Dim byotoId As String = ""
            Dim strByotoText As String = ""

            If Me._byotoInfo.UseKbn = "1" Then

                strByotoText = Me.CmbByoto.Items.Item(Me.CmbByoto.SelectedIndex).ToString + ""

                If Not strByotoText.Equals(NO_ENTRY_DATA) And Not strByotoText.Equals(ALL_DATA) Then

                    ' A name missing from the list leaves byotoId empty, so an empty string is
                    ' returned.
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1

                        If strByotoText.Equals(CType(_byotoInfo.ByotoList.Item(i), QCDB.ByotoListInfo).ByotoName) Then
                            byotoId = CType(_byotoInfo.ByotoList.Item(i), QCDB.ByotoListInfo).ByotoID
                            Exit For
                        End If
                    Next
                Else
                    If strByotoText.Equals(NO_ENTRY_DATA) Then
                        byotoId = QCConstants.BYOTO_ID_UNSET
                    Else
                        byotoId = QCConstants.BYOTO_ID_ALL
                    End If
                End If
            Else
                byotoId = QCConstants.BYOTO_ID_OFF
            End If

            Return byotoId

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetByotoID", ErrorLevel.ErrorLevel1, ex.Message)
            ' Any exception, such as no selection or _byotoInfo not yet loaded, is answered with
            ' the wards-off ID.
            Return QCConstants.BYOTO_ID_OFF
        End Try
    End Function

    ''' <summary>
    ''' Stages the current filter's data in the report table and launches PrintMng.exe on it. After
    ''' FrmSubQCPrintSort returns Yes, the data is re-queried with the sort from
    ''' My.Settings.QC_PRINT_SORT_DIV. Every row is inserted under one group sequence with DataSeq
    ''' counting from 0, and that sequence is passed to the print program. The outer Finally
    ''' restores the cursor on every exit path.
    ''' </summary>
    Private Sub Printout()

        Try

            Dim dao001 As DataQcRpt001Dao
            Dim db As QCDB
            Dim ret As Integer
            Dim byotoId As String
            Dim meter As String
            Dim grpSeq As Integer
            Dim dataSeq As Integer
            Dim dtSet As DataSet
            Dim bean As DataQcRpt001Dao.DataQcRpt001
            Dim i As Integer
            Dim row As DataGridViewRow
            Dim pInfo As QCDB.QCDataInfo

            Try

                db = New QCDB
                dtSet = New DataSet
                byotoId = ""
                dao001 = New DataQcRpt001Dao

                '1行以上無い場合、印刷フォームを表示しない
                If Me.GridQCData.Rows.Count = 0 Then
                    Common.MSGB.ShowInfoMSGBox("Print material does not exist.")
                    Exit Sub
                End If

                ' Any result other than Yes from the sort dialog cancels printing before anything
                ' is written.
                If FrmSubQCPrintSort.ShowDialog() <> Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If

                If Me.CmbSerialNo.SelectedIndex > 0 Then
                    meter = GetSerialNo()
                Else
                    meter = ""
                End If

                byotoId = GetByotoID()

                ' Unlike the grid query, this one passes the print sort setting, so printed rows
                ' can come out in a different order from the grid.
                ret = db.GetQCDataList(meter, byotoId, Me._startDate, Me._endDate, dtSet, My.Settings.QC_PRINT_SORT_DIV)

                If ret = QCDB.DB_RET_ERR Then
                    LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when obtaining quality control data." + QCDB.Message())
                    QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." + QCDB.Message())
                    Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." + QCDB.Message(), Nothing)
                    Exit Sub
                End If

                '1件もデータが無い場合、印刷フォームを表示しない
                If dtSet.Tables(0).Rows.Count = 0 Then
                    Common.MSGB.ShowInfoMSGBox("Print material does not exist.")
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor()

                ' One group sequence from the DAO is stamped on every row of this print job, and
                ' the same number goes to PrintMng.exe as an argument.
                grpSeq = dao001.GetMaxGroupSeqby()

                dataSeq = 0

                For i = 0 To dtSet.Tables(0).Rows.Count - 1

                    pInfo = Nothing
                    ' pInfo is reset on each pass, so each row's values come only from this data
                    ' row.
                    db.SetQCDataInfo(dtSet.Tables(0).Rows(i), pInfo)

                    bean = New DataQcRpt001Dao.DataQcRpt001

                    If i < Me.GridQCData.Rows.Count Then row = Me.GridQCData.Rows.Item(i)

                    ' The filter settings (ward, period, meter and dates) are repeated on every
                    ' row alongside the measurement fields, and TermId records this machine's
                    ' name.
                    bean.TermId = Environment.MachineName
                    bean.GroupSeq = grpSeq
                    bean.DataSeq = dataSeq
                    bean.SetByotoId = GetSetByotoId()

                    '直近ユーザー設定が選択された場合
                    If GetDispMonth() = -1 Then
                        ' User-defined ranges are stored as term 99; fixed periods store their
                        ' month count, for example 3 for the three-month choice.
                        bean.SetTerm = 99
                    Else
                        bean.SetTerm = GetDispMonth()
                    End If

                    bean.StartDate = _startDate
                    bean.EndDate = _endDate
                    bean.SetMeter = GetSetMeter()
                    bean.ByotoId = pInfo.ByotoId
                    bean.SerialNo = pInfo.SerialNo
                    bean.MeasUserid = pInfo.MeasUserID
                    bean.MeasDay = pInfo.MeasDay
                    bean.MeasTime = pInfo.MeasTime
                    bean.MeasValue = pInfo.MeasValue
                    bean.QcPass = pInfo.QCPass
                    bean.ContMark = pInfo.ContMark
                    bean.TempErrMark = pInfo.TempErrMark
                    bean.HlFlg = pInfo.HiLoFlg
                    bean.SensorLotno = pInfo.SensorLotNo
                    bean.ReagentLotno = pInfo.ReagentLotNo
                    bean.QcMeasSeq = pInfo.QCMeasSeq
                    bean.ReagentType = pInfo.ReagentType
                    bean.UpperLimit = pInfo.UpperLimit
                    bean.LowerLimit = pInfo.LowerLimit
                    ' Expiry dates go through Common.Text.GetDateYMD here, whereas the CSV output
                    ' writes them unconverted.
                    bean.RegentExpryDate = Common.Text.GetDateYMD(pInfo.ReagentExpiryDate)
                    bean.SensorExpryDate = Common.Text.GetDateYMD(pInfo.SensorExpiryDate)

                    row = Nothing

                    dataSeq = dataSeq + 1

                    dao001.Insert(bean)

                Next

                ' Pauses two seconds on the UI thread, with the wait cursor still showing, after
                ' the inserts and before the print program is looked for and started.
                Thread.Sleep(2000)

                Me.Cursor = Cursors.Default()

                Dim strFileName As String
                strFileName = "PrintMng.exe"
                ' If PrintMng.exe is not in the application directory, a warning is shown and
                ' printing stops; the rows inserted above stay in the table.
                If File.Exists(System.AppDomain.CurrentDomain.BaseDirectory + strFileName) = False Then
                    ' 印刷アプリケーション無し
                    QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, _
                                       System.AppDomain.CurrentDomain.BaseDirectory + strFileName + _
                                       " does not exist.")
                    Common.MSGB.ShowWarningMSGBox(System.AppDomain.CurrentDomain.BaseDirectory + _
                                                  strFileName + " does not exist.", Nothing)
                    Exit Sub

                End If
                ' The form is shrunk to zero, made borderless and hidden while the print program
                ' runs; p_Exited brings back the saved size and style.
                MySize = Me.Size
                Me.Size = New Size(0, 0)
                MyFormBorderStyle = Me.FormBorderStyle
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                Me.Visible = False
                Dim p As New Process()
                p.StartInfo.FileName = System.AppDomain.CurrentDomain.BaseDirectory + strFileName
                p.StartInfo.UseShellExecute = True
                ' The arguments are "P", the group sequence and "R003", separated by spaces.
                p.StartInfo.Arguments = "P " + grpSeq.ToString + " R003"
                ' SynchronizingObject makes Exited run on this form's thread, so p_Exited can
                ' touch the form. EnableRaisingEvents must be true for Exited to fire at all.
                p.SynchronizingObject = Me
                AddHandler p.Exited, AddressOf p_Exited
                p.EnableRaisingEvents = True
                p.Start()

                ' Start does not wait for the print program. The DAO is disconnected right away,
                ' and the form stays hidden until Exited.
                dao001.Disconnect()

            Catch ex As Exception
                LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
                QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, "Print error" + ex.Message)
                Common.MSGB.ShowErrorMSGBox("Print error" + ex.Message, Nothing)

            End Try

        Finally
            Me.Cursor = Cursors.Default()
        End Try
    End Sub
    ''' <summary>
    ''' Restores the border style and size saved in Printout and shows the form again.
    ''' </summary>
    Private Sub p_Exited(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.FormBorderStyle = MyFormBorderStyle
            Me.Size = MySize
            Me.Visible = True
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "p_Exited", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a CSV path, with QCDATA_ plus a yyyyMMddHHmmss timestamp as the default name, and
    ''' writes the file only on OK. The grid row count is just a quick check; OutputCsv queries the
    ''' data again.
    ''' </summary>
    Private Sub OpenOutputCsvDialog()

        Try
            If Me.GridQCData.Rows.Count = 0 Then
                Common.MSGB.ShowInfoMSGBox("CSV output does not exist. ")
                Exit Sub
            End If

            Dim dialog As New SaveFileDialog

            With dialog
                .Filter = "CSV Files(*.CSV)|*.CSV"                          ' ファイル設定
                .Title = "Save with a name. "                                ' ファイルタイトル
                .FileName = "QCDATA_" + Now.ToString("yyyyMMddHHmmss") + ".csv" ' ファイル初期値

                ' ダイアログを表示して、OK が押下された場合（ユーザーがOKをクリックした場合）
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' CSVファイルを出力する
                    If OutputCsv(.FileName) = True Then
                        Common.MSGB.ShowInfoMSGBox("CSV output is completed.")
                    End If
                End If
            End With

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "OpenOutputCsvDialog", ErrorLevel.ErrorLevel1, "CSV output error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("CSV output error" + ex.Message, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the current filter's data as CSV: a header line of 20 quoted column titles, then one
    ''' line per row with 20 quoted values in the same order. It returns True only after the file is
    ''' written and closed. A DB error, no data or an exception returns False after a message, so
    ''' the caller shows its completion message only on success.
    ''' </summary>
    Private Function OutputCsv(ByVal FileName As String) As Boolean
        Try
            Dim ret As Boolean
            Dim nRtn As Integer
            ret = False
            Dim dtset As New DataSet

            Dim db As New QCDB
            Dim strByotoId As String = ""
            Dim strSerialNo As String = ""

            ' Besides choosing the serial filter, this also updates the graph button's enabled
            ' state, following the same rule as UpdateGridData.
            If Me.CmbSerialNo.SelectedIndex > 0 Then
                strSerialNo = GetSerialNo()
                Me.BtnQCGraph.Enabled = True
                lblBtnGraph.Enabled = True
            Else
                strSerialNo = ""
                Me.BtnQCGraph.Enabled = (Me.CmbSerialNo.Items.Count > 1)
                lblBtnGraph.Enabled = (Me.CmbSerialNo.Items.Count > 1)
            End If

            strByotoId = GetByotoID()

            ' The data is read again from QCDB with an empty sort rather than copied from the
            ' grid, so the file reflects the database at export time.
            nRtn = db.GetQCDataList(strSerialNo, strByotoId, _startDate, _endDate, dtset, "")

            If nRtn = QCDB.DB_RET_ERR Then
                LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, "Error occurred when obtaining quality control data." + QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "OutputCsv", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." + QCDB.Message())
                Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." + QCDB.Message(), Nothing)
                Return ret
            End If

            ' With no rows, a message is shown and False is returned. No file is created because
            ' the writer is opened only after this check.
            If dtset.Tables(0).Rows.Count = 0 Then
                Common.MSGB.ShowInfoMSGBox("CSV output does not exist. ")
                Return ret
            End If

            ' Saving over an existing file replaces its content.
            Dim swCsv As New StreamWriter(FileName, False, Common.Csv.GetEncoding())
            ' Each field is wrapped in double quotes and the fields are joined with commas.
            Dim strBuf As String = String.Empty

            'ヘッダー出力
            '----------------------------------------
            strBuf += """Ward name"""
            strBuf += ",""Serial number"""
            strBuf += ",""Meter ID"""
            strBuf += ",""Measurement date"""
            strBuf += ",""Meas. time"""
            strBuf += ",""Meas. data"""
            strBuf += ",""Judgement (0: Good 1: NG) """
            strBuf += ",""Conc. level(1:Low 2:Normal 3:High)"""
            strBuf += ",""HCP ID"""
            strBuf += ",""HCP name"""
            strBuf += ",""Control (1 fixed)"""
            strBuf += ",""Delete (0 fixed)"""
            strBuf += ",""Temperature outside range (0: Normal, 1: Outside)"""
            strBuf += ",""Hi/Lo flag (0:Normal, 1:Hi, 2:Lo) """
            strBuf += ",""Sensor lot No"""
            strBuf += ",""Reagent lot No"""
            strBuf += ",""Control range upper limit"""
            strBuf += ",""Control range lower limit"""
            strBuf += ",""Reagent expiration date"""
            strBuf += ",""Sensor expiration date"""


            swCsv.WriteLine(strBuf)

            ' DATA出力
            '----------------------------------------------------
            For i As Integer = 0 To dtset.Tables(0).Rows.Count - 1

                strBuf = String.Empty

                Dim pInfo As New QCDB.QCDataInfo

                db.SetQCDataInfo(dtset.Tables(0).Rows(i), pInfo)

                ' The ward column follows the same rule as the grid: the POCT master setting
                ' first, then an empty name written as "Ward is not set".
                If Me._DataInfPOCTMasterDao.GetRecord(0).ByotoUseKbn = "1" Then
                    If pInfo.ByotoName = String.Empty Then
                        strBuf += """Ward is not set"""
                    Else
                        strBuf += """" + pInfo.ByotoName + """"
                    End If
                Else
                    strBuf += ("""Ward settings are OFF""")
                End If

                strBuf += (",""" + pInfo.SerialNo + """")
                strBuf += (",""" + pInfo.MachineName + """")
                strBuf += (",""" + pInfo.MeasDayConv + """")
                strBuf += (",""" + pInfo.MeasTimeConv + """")

                ' The measured value and, further down, both range limits use the same unit rule
                ' as the grid: raw when _UnitFlg is "1", otherwise converted.
                If Me._UnitFlg = "1" Then
                    strBuf += (",""" + CStr(pInfo.MeasValue) + """")
                Else
                    strBuf += (",""" + Common.MathCalc.GetTransValuemmolDisp(pInfo.MeasValue) + """")
                End If

                ' Judgement, concentration level, control, delete, temperature and Hi/Lo are
                ' written as their raw numeric codes, which the header titles spell out.
                strBuf += (",""" + CStr(pInfo.QCPass) + """")
                strBuf += (",""" & CStr(pInfo.ReagentType) & """")
                strBuf += (",""" + pInfo.MeasUserID + """")
                strBuf += (",""" + pInfo.MeasUserName + """")
                strBuf += (",""" & CStr(pInfo.ContMark) & """")
                strBuf += (",""" & CStr(pInfo.DelMark) & """")
                strBuf += (",""" & CStr(pInfo.TempErrMark) & """")
                strBuf += (",""" + CStr(pInfo.HiLoFlg) + """")
                strBuf += (",""" + pInfo.SensorLotNo + """")
                strBuf += (",""" + pInfo.ReagentLotNo + """")

                If Me._UnitFlg = "1" Then
                    strBuf += (",""" + pInfo.UpperLimit + """")
                    strBuf += (",""" + pInfo.LowerLimit + """")
                Else
                    strBuf += (",""" + Common.MathCalc.GetTransValuemmolDisp(pInfo.UpperLimit) + """")
                    strBuf += (",""" + Common.MathCalc.GetTransValuemmolDisp(pInfo.LowerLimit) + """")
                End If

                strBuf += (",""" & pInfo.ReagentExpiryDate & """")
                strBuf += (",""" & pInfo.SensorExpiryDate & """")

                swCsv.WriteLine(strBuf)
            Next

            ' Close flushes the writer, and ret becomes True only after that.
            swCsv.Close()
            ret = True

            Return ret

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "OutputCsv", ErrorLevel.ErrorLevel1, "CSV output error" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("CSV output error" + ex.Message, Nothing)
            Return False
        End Try
    End Function

    Private Sub btnCloseDummy_Click(sender As Object, e As EventArgs) Handles btnCloseDummy.Click
        Me.Close()
    End Sub

    Private Sub lblBtnAggregateData_MouseDown(sender As Object, e As MouseEventArgs) Handles lblBtnAggregateData.MouseDown
        lblBtnAggregateData.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnAggregateData_MouseEnter(sender As Object, e As EventArgs) Handles lblBtnAggregateData.MouseEnter
        lblBtnAggregateData.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnAggregateData_MouseLeave(sender As Object, e As EventArgs) Handles lblBtnAggregateData.MouseLeave
        lblBtnAggregateData.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnAggregateData_MouseUp(sender As Object, e As MouseEventArgs) Handles lblBtnAggregateData.MouseUp
        lblBtnAggregateData.Image = My.Resources.btnNormal

        If lblBtnAggregateData.ClientRectangle.Contains(lblBtnAggregateData.PointToClient(Cursor.Position)) Then
            AggregateDataDialog()
        End If
    End Sub
    ''' <summary>
    ''' Opens FrmQCAggregateData with the same ward and meter values as the graph, plus the period
    ''' combo index and unit flag. It is shown modally, owned by this form, and disposed afterwards.
    ''' </summary>
    Private Sub AggregateDataDialog()
        Try

            Dim byotoId As Integer = Me.GetByotoID()
            Dim byotoName As String
            Dim meter As String

            Try
                byotoName = Me.CmbByoto.Items.Item(Me.CmbByoto.SelectedIndex).ToString
            Catch ex As Exception
                byotoName = ""
            End Try

            If Me.CmbSerialNo.SelectedIndex > 0 Then
                meter = Me.CmbSerialNo.Items.Item(Me.CmbSerialNo.SelectedIndex).ToString
            Else
                meter = ""
            End If

            Dim month As Integer

            month = GetDispMonth()

            Dim fmQCAggregateData As New FrmQCAggregateData()

            fmQCAggregateData.SetGraphData(byotoId, byotoName, meter, _startDate, _endDate, Me.CmbDispKikan.SelectedIndex, Me._UnitFlg)
            fmQCAggregateData.ShowDialog(Me)
            fmQCAggregateData.Dispose()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(1, Me.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "AggregateDataDialog", ErrorLevel.ErrorLevel1, "Data summary error:" + ex.Message)
            Common.MSGB.ShowErrorMSGBox("Data summary error:" + ex.Message, Nothing)
        End Try
    End Sub
End Class
