''' <summary>
''' A dialog that bulk-deletes patient records after asking the user to confirm. On load it opens
''' the main database and reads an options record keyed by this machine's name. That record's path,
''' connection settings and table name then open a second connection to the EHR-linked database. The
''' delete button either removes each patient returned by GetDeleteAllPatientData from both
''' databases, or empties the EHR-linked patient table alone, depending on the radio button. Both
''' connections stay open for the form's lifetime and are closed when it is disposed, while the
''' remaining handlers swap button images for hover, press and focus states.
''' </summary>
Public Class MSSubFormAllDeletePatientData

#Region "定数定義"
    ''' <summary>
    ''' Passed to MyCommon.OutputLog as the source name in every error log entry written by this
    ''' form.
    ''' </summary>
    Const CLASS_NAME As String = "MSSubFormAllDeletePatientData"
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Main database connection, opened in Load and shared by mPatientDao and mInfKarteOptionDao.
    ''' </summary>
    Private _db As Common.DBCommon
    ''' <summary>
    ''' EHR-linked database connection; its path and settings come from the options record, so it
    ''' can only be opened after that record is loaded.
    ''' </summary>
    Private _dbKarte As Common.DBCommonKarte

    Private mPatientDao As Common.DataPatientDao
    Private mInfKarteOptionDao As Common.DataInfKarteOptionDao
    Private mDataKartePatientDao As Common.DataKartePatientDao

#End Region

    Private Sub MSSubFormAllDeletePatientData_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Try
            mPatientDao = Nothing
            ' _db is disconnected before _dbKarte, so an exception here skips the second
            ' disconnect; any exception is only shown in a message box.
            _db.Disconnect()
            _db = Nothing
            _dbKarte.Disconnect()
            _dbKarte = Nothing
        Catch ex As Exception
            MsgBox("MSSubFormAllDeletePatientData_Disposed Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub MSSubFormAllDeletePatientData_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            _db = New Common.DBCommon
            _db.SetMdb("")
            _db.ConnectNew()

            mPatientDao = New Common.DataPatientDao(_db)
            mInfKarteOptionDao = New Common.DataInfKarteOptionDao(_db)
            ' The record is chosen by Environment.MachineName, so each workstation can point at
            ' its own EHR-linked database and table.
            mInfKarteOptionDao.LoadByTemId(Environment.MachineName)

            _dbKarte = New Common.DBCommonKarte
            ' GetRecord supplies the path here, the connection settings on the next line and the
            ' table name for the DAO, so LoadByTemId must run first.
            _dbKarte.SetMdb(mInfKarteOptionDao.GetRecord.KnjDbPath)
            _dbKarte.Connect(mInfKarteOptionDao.GetRecord)
            mDataKartePatientDao = New Common.DataKartePatientDao(_dbKarte, mInfKarteOptionDao.GetRecord.KnjTblName)

            btnDelete.Focus()

        Catch ex As Exception
            MsgBox("MSSubFormAllDeletePatientData_Load Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' 削除ボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        Dim sMsg As String
        Try

            ' The default text matches the per-patient delete; it is replaced when the EHR-linked
            ' radio button is checked.
            sMsg = "Remove the discharged patients without blood glucose data. Data cannot be restored once deleted. " & vbCrLf & _
                   "Are you sure to delete?"
            If rdoAllDeleteKartePatientData.Checked Then
                sMsg = "Delete All patient data from EHR-linked DB.Data cannot be restored once deleted. " & vbCrLf & _
                       "Are you sure to delete?"
            End If

            ' With OkCancel only Cancel returns early; OK falls through to the delete chosen by
            ' the radio button.
            Select Case (MsgBox(sMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal Or MsgBoxStyle.Question, "Check"))
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select

            If rdoAllDeleteKartePatientData.Checked Then
                DeleteAllKartePatientData()
            Else
                DeleteAllPatientData()
            End If

        Catch ex As Exception
            ' The delete routines catch and report their own errors, so this mainly catches
            ' failures outside them.
            MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" + ex.Message)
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

    Private Sub btnDelete_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnDelete.MouseDown
        ' MouseMove below sets btnOn on every move, so a held press shows btnPress only until the
        ' pointer moves.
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

#Region "関数"


    ''' <summary>
    ''' recordCount acts as a status: -1 means a delete failed, 0 means nothing to delete, and any
    ''' higher value is the number of patients removed. With three target rows where the second
    ''' EHR-linked delete fails, it becomes -1, the loop stops, and both transactions roll back, so
    ''' none of the three deletions are kept.
    ''' </summary>
    Private Sub DeleteAllPatientData()
        Dim isTransactionBegin As Boolean = False
        Try
            Dim recordCount As Long = -1
            Dim isSuccess As Boolean = False

            Dim dtTarget As DataTable = mPatientDao.GetDeleteAllPatientData()

            If dtTarget IsNot Nothing AndAlso dtTarget.Rows.Count > 0 Then
                ' Transactions are opened on both databases only when rows exist, so the empty
                ' case never commits or rolls back.
                _db.BeginTransaction()
                _dbKarte.BeginTransaction()
                isTransactionBegin = True
                recordCount = 0
                Dim patId As String

                For i As Integer = 0 To dtTarget.Rows.Count - 1
                    ' NullConvert turns a null PATIENT_ID into a string before it is passed to
                    ' both deletes.
                    patId = Common.Text.NullConvert(dtTarget.Rows(i)("PATIENT_ID"))

                    ' PATIENT削除
                    isSuccess = mPatientDao.DeletePatientData(patId)
                    If Not isSuccess Then
                        recordCount = -1
                        Exit For
                    End If

                    ' KARTE_PATIENT削除
                    isSuccess = mDataKartePatientDao.DeleteKartePatientData(patId)
                    If Not isSuccess Then
                        recordCount = -1
                        Exit For
                    End If
                    ' A patient is counted only after both of its deletes report success.
                    recordCount += 1
                Next
            Else
                ' A Nothing or empty table also lands here and leads to the "does not exist"
                ' message.
                recordCount = 0
            End If

            If recordCount = -1 Then
                ' 失敗
                _db.RollbackTransaction()
                _dbKarte.RollbackTransaction()
                MsgBox("Unable to process delete.", MsgBoxStyle.OkOnly)
                Exit Sub

            ElseIf recordCount = 0 Then
                ' 削除対象データなし
                MsgBox("Data to delete does not exist.", MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                ' 成功
                _db.CommitTransaction()
                _dbKarte.CommitTransaction()
                MsgBox("Data of discharged patient with no blood glucose measurement is deleted.", MsgBoxStyle.OkOnly)
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "DeleteAllPatientData", 1, "Delete error" + ex.Message)
            ' isTransactionBegin keeps an exception raised before BeginTransaction from rolling
            ' back transactions that were never started.
            If isTransactionBegin Then
                _db.RollbackTransaction()
                _dbKarte.RollbackTransaction()
            End If
            MsgBox("DeleteAllPatientData Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' recordCount first holds the row count from GetCountKartePatientData and is then reused as a
    ''' status. For example, a count of 250 opens the transaction, and a successful delete sets it
    ''' to 1, not 250, which leads to the commit.
    ''' </summary>
    Private Sub DeleteAllKartePatientData()
        Dim isTransactionBegin As Boolean = False
        Try
            Dim recordCount As Long = -1
            Dim isSuccess As Boolean = False

            recordCount = mDataKartePatientDao.GetCountKartePatientData()

            ' A count of zero or less, or a missing connection, skips the transaction and reports
            ' that there is nothing to delete.
            If _dbKarte IsNot Nothing AndAlso recordCount > 0 Then
                _dbKarte.BeginTransaction()
                isTransactionBegin = True
                recordCount = 0
                ' All rows go in one DAO call, so success or failure applies to the whole table.
                isSuccess = mDataKartePatientDao.DeleteAllKartePatientData()
                If Not isSuccess Then
                    recordCount = -1
                Else
                    recordCount = 1
                End If
            Else
                recordCount = 0
            End If

            If recordCount = -1 Then
                ' 失敗
                _dbKarte.RollbackTransaction()
                MsgBox("Unable to process delete.", MsgBoxStyle.OkOnly)
                Exit Sub

            ElseIf recordCount = 0 Then
                ' 削除対象データなし
                MsgBox("Data to delete does not exist.", MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                ' 成功
                _dbKarte.CommitTransaction()
                MsgBox("Data of All patient from EHR-linked DB is deleted.", MsgBoxStyle.OkOnly)
            End If

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "DeleteAllKartePatientData", 1, "Delete error" + ex.Message)
            ' Only the EHR-linked transaction is rolled back, because this path never opens one on
            ' the main database.
            If isTransactionBegin Then
                _dbKarte.RollbackTransaction()
            End If
            MsgBox("DeleteAllKartePatientData Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

#End Region

End Class
