' Reads the INF_POCT_MASTER settings table into an in-memory list of Record objects, and provides
' UPDATE statements that fill in columns left NULL in that table. The inherited DB connection must
' be set before any query runs, either through the DBCommon constructor or beforehand. load runs a
' SELECT and passes the DataTable to LoadDataTable, which clears and rebuilds the list. After load
' the list holds one record per row, or a single default record when the table is empty; GetAll,
' GetRecord and GetDataCount read from that list. GetOrderNoregistKarteSend queries the database
' directly instead of reading the loaded list.
Namespace Common
''' <summary>
''' inf_poct_masterテーブルのデータアクセスを行うクラス
''' </summary>
Public Class DataInfPOCTMasterDao
    Inherits BaseDao

    ''' <summary>
    ''' 値が0のもの
    ''' </summary>
    Public Const DEF_USE_POCT_DELETE_KBN As String = "0"
    ''' <summary>
    ''' Only the empty-table branch of LoadDataTable uses these digit defaults. Loaded rows convert
    ''' their digit columns with NullConvertZero, and UpdateInitDigit writes its own literal '0'.
    ''' </summary>
    Public Const DEF_WRITE_PATIENT_ID_DIGIT_USE As String = "0"
    Public Const DEF_WRITE_PATIENT_ID_DIGIT As String = "0"
    Public Const DEF_WRITE_MEAS_ID_DIGIT_USE As String = "0"
    Public Const DEF_WRITE_MEAS_ID_DIGIT As String = "0"
    Public Const DEF_READ_PATIENT_ID_DIGIT_USE As String = "0"
    Public Const DEF_READ_PATIENT_ID_DIGIT As String = "0"
    Public Const DEF_READ_MEAS_ID_DIGIT_USE As String = "0"
    Public Const DEF_READ_MEAS_ID_DIGIT As String = "0"

    ''' <summary>
    ''' The twelve constants from here down have two roles in LoadDataTable: they replace an empty
    ''' column value, and they fill the default record for an empty table. GetOrderNoregistKarteSend
    ''' also falls back to DEF_ORDER_NOREGIST_KARTE_SEND.
    ''' </summary>
    Public Const DEF_HILO_DATA_ALERT As String = "1"
    Public Const DEF_HILO_DATA_KARTE_SEND As String = "0"
    Public Const DEF_ABNORMAL_DATA_ALERT As String = "1"
    Public Const DEF_ALERT_SAME_ORDER As String = "0"
    Public Const DEF_ALERT_COMPLATE_ORDER As String = "0"
    Public Const DEF_ALERT_OTHER_MEAS_DATE As String = "0"
    Public Const DEF_ORDER_NOREGIST_KARTE_SEND As String = "0"
    ''' <summary>
    ''' This "3" matches the literal '3' that UpdateFutureMinute writes into NULL rows. If you
    ''' change one, change the other, or loaded defaults and stored values will differ.
    ''' </summary>
    Public Const DEF_FUTURE_MINUTE As String = "3"
    Public Const DEF_HILO_USE_KBN As String = "0"
    Public Const DEF_READ_PATIENT_ID_PADDING_DEL As String = "0"
    Public Const DEF_READ_MEAS_ID_PADDING_DEL As String = "0"
    Public Const DEF_UNSAVE_DATA_CHK As String = "0"

    ''' <summary>
    ''' inf_poct_masterテーブルデータ群
    ''' </summary>
    Private _List As New List(Of Record)

    ''' <summary>
    ''' inf_poct_masterテーブルデータの1レコード
    ''' </summary>
    Public Class Record
        ''' <summary>
        ''' Every property is a String, including digit counts and the minute value, so callers must
        ''' convert before doing arithmetic.
        ''' </summary>
        Property ByotoUseKbn() As String
        Property MeasUserAuthKbn() As String
        Property MeasUserAllAuthKbn() As String
        Property MeasNameCheckKbn() As String
        Property PatientNameCheckKbn() As String
        Property NameCheckUseKbn() As String
        Property UsePoctUnregist() As String
        Property AlertSameMeasDatetime() As String
        Property AlertHighValueOver() As String
        Property AlertLowValueUnder() As String
        Property InitUserId() As String
        Property UsePoctDeleteKbn() As String
        Property WritePatientIdDigitUse() As String
        Property WritePatientIdDigit() As String
        Property WriteMeasIdDigitUse() As String
        Property WriteMeasIdDigit() As String
        Property ReadPatientIdDigitUse() As String
        Property ReadPatientIdDigit() As String
        Property ReadMeasIdDigitUse() As String
        Property ReadMeasIdDigit() As String

        Property HiloDataAlert() As String
        Property HiloDataKarteSend() As String
        Property AbnormalDataAlert() As String
        Property AlertSameOrder() As String
        Property AlertComplateOrder() As String
        Property AlertOtherMeasDate() As String
        Property OrderNoregistKarteSend() As String
        Property HiloUseKbn() As String
        Property FutureMinute() As String
        Property ReadPatientIdPaddingDel() As String
        Property ReadMeasIdPaddingDel() As String
        Property UnsaveDataChk() As String
    End Class

    ''' <summary>
    ''' Uses BaseDao's connection, so one must already be set before load is called.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the given connection in the DB member inherited from BaseDao, which load, the Update
    ''' methods and GetOrderNoregistKarteSend all use.
    ''' </summary>
    Public Sub New(ByVal dba As DBCommon)
        DB = dba
    End Sub

    ''' <summary>
    ''' inf_poct_masterテーブルデータ群を返す
    ''' </summary>
    ''' <returns>inf_poct_masterテーブルデータ群</returns>
    Public Function GetAll() As List(Of Record)
        ' Returns the live list, not a copy. Changes made by a caller alter this object's state,
        ' and the next load clears them.
        Return _List
    End Function

    ''' <summary>
    ''' inf_poct_masterテーブルデータの1レコードを返す
    ''' </summary>
    ''' <param name="Idx">データ配列のインデックス番号</param>
    ''' <returns>inf_poct_masterテーブルデータの1レコード</returns>
    Public Function GetRecord(ByVal Idx As Integer) As Record
        ' List.Item throws ArgumentOutOfRangeException when Idx is negative or not less than the
        ' count. Before load the list is empty, so every index throws.
        Return _List.Item(Idx)
    End Function


    ''' <summary>
    ''' Returns 0 before load. After a completed load it returns at least 1, because an empty table
    ''' still produces one default record.
    ''' </summary>
    Public Function GetDataCount() As Integer
        Return _List.Count

    End Function

    ' ---------------------------------------------------------------------------------------------------- Private

    ''' <summary>
    ''' inf_poct_masterテーブルデータDataTableからSet
    ''' </summary>
    ''' <param name="prmdt">inf_poct_masterテーブルデータDataTable</param>
    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        ' Clearing first makes each load replace the earlier records instead of appending to them.
        _List.Clear()
        ' Created before the branch so the empty-table path can fill it. The loop makes a fresh
        ' Record per row, so each entry in the list is a separate object.
        Dim dd As New Record
        If prmdt.Rows.Count > 0 Then
            With prmdt
                For i As Integer = 0 To .Rows.Count - 1
                    Dim dr As DataRow = prmdt.Rows(i)
                    dd = New Record

                    With dd
                        ' These twenty columns are stored exactly as NullConvertZero returns them,
                        ' with no DEF_ fallback afterwards.
                        .ByotoUseKbn = NullConvertZero(dr.Item("BYOTO_USE_KBN"))
                        .MeasUserAuthKbn = NullConvertZero(dr.Item("MEAS_USER_AUTH_KBN"))
                        .MeasUserAllAuthKbn = NullConvertZero(dr.Item("MEAS_USER_ALL_AUTH_KBN"))
                        .MeasNameCheckKbn = NullConvertZero(dr.Item("MEAS_NAME_CHECK_KBN"))
                        .PatientNameCheckKbn = NullConvertZero(dr.Item("PATIENT_NAME_CHECK_KBN"))
                        .NameCheckUseKbn = NullConvertZero(dr.Item("NAME_CHECK_USE_KBN"))
                        .UsePoctUnregist = NullConvertZero(dr.Item("USE_POCT_UNREGIST"))
                        .AlertSameMeasDatetime = NullConvertZero(dr.Item("ALERT_SAME_MEAS_DATETIME"))
                        .AlertHighValueOver = NullConvertZero(dr.Item("ALERT_HIGH_VALUE_OVER"))
                        .AlertLowValueUnder = NullConvertZero(dr.Item("ALERT_LOW_VALUE_UNDER"))
                        .InitUserId = NullConvertZero(dr.Item("INIT_USER_ID"))
                        .UsePoctDeleteKbn = NullConvertZero(dr.Item("USE_POCT_DELETE_KBN"))
                        .WritePatientIdDigitUse = NullConvertZero(dr.Item("WRITE_PATIENT_ID_DIGIT_USE"))
                        .WritePatientIdDigit = NullConvertZero(dr.Item("WRITE_PATIENT_ID_DIGIT"))
                        .WriteMeasIdDigitUse = NullConvertZero(dr.Item("WRITE_MEAS_ID_DIGIT_USE"))
                        .WriteMeasIdDigit = NullConvertZero(dr.Item("WRITE_MEAS_ID_DIGIT"))
                        .ReadPatientIdDigitUse = NullConvertZero(dr.Item("READ_PATIENT_ID_DIGIT_USE"))
                        .ReadPatientIdDigit = NullConvertZero(dr.Item("READ_PATIENT_ID_DIGIT"))
                        .ReadMeasIdDigitUse = NullConvertZero(dr.Item("READ_MEAS_ID_DIGIT_USE"))
                        .ReadMeasIdDigit = NullConvertZero(dr.Item("READ_MEAS_ID_DIGIT"))

                        ' From here on, each column passes through NullConvert and an empty result
                        ' is replaced by its constant. For example, an empty HILO_DATA_ALERT
                        ' becomes "1".
                        .HiloDataAlert = NullConvert(dr.Item("HILO_DATA_ALERT"))
                        If .HiloDataAlert = String.Empty Then
                            .HiloDataAlert = DEF_HILO_DATA_ALERT
                        End If

                        .HiloDataKarteSend = NullConvert(dr.Item("HILO_DATA_KARTE_SEND"))
                        If .HiloDataKarteSend = String.Empty Then
                            .HiloDataKarteSend = DEF_HILO_DATA_KARTE_SEND
                        End If

                        .AbnormalDataAlert = NullConvert(dr.Item("ABNORMAL_DATA_ALERT"))
                        If .AbnormalDataAlert = String.Empty Then
                            .AbnormalDataAlert = DEF_ABNORMAL_DATA_ALERT
                        End If

                        .AlertSameOrder = NullConvert(dr.Item("ALERT_SAME_ORDER"))
                        If .AlertSameOrder = String.Empty Then
                            .AlertSameOrder = DEF_ALERT_SAME_ORDER
                        End If

                        .AlertComplateOrder = NullConvert(dr.Item("ALERT_COMPLATE_ORDER"))
                        If .AlertComplateOrder = String.Empty Then
                            .AlertComplateOrder = DEF_ALERT_COMPLATE_ORDER
                        End If

                        .AlertOtherMeasDate = NullConvert(dr.Item("ALERT_OTHER_MEAS_DATE"))
                        If .AlertOtherMeasDate = String.Empty Then
                            .AlertOtherMeasDate = DEF_ALERT_OTHER_MEAS_DATE
                        End If

                        .OrderNoregistKarteSend = NullConvert(dr.Item("ORDER_NOREGIST_KARTE_SEND"))
                        If .OrderNoregistKarteSend = String.Empty Then
                            .OrderNoregistKarteSend = DEF_ORDER_NOREGIST_KARTE_SEND
                        End If

                        ' An empty FUTURE_MINUTE becomes "3", the same value UpdateFutureMinute
                        ' writes to the table.
                        .FutureMinute = NullConvert(dr.Item("FUTURE_MINUTE"))
                        If .FutureMinute = String.Empty Then
                            .FutureMinute = DEF_FUTURE_MINUTE
                        End If

                        .HiloUseKbn = NullConvert(dr.Item("HILO_USE_KBN"))
                        If .HiloUseKbn = String.Empty Then
                            .HiloUseKbn = DEF_HILO_USE_KBN
                        End If

                        .ReadPatientIdPaddingDel = NullConvert(dr.Item("READ_PATIENT_ID_PADDING_DEL"))
                        If .ReadPatientIdPaddingDel = String.Empty Then
                            .ReadPatientIdPaddingDel = DEF_READ_PATIENT_ID_PADDING_DEL
                        End If

                        .ReadMeasIdPaddingDel = NullConvert(dr.Item("READ_MEAS_ID_PADDING_DEL"))
                        If .ReadMeasIdPaddingDel = String.Empty Then
                            .ReadMeasIdPaddingDel = DEF_READ_MEAS_ID_PADDING_DEL
                        End If

                        .UnsaveDataChk = NullConvert(dr.Item("UNSAVE_DATA_CHK"))
                        If .UnsaveDataChk = String.Empty Then
                            .UnsaveDataChk = DEF_UNSAVE_DATA_CHK
                        End If

                    End With
                    _List.Add(dd)
                Next
            End With


        Else
            ' An empty table still yields exactly one record, so GetRecord(0) works after load.
            With dd
                ' The Integer 0 is converted implicitly to the String "0" for these ten
                ' properties.
                .ByotoUseKbn = 0
                .MeasUserAuthKbn = 0
                .MeasUserAllAuthKbn = 0
                .MeasNameCheckKbn = 0
                .PatientNameCheckKbn = 0
                .NameCheckUseKbn = 0
                .UsePoctUnregist = 0
                .AlertSameMeasDatetime = 0
                .AlertHighValueOver = 0
                .AlertLowValueUnder = 0
                ' This is the same literal that UpdateInitUserId writes, so the default record
                ' matches a repaired row.
                .InitUserId = "BRIDETEC"
                .UsePoctDeleteKbn = DEF_USE_POCT_DELETE_KBN
                .WritePatientIdDigitUse = DEF_WRITE_PATIENT_ID_DIGIT_USE
                .WritePatientIdDigit = DEF_WRITE_PATIENT_ID_DIGIT
                .WriteMeasIdDigitUse = DEF_WRITE_MEAS_ID_DIGIT_USE
                .WriteMeasIdDigit = DEF_WRITE_MEAS_ID_DIGIT
                .ReadPatientIdDigitUse = DEF_READ_PATIENT_ID_DIGIT_USE
                .ReadPatientIdDigit = DEF_READ_PATIENT_ID_DIGIT
                .ReadMeasIdDigitUse = DEF_READ_MEAS_ID_DIGIT_USE
                .ReadMeasIdDigit = DEF_READ_MEAS_ID_DIGIT

                .HiloDataAlert = DEF_HILO_DATA_ALERT
                .HiloDataKarteSend = DEF_HILO_DATA_KARTE_SEND
                .AbnormalDataAlert = DEF_ABNORMAL_DATA_ALERT
                .AlertSameOrder = DEF_ALERT_SAME_ORDER
                .AlertComplateOrder = DEF_ALERT_COMPLATE_ORDER
                .AlertOtherMeasDate = DEF_ALERT_OTHER_MEAS_DATE
                .OrderNoregistKarteSend = DEF_ORDER_NOREGIST_KARTE_SEND
                .FutureMinute = DEF_FUTURE_MINUTE
                .HiloUseKbn = DEF_HILO_USE_KBN
                .ReadPatientIdPaddingDel = DEF_READ_PATIENT_ID_PADDING_DEL
                .ReadMeasIdPaddingDel = DEF_READ_MEAS_ID_PADDING_DEL
                .UnsaveDataChk = DEF_UNSAVE_DATA_CHK
            End With
            _List.Add(dd)

        End If

    End Sub
    ''' <summary>
    ''' inf_poct_masterテーブルデータを読込む
    ''' </summary>
    Public Sub load()
        Dim dt As DataTable
        Dim SQL As String = ""
        ' There is no WHERE or ORDER BY clause, so every row is loaded and the record order is
        ' whatever the database returns.
        SQL = "SELECT * FROM INF_POCT_MASTER"

        ' This fails if DB was never set, because load has no connection of its own.
        dt = DB.GetDataTable(SQL)
        LoadDataTable(dt)

    End Sub

    ''' <summary>
    ''' inf_poct_masterテーブル初期者ID をNULLの変換変換
    ''' </summary>
    Public Function UpdateInitUserId() As Boolean
        ' Only NULL values are replaced. An empty-string INIT_USER_ID stays as it is, unlike in
        ' UpdateInitDigit. The Boolean result is passed through from DB.ExecuteSQL.
        Dim SQL As String = ""
        SQL = "UPDATE INF_POCT_MASTER"
        SQL &= " SET INIT_USER_ID = 'BRIDETEC'"
        SQL &= " WHERE INIT_USER_ID IS NULL"
        Return DB.ExecuteSQL(SQL)
    End Function

    '2014/02/20 Add Start
    ''' <summary>
    ''' inf_poct_masterテーブル事前登録オーダー有効分数 をNULLの変換変換
    ''' </summary>
    Public Function UpdateFutureMinute() As Boolean
        ' Sets '3' only where FUTURE_MINUTE is NULL; existing values, including empty strings, are
        ' left as they are.
        Dim SQL As String = ""
        SQL = "UPDATE INF_POCT_MASTER"
        SQL &= " SET FUTURE_MINUTE = '3'"
        SQL &= " WHERE FUTURE_MINUTE IS NULL"
        Return DB.ExecuteSQL(SQL)
    End Function
    '2014/02/20 Add End

    '2014/02/21 Add Start
    ''' <summary>
    ''' inf_poct_masterテーブル患者ID、測定ID読込時先頭の"0"削除フラグ をNULLの変換
    ''' </summary>
    Public Function UpdateIdPaddingDel() As Boolean
        ' Rows are selected only by READ_PATIENT_ID_PADDING_DEL being NULL. A matched row has both
        ' flags set to '0', while a row where only READ_MEAS_ID_PADDING_DEL is NULL is not
        ' updated.
        Dim SQL As String = ""
        SQL = "UPDATE INF_POCT_MASTER"
        SQL &= " SET READ_PATIENT_ID_PADDING_DEL = '0'"
        SQL &= " , READ_MEAS_ID_PADDING_DEL = '0'"
        SQL &= " WHERE READ_PATIENT_ID_PADDING_DEL IS NULL"
        Return DB.ExecuteSQL(SQL)
    End Function
    '2014/02/21 Add End

    '2014/03/14 Add Start
    ''' <summary>
    ''' inf_poct_masterテーブル書込患者ID桁数使用フラグ,桁数,書込測定ID桁数使用フラグ,桁数,読込患者ID桁数使用フラグ,桁数,読込測定ID桁数使用フラグ,桁数 初期値"0"の変換
    ''' </summary>
    Public Function UpdateInitDigit() As Boolean
        ' A row is matched only by WRITE_PATIENT_ID_DIGIT_USE being NULL or empty. In a matched
        ' row, all eight digit columns are overwritten with '0', even if the other seven already
        ' held values.
        Dim SQL As String = ""
        SQL = "UPDATE INF_POCT_MASTER"
        SQL &= " SET WRITE_PATIENT_ID_DIGIT_USE = '0'"
        SQL &= " , WRITE_PATIENT_ID_DIGIT = '0'"
        SQL &= " , WRITE_MEAS_ID_DIGIT_USE = '0'"
        SQL &= " , WRITE_MEAS_ID_DIGIT = '0'"
        SQL &= " , READ_PATIENT_ID_DIGIT_USE = '0'"
        SQL &= " , READ_PATIENT_ID_DIGIT = '0'"
        SQL &= " , READ_MEAS_ID_DIGIT_USE = '0'"
        SQL &= " , READ_MEAS_ID_DIGIT = '0'"
        SQL &= " WHERE WRITE_PATIENT_ID_DIGIT_USE IS NULL"
        SQL &= " OR WRITE_PATIENT_ID_DIGIT_USE = ''"
        Return DB.ExecuteSQL(SQL)
    End Function

    '2014/03/14 Add End

    '2014/04/02 Add Start
    ''' <summary>
    ''' オーダー未受信カルテ送信設定を取得
    ''' </summary>
    Public Function GetOrderNoregistKarteSend() As String
        Dim dt As DataTable
        ' Starts from the default, so an empty table returns "0" without touching any row.
        Dim strOrderNoregistKarteSend As String = DEF_ORDER_NOREGIST_KARTE_SEND
        Dim mySQL As String = ""

        mySQL = "SELECT ORDER_NOREGIST_KARTE_SEND FROM INF_POCT_MASTER"
        dt = DB.GetDataTable(mySQL)

        ' Only the first returned row is read; any further rows are ignored. An empty result from
        ' NullConvertNothing falls back to the default "0".
        If dt.Rows.Count > 0 Then
            strOrderNoregistKarteSend = NullConvertNothing(dt.Rows(0).Item("ORDER_NOREGIST_KARTE_SEND"))
            If strOrderNoregistKarteSend = String.Empty Then
                strOrderNoregistKarteSend = DEF_ORDER_NOREGIST_KARTE_SEND
            End If
        End If

        Return strOrderNoregistKarteSend

    End Function
    '2014/04/02 Add End

End Class

End Namespace
