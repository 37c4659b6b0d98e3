' Shows the meter list for the ward and machine-name filter the user picks: ward, machine name,
' serial number, entry date, the last user and patient master dates each meter holds, a sync
' status and a one-month count. Load does its steps in order. SetMasterUpdDate stores the master
' update dates, UpdateByotoList fills _byotoInfo and the ward combo, and GetMeterList reads both
' to build the grid. A failure in the first or the last step closes the form. Search rebuilds the
' grid. Print saves one report record per grid row under a new group number and starts
' PrintMng.exe, keeping the owner window hidden until that process exits.
Imports CALRITIX.Common
Imports System.IO
Imports System.Threading

Public Class FormSubMeterList

#Region "定数定義"
    '**************************************
    ' 定数定義
    '**************************************
    Private Const CLASS_NAME As String = "FormSubMeterList"
    ''' <summary>
    ''' Column positions in dgMeterList. GetMeterList and PrintOut address cells by the same literal
    ''' numbers 0 to 8, so moving a column means changing those literals as well.
    ''' </summary>
    Private Const ROW_IDX_METER_LIST_BYOTO_ID As Integer = 0
    Private Const ROW_IDX_METER_LIST_BYOTO_NAME As Integer = 1
    Private Const ROW_IDX_METER_LIST_MACHINE_NAME As Integer = 2
    Private Const ROW_IDX_METER_LIST_SERIAL_NO As Integer = 3
    Private Const ROW_IDX_METER_LIST_ENTRY_DATE As Integer = 4
    Private Const ROW_IDX_METER_LIST_USER_UP_DATE As Integer = 5
    Private Const ROW_IDX_METER_LIST_PATIENT_UP_DATE As Integer = 6
    Private Const ROW_IDX_METER_LIST_STATUS As Integer = 7
    Private Const ROW_IDX_METER_LIST_MONTH_COUNT As Integer = 8
#End Region

#Region "メンバー変数定義"
    '****************************************************************
    ' メンバー変数定義
    '****************************************************************
    Private mMasterUserUpDate As String = ""
    Private mMasterPatientUpDate As String = ""
    ''' <summary>
    ''' This is the fallback for any date that cannot be formatted or is not 14 characters. As a
    ''' master date it is not larger than any valid meter date, so that side counts as synced. As a
    ''' meter date it is smaller than any later master date, so that meter is checked.
    ''' </summary>
    Private Const DEFAULT_UP_DATE As String = "19000101000000"
    Private clsByoto As New MyByoto
    ''' <summary>
    ''' Holds the ward-usage flag UseKbn and the ward list. UpdateByotoList fills it, and
    ''' GetMeterList and GetByotoID read it.
    ''' </summary>
    Private _byotoInfo As MyByoto.ByotoInfo

    ''' <summary>
    ''' Saved by PrintOut before it minimises the form, and put back by p_Exited.
    ''' </summary>
    Private MyFormWindowState As FormWindowState
#End Region

    Private Sub FormSubMeterList_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Common.Process.PrintMngActivate()
    End Sub

    Private Sub FormSubMeterList_Disposed(sender As System.Object, e As System.EventArgs) Handles Me.Disposed
        Try
        Catch ex As Exception
            OutputLog(CLASS_NAME, "FormSubMeterList_Disposed", 1, "FormSubMeterList_Disposed Error:" & ex.Message)
            MsgBox("FormSubMeterList_Disposed Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub FormSubMeterList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor.Current = Cursors.WaitCursor
            ' 開始位置をメイン画面の起動時と同じにする
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(MainForm.GetWindowsLocationX(), MainForm.GetWindowsLocationY())

            ' The master dates must be stored before GetMeterList compares against them. The ward
            ' combo and _byotoInfo must be filled before GetMeterList reads SelectedValue and
            ' UseKbn.
            If Not SetMasterUpdDate() Then
                Me.Close()
                Return
            End If

            UpdateByotoList()

            If Not GetMeterList() Then
                Me.Close()
            End If
        Finally
            ' The Finally resets the cursor on every path, including the early Close.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Function SetMasterUpdDate() As Boolean
        Try
            Dim byoto As New MyByoto
            Dim reVal As New MyPUSetting

            ' Both fields are handed to GetMasterRenewInfDate. A result of -1 counts as failure
            ' and stops the load.
            Dim retVal As Integer = reVal.GetMasterRenewInfDate(mMasterUserUpDate, mMasterPatientUpDate)
            If retVal = -1 Then
                MsgBox("Error occurred when obtaining HCP/patient master update information." & vbCrLf & reVal.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                Return False
            End If

            ' If formatting throws, the label is blanked and the field falls back to the default
            ' date, so the comparisons in GetMeterList still get digits.
            Try
                LblMasterUserUpDate.Text = GetDateByDigit14(mMasterUserUpDate)
            Catch ex As Exception
                LblMasterUserUpDate.Text = ""
                mMasterUserUpDate = DEFAULT_UP_DATE
            End Try

            Try
                LblMasterPatientUpDate.Text = GetDateByDigit14(mMasterPatientUpDate)
            Catch ex As Exception
                LblMasterPatientUpDate.Text = ""
                mMasterPatientUpDate = DEFAULT_UP_DATE
            End Try

            ' Catches values that format without throwing but are not 14 characters long. The
            ' result is that both fields always hold 14 characters after a True return.
            If mMasterUserUpDate.Length <> 14 Then
                mMasterUserUpDate = DEFAULT_UP_DATE
            End If

            If mMasterPatientUpDate.Length <> 14 Then
                mMasterPatientUpDate = DEFAULT_UP_DATE
            End If

            Return True
        Catch ex As Exception
            OutputLog(CLASS_NAME, "SetMasterUpdDate", 1, "Unexpected error occurred when obtaining HCP/patient master update information." & ex.Message)
            MsgBox("Unexpected error occurred when obtaining HCP/patient master update information." & vbCrLf & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fetches meters from MyByoto.GetMeterByotoList using the combo and machine-name filters, then
    ''' fills one grid row per meter. A separate DB connection serves the per-serial month counts.
    ''' Returns False on any failure, and the caller decides whether the form closes.
    ''' </summary>
    Private Function GetMeterList() As Boolean
        Dim dbCom As DBCommon = Nothing

        Try
            Dim byoto As New MyByoto
            Dim meterLlist As New ArrayList
            Dim targetmTByotoId As String = ""
            Dim targetmTByotoName As String = ""
            ' These defaults (False, True) stay in force when a real ward ID is selected; only the
            ' sentinel IDs below change them.
            Dim nkMyByoto As Boolean = False
            Dim nkMyMachine As Boolean = True

            dbCom = New DBCommon
            dbCom.SetMdb("")
            dbCom.ConnectNew()

            Dim dataHinkai001Dao As New DataHinkaiDao(dbCom)

            Dim machineName As String
            Dim mTUserUpDate As String
            Dim mTPatientUpDate As String
            Dim checkStatus As Boolean
            Dim retVal As Integer

            targetmTByotoName = Me.cmbByoto.Text
            ' SelectedValue comes from the string column of the bound DataTable. VB converts "-1"
            ' and similar values to numbers for the comparisons below. The sentinels are -1 for
            ' "Ward is not set.", -2 for "Ward settings are OFF" and -9 for "All", and each of
            ' them clears the ward name sent as a filter.
            targetmTByotoId = Me.cmbByoto.SelectedValue
            If targetmTByotoId = -1 Then
                targetmTByotoName = String.Empty
                nkMyByoto = False
            ElseIf targetmTByotoId = -2 Then
                targetmTByotoName = String.Empty
                nkMyMachine = False
            ElseIf targetmTByotoId = -9 Then
                targetmTByotoName = String.Empty
                nkMyByoto = True
            End If

            machineName = Trim(txtMachineName.Text) & ""
            mTUserUpDate = ""
            mTPatientUpDate = ""
            retVal = byoto.GetMeterByotoList(targetmTByotoName, machineName, nkMyByoto, nkMyMachine, meterLlist)
            ' On -1 the grid is left untouched. At load this closes the form, while after Search
            ' the old rows stay on screen.
            If retVal = -1 Then
                MsgBox("Error occurred when obtaining meter information." & vbCrLf & byoto.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                dbCom.Disconnect()
                Return False
            End If
            ' Rows are cleared before the rebuild so that a search replaces the list rather than
            ' adding to it.
            dgMeterList.Rows.Clear()
            For i As Integer = 0 To meterLlist.Count - 1
                Dim row As New DataGridViewRow
                row.CreateCells(dgMeterList)
                With row
                    .Cells(0).Value = CType(meterLlist.Item(i), MyByoto.MeterInfo).ByotoID
                    .Cells(1).Value = CType(meterLlist.Item(i), MyByoto.MeterInfo).ByotoName

                    ' With ward use on, only rows whose ward ID is -1 get the "not set" text. With
                    ' ward use off, every row shows the OFF text whatever name the meter carries.
                    If _byotoInfo.UseKbn = "1" Then
                        If .Cells(0).Value = -1 Then
                            .Cells(1).Value = "Ward is not set."
                        End If
                    Else
                        .Cells(1).Value = "Ward settings are OFF"
                    End If

                    .Cells(2).Value = CType(meterLlist.Item(i), MyByoto.MeterInfo).MachineName
                    .Cells(3).Value = CType(meterLlist.Item(i), MyByoto.MeterInfo).SerialNo
                    Try
                        .Cells(4).Value = GetDateByDigit14(CType(meterLlist.Item(i), MyByoto.MeterInfo).EntryDate)
                    Catch ex As Exception
                        .Cells(4).Value = ""
                    End Try
                    ' mTUserUpDate is declared outside the loop, but both branches set it for
                    ' every row, so no value carries over from the previous meter.
                    Try
                        .Cells(5).Value = GetDateByDigit14(CType(meterLlist.Item(i), MyByoto.MeterInfo).UserUpDate)
                        mTUserUpDate = CType(meterLlist.Item(i), MyByoto.MeterInfo).UserUpDate
                    Catch ex As Exception
                        .Cells(5).Value = ""
                        mTUserUpDate = DEFAULT_UP_DATE
                    End Try
                    Try
                        .Cells(6).Value = GetDateByDigit14(CType(meterLlist.Item(i), MyByoto.MeterInfo).PatientUpDate)
                        mTPatientUpDate = CType(meterLlist.Item(i), MyByoto.MeterInfo).PatientUpDate
                    Catch ex As Exception
                        .Cells(6).Value = ""
                        mTPatientUpDate = DEFAULT_UP_DATE
                    End Try

                    ' A date that formats but has the wrong length is also replaced. This keeps
                    ' the CLng comparisons on two 14-digit values.
                    If mTUserUpDate.Length <> 14 Then
                        mTUserUpDate = DEFAULT_UP_DATE
                    End If

                    If mTPatientUpDate.Length <> 14 Then
                        mTPatientUpDate = DEFAULT_UP_DATE
                    End If

                    Try
                        ' The status is "Done" when neither master date is newer than the meter's
                        ' date. Because And evaluates all four CLng calls, any non-numeric value
                        ' throws and ends in the Catch as "Not Yet".
                        If CLng(mMasterUserUpDate) <= CLng(mTUserUpDate) And CLng(mMasterPatientUpDate) <= CLng(mTPatientUpDate) Then
                            .Cells(7).Value = "Done"
                            ' Skips only the sync checks; the month count below is still filled
                            ' for this row.
                            GoTo LABEL_END
                        End If
                        ' checkStatus is reset for each row. If only the patient master is newer,
                        ' it stays True and the patient check below still runs. If the user check
                        ' leaves it False, the patient check is skipped and "Not Yet" remains.
                        checkStatus = True
                        ' User Mster Updateされてたら
                        If CLng(mMasterUserUpDate) > CLng(mTUserUpDate) Then
                            byoto.CheckSycnUserMeterDataCheck(Trim(CType(meterLlist.Item(i), MyByoto.MeterInfo).SerialNo), checkStatus)
                            If checkStatus = False Then
                                .Cells(7).Value = "Not Yet"
                            Else
                                .Cells(7).Value = "Done"

                            End If
                        End If
                        ' Patient Mster Updateされてたら
                        ' かつ、すべての患者に対して紐づけされている場合
                        If checkStatus AndAlso CLng(mMasterPatientUpDate) > CLng(mTPatientUpDate) Then
                            ' Patient Mster Updateされてたら

                            byoto.CheckSycnPatientMeterDataCheck(Trim(CType(meterLlist.Item(i), MyByoto.MeterInfo).SerialNo), checkStatus)
                            If checkStatus = False Then
                                .Cells(7).Value = "Not Yet"
                            Else
                                .Cells(7).Value = "Done"
                            End If
                        End If
                    Catch ex As Exception
                        ' Any error in a conversion or in a check call marks the row "Not Yet"
                        ' without stopping the loop.
                        .Cells(7).Value = "Not Yet"
                    End Try
LABEL_END:
                    Dim machineSerialNo As String = .Cells(3).Value
                    ' The window runs from the same time one month earlier to today, with both
                    ' ends as yyyyMMdd strings. For example, running on the 15th counts from the
                    ' 15th of the previous month.
                    Dim beginDateOfMonth = Now.AddMonths(-1).ToString("yyyyMMdd")
                    Dim endDateOfMonth = Now.ToString("yyyyMMdd")
                    Dim pgAirCon001Count As Integer = dataHinkai001Dao.GetMonthCount(machineSerialNo, beginDateOfMonth, endDateOfMonth)
                    ' GetMonthCount returns -1 for failure, and that shows as a blank cell rather
                    ' than a number.
                    If pgAirCon001Count = -1 Then
                        .Cells(8).Value = ""
                    Else
                        .Cells(8).Value = pgAirCon001Count
                    End If

                End With
                ' The row is added only after every cell is set.
                dgMeterList.Rows.Add(row)
            Next

            ' Uses the grid's row count, so it matches the rows just added.
            Me.lblDataCount2.Text = dgMeterList.RowCount & " "
            dbCom.Disconnect()
            Return True
        Catch ex As Exception
            OutputLog(CLASS_NAME, "GetMeterList", 1, "Unexpected error occurred when obtaining meter information." & ex.Message)
            If dbCom IsNot Nothing Then
                ' dbCom may be Nothing if the failure came before the connection was created.
                dbCom.Disconnect()
            End If
            MsgBox("Unexpected error occurred when obtaining meter information." & vbCrLf & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads ward info into _byotoInfo and binds the ward combo to a name/ID table. With ward use
    ''' "1" the table holds each ward, then "Ward is not set." (-1), then "All" (-9). Otherwise it
    ''' holds only "Ward settings are OFF" (-2). GetMeterList and GetByotoID test these same
    ''' sentinel texts and IDs.
    ''' </summary>
    Private Sub UpdateByotoList()
        Try
            Dim infobyoto As Integer = clsByoto.GetByotoInfo(_byotoInfo)
            If infobyoto = -1 Then
                ' On failure the combo is not bound and _byotoInfo is not refreshed here.
                MessageBox.Show("Error occurred when obtaining ward information." & clsByoto.Message)
                Return
            End If

            'ComboBoxに表示するためのDataTableを取得
            Dim dt As New DataTable
            dt.Columns.Add("ByotoName")
            dt.Columns.Add("ByotoID")
            If _byotoInfo.UseKbn = "1" Then

                ' An empty ward list still gets the two sentinel rows, so the combo always has a
                ' selectable item.
                If (_byotoInfo.ByotoList.Count > 0) Then
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        Dim objitemList As MyByoto.ByotoListInfo = CType(_byotoInfo.ByotoList.Item(i), MyByoto.ByotoListInfo)
                        Dim objitemLlist1 As MyByoto.ByotoListInfo = CType(_byotoInfo.ByotoList.Item(i), MyByoto.ByotoListInfo)
                        dt.Rows.Add(New Object() {objitemList.ByotoName, objitemLlist1.ByotoID})
                    Next i
                    dt.Rows.Add(New Object() {"Ward is not set.", "-1"})
                    dt.Rows.Add(New Object() {"All", "-9"})

                Else
                    dt.Rows.Add(New Object() {"Ward is not set.", "-1"})
                    dt.Rows.Add(New Object() {"All", "-9"})

                End If
            Else
                dt.Rows.Add(New Object() {"Ward settings are OFF", "-2"})
            End If
            ' Binding a DataView lets DisplayMember and ValueMember name the two DataTable
            ' columns.
            Me.cmbByoto.DataSource = dt.DefaultView
            Me.cmbByoto.DisplayMember = "ByotoName"
            Me.cmbByoto.ValueMember = "ByotoID"
            Me.cmbByoto.SelectedIndex = 0
            If _byotoInfo.UseKbn = "1" Then
                ' A positive current ward ID selects that ward, while zero or a negative ID
                ' selects "Ward is not set.". A non-numeric ID throws and is reported by the
                ' Catch, leaving the first item selected.
                If CDbl(_byotoInfo.ByotoID) > 0 Then
                    '病棟使用フラグ：する場合
                    '選択された病棟が病棟一覧に対して存在する場合'
                    Me.cmbByoto.SelectedValue = _byotoInfo.ByotoID
                Else
                    '選択された病棟が病棟一覧に対して存在しない場合'
                    Me.cmbByoto.SelectedValue = "-1"
                End If
            Else
                Me.cmbByoto.SelectedValue = "-2"
            End If
        Catch ex As Exception
            OutputLog(CLASS_NAME, "UpdateByotoList", 1, "UpdateByotoList Error. " & ex.Message)
            MsgBox("UpdateByotoList Error:" & ex.Message)
        End Try
    End Sub


    Private Sub btnCloseDummy_Click(sender As System.Object, e As System.EventArgs) Handles btnCloseDummy.Click
        Me.Close()
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The Boolean result is not used, so a failed search leaves the form open, unlike at
            ' load.
            GetMeterList()
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnSearch_MouseDown(sender As Object, e As MouseEventArgs) Handles btnSearch.MouseDown
        ' The mouse handlers swap button images: pressed on down, hover on move, and normal on
        ' leave and up. Print, Clear and Close repeat the same pattern.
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

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Call PrintOut()
        Finally
            Cursor.Current = Cursors.Default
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

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try

            ' Only the filter text is emptied; the grid keeps its rows until the next search.
            txtMachineName.Text = ""
        Finally
            Cursor.Current = Cursors.Default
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

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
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

    ''' <summary>
    ''' Writes one DataMeterRpt001 record per grid row. All records share the group number from
    ''' GetMaxGroupSeqby and carry a data number counting from 0. The group number is then passed to
    ''' PrintMng.exe on its command line.
    ''' </summary>
    Private Sub PrintOut()
        Try
            Try
                Dim dao As New DataMeterRpt001Dao

                ' An empty grid ends here, before any group number is taken or any record is
                ' inserted.
                If dgMeterList.Rows.Count = 0 Then
                    MsgBox("Print material does not exist.")
                    Return
                End If
                Cursor.Current = Cursors.WaitCursor

                '採番されたグループNoを取得
                Dim groupSeq As Integer = dao.GetMaxGroupSeqby()
                ' For example, three rows are inserted as data numbers 0, 1 and 2, all under the
                ' same group.
                Dim dataSeq As Integer = 0

                For i As Integer = 0 To dgMeterList.Rows.Count - 1
                    Dim data As New DataMeterRpt001Dao.DataMeterRpt001
                    With dgMeterList.Rows(i)
                        data.TermId = Environment.MachineName       '端末ID
                        data.GroupSeq = groupSeq                    'グループNo
                        data.DataSeq = dataSeq                      'データID
                        ' This gives "ALL", "UN" or a ward ID from the combo as it is now. The
                        ' value is the same for every row of one print.
                        data.SetByotoId = GetSetByotoId()           '選択病棟ID
                        data.SetTerm = Trim(txtMachineName.Text)    '選択メーター
                        ' The ward ID and serial number are read from grid columns 0 and 3, as
                        ' filled by GetMeterList.
                        data.ByotoId = dgMeterList.Rows(i).Cells(0).Value
                        data.SerialNo = dgMeterList.Rows(i).Cells(3).Value          'シリアルナンバー

                    End With
                    dataSeq += 1                                'データID更新
                    dao.Insert(data)                            'インサート
                Next
                ' Blocks the UI thread for 1.5 seconds after the inserts and before PrintMng.exe
                ' is located and started.
                Thread.Sleep(1500)
                Cursor.Current = Cursors.Default

                Dim exeName As String = "PrintMng.exe"
                ' If the executable is missing, the records already inserted stay in place and the
                ' window state is not changed.
                If Not File.Exists(AppDomain.CurrentDomain.BaseDirectory & exeName) Then
                    MsgBox(AppDomain.CurrentDomain.BaseDirectory & exeName & " does not exist.")
                    Return
                End If
                '呼び出し元の画面を最小化する
                MyFormWindowState = Me.WindowState
                Me.WindowState = FormWindowState.Minimized
                ' This needs the form to have been shown with an owner. The owner stays hidden
                ' until p_Exited runs.
                Me.Owner.Visible = False

                Dim p As New System.Diagnostics.Process()
                p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & exeName
                p.StartInfo.UseShellExecute = True
                ' The arguments are the mode letter P, the group number the records were saved
                ' under, and R005.
                p.StartInfo.Arguments = "P " & groupSeq & " R005" '「P」(PrintMngの定数PRINT_MODE)


                ' Marshals the Exited event onto this form's UI thread, so p_Exited can change
                ' window properties.
                p.SynchronizingObject = Me


                ' The handler and EnableRaisingEvents are set before Start, so an early exit still
                ' raises Exited.
                AddHandler p.Exited, AddressOf p_Exited
                'プロセスオブジェクトのEnableRaisingEventsプロパティにtrueをセットする
                p.EnableRaisingEvents = True
                p.Start()

            Catch ex As Exception
                OutputLog(CLASS_NAME, "PrintOut", 1, "Print error" & ex.Message)
                MsgBox("Print error" & ex.Message)
            End Try
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>印刷終了時のHook関数</summary>
    Private Sub p_Exited(sender As Object, e As EventArgs)
        '呼び出し元のウィンドウ状態を元に戻す
        Me.WindowState = MyFormWindowState

        ' This is the counterpart to hiding the owner in PrintOut.
        Me.Owner.Visible = True

    End Sub
    ''' <summary> 病棟id </summary>
    Private Function GetSetByotoId() As String
        'コンボボックス選択値
        Dim selectedText As String = Me.cmbByoto.Text

        ' These are compared with the exact sentinel texts that UpdateByotoList adds to the combo.
        If selectedText = "All" Then
            Return "ALL"
        ElseIf selectedText = "Ward is not set." Then
            Return "UN"
        Else

            Return GetByotoID()
        End If

    End Function
    ''' <summary>
    ''' Finds the ID of the first ward in _byotoInfo.ByotoList whose name equals the combo text, and
    ''' returns an empty string if none matches. "Ward is not set." gives "-1" and "All" gives "-9".
    ''' With ward use off, or after any exception, it returns "-9".
    ''' </summary>
    Public Function GetByotoID() As String
        Try
            Dim returnStr As String
            Dim byotoID As String = ""
            Dim byotoName As String = ""
            If _byotoInfo.UseKbn = "1" Then
                byotoName = String.Concat(Me.cmbByoto.Text, "")
                ' And evaluates both tests. Either sentinel text goes to the Else branch, and any
                ' other text goes to the name search.
                If Not byotoName.Equals("Ward is not set.") And Not byotoName.Equals("All") Then
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        Dim testByotoName As String = byotoName

                        Dim ByotoList As MyByoto.ByotoListInfo = CType(_byotoInfo.ByotoList.Item(i), MyByoto.ByotoListInfo)
                        If testByotoName.Equals(ByotoList.ByotoName) = True Then
                            Dim ByotoList1 As MyByoto.ByotoListInfo = CType(_byotoInfo.ByotoList.Item(i), MyByoto.ByotoListInfo)
                            byotoID = ByotoList1.ByotoID
                            Exit For
                        End If
                    Next i
                Else
                    If byotoName.Equals("Ward is not set.") Then
                        byotoID = "-1"
                    Else
                        byotoID = "-9"
                    End If
                End If
            Else
                byotoID = "-9"
            End If
            returnStr = byotoID
            Return returnStr
        Catch ex As Exception
            Return "-9"
        End Try
    End Function

End Class
