' Shows the log records for one order number and order date in a grid, one row per record. The
' constructor only stores the connection and keys. The Load handler creates the DAOs through
' DBConnect, then LoadData fetches the records through SetData and fills each row. Patient and
' user names are looked up per row, and dates, times, flags and time zones are formatted for
' display. Errors are logged and shown in a message box.
Imports CALRITIX.Common
Imports CALRITIX.Common.Text
Imports CALRITIX.Common.Hinkai

Public Class FormSubDataHinkaiLog
    ' クラス名（ログ出力用）
    Public Const CLASS_NAME As String = "FormSubDataHinkaiLog"

    Dim _db As DBCommon
    Private MeasUserDao As DataMeasUserDao
    Private PatientDao As DataPatientDao
    ''' <summary>
    ''' Set by SetData and stays Nothing until LoadData runs.
    ''' </summary>
    Private SetList As List(Of DataHinkaiLogDao.Record)
    Private DataHinkaiLogDao As DataHinkaiLogDao
    Private OrderNo As String
    Private OrderDate As String

    ''' <summary>
    ''' No database access happens here; queries wait until the form loads.
    ''' </summary>
    Public Sub New(ByVal prmdb As DBCommon, ByVal prmOrderNo As String, ByVal prmOrderDate As String)

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _db = prmdb
        OrderNo = prmOrderNo
        OrderDate = prmOrderDate

    End Sub

    ''' <summary>
    ''' LoadData catches its own exceptions, so this Catch sees only failures in DBConnect or
    ''' positioning, and only those close the form.
    ''' </summary>
    Private Sub List_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' DB接続
            DBConnect()

            ' 画面の初期位置設定
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New System.Drawing.Point(MainForm.GetWindowsLocationX, MainForm.GetWindowsLocationY)
            ' データ取得
            LoadData()

            btnClose.Focus()
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "List_Load", 1, ex.Message)
            MsgBox("Error occurred when displaying measurement result history. Unable to connect database. Check database and network.", MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, "Error")
            Me.Close()
            Exit Sub
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ' DB接続
    Private Sub DBConnect()

        MeasUserDao = New DataMeasUserDao(_db)
        PatientDao = New DataPatientDao(_db)
        DataHinkaiLogDao = New DataHinkaiLogDao(_db)
    End Sub

    ''' <summary>
    ''' LoadbyKey must run before GetAll, which returns what it loaded; three records give the label
    ''' text "3 " with a trailing space.
    ''' </summary>
    Private Sub SetData()

        DataHinkaiLogDao.LoadbyKey(OrderNo, OrderDate)
        SetList = DataHinkaiLogDao.GetAll()

        lblDataCount2.Text = SetList.Count & " "

    End Sub

    ' データグリッドビューの読み込み処理
    Private Sub LoadData()

        Dim i As Integer
        Dim tz As Integer

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Me.SuspendLayout()

            SetData()

            ' The row count is set before the loop so that dgv(column, i) addresses rows that
            ' already exist.
            dgList.RowCount = SetList.Count

            For i = 0 To SetList.Count - 1
                Dim dgv As DataGridView = dgList
                dgv(colOrderNo.Name, i).Value = SetList(i).OrderNo
                dgv(colOrderDate.Name, i).Value = GetDateByDigit8(SetList(i).OrderDate)
                dgv(colPatientId.Name, i).Value = SetList(i).PatientId
                dgv(colPatientNm.Name, i).Value = PatientDao.GetPatientName(SetList(i).PatientId)
                ' The first four characters, then the next two and the next two, are joined with
                ' slashes, so "12345678" becomes "1234/56/78"; Mid returns shorter or empty pieces
                ' on a short string instead of throwing.
                dgv(colMeasDay.Name, i).Value = Mid(SetList(i).MeasDay, 1, 4) & "/" & Mid(SetList(i).MeasDay, 5, 2) & "/" & Mid(SetList(i).MeasDay, 7, 2)
                ' Only the first four characters are used, so "093015" becomes "09:30".
                dgv(colMeasTime.Name, i).Value = Mid(SetList(i).MeasTime, 1, 2) & ":" & Mid(SetList(i).MeasTime, 3, 2)
                ' Only "H" and "L" get a display name; any other flag leaves the cell blank.
                Select Case SetList(i).HLFlg
                    Case "H", "L"
                        dgv(colHL.Name, i).Value = GetHLName(SetList(i).HLFlg)
                    Case Else
                        dgv(colHL.Name, i).Value = ""
                End Select
                ' The glucose is written twice: as text for display and as the raw value in a
                ' separate column.
                dgv(colGlucose.Name, i).Value = SetList(i).Glucose.ToString
                dgv(colGlucoseValue.Name, i).Value = SetList(i).Glucose
                dgv(colSerialNo.Name, i).Value = SetList(i).SerialNo
                dgv(colMeasUserId.Name, i).Value = SetList(i).MeasUserId
                dgv(colMeasUserName.Name, i).Value = MeasUserDao.GetMeasUserName(SetList(i).MeasUserId)
                ' An empty flag is shown as UnTarget. Otherwise the string is converted to the
                ' enum, and the hidden column keeps the raw string rather than the enum.
                If SetList(i).HostSendFlg = "" Then
                    ' ホストへ未送信（スラッシュ）
                    dgv(colHostSendFlg.Name, i).Value = GetHostSendFlgShortName(Structures.KarteSendDiv.UnTarget)
                    dgv(colHostSendFlgValue.Name, i).Value = Structures.KarteSendDiv.UnTarget
                Else
                    dgv(colHostSendFlg.Name, i).Value = GetHostSendFlgShortName(CType(SetList(i).HostSendFlg, Structures.KarteSendDiv))
                    dgv(colHostSendFlgValue.Name, i).Value = SetList(i).HostSendFlg
                End If
                ' An empty value or "0" displays "NS". Any other value goes through CInt, which
                ' throws on non-numeric text and ends the loop through the Catch below.
                If SetList(i).MeasTz = "" Or SetList(i).MeasTz = "0" Then
                    dgv(colTimezone.Name, i).Value = "NS"
                Else
                    tz = CInt(SetList(i).MeasTz)
                    dgv(colTimezone.Name, i).Value = DataTimeZoneDao.GetTimezoneShortNameByID(tz)
                End If
                dgv(colMeasSeq.Name, i).Value = SetList(i).MeasSeq

                dgv(colMark.Name, i).Value = GetDivName(CType(SetList(i).Mark, Structures.MarkDiv), False)

                dgv(colLotNo.Name, i).Value = (SetList(i).SensorLotNo)
            Next i

        Catch ex As Exception
            ' Filling stops at the failing row; earlier rows stay filled, later rows stay blank,
            ' and the form remains open.
            MyCommon.OutputLog(CLASS_NAME, "LoadData", 1, "Error occurred when obtaining measurement result history." & ex.Message)
            MsgBox("Error occurred when obtaining measurement result history." & ex.Message, MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, "Error")
            Exit Sub
        Finally

            ' Pairs with SuspendLayout above and runs even after a failure.
            Me.ResumeLayout()
            Me.Refresh()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The close button shows the pressed image on mouse down, the hover image while the mouse
    ''' moves over it, and the normal image on leave or release.
    ''' </summary>
    Private Sub btnClose_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub
    Private Sub btnClose_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnClose_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub
    Private Sub btnClose_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

End Class
