' Manages the DATA_POCT_UNREGIST table of glucose measurements held per terminal, identified by
' serial number, measurement day, time, sequence, glucose value and terminal ID. LoadbyTermId
' fills the shared _List through LoadDataTable for GetAll and GetDataCount, and other queries
' return only a count or the earliest measurement day. Regist writes a batch inside one
' transaction, checking each record with isExist and routing it to update or Insert. The write,
' delete and existence queries use the running computer's machine name as TERM_ID instead of the
' record's TermId. Several public methods catch errors, write them to the action log and error
' log, and turn them into a return value.
Imports POCTMng.Common
Imports LogLib.LogWriter
Namespace Common
''' <summary>
''' <b>タイトル     ［ＰＯＣＴ測定機能］DATA_POCT_UNREGISTアクセスクラス</b>
''' </summary>

Public Class DataPoctUnRegistDao
    Inherits BaseDao

    ''' <summary> レコードクラス </summary>
    Public Class Record
        ''' <summary> データシリアルNo </summary>
        Public Property SerialNo As String
        ''' <summary> データ測定日 </summary>
        Public Property MeasDay As String
        ''' <summary> データ測定時刻 </summary>
        Public Property MeasTime As String
        ''' <summary> データ測定シーケンス </summary>
        Public Property MeasSeq As String
        ''' <summary> データプロダクトコード </summary>
        Public Property ProductCd As String
        ''' <summary> データ患者コード </summary>
        Public Property PatientId As String
        ''' <summary> 測定者ID </summary>
        Public Property MeasUserid As String
        ''' <summary> 血糖値 </summary>
        Public Property Glucose As Integer
        ''' <summary> 血糖上下限フラグ </summary>
        Public Property HlFlg As String
        ''' <summary> データマーク </summary>
        Public Property Mark As String
        ''' <summary> 時間帯区分 </summary>
        Public Property MeasTz As String
        ''' <summary> 発生源  </summary>
        Public Property CauseFlg As String
        ''' <summary> センサLoTNO  </summary>
        Public Property SensorLotno As String
        ''' <summary> 患者ID照合状態 </summary>
        Public Property PatientIdStatus As String
        ''' <summary> 測定者ID照合状態  </summary>
        Public Property MeasUseridStatus As String
        ''' <summary> データ登録日時 YYYYMMDDhhmmss </summary>
        Public Property RegistDatetime As String
        ''' <summary> ソフトVer </summary>
        Public Property SoftVer As String
        ''' <summary> 端末ID </summary>
        Public Property TermId As String
        ''' <summary> オーダーNo </summary>
        Public Property OrderNo As String

    End Class

    ''' <summary> レコードリスト </summary>
    Private _List As New List(Of Record)

    ''' <summary> クラス名 </summary>
    Private Const CLASS_NAME As String = "DataPoctUnRegistDao"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        'テーブル名の設定
        _TableName = "DATA_POCT_UNREGIST"

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に引用符をエスケープする
    ''' </summary>
    Private Shared Function EscapeSql(ByVal prmValue As String) As String
        ' Doubling quotes keeps text inside its literal, so AB'C becomes AB''C; numeric GLUCOSE
        ' values are concatenated unquoted and do not pass through here.
        Return Replace(prmValue, "'", "''")
    End Function

    ''' <summary>
    ''' レコードリストを返す 
    ''' </summary>
    Public Function GetAll() As List(Of Record)
        ' This hands out the live _List, which the next LoadbyTermId clears in place.
        Return _List
    End Function
    ''' <summary>
    ''' データ件数を返す
    ''' </summary>
    Public Function GetDataCount() As Integer
        ' The count reflects the last load, not the table, and it is 0 before any load.
        Return _List.Count
    End Function

    ''' <summary> データテーブルの列値をオブジェクトに設定</summary>
    ''' <param name="prmdt">データテーブル</param>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)

        '最初にクリア
        _List.Clear()

        ' Because the list is cleared first, each load replaces the previous result entirely.
        For i = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)

            Dim rec As New Record

            With rec
                .SerialNo = NullConvert(dr("SERIAL_NO"))
                .MeasDay = NullConvert(dr("MEAS_DAY"))
                .MeasTime = NullConvert(dr("MEAS_TIME"))
                .MeasSeq = NullConvert(dr("MEAS_SEQ"))
                .ProductCd = NullConvert(dr("PRODUCT_CD"))
                .PatientId = NullConvert(dr("PATIENT_ID"))
                .MeasUserid = NullConvert(dr("MEAS_USERID"))
                ' Glucose is the only Integer property, so it uses NullConvertZero while the text
                ' columns use NullConvert.
                .Glucose = NullConvertZero(dr("GLUCOSE"))
                .HlFlg = NullConvert(dr("HL_FLG"))
                .Mark = NullConvert(dr("MARK"))
                .MeasTz = NullConvert(dr("MEAS_TZ"))
                .CauseFlg = NullConvert(dr("CAUSE_FLG"))
                .SensorLotno = NullConvert(dr("SENSOR_LOTNO"))
                .PatientIdStatus = NullConvert(dr("PATIENT_ID_STATUS"))
                .MeasUseridStatus = NullConvert(dr("MEAS_USERID_STATUS"))
                .RegistDatetime = NullConvert(dr("REGIST_DATETIME"))
                .SoftVer = NullConvert(dr("SOFT_VER"))
                ' TermId comes from the stored row here, even though Insert fills TERM_ID from the
                ' machine name.
                .TermId = NullConvert(dr("TERM_ID"))
                .OrderNo = NullConvert(dr("ORDER_NO"))
            End With

            'リストに追加
            _List.Add(rec)
        Next
    End Sub
    ''' <summary>
    ''' 端末IDが一致するレコードをロードする
    ''' </summary>
    Public Sub LoadbyTermId(ByVal prmTermId As String)

        '検索SQL
        Dim selectSQL As String = String.Empty
        '
        selectSQL = "SELECT * "
        selectSQL = selectSQL & " FROM " & _TableName
        selectSQL = selectSQL & " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        ' Rows with the same serial number come out together, ordered next by day, then time, then
        ' sequence.
        selectSQL = selectSQL & " ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ"
        'データ取得
        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        'VOにロード
        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' 該当端末の未登録件数取得
    ''' </summary>
    ''' <param name="prmTermId">端末ＩＤ</param>
    ''' <returns>未登録件数</returns>
    ''' <remarks></remarks>
    Public Function GetCountGbyTermId(ByVal prmTermId As String) As Integer

        '検索SQL
        Dim selectSQL As String = String.Empty
        ' On any failure the method logs and returns -1, so a caller can tell an error apart from
        ' a real count of 0.
        Try
            '
            selectSQL = "SELECT COUNT(*) "
            selectSQL = selectSQL & " FROM " & _TableName
            selectSQL = selectSQL & " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"

            'データ取得
            Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

            ' COUNT(*) yields one row, so cell (0, 0) holds the count; a table of Nothing is
            ' treated as 0.
            If Not dt Is Nothing Then
                Return NullConvertZero(dt.Rows(0)(0))
            Else
                Return 0
            End If

        Catch ex As Exception
            'ログテーブル書き込み
            WriteActionLog(OccuerdPointID.Data, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' 重複データを削除する
    ''' </summary>
    ''' <param name="prmSerialNo">データシリアルNo</param>
    ''' <param name="prmMeasDay">データ測定日</param>
    ''' <param name="prmMeasTime">データ測定時刻</param>
    ''' <param name="prmMeasSeq">測定シーケンス番号</param>
    ''' <param name="prmGlucose">血糖データ</param>
    ''' <remarks></remarks>
    Public Function DeleteSameDatainDataHinkai(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String) As Boolean
        ' The row must match the full measurement key plus glucose on this computer's terminal,
        ' and the Boolean from ExecuteSQL is returned as is.
        Try

            Dim delSql As String = String.Empty
            Dim delFlg As Boolean = False
            delSql = "DELETE "
            delSql = delSql & " FROM DATA_POCT_UNREGIST "
            delSql = delSql & " WHERE SERIAL_NO = '" & EscapeSql(prmSerialNo) & "'"
            delSql = delSql & " AND MEAS_DAY = '" & EscapeSql(prmMeasDay) & "'"
            delSql = delSql & " AND MEAS_TIME = '" & EscapeSql(prmMeasTime) & "'"
            delSql = delSql & " AND MEAS_SEQ = '" & EscapeSql(prmMeasSeq) & "'"
            ' CInt converts the glucose string before it is embedded as a number; a non-numeric
            ' string such as "abc" throws, and the Catch turns that into False.
            delSql = delSql & " AND GLUCOSE = " & CInt(prmGlucose) & ""
            ' TERM_ID is the local machine name, so only rows written from this computer are
            ' removed.
            delSql = delSql & " AND TERM_ID = '" & System.Environment.MachineName & "'"

            delFlg = My.Application.DB.ExecuteSQL(delSql)

            Return delFlg
        Catch ex As Exception
            'ログテーブル書き込み
            WriteActionLog(OccuerdPointID.Data, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Log.AddErrLog(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 最も小さい測定日（検索用途）
    ''' </summary>
    ''' <param>なし</param>
    ''' <returns>最も小さい測定日</returns>
    ''' <remarks></remarks>
    Public Function GetByMinMeasDay() As String

        '検索SQL
        Dim selectSQL As String = String.Empty
        '
        selectSQL = "SELECT MEAS_DAY"
        selectSQL = selectSQL & " FROM " & _TableName
        ' Only this computer's rows are considered, and the first row after the ascending sort
        ' holds the smallest MEAS_DAY.
        selectSQL = selectSQL & " WHERE TERM_ID = '" & System.Environment.MachineName & "'"
        selectSQL = selectSQL & " ORDER BY MEAS_DAY "
        'データ取得
        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)

        ' When this machine has no rows, the result is an empty string rather than Nothing.
        If dt.Rows.Count > 0 Then
            Return NullConvertNothing(dt.Rows(0)("MEAS_DAY"))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' 登録処理済のデータ(SERIAL_NO, MEAS_DAY,MEAS_TIME,GLUCOSE,TERM_ID)を削除
    ''' </summary>
    ''' <param name="prmSerialNo">シリアルNo</param>
    ''' <param name="prmMeasDay">測定日</param>
    ''' <param name="prmMeasTime">測定時刻</param>
    ''' <param name="prmGlucose">血糖値</param>
    ''' <returns>True:成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Function DeleteBy(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmGlucose As Integer) As Boolean

        '削除SQL
        Dim deleteSQL As String = String.Empty
        Dim deleteFlg As Boolean = False

        Try
            '削除SQL
            deleteSQL = "DELETE FROM " & _TableName
            ' Unlike isExist and update, this condition omits MEAS_SEQ, so every sequence sharing
            ' the serial number, day, time and glucose on this machine is removed together.
            deleteSQL = deleteSQL & " WHERE SERIAL_NO ='" & EscapeSql(prmSerialNo) & "'"
            deleteSQL = deleteSQL & " AND MEAS_DAY ='" & EscapeSql(prmMeasDay) & "'"
            deleteSQL = deleteSQL & " AND MEAS_TIME ='" & EscapeSql(prmMeasTime) & "'"
            deleteSQL = deleteSQL & " AND GLUCOSE =" & prmGlucose & ""
            deleteSQL = deleteSQL & " AND TERM_ID ='" & System.Environment.MachineName & "'"

            My.Application.DB.ExecuteSQL(deleteSQL)
            ' True is set whenever ExecuteSQL returns without throwing, regardless of its return
            ' value or how many rows it removed.
            deleteFlg = True

            Return deleteFlg

        Catch ex As Exception
            'ログテーブル書き込み
            WriteActionLog(OccuerdPointID.Data, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Log.AddErrLog(ex, "")
            ' deleteFlg is still False here, because the exception arose before it was set.
            Return deleteFlg
        End Try


    End Function

    'これ以降は更新処理のためのメソッド

    ''' <summary>
    ''' 存在を返す
    ''' </summary>
    ''' <param name="rec">レコード情報</param>
    ''' <returns>True:存在する、False:しない</returns>
    ''' <remarks></remarks>
    Public Function isExist(rec As Record) As Boolean

        '存在しなければInsert、存在すればupdate操作をする

        Dim selectSQL As String = "SELECT * FROM  " & _TableName
        ' This uses the same six-column condition as update's WHERE clause, so True means the
        ' following UPDATE targets an existing row.
        selectSQL = selectSQL & " WHERE SERIAL_NO ='" & EscapeSql(rec.SerialNo) & "'"
        selectSQL = selectSQL & "  AND   MEAS_DAY  ='" & EscapeSql(rec.MeasDay) & "'"
        selectSQL = selectSQL & "  AND   MEAS_TIME ='" & EscapeSql(rec.MeasTime) & "'"
        selectSQL = selectSQL & "  AND   MEAS_SEQ ='" & EscapeSql(rec.MeasSeq) & "'"
        selectSQL = selectSQL & "  AND   GLUCOSE =" & rec.Glucose & ""
        selectSQL = selectSQL & "  AND   TERM_ID ='" & System.Environment.MachineName & "'"

        Dim dt As DataTable = My.Application.DB.GetDataTable(selectSQL)
        ' Any matching row counts as existing. A query error is not caught here, so it propagates
        ' into Regist's rollback.
        Return dt.Rows.Count > 0

    End Function

    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <param name="prmList">レコードリスト</param>
    ''' <returns>True:成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Function Regist(prmList As List(Of Record)) As Boolean

        'トランザクション開始
        My.Application.DB.BeginTransaction()

        ' The transaction is opened before the loop so all records commit together; one failing
        ' insert or update rolls back every earlier change in the list and returns False. An empty
        ' list commits nothing and returns True.
        Try
            For i As Integer = 0 To prmList.Count - 1
                ' Example: a record matching a stored row on serial, day, time, sequence, glucose
                ' and this machine's terminal goes to update, while a new reading goes to Insert.
                If isExist(prmList(i)) Then
                    'Update
                    update(prmList(i))
                Else
                    'Insert
                    Insert(prmList(i))
                End If
            Next
            My.Application.DB.CommitTransaction()    'コミット
            Return True
        Catch ex As Exception
            'ログテーブル書き込み
            WriteActionLog(OccuerdPointID.Data, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Log.AddErrLog(ex, "")
            My.Application.DB.RollbackTransaction()                'ロールバック
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <param name="rec">レコード情報</param>
    Private Sub update(rec As Record)
        ' Every non-key column is rewritten for the row isExist found. GLUCOSE appears in both SET
        ' and WHERE with the same value, so it never changes. After the UPDATE, each record is
        ' passed to POCTCommon for the local warning log, so every overwrite leaves a trace.
        Dim updateSQL As String = ""

        updateSQL = "UPDATE " & _TableName & " SET "
        updateSQL = updateSQL & "  PRODUCT_CD ='" & EscapeSql(rec.ProductCd) & "'"
        updateSQL = updateSQL & ", PATIENT_ID='" & EscapeSql(rec.PatientId) & "'"
        updateSQL = updateSQL & ", MEAS_USERID='" & ConvertStr(rec.MeasUserid) & "'"
        updateSQL = updateSQL & ", GLUCOSE=" & rec.Glucose & ""
        updateSQL = updateSQL & ", HL_FLG='" & EscapeSql(rec.HlFlg) & "'"
        updateSQL = updateSQL & ", MARK='" & EscapeSql(rec.Mark) & "'"
        updateSQL = updateSQL & ", MEAS_TZ='" & EscapeSql(rec.MeasTz) & "'"
        updateSQL = updateSQL & ", CAUSE_FLG='" & EscapeSql(rec.CauseFlg) & "'"
        updateSQL = updateSQL & ", SENSOR_LOTNO='" & EscapeSql(rec.SensorLotno) & "'"
        updateSQL = updateSQL & ", PATIENT_ID_STATUS='" & EscapeSql(rec.PatientIdStatus) & "'"
        updateSQL = updateSQL & ", MEAS_USERID_STATUS='" & EscapeSql(rec.MeasUseridStatus) & "'"
        updateSQL = updateSQL & ", REGIST_DATETIME='" & EscapeSql(rec.RegistDatetime) & "'"
        updateSQL = updateSQL & ", SOFT_VER='" & EscapeSql(rec.SoftVer) & "'"
        updateSQL = updateSQL & ", ORDER_NO='" & EscapeSql(rec.OrderNo) & "'"

        updateSQL = updateSQL & " WHERE SERIAL_NO ='" & EscapeSql(rec.SerialNo) & "'"
        updateSQL = updateSQL & "  AND MEAS_DAY  ='" & EscapeSql(rec.MeasDay) & "'"
        updateSQL = updateSQL & "  AND MEAS_TIME ='" & EscapeSql(rec.MeasTime) & "'"
        updateSQL = updateSQL & "  AND MEAS_SEQ ='" & EscapeSql(rec.MeasSeq) & "'"
        updateSQL = updateSQL & "  AND GLUCOSE =" & rec.Glucose & ""
        updateSQL = updateSQL & "  AND TERM_ID ='" & System.Environment.MachineName & "'"

        '更新実行
        My.Application.DB.ExecuteSQL(updateSQL)

        'ログ出力
        POCTCommon.Output_LocalWarnLogMsg_UnregistUpdateData(rec)

    End Sub

    ''' <summary>
    ''' 新規登録処理
    ''' </summary>
    ''' <param name="prmRec">レコードオブジェクト</param>
    Private Sub Insert(prmRec As Record)

        Try

            ' The column list and the VALUES list must stay in the same order across all 19
            ' columns; the 18th value, TERM_ID, is the machine name rather than prmRec.TermId.
            Dim insertSQL As String = "INSERT INTO " & _TableName & " ( "
            insertSQL = insertSQL & "  SERIAL_NO"
            insertSQL = insertSQL & ", MEAS_DAY           " 'データ測定日
            insertSQL = insertSQL & ", MEAS_TIME          " 'データ測定時刻
            insertSQL = insertSQL & ", MEAS_SEQ           " 'データ測定シーケンス
            insertSQL = insertSQL & ", PRODUCT_CD         "
            insertSQL = insertSQL & ", PATIENT_ID         " 'データ患者コード
            insertSQL = insertSQL & ", MEAS_USERID        " '測定者ID
            insertSQL = insertSQL & ", GLUCOSE            " '血糖値
            insertSQL = insertSQL & ", HL_FLG             " '血糖上下限フラグ
            insertSQL = insertSQL & ", MARK               " 'データマーク
            insertSQL = insertSQL & ", MEAS_TZ            " '時間帯区分
            insertSQL = insertSQL & ", CAUSE_FLG          " '発生源
            insertSQL = insertSQL & ", SENSOR_LOTNO       " 'センサLoTNO
            insertSQL = insertSQL & ", PATIENT_ID_STATUS  " '患者ID照合状態
            insertSQL = insertSQL & ", MEAS_USERID_STATUS " '測定者ID照合状態
            insertSQL = insertSQL & ", REGIST_DATETIME    " 'データ登録日時
            insertSQL = insertSQL & ", SOFT_VER    " 'ソフトVer
            insertSQL = insertSQL & ", TERM_ID    " '端末ID
            insertSQL = insertSQL & ", ORDER_NO    " 'オーダーNo
            insertSQL = insertSQL & ") VALUES("
            insertSQL = insertSQL & " '" & EscapeSql(prmRec.SerialNo) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.MeasDay) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.MeasTime) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.MeasSeq) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.ProductCd) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.PatientId) & "'"
            insertSQL = insertSQL & ",'" & ConvertStr(prmRec.MeasUserid) & "'"
            ' Glucose is an Integer and is written unquoted, so 123 appends ,123.
            insertSQL = insertSQL & "," & prmRec.Glucose & ""
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.HlFlg) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.Mark) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.MeasTz) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.CauseFlg) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.SensorLotno) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.PatientIdStatus) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.MeasUseridStatus) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.RegistDatetime) & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.SoftVer) & "'"
            ' Using the running computer's name here keeps inserted rows visible to isExist,
            ' update and the delete methods that filter on it.
            insertSQL = insertSQL & ",'" & System.Environment.MachineName & "'"
            insertSQL = insertSQL & ",'" & EscapeSql(prmRec.OrderNo) & "'"
            insertSQL = insertSQL & ") "
            My.Application.DB.ExecuteSQL(insertSQL)

        Catch ex As Exception
            ' Rethrowing is what lets the Catch in Regist roll back the whole batch.
            ErrMessage = ex.Message
            Throw
        End Try

    End Sub

End Class
End Namespace
