Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports PrintMng.Common.Text
Imports PrintMng.Common.Com

Namespace Common

    '/// <summary>
    '/// DATA_HINKAIを操作するクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class DataHinkaiDao
        Inherits BaseDao


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataHinkais As New List(Of DataHinkai)

        ''' <summary>
        ''' コンストラクタ（接続は BaseDao の既定のもの）
        ''' </summary>
        Public Sub New()
            _TableName = "DATA_HINKAI"
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="prmDB">Dbオブジェクト</param>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "DATA_HINKAI"
        End Sub

        ''' <summary>
        ''' One DATA_HINKAI row held as text and integers. PatientId, MeasDay and MeasTime are the
        ''' key that Regist and UpdateHinkaiSentData match on. Every other field is written by
        ''' position through GetValues and Columns, and read back by column name in SetDataTable.
        ''' </summary>
        Public Class DataHinkai
            Public PatientId As String
            Public MeasDay As String
            Public MeasTime As String
            ''' <summary>
            ''' Seq, Glucose, InputFlg and MealElapsedTime are integers. SetDataTable stores 0 for a
            ''' null or non-numeric cell. GetValues writes Seq and InputFlg back as text, but
            ''' Glucose and MealElapsedTime as numbers.
            ''' </summary>
            Public Seq As Integer
            Public Glucose As Integer
            Public Meal As String
            Public Mark As String
            Public SaveDay As String
            Public Save_Tz As String
            Public InputFlg As Integer
            Public MeasSeq As String
            Public SerialNo As String
            Public CauseFlg As String
            Public DtRevisionTarget As String
            Public DtRevisionApply As String
            Public MealElapsedTime As Integer
            Public MeasTz As String
            Public HLFlg As String
            Public MeasUserId As String
            Public BcrUnitSerial As String
            Public HostSendFlg As String
            Public SyncEnTDateTime As String
            Public SyncKeyDateTime As String
            ''' <summary>
            ''' A new record written by Regist stores "0" here unless the caller sets another value.
            ''' Rows read by SetDataTable take the stored value instead.
            ''' </summary>
            Public DeleteFlg As String = "0"
            Public CauseName As String
            Public SensorLotNo As String
            Public RegistDate As String
            Public OrderNo As String
            Public OrderDate As String
        End Class

        ''' <summary>
        ''' Counts readings from one meter serial whose MEAS_DAY joined to MEAS_TIME lies between
        ''' StartDate and EndDate, both ends included. The comparison is on text, so both bounds
        ''' must use the same fixed-width layout as the stored day followed by the time, or they
        ''' will sort in the wrong order.
        ''' </summary>
        Public Function GetDataCountbyDate(ByVal prmSerialNo As String, ByVal StartDate As String, ByVal EndDate As String) As Integer
            Dim sql As String = ""
            sql = " SELECT COUNT(BCRUNIT_SERIAL) FROM DATA_HINKAI "
            ' Single quotes are doubled so that the value stays inside the SQL string literal.
            sql &= " WHERE BCRUNIT_SERIAL ='" & Replace(prmSerialNo, "'", "''") & "' "
            sql &= " AND (MEAS_DAY + MEAS_TIME >='" & Replace(StartDate, "'", "''") & "') "
            sql &= " AND (MEAS_DAY + MEAS_TIME <='" & Replace(EndDate, "'", "''") & "') "

            Dim dt As DataTable = DB.GetDataTable(sql)
            ' When no row comes back, or the count is null, the result is 0.
            If dt.Rows.Count > 0 Then
                Return CInt(NullConvertZero(dt.Rows(0)(0)))
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Returns the order number of the reading that matches all six keys. The glucose value
        ''' goes into the SQL as an unquoted number, so any value that IsNumeric rejects returns an
        ''' empty string and no query is run.
        ''' </summary>
        Public Function GetOrderNo(ByVal prmPatientId As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGluose As String, ByVal prmSerialNo As String) As String
            If Not IsNumeric(prmGluose) Then
                Return String.Empty
            End If
            Dim sql As String = "SELECT ORDER_NO FROM DATA_HINKAI "
            sql &= " WHERE PATIENT_ID = '" & Replace(prmPatientId, "'", "''") & "'"
            sql &= " AND MEAS_DAY = '" & Replace(prmMeasDay, "'", "''") & "'"
            sql &= " AND MEAS_TIME = '" & Replace(prmMeasTime, "'", "''") & "'"
            sql &= " AND MEAS_SEQ = '" & Replace(prmMeasSeq, "'", "''") & "'"
            ' prmGluose has already passed IsNumeric, so it is inserted as given with no quotes. A
            ' value such as 120 produces GLUCOSE = 120.
            sql &= " AND GLUCOSE = " & prmGluose & ""
            sql &= " AND SERIAL_NO = '" & Replace(prmSerialNo, "'", "''") & "'"

            Dim dt As DataTable = DB.GetDataTable(sql)
            ' When several rows match, the first one is used. An empty string means no matching
            ' reading was found.
            If dt.Rows.Count > 0 Then
                Return CStr(NullConvert(dt.Rows(0).Item("ORDER_NO")))
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' 全件取得
        ''' </summary>
        Public Function GetAll() As List(Of DataHinkai)
            ' Returns the held list itself, so callers see and change the same records that
            ' GetRecord returns.
            Return Me.DataHinkais
        End Function

        ''' <summary>
        ''' レコード取得
        ''' </summary>
        Public Function GetRecord(ByVal Idx As Integer) As DataHinkai
            ' Idx must lie from 0 to GetDataCount() - 1. Outside that range, List(Of T) throws
            ' ArgumentOutOfRangeException.
            Return Me.DataHinkais(Idx)
        End Function

        ''' <summary>
        ''' レコード件数
        ''' </summary>
        Public Function GetDataCount() As Integer
            Return Me.DataHinkais.Count
        End Function

        ''' <summary>
        ''' 全件読み込む
        ''' </summary>
        Public Sub Load()
            ' Reads every row, ordered by patient and then by day and time, and replaces the held
            ' list through SetDataTable.
            SetDataTable(DB.GetDataTable("SELECT * FROM " & _TableName & " ORDER BY PATIENT_ID, MEAS_DAY, MEAS_TIME"))
        End Sub

        ''' <summary>
        ''' 検索条件で読み込む（空の条件は使わない。患者ID・シリアル・測定者・オーダーNoは前方一致）
        ''' </summary>
        ''' <param name="prmByotoId">病棟ID（"-1"：どの病棟にも入らない患者、"-2"：すべて）</param>
        ''' <param name="prmUseKbn">病棟設定（"1" のときだけ病棟で絞る）</param>
        ''' <param name="prmBarCordId">"1"（バーコード運用）のときは病棟でなくオーダーNoで絞る</param>
        Public Sub LoadByKey(ByVal prmPatientId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String,
                             ByVal prmMeasDayTo As String, ByVal prmMeasTimeTo As String, ByVal prmMeasUserId As String, ByVal prmByotoId As String,
                             ByVal prmUseKbn As String, ByVal prmOrderNo As String, ByVal prmBarCordId As String)
            ' WHERE 1 = 1 lets every optional condition below start with AND, whether or not any
            ' condition came before it.
            Dim sql As String = "SELECT * FROM " & _TableName & " DH WHERE 1 = 1"
            ' values collects the ? parameters in the same order as their placeholders are
            ' appended to sql. Each helper adds to both at once, so the positions stay aligned.
            Dim values As New List(Of Object)

            ' The date-time range comes first, then the three prefix filters, then the order or
            ' ward filter. The order of these calls fixes the order of the parameters.
            AddDateTimeRange(sql, values, "DH.", prmMeasDay, prmMeasTime, prmMeasDayTo, prmMeasTimeTo)
            AddPrefix(sql, values, "DH.PATIENT_ID", prmPatientId)
            AddPrefix(sql, values, "DH.SERIAL_NO", prmSerialNo)
            AddPrefix(sql, values, "DH.MEAS_USERID", prmMeasUserId)

            ' byotoMatch is left open. The -1 case closes it with ")", and the ward case adds the
            ' B.BYOTO_ID condition before closing it. A patient matches a ward entry when the
            ' patient's non-empty BYOTO_CODE equals any of that entry's three key words.
            Dim byotoMatch As String = " (SELECT * FROM INF_PATIENT IP, INF_POCT_BYOTO B WHERE IP.PATIENT_ID = DH.PATIENT_ID AND IP.BYOTO_CODE <> ''"
            byotoMatch &= " AND (IP.BYOTO_CODE = B.KEY_WORD1 OR IP.BYOTO_CODE = B.KEY_WORD2 OR IP.BYOTO_CODE = B.KEY_WORD3)"
            ' Barcode operation takes precedence. When prmBarCordId is "1", the ward arguments are
            ' ignored, and only an order-number prefix can narrow the rows, and only when
            ' prmOrderNo is not empty.
            If prmBarCordId = "1" Then
                AddPrefix(sql, values, "DH.ORDER_NO", prmOrderNo)
            ElseIf prmUseKbn = "1" Then
                Select Case prmByotoId
                    ' Both -2 and an empty ward ID add no ward condition, so readings from every
                    ' ward are kept.
                    Case "-2", ""
                    Case "-1"
                        ' -1 keeps readings with no ward match. These are patients with an empty
                        ' BYOTO_CODE, patients whose code is in no ward entry's key words, and
                        ' readings with no INF_PATIENT row at all.
                        sql &= " AND NOT EXISTS" & byotoMatch & ")"
                    Case Else
                        ' For a ward ID such as 5, a reading is kept when its patient's code
                        ' matches one of that ward's key words. The ID is the last parameter
                        ' added, so it fills the last ? in sql.
                        sql &= " AND EXISTS" & byotoMatch & " AND B.BYOTO_ID = ?)"
                        values.Add(prmByotoId)
                End Select
            End If

            sql &= " ORDER BY DH.MEAS_DAY, DH.MEAS_TIME, DH.PATIENT_ID"
            SetDataTable(DB.GetDataTable(sql, values.ToArray()))
        End Sub

        ''' <summary>
        ''' オーダーNo・オーダー日付で読み込む（DATA_HINKAI に端末の列はないので端末IDでは絞らない）
        ''' </summary>
        Public Sub LoadbyOrderNo(ByVal prmTermId As String, ByVal prmOrderNo As String, ByVal prmOrderDate As String)
            ' Both the order number and the order date must match exactly. Rows come back in
            ' measurement day and time order.
            Dim sql As String = "SELECT * FROM " & _TableName & " WHERE ORDER_NO = ? AND ORDER_DATE = ?"
            sql &= " ORDER BY MEAS_DAY, MEAS_TIME"
            SetDataTable(DB.GetDataTable(sql, New Object() {prmOrderNo, prmOrderDate}))
        End Sub

        ''' <summary>
        ''' 機器の未送信データ（HOSTSEND_FLG '0'）を読み込む。空の開始・終了日時は使わない。
        ''' </summary>
        ''' <param name="SerialNo">シリアルNo</param>
        ''' <param name="StartDate">開始日時（yyyyMMdd + HHmm）</param>
        ''' <param name="EndDate">終了日時（yyyyMMdd + HHmm）</param>
        ''' <returns>False:読み込み失敗</returns>
        Public Function GetHinkaiNotSend(ByVal SerialNo As String, ByVal StartDate As String, ByVal EndDate As String) As Boolean
            Try
                ' Only rows whose HOSTSEND_FLG is the text '0' are read. A row with a null flag
                ' fails the equality test and is not included.
                Dim sql As String = "SELECT * FROM " & _TableName & " WHERE HOSTSEND_FLG = '0' AND SERIAL_NO = ?"
                Dim values As New List(Of Object)
                values.Add(SerialNo)
                If StartDate <> "" Then
                    ' StartDate is split at position 8: the first eight characters become the day
                    ' and the rest becomes the time, so a 12-character value gives a 4-character
                    ' time. A value shorter than eight characters makes Substring throw, and the
                    ' Catch then returns False with the held list unchanged.
                    AddDateTimeRange(sql, values, "", StartDate.Substring(0, 8), StartDate.Substring(8), "", "")
                End If
                If EndDate <> "" Then
                    ' The end is added by a second call with empty start parts, so
                    ' AddDateTimeRange appends only the upper bound. Either bound can therefore be
                    ' used alone.
                    AddDateTimeRange(sql, values, "", "", "", EndDate.Substring(0, 8), EndDate.Substring(8))
                End If
                sql &= " ORDER BY MEAS_DAY, MEAS_TIME"
                SetDataTable(DB.GetDataTable(sql, values.ToArray()))
                ' True means the query ran and the held list was replaced, even when the new list
                ' is empty.
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' カルテ送信フラグを更新する（既定は送信済み 1）
        ''' </summary>
        Public Function UpdateHinkaiSentData(ByVal prmRec As DataHinkai, Optional ByVal prmHostSendFlg As Integer = 1) As Boolean
            Try
                ' The flag is written as text, so the default 1 becomes "1".
                Dim sql As String = "UPDATE " & _TableName & " SET HOSTSEND_FLG = ?"
                ' The row is chosen by PatientId, MeasDay and MeasTime only, which is the same key
                ' that Regist uses.
                sql &= " WHERE PATIENT_ID = ? AND MEAS_DAY = ? AND MEAS_TIME = ?"
                If Not DB.ExecuteSQL(sql, New Object() {CStr(prmHostSendFlg), prmRec.PatientId, prmRec.MeasDay, prmRec.MeasTime}) Then
                    Return False
                End If
                ' The record in memory is changed only after ExecuteSQL reports success, so after
                ' a failure it still holds its old flag.
                prmRec.HostSendFlg = CStr(prmHostSendFlg)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 機器の期間内（測定日、両端を含む）の測定件数。読めなかったときは -1。
        ''' </summary>
        Public Function GetMonthCount(ByVal prmSerialNo As String, ByVal prmStartDate As String, ByVal prmEndDate As String) As Integer
            Try
                Dim sql As String = "SELECT COUNT(*) FROM " & _TableName
                ' The serial is matched against BCRUNIT_SERIAL, as in GetDataCountbyDate. The
                ' bounds compare the MEAS_DAY text only, so the time of day plays no part.
                sql &= " WHERE BCRUNIT_SERIAL = ? AND MEAS_DAY >= ? AND MEAS_DAY <= ?"
                Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmSerialNo, prmStartDate, prmEndDate})
                ' COUNT(*) without GROUP BY returns exactly one row, so Rows(0) exists whenever
                ' the query succeeds. Any exception gives -1.
                Return CInt(dt.Rows(0)(0))
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' 指定日以前（この日を含む）の測定データを削除する
        ''' </summary>
        ''' <returns>削除件数、失敗は -1</returns>
        Public Function DeleteHinkaiDatabyMeasDay(ByVal prmMeasDay As String) As Integer
            ' The comparison is on text, so prmMeasDay must use the same fixed-width layout as
            ' MEAS_DAY for "on or before" to hold.
            Return DeleteWhere(" WHERE MEAS_DAY <= ?", New Object() {prmMeasDay})
        End Function

        ''' <summary>
        ''' 患者の指定日以前（この日を含む）の測定データを削除する
        ''' </summary>
        ''' <returns>削除件数、失敗は -1</returns>
        Public Function DeleteHinkaiDatabyPaitentMeasDay(ByVal prmPatientId As String, ByVal prmMeasDay As String) As Integer
            Return DeleteWhere(" WHERE PATIENT_ID = ? AND MEAS_DAY <= ?", New Object() {prmPatientId, prmMeasDay})
        End Function

        ''' <summary>
        ''' オーダーNo・オーダー日付の測定データがあるか
        ''' </summary>
        Public Function IsExistsOrderNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
            Return Exists(" WHERE ORDER_NO = ? AND ORDER_DATE = ?", New Object() {prmOrderNo, prmOrderDate})
        End Function

        ''' <summary>
        ''' オーダーNo・オーダー日付の測定データを削除する
        ''' </summary>
        Public Function DeleteByOrderNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
            ' DeleteWhere returns 0 when nothing matched, so deleting an order with no readings
            ' still gives True. Only -1 gives False.
            Return DeleteWhere(" WHERE ORDER_NO = ? AND ORDER_DATE = ?", New Object() {prmOrderNo, prmOrderDate}) >= 0
        End Function

        ''' <summary>
        ''' 登録（主キー PATIENT_ID・MEAS_DAY・MEAS_TIME の行があれば更新、なければ追加）
        ''' </summary>
        Public Function Regist(ByVal prmRec As DataHinkai) As Boolean
            Try
                ' values first holds the 25 non-key values in Columns order, then the three key
                ' values. The UPDATE and the INSERT below are both built to use them in exactly
                ' this order.
                Dim values As New List(Of Object)(GetValues(prmRec))
                values.Add(Text.NullConvert(prmRec.PatientId))
                values.Add(Text.NullConvert(prmRec.MeasDay))
                values.Add(Text.NullConvert(prmRec.MeasTime))

                Dim sql As String
                ' The last three entries are the key values, so the existence check uses the same
                ' key that the write will use.
                If Exists(" WHERE PATIENT_ID = ? AND MEAS_DAY = ? AND MEAS_TIME = ?", values.GetRange(values.Count - 3, 3).ToArray()) Then
                    ' Joining Columns with " = ?, " and appending " = ?" gives SEQ = ?, GLUCOSE =
                    ' ? … ORDER_DATE = ?. These 25 placeholders are followed by the three in the
                    ' WHERE clause.
                    sql = "UPDATE " & _TableName & " SET " & String.Join(" = ?, ", Columns) & " = ?"
                    sql &= " WHERE PATIENT_ID = ? AND MEAS_DAY = ? AND MEAS_TIME = ?"
                Else
                    ' The key columns are listed last so they match the last three values. With 25
                    ' + 3 values, the statement gets 28 placeholders.
                    sql = "INSERT INTO " & _TableName & " (" & String.Join(", ", Columns) & ", PATIENT_ID, MEAS_DAY, MEAS_TIME)"
                    sql &= " VALUES (" & String.Join(", ", Enumerable.Repeat("?", values.Count)) & ")"
                End If
                ' The existence check and the write are separate statements. A False from
                ' ExecuteSQL, or an exception from either statement, returns False.
                Return DB.ExecuteSQL(sql, values.ToArray())
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 機器・測定日時・測定値の測定データがあるか
        ''' </summary>
        Public Function IsExistsHinkaiBykey(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmGlucose As String) As Boolean
            ' Glucose is passed here as a text parameter, unlike GetOrderNo, which places it in
            ' the SQL as a number.
            Return Exists(" WHERE SERIAL_NO = ? AND MEAS_DAY = ? AND MEAS_TIME = ? AND GLUCOSE = ?", New Object() {prmSerialNo, prmMeasDay, prmMeasTime, prmGlucose})
        End Function

        ''' <summary>
        ''' 機器・測定日時・測定連番・測定値の測定データがあるか
        ''' </summary>
        Public Function IsExistsDetailHinkaiBykey(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String) As Boolean
            Return Exists(" WHERE SERIAL_NO = ? AND MEAS_DAY = ? AND MEAS_TIME = ? AND MEAS_SEQ = ? AND GLUCOSE = ?", New Object() {prmSerialNo, prmMeasDay, prmMeasTime, prmMeasSeq, prmGlucose})
        End Function

        ''' <summary>
        ''' オーダーNo・測定日時・測定値の測定データがあるか
        ''' </summary>
        Public Function IsExistsHinkaiByOrderkey(ByVal prmOrderNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmGlucose As String) As Boolean
            Return Exists(" WHERE ORDER_NO = ? AND MEAS_DAY = ? AND MEAS_TIME = ? AND GLUCOSE = ?", New Object() {prmOrderNo, prmMeasDay, prmMeasTime, prmGlucose})
        End Function

        ''' <summary>
        ''' 事由・センサーロットNoを更新する（空のものは書き換えない）
        ''' </summary>
        Public Function UpdateHinkaiBykey(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String,
                                          ByVal prmGlucose As String, ByVal prmCauseFlg As String, ByVal prmSensorLotNo As String) As Boolean
            Dim sets As New List(Of String)
            Dim values As New List(Of Object)
            ' An empty cause flag or lot number leaves that column as stored, so neither column
            ' can be cleared through this method.
            If prmCauseFlg <> "" Then
                sets.Add("CAUSE_FLG = ?")
                values.Add(prmCauseFlg)
            End If
            If prmSensorLotNo <> "" Then
                sets.Add("SENSOR_LOTNO = ?")
                values.Add(prmSensorLotNo)
            End If
            ' When both values are empty there is nothing to set, so True is returned without
            ' touching the database.
            If sets.Count = 0 Then
                Return True
            End If
            ' The five key values are added after the SET values because their placeholders come
            ' after the SET clause.
            values.AddRange(New Object() {prmSerialNo, prmMeasDay, prmMeasTime, prmMeasSeq, prmGlucose})
            Dim sql As String = "UPDATE " & _TableName & " SET " & String.Join(", ", sets)
            sql &= " WHERE SERIAL_NO = ? AND MEAS_DAY = ? AND MEAS_TIME = ? AND MEAS_SEQ = ? AND GLUCOSE = ?"
            Try
                Return DB.ExecuteSQL(sql, values.ToArray())
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 患者の最終測定日（yyyyMMdd、なければ空文字）
        ''' </summary>
        ''' <remarks>
        ''' Readings marked as temperature error (MARK 3), control (1) or deleted (2) count only when the
        ''' master's matching use flag is "1".
        ''' </remarks>
        Public Function GetLastCalcData(ByVal prmPatientId As String, ByVal prmTempErrUseFlg As String, ByVal prmControlUseFlg As String, ByVal prmDeleteUseFlg As String) As String
            Dim excluded As New List(Of String)
            ' Example: with prmTempErrUseFlg "1" and the other two flags set to anything else,
            ' excluded holds '1' and '2', which gives MARK NOT IN ('1', '2'). Temperature-error
            ' readings then count.
            If prmTempErrUseFlg <> "1" Then excluded.Add("'3'")
            If prmControlUseFlg <> "1" Then excluded.Add("'1'")
            If prmDeleteUseFlg <> "1" Then excluded.Add("'2'")

            Dim sql As String = "SELECT MAX(MEAS_DAY) FROM " & _TableName & " WHERE PATIENT_ID = ?"
            If excluded.Count > 0 Then
                ' MARK IS NULL is tested separately because NOT IN yields unknown for a null MARK,
                ' and that would drop unmarked readings.
                sql &= " AND (MARK IS NULL OR MARK NOT IN (" & String.Join(", ", excluded) & "))"
            End If
            Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmPatientId})
            ' MAX over no rows still returns one row holding null, so Rows(0) exists even for an
            ' unknown patient. That null goes through NullConvert.
            Return CStr(NullConvert(dt.Rows(0)(0)))
        End Function

        ' ---------------------------------------------------------------------------------------------------- Private

        ''' <summary>
        ''' 主キー以外のカラム。GetValues の値と同じ順。
        ''' </summary>
        Private Shared ReadOnly Columns As String() = {
            "SEQ", "GLUCOSE", "MEAL", "MARK", "SAVE_DAY", "SAVE_TZ", "INPUT_FLG", "MEAS_SEQ", "SERIAL_NO", "CAUSE_FLG",
            "DT_REVISION_TARGET", "DT_REVISION_APPLY", "MEAL_ELAPSED_TIME", "MEAS_TZ", "HL_FLG", "MEAS_USERID",
            "BCRUNIT_SERIAL", "HOSTSEND_FLG", "DELETE_FLG", "SYNC_ENT_DATETIME", "SYNC_KEY_DATETIME", "SENSOR_LOTNO",
            "REGIST_DATE", "ORDER_NO", "ORDER_DATE"}

        ''' <summary>
        ''' Returns the 25 values in the same order as Columns, and Regist depends on the two lists
        ''' having the same length and order. Text fields go through NullConvert. Seq and InputFlg
        ''' are sent as text, while Glucose and MealElapsedTime are sent as integers.
        ''' </summary>
        Private Shared Function GetValues(ByVal rec As DataHinkai) As Object()
            With rec
                Return New Object() {
                    CStr(.Seq), .Glucose, NullConvert(.Meal), NullConvert(.Mark), NullConvert(.SaveDay), NullConvert(.Save_Tz),
                    CStr(.InputFlg), NullConvert(.MeasSeq), NullConvert(.SerialNo), NullConvert(.CauseFlg),
                    NullConvert(.DtRevisionTarget), NullConvert(.DtRevisionApply), .MealElapsedTime, NullConvert(.MeasTz),
                    NullConvert(.HLFlg), NullConvert(.MeasUserId), NullConvert(.BcrUnitSerial), NullConvert(.HostSendFlg),
                    NullConvert(.DeleteFlg), NullConvert(.SyncEnTDateTime), NullConvert(.SyncKeyDateTime),
                    NullConvert(.SensorLotNo), NullConvert(.RegistDate), NullConvert(.OrderNo), NullConvert(.OrderDate)}
            End With
        End Function

        ''' <summary>
        ''' Builds a fresh list from the rows in the order the query returned them. Each column is
        ''' read by name, so a result that lacks any of these columns makes the row lookup throw.
        ''' </summary>
        Private Sub SetDataTable(ByVal prmDt As DataTable)
            Me.DataHinkais = New List(Of DataHinkai)
            For Each row As DataRow In prmDt.Rows
                Dim rec As New DataHinkai
                With rec
                    .PatientId = CStr(NullConvert(row("PATIENT_ID")))
                    .MeasDay = CStr(NullConvert(row("MEAS_DAY")))
                    .MeasTime = CStr(NullConvert(row("MEAS_TIME")))
                    ' Numeric columns go through ToInt, so a null or non-numeric cell becomes 0
                    ' instead of throwing.
                    .Seq = ToInt(row("SEQ"))
                    .Glucose = ToInt(row("GLUCOSE"))
                    .Meal = CStr(NullConvert(row("MEAL")))
                    .Mark = CStr(NullConvert(row("MARK")))
                    .SaveDay = CStr(NullConvert(row("SAVE_DAY")))
                    .Save_Tz = CStr(NullConvert(row("SAVE_TZ")))
                    .InputFlg = ToInt(row("INPUT_FLG"))
                    .MeasSeq = CStr(NullConvert(row("MEAS_SEQ")))
                    .SerialNo = CStr(NullConvert(row("SERIAL_NO")))
                    .CauseFlg = CStr(NullConvert(row("CAUSE_FLG")))
                    .DtRevisionTarget = CStr(NullConvert(row("DT_REVISION_TARGET")))
                    .DtRevisionApply = CStr(NullConvert(row("DT_REVISION_APPLY")))
                    .MealElapsedTime = ToInt(row("MEAL_ELAPSED_TIME"))
                    .MeasTz = CStr(NullConvert(row("MEAS_TZ")))
                    .HLFlg = CStr(NullConvert(row("HL_FLG")))
                    .MeasUserId = CStr(NullConvert(row("MEAS_USERID")))
                    .BcrUnitSerial = CStr(NullConvert(row("BCRUNIT_SERIAL")))
                    .HostSendFlg = CStr(NullConvert(row("HOSTSEND_FLG")))
                    .DeleteFlg = CStr(NullConvert(row("DELETE_FLG")))
                    .SyncEnTDateTime = CStr(NullConvert(row("SYNC_ENT_DATETIME")))
                    .SyncKeyDateTime = CStr(NullConvert(row("SYNC_KEY_DATETIME")))
                    .SensorLotNo = CStr(NullConvert(row("SENSOR_LOTNO")))
                    .RegistDate = CStr(NullConvert(row("REGIST_DATE")))
                    .OrderNo = CStr(NullConvert(row("ORDER_NO")))
                    .OrderDate = CStr(NullConvert(row("ORDER_DATE")))
                End With
                Me.DataHinkais.Add(rec)
            Next
        End Sub

        ''' <summary>
        ''' IsNumeric is False for DBNull and for non-numeric text, so both give 0. A number too
        ''' large for Integer still makes CInt throw.
        ''' </summary>
        Private Shared Function ToInt(ByVal prmValue As Object) As Integer
            If IsNumeric(prmValue) Then
                Return CInt(prmValue)
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Any matching row gives True. Only PATIENT_ID is selected because the row's content is
        ''' not needed. prmWhere must begin with a space and WHERE.
        ''' </summary>
        Private Function Exists(ByVal prmWhere As String, ByVal prmValues As Object()) As Boolean
            Return DB.GetDataTable("SELECT PATIENT_ID FROM " & _TableName & prmWhere, prmValues).Rows.Count > 0
        End Function

        ''' <summary>
        ''' 条件の行を数えてから削除する。失敗は -1。
        ''' </summary>
        Private Function DeleteWhere(ByVal prmWhere As String, ByVal prmValues As Object()) As Integer
            ' The count comes from a separate SELECT run before the DELETE. The returned number is
            ' therefore the rows that matched at that moment, not a count reported by the DELETE.
            Try
                Dim count As Integer = CInt(DB.GetDataTable("SELECT COUNT(*) FROM " & _TableName & prmWhere, prmValues).Rows(0)(0))
                ' If the DELETE fails, -1 is returned even though the count was already read.
                If Not DB.ExecuteSQL("DELETE FROM " & _TableName & prmWhere, prmValues) Then
                    Return -1
                End If
                Return count
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' 空でない条件だけを前方一致で加える
        ''' </summary>
        Private Shared Sub AddPrefix(ByRef sql As String, ByVal values As List(Of Object), ByVal prmColumn As String, ByVal prmValue As String)
            ' An empty value adds nothing. Otherwise % is appended, so that, for example, "12"
            ' matches any value starting with 12.
            If prmValue <> "" Then
                sql &= " AND " & prmColumn & " LIKE ?"
                values.Add(prmValue & "%")
            End If
        End Sub

        ''' <summary>
        ''' 測定日時（測定日＋時刻）の範囲を両端を含めて加える。空の端は使わない。
        ''' </summary>
        Private Shared Sub AddDateTimeRange(ByRef sql As String, ByVal values As List(Of Object), ByVal prmAlias As String,
                                            ByVal prmDay As String, ByVal prmTime As String, ByVal prmDayTo As String, ByVal prmTimeTo As String)
            ' The start is split into day and time: a row passes when its day is later than
            ' prmDay, or equal to it with a time at or after prmTime. This avoids joining the two
            ' columns. prmDay is added twice because it fills two placeholders.
            If prmDay <> "" Then
                sql &= " AND (" & prmAlias & "MEAS_DAY > ? OR (" & prmAlias & "MEAS_DAY = ? AND " & prmAlias & "MEAS_TIME >= ?))"
                values.AddRange(New Object() {prmDay, prmDay, prmTime})
            End If
            If prmDayTo <> "" Then
                ' The end mirrors the start: a row passes with an earlier day, or with the same
                ' day and a time at or before prmTimeTo. Each bound is applied only when its day
                ' is not empty, and its time is used as given.
                sql &= " AND (" & prmAlias & "MEAS_DAY < ? OR (" & prmAlias & "MEAS_DAY = ? AND " & prmAlias & "MEAS_TIME <= ?))"
                values.AddRange(New Object() {prmDayTo, prmDayTo, prmTimeTo})
            End If
        End Sub

    End Class
End Namespace
