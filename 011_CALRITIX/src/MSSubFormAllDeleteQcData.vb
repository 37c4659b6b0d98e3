' Provides a form for bulk-deleting QC data, either by a number of years back from each serial's
' last measurement or before a fixed date, for one device serial or for all of them. Load sets
' default inputs, opens one DBCommon connection shared by both DAOs, and fills the serial combo
' from the device records plus an "All" entry. A delete click runs InputCheck, asks for
' confirmation, then calls DeleteAllMeasData, which reports a count or a failure. The radio
' handlers keep only the active criterion's input enabled, and Disposed releases the DAOs and the
' connection.
Imports CALRITIX.Common

Public Class MSSubFormAllDeleteQcData

#Region "定数定義"

    Private Const CLASS_NAME As String = "MSSubFormAllDeleteQcData"
    ''' <summary>
    ''' Appended as the last combo entry; whenever the combo text equals this value, deletion covers
    ''' every serial instead of one.
    ''' </summary>
    Private Const ALL_DATA As String = "All"

#End Region

#Region "変数定義"

    ''' <summary>
    ''' Created in Load and handed to both DAOs below, so they work over this single connection;
    ''' Disposed releases it.
    ''' </summary>
    Private _db As DBCommon
    Private mclsDataPOCTDeviceDao As DataPOCTDeviceDao
    Private mclsDataQCDataDao As DataQCDataDao

#End Region

#Region "イベント処理"

    ''' <summary>
    ''' 画面ロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteQcData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            '年度開始日変数設定
            Me.txtLastMeasDate.Text = "2"
            ' Both criteria start two years back, matching the "2" placed in the years box.
            Me.dtpFixedDate.Value = Now.AddYears(-2)
            Me.rdoLastMeasDate.Checked = True
            ' Called directly because assigning Checked raises CheckedChanged only when the value
            ' actually changes, so the enabled state would otherwise depend on the designer's
            ' initial setting.
            rdoChecked()
            '初期処理
            _db = New DBCommon()
            _db.SetMdb("")
            _db.ConnectNew()
            ' The DAOs are built only after ConnectNew, since both are given this same _db.
            mclsDataPOCTDeviceDao = New DataPOCTDeviceDao(_db)
            mclsDataQCDataDao = New DataQCDataDao(_db)

            ' Must follow the device DAO's construction. If any earlier step throws, this is
            ' skipped and the combo stays empty, so InputCheck later stops every delete at the
            ' "Select" message.
            SetcmbSerial()

            cmbSerial.Focus()

        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteQcData_Load Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub
    ''' <summary>
    '''画面終了
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteQcData_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Clears the DAO references before the shared connection is released.
            mclsDataPOCTDeviceDao = Nothing
            mclsDataQCDataDao = Nothing
            ' Closes the connection opened on load; Dispose passes over it when the load could not
            ' connect.
            _db.Dispose()
            _db = Nothing

        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteQcData_Disposed Error:" + ex.Message, MsgBoxStyle.SystemModal)

        End Try
    End Sub
    ''' <summary>
    ''' 削除ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            '入力チェック
            If Me.InputCheck = False Then
                ' InputCheck has already shown its own message, so nothing more is shown here.
                Exit Sub
            End If
            '確認メッセージ
            If Me.rdoLastMeasDate.Checked = True Then
                ' Only OK proceeds; Cancel or closing the box aborts with nothing deleted. The
                ' years are echoed exactly as typed.
                If MsgBox("Delete data " & Me.txtLastMeasDate.Text & " years before the last measurement date." & vbCrLf & "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            Else
                ' The prompt shows the date as yyyy/MM/dd, while the deletion uses the same picker
                ' value formatted as yyyyMMdd.
                If MsgBox("Delete data before " & Me.dtpFixedDate.Value.ToString("yyyy/MM/dd") & "." & vbCrLf & "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If

            '削除処理
            Me.DeleteAllMeasData()

        Catch ex As Exception
            ' InputCheck and DeleteAllMeasData catch their own exceptions, so this mainly sees
            ' errors raised while building or showing the prompts.
            MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" + ex.Message)
            MsgBox("btnDelete_Click Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub
    ''' <summary>
    ''' 閉じるボタンを押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closing a form shown with Show also disposes it, which fires the Disposed handler; a
            ' form shown with ShowDialog is disposed only when its owner disposes it.
            Me.Close()
        Catch ex As Exception
            MsgBox("btnClose_Click Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub
    ''' <summary>
    ''' 最終測定日基準のチェック押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoLastMeasDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLastMeasDate.CheckedChanged
        Try
            ' Both radios route here; switching fires this once for the unchecked button and once
            ' for the checked one, which is harmless because rdoChecked only sets Enabled flags.
            Call rdoChecked()

        Catch ex As Exception
            MsgBox("rdoLastMeasDate_CheckedChanged Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try

    End Sub
    ''' <summary>
    ''' 指定日基準のチェック押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoFixedDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoFixedDate.CheckedChanged
        Try
            Call rdoChecked()

        Catch ex As Exception
            MsgBox("rdoFixedDate_CheckedChanged Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try

    End Sub
    ''' <summary>
    ''' 削除ボタンMouseDown
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseDown
        ' The delete button shows the pressed image on MouseDown or on keyboard focus, the hover
        ' image while the mouse moves over it, and the normal image on MouseUp, MouseLeave or loss
        ' of focus.
        btnDelete.Image = My.Resources.btnPress
    End Sub
    ''' <summary>
    ''' 削除ボタンMouseLeave
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.MouseLeave
        btnDelete.Image = My.Resources.btnNormal
    End Sub
    ''' <summary>
    ''' 削除ボタンMouseMove
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseMove
        ' MouseMove fires repeatedly, even while the button is held, so moving the pointer during
        ' a press swaps the pressed image for the hover image.
        btnDelete.Image = My.Resources.btnOn
    End Sub
    ''' <summary>
    ''' 削除ボタンMouseUp
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseUp
        btnDelete.Image = My.Resources.btnNormal
    End Sub
    ''' <summary>
    ''' 削除ボタンEnter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Enter
        ' Tabbing onto the button makes it look pressed until focus moves away.
        btnDelete.Image = My.Resources.btnPress
    End Sub
    ''' <summary>
    ''' 削除ボタンLeave
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Leave
        btnDelete.Image = My.Resources.btnNormal
    End Sub
    ''' <summary>
    ''' キャンセルボタンMouseDown
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        ' The close button follows the same image mapping as the delete button.
        btnClose.Image = My.Resources.btnPress
    End Sub
    ''' <summary>
    ''' キャンセルボタンMouseLeave
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_MouseLeave(sender As Object, e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub
    ''' <summary>
    ''' キャンセルボタンMouseMove
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub
    ''' <summary>
    ''' キャンセルボタンMouseUp
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub
    ''' <summary>
    ''' キャンセルボタンEnter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Enter(sender As Object, e As System.EventArgs) Handles btnClose.Enter
        btnClose.Image = My.Resources.btnPress
    End Sub
    ''' <summary>
    ''' キャンセルボタンLeave
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Leave(sender As Object, e As System.EventArgs) Handles btnClose.Leave
        btnClose.Image = My.Resources.btnNormal
    End Sub

#End Region

#Region "メソッド"

    ''' <summary>
    ''' シリアルNo設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetcmbSerial()
        Try
            ' Clearing first prevents duplicate entries if the list is rebuilt.
            Me.cmbSerial.Items.Clear()
            ' load runs before GetAll, the same order DeleteAllMeasData uses for the QC DAO.
            mclsDataPOCTDeviceDao.load()
            '一覧取得
            Dim lst As List(Of DataPOCTDeviceDao.Record) = mclsDataPOCTDeviceDao.GetAll
            'シリアルNo設定
            For item As Integer = 0 To lst.Count - 1
                ' One entry per device record in GetAll order; repeated serials are not filtered
                ' out.
                Me.cmbSerial.Items.Add(lst(item).SerialNo)
            Next item
            ' Placed after every serial, so "All" sits at index lst.Count.
            cmbSerial.Items.Add(ALL_DATA)
            ' Leaves nothing selected so the user must choose; InputCheck rejects index -1.
            cmbSerial.SelectedIndex = -1
        Catch ex As Exception
            MsgBox("SetcmbSerial Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub
    ''' <summary>
    ''' チェックに応じて入力を加工する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rdoChecked()
        Try
            '年数入力をできるようにする
            If rdoLastMeasDate.Checked = True Then
                ' With the two radios mutually exclusive, only the input for the chosen criterion
                ' stays editable.
                txtLastMeasDate.Enabled = True
            Else
                txtLastMeasDate.Enabled = False
            End If
            '日付入力をできるようにする
            If rdoFixedDate.Checked = True Then
                dtpFixedDate.Enabled = True
            Else
                dtpFixedDate.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("rdoChecked Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try

    End Sub
    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Boolean
        Try
            ' Starts False so every early return reports failure.
            Dim result As Boolean = False
            '未選択チェック
            If cmbSerial.SelectedIndex = -1 Then
                MsgBox("Select " & lblSerial.Text & ".")
                Return result
            End If
            '年数未入力
            If rdoLastMeasDate.Checked = True Then
                ' Only the years box is validated; the fixed-date path relies on the picker always
                ' holding a date.
                If txtLastMeasDate.Text = String.Empty Then
                    MsgBox("Enter the year of the last measurement date.")
                    Return result
                Else
                    Try
                        ' CInt rounds half to even, so "2.5" becomes 2 and passes, "99.5" becomes
                        ' 100 and is rejected, and non-numeric text throws and lands in the inner
                        ' catch.
                        Dim years As Integer = CInt(txtLastMeasDate.Text)
                        If 0 >= years OrElse years >= 100 Then
                            MsgBox("Enter the year of the last measurement date from 1 to 99. ")
                            Return result
                        End If
                    Catch ex As Exception
                        MsgBox("The year of the last measurement date is invalid.")
                        Return result
                    End Try
                End If
            End If
            result = True
            Return result
        Catch ex As Exception
            ' An unexpected error fails validation without any message, so the click simply does
            ' nothing.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 一括削除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteAllMeasData()
        Try
            ' Accumulates the deleted count across serials; -1 is reserved for a DAO failure.
            Dim cnt As Long = 0
            Dim res As Long = 0
            If Me.rdoLastMeasDate.Checked = True Then
                '基準年度より前の全てのデータ削除
                mclsDataQCDataDao.load()
                '一覧取得
                Dim lst As List(Of DataQCDataDao.Record) = mclsDataQCDataDao.GetAll
                ' Serials come from the QC data itself, not the device list, so a chosen serial
                ' with no QC records is never matched and the result is "does not exist".
                Dim groupSerial = From p In lst Select p.SerialNo Distinct
                '最終測定日付でデータの削除
                For Each recSerial As String In groupSerial
                    Dim serialNum As String = recSerial
                    ' With a single serial chosen, every other serial is skipped.
                    If cmbSerial.Text <> ALL_DATA Then
                        If cmbSerial.Text <> serialNum Then
                            Continue For 'シリアルNo指定
                        End If
                    End If
                    '最終測定日
                    Dim recSerialMeasday As String = (From p In lst Where p.SerialNo = serialNum Order By p.MeasDay Descending, p.MeasTime Descending Select lastMeasDay = p.MeasDay).First
                    ' The line above takes the serial's latest MeasDay, breaking ties by MeasTime,
                    ' which is chronological for fixed-width digit strings like the yyyyMMdd
                    ' cutoff built here. CInt(-CDbl("2.5")) gives -2, matching how InputCheck
                    ' rounded the same text, and AddYears moves a 29 February back into a non-leap
                    ' year as 28 February.
                    Dim measday As String = CDate(Common.Text.GetDateByDigit8(recSerialMeasday)).AddYears(CInt(-CDbl(Me.txtLastMeasDate.Text))).ToString("yyyyMMdd")
                    'データの削除
                    res = mclsDataQCDataDao.DeleteDatabySerialMeasDay(serialNum, measday)
                    ' A -1 from the DAO stops the loop; serials handled earlier are not revisited,
                    ' and the message shown becomes the failure message instead of their count.
                    If res = -1 Then
                        cnt = -1
                        Exit For
                    End If
                    cnt = cnt + res
                Next
            Else
                '指定年月日より前の全てのデータ削除
                If cmbSerial.Text = ALL_DATA Then
                    ' Only the picker's date part is used, formatted as yyyyMMdd; its time of day
                    ' is ignored.
                    cnt = mclsDataQCDataDao.DeleteDatabyMeasDay(Me.dtpFixedDate.Value.ToString("yyyyMMdd"))
                Else
                    cnt = mclsDataQCDataDao.DeleteDatabySerialMeasDay(cmbSerial.Text, Me.dtpFixedDate.Value.ToString("yyyyMMdd"))
                End If
            End If
            '削除完了
            If cnt = -1 Then
                MsgBox("Unable to process delete.")
            ElseIf cnt = 0 Then
                MsgBox("Data to delete does not exist.")
            Else
                MsgBox(cnt & " data is deleted.")
            End If

        Catch ex As Exception
            ' Logged with level 1 and the same "Delete error" prefix as btnDelete_Click, then
            ' shown to the user.
            MyCommon.OutputLog(CLASS_NAME, "DeleteAllMeasData", 1, "Delete error" + ex.Message)
            MsgBox("DeleteAllMeasData Error:" + ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

#End Region



End Class
