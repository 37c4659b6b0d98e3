' Reads and writes the data saving settings held in the INF_POCT_MASTER table, passing them
' between the caller and the database in the DataInfo structure. GetDataInfo builds a DataInfo
' from the first row of the table, starting from fixed defaults and falling back to them for empty
' values. UpdateDataInfo writes every DataInfo member back to the table in one transaction. Each
' call opens and closes its own DBCommon connection, so the two methods share no connection and
' need no call order. The only state kept between calls is the failure text left in Message.
Imports CALRITIX.Common

Public Class MyDataSetting

    '================================================================================
    ' データ格納設定 クラス
    '================================================================================
#Region "定数宣言"
    '-------------------------------------------------------------------------------
    ' 定数宣言
    '-------------------------------------------------------------------------------
    Private Const CLASS_NAME As String = "MyDataSetting"                    'クラス名
    ''' <summary>
    ''' Public so that other code can use it; this class itself never reads it.
    ''' </summary>
    Public Const CLASS_TAB_NAME As String = "Data saving setting"           'タブ名
#End Region


#Region "構造体"
    '-------------------------------------------------------------------------------
    ' 構造体
    '-------------------------------------------------------------------------------
    Public Structure DataInfo
        ''' <summary>
        ''' Every member of DataInfo is a String code as stored in INF_POCT_MASTER, and GetDataInfo
        ''' defaults each one to "0" or "1". Only the first four members have property wrappers; the
        ''' others are plain public fields. Because DataInfo is a Structure, assigning it copies
        ''' every member.
        ''' </summary>
        Private _HiloDataAlert As String
        Public Property HiloDataAlert() As String
            Get
                Return _HiloDataAlert
            End Get
            Set(ByVal value As String)
                _HiloDataAlert = value
            End Set
        End Property

        Private _HiloDataKarteSend As String
        Public Property HiloDataKarteSend() As String
            Get
                Return _HiloDataKarteSend
            End Get
            Set(ByVal value As String)
                _HiloDataKarteSend = value
            End Set
        End Property

        Private _HiloUseKbn As String
        Public Property HiloUseKbn() As String
            Get
                Return _HiloUseKbn
            End Get
            Set(ByVal value As String)
                _HiloUseKbn = value
            End Set
        End Property


        Private _AbnormalDataAlert As String
        Public Property AbnormalDataAlert() As String
            Get
                Return _AbnormalDataAlert
            End Get
            Set(ByVal value As String)
                _AbnormalDataAlert = value
            End Set
        End Property

        ''' <summary>
        ''' Read from and written to the column USE_POCT_UNREGIST, whose name has no KBN suffix,
        ''' unlike USE_POCT_DELETE_KBN below.
        ''' </summary>
        Public UsePoctUnregistKbn As String

        Public UsePoctDeleteKbn As String

        Public AlertSameMeasDatetime As String
        Public AlertHighValueOver As String
        Public AlertLowValueUnder As String

        Public AlertSameOrder As String
        ''' <summary>
        ''' The spelling "Complate" matches the column ALERT_COMPLATE_ORDER, so renaming it here
        ''' alone would not change the SQL.
        ''' </summary>
        Public AlertComplateOrder As String
        Public AlertOtherMeasDate As String
    End Structure
#End Region

#Region "変数宣言"
    '-------------------------------------------------------------------------------
    ' 変数宣言
    '-------------------------------------------------------------------------------
    Private mMessage As String                      'メッセージ
#End Region

#Region "プロパティー"
    '-------------------------------------------------------------------------------
    ' プロパティー
    '-------------------------------------------------------------------------------
    Public Property Message() As String
        Set(ByVal Value As String)
            ' Both database methods overwrite this on failure, and nothing clears it on success,
            ' so it holds the text of the most recent failure.
            mMessage = Value
        End Set
        Get
            Return mMessage
        End Get
    End Property
#End Region

#Region "データ格納設定を取得する関数(GetDataInfo)"
    '-------------------------------------------------------------------------------
    '   機能: データ格納設定を取得する関数
    '   引数: tDataInfo     : データ格納設定情報
    '   戻値: 0             : 正常
    '        -1             : 異常
    '-------------------------------------------------------------------------------
    Public Function GetDataInfo(ByRef tDataInfo As DataInfo) As Integer
        ' A new DBCommon is created for each call, and the connection is opened and closed within
        ' this method.
        Dim db As New DBCommon
        Dim dtList As New DataTable
        Try
            db.Connect()

            Dim strSQL As String

            ' No WHERE clause and no ORDER BY are used, so the settings come from whichever row
            ' the database returns first.
            strSQL = "SELECT * "
            strSQL = strSQL & " FROM INF_POCT_MASTER"

            dtList = db.GetDataTable(strSQL)

            ' These defaults are what the caller receives when the table has no rows:
            ' HiloDataAlert and AbnormalDataAlert start as "1", and every other member starts as
            ' "0".
            Dim InitDataInfo As New DataInfo
            InitDataInfo.HiloDataAlert = "1"
            InitDataInfo.HiloDataKarteSend = "0"
            InitDataInfo.HiloUseKbn = "0"
            InitDataInfo.AbnormalDataAlert = "1"
            InitDataInfo.AlertSameMeasDatetime = "0"
            InitDataInfo.AlertHighValueOver = "0"
            InitDataInfo.AlertLowValueUnder = "0"
            InitDataInfo.UsePoctUnregistKbn = "0"
            InitDataInfo.UsePoctDeleteKbn = "0"

            InitDataInfo.AlertSameOrder = "0"
            InitDataInfo.AlertComplateOrder = "0"
            InitDataInfo.AlertOtherMeasDate = "0"


            ' With zero rows the block is skipped and the defaults above are returned with a
            ' result of 0, not -1.
            If dtList.Rows.Count > 0 Then
                ' Each column is passed through Common.Text.NullConvert before it is stored. A
                ' column name missing from the result set makes this throw, and the method then
                ' returns -1.
                InitDataInfo.HiloDataAlert = Common.Text.NullConvert(dtList.Rows(0)("HILO_DATA_ALERT"))
                InitDataInfo.HiloDataKarteSend = Common.Text.NullConvert(dtList.Rows(0)("HILO_DATA_KARTE_SEND"))
                InitDataInfo.HiloUseKbn = Common.Text.NullConvert(dtList.Rows(0)("HILO_USE_KBN"))
                InitDataInfo.AbnormalDataAlert = Common.Text.NullConvert(dtList.Rows(0)("ABNORMAL_DATA_ALERT"))
                InitDataInfo.UsePoctUnregistKbn = Common.Text.NullConvert(dtList.Rows(0)("USE_POCT_UNREGIST"))
                InitDataInfo.AlertSameMeasDatetime = Common.Text.NullConvert(dtList.Rows(0)("ALERT_SAME_MEAS_DATETIME"))
                InitDataInfo.AlertHighValueOver = Common.Text.NullConvert(dtList.Rows(0)("ALERT_HIGH_VALUE_OVER"))
                InitDataInfo.AlertLowValueUnder = Common.Text.NullConvert(dtList.Rows(0)("ALERT_LOW_VALUE_UNDER"))
                InitDataInfo.UsePoctDeleteKbn = Common.Text.NullConvert(dtList.Rows(0)("USE_POCT_DELETE_KBN"))

                InitDataInfo.AlertSameOrder = Common.Text.NullConvert(dtList.Rows(0)("ALERT_SAME_ORDER"))
                InitDataInfo.AlertComplateOrder = Common.Text.NullConvert(dtList.Rows(0)("ALERT_COMPLATE_ORDER"))
                InitDataInfo.AlertOtherMeasDate = Common.Text.NullConvert(dtList.Rows(0)("ALERT_OTHER_MEAS_DATE"))

                ' A column that converts to an empty string gets the same default used for the
                ' no-row case. For example, an empty HILO_DATA_ALERT becomes "1", while an empty
                ' ALERT_SAME_ORDER becomes "0".
                If InitDataInfo.HiloDataAlert = String.Empty Then InitDataInfo.HiloDataAlert = "1"
                If InitDataInfo.HiloDataKarteSend = String.Empty Then InitDataInfo.HiloDataKarteSend = "0"
                If InitDataInfo.HiloUseKbn = String.Empty Then InitDataInfo.HiloUseKbn = "0"
                If InitDataInfo.AbnormalDataAlert = String.Empty Then InitDataInfo.AbnormalDataAlert = "1"
                If InitDataInfo.UsePoctUnregistKbn = String.Empty Then InitDataInfo.UsePoctUnregistKbn = "0"
                If InitDataInfo.AlertSameMeasDatetime = String.Empty Then InitDataInfo.AlertSameMeasDatetime = "0"
                If InitDataInfo.AlertHighValueOver = String.Empty Then InitDataInfo.AlertHighValueOver = "0"
                If InitDataInfo.AlertLowValueUnder = String.Empty Then InitDataInfo.AlertLowValueUnder = "0"
                If InitDataInfo.UsePoctDeleteKbn = String.Empty Then InitDataInfo.UsePoctDeleteKbn = "0"

                If InitDataInfo.AlertSameOrder = String.Empty Then InitDataInfo.AlertSameOrder = "0"
                If InitDataInfo.AlertComplateOrder = String.Empty Then InitDataInfo.AlertComplateOrder = "0"
                If InitDataInfo.AlertOtherMeasDate = String.Empty Then InitDataInfo.AlertOtherMeasDate = "0"
            End If

            ' The caller's variable is replaced only here, before Disconnect. If Disconnect then
            ' throws, the method returns -1 even though tDataInfo has already been filled.
            tDataInfo = InitDataInfo

            db.Disconnect()

            Return 0

        Catch ex As Exception
            ' The nested Try keeps a failure in Disconnect from replacing the original exception,
            ' whose message is logged and stored below.
            Try
                db.Disconnect()
            Catch subEx As Exception
            End Try

            MyCommon.OutputLog(CLASS_NAME, "GetDataInfo", 1, ex.Message)
            ' ex.Message is appended directly after the fixed sentence, with no separator between
            ' them.
            mMessage = "Unable to connect database. Check database and network." & ex.Message
            Return -1
        End Try
    End Function
#End Region

#Region "[データ格納設定]-[更新]処理"
    '-------------------------------------------------------------------------------
    '   機能: [データ格納設定]-[更新]処理
    '   引数: tDataInfo         : データ格納設定情報
    '   戻値: 0                 : 正常
    '        -1                 : 異常
    '-------------------------------------------------------------------------------
    Public Function UpdateDataInfo(ByRef tDataInfo As DataInfo) As Integer
        Dim db As New DBCommon
        Dim dtList As New DataTable
        Try
            db.Connect()
            ' The UPDATE runs inside a transaction so that it is either committed as a whole or
            ' rolled back in the Catch block.
            db.BeginTransaction()

            Dim strSQL As String
            ' The statement has no WHERE clause, so it sets these columns to the same values in
            ' every row of INF_POCT_MASTER. That includes the first row, which GetDataInfo reads.
            strSQL = "UPDATE INF_POCT_MASTER "
            ' Every value is written as a quoted string literal. For example, a value of 1'2 is
            ' written as '1''2', so the quote stays inside the literal.
            strSQL = strSQL & " SET HILO_DATA_ALERT = '" & EscapeSql(tDataInfo.HiloDataAlert) & "'"
            strSQL = strSQL & " , HILO_DATA_KARTE_SEND = '" & EscapeSql(tDataInfo.HiloDataKarteSend) & "'"
            strSQL = strSQL & " , HILO_USE_KBN = '" & EscapeSql(tDataInfo.HiloUseKbn) & "'"
            strSQL = strSQL & " , ABNORMAL_DATA_ALERT = '" & EscapeSql(tDataInfo.AbnormalDataAlert) & "'"
            strSQL = strSQL & " , USE_POCT_UNREGIST = '" & EscapeSql(tDataInfo.UsePoctUnregistKbn) & "'"
            strSQL = strSQL & " , ALERT_SAME_MEAS_DATETIME = '" & EscapeSql(tDataInfo.AlertSameMeasDatetime) & "'"
            strSQL = strSQL & " , ALERT_HIGH_VALUE_OVER = '" & EscapeSql(tDataInfo.AlertHighValueOver) & "'"
            strSQL = strSQL & " , ALERT_LOW_VALUE_UNDER = '" & EscapeSql(tDataInfo.AlertLowValueUnder) & "'"
            strSQL = strSQL & " , USE_POCT_DELETE_KBN = '" & EscapeSql(tDataInfo.UsePoctDeleteKbn) & "'"

            strSQL = strSQL & " , ALERT_SAME_ORDER = '" & EscapeSql(tDataInfo.AlertSameOrder) & "'"
            strSQL = strSQL & " , ALERT_COMPLATE_ORDER = '" & EscapeSql(tDataInfo.AlertComplateOrder) & "'"
            strSQL = strSQL & " , ALERT_OTHER_MEAS_DATE = '" & EscapeSql(tDataInfo.AlertOtherMeasDate) & "'"
            db.ExecuteSQL(strSQL)

            ' The commit comes before Disconnect, so the change is committed even if closing the
            ' connection fails afterwards and sends control to the Catch block.
            db.CommitTransaction()
            db.Disconnect()

            Return 0

        Catch ex As Exception

            Try
                ' Rollback is attempted even if the failure came from Connect or BeginTransaction.
                ' Any error from it is swallowed, and in that case the Disconnect that follows it
                ' is skipped.
                db.RollbackTransaction()
                db.Disconnect()
            Catch subEx As Exception
                'RollBack時のエラーは無視する
            End Try

            MyCommon.OutputLog(CLASS_NAME, "UpdateDataInfo", 1, ex.Message)
            mMessage = "Unable to connect database. Check database and network." & ex.Message
            Return -1
        End Try
    End Function
#End Region

#Region "SQL文字列エスケープ"
    '-------------------------------------------------------------------------------
    '   機能: SQL文字列リテラル内の単一引用符をエスケープする
    '-------------------------------------------------------------------------------
    Private Shared Function EscapeSql(ByVal value As String) As String
        ' Doubles each single quote, for example ab'c becomes ab''c. Callers wrap the result in
        ' quotes themselves.
        Return Replace(value, "'", "''")
    End Function
#End Region

End Class
