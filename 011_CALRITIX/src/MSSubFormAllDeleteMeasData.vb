' Bulk-deletes stored measurement records in one of two modes: records dated a given number of
' years before each patient's own latest measurement, or records before a date picked on the form.
' Load sets the defaults and opens one database connection, which the data-access object wraps and
' the Disposed handler releases. The delete button runs input validation, then a confirmation
' prompt, then DeleteAllMeasData, which reports how many records went. The radio buttons only
' switch which input is enabled, and the remaining handlers swap button images.
Option Explicit On

Imports LogLibrary

Public Class MSSubFormAllDeleteMeasData
    Private Const CLASS_NAME As String = "MSSubFormAllDeleteMeasData"
    ''' <summary>
    ''' Created and connected in Load and disposed in the Disposed handler; mclsDataHinkaiDao runs
    ''' its queries through this same instance.
    ''' </summary>
    Private _db As Common.DBCommon
    Private mclsDataHinkaiDao As Common.DataHinkaiDao

    Private Sub MSSubFormAllDeleteMeasData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both modes start on the same two-year window, so switching the radio button does not
            ' change the default range.
            txtLastMeasDate.Text = "2"
            dtpFixedDate.Value = Now.AddYears(-2)
            rdoLastMeasDate.Checked = True

            ' Called directly because setting Checked raises CheckedChanged only when the value
            ' actually changes, so an already-checked button would leave the enabled states unset.
            rdoChecked()

            _db = New Common.DBCommon()
            _db.SetMdb("")
            _db.ConnectNew()

            ' Must follow ConnectNew so the data-access object receives an open connection.
            mclsDataHinkaiDao = New Common.DataHinkaiDao(_db)

            txtLastMeasDate.Focus()
        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteMeasData_Load Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub MSSubFormAllDeleteMeasData_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' The data-access reference is dropped before the connection it uses is disposed.
            mclsDataHinkaiDao = Nothing
            _db.Dispose()
            _db = Nothing
        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteMeasData_Disposed Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' InputCheck shows its own message on failure, so this handler only stops.
            If InputCheck() = False Then
                Exit Sub
            End If

            'ﾃﾞｰﾀ削除前に確認
            If rdoLastMeasDate.Checked = True Then
                ' The prompt wording follows the selected mode; anything but OK cancels without
                ' touching data.
                If MsgBox("Delete data " & txtLastMeasDate.Text & " years before the last measurement date." & vbNewLine & _
                        "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            Else
                If MsgBox("Delete data before " & dtpFixedDate.Value.ToString("yyyy/MM/dd") & "." & vbNewLine & _
                        "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
            End If

            ' DeleteAllMeasData catches and logs its own errors, so this handler's catch only
            ' covers validation and the prompts.
            DeleteAllMeasData()

        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" & ex.Message)
            MsgBox("btnDelete_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox("btnClose_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub rdoLastMeasDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLastMeasDate.CheckedChanged
        Try
            rdoChecked()

        Catch ex As Exception
            MsgBox("rdoLastMeasDate_CheckedChanged Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub rdoFixedDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoFixedDate.CheckedChanged
        Try
            rdoChecked()

        Catch ex As Exception
            MsgBox("rdoFixedDate_CheckedChanged Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Delete button images: hover while the mouse moves over it, pressed on mouse down or keyboard
    ''' focus, normal on mouse up, mouse leave or focus loss.
    ''' </summary>
    Private Sub btnDelete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseDown

        Me.btnDelete.Image = My.Resources.btnPress

    End Sub

    Private Sub btnDelete_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.MouseLeave

        Me.btnDelete.Image = My.Resources.btnNormal

    End Sub

    Private Sub btnDelete_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseMove

        Me.btnDelete.Image = My.Resources.btnOn

    End Sub

    Private Sub btnDelete_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseUp

        Me.btnDelete.Image = My.Resources.btnNormal

    End Sub

    Private Sub btnDelete_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Enter

        Me.btnDelete.Image = My.Resources.btnPress

    End Sub

    Private Sub btnDelete_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Leave

        Me.btnDelete.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' Same image scheme as the delete button.
    ''' </summary>
    Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown

        Me.btnClose.Image = My.Resources.btnPress

    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave

        Me.btnClose.Image = My.Resources.btnNormal

    End Sub

    Private Sub btnClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove

        Me.btnClose.Image = My.Resources.btnOn

    End Sub

    Private Sub btnClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp

        Me.btnClose.Image = My.Resources.btnNormal

    End Sub

    Private Sub btnClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Enter

        Me.btnClose.Image = My.Resources.btnPress

    End Sub

    Private Sub btnClose_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Leave

        Me.btnClose.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' Keeps exactly the input that belongs to the checked radio button editable, so the other
    ''' value cannot be changed while unused.
    ''' </summary>
    Private Sub rdoChecked()
        Try
            If rdoLastMeasDate.Checked = True Then
                txtLastMeasDate.Enabled = True
            Else
                txtLastMeasDate.Enabled = False
            End If

            If rdoFixedDate.Checked = True Then
                dtpFixedDate.Enabled = True
            Else
                dtpFixedDate.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("rdoChecked Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    '入力チェック処理
    Private Function InputCheck() As Boolean
        ' Only the years mode is checked, because the date picker always holds a date. For
        ' example, "5" passes, "0" and "100" are rejected, "abc" makes CInt throw and is reported
        ' invalid, and "2.5" is rounded by CInt to 2 and passes.
        Try
            Dim rtn As Boolean = False

            ' 必須項目入力チェック
            If rdoLastMeasDate.Checked = True Then
                If txtLastMeasDate.Text = String.Empty Then
                    MsgBox("Enter the year of the last measurement date.")
                    Return rtn
                End If

                '年数入力チェック
                Try
                    Dim data As Integer = CInt(txtLastMeasDate.Text)
                    If data <= 0 OrElse 100 <= data Then
                        MsgBox("Enter the year of the last measurement date from 1 to 99. ")
                        Return rtn
                    End If
                Catch ex As Exception
                    MsgBox("The year of the last measurement date is invalid.")
                    Return rtn
                End Try
            End If

            rtn = True

            Return rtn
        Catch ex As Exception
            ' An unexpected failure counts as invalid input and shows no message.
            Return False
        End Try

    End Function

    '全計測データ削除処理
    Private Sub DeleteAllMeasData()
        ' cntHinkai holds the running total of deleted records, or -1 once any delete call reports
        ' failure.
        Try
            'ﾃﾞｰﾀ削除
            Dim cntHinkai As Long = 0
            Dim cntHinkaiWK As Long = 0

            If rdoLastMeasDate.Checked = True Then
                Dim dtHinkai As List(Of Common.DataHinkaiDao.DataHinkai)

                ' Every record is loaded into memory, so the per-patient cutoffs are worked out
                ' here rather than in the database.
                mclsDataHinkaiDao.Load()
                dtHinkai = mclsDataHinkaiDao.GetAll()
                ' For each distinct patient, the query sorts that patient's records by day, time
                ' and sequence, newest first, and takes the first day. First cannot fail, because
                ' the patient ID was taken from the same list.
                For Each PatientId As String In (From adl As Common.DataHinkaiDao.DataHinkai In dtHinkai Select adlPatientId = adl.PatientId).Distinct
                    '患者IDごとに最後に測定した日付を取得する
                    Dim lastMeasDay As String = (From pdl As Common.DataHinkaiDao.DataHinkai In dtHinkai Where pdl.PatientId = PatientId _
                        Order By pdl.MeasDay Descending, pdl.MeasTime Descending, pdl.MeasSeq Descending _
                        Select pdl.MeasDay).First()

                    '最後に測定した日から年数を引く
                    Dim MinusYears As Integer = CInt(-1 * CDbl(txtLastMeasDate.Text))
                    ' The cutoff is the latest day (eight-digit text) minus the entered years,
                    ' formatted back as yyyyMMdd. With "2", it is the same month and day two years
                    ' earlier; AddYears turns 29 February into 28 February in a non-leap year. The
                    ' years text is reparsed for every patient.
                    Dim dateDelete As String = CDate(Common.Text.GetDateByDigit8(lastMeasDay)).AddYears(MinusYears).ToString("yyyyMMdd")

                    '処理実施
                    cntHinkaiWK = mclsDataHinkaiDao.DeleteHinkaiDatabyPaitentMeasDay(PatientId, dateDelete)
                    ' One failing patient stops the loop and replaces the whole total with -1, so
                    ' counts from patients already handled are not reported.
                    If cntHinkaiWK = -1 Then
                        cntHinkai = -1
                        Exit For
                    End If
                    cntHinkai = cntHinkai + cntHinkaiWK
                Next
            Else
                '指定日以前の計測データを削除
                cntHinkai = mclsDataHinkaiDao.DeleteHinkaiDatabyMeasDay(dtpFixedDate.Value.ToString("yyyyMMdd"))
            End If

            ' The -1 failure marker is tested before zero, so a failure is never reported as
            ' "nothing to delete".
            If cntHinkai = -1 Then
                'ﾃﾞｰﾀ削除エラー終了
                MsgBox("Unable to process delete.")
                Exit Sub
            End If

            ' Zero means no record fell before any cutoff.
            If cntHinkai = 0 Then
                MsgBox("Data to delete does not exist.")
                Exit Sub
            End If

            ' In the years mode this is the sum across all patients.
            MsgBox(cntHinkai & " data is deleted.")
        Catch ex As Exception
            ' Logged with the same level and message prefix as btnDelete_Click.
            Call OutputLog(CLASS_NAME, "DeleteAllMeasData", 1, "Delete error" & ex.Message)
            MsgBox("DeleteAllMeasData Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub
End Class
