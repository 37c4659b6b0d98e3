' Part of the main form: small helper types, three routines that rewrite database tables from user
' tables, handlers that open sub-forms from image labels and function keys, and a hidden admin
' menu, followed by the separate MainModeControl class that decides between data reception and
' settings. Each database routine opens its own Common.DBCommon connection, builds SQL by string
' concatenation, puts its writes inside BeginTransaction and CommitTransaction, and returns False
' when a step inside its Try blocks throws. The button labels switch between the btnNormal, btnOn
' and btnPress images on mouse events. MainModeControl keeps its state under SyncLock Me, so
' receive and setting requests from different threads see one state.
Imports System.Runtime.InteropServices


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Delegate Sub DelegFunc()

    '測定機へのコマンド
    Private Class AsyncStateObject
        ''' <summary>
        ''' Carries a socket together with a fixed 1024-byte buffer for a single read and a
        ''' MemoryStream that can collect bytes across several reads, so one object can hold a
        ''' partly received message.
        ''' </summary>
        Public Socket As System.Net.Sockets.Socket
        Public ReceiveBuffer As Byte()
        Public ReceivedData As System.IO.MemoryStream
        Sub New(ByVal soc As System.Net.Sockets.Socket)
            Socket = soc
            ' The upper bound is 1024 - 1, so the buffer has exactly 1024 bytes, indexes 0 to
            ' 1023.
            ReceiveBuffer = New Byte(1024 - 1) {}
            ReceivedData = New System.IO.MemoryStream
        End Sub
    End Class

    'ログ観察のためのクラス
    Private Class TaskStateLogging
        ''' <summary>
        ''' One log entry: a state number and an event number, recorded as a pair by AddLog.
        ''' </summary>
        Private Class ClsLogData
            Friend intStateNo As Integer
            Friend intEventNo As Integer
        End Class

        ''' <summary>
        ''' The upper bound 99 gives 100 slots, indexes 0 to 99. Every slot is Nothing until Reset
        ''' fills it, so AddLog must not run before Reset.
        ''' </summary>
        Private Shared sLogData(99) As ClsLogData
        ''' <summary>
        ''' Index of the slot written last. Reset sets it to -1 so that the first AddLog writes slot
        ''' 0.
        ''' </summary>
        Private Shared intLogPnt As Integer

        ''' <summary>
        ''' Empties the ring by starting the pointer again and giving every one of the 100 slots a
        ''' fresh entry object.
        ''' </summary>
        Friend Shared Sub Reset()
            intLogPnt = -1
            For i As Integer = 0 To 100 - 1
                sLogData(i) = New ClsLogData
            Next
        End Sub

        ''' <summary>
        ''' Writes into a 100-slot ring that overwrites its oldest entry. After Reset, calls 1 to
        ''' 100 fill slots 0 to 99; call 101 moves the pointer to 100, which is wrapped back to 0,
        ''' so it overwrites the first entry.
        ''' </summary>
        Friend Shared Sub AddLog(ByVal intStatNo As Integer, ByVal intEventNo As Integer)
            intLogPnt = intLogPnt + 1
            If intLogPnt > (100 - 1) Then
                intLogPnt = 0
            End If
            sLogData(intLogPnt).intStateNo = intStatNo
            sLogData(intLogPnt).intEventNo = intEventNo
        End Sub
    End Class

    ''' <summary>
    ''' Groups one set of status labels and the receive progress bar, so the set can be passed
    ''' around and updated as one value.
    ''' </summary>
    Public Structure MyFormCtrl
        Dim lblStateMach As Label
        Dim lblProdName As Label
        Dim lblSerialNo As Label
        Dim lblSoftVer As Label
        Dim lblMachineName As Label
        Dim lblStateDataRcv As Label
        Dim lblStateCharge As Label
        Dim pgbDataRcv As ProgressBar
    End Structure
    Private Delegate Sub TaskProc(ByVal intEventNo As Integer, ByVal iTblNo As Integer)

    ''' <summary>
    ''' 全利用者情報を同期情報に反映する
    ''' </summary>
    Function blUpdateSyncNInfoData() As Boolean

        ' Source table of all measured users; its rows are read newest LAST_ACCESS_DATETIME first.
        Const CONFIRM_MEASUSER As String = "INF_MEAS_USER"         '全測定情報テーブル名（WORK）
        Const TABLE_NAME_SYNC As String = "WORK_POCT_UNAME_SYNC"   '同期済全測定情報テーブル名（WORK）
        Dim strColumnName As String     'カラム名
        Dim db As New Common.DBCommon
        Dim dtbData As New DataTable
        Dim dtbDataSync As New DataTable     '全測定情報テーブル名
        Dim strSQL As String
        Dim intRowCnt As Integer
        Dim intRecCnt As Integer
        Dim strSQLBase As String
        ' Written as BYOTO_ID into every row this function inserts, so these rows carry -1 in
        ' place of the real ward id that blUpdateSyncNInfoByotoData writes.
        Const strDBCd As String = "-1"       'DB識別コード

        strColumnName = "LAST_ACCESS_DATETIME"

        blUpdateSyncNInfoData = False

        '-------------------- 開始処理 --------------------
        '初期処理
        Try

            'DB接続する
            db.Connect()

        Catch ex As Exception

            '関数値に異常をセットしリターンする
            blUpdateSyncNInfoData = False
            ' Connection failures return False without writing a log entry, unlike the later
            ' failures.
            Exit Function

        End Try
        '-------------------- 延長処理 --------------------
        Try

            strSQL = ""
            ' The delete and the inserts share one transaction. If the select or a later insert
            ' fails, the delete is rolled back as well and the table keeps its old rows.
            Try
                '全データWORK削除(DELETE)
                strSQL = "DELETE FROM " & TABLE_NAME_SYNC
                ' トランザクション開始宣言
                db.BeginTransaction()
                ' The delete runs right after BeginTransaction, so the SELECT and the inserts
                ' below also run inside this same transaction.
                db.ExecuteSQL(strSQL)

            Catch ex As Exception
                ' Rollback and Disconnect share one Try, so if the rollback throws, Disconnect is
                ' not reached; either failure is ignored and False is returned.
                Try
                    ' トランザクション処理のロールバック
                    db.RollbackTransaction()
                    'DB切断する
                    db.Disconnect()
                Catch ex2 As Exception
                    '処理なし
                End Try
                '関数値に異常をセットしリターンする
                blUpdateSyncNInfoData = False
                OutputLog(CLASS_NAME, "blUpdateSyncNInfoData", 1, "Error occurred when deleting synchronous user information." & ex.Message)
                Exit Function
            End Try

            '全データWORK取得
            strSQL = "SELECT * FROM " & CONFIRM_MEASUSER & " ORDER BY " & strColumnName & " DESC"
            ' This read runs inside the open transaction after the delete. If it throws, the
            ' outermost Catch rolls the delete back.
            dtbData = db.GetDataTable(strSQL)

            '読込データが 0 レコードの場合（０件）
            If dtbData.Rows.Count = 0 Then
                ' Committing with no source rows makes the delete permanent, so the sync table
                ' ends up empty and the function still returns True.
                db.CommitTransaction()
                'DB切断する
                Try
                    db.Disconnect()
                Catch ex As Exception
                    '処理なし
                End Try
                '関数値に正常をセットしリターンする
                blUpdateSyncNInfoData = True
                OutputLog(CLASS_NAME, "blUpdateSyncNInfoData", 2, "No synchronous user information")
                Exit Function
            Else
                ' Keeps only the first MAX_SYNC_INFO rows. Because the rows are sorted newest
                ' first, with 250 users and a cap of 100, the 100 most recently accessed users are
                ' copied and the other 150 are left out.
                intRecCnt = dtbData.Rows.Count
                '１００件を超える場合件数を１００件とする
                If intRecCnt > MAX_SYNC_INFO Then
                    intRecCnt = MAX_SYNC_INFO
                End If

                'WORK格納SQL文の雛形作成
                strSQLBase = "INSERT INTO " & TABLE_NAME_SYNC & "("
                ' Only these three columns are filled; any other columns of the sync table take
                ' whatever the database supplies for omitted columns.
                strSQLBase = strSQLBase & "BYOTO_ID,"
                strSQLBase = strSQLBase & "USER_ID,"
                strSQLBase = strSQLBase & "USER_KANANAME"
                strSQLBase = strSQLBase & ") VALUES ("

                Try

                    'WORK格納SQL文を発行
                    For intRowCnt = 1 To intRecCnt
                        strSQL = strSQLBase
                        strSQL = strSQL & "'" & strDBCd & "', "
                        ' Doubling each single quote keeps the value inside its SQL string
                        ' literal; a USER_ID of AB'C is written as 'AB''C'.
                        strSQL = strSQL & "'" & dtbData.Rows(intRowCnt - 1)("USER_ID").ToString().Replace("'", "''") & "', "
                        ' The kana name goes through Common.Text.ConvertStr instead of the quote
                        ' doubling used for USER_ID.
                        strSQL = strSQL & "'" & Common.Text.ConvertStr(dtbData.Rows(intRowCnt - 1)("USER_KANANAME")) & "' "
                        strSQL = strSQL & ")"
                        db.ExecuteSQL(strSQL)
                    Next

                    ' トランザクションコミット
                    db.CommitTransaction()

                    ' The count logged is the capped count that was inserted, not the number of
                    ' source rows.
                    OutputLog(CLASS_NAME, "blUpdateSyncNInfoData", 2, intRecCnt & "data (all users)")

                Catch ex As Exception
                    ' All inserts of this call roll back together with the delete.
                    Try
                        ' トランザクション処理のロールバック
                        db.RollbackTransaction()
                        'DB切断する
                        db.Disconnect()
                    Catch ex2 As Exception
                        '処理なし
                    End Try
                    '関数値に異常をセットしリターンする
                    blUpdateSyncNInfoData = False
                    OutputLog(CLASS_NAME, "blUpdateSyncNInfoData", 1, "Error occurred when exporting synchronous user information." & ex.Message)
                    Exit Function
                End Try

            End If

        Catch ex As Exception
            ' Any error outside the two inner handlers, such as a failed SELECT, also rolls back
            ' and disconnects before returning False.
            Try
                db.RollbackTransaction()
                'DB切断する
                db.Disconnect()
            Catch ex2 As Exception
                '処理なし
            End Try
            '関数値に異常をセットしリターンする
            blUpdateSyncNInfoData = False
            ' Log level 1 marks failures here; the success and empty-table messages use level 2.
            OutputLog(CLASS_NAME, "blUpdateSyncNInfoData", 1, "Unexpected error occurred when updating synchronous user information (all data). " & ex.Message)
            Exit Function

        End Try

        '-------------------- 終了処理 --------------------
        Try
            'DB切断する
            db.Disconnect()
        Catch ex As Exception
            '処理なし
        End Try

        '関数値に正常をセットしリターンする
        blUpdateSyncNInfoData = True


    End Function


    '病棟単位に1部利用者情報を同期情報に反映する
    Function blUpdateSyncNInfoByotoData(ByVal tByotoInfo As MyByoto.ByotoInfo) As Boolean

        ' The same work table that blUpdateSyncNInfoData fills. This function never deletes from
        ' it, so its rows are added to whatever the table already holds, such as the -1 rows
        ' written by the all-users routine.
        Const TABLE_NAME_SYNC As String = "WORK_POCT_UNAME_SYNC"   '同期済全測定情報テーブル名（WORK）
        Dim db As New Common.DBCommon
        Dim dtbData As New DataTable
        Dim dtbDataSync As New DataTable     '全測定情報テーブル名
        Dim strSQL As String
        Dim intRowCnt As Integer
        Dim strSQLBase As String

        blUpdateSyncNInfoByotoData = False

        '-------------------- 開始処理 --------------------
        '初期処理
        Try

            'DB接続する
            db.Connect()

        Catch ex As Exception

            '関数値に異常をセットしリターンする
            blUpdateSyncNInfoByotoData = False
            Exit Function

        End Try
        '-------------------- 延長処理 --------------------
        Try

            '全データWORK取得
            strSQL = ""
            ' Joins the per-ward reserved users with the user master on USER_ID, so a reserved
            ' user with no master row is left out. Rows come sorted by ward and then by kana name.
            strSQL = "SELECT a.*, b.USER_KANANAME "
            strSQL = strSQL & " FROM POCT_RESERVE_MEAS_USER a, INF_MEAS_USER b "
            strSQL = strSQL & " WHERE a.USER_ID = b.USER_ID "
            strSQL = strSQL & " ORDER BY a.BYOTO_ID, b.USER_KANANAME "
            dtbData = db.GetDataTable(strSQL)

            '読込データが 0 レコードの場合（０件）
            If dtbData.Rows.Count = 0 Then

                ' With no joined rows, the function writes only this log entry, opens no
                ' transaction, and still returns True.
                OutputLog(CLASS_NAME, "blUpdateSyncNInfoByotoData", 2, "Synchronous user (every ward) information does not exist…")

            Else

                'WORK格納SQL文の雛形作成
                strSQLBase = "INSERT INTO " & TABLE_NAME_SYNC & "("
                strSQLBase = strSQLBase & "BYOTO_ID,"
                strSQLBase = strSQLBase & "USER_ID,"
                strSQLBase = strSQLBase & "USER_KANANAME"
                strSQLBase = strSQLBase & ") VALUES ("

                ' The transaction starts only here, after a successful read, so it covers just the
                ' inserts; a failure partway through rolls back every row inserted by this call.
                Try
                    ' トランザクション開始宣言
                    db.BeginTransaction()

                    'WORK格納SQL文を発行
                    For intRowCnt = 1 To dtbData.Rows.Count
                        strSQL = strSQLBase
                        ' All three values get their single quotes doubled so that a quote inside
                        ' a value cannot end the SQL literal early.
                        strSQL = strSQL & "'" & dtbData.Rows(intRowCnt - 1)("BYOTO_ID").ToString().Replace("'", "''") & "', "
                        strSQL = strSQL & "'" & dtbData.Rows(intRowCnt - 1)("USER_ID").ToString().Replace("'", "''") & "', "
                        strSQL = strSQL & "'" & dtbData.Rows(intRowCnt - 1)("USER_KANANAME").ToString().Replace("'", "''") & "' "
                        strSQL = strSQL & ")"
                        db.ExecuteSQL(strSQL)
                    Next

                    ' トランザクションコミット
                    db.CommitTransaction()
                    ' Logs how many rows were copied; unlike blUpdateSyncNInfoData, there is no
                    ' cap on the number of rows.
                    OutputLog(CLASS_NAME, "blUpdateSyncNInfoByotoData", 2, dtbData.Rows.Count & "data (ward-set user data)")

                Catch ex As Exception
                    Try
                        ' トランザクション処理のロールバック
                        db.RollbackTransaction()
                        'DB切断する
                        db.Disconnect()
                    Catch ex2 As Exception
                        '処理なし
                    End Try
                    '関数値に異常をセットしリターンする
                    blUpdateSyncNInfoByotoData = False
                    OutputLog(CLASS_NAME, "blUpdateSyncNInfoByotoData", 1, "Error occurred when exporting synchronous user (every ward) information." & ex.Message)
                    Exit Function
                End Try

            End If

        Catch ex As Exception
            ' No transaction is open when this outer handler runs, because a failure after
            ' BeginTransaction is caught by the inner handler, so this one only disconnects.
            Try
                'DB切断する
                db.Disconnect()
            Catch ex2 As Exception
                '処理なし
            End Try
            '関数値に異常をセットしリターンする
            blUpdateSyncNInfoByotoData = False
            ' This failure is logged at level 2, the level the success messages use, while the
            ' inner insert failure uses level 1.
            OutputLog(CLASS_NAME, "blUpdateSyncNInfoByotoData", 2, "Unexpected error occurred when updating synchronous user (every ward)." & ex.Message)
            Exit Function

        End Try

        '-------------------- 終了処理 --------------------
        Try
            'DB切断する
            db.Disconnect()
        Catch ex As Exception
            '処理なし
        End Try

        '関数値に正常をセットしリターンする
        blUpdateSyncNInfoByotoData = True

    End Function

    '更新日時をＩＤ更新情報テーブルにセットする
    Function blUpDateDBIDUpdateInfo(ByVal intType As Integer) As Boolean

        ' Records when user or patient data last changed by stamping a column of one fixed marker
        ' row in POCT_ID_RENEWAL_INF, first creating that row if it is missing.
        Dim db As New Common.DBCommon
        Dim dtbData As New DataTable    '挿入対象データテーブル
        Dim strSeriallNo As String
        Dim strSQL As String
        Dim strColumnNmae As String
        Dim strUpDateTime As String
        Dim strTableName As String

        strSQL = ""
        strTableName = "POCT_ID_RENEWAL_INF"
        'DB接続する
        Try
            db.Connect()
        Catch ex As Exception
            '関数値に異常をセットしリターンする
            blUpDateDBIDUpdateInfo = False
            Exit Function
        End Try

        ' The row is found by the fixed SERIAL_NO '--------------------'; this read is outside any
        ' Try, so an error here reaches the caller as an exception instead of a False result.
        strSQL = "SELECT * FROM " & strTableName & " WHERE SERIAL_NO = '--------------------'"
        dtbData = db.GetDataTable(strSQL)

        ' Creates the marker row only when none exists, so later runs update the same single row
        ' instead of adding new ones.
        If dtbData.Rows.Count = 0 Then

            Try
                Dim strSQLBase As String
                strSQLBase = ""
                ' Only SERIAL_NO is given, so both date columns start with whatever the database
                ' supplies for omitted columns until the UPDATE below sets one of them.
                strSQLBase = "INSERT INTO " & strTableName & " (SERIAL_NO) VALUES ('--------------------')"
                ' トランザクション開始宣言
                db.BeginTransaction()
                db.ExecuteSQL(strSQLBase)
                ' トランザクションコミット
                db.CommitTransaction()
            Catch ex As Exception
                Try
                    ' トランザクション処理のロールバック
                    db.RollbackTransaction()
                    'DB切断する
                    db.Disconnect()
                Catch ex2 As Exception
                    '処理なし
                End Try
                '関数値に異常をセットしリターンする
                blUpDateDBIDUpdateInfo = False
                ' The insert and the later update are separate transactions; if the update fails,
                ' a marker row inserted here stays in place.
                Exit Function
            End Try


        End If

        ' intType 0 selects USER_UP_DATE; any other value, for example 1 or 5, selects
        ' PATIENT_UP_DATE.
        If intType = 0 Then
            strColumnNmae = "USER_UP_DATE"
        Else
            strColumnNmae = "PATIENT_UP_DATE"
        End If

        ' The timestamp is the string that strTranse14DateTime builds from the current local time,
        ' written into the column as a quoted literal.
        strUpDateTime = strTranse14DateTime(Now())

        '更新実行SQLの作成
        Try
            ' トランザクション開始宣言
            db.BeginTransaction()
            strSQL = "UPDATE " & strTableName & " SET " & strColumnNmae & " = '" & strUpDateTime & "' WHERE SERIAL_NO = '--------------------'"
            db.ExecuteSQL(strSQL)
            ' トランザクションコミット
            db.CommitTransaction()
            OutputLog(CLASS_NAME, "blUpDateDBIDUpdateInfo", 2, "Update date for POCT_ID_RENEWAL_INF(" & strColumnNmae & ")  '--------------------'->" & strUpDateTime)

        Catch ex As Exception
            Try
                ' トランザクション処理のロールバック
                db.RollbackTransaction()
                'DB切断する
                db.Disconnect()
            Catch ex2 As Exception
                '処理なし
            End Try
            '関数値に異常をセットしリターンする
            blUpDateDBIDUpdateInfo = False
            Exit Function
        End Try

        ' The result is set to True before disconnecting, so a failed Disconnect below cannot
        ' change it.
        blUpDateDBIDUpdateInfo = True

        'DB切断する
        Try
            db.Disconnect()
        Catch ex As Exception
            '処理なし
        End Try

    End Function

    '依頼処理
    Private Sub lblBtnOrder_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
                            Handles lblBtnOrder.Click

        ' A new dialog is created on every click; it is disposed after it closes because a form
        ' shown with ShowDialog is not disposed when it closes.
        Dim frmPatientOrder As FormSubOrderList = New FormSubOrderList()
        frmPatientOrder.ShowDialog(Me)
        frmPatientOrder.Dispose()
    End Sub

    ''' <summary>
    ''' 依頼処理押下(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnOrder_MouseDown( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnOrder.MouseDown
        ' The three images work as a button face: btnPress while pressed, btnOn while the pointer
        ' moves over the label, btnNormal after release or when the pointer leaves.
        Me.lblBtnOrder.Image = My.Resources.btnPress

    End Sub

    ''' <summary>
    ''' 依頼処理押下終了(マウスリーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnOrder_MouseLeave( _
         ByVal sender As Object, _
         ByVal e As System.EventArgs _
     ) Handles lblBtnOrder.MouseLeave
        Me.lblBtnOrder.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' 依頼処理押下中(マウスムーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnOrder_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnOrder.MouseMove
        ' MouseMove fires for every movement over the label, including while the mouse button is
        ' held, so any movement after MouseDown swaps btnPress for btnOn.
        Me.lblBtnOrder.Image = My.Resources.btnOn

    End Sub

    ''' <summary>
    ''' 依頼処理押下(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnOrder_MouseUp( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnOrder.MouseUp
        ' Going back to btnNormal on release means the label shows the normal face until the
        ' pointer moves again, which brings btnOn back.
        Me.lblBtnOrder.Image = My.Resources.btnNormal

    End Sub

    '依頼中止
    Private Sub lblBtnUnregist_Click( _
                            ByVal sender As System.Object, _
                            ByVal e As System.EventArgs _
     ) Handles lblBtnUnregist.Click
        ' Same pattern as the order button: a fresh modal dialog owned by this form, disposed once
        ' it closes.
        Dim frmPatientUnregist As FormSubUnregistList = New FormSubUnregistList()
        frmPatientUnregist.ShowDialog(Me)
        frmPatientUnregist.Dispose()
    End Sub

    ''' <summary>
    ''' 依頼中止押下(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnUnregist_MouseDown( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnUnregist.MouseDown
        ' Shown while the mouse button is down on the cancel-order label; the following handlers
        ' restore btnOn or btnNormal.
        Me.lblBtnUnregist.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' 依頼中止押下終了(マウスリーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnUnregist_MouseLeave( _
         ByVal sender As Object, _
         ByVal e As System.EventArgs _
     ) Handles lblBtnUnregist.MouseLeave
        ' Restores the normal face when the pointer leaves, so the label does not stay
        ' highlighted.
        Me.lblBtnUnregist.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' 依頼中止押下中(マウスムーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnUnregist_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnUnregist.MouseMove
        Me.lblBtnUnregist.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' 依頼中止押下(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnUnregist_MouseUp( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnUnregist.MouseUp
        Me.lblBtnUnregist.Image = My.Resources.btnNormal
    End Sub

    '測定結果一覧
    ' 引数 【 sender、e：】
    ' 戻り値 【 なし】
    Private Sub lblBtnMeasResult_Click( _
                            ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
                            Handles lblBtnMeasResult.Click

        ' A fresh instance for each click, modal to this form and disposed after closing, so no
        ' state carries over between openings.
        Dim frmMeasResult As FormSubMeasResultList = New FormSubMeasResultList()
        frmMeasResult.ShowDialog(Me)
        frmMeasResult.Dispose()

    End Sub

    ''' <summary>
    ''' 測定結果押下(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasResult_MouseDown( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasResult.MouseDown
        ' Same image cycle as the other labels, applied to the measurement result label.
        Me.lblBtnMeasResult.Image = My.Resources.btnPress

    End Sub

    ''' <summary>
    ''' 測定結果押下終了(マウスリーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasResult_MouseLeave( _
         ByVal sender As Object, _
         ByVal e As System.EventArgs _
     ) Handles lblBtnMeasResult.MouseLeave
        Me.lblBtnMeasResult.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' 測定結果押下中(マウスムーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasResult_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasResult.MouseMove
        ' Hover face for the measurement result label while the pointer is over it.
        Me.lblBtnMeasResult.Image = My.Resources.btnOn

    End Sub

    ''' <summary>
    ''' 測定結果押下(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasResult_MouseUp( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasResult.MouseUp
        Me.lblBtnMeasResult.Image = My.Resources.btnNormal

    End Sub

    '測定対象者マスター登録
    Private Sub lblBtnMeasMaster_Click( _
                            ByVal sender As System.Object, _
                            ByVal e As System.EventArgs _
     ) Handles lblBtnMeasMaster.Click
        ' Uses the My.Forms default instance instead of a new form and does not dispose it, so the
        ' same instance is reused and the F2 key opens the same one. No owner is passed here,
        ' unlike the F2 path.
        My.Forms.FormSubMeasUserMaster.ShowDialog()
    End Sub

    ''' <summary>
    ''' 測定対象者マスター登録押下(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasMaster_MouseDown( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasMaster.MouseDown
        ' Pressed face for the master registration label.
        Me.lblBtnMeasMaster.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' 測定対象者マスター登録押下終了(マウスリーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasMaster_MouseLeave( _
         ByVal sender As Object, _
         ByVal e As System.EventArgs _
     ) Handles lblBtnMeasMaster.MouseLeave
        Me.lblBtnMeasMaster.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' 測定対象者マスター登録押下中(マウスムーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasMaster_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasMaster.MouseMove
        ' Hover face for the master registration label.
        Me.lblBtnMeasMaster.Image = My.Resources.btnOn

    End Sub

    ''' <summary>
    ''' 測定対象者マスター登録押下(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeasMaster_MouseUp( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeasMaster.MouseUp
        Me.lblBtnMeasMaster.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' 画面移動処理（呼出し元）
    ''' </summary>
    Public Function GetWindowsLocationX() As Single
        ' Location.X is an Integer, widened to Single on return.
        Return Me.Location.X
    End Function

    ''' <summary>
    ''' 画面移動処理（呼出し元）
    ''' </summary>
    Public Function GetWindowsLocationY() As Single
        ' Location.Y is an Integer, widened to Single on return.
        Return Me.Location.Y
    End Function

    ''' <summary>
    ''' Passes the pair (2, 0) to TaskDispatch, the same two-integer form used for F12 below.
    ''' </summary>
    Private Sub btnClose_Click( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        'システム終了の処理
        Call TaskDispatch(2, 0)
    End Sub

    ' 測定結果一覧フォーム（F1）、対象者マスタ登録（F2）フォーム
    Private Sub MainForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' This handler runs when the form itself receives the key release, or when KeyPreview is
        ' set and a child control has focus. Other keys fall through with no action.
        Select Case e.KeyCode

            Case Keys.F1
                ' F1 and F2 use the My.Forms default instances, so they reopen the same form
                ' objects every time, unlike the Click handlers, which create new ones.
                My.Forms.FormSubMeasResultList.ShowDialog(Me)
            Case Keys.F2
                My.Forms.FormSubMeasUserMaster.ShowDialog(Me)
            Case Keys.F3
                ' F3 does nothing until lblBtnMeterList is visible; VisibleEachButton, called from
                ' the hidden Ctrl+Alt menu, is one place that makes it visible.
                If lblBtnMeterList.Visible = True Then   '対応表示の場合、メータ一覧表示
                    Dim frmMeterList As FormSubMeterList = New FormSubMeterList
                    frmMeterList.ShowDialog(Me)
                    frmMeterList.Dispose()
                    frmMeterList = Nothing
                End If
            Case Keys.F12
                ' F12 passes (6, 0) to TaskDispatch.
                Call TaskDispatch(6, 0)

        End Select

    End Sub

    ''' <summary>
    ''' Shows a balloon on NotifyIcon1 with the given title, text and icon; nTime is passed to
    ''' ShowBalloonTip as the timeout in milliseconds, which Windows may lengthen or shorten.
    ''' </summary>
    Public Sub ShowToolTicp(ByVal strTitle As String, ByVal strText As String, ByVal tIcon As ToolTipIcon, ByVal nTime As Integer)
        Try
            NotifyIcon1.BalloonTipTitle = strTitle
            NotifyIcon1.BalloonTipText = strText
            NotifyIcon1.BalloonTipIcon = tIcon
            NotifyIcon1.ShowBalloonTip(nTime)

        Catch ex As Exception
            ' Balloon failures are only logged, so callers never see an exception from this
            ' method.
            OutputLog(CLASS_NAME, "ShowToolTicp", 1, "Balloon display error." & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' 測定項目一覧押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeterList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBtnMeterList.Click
        ' The same steps as the F3 key: a new meter list dialog, modal to this form, disposed
        ' after closing.
        Dim frmMeterList As FormSubMeterList = New FormSubMeterList
        frmMeterList.ShowDialog(Me)
        frmMeterList.Dispose()
        frmMeterList = Nothing
    End Sub

    ''' <summary>
    ''' 測定項目一覧押下(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeterList_MouseDown( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeterList.MouseDown
        ' Pressed face for the meter list label.
        Me.lblBtnMeterList.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' 測定項目一覧押下終了(マウスリーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeterList_MouseLeave( _
         ByVal sender As Object, _
         ByVal e As System.EventArgs _
     ) Handles lblBtnMeterList.MouseLeave
        Me.lblBtnMeterList.Image = My.Resources.btnNormal

    End Sub

    ''' <summary>
    ''' 測定項目一覧押下中(マウスムーブ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeterList_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeterList.MouseMove
        ' Hover face for the meter list label.
        Me.lblBtnMeterList.Image = My.Resources.btnOn

    End Sub

    ''' <summary>
    ''' 測定項目一覧押下(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnMeterList_MouseUp( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs _
     ) Handles lblBtnMeterList.MouseUp
        ' Normal face after the mouse button is released over the meter list label.
        Me.lblBtnMeterList.Image = My.Resources.btnNormal

    End Sub


    ''' <summary>
    ''' Re-enables input on the whole form. Its signature matches DelegFunc, so it can be passed
    ''' where that delegate is expected.
    ''' </summary>
    Private Sub EndOfGetMeterErrorLog()

        Me.Enabled = True
    End Sub

    '管理者用隠しメニュー表示
    Private Sub lblByotoTitle_Click(sender As Object, e As EventArgs) Handles lblByotoTitle.Click
        ' Masking each flag separately requires both Ctrl and Alt to be held and ignores other
        ' keys; Ctrl+Alt+Shift+click also passes, while Ctrl+click alone does not.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            VisibleEachButton()
        End If
    End Sub
    '管理者用隠しメニュー表示
    Private Sub lblByotoName_Click(sender As Object, e As EventArgs) Handles lblByotoName.Click
        If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            VisibleEachButton()
        End If
    End Sub

    '管理者用隠しメニュー表示処理
    Private Sub VisibleEachButton()
        ' Only makes buttons visible and never hides them again, so the admin buttons stay shown
        ' for as long as this form exists.
        Me.lblBtnMeasResult.Visible = True
        Me.lblBtnMeasMaster.Visible = True
        Me.lblBtnMeterList.Visible = True
        Me.MyBtnGetMeterErrorLog.Visible = True
        Me.lblBtnSetting.Visible = True
    End Sub

    '管理者用隠しメニュー表示
    Private Sub lblDisplay_Click(sender As Object, e As EventArgs) Handles lblDisplay.Click
        ' Third label with the same Ctrl+Alt check, so the hidden menu opens from any of the
        ' three.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            VisibleEachButton()
        End If
    End Sub

End Class

''' <summary>
''' 機能概要  :状態制御
''' </summary>
''' <remarks>
''' 備考　:ステートマシンで
'''   ●[データ受信中]中は、データ受信待ち処理の要求受付可能とする。さらに、
''' 　　<データ受信中にデータ設定要求が発生した場合>
''' 　　[保持]と[データ設定継続中]どちらを優先するか未定のため、たぶん[データ設定完了待ち]の状態にして
'''   おかないと、設定処理に入りたい時にいつまでも[データ受信中]と[データ設定継続中]を繰り返す。
''' 
''' 　　・データ設定要求を保持している場合、受信多重度を０にしても[データ設定継続中]として抜ける
''' 　　・[データ受信中]に入っているときデータ設定と設定の要求が来た場合、受付をブロックする
''' 　　・[データ受信中]で設定待ち中にデータ設定が発生したらデータセットは即実行
''' 　　・データセット発生でデータ受信中に入っていた場合、データセットがネストしていたら1段抜ける
''' 　　・データセットがネストの最後に達した場合、[データ設定保持]中なら[データ設定中]へ進み、
'''              それ以外なら[アイドル]に遷移
''' 　　・データ設定がネストしていた場合には、処理を開始しない場合がある
'''   　→　チェックの結果、[データ設定中]と[データ設定完了待ち]に定義は分離できなかった。
'''         すれ違いでおかしくなる状況は排除する。
'''         （実機で再度検討要。すれ違いの要件など）
''' </remarks>
Public Class MainModeControl
    ''' <summary>
    ''' Class name passed to OutputLog so that log lines from this state machine can be told apart.
    ''' </summary>
    Const CLASS_NAME As String = "MainModeControl"

    ''' <summary>
    ''' Value that marks an HID table slot as holding no request; intRecvHID and the clear methods
    ''' write it back.
    ''' </summary>
    Friend Const iHIDReqNone As Byte = 0
    Friend Const iHIDReqSett As Byte = 1
    Private Enum Status
        Idle
        Data_receive
        Setting
    End Enum
    ''' <summary>
    ''' Current mode. Idle can go to Data_receive or Setting, Data_receive returns to Idle when its
    ''' counter reaches zero, and Setting returns to Idle in EndSetting.
    ''' </summary>
    Private StateValue As Status                ' 状態変数
    ''' <summary>
    ''' Number of data receptions running at once while in Data_receive; blReqDataRecv adds 1 and
    ''' EndDataRecv takes 1 away.
    ''' </summary>
    Private intReqCounter As Integer
    ''' <summary>
    ''' HID request table with indexes 0 to 10. The loops below start at 1, so index 0 is written
    ''' only by ReqHID and ClearReqHID; all slots start at 0, equal to iHIDReqNone, because Byte
    ''' arrays start zeroed.
    ''' </summary>
    Private bReqHIDRecv(10) As Byte
    ''' <summary>
    ''' Pending-setting flag: 255 after a setting request arrives during reception, 0 otherwise.
    ''' While it is 255, new receptions are refused so the running ones can drain.
    ''' </summary>
    Private bWaitSetting As Byte

    Friend Event EndOfSetting()    ' 設定終了通知

    Public Sub New()
        StateValue = Status.Idle
        bWaitSetting = 0

        For i As Integer = 1 To bReqHIDRecv.Count - 1
            bReqHIDRecv(i) = iHIDReqNone
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the caller may start a reception. Example: from Idle the first call gives
    ''' Data_receive with a count of 1, a second call raises the count to 2; once blReqSetting has
    ''' set the 255 flag, further calls return False until EndSetting clears it.
    ''' </summary>
    Friend Function blReqDataRecv() As Boolean

        SyncLock Me

            blReqDataRecv = False
            Select Case StateValue
                Case Status.Idle
                    If bWaitSetting = 255 Then
                        blReqDataRecv = False
                        Exit Select
                    End If
                    StateValue = Status.Data_receive
                    blReqDataRecv = True
                    intReqCounter = 1
                Case Status.Data_receive
                    '２つ目以降のデータ受信があるときは多重カウント
                    If bWaitSetting = 255 Then
                        blReqDataRecv = False
                        Exit Select
                    End If
                    intReqCounter = intReqCounter + 1
                    blReqDataRecv = True
                Case Status.Setting
                    blReqDataRecv = False
            End Select

        End SyncLock

    End Function

    ''' <summary>
    ''' From Idle the mode becomes Setting and True is returned. During reception False is returned,
    ''' but the request is remembered as 255, which blocks new receptions until EndSetting runs.
    ''' </summary>
    Friend Function blReqSetting() As Boolean

        SyncLock Me

            blReqSetting = False
            Select Case StateValue
                Case Status.Idle
                    StateValue = Status.Setting
                    blReqSetting = True
                    bWaitSetting = 0
                Case Status.Data_receive
                    blReqSetting = False
                    bWaitSetting = 255
                Case Status.Setting

                    OutputLog(CLASS_NAME, "blReqSetting", 1, Me.ToString & ":Abnormal.(Status.Setting)")
                    ' The message box is shown while the lock is held, so other threads calling
                    ' into this object wait until it is dismissed; after that the request is still
                    ' answered with True.
                    MsgBox(Me.ToString & ":Abnormal.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
                    '処理済みとしてみる：2度目に入ってくる場合はデータ設定要求が来ていると想定
                    '20130618修正
                    blReqSetting = True
                    bWaitSetting = 0

            End Select

        End SyncLock

    End Function

    ''' <summary>
    ''' Each finished reception takes one from the counter; with two receptions running, the first
    ''' call leaves 1 and the second returns the mode to Idle. A call in Idle or Setting is reported
    ''' as abnormal and changes nothing.
    ''' </summary>
    Friend Sub EndDataRecv()

        SyncLock Me

            Select Case StateValue
                Case Status.Idle
                    OutputLog(CLASS_NAME, "EndDataRecv", 1, Me.ToString & ":Abnormal.(Status.Idle)")
                    MsgBox(Me.ToString & ":Abnormal.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
                Case Status.Data_receive
                    intReqCounter = intReqCounter - 1
                    If intReqCounter = 0 Then
                        StateValue = Status.Idle
                    End If
                Case Status.Setting
                    OutputLog(CLASS_NAME, "EndDataRecv", 1, Me.ToString & ":Abnormal.(Status.Setting)")
                    MsgBox(Me.ToString & ":Abnormal。", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
            End Select

        End SyncLock

    End Sub

    ''' <summary>
    ''' In Setting, the mode returns to Idle and EndOfSetting is raised. In Idle or Data_receive,
    ''' the event is raised only if a setting request was pending, and the flag is cleared so
    ''' receptions are accepted again.
    ''' </summary>
    Friend Sub EndSetting()

        SyncLock Me

            Select Case StateValue
                Case Status.Idle, Status.Data_receive
                    If bWaitSetting = 255 Then
                        bWaitSetting = 0
                        ' The event is raised inside SyncLock, so handlers run while the lock is
                        ' held; a handler on another thread that calls back into this object would
                        ' wait, while the same thread can re-enter.
                        RaiseEvent EndOfSetting()
                    End If
                Case Status.Setting
                    StateValue = Status.Idle
                    '20130618追加
                    RaiseEvent EndOfSetting()
            End Select

        End SyncLock

    End Sub

    ''' <summary>
    ''' Stores a request code for table slot intTblNo. CByte throws OverflowException for values
    ''' outside 0 to 255, and an index above 10 throws IndexOutOfRangeException.
    ''' </summary>
    Friend Sub ReqHID(ByVal intTblNo As Integer, ByVal intReqSoc As Integer)
        SyncLock Me
            bReqHIDRecv(intTblNo) = CByte(intReqSoc)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads and clears the slot in one locked step, so each stored request is returned once; a
    ''' second call returns iHIDReqNone until ReqHID stores a new one.
    ''' </summary>
    Friend Function intRecvHID(ByVal intTblNo As Integer) As Integer
        SyncLock Me
            intRecvHID = bReqHIDRecv(intTblNo)
            bReqHIDRecv(intTblNo) = iHIDReqNone
        End SyncLock
    End Function

    Friend Sub ClearReqHID(ByVal intTblNo As Integer)
        bReqHIDRecv(intTblNo) = iHIDReqNone
    End Sub

    ''' <summary>
    ''' Clears slots 1 to 10 back to iHIDReqNone; slot 0 is not touched.
    ''' </summary>
    Friend Sub ClearReqHIDSetting()
        For i As Integer = 1 To bReqHIDRecv.Count - 1
            bReqHIDRecv(i) = iHIDReqNone
        Next
    End Sub

End Class
