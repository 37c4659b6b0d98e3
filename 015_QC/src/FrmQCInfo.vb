''' <summary>
''' 精度管理画面詳細情報
''' </summary>
''' <remarks></remarks>
Option Explicit On
''' <summary>
''' Shows the stored details of one quality control measurement and lets the user delete it. The
''' caller passes a comma-separated key and a unit flag through SetDataKey before the form loads,
''' because the Load handler reads both. On load, DisplayInit sizes the window. SetQCData then
''' splits the key into measDay, byotoCd and qcMeasSerial, fetches one record through QCDB and fills
''' the text boxes, converting values to mmol/L unless the flag is "1". The label buttons swap
''' images on mouse events and act on release; a confirmed delete removes the record by the same
''' three key parts, flags the main form for update and closes.
''' </summary>
Public Class FrmQCInfo

	''' <summary>
	''' クラス名定数
	''' </summary>
	''' <remarks></remarks>
	Private Const CLASS_NAME As String = "FrmQCInfo"

    ''' <summary>
    ''' データキー
    ''' </summary>
    ''' <remarks></remarks>
    Private _dataKey As String

    ''' <summary>
    ''' 単位フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _UnitFlg As String

    ''' <summary>
    ''' キーデータ設定
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <remarks></remarks>
    Public Sub SetDataKey(strKey As String, prmUnitFlg As String)
        ' Both values are only stored here and are read later by Load, SetQCData and the delete
        ' handlers. Calling this after the form is shown changes nothing on screen unless
        ' SetQCData is called again. The key must hold at least three comma-separated parts.
        _dataKey = strKey
        _UnitFlg = prmUnitFlg
    End Sub

    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmQCInfo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Initialisation runs before the data is displayed, so size and button positions are fixed
        ' first. An exception from either step is written to both logs and shown in a message box,
        ' and the form still opens.
        Try

            '初期化
            Call DisplayInit()

            '詳細情報表示
            Call SetQCData()
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Ten1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "FrmQCInfo_Load", ErrorLevel.ErrorLevel1, "Quality control advanced screen display error" & ex.Message)
            QC.Common.MSGB.ShowErrorMSGBox("Quality control advanced screen display error" & ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayInit()

        '画面モード取得
        Dim clsDB As New QCDB
        Dim intRet As Integer
        intRet = clsDB.GetDisplayMode()

        ' A return of 0 selects windowed mode at a fixed 1280x720, placed at the main form's
        ' reported location; any other value maximises the form.
        If intRet = 0 Then
            '窓モード
            Me.Width = 1280
            Me.Height = 720
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(CInt(My.Forms.FrmQCMain.GetWindowsLocationX()), CInt(My.Forms.FrmQCMain.GetWindowsLocationY()))
        Else
            '全画面モード
            Me.WindowState = FormWindowState.Maximized
        End If

        ' Both label buttons are placed 153 pixels in from the current form width; in windowed
        ' mode that is 1280 - 153 = 1127.
        lblBtnDelete.Left = Me.Width - 153
        lblBtnClose.Left = Me.Width - 153

    End Sub

    ''' <summary>
    ''' 詳細情報セット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetQCData()

        Try
            Dim clsDB As New QCDB
            Dim recQCData As New QCDB.QCDataInfo
            Dim measDay As String
            Dim byotoCd As String
            Dim qcMeasSerial As String
            Dim intRet As Integer
            ' _dataKey is split on commas and parts 0, 1 and 2 are used; extra parts are ignored.
            ' Fewer than three parts or a Nothing key throws, which the Catch below logs and
            ' reports. For a key "a,b,c" this gives measDay "a", byotoCd "b" and qcMeasSerial "c".
            measDay = _dataKey.Split(","c)(0)
            byotoCd = _dataKey.Split(","c)(1)
            qcMeasSerial = _dataKey.Split(","c)(2)

            ' GetQCData fills recQCData by reference. Both the error and no-record results show a
            ' message and close the form before any box is filled; any other return value is
            ' treated as success.
            intRet = clsDB.GetQCData(measDay, byotoCd, qcMeasSerial, recQCData)
            If intRet = QCDB.DB_RET_ERR Then
                'データ取得時異常終了
                QC.Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." & QCDB.Message(), Nothing)
                Me.Close()
                Exit Sub
            ElseIf intRet = QCDB.DB_RET_NO_REC Then
                'データが取得できなかった場合はそのまま終了
                QC.Common.MSGB.ShowErrorMSGBox("Quality control data is not registered." & QCDB.Message(), Nothing)
                Me.Close()
                Exit Sub
            End If
            TxtSerialNo.Text = recQCData.SerialNo
            TxtByotoName.Text = recQCData.ByotoName
            TxtMachineName.Text = recQCData.MachineName
            ' Shows the converted day, the weekday string derived from it, and the time. CDate
            ' throws if MeasDayConv is not a parseable date, and the Catch then handles it.
            TxtMeasDateTime.Text = recQCData.MeasDayConv & " (" & QCCommon.GetYoubiString(CDate(recQCData.MeasDayConv)) & ")  " & recQCData.MeasTimeConv

            ' A unit flag of "1" shows the stored value unchanged with mg/dL. Any other flag
            ' value, including Nothing, passes the value through GetTransValuemmolDisp and labels
            ' it mmol/L.
            If _UnitFlg = "1" Then
                TxtMeasValue.Text = recQCData.MeasValue & " mg/dL"
            Else
                TxtMeasValue.Text = QC.Common.MathCalc.GetTransValuemmolDisp(recQCData.MeasValue) & " mmol/L"
            End If

            TxtQCPass.Text = recQCData.QCPassName
            TxtContMark.Text = recQCData.ContMarkName
            TxtTempErrMark.Text = recQCData.TempErrMarkName
            TxtHiLoFlg.Text = recQCData.HiLoFlgName
            TxtSensorLotNo.Text = recQCData.SensorLotNo
            TxtReagentLotNo.Text = recQCData.ReagentLotNo
            TxtMeasUserID.Text = recQCData.MeasUserID
            TxtMeasUserName.Text = recQCData.MeasUserName
            TxtQCMeasSeq.Text = CStr(recQCData.QCMeasSeq)
            TxtReagentType.Text = recQCData.ReagentTypeName
            TxtReagentExpiryDate.Text = recQCData.ReagentExpiryDate
            TxtSensorExpiryDate.Text = recQCData.SensorExpiryDate
            ' A limit of "-" is displayed as it is, with no unit and no conversion; the upper
            ' limit below follows the same rule.
            If recQCData.LowerLimit.Equals("-") = False Then
                If _UnitFlg = "1" Then
                    TxtLowerLimit.Text = recQCData.LowerLimit & " mg/dL"
                Else
                    TxtLowerLimit.Text = QC.Common.MathCalc.GetTransValuemmolDisp(recQCData.LowerLimit) & " mmol/L"
                End If
            Else
                TxtLowerLimit.Text = recQCData.LowerLimit
            End If
            If recQCData.UpperLimit.Equals("-") = False Then
                If _UnitFlg = "1" Then
                    TxtUpperLimit.Text = recQCData.UpperLimit & " mg/dL"
                Else
                    TxtUpperLimit.Text = QC.Common.MathCalc.GetTransValuemmolDisp(recQCData.UpperLimit) & " mmol/L"
                End If
            Else
                TxtUpperLimit.Text = recQCData.UpperLimit
            End If
        Catch ex As Exception
            ' The exception is logged and reported but the form is not closed, so boxes filled
            ' before the failure stay visible.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Ten1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "SetQCData", ErrorLevel.ErrorLevel1, "Quality control data setting error" & ex.Message)
            QC.Common.MSGB.ShowErrorMSGBox("Quality control data setting error" & ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' キーアップイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmQCInfo_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the form; all other keys are ignored.
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Escape
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Closeボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deleteボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelete_Click(sender As System.Object, e As System.EventArgs)
        Try
            ' Follows the same delete steps as lblBtnDelete_MouseUp, except that its Catch only
            ' logs and shows no message box.
            If MessageBox.Show("Are you sure to delete this data?", "Check delete", _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                   = Windows.Forms.DialogResult.Yes Then
                Dim measDay As String
                Dim byotoCd As String
                Dim qcMeasSerial As String
                Dim clsQCDB As QCDB
                Dim intRet As Integer
                measDay = _dataKey.Split(","c)(0)
                byotoCd = _dataKey.Split(","c)(1)
                qcMeasSerial = _dataKey.Split(","c)(2)
                clsQCDB = New QCDB
                intRet = clsQCDB.DeleteQCData(measDay, byotoCd, qcMeasSerial)
                ' Only DB_RET_ERR counts as failure; the form then stays open. Any other result is
                ' reported as deleted.
                If intRet = QCDB.DB_RET_ERR Then
                    QC.Common.MSGB.ShowErrorMSGBox("Error occurred when deleting data." & QCDB.Message(), Nothing)
                    Exit Sub
                End If
                QC.Common.MSGB.ShowInfoMSGBox("Data is deleted.")
                My.Forms.FrmQCMain.SetUpdateFlg(True)
                Me.Close()
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Ten1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "BtnDelete_Click", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closeボタン押下時(Down)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseDown
        ' Shows the pressed image while the button is held down; MouseUp or MouseLeave later
        ' restores the normal image.
        lblBtnClose.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' Closeボタンフォーカス時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseEnter(sender As System.Object, e As System.EventArgs) Handles lblBtnClose.MouseEnter
        ' Shows the hover image while the cursor is over the label.
        lblBtnClose.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' Closeボタン離れた時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseLeave(sender As System.Object, e As System.EventArgs) Handles lblBtnClose.MouseLeave
        lblBtnClose.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Closeボタン押下時(Up)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseUp
        Dim rect As Rectangle = lblBtnClose.ClientRectangle
        ' The cursor is tested against the label's own client area at release. Pressing on the
        ' label and dragging off before releasing therefore does not close the form.
        If rect.Contains(lblBtnClose.PointToClient(Cursor.Position)) Then
            lblBtnClose.Image = My.Resources.btnNormal
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Deleteボタン押下時(Down)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnDelete_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblBtnDelete.MouseDown
        ' Shows the pressed image while the button is held down, as the Close label does.
        lblBtnDelete.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' Deleteボタンフォーカス時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnDelete_MouseEnter(sender As System.Object, e As System.EventArgs) Handles lblBtnDelete.MouseEnter
        ' Shows the hover image while the cursor is over the label.
        lblBtnDelete.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' Deleteボタン離れた時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnDelete_MouseLeave(sender As System.Object, e As System.EventArgs) Handles lblBtnDelete.MouseLeave
        lblBtnDelete.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Deleteボタン押下時(Up)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnDelete_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lblBtnDelete.MouseUp
        Try
            Dim rect As Rectangle = lblBtnDelete.ClientRectangle
            ' The delete starts only when the button is released inside the label bounds; a
            ' release outside does nothing here.
            If rect.Contains(lblBtnDelete.PointToClient(Cursor.Position)) Then
                If MessageBox.Show("Are you sure to delete this data?", "Check delete",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                       = Windows.Forms.DialogResult.Yes Then
                    ' The image is reset here only after the user answers Yes.
                    lblBtnDelete.Image = My.Resources.btnNormal
                    Dim measDay As String
                    Dim byotoCd As String
                    Dim qcMeasSerial As String
                    Dim clsQCDB As QCDB
                    Dim intRet As Integer
                    measDay = _dataKey.Split(","c)(0)
                    byotoCd = _dataKey.Split(","c)(1)
                    qcMeasSerial = _dataKey.Split(","c)(2)
                    clsQCDB = New QCDB
                    ' Deletes by the same three key parts that SetQCData used to load the record.
                    ' On DB_RET_ERR the database message is shown and the form stays open.
                    intRet = clsQCDB.DeleteQCData(measDay, byotoCd, qcMeasSerial)
                    If intRet = QCDB.DB_RET_ERR Then
                        QC.Common.MSGB.ShowErrorMSGBox("Error occurred when deleting data." & QCDB.Message(), Nothing)
                        Exit Sub
                    End If
                    QC.Common.MSGB.ShowInfoMSGBox("Data is deleted.")
                    ' On success the main form's update flag is set before this detail form
                    ' closes.
                    My.Forms.FrmQCMain.SetUpdateFlg(True)
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            ' Errors here are written to the logs and also shown to the user.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Ten1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "PicBtnDelete_MouseUp", ErrorLevel.ErrorLevel1, ex.Message)
            QC.Common.MSGB.ShowErrorMSGBox("Error occurred when deleting data." & ex.Message, Nothing)
        End Try
    End Sub

End Class
