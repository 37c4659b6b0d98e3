' Stores and reads readings in DATA_ORDER_UNREGIST, where a row is identified by terminal ID,
' serial number, measurement day, time, sequence and glucose value. The load methods run a SELECT
' and hand the DataTable to LoadDataTable, which refills the shared _List that GetAll and
' GetDataCount expose. Regist and RegistwithoutTrans upsert a list: for each record they ask
' isExist about its key, then call update or Insert. Other methods delete rows by order number or
' change the order date and send flag. Text values are inlined as quoted literals through
' EscapeSql and glucose through ToSqlNumber; only updateOrderDate binds parameters.
Imports LogLib
Imports System.Globalization

Namespace Common
''' <summary>
''' オーダー未登録データDao
''' </summary>
Public Class DataOrderUnRegistDao
    Inherits BaseDao

    ''' <summary>
    ''' One row of the table, with every column held as a string, glucose included. LoadDataTable
    ''' fills it from a DataRow, and update and Insert turn it back into SQL.
    ''' </summary>
    Public Class Record
        Private _TermId As String            'IN  端末ID
        Private _ProductCd As String         'IN  製品コード
        Private _SerialNo As String          'IN  シリアル№
        Private _OrderNo As String           'IN  オーダー番号
        Private _PatientId As String         'IN  患者ID
        Private _MeasUserid As String        'IN  測定実施者
        Private _MeasDay As String           'IN  測定日付
        Private _MeasTime As String          'IN  測定時刻
        Private _MeasSeq As String           'IN  #1～#4
        ''' <summary>
        ''' Held as text but written unquoted through ToSqlNumber, so it must parse as a number
        ''' before any query that uses it can run.
        ''' </summary>
        Private _Glucose As String           'IN  測定値(mg/dL)
        Private _HlFlg As String             'IN  パニック区分
        Private _Mark As String              'IN  マーク
        Private _MeasTz As String            'IN  タイムゾーン
        Private _CauseFlg As String          'IN  
        Private _SensorLotno As String       'IN  Lotシリアル(バイオセンサー情報)
        Private _SoftVer As String           'IN  ソフトウェアバージョン
        Private _RegistDatetime As String    'IN  登録日時
        Private _HostSendFlg As String       'IN  送信FLG
        Private _OrderDate As String         'IN  取得日


        Public Property TermId() As String
            Get
                Return Me._TermId
            End Get
            Set(ByVal value As String)
                Me._TermId = value
            End Set
        End Property
        Public Property ProductCd() As String
            Get
                Return Me._ProductCd
            End Get
            Set(ByVal value As String)
                Me._ProductCd = value
            End Set
        End Property
        Public Property SerialNo() As String
            Get
                Return Me._SerialNo
            End Get
            Set(ByVal value As String)
                Me._SerialNo = value
            End Set
        End Property
        Public Property OrderNo() As String
            Get
                Return Me._OrderNo
            End Get
            Set(ByVal value As String)
                Me._OrderNo = value
            End Set
        End Property
        Public Property PatientId() As String
            Get
                Return Me._PatientId
            End Get
            Set(ByVal value As String)
                Me._PatientId = value
            End Set
        End Property
        Public Property MeasUserid() As String
            Get
                Return Me._MeasUserid
            End Get
            Set(ByVal value As String)
                Me._MeasUserid = value
            End Set
        End Property
        Public Property MeasDay() As String
            Get
                Return Me._MeasDay
            End Get
            Set(ByVal value As String)
                Me._MeasDay = value
            End Set
        End Property
        Public Property MeasTime() As String
            Get
                Return Me._MeasTime
            End Get
            Set(ByVal value As String)
                Me._MeasTime = value
            End Set
        End Property
        Public Property MeasSeq() As String
            Get
                Return Me._MeasSeq
            End Get
            Set(ByVal value As String)
                Me._MeasSeq = value
            End Set
        End Property
        Public Property Glucose() As String
            Get
                Return Me._Glucose
            End Get
            Set(ByVal value As String)
                Me._Glucose = value
            End Set
        End Property
        Public Property HlFlg() As String
            Get
                Return Me._HlFlg
            End Get
            Set(ByVal value As String)
                Me._HlFlg = value
            End Set
        End Property
        Public Property Mark() As String
            Get
                Return Me._Mark
            End Get
            Set(ByVal value As String)
                Me._Mark = value
            End Set
        End Property
        Public Property MeasTz() As String
            Get
                Return Me._MeasTz
            End Get
            Set(ByVal value As String)
                Me._MeasTz = value
            End Set
        End Property
        Public Property CauseFlg() As String
            Get
                Return Me._CauseFlg
            End Get
            Set(ByVal value As String)
                Me._CauseFlg = value
            End Set
        End Property
        Public Property SensorLotno() As String
            Get
                Return Me._SensorLotno
            End Get
            Set(ByVal value As String)
                Me._SensorLotno = value
            End Set
        End Property
        Public Property SoftVer() As String
            Get
                Return Me._SoftVer
            End Get
            Set(ByVal value As String)
                Me._SoftVer = value
            End Set
        End Property
        Public Property RegistDatetime() As String
            Get
                Return Me._RegistDatetime
            End Get
            Set(ByVal value As String)
                Me._RegistDatetime = value
            End Set
        End Property
        Public Property HostSendFlg() As String
            Get
                Return Me._HostSendFlg
            End Get
            Set(ByVal value As String)
                Me._HostSendFlg = value
            End Set
        End Property

        Public Property OrderDate() As String
            Get
                Return Me._OrderDate
            End Get
            Set(ByVal value As String)
                Me._OrderDate = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Shared by both load methods and refilled in place: each load clears it, so a list obtained
    ''' earlier from GetAll shows the new contents.
    ''' </summary>
    Private _List As New List(Of Record)

    ''' <summary>
    ''' Source name passed to LogWriter when an operation in this class fails.
    ''' </summary>
    Private Const CLASS_NAME As String = "DataOrderUnRegistDao"

    Public Sub New()
        ' All SQL here takes the table name from _TableName set here. The connection comes from
        ' the inherited DB property, which falls back to the application connection because no
        ' constructor here sets one.
        _TableName = "DATA_ORDER_UNREGIST"
    End Sub


    Public Function GetAll() As List(Of Record)
        Return Me._List
    End Function

    ''' <summary>
    ''' Turns glucose text into a culture-independent numeric literal. Float allows surrounding
    ''' spaces, a sign, a decimal point and an exponent, so ' 98 ' gives 98, '1.5E2' gives 150, and
    ''' '98.0' keeps its scale as 98.0. Thousands separators are not allowed, so '1,000' throws
    ''' FormatException, as does any non-numeric text. Nothing throws ArgumentNullException. Either
    ''' exception stops the caller before its SQL runs.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal prmValue As String) As String
        Dim num As Decimal = Decimal.Parse(prmValue, NumberStyles.Float, CultureInfo.InvariantCulture)
        ' Formatting with the invariant culture always yields '.' as the decimal point, so the SQL
        ' stays valid on machines whose culture uses a comma.
        Return num.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function GetDataCount() As Integer
        Return Me._List.Count
    End Function

    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        ' Clearing first means a query that returns no rows leaves the list empty rather than
        ' still holding the previous load.
        _List.Clear()
        ' Rows are added in the order the DataTable returns them, which for LoadbyPri is the ORDER
        ' BY on the key columns.
        For i = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)
            Dim r As New Record

            With r
                ' Each column is read by name, so a table lacking any of these columns makes the
                ' DataRow indexer throw ArgumentException.
                .TermId = NullConvertNothing(dr("TERM_ID"))
                .ProductCd = NullConvertNothing(dr("PRODUCT_CD"))
                .SerialNo = NullConvertNothing(dr("SERIAL_NO"))
                .OrderNo = NullConvertNothing(dr("ORDER_NO"))
                .PatientId = NullConvertNothing(dr("PATIENT_ID"))
                .MeasUserid = NullConvertNothing(dr("MEAS_USERID"))
                .MeasDay = NullConvertNothing(dr("MEAS_DAY"))
                .MeasTime = NullConvertNothing(dr("MEAS_TIME"))
                .MeasSeq = NullConvertNothing(dr("MEAS_SEQ"))
                .Glucose = NullConvertNothing(dr("GLUCOSE"))
                .HlFlg = NullConvertNothing(dr("HL_FLG"))
                .Mark = NullConvertNothing(dr("MARK"))
                .MeasTz = NullConvertNothing(dr("MEAS_TZ"))
                .CauseFlg = NullConvertNothing(dr("CAUSE_FLG"))
                .SensorLotno = NullConvertNothing(dr("SENSOR_LOTNO"))
                .SoftVer = NullConvertNothing(dr("SOFT_VER"))
                .RegistDatetime = NullConvertNothing(dr("REGIST_DATETIME"))
                .HostSendFlg = NullConvertNothing(dr("HOST_SEND_FLG"))
                .OrderDate = NullConvertNothing(dr("ORDER_DATE"))
            End With
            _List.Add(r)

        Next
    End Sub

    ''' <summary>
    ''' 項目をキーにデータをロード
    ''' </summary>
    ''' <param name="prmTermId">端末ID</param>
    Public Sub LoadbyTermId(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)
        ' Matches all six key columns, not only the terminal, so only rows equal to the given
        ' reading on every key column are loaded.
        Dim sql As String = String.Empty

        sql = "SELECT * "
        sql &= " FROM " & Me._TableName
        sql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        sql &= " AND SERIAL_NO = '" & EscapeSql(prmSerialNo) & "'"
        sql &= " AND MEAS_DAY = '" & EscapeSql(prmMeasDay) & "'"
        sql &= " AND MEAS_TIME = '" & EscapeSql(prmMeasTime) & "'"
        sql &= " AND MEAS_SEQ = '" & EscapeSql(prmMeasSeq) & "'"
        ' Glucose is written as a bare number rather than a quoted string; it is the only key
        ' column compared that way.
        sql &= " AND GLUCOSE =  " & ToSqlNumber(prmGlucose)

        Dim dt As DataTable = DB.GetDataTable(sql)
        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' 端末をキーにデータをロード
    ''' </summary>
    ''' <param name="prmTermId">端末ID</param>
    Public Sub LoadbyPri(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)
        Dim sql As String = String.Empty

        sql = "SELECT * "
        sql &= " FROM " & Me._TableName
        ' Filters on the terminal alone, so every stored reading of that terminal is loaded,
        ' sorted by the six key columns.
        sql &= " WHERE TERM_ID = '" & EscapeSql(prmTermId) & "'"
        sql &= " ORDER BY TERM_ID,SERIAL_NO,MEAS_DAY,MEAS_TIME,MEAS_SEQ,GLUCOSE"

        Dim dt As DataTable = DB.GetDataTable(sql)
        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' オーダーNo.をキーにデータを削除
    ''' </summary>
    ''' <param name="prmOrderNo">オーダーNo.</param>
    Public Function DeleteByOrderNo(ByVal prmOrderNo As String) As Boolean
        Dim sql As String = String.Empty
        Dim isSuccess As Boolean = False
        Try
            ' Removes every row carrying this order number, across all terminals and order dates.
            sql = "DELETE FROM " & Me._TableName
            sql &= " WHERE ORDER_NO = '" & EscapeSql(prmOrderNo) & "'"
            DB.ExecuteSQL(sql)
            ' Success means only that ExecuteSQL did not throw. Its return value is ignored, so
            ' deleting zero rows still returns True.
            isSuccess = True
            Return isSuccess

        Catch ex As Exception
            ' ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.E004, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Besides the action log entry, the exception also goes to the error log. Nothing is
            ' rethrown, so callers learn of the failure only from False.
            Log.AddErrLog(ex, "")
            Return isSuccess
        End Try
    End Function

    ''' <summary>
    ''' オーダーNo.のオーダー日付の空いたデータにオーダー日付をセットする
    ''' </summary>
    ''' <param name="prmOrderNo">オーダーNo.</param>
    ''' <param name="prmOrderDate">オーダー日付</param>
    ''' <remarks>
    ''' The counterpart of clearing the order date: readings of this order number that no order
    ''' date joins yet are joined to the order just registered.
    ''' </remarks>
    Public Function updateOrderDate(ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
        ' Placeholders are positional: the first ? takes prmOrderDate and the second prmOrderNo,
        ' so the array in the call must keep that order.
        Dim sql As String = "UPDATE " & Me._TableName & " SET ORDER_DATE = ?"
        ' Only rows with no order date are touched; a row already dated, even with another date,
        ' keeps its value. Insert stores a Nothing OrderDate as '', which is why the empty string
        ' is matched as well as NULL.
        sql &= " WHERE ORDER_NO = ? AND (ORDER_DATE IS NULL OR ORDER_DATE = '')"
        Try
            ' Returns whatever ExecuteSQL reports. An exception is logged to both logs and becomes
            ' False.
            Return DB.ExecuteSQL(sql, New Object() {prmOrderDate, prmOrderNo})
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.E004, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            Return False
        End Try
    End Function

    Public Function isExist(ByVal rec As Record) As Boolean

        ' Uses the same six-column key as the WHERE clause in update, so a True here means update
        ' targets that existing row.
        Dim strSQL As String = "SELECT * FROM  " & Me._TableName
        strSQL &= " WHERE TERM_ID = '" & EscapeSql(rec.TermId) & "'"
        strSQL &= " AND SERIAL_NO = '" & EscapeSql(rec.SerialNo) & "'"
        strSQL &= " AND MEAS_DAY = '" & EscapeSql(rec.MeasDay) & "'"
        strSQL &= " AND MEAS_TIME = '" & EscapeSql(rec.MeasTime) & "'"
        strSQL &= " AND MEAS_SEQ = '" & EscapeSql(rec.MeasSeq) & "'"
        strSQL &= " AND GLUCOSE =  " & ToSqlNumber(rec.Glucose)

        Dim dt As DataTable = DB.GetDataTable(strSQL)

        ' Any match counts, so several rows sharing the key still give True.
        Return (dt.Rows.Count > 0)

    End Function

    Public Function RegistwithoutTrans(ByVal prmList As List(Of Record)) As Boolean
        ' No transaction is opened here, and each record is written as soon as it is checked. An
        ' exception from isExist, update or Insert propagates, and the earlier records stay
        ' written unless a transaction of the caller undoes them.
        For i = 0 To prmList.Count - 1
            If (isExist(prmList(i))) Then
                update(prmList(i))
            Else
                Insert(prmList(i))
            End If
        Next

        ' Reached only when every record was written without an exception; an empty list returns
        ' True at once.
        Return True
    End Function

    Public Function Regist(ByVal prmList As List(Of Record)) As Boolean

        ' All checks and writes for the list share one transaction, so the list is stored as a
        ' whole or not at all.
        DB.BeginTransaction()
        Try
            For i = 0 To prmList.Count - 1
                If (isExist(prmList(i))) Then
                    update(prmList(i))
                Else
                    Insert(prmList(i))
                End If
            Next

            DB.CommitTransaction()
            Return True
        Catch ex As Exception
            ' Any failure, including glucose text that ToSqlNumber cannot parse, is logged, rolled
            ' back and reported as False instead of being rethrown.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.E004, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            DB.RollbackTransaction()
        End Try

        Return False

    End Function

    Private Sub update(ByVal rec As Record)
        Dim Sql As String = ""

        ' Rewrites every non-key column from the record. The six key columns appear only in the
        ' WHERE clause and so never change.
        Sql = "UPDATE " & Me._TableName & " SET "
        Sql &= "  PRODUCT_CD ='" & EscapeSql(rec.ProductCd) & "'"
        Sql &= ", ORDER_NO='" & EscapeSql(rec.OrderNo) & "'"
        Sql &= ", PATIENT_ID='" & EscapeSql(rec.PatientId) & "'"
        ' MeasUserid is the only value passed through ConvertStr before escaping, both here and in
        ' Insert.
        Sql &= ", MEAS_USERID='" & EscapeSql(ConvertStr(rec.MeasUserid)) & "'"
        Sql &= ", HL_FLG='" & EscapeSql(rec.HlFlg) & "'"
        Sql &= ", MARK='" & EscapeSql(rec.Mark) & "'"
        Sql &= ", MEAS_TZ='" & EscapeSql(rec.MeasTz) & "'"
        Sql &= ", CAUSE_FLG='" & EscapeSql(rec.CauseFlg) & "'"
        Sql &= ", SENSOR_LOTNO='" & EscapeSql(rec.SensorLotno) & "'"
        Sql &= ", SOFT_VER='" & EscapeSql(rec.SoftVer) & "'"
        Sql &= ", REGIST_DATETIME='" & EscapeSql(rec.RegistDatetime) & "'"
        Sql &= ", HOST_SEND_FLG='" & EscapeSql(rec.HostSendFlg) & "'"
        Sql &= ", ORDER_DATE='" & EscapeSql(rec.OrderDate) & "'"

        Sql &= " WHERE TERM_ID = '" & EscapeSql(rec.TermId) & "'"
        Sql &= " AND SERIAL_NO = '" & EscapeSql(rec.SerialNo) & "'"
        Sql &= " AND MEAS_DAY = '" & EscapeSql(rec.MeasDay) & "'"
        Sql &= " AND MEAS_TIME = '" & EscapeSql(rec.MeasTime) & "'"
        Sql &= " AND MEAS_SEQ = '" & EscapeSql(rec.MeasSeq) & "'"
        Sql &= " AND GLUCOSE =  " & ToSqlNumber(rec.Glucose)

        DB.ExecuteSQL(Sql)
    End Sub

    Private Sub Insert(ByVal prmRec As Record)
        Try
            ' SQLの作成
            Dim sql As String = "INSERT INTO " & Me._TableName & " ( "
            sql &= " TERM_ID    "            'IN  端末ID
            sql &= ", PRODUCT_CD         "   'IN  製品コード
            sql &= ", SERIAL_NO"          'IN  シリアル№
            sql &= ", ORDER_NO    "            'IN  オーダー番号
            sql &= ", PATIENT_ID         "   'IN  患者ID
            sql &= ", MEAS_USERID        "   'IN  測定実施者
            sql &= ", MEAS_DAY           "   'IN  測定日付
            sql &= ", MEAS_TIME          "   'IN  測定時刻
            sql &= ", MEAS_SEQ           "   'IN  #1～#4
            sql &= ", GLUCOSE            "  'IN  測定値(mg/dL)
            sql &= ", HL_FLG             "   'IN  パニック区分
            sql &= ", MARK               "   'IN  マーク
            sql &= ", MEAS_TZ            "   'IN  タイムゾーン
            sql &= ", CAUSE_FLG          "   'IN  
            sql &= ", SENSOR_LOTNO "   'IN  Lotシリアル(バイオセンサー情報)
            sql &= ", SOFT_VER    "           'IN  ソフトウェアバージョン
            sql &= ", REGIST_DATETIME    "           'IN  登録日時
            sql &= ", HOST_SEND_FLG  "           'IN  送信FLG
            sql &= ", ORDER_DATE  "           'IN  取得日
            sql &= ") VALUES("
            ' A property left as Nothing escapes to Nothing and concatenates as an empty string,
            ' so it is stored as '' rather than NULL.
            sql &= " '" & EscapeSql(prmRec.TermId) & "'"            'IN  端末ID
            sql &= ",'" & EscapeSql(prmRec.ProductCd) & "'"         'IN  製品コード
            sql &= ",'" & EscapeSql(prmRec.SerialNo) & "'"          'IN  シリアル№
            sql &= ",'" & EscapeSql(prmRec.OrderNo) & "'"            'IN  オーダー番号
            sql &= ",'" & EscapeSql(prmRec.PatientId) & "'"         'IN  患者ID
            sql &= ",'" & EscapeSql(ConvertStr(prmRec.MeasUserid)) & "'"         'IN  測定実施者
            sql &= ",'" & EscapeSql(prmRec.MeasDay) & "'"           'IN  測定日付
            sql &= ",'" & EscapeSql(prmRec.MeasTime) & "'"          'IN  測定時刻
            sql &= ",'" & EscapeSql(prmRec.MeasSeq) & "'"           'IN  #1～#4
            ' Glucose is the only value written without quotes.
            sql &= "," & ToSqlNumber(prmRec.Glucose) & ""               'IN  測定値(mg/dL)
            sql &= ",'" & EscapeSql(prmRec.HlFlg) & "'"             'IN  パニック区分
            sql &= ",'" & EscapeSql(prmRec.Mark) & "'"              'IN  マーク
            sql &= ",'" & EscapeSql(prmRec.MeasTz) & "'"            'IN  タイムゾーン
            sql &= ",'" & EscapeSql(prmRec.CauseFlg) & "'"            'IN  
            sql &= ",'" & EscapeSql(prmRec.SensorLotno) & "'"      'IN  Lotシリアル(バイオセンサー情報)
            sql &= ",'" & EscapeSql(prmRec.SoftVer) & "'"           'IN  ソフトウェアバージョン
            sql &= ",'" & EscapeSql(prmRec.RegistDatetime) & "'"           'IN  登録日時
            sql &= ",'" & EscapeSql(prmRec.HostSendFlg) & "'"           'IN  送信FLG
            sql &= ",'" & EscapeSql(prmRec.OrderDate) & "'"           'IN  取得日
            sql &= ") "
            DB.ExecuteSQL(sql)

        Catch ex As Exception
            ' The message is kept on ErrMessage and the exception is rethrown, so the handler in
            ' Regist still rolls the whole list back.
            Me.ErrMessage = ex.Message
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' 疑似データを送信済みにする
    ''' </summary>
    Public Function UpdateHostSendFlg(MeasDay As String, MeasTime As String, Glucose As String, SerialNo As String) As Boolean
        Dim Sql As String = ""
        ' Matches on this machine's name as the terminal rather than on a parameter, and ignores
        ' MEAS_SEQ. Every sequence with the same day, time, glucose and serial on this terminal is
        ' therefore marked.
        Sql = "UPDATE " & Me._TableName & " SET"
        Sql &= "  HOST_SEND_FLG = '8'"
        Sql &= " WHERE TERM_ID = '" & EscapeSql(System.Environment.MachineName) & "'"
        Sql &= "  AND MEAS_DAY = '" & EscapeSql(MeasDay) & "'"
        Sql &= "  AND MEAS_TIME = '" & EscapeSql(MeasTime) & "'"
        Sql &= "  AND GLUCOSE = " & ToSqlNumber(Glucose)
        Sql &= "  AND SERIAL_NO = '" & EscapeSql(SerialNo) & "'"
        ' Returns the result of ExecuteSQL. Exceptions, including one from ToSqlNumber, are not
        ' caught here.
        Return DB.ExecuteSQL(Sql)

    End Function
End Class
End Namespace
