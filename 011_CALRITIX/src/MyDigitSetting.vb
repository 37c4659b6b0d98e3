' Reads and writes the ID digit settings kept in INF_POCT_MASTER, passing them between the caller
' and the database in the DigitInfo structure. GetDigitInfo starts from all-"0" defaults and
' overwrites them from the first row of the table. UpdateDigitInfo writes all ten members back in
' one transaction. Each method opens and closes its own DBCommon connection, and on failure it
' returns -1 and leaves the reason in Message.
Imports CALRITIX.Common

Public Class MyDigitSetting

#Region "定数宣言"
    '-------------------------------------------------------------------------------
    ' 定数宣言
    '-------------------------------------------------------------------------------
    Private Const CLASS_NAME As String = "MyDigitSetting"                   'クラス名

#End Region

#Region "構造体"
    '-------------------------------------------------------------------------------
    ' 構造体
    '-------------------------------------------------------------------------------
    Public Structure DigitInfo
        ''' <summary>
        ''' Every member is a String auto-property holding the value of the column with the matching
        ''' name. The Use and Digit members come in pairs, one set for writing and one for reading,
        ''' followed by two padding settings.
        ''' </summary>
        Public Property WritePatientIdDigitUse As String         '患者ID桁数設定有効化情報（書込み時）
        Public Property WritePatientIdDigit As String            '患者ID桁数（書込み時）
        Public Property WriteMeasIdDigitUse As String            '測定ID桁数設定有効化情報（書込み時）
        Public Property WriteMeasIdDigit As String               '測定ID桁数（書込み時）
        Public Property ReadPatientIdDigitUse As String         '患者ID桁数設定有効化情報（読込み時）
        Public Property ReadPatientIdDigit As String            '患者ID桁数（読込み時）
        Public Property ReadMeasIdDigitUse As String            '測定ID桁数設定有効化情報（読込み時）
        Public Property ReadMeasIdDigit As String               '測定ID桁数（読込み時）
        Public Property ReadPatientIdPaddingDel As String           '患者ID 埋めゼロ設定
        Public Property ReadMeasIdPaddingDel As String              '測定ID 埋めゼロ設定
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
            ' Written by both database methods when they fail and never cleared on success, so it
            ' holds the text of the latest failure.
            mMessage = Value
        End Set
        Get
            Return mMessage
        End Get
    End Property
#End Region

#Region "ID桁数設定を取得する関数(GetDigitInfo)"
    '-------------------------------------------------------------------------------
    '   機能: ID桁数設定を取得する関数
    '   引数: tDigitInfo        : ID桁数設定情報
    '   戻値: 0                 : 正常
    '        -1                 : 異常
    '-------------------------------------------------------------------------------
    Public Function GetDigitInfo(ByRef tDigitInfo As DigitInfo) As Integer
        ' The connection belongs to this call alone and is closed on both the success path and the
        ' failure path.
        Dim db As New DBCommon
        Dim dtList As New DataTable
        Try
            db.Connect()

            Dim strSQL As String

            ' The same unfiltered query as the data saving settings, reading the same table and
            ' using only its first row.
            strSQL = "SELECT * "
            strSQL = strSQL & " FROM INF_POCT_MASTER"

            dtList = db.GetDataTable(strSQL)

            ' All ten members default to "0", which is what the caller gets back, with a result of
            ' 0, when the table has no rows.
            Dim InitDigitInfo As New DigitInfo
            InitDigitInfo.WritePatientIdDigitUse = "0"
            InitDigitInfo.WritePatientIdDigit = "0"
            InitDigitInfo.WriteMeasIdDigitUse = "0"
            InitDigitInfo.WriteMeasIdDigit = "0"
            InitDigitInfo.ReadPatientIdDigitUse = "0"
            InitDigitInfo.ReadPatientIdDigit = "0"
            InitDigitInfo.ReadMeasIdDigitUse = "0"
            InitDigitInfo.ReadMeasIdDigit = "0"
            InitDigitInfo.ReadPatientIdPaddingDel = "0"
            InitDigitInfo.ReadMeasIdPaddingDel = "0"

            ' Unlike GetDataInfo, no empty-string fallback follows. Whatever
            ' Common.Text.NullConvertZero returns for each column is kept as it is.
            If dtList.Rows.Count() > 0 Then
                '取得レコードの設定
                InitDigitInfo.WritePatientIdDigitUse = Common.Text.NullConvertZero(dtList.Rows(0)("WRITE_PATIENT_ID_DIGIT_USE"))
                InitDigitInfo.WritePatientIdDigit = Common.Text.NullConvertZero(dtList.Rows(0)("WRITE_PATIENT_ID_DIGIT"))
                InitDigitInfo.WriteMeasIdDigitUse = Common.Text.NullConvertZero(dtList.Rows(0)("WRITE_MEAS_ID_DIGIT_USE"))
                InitDigitInfo.WriteMeasIdDigit = Common.Text.NullConvertZero(dtList.Rows(0)("WRITE_MEAS_ID_DIGIT"))
                InitDigitInfo.ReadPatientIdDigitUse = Common.Text.NullConvertZero(dtList.Rows(0)("READ_PATIENT_ID_DIGIT_USE"))
                InitDigitInfo.ReadPatientIdDigit = Common.Text.NullConvertZero(dtList.Rows(0)("READ_PATIENT_ID_DIGIT"))
                InitDigitInfo.ReadMeasIdDigitUse = Common.Text.NullConvertZero(dtList.Rows(0)("READ_MEAS_ID_DIGIT_USE"))
                InitDigitInfo.ReadMeasIdDigit = Common.Text.NullConvertZero(dtList.Rows(0)("READ_MEAS_ID_DIGIT"))
                InitDigitInfo.ReadPatientIdPaddingDel = Common.Text.NullConvertZero(dtList.Rows(0)("READ_PATIENT_ID_PADDING_DEL"))
                InitDigitInfo.ReadMeasIdPaddingDel = Common.Text.NullConvertZero(dtList.Rows(0)("READ_MEAS_ID_PADDING_DEL"))
            End If

            ' The whole structure is copied into the caller's variable before Disconnect. A later
            ' failure in Disconnect therefore returns -1 with tDigitInfo already filled.
            tDigitInfo = InitDigitInfo

            db.Disconnect()

            Return 0

        Catch ex As Exception
            ' The nested Try keeps a Disconnect error from hiding the original exception that is
            ' logged below.
            Try
                db.Disconnect()
            Catch subEx As Exception
            End Try

            MyCommon.OutputLog(CLASS_NAME, "GetDigitInfo", 1, ex.Message)
            mMessage = "Unable to connect database. Check database and network." & ex.Message
            Return -1
        End Try

    End Function
#End Region

#Region "[ID桁数設定]-[更新]処理"
    '-------------------------------------------------------------------------------
    '   機能: [ID桁数設定]-[更新]処理
    '   引数: tDigitInfo        : ID桁数設定情報
    '   戻値: 0                 : 正常
    '        -1                 : 異常
    '-------------------------------------------------------------------------------
    Public Function UpdateDigitInfo(ByRef tDigitInfo As DigitInfo) As Integer
        Dim db As New DBCommon
        Dim dtList As New DataTable
        Try
            db.Connect()
            ' The transaction lets the Catch block undo the UPDATE if any step before the commit
            ' fails.
            db.BeginTransaction()

            Dim strSQL As String
            ' With no WHERE clause, the same ten values are written into every row of
            ' INF_POCT_MASTER.
            strSQL = "UPDATE INF_POCT_MASTER "
            ' Each value is quoted as a string literal after EscapeSql doubles its quotes, for
            ' example 1'0 becomes '1''0'.
            strSQL = strSQL & " SET WRITE_PATIENT_ID_DIGIT_USE = '" & EscapeSql(tDigitInfo.WritePatientIdDigitUse) & "'"
            strSQL = strSQL & " , WRITE_PATIENT_ID_DIGIT = '" & EscapeSql(tDigitInfo.WritePatientIdDigit) & "'"
            strSQL = strSQL & " , WRITE_MEAS_ID_DIGIT_USE = '" & EscapeSql(tDigitInfo.WriteMeasIdDigitUse) & "'"
            strSQL = strSQL & " , WRITE_MEAS_ID_DIGIT = '" & EscapeSql(tDigitInfo.WriteMeasIdDigit) & "'"
            strSQL = strSQL & " , READ_PATIENT_ID_DIGIT_USE = '" & EscapeSql(tDigitInfo.ReadPatientIdDigitUse) & "'"
            strSQL = strSQL & " , READ_PATIENT_ID_DIGIT = '" & EscapeSql(tDigitInfo.ReadPatientIdDigit) & "'"
            strSQL = strSQL & " , READ_MEAS_ID_DIGIT_USE = '" & EscapeSql(tDigitInfo.ReadMeasIdDigitUse) & "'"
            strSQL = strSQL & " , READ_MEAS_ID_DIGIT = '" & EscapeSql(tDigitInfo.ReadMeasIdDigit) & "'"
            strSQL = strSQL & " , READ_PATIENT_ID_PADDING_DEL = '" & EscapeSql(tDigitInfo.ReadPatientIdPaddingDel) & "'"
            strSQL = strSQL & " , READ_MEAS_ID_PADDING_DEL = '" & EscapeSql(tDigitInfo.ReadMeasIdPaddingDel) & "'"
            db.ExecuteSQL(strSQL)
            ' The commit comes before Disconnect, so a failure in closing the connection still
            ' leaves the update committed.
            db.CommitTransaction()
            db.Disconnect()

            Return 0

        Catch ex As Exception
            ' Errors from the rollback are swallowed, and if the rollback throws, the Disconnect
            ' after it does not run.
            Try
                db.RollbackTransaction()
                db.Disconnect()
            Catch subEx As Exception
                'RollBack時のエラーは無視する
            End Try

            MyCommon.OutputLog(CLASS_NAME, "UpdateDigitInfo", 1, ex.Message)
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
        ' Doubles every single quote, for example a'b becomes a''b. The caller adds the
        ' surrounding quotes.
        Return Replace(value, "'", "''")
    End Function
#End Region

End Class
