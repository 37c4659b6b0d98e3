' Reads and writes rows of the DATA_ORDER_UNREGIST table through SQL text built by string
' concatenation and run on mainForm.DB. Rows are identified by six key columns: terminal, serial
' number, measurement day, time, sequence and glucose. isExist, update, DeleteBy, UpdateSendedData
' and LoadbyTermId all match on these six columns. The load methods fill a private record list
' that GetAll, GetRecord and GetDataCount then read, so a read must follow a load on the same
' instance. Regist upserts a batch inside one transaction, GetHinkaiNotSend selects rows whose
' HOST_SEND_FLG is still '0', and UpdateSendedData sets that flag to '1'.
Namespace Common
''' <summary>
''' The table name is set in the constructor and is shared by every statement. The private list
''' holds only the result of the most recent successful load, because LoadDataTable clears it each
''' time.
''' </summary>
Public Class DataOrderUnRegistDao
    Inherits BaseDao
     '　オーダー未登録(DATA_ORDER_UNREGIST)データクラス
    Private _List As New List(Of Record)
    ''' <summary>
    ''' Holds one row of the table, with all 18 columns kept as strings, including the numeric
    ''' GLUCOSE. Nothing is checked on assignment, so a value's format matters only when SQL is
    ''' built from it.
    ''' </summary>
    Public Class Record

        ''' <summary>
        ''' TERM_ID is the first key column. GetHinkaiNotSend compares it with the local machine
        ''' name, so rows stored under another terminal id are not returned there.
        ''' </summary>
        Private _TermId As String
        Public Property TermId() As String
            Get
                Return _TermId
            End Get
            Set(ByVal value As String)
                _TermId = value
            End Set
        End Property
        Private _ProductCd As String
        Public Property ProductCd() As String
            Get
                Return _ProductCd
            End Get
            Set(ByVal value As String)
                _ProductCd = value
            End Set
        End Property
        Private _SerialNo As String
        Public Property SerialNo() As String
            Get
                Return _SerialNo
            End Get
            Set(ByVal value As String)
                _SerialNo = value
            End Set
        End Property
        Private _OrderNo As String
        Public Property OrderNo() As String
            Get
                Return _OrderNo
            End Get
            Set(ByVal value As String)
                _OrderNo = value
            End Set
        End Property
        Private _PatientId As String
        Public Property PatientId() As String
            Get
                Return _PatientId
            End Get
            Set(ByVal value As String)
                _PatientId = value
            End Set
        End Property
        Private _MeasUserid As String
        Public Property MeasUserid() As String
            Get
                Return _MeasUserid
            End Get
            Set(ByVal value As String)
                _MeasUserid = value
            End Set
        End Property
        Private _MeasDay As String
        Public Property MeasDay() As String
            Get
                Return _MeasDay
            End Get
            Set(ByVal value As String)
                _MeasDay = value
            End Set
        End Property
        Private _MeasTime As String
        Public Property MeasTime() As String
            Get
                Return _MeasTime
            End Get
            Set(ByVal value As String)
                _MeasTime = value
            End Set
        End Property
        Private _MeasSeq As String
        Public Property MeasSeq() As String
            Get
                Return _MeasSeq
            End Get
            Set(ByVal value As String)
                _MeasSeq = value
            End Set
        End Property
        ''' <summary>
        ''' Glucose is kept as text but written into SQL without quotes through SqlNum. A value that
        ''' does not parse as a decimal becomes NULL in inserts and GLUCOSE = NULL in key filters.
        ''' </summary>
        Private _Glucose As String
        Public Property Glucose() As String
            Get
                Return _Glucose
            End Get
            Set(ByVal value As String)
                _Glucose = value
            End Set
        End Property
        Private _HlFlg As String
        Public Property HlFlg() As String
            Get
                Return _HlFlg
            End Get
            Set(ByVal value As String)
                _HlFlg = value
            End Set
        End Property
        Private _Mark As String
        Public Property Mark() As String
            Get
                Return _Mark
            End Get
            Set(ByVal value As String)
                _Mark = value
            End Set
        End Property
        Private _MeasTz As String
        Public Property MeasTz() As String
            Get
                Return _MeasTz
            End Get
            Set(ByVal value As String)
                _MeasTz = value
            End Set
        End Property
        Private _CauseFlg As String
        Public Property CauseFlg() As String
            Get
                Return _CauseFlg
            End Get
            Set(ByVal value As String)
                _CauseFlg = value
            End Set
        End Property
        Private _SensorLotno As String
        Public Property SensorLotno() As String
            Get
                Return _SensorLotno
            End Get
            Set(ByVal value As String)
                _SensorLotno = value
            End Set
        End Property
        Private _SoftVer As String
        Public Property SoftVer() As String
            Get
                Return _SoftVer
            End Get
            Set(ByVal value As String)
                _SoftVer = value
            End Set
        End Property
        Private _RegistDatetime As String
        Public Property RegistDatetime() As String
            Get
                Return _RegistDatetime
            End Get
            Set(ByVal value As String)
                _RegistDatetime = value
            End Set
        End Property
        ''' <summary>
        ''' GetHinkaiNotSend selects rows where this flag is '0', and UpdateSendedData writes '1'.
        ''' update copies this value from the record, so registering an existing row sets the flag
        ''' to whatever the record carries.
        ''' </summary>
        Private _HostSendFlg As String
        Public Property HostSendFlg() As String
            Get
                Return _HostSendFlg
            End Get
            Set(ByVal value As String)
                _HostSendFlg = value
            End Set
        End Property

       
    End Class

    Public Sub New()
        ' _TableName is inherited from BaseDao and is concatenated into every statement below.
        _TableName = "DATA_ORDER_UNREGIST"
    End Sub
    Public Function GetAll() As List(Of Record)
        ' Returns the list instance itself rather than a copy. A later load that clears the list
        ' also empties what the caller holds, and the caller's edits change this object's
        ' contents.
        Return _List
    End Function

    Public Function GetRecord(ByVal prmIndex As Integer) As Record
        ' The index must be between 0 and GetDataCount() - 1. Otherwise the List(Of T) indexer
        ' throws ArgumentOutOfRangeException.
        Return _List(prmIndex)
    End Function

    Public Function GetDataCount() As Integer
        Return _List.Count
    End Function

    'private
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing is returned unchanged. When VB concatenates it between the surrounding quotes it
        ' acts as an empty string, so a null property becomes '' in the SQL.
        If value Is Nothing Then
            Return value
        End If
        ' Doubles each apostrophe so that the value stays a single quoted literal. For example,
        ' ab'c becomes ab''c.
        Return value.Replace("'", "''")
    End Function

    Private Shared Function SqlNum(ByVal value As String) As String
        Dim num As Decimal
        ' Float style with the invariant culture accepts a sign, a period as the decimal point and
        ' an exponent. So 123.5 and 1E2 are returned exactly as typed. Thousands separators are
        ' not allowed, so 1,000 and 1,5 both give NULL, as do Nothing and an empty string.
        If value IsNot Nothing AndAlso Decimal.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, num) Then
            Return value
        End If
        Return "NULL"
    End Function

    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        ' Clearing first makes each load replace earlier results rather than add to them. An empty
        ' result table leaves the list empty.
        _List.Clear()
        For i As Integer = 0 To prmdt.Rows.Count - 1
            Dim dr As DataRow = prmdt.Rows(i)
            Dim rec As New Record
            With rec
                ' Every column is read by name, so the query must return all 18 columns or the
                ' DataRow indexer throws. Each value passes through NullConvertNothing from the
                ' base class before it is stored.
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
            End With
            _List.Add(rec)
        Next

    End Sub
    ''' <summary>
    ''' Loads the rows that match all six key columns. The key values arrive as strings, and glucose
    ''' is compared as a number through SqlNum.
    ''' </summary>
    Public Sub LoadbyTermId(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)
        Dim dt As DataTable
        Dim sql As String = String.Empty
        sql = "SELECT * "
        sql += " FROM " + _TableName
        sql += " WHERE TERM_ID = '" + SqlText(prmTermId) + "'"
        sql += " AND SERIAL_NO = '" + SqlText(prmSerialNo) + "'"
        sql += " AND MEAS_DAY = '" + SqlText(prmMeasDay) + "'"
        sql += " AND MEAS_TIME = '" + SqlText(prmMeasTime) + "'"
        sql += " AND MEAS_SEQ = '" + SqlText(prmMeasSeq) + "'"
        sql += " AND GLUCOSE =  " + SqlNum(prmGlucose)
        dt = mainForm.DB.GetDataTable(sql)
        LoadDataTable(dt)
    End Sub
    Public Sub LoadbyPri(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String)
        Dim dt As DataTable
        Dim sql As String = String.Empty
        sql = "SELECT * "
        sql += " FROM " + _TableName
        sql += " WHERE TERM_ID = '" + SqlText(prmTermId) + "'"
        ' Loads every row for the terminal, sorted by the six key columns. Rows with the same
        ' serial number and day therefore come together, in time and sequence order.
        sql += " ORDER BY TERM_ID,SERIAL_NO,MEAS_DAY,MEAS_TIME,MEAS_SEQ,GLUCOSE"
        dt = mainForm.DB.GetDataTable(sql)
        LoadDataTable(dt)
    End Sub
    ''' <summary>
    ''' Returns True once ExecuteSQL completes without an exception, whether or not any row matched.
    ''' Any exception is caught and reported only as False.
    ''' </summary>
    Public Function DeleteBy(ByVal prmTermId As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String) As Boolean
        Dim sql As String = String.Empty
        Dim R As Boolean = False
        Try
            sql = "DELETE FROM " + _TableName
            sql += " WHERE TERM_ID = '" + SqlText(prmTermId) + "'"
            sql += " AND SERIAL_NO = '" + SqlText(prmSerialNo) + "'"
            sql += " AND MEAS_DAY = '" + SqlText(prmMeasDay) + "'"
            sql += " AND MEAS_TIME = '" + SqlText(prmMeasTime) + "'"
            sql += " AND MEAS_SEQ = '" + SqlText(prmMeasSeq) + "'"
            sql += " AND GLUCOSE =  " + SqlNum(prmGlucose)
            mainForm.DB.ExecuteSQL(sql)
            R = True
            Return R
        Catch ex As Exception
            '例外が発生した時の処理
            Return R
        End Try
    End Function
    ''' <summary>
    ''' Regist calls this to choose between update and Insert. It runs a SELECT without touching the
    ''' loaded list and returns True when at least one row matches.
    ''' </summary>
    Public Function isExist(ByVal rec As Record) As Boolean
        Dim sql As String = "SELECT * FROM  " + _TableName
        sql += " WHERE TERM_ID = '" + SqlText(rec.TermId) + "'"
        sql += " AND SERIAL_NO = '" + SqlText(rec.SerialNo) + "'"
        sql += " AND MEAS_DAY = '" + SqlText(rec.MeasDay) + "'"
        sql += " AND MEAS_TIME = '" + SqlText(rec.MeasTime) + "'"
        sql += " AND MEAS_SEQ = '" + SqlText(rec.MeasSeq) + "'"
        sql += " AND GLUCOSE =  " + SqlNum(rec.Glucose)
        Dim dt As DataTable = mainForm.DB.GetDataTable(sql)
        Return (dt.Rows.Count > 0)
    End Function
    ''' <summary>
    ''' Upserts each record by its six key columns inside one transaction. An exception from isExist,
    ''' update or Insert rolls back every record in the list. Insert stores the message in
    ''' ErrMessage and then passes its exception on to this Catch.
    ''' </summary>
    Public Function Regist(ByVal prmList As List(Of Record)) As Boolean

        ' BeginTransaction is outside the Try, so if it throws, the exception reaches the caller
        ' and no rollback is attempted.
        mainForm.DB.BeginTransaction()
        Dim i As Integer
        Try
            ' With an empty list the loop is skipped, an empty transaction is committed, and the
            ' method returns True.
            For i = 0 To prmList.Count - 1
                ' Records are checked and written one at a time, in list order.
                If isExist(prmList(i)) Then
                    update(prmList(i))
                Else
                    Insert(prmList(i))
                End If
            Next
            mainForm.DB.CommitTransaction()
            Return True
        Catch ex As Exception
            ' The rollback runs for any record's failure, so no part of the batch stays in the
            ' table. The exception is discarded here, and only a failure inside Insert leaves its
            ' message in ErrMessage.
            mainForm.DB.RollbackTransaction()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Overwrites the twelve non-key columns of the row found by the six key columns. Key columns
    ''' are never changed here: if a record's key is altered, isExist treats it as new, and it is
    ''' inserted alongside the old row.
    ''' </summary>
    Private Sub update(ByVal rec As Record)
        Dim sql As String = ""
        sql = "UPDATE " + _TableName + " SET "
        sql += "  PRODUCT_CD ='" + SqlText(rec.ProductCd) + "'"
        sql += ", ORDER_NO='" + SqlText(rec.OrderNo) + "'"
        sql += ", PATIENT_ID='" + SqlText(rec.PatientId) + "'"
        sql += ", MEAS_USERID='" + SqlText(rec.MeasUserid) + "'"
        sql += ", HL_FLG='" + SqlText(rec.HlFlg) + "'"
        sql += ", MARK='" + SqlText(rec.Mark) + "'"
        sql += ", MEAS_TZ='" + SqlText(rec.MeasTz) + "'"
        sql += ", CAUSE_FLG='" + SqlText(rec.CauseFlg) + "'"
        sql += ", SENSOR_LOTNO='" + SqlText(rec.SensorLotno) + "'"
        sql += ", SOFT_VER='" + SqlText(rec.SoftVer) + "'"
        sql += ", REGIST_DATETIME='" + SqlText(rec.RegistDatetime) + "'"
        sql += ", HOST_SEND_FLG='" + SqlText(rec.HostSendFlg) + "'"
        sql += " WHERE TERM_ID = '" + SqlText(rec.TermId) + "'"
        sql += " AND SERIAL_NO = '" + SqlText(rec.SerialNo) + "'"
        sql += " AND MEAS_DAY = '" + SqlText(rec.MeasDay) + "'"
        sql += " AND MEAS_TIME = '" + SqlText(rec.MeasTime) + "'"
        sql += " AND MEAS_SEQ = '" + SqlText(rec.MeasSeq) + "'"
        ' The glucose key goes through SqlNum, so a non-numeric value gives GLUCOSE = NULL in the
        ' WHERE clause.
        sql += " AND GLUCOSE =  " + SqlNum(rec.Glucose)
        mainForm.DB.ExecuteSQL(sql)

    End Sub
    Private Sub Insert(ByVal prmRec As Record)
        Try
            ' The column list and the VALUES list are in the same order, with 18 entries each, and
            ' must be changed together. GLUCOSE is the only value written without quotes.
            Dim sql As String = "INSERT INTO " + _TableName + " ( "
            sql += " TERM_ID    "
            sql += ", PRODUCT_CD         "
            sql += ", SERIAL_NO"
            sql += ", ORDER_NO    "
            sql += ", PATIENT_ID         "
            sql += ", MEAS_USERID        "
            sql += ", MEAS_DAY           "
            sql += ", MEAS_TIME          "
            sql += ", MEAS_SEQ           "
            sql += ", GLUCOSE            "
            sql += ", HL_FLG             "
            sql += ", MARK               "
            sql += ", MEAS_TZ            "
            sql += ", CAUSE_FLG          "
            sql += ", SENSOR_LOTNO "
            sql += ", SOFT_VER    "
            sql += ", REGIST_DATETIME    "
            sql += ", HOST_SEND_FLG  "
            sql += ") VALUES("
            sql += " '" + SqlText(prmRec.TermId) + "'"
            sql += ",'" + SqlText(prmRec.ProductCd) + "'"
            sql += ",'" + SqlText(prmRec.SerialNo) + "'"
            sql += ",'" + SqlText(prmRec.OrderNo) + "'"
            sql += ",'" + SqlText(prmRec.PatientId) + "'"
            sql += ",'" + SqlText(prmRec.MeasUserid) + "'"
            sql += ",'" + SqlText(prmRec.MeasDay) + "'"
            sql += ",'" + SqlText(prmRec.MeasTime) + "'"
            sql += ",'" + SqlText(prmRec.MeasSeq) + "'"
            sql += "," + SqlNum(prmRec.Glucose) + ""
            sql += ",'" + SqlText(prmRec.HlFlg) + "'"
            sql += ",'" + SqlText(prmRec.Mark) + "'"
            sql += ",'" + SqlText(prmRec.MeasTz) + "'"
            sql += ",'" + SqlText(prmRec.CauseFlg) + "'"
            sql += ",'" + SqlText(prmRec.SensorLotno) + "'"
            sql += ",'" + SqlText(prmRec.SoftVer) + "'"
            sql += ",'" + SqlText(prmRec.RegistDatetime) + "'"
            sql += ",'" + SqlText(prmRec.HostSendFlg) + "'"
            sql += ") "
            mainForm.DB.ExecuteSQL(sql)
        Catch ex As Exception
            '例外が発生した時の処理
            ErrMessage = ex.Message
            ' Throw without an argument keeps the original stack trace and passes the failure on
            ' to Regist, which rolls back the batch.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads this machine's unsent rows for one serial number, optionally narrowed by a
    ''' day-plus-time range and by order number. It returns False on any exception. If the failure
    ''' comes before LoadDataTable, the list keeps its previous contents.
    ''' </summary>
    Public Function GetHinkaiNotSend(ByVal SerialNo As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNo As String) As Boolean
        Try
            Dim sql As String = "SELECT * FROM " + _TableName
            ' CType(0, String) gives the text 0, so the filter is HOST_SEND_FLG = '0'.
            sql += " WHERE HOST_SEND_FLG = '" + CType(0, String) + "'"
            sql += " AND SERIAL_NO = '" + SqlText(SerialNo) + "'"
            ' TERM_ID comes from Environment.MachineName rather than a parameter, so only rows
            ' stored under this computer's name match.
            sql += " AND TERM_ID = '" + SqlText(System.Environment.MachineName) + "'"
            ' VB compares Nothing as equal to an empty string, so both Nothing and "" skip this
            ' bound.
            If StartDate <> "" Then
                ' Substring(0, 8) and Substring(8) join back into the same text, and they need at
                ' least 8 characters. A shorter value throws, and the method returns False. The
                ' MEAS_DAY + MEAS_TIME expression is compared against a quoted text bound.
                sql += " AND ( MEAS_DAY + MEAS_TIME >='" + SqlText(StartDate.Substring(0, 8) + StartDate.Substring(8)) + "')"
            End If
            If EndDate <> "" Then
                ' This is an inclusive upper bound built the same way as the lower one. A row
                ' whose day-and-time text equals either bound is included.
                sql += " AND ( MEAS_DAY + MEAS_TIME  <='" + SqlText(EndDate.Substring(0, 8) + EndDate.Substring(8)) + "')"
            End If
            If OrderNo <> "" Then
                ' Order number is matched exactly. Nothing or an empty string leaves this filter
                ' out, as with the date bounds.
                sql += " AND ORDER_NO ='" + SqlText(OrderNo) + "'"
            End If

            Dim dt As DataTable
            dt = mainForm.DB.GetDataTable(sql)
            ' On success the loaded rows replace whatever the list held before.
            LoadDataTable(dt)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '送信済UPDATE
    Public Function UpdateSendedData(ByVal rec As Record) As Boolean
        Dim result As Boolean = False
        ' Marks one row, found by the six key columns, as sent.
        Try

            Dim sql As String = ""
            sql = "UPDATE " + _TableName
            sql += " SET"
            ' Writes '1', which removes the row from GetHinkaiNotSend's '0' filter. Every other
            ' column keeps its value.
            sql += " HOST_SEND_FLG   = '" + CType(1, String) + "'"
            sql += " WHERE TERM_ID = '" + SqlText(rec.TermId) + "'"
            sql += " AND SERIAL_NO = '" + SqlText(rec.SerialNo) + "'"
            sql += " AND MEAS_DAY = '" + SqlText(rec.MeasDay) + "'"
            sql += " AND MEAS_TIME = '" + SqlText(rec.MeasTime) + "'"
            sql += " AND MEAS_SEQ = '" + SqlText(rec.MeasSeq) + "'"
            sql += " AND GLUCOSE =  " + SqlNum(rec.Glucose)
            mainForm.DB.ExecuteSQL(sql)
            ' True means only that no exception occurred. A key that matches no row still reports
            ' success.
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
End Namespace
