' Reads and writes rows of the DATA_ORDER_UNREGIST table as Record objects through the DBCommon
' handed to the constructor. Each Load method builds a SELECT, runs it with DB.GetDataTable and
' passes the result to LoadDataTable, which replaces the contents of the shared _List that GetAll
' and GetDataCount expose. Regist and RegistwithoutTrans upsert record by record: isExist probes
' the six-column key (TERM_ID, SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE), then update or
' Insert writes the row. Text values are embedded as quoted literals through EscapeSql, and
' GLUCOSE is embedded unquoted through SqlNumber. UpdateHostSendFlg and LoadbyKey limit themselves
' to rows whose TERM_ID equals Environment.MachineName.
Imports CALRITIX.Common
Imports CALRITIX.Common.Structures
Namespace Common
Public Class DataOrderUnregistDao
    Inherits BaseDao

#Region "Private Members"

    ''' <summary>
    ''' Result buffer shared by every Load method; each load clears it first, so it only ever holds
    ''' the rows of the most recent query.
    ''' </summary>
    Private _List As New List(Of Record)
#End Region

    Public Sub New(ByVal prmDB As DBCommon)
        ' Every query and statement in this class runs through this DB object, so it must be set
        ' before any other member is called.
        DB = prmDB
        ' Every statement uses this name, and LoadbyKey gives it the alias DOU so it can be joined
        ' to DATA_ORDER.
        _TableName = "DATA_ORDER_UNREGIST"
    End Sub


    Public Function GetAll() As List(Of Record)
        ' Returns the field itself, not a copy, so a later Load clears and refills the same list a
        ' caller is already holding.
        Return _List
    End Function

    Public Function GetDataCount() As Integer
        ' Counts the rows of the last load; it is 0 before any load and after a query that matched
        ' nothing.
        Return _List.Count
    End Function

    ''' <summary>
    ''' Doubles single quotes so that a value can be placed inside an SQL string literal
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function EscapeSql(ByVal value As String) As String
        ' Nothing is returned unchanged, and concatenating Nothing into the SQL adds no text, so
        ' the literal becomes an empty string ''.
        If value Is Nothing Then
            Return value
        End If
        ' Doubling each quote keeps the value inside its literal, e.g. O'Neil becomes O''Neil,
        ' which the SQL string reads back as O'Neil.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns a value as an SQL numeric literal, accepting only text that reads as a number
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SqlNumber(ByVal value As String) As String
        ' The parsed Decimal only serves as a check; the caller receives the original text, not a
        ' reformatted number.
        Dim parsed As Decimal
        ' NumberStyles.Float allows surrounding blanks, a leading sign, a decimal point and an
        ' exponent but no thousands separator, so " 5.5 " and "-1e3" pass while "1,5", "" and
        ' Nothing throw.
        If value Is Nothing OrElse Not Decimal.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, parsed) Then
            Throw New ArgumentException("Not a numeric value: " & value)
        End If
        ' Trimming drops only the blanks TryParse tolerated, e.g. " 5.5 " is returned as "5.5"; an
        ' exponent form such as "1e3" is returned as written.
        Return value.Trim()
    End Function

    Private Sub LoadDataTable(ByVal prmdt As System.Data.DataTable)

        ' Clearing first makes each load replace, not append to, the previous results; an empty
        ' table leaves the list empty.
        _List.Clear()

        For iCnt As Integer = 0 To prmdt.Rows.Count - 1
            Dim r As DataRow = prmdt.Rows(iCnt)

            Dim rec As New Record
            With rec
                ' Each column is read by name, so any query feeding this method must return all
                ' nineteen columns under these names, which is why LoadbyKey aliases each selected
                ' column.
                .TermId = Text.NullConvertNothing(r("TERM_ID"))
                .ProductCd = Text.NullConvertNothing(r("PRODUCT_CD"))
                .SerialNo = Text.NullConvertNothing(r("SERIAL_NO"))
                .OrderNo = Text.NullConvertNothing(r("ORDER_NO"))
                ' PATIENT_ID and ORDER_DATE go through Text.NullConvert while every other column
                ' uses Text.NullConvertNothing; a change here may alter what callers see for a
                ' NULL column.
                .PatientId = Text.NullConvert(r("PATIENT_ID"))
                .MeasUserid = Text.NullConvertNothing(r("MEAS_USERID"))
                .MeasDay = Text.NullConvertNothing(r("MEAS_DAY"))
                .MeasTime = Text.NullConvertNothing(r("MEAS_TIME"))
                .MeasSeq = Text.NullConvertNothing(r("MEAS_SEQ"))
                .Glucose = Text.NullConvertNothing(r("GLUCOSE"))
                .HlFlg = Text.NullConvertNothing(r("HL_FLG"))
                .Mark = Text.NullConvertNothing(r("MARK"))
                .MeasTz = Text.NullConvertNothing(r("MEAS_TZ"))
                .CauseFlg = Text.NullConvertNothing(r("CAUSE_FLG"))
                .SensorLotno = Text.NullConvertNothing(r("SENSOR_LOTNO"))
                .SoftVer = Text.NullConvertNothing(r("SOFT_VER"))
                .RegistDatetime = Text.NullConvertNothing(r("REGIST_DATETIME"))
                .HostSendFlg = Text.NullConvertNothing(r("HOST_SEND_FLG"))
                .OrderDate = Text.NullConvert(r("ORDER_DATE"))
            End With
            _List.Add(rec)
        Next

    End Sub

    ''' <summary>
    ''' Load by Term ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load(ByVal prmTermId As String)
        ' Loads every row for one terminal ordered by ORDER_NO, whereas the single-argument
        ' LoadbyTermId orders the same rows by the full key.
        Dim tmpDt As DataTable

        'Create Sql for Load
        Dim strSql As String = String.Empty
        strSql = "SELECT * "
        strSql &= " FROM " & _TableName
        strSql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        strSql &= " ORDER BY TERM_ID,ORDER_NO"
        tmpDt = DB.GetDataTable(strSql)

        '取得データをList化
        LoadDataTable(tmpDt)

    End Sub
    ''' <summary>
    ''' Load by Term ID,Serial No,Sampling Date
    ''' </summary>
    ''' <param name="prmTermId"></param>
    ''' <param name="prmSerialNo"></param>
    ''' <param name="prmMeasDay"></param>
    ''' <param name="prmMeasTime"></param>
    ''' <param name="prmMeasSeq"></param>
    ''' <param name="prmGlucose"></param>
    ''' <remarks></remarks>
    Public Sub LoadbyTermId(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)
        ' Uses the same six-column key filter as LoadbyPri but has no ORDER BY, so any row order
        ' comes from the database; at most the rows sharing that exact key are returned.
        Dim tmpDt As DataTable

        'Create Sql for Load
        Dim strSql As String = String.Empty
        strSql = "SELECT * "
        strSql &= " FROM " & _TableName
        strSql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        strSql &= " AND SERIAL_NO = '" & EscapeSql(prmSerialNo) & "'"
        strSql &= " AND MEAS_DAY = '" & EscapeSql(prmMeasDay) & "'"
        strSql &= " AND MEAS_TIME = '" & EscapeSql(prmMeasTime) & "'"
        strSql &= " AND MEAS_SEQ = '" & EscapeSql(prmMeasSeq) & "'"
        ' GLUCOSE is compared as a number, so SqlNumber throws ArgumentException before any query
        ' runs when prmGlucose is not numeric.
        strSql &= " AND GLUCOSE =  " & SqlNumber(prmGlucose)

        tmpDt = DB.GetDataTable(strSql)

        '取得データをList化
        LoadDataTable(tmpDt)

    End Sub


    ''' <summary>
    ''' Same filter as Load(prmTermId), but the rows come back sorted by the six key columns instead
    ''' of by ORDER_NO.
    ''' </summary>
    Public Sub LoadbyTermId(ByVal prmTermId As String)
        Dim tmpDt As DataTable

        Dim strSql As String = String.Empty
        strSql = "SELECT * "
        strSql &= " FROM " & _TableName
        strSql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        strSql &= " ORDER BY TERM_ID,SERIAL_NO,MEAS_DAY,MEAS_TIME,MEAS_SEQ,GLUCOSE"

        tmpDt = DB.GetDataTable(strSql)

        LoadDataTable(tmpDt)

    End Sub


    ''' <summary>
    ''' Selects by the full key, so it returns the one matching row or none, which the caller can
    ''' check with GetDataCount.
    ''' </summary>
    Public Sub LoadbyPri(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)

        Dim tmpDt As DataTable

        'Create Sql for Load
        Dim strSql As String = String.Empty
        strSql = "SELECT * "
        strSql &= " FROM " & _TableName

        strSql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        strSql &= " AND SERIAL_NO = '" & EscapeSql(prmSerialNo) & "'"
        strSql &= " AND MEAS_DAY = '" & EscapeSql(prmMeasDay) & "'"
        strSql &= " AND MEAS_TIME = '" & EscapeSql(prmMeasTime) & "'"
        strSql &= " AND MEAS_SEQ = '" & EscapeSql(prmMeasSeq) & "'"
        strSql &= " AND GLUCOSE =  " & SqlNumber(prmGlucose)

        strSql &= " ORDER BY TERM_ID,SERIAL_NO,MEAS_DAY,MEAS_TIME,MEAS_SEQ,GLUCOSE"

        tmpDt = DB.GetDataTable(strSql)

        'List conversion of the acquired data
        LoadDataTable(tmpDt)

    End Sub

    ''' <summary>
    ''' Host send flg update process
    ''' </summary>
    ''' <param name="prmOrderNo"></param>
    ''' <param name="prmOrderDate"></param>
    ''' <param name="prmHostSendFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateHostSendFlg(ByVal prmOrderNo As String, ByVal prmOrderDate As String, ByVal prmHostSendFlg As KarteSendDiv) As Boolean

        ' True is returned whenever ExecuteSQL and the commit do not throw, whether or not any row
        ' matched; any exception is rolled back and reported as False, never rethrown.
        Dim HostSendCount As Boolean = False

        DB.BeginTransaction()
        Try

            Dim strSql As String = ""

            strSql = "UPDATE " & _TableName
            strSql &= " SET "
            ' prmHostSendFlg is an enum, and VB's & operator writes its underlying numeric value
            ' into the literal.
            strSql &= "  HOST_SEND_FLG   = '" & prmHostSendFlg & "'"
            ' Only rows belonging to the local machine's TERM_ID are changed, so the same order
            ' number under another terminal is left alone.
            strSql &= " WHERE TERM_ID  = '" & Environment.MachineName & "'"
            strSql &= "   AND ORDER_NO  = '" & EscapeSql(prmOrderNo) & "'"
            strSql &= "   AND ORDER_DATE  = '" & EscapeSql(prmOrderDate) & "'"

            DB.ExecuteSQL(strSql)

            DB.CommitTransaction()

            Return True
        Catch ex As Exception
            DB.RollbackTransaction()
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Load by Search Key
    ''' </summary>
    ''' <param name="prmPatient"></param>
    ''' <param name="prmMeasDay"></param>
    ''' <param name="prmMeasTime"></param>
    ''' <param name="prmSerialNo"></param>
    ''' <param name="prmUserId"></param>
    ''' <remarks></remarks>
    Public Sub LoadbyKey(ByVal prmOrderNo As String, ByVal prmByotoid As String, ByVal prmUseKbn As String, ByVal prmPatient As String, ByVal prmOrderStatus As OrderRegistDiv, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasDayTo As String, ByVal prmMeasTimeTo As String, ByVal prmSerialNo As String, ByVal prmUserId As String)
        ' Builds the WHERE clause first and appends it after the join; prmByotoid, prmUseKbn and
        ' prmOrderStatus do not enter the query.
        Dim tmpDt As DataTable

        'Create Sql for Load
        Dim strSql As String = String.Empty
        Dim strWhereSql As String = String.Empty


        strWhereSql &= " WHERE "
        ' Results are always limited to the current machine's terminal, whatever the other
        ' arguments say.
        strWhereSql &= " DOU.TERM_ID = '" & Environment.MachineName & "'"

        '測定日時
        strWhereSql &= " AND "
        ' The range compares the concatenated MEAS_DAY and MEAS_TIME text with the concatenated
        ' bounds as strings, so the filter follows character order; both bounds are inclusive.
        strWhereSql &= " ( DOU.MEAS_DAY" & " + " & "DOU.MEAS_TIME " & ">='" & EscapeSql(prmMeasDay) & EscapeSql(prmMeasTime) & "')"
        strWhereSql &= " AND ( DOU.MEAS_DAY" & " + " & "DOU.MEAS_TIME " & " <='" & EscapeSql(prmMeasDayTo) & EscapeSql(prmMeasTimeTo) & "')"

        '患者ID
        If prmPatient <> String.Empty Then
            ' The patient filter is on the joined DATA_ORDER table; rows with no matching order
            ' have a NULL PATIENT_ID and drop out once this filter is added. A Nothing argument
            ' equals String.Empty in a VB comparison, so it skips the filter too.
            strWhereSql &= " AND DO.PATIENT_ID LIKE '" & EscapeSql(prmPatient) & "%'"
        End If

        'ユーザーID
        If prmUserId <> String.Empty Then
            ' These filters are prefix matches: a search for 12 also returns 123 and 12A. An empty
            ' argument adds no condition.
            strWhereSql &= " AND DOU.MEAS_USERID LIKE '" & EscapeSql(prmUserId) & "%'"
        End If

        'Order No.
        If prmOrderNo <> String.Empty Then
            strWhereSql &= " AND DOU.ORDER_NO LIKE '" & EscapeSql(prmOrderNo) & "%'"
        End If

        'シリアルNo
        If prmSerialNo <> String.Empty Then
            strWhereSql &= " AND DOU.SERIAL_NO LIKE '" & EscapeSql(prmSerialNo) & "%'"
        End If

        strSql = "SELECT "
        strSql &= " DOU.TERM_ID AS TERM_ID"
        strSql &= " ,DOU.PRODUCT_CD AS PRODUCT_CD"
        strSql &= " ,DOU.SERIAL_NO AS SERIAL_NO"
        strSql &= " ,DOU.ORDER_NO AS ORDER_NO"
        ' PATIENT_ID is taken from DATA_ORDER, not from this table, so records loaded here carry
        ' the patient of the joined order and no patient when no order matches.
        strSql &= " ,DO.PATIENT_ID AS PATIENT_ID"
        strSql &= " ,DOU.MEAS_USERID AS MEAS_USERID"
        strSql &= " ,DOU.MEAS_DAY AS MEAS_DAY"
        strSql &= " ,DOU.MEAS_TIME AS MEAS_TIME"
        strSql &= " ,DOU.MEAS_SEQ AS MEAS_SEQ"
        strSql &= " ,DOU.GLUCOSE AS GLUCOSE"
        strSql &= " ,DOU.HL_FLG AS HL_FLG"
        strSql &= " ,DOU.MARK AS MARK"
        strSql &= " ,DOU.MEAS_TZ AS MEAS_TZ"
        strSql &= " ,DOU.CAUSE_FLG AS CAUSE_FLG"
        strSql &= " ,DOU.SENSOR_LOTNO AS SENSOR_LOTNO"
        strSql &= " ,DOU.SOFT_VER AS SOFT_VER"
        strSql &= " ,DOU.REGIST_DATETIME AS REGIST_DATETIME"
        strSql &= " ,DOU.HOST_SEND_FLG AS HOST_SEND_FLG"
        strSql &= " ,DOU.ORDER_DATE AS ORDER_DATE"
        strSql &= " FROM " & _TableName & " DOU "
        ' The outer join keeps every row of this table even without a DATA_ORDER row, matching on
        ' both ORDER_NO and ORDER_DATE.
        strSql &= " LEFT OUTER JOIN DATA_ORDER DO "
        strSql &= " ON DOU.ORDER_NO = DO.ORDER_NO "
        strSql &= " AND DOU.ORDER_DATE = DO.ORDER_DATE "
        strSql &= strWhereSql

        strSql &= " ORDER BY DOU.ORDER_NO"
        tmpDt = DB.GetDataTable(strSql)

        '取得データをList化
        LoadDataTable(tmpDt)

    End Sub

    ''' <summary>
    ''' Delete By Key
    ''' </summary>
    ''' <param name="prmTermId"></param>
    ''' <param name="prmSerialNo"></param>
    ''' <param name="prmMeasDay"></param>
    ''' <param name="prmMeasTime"></param>
    ''' <param name="prmMeasSeq"></param>
    ''' <param name="prmGlucose"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteBy(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String) As Boolean
        ' No transaction is opened here, so the delete runs under whatever transaction the caller
        ' has open, or none.
        Dim ret As Boolean
        Dim strSql As String = String.Empty
        ret = False 'Default value is False

        Try
            strSql = "DELETE FROM " & _TableName
            strSql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
            strSql &= " AND SERIAL_NO = '" & EscapeSql(prmSerialNo) & "'"
            strSql &= " AND MEAS_DAY = '" & EscapeSql(prmMeasDay) & "'"
            strSql &= " AND MEAS_TIME = '" & EscapeSql(prmMeasTime) & "'"
            strSql &= " AND MEAS_SEQ = '" & EscapeSql(prmMeasSeq) & "'"
            ' A non-numeric prmGlucose throws inside the Try, so the method returns False without
            ' ever running the DELETE.
            strSql &= " AND GLUCOSE =  " & SqlNumber(prmGlucose)
            DB.ExecuteSQL(strSql)

            ' True only means ExecuteSQL did not throw; a key that matches nothing still counts as
            ' success.
            ret = True  'Successful deletion
            Return ret
        Catch ex As Exception
            Return ret
        End Try

    End Function

    ''' <summary>
    ''' Check if it exists.
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isExist(ByVal rec As Record) As Boolean

        'Create Sql for Select
        Dim strSql As String = "SELECT * FROM  " & _TableName
        ' The key is the same six columns used by update and DeleteBy, so a record that exists
        ' here is the row update will overwrite.
        strSql &= " WHERE TERM_ID = '" & EscapeSql(rec.TermId) & "'"
        strSql &= " AND SERIAL_NO = '" & EscapeSql(rec.SerialNo) & "'"
        strSql &= " AND MEAS_DAY = '" & EscapeSql(rec.MeasDay) & "'"
        strSql &= " AND MEAS_TIME = '" & EscapeSql(rec.MeasTime) & "'"
        strSql &= " AND MEAS_SEQ = '" & EscapeSql(rec.MeasSeq) & "'"
        ' A non-numeric Glucose throws ArgumentException out of this method; Regist and
        ' RegistwithoutTrans catch it and return False.
        strSql &= " AND GLUCOSE =  " & SqlNumber(rec.Glucose)

        'Execute SQL for confirmation of presence.
        Dim tmpDt As DataTable
        tmpDt = DB.GetDataTable(strSql)

        '存在の有無を返却
        Return (tmpDt.Rows.Count > 0)

    End Function

    ''' <summary>
    ''' Opens no transaction, so the caller owns the commit or rollback; records written before a
    ''' failure stay written unless that caller rolls back.
    ''' </summary>
    Public Function RegistwithoutTrans(ByVal prmList As List(Of Record)) As Boolean

        Try

            For i As Integer = 0 To prmList.Count - 1
                ' Each record is handled in list order; the first exception stops the loop, and
                ' later records are not attempted.
                If isExist(prmList(i)) Then

                    update(prmList(i))
                Else
                    '新規インサート
                    Insert(prmList(i))

                End If
            Next

            'DB update successful

            Return True
        Catch ex As Exception
            ' The exception is swallowed, so the caller only learns of a failure through the False
            ' result.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' All records are written in one transaction and any exception that reaches the Catch rolls
    ''' them all back. Insert stores the message of its own exceptions in ErrMessage and passes them
    ''' on, so a failed insert also causes a rollback here and False is returned.
    ''' </summary>
    Public Function Regist(ByVal prmList As List(Of Record)) As Boolean

        'For traffic control of the DB
        DB.BeginTransaction()

        ' An empty list runs no statements, commits the empty transaction and returns True.
        Try

            For i As Integer = 0 To prmList.Count - 1
                ' isExist runs inside the open transaction, so it sees rows that earlier
                ' iterations of this loop have already written.
                If isExist(prmList(i)) Then

                    update(prmList(i))
                Else
                    '新規インサート
                    Insert(prmList(i))

                End If
            Next

            'DB Commit
            DB.CommitTransaction()

            'DB update successful

            Return True
        Catch ex As Exception
            DB.RollbackTransaction()
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Exceptions are not caught here and reach the Regist or RegistwithoutTrans handler, which
    ''' turns them into a False result.
    ''' </summary>
    Private Sub update(ByVal rec As Record)

        Dim strSql As String = ""

        strSql = "UPDATE " & _TableName & " SET "

        ' The six key columns are absent from SET; they only locate the row, so changing any of
        ' them on a Record leads Regist to insert a new row rather than alter the old one.
        strSql &= "  PRODUCT_CD ='" & EscapeSql(rec.ProductCd) & "'"
        strSql &= ", ORDER_NO='" & EscapeSql(rec.OrderNo) & "'"
        strSql &= ", PATIENT_ID='" & EscapeSql(rec.PatientId) & "'"
        strSql &= ", MEAS_USERID='" & EscapeSql(rec.MeasUserid) & "'"
        strSql &= ", HL_FLG='" & EscapeSql(rec.HlFlg) & "'"
        strSql &= ", MARK='" & EscapeSql(rec.Mark) & "'"
        strSql &= ", MEAS_TZ='" & EscapeSql(rec.MeasTz) & "'"
        strSql &= ", CAUSE_FLG='" & EscapeSql(rec.CauseFlg) & "'"
        strSql &= ", SENSOR_LOTNO='" & EscapeSql(rec.SensorLotno) & "'"
        strSql &= ", SOFT_VER='" & EscapeSql(rec.SoftVer) & "'"
        strSql &= ", REGIST_DATETIME='" & EscapeSql(rec.RegistDatetime) & "'"
        strSql &= ", HOST_SEND_FLG='" & EscapeSql(rec.HostSendFlg) & "'"
        strSql &= ", ORDER_DATE='" & EscapeSql(rec.OrderDate) & "'"

        strSql &= " WHERE TERM_ID = '" & EscapeSql(rec.TermId) & "'"
        strSql &= " AND SERIAL_NO = '" & EscapeSql(rec.SerialNo) & "'"
        strSql &= " AND MEAS_DAY = '" & EscapeSql(rec.MeasDay) & "'"
        strSql &= " AND MEAS_TIME = '" & EscapeSql(rec.MeasTime) & "'"
        strSql &= " AND MEAS_SEQ = '" & EscapeSql(rec.MeasSeq) & "'"
        ' GLUCOSE is part of the row key, so a Glucose value written with different text, such as
        ' 5.50 against 5.5, may not match the stored number.
        strSql &= " AND GLUCOSE =  " & SqlNumber(rec.Glucose)

        DB.ExecuteSQL(strSql)

    End Sub


    ''' <summary>
    ''' Register data (Insert)
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <remarks></remarks>
    Private Sub Insert(ByVal prmRec As Record)

        ' The column list and the VALUES list must stay in the same order; adding a column means
        ' adding it at the same position in both.
        Try

            Dim strSql As String = "INSERT INTO " & _TableName & " ( "
            strSql &= " TERM_ID    "
            strSql &= ", PRODUCT_CD         "
            strSql &= ", SERIAL_NO"
            strSql &= ", ORDER_NO    "
            strSql &= ", PATIENT_ID         "
            strSql &= ", MEAS_USERID        "
            strSql &= ", MEAS_DAY           "
            strSql &= ", MEAS_TIME          "
            strSql &= ", MEAS_SEQ           "
            strSql &= ", GLUCOSE            "
            strSql &= ", HL_FLG             "
            strSql &= ", MARK               "
            strSql &= ", MEAS_TZ            "
            strSql &= ", CAUSE_FLG          "
            strSql &= ", SENSOR_LOTNO "
            strSql &= ", SOFT_VER    "
            strSql &= ", REGIST_DATETIME    "
            strSql &= ", HOST_SEND_FLG  "
            strSql &= ", ORDER_DATE  "
            strSql &= ") VALUES("



            ' Each quoted value goes through EscapeSql, so a Nothing property is stored as an
            ' empty string rather than as NULL.
            strSql &= " '" & EscapeSql(prmRec.TermId) & "'"
            strSql &= ",'" & EscapeSql(prmRec.ProductCd) & "'"
            strSql &= ",'" & EscapeSql(prmRec.SerialNo) & "'"
            strSql &= ",'" & EscapeSql(prmRec.OrderNo) & "'"
            strSql &= ",'" & EscapeSql(prmRec.PatientId) & "'"
            strSql &= ",'" & EscapeSql(prmRec.MeasUserid) & "'"
            strSql &= ",'" & EscapeSql(prmRec.MeasDay) & "'"
            strSql &= ",'" & EscapeSql(prmRec.MeasTime) & "'"
            strSql &= ",'" & EscapeSql(prmRec.MeasSeq) & "'"
            ' GLUCOSE is the only unquoted value. A non-numeric Glucose throws here, and the Catch
            ' below records it in ErrMessage and passes it on.
            strSql &= "," & SqlNumber(prmRec.Glucose) & ""
            strSql &= ",'" & EscapeSql(prmRec.HlFlg) & "'"
            strSql &= ",'" & EscapeSql(prmRec.Mark) & "'"
            strSql &= ",'" & EscapeSql(prmRec.MeasTz) & "'"
            strSql &= ",'" & EscapeSql(prmRec.CauseFlg) & "'"
            strSql &= ",'" & EscapeSql(prmRec.SensorLotno) & "'"
            strSql &= ",'" & EscapeSql(prmRec.SoftVer) & "'"
            strSql &= ",'" & EscapeSql(prmRec.RegistDatetime) & "'"
            strSql &= ",'" & EscapeSql(prmRec.HostSendFlg) & "'"
            strSql &= ",'" & EscapeSql(prmRec.OrderDate) & "'"
            strSql &= ") "

            DB.ExecuteSQL(strSql)
        Catch ex As Exception
            ' The error is kept in ErrMessage and rethrown, so callers see the exception from a
            ' failed insert.
            ErrMessage = ex.Message
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The Data deleted by the measurement date
    ''' </summary>
    ''' <param name="StartDate"></param>
    ''' <returns>Deleted record number</returns>
    ''' <remarks></remarks>
    Public Function DeleteDatabyMeasDay(ByVal StartDate As String) As Integer
        ' RecordCount stays local; only the returned number reports how many rows were removed.
        Try
            Dim RecordCount As Integer = 0
            'Create Sql for DELETE
            Dim strSql As String = ""

            strSql = "DELETE FROM "
            strSql &= _TableName
            ' No TERM_ID condition is added, so rows of every terminal with a MEAS_DAY at or
            ' before StartDate are deleted; the comparison is on the text, e.g. StartDate 5 also
            ' removes a row whose MEAS_DAY is 10, because the character 1 sorts before 5.
            strSql &= " WHERE MEAS_DAY <= '" & EscapeSql(StartDate) & "'"

            'Delete SQL Execution
            DB.ExecuteSQL(strSql)

            '処理レコード数を取得
            RecordCount = DB.ExecuteSQLCount

            ' The count comes from DB.ExecuteSQLCount read straight after the DELETE, so no
            ' statement may run between the two calls.
            Return RecordCount
        Catch ex As Exception
            ' -1 marks a failure, so callers can tell it apart from 0, which means the statement
            ' ran but matched nothing.
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' 検体再送オーダー状態クリア
    ''' </summary>
    ''' <param name="prmOrderNo">オーダーNo</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function updateOrderDateClear(ByVal prmOrderNo As String) As Boolean
        ' ret stays False when an exception occurs, so False covers both a failed statement and a
        ' False result from DB.ExecuteSQL.
        Dim ret As Boolean = False
        Try

            Dim strSql As String = ""

            strSql = "UPDATE " & _TableName & " SET "

            ' ORDER_DATE is set to an empty string, not NULL, and because ORDER_DATE is part of
            ' the DATA_ORDER join key, LoadbyKey will then show no patient for these rows.
            strSql &= " ORDER_DATE= ''"

            ' Matches on ORDER_NO alone, with no TERM_ID or ORDER_DATE condition, so every row
            ' carrying that order number is cleared.
            strSql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"

            ' Whatever DB.ExecuteSQL returns is converted to Boolean and handed back as the
            ' result.
            ret = DB.ExecuteSQL(strSql)

            Return ret
        Catch ex As Exception
            Return ret
        End Try

    End Function

#Region "Inner class"

    ''' <summary>
    ''' Internal class for property storage
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Record
        ''' <summary>
        ''' Every column is held as a String, Glucose included; it is only checked as a number when
        ''' SqlNumber embeds it in SQL, so a bad value is caught at write time, not when it is
        ''' assigned.
        ''' </summary>
        Private _TermId As String
        Private _ProductCd As String
        Private _SerialNo As String
        Private _OrderNo As String
        Private _PatientId As String
        Private _MeasUserid As String
        Private _MeasDay As String
        Private _MeasTime As String
        Private _MeasSeq As String
        Private _Glucose As String
        Private _HlFlg As String
        Private _Mark As String
        Private _MeasTz As String
        Private _CauseFlg As String
        Private _SensorLotno As String
        Private _SoftVer As String
        Private _RegistDatetime As String
        Private _HostSendFlg As String
        Private _OrderDate As String


        Public Property TermId() As String
            Get
                Return _TermId
            End Get
            Set(ByVal Value As String)
                _TermId = Value
            End Set
        End Property
        Public Property ProductCd() As String
            Get
                Return _ProductCd
            End Get
            Set(ByVal Value As String)
                _ProductCd = Value
            End Set
        End Property
        Public Property SerialNo() As String
            Get
                Return _SerialNo
            End Get
            Set(ByVal Value As String)
                _SerialNo = Value
            End Set
        End Property
        Public Property OrderNo() As String
            Get
                Return _OrderNo
            End Get
            Set(ByVal Value As String)
                _OrderNo = Value
            End Set
        End Property
        Public Property PatientId() As String
            Get
                Return _PatientId
            End Get
            Set(ByVal Value As String)
                _PatientId = Value
            End Set
        End Property
        Public Property MeasUserid() As String
            Get
                Return _MeasUserid
            End Get
            Set(ByVal Value As String)
                _MeasUserid = Value
            End Set
        End Property
        Public Property MeasDay() As String
            Get
                Return _MeasDay
            End Get
            Set(ByVal Value As String)
                _MeasDay = Value
            End Set
        End Property
        Public Property MeasTime() As String
            Get
                Return _MeasTime
            End Get
            Set(ByVal Value As String)
                _MeasTime = Value
            End Set
        End Property
        Public Property MeasSeq() As String
            Get
                Return _MeasSeq
            End Get
            Set(ByVal Value As String)
                _MeasSeq = Value
            End Set
        End Property
        Public Property Glucose() As String
            Get
                Return _Glucose
            End Get
            Set(ByVal Value As String)
                _Glucose = Value
            End Set
        End Property
        Public Property HlFlg() As String
            Get
                Return _HlFlg
            End Get
            Set(ByVal Value As String)
                _HlFlg = Value
            End Set
        End Property
        Public Property Mark() As String
            Get
                Return _Mark
            End Get
            Set(ByVal Value As String)
                _Mark = Value
            End Set
        End Property
        Public Property MeasTz() As String
            Get
                Return _MeasTz
            End Get
            Set(ByVal Value As String)
                _MeasTz = Value
            End Set
        End Property
        Public Property CauseFlg() As String
            Get
                Return _CauseFlg
            End Get
            Set(ByVal Value As String)
                _CauseFlg = Value
            End Set
        End Property
        Public Property SensorLotno() As String
            Get
                Return _SensorLotno
            End Get
            Set(ByVal Value As String)
                _SensorLotno = Value
            End Set
        End Property
        Public Property SoftVer() As String
            Get
                Return _SoftVer
            End Get
            Set(ByVal Value As String)
                _SoftVer = Value
            End Set
        End Property
        Public Property RegistDatetime() As String
            Get
                Return _RegistDatetime
            End Get
            Set(ByVal Value As String)
                _RegistDatetime = Value
            End Set
        End Property
        Public Property HostSendFlg() As String
            Get
                Return _HostSendFlg
            End Get
            Set(ByVal Value As String)
                _HostSendFlg = Value
            End Set
        End Property

        Public Property OrderDate() As String
            Get
                Return _OrderDate
            End Get
            Set(ByVal Value As String)
                _OrderDate = Value
            End Set
        End Property

    End Class

#End Region


End Class

End Namespace
