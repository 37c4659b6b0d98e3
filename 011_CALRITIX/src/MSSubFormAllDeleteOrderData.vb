' Deletes order records dated before a chosen day and reports how many were removed. On load, the
' form sets the date picker to two years before now, matches the picker's enabled state to the
' fixed-date radio button, and opens a DBCommon connection that a DataOrderDao wraps. Disposing
' the form releases both. A delete click runs InputCheck, asks for confirmation in fixed-date
' mode, and then calls DeleteAllOrderData, which passes the cut-off to the DAO and turns its
' return count into a message. The remaining handlers swap button images for the press, hover and
' focus states.
Imports CALRITIX.Common
Imports CALRITIX.MyCommon
Imports CALRITIX.CommonConst

Public Class MSSubFormAllDeleteOrderData
    Private Const CLASS_NAME As String = "MSSubFormAllDeleteOrderData"
    ''' <summary>
    ''' Opened in Load and disposed in Disposed. The DAO works through this connection, so it must
    ''' stay open while the DAO is used.
    ''' </summary>
    Private _db As DBCommon
    ''' <summary>
    ''' Built in Load only after _db has connected. Every delete goes through it.
    ''' </summary>
    Private mclsDataOrderDao As CALRITIX.Common.DataOrderDao

    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteOrderData_Load(sender As Object, _
                             e As System.EventArgs) Handles MyBase.Load

        Try

            ' The default cut-off is the current moment minus two years, so by default only
            ' records older than two years are targeted.
            dtpFixedDate.Value = Now.AddYears(-2)

            ' Runs before the connection is made, so the picker's enabled state matches the radio
            ' button even if the connection steps fail.
            rdoChecked()

            _db = New DBCommon

            _db.SetMdb("")
            _db.ConnectNew()

            ' If any earlier step throws, this field stays Nothing. A later delete then fails
            ' inside the Catch blocks of the click path and only shows a message.
            mclsDataOrderDao = New CALRITIX.Common.DataOrderDao(_db)

            dtpFixedDate.Focus()

        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteOrderData_Load Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' 破棄処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteOrderData_Disposed(sender As Object, _
                                e As System.EventArgs) Handles Me.Disposed
        Try
            mclsDataOrderDao = Nothing
            ' If Load failed before _db was created, this line throws. The Catch below shows the
            ' error.
            _db.Dispose()
            _db = Nothing

        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteOrderData_Disposed Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        Try

            If Not InputCheck() Then
                Exit Sub
            End If

            ' Confirmation is asked only in fixed-date mode. In any other mode, DeleteAllOrderData
            ' runs without a prompt.
            If rdoFixedDate.Checked Then

                ' The prompt shows the date as yyyy/MM/dd. Any answer other than OK cancels the
                ' delete.
                If MsgBox("Delete data before " & dtpFixedDate.Value.ToString("yyyy/MM/dd") & "." & vbCrLf & "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If

            DeleteAllOrderData()

        Catch ex As Exception
            ' The error is logged at level 1 and also shown to the user.
            OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" & ex.Message)
            MsgBox("btnDelete_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()

        Catch ex As Exception
            MsgBox("btnClose_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    Private Sub rdoFixedDate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoFixedDate.CheckedChanged
        Try
            ' Re-syncs the picker's enabled state each time the radio button toggles.
            rdoChecked()

        Catch ex As Exception
            MsgBox("rdoFixedDate_CheckedChanged Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub


#Region "ボタンマウス動作（マウスを放した場合）"
    Private Sub btnDelete_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseDown
        btnDelete.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDelete_MouseLeave(sender As System.Object, e As System.EventArgs) Handles btnDelete.MouseLeave
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDelete_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseMove
        btnDelete.Image = My.Resources.btnOn
    End Sub

    Private Sub btnDelete_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseUp
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnDelete_Enter(sender As System.Object, e As System.EventArgs) Handles btnDelete.Enter
        btnDelete.Image = My.Resources.btnPress
    End Sub

    Private Sub btnDelete_Leave(sender As System.Object, e As System.EventArgs) Handles btnDelete.Leave
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(sender As System.Object, e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnClose_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_Enter(sender As System.Object, e As System.EventArgs) Handles btnClose.Enter
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_Leave(sender As System.Object, e As System.EventArgs) Handles btnClose.Leave
        btnClose.Image = My.Resources.btnNormal
    End Sub
#End Region

    ''' <summary>
    ''' The picker is editable only while the fixed-date radio button is checked.
    ''' </summary>
    Private Sub rdoChecked()
        Try
            If rdoFixedDate.Checked Then
                dtpFixedDate.Enabled = True
            Else
                dtpFixedDate.Enabled = False
            End If

        Catch ex As Exception
            MsgBox("rdoChecked Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Function InputCheck() As Boolean

        Try

            Dim bvalueCheck As Boolean = False

            bvalueCheck = True

            Return bvalueCheck

        Catch ex As Exception
            InputCheck = False
        End Try
    End Function

    Private Sub DeleteAllOrderData()

        Try

            Dim deletecnt As Long = 0
            Dim delete_cntT As Long = 0

            ' The DAO receives the cut-off as yyyyMMdd text, so the picker's time of day is
            ' dropped. When the fixed-date option is unchecked, the DAO is not called, deletecnt
            ' stays 0, and the "does not exist" message is shown.
            If rdoFixedDate.Checked Then
                deletecnt = mclsDataOrderDao.DeleteDatabyOrderDate(dtpFixedDate.Value.ToString("yyyyMMdd"))
            End If

            ' A return of -1 from the DAO means the delete failed. It is checked before 0 so that
            ' a failure is never reported as "nothing found".
            If deletecnt = -1 Then
                MsgBox("Unable to process delete.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
                Exit Sub
            End If

            If deletecnt = 0 Then
                MsgBox("Data to delete does not exist.", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "CALRITIX")
                Exit Sub
            End If


            ' Any other count is reported as it was returned. For example, a return of 15 shows
            ' "15 data is deleted."
            MsgBox(deletecnt & " data is deleted.", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "CALRITIX")

        Catch ex As Exception
            ' The error is logged and shown as a critical message, so a failed delete never
            ' reaches the success message.
            OutputLog(CLASS_NAME, "DeleteAllMeasData", 1, "Delete error" & ex.Message)
            MsgBox("DeleteAllMeasData Error:" & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
        End Try

    End Sub

End Class
