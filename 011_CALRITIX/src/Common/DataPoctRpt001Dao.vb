' Reads, inserts and updates rows of the DATA_POCT_RPT_001 table, where each row is keyed by
' TERM_ID, GROUP_SEQ and DATA_SEQ. Each method builds SQL text and runs it through the inherited
' DB object set in the constructor. Loadbyp fills the public DataPoctRpt001s list through
' SetDataTable, and Regist then searches that list to choose between Update and Insert, so Loadbyp
' must run before Regist or ReCordCount. GetMaxGroupSeqby gives the next group number for the
' current machine name. Text values are quoted with single quotes doubled, while the two numeric
' key columns pass through ToSqlNumber, which throws on text that is not a number.
Option Explicit On

Namespace Common
''' <summary>
'''　生データテーブルのSQL文を格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class DataPoctRpt001Dao
    Inherits BaseDao

    ''' <summary>
    ''' テーブル名称定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TableName As String = "DATA_POCT_RPT_001"

    ''' <summary>
    ''' 構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public DataPoctRpt001s As List(Of DataPoctRpt001)

    ''' <summary>
    ''' One table row held entirely as text, including the numeric GROUP_SEQ and DATA_SEQ keys;
    ''' SetDataTable, Insert and Update map each field to the column of matching name.
    ''' </summary>
    Public Class DataPoctRpt001

        Public TermId As String
        Public GroupSeq As String
        Public DataSeq As String
        Public SerialNo As String
        Public MeasSeq As String
        Public PatientId As String
        Public MeasDay As String
        Public MeasTime As String
        Public SaveTz As String
        Public Glucose As String
        Public HostsendFlg As String
        Public HlFlg As String
        Public Mark As String
        Public CauseFlg As String
        Public MeasUserid As String
        Public SensorLotno As String
        Public SendTargetFlg As String

    End Class

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDB As DBCommon)
        ' Every query and statement in this class goes through this object.
        DB = prmDB
    End Sub

    ''' <summary>
    ''' 検索
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)

        Dim SQLtext As String = ""

        ' Selects the rows of one full key. TERM_ID is compared as quoted text, while both
        ' sequence keys go through ToSqlNumber, so a non-numeric prmGroupSeq or prmDataSeq throws
        ' before any SQL runs.
        SQLtext = " SELECT * FROM " & TableName & " "
        SQLtext &= " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        SQLtext &= " AND GROUP_SEQ =" & ToSqlNumber(prmGroupSeq) & " "
        SQLtext &= " AND DATA_SEQ =" & ToSqlNumber(prmDataSeq) & " "
        SQLtext &= " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        'データ取得SQL発効
        DB.GetDataTable(SQLtext)

        'エンティティにセット
        SetDataTable(DB.GetDataTable(SQLtext))

    End Sub

    ''' <summary>
    ''' 検索
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetMaxGroupSeqby() As Long

        ' Starts at 0 so that a machine with no stored rows yields 1 after the increment below.
        Dim MaxGroupSeq As Long = 0
        Dim SQLtext As String = ""
        Dim dt As New DataTable

        ' The WHERE clause fixes one TERM_ID, so GROUP BY gives at most one row. When this machine
        ' has no rows, the result set is empty rather than one NULL row, and the Rows.Count check
        ' below covers that case.
        SQLtext = " SELECT MAX(GROUP_SEQ) FROM " & TableName & " "
        SQLtext &= " WHERE TERM_ID ='" & System.Environment.MachineName & "' "
        SQLtext &= " GROUP BY TERM_ID"

        dt = DB.GetDataTable(SQLtext)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            MaxGroupSeq = CLng(NullConvertZero(dt.Rows(0)(0)))
        End If

        ' Returns the next free group number: a stored maximum of 7 gives 8, and no stored rows
        ' gives 1.
        MaxGroupSeq += 1

        Return MaxGroupSeq

    End Function

    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Regist(ByVal prmData As DataPoctRpt001)

        ' Requires Loadbyp to have run first, because DataPoctRpt001s is Nothing until
        ' SetDataTable creates it. The insert-or-update choice rests only on the rows that load
        ' returned, not on a fresh query.
        Dim bExistFlg As Boolean = False

        '更新確認
        For i As Integer = 0 To Me.DataPoctRpt001s.Count - 1
            ' The three keys compare as strings, so a GroupSeq of "01" does not match "1" and the
            ' call falls through to Insert.
            If Me.DataPoctRpt001s(i).TermId = prmData.TermId And _
               Me.DataPoctRpt001s(i).GroupSeq = prmData.GroupSeq And _
               Me.DataPoctRpt001s(i).DataSeq = prmData.DataSeq Then
                bExistFlg = True
                Exit For
            End If
        Next

        ' Update rewrites the 14 non-key columns of the matched row, while Insert adds a new row
        ' with all 17 columns.
        If bExistFlg Then
            Update(prmData)
        Else
            Insert(prmData)
        End If

    End Sub

    ''' <summary>
    ''' テーブル構造に値を代入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' A new list replaces the previous one on each call, so rows from an earlier load are
        ' dropped. An empty table leaves an empty list, not Nothing.
        Me.DataPoctRpt001s = New List(Of DataPoctRpt001)
        Dim DataPoctRpt001 As DataPoctRpt001

        For i As Integer = 0 To DbData.Rows.Count - 1
            DataPoctRpt001 = New DataPoctRpt001

            ' Each column is read by name, so a result set lacking any of these 17 columns throws.
            ' The two sequence keys pass through NullConvertZero and every other field through
            ' NullConvert.
            DataPoctRpt001.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            DataPoctRpt001.GroupSeq = NullConvertZero(DbData.Rows(i)("GROUP_SEQ"))
            DataPoctRpt001.DataSeq = NullConvertZero(DbData.Rows(i)("DATA_SEQ"))
            DataPoctRpt001.SerialNo = NullConvert(DbData.Rows(i)("SERIAL_NO"))
            DataPoctRpt001.MeasSeq = NullConvert(DbData.Rows(i)("MEAS_SEQ"))
            DataPoctRpt001.PatientId = NullConvert(DbData.Rows(i)("PATIENT_ID"))
            DataPoctRpt001.MeasDay = NullConvert(DbData.Rows(i)("MEAS_DAY"))
            DataPoctRpt001.MeasTime = NullConvert(DbData.Rows(i)("MEAS_TIME"))
            DataPoctRpt001.SaveTz = NullConvert(DbData.Rows(i)("SAVE_TZ"))
            DataPoctRpt001.Glucose = NullConvert(DbData.Rows(i)("GLUCOSE"))
            DataPoctRpt001.HostsendFlg = NullConvert(DbData.Rows(i)("HOSTSEND_FLG"))
            DataPoctRpt001.HlFlg = NullConvert(DbData.Rows(i)("HL_FLG"))
            DataPoctRpt001.Mark = NullConvert(DbData.Rows(i)("MARK"))
            DataPoctRpt001.CauseFlg = NullConvert(DbData.Rows(i)("CAUSE_FLG"))
            DataPoctRpt001.MeasUserid = NullConvert(DbData.Rows(i)("MEAS_USERID"))
            DataPoctRpt001.SensorLotno = NullConvert(DbData.Rows(i)("SENSOR_LOTNO"))
            DataPoctRpt001.SendTargetFlg = NullConvert(DbData.Rows(i)("SEND_TARGET_FLG"))

            'リストに追加
            Me.DataPoctRpt001s.Add(DataPoctRpt001)
        Next

    End Sub

    ''' <summary>
    ''' 挿入処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Insert(ByVal prmData As DataPoctRpt001)

        Dim prmSQL As String

        ' The column list here and the VALUES list below must keep the same order and count, 17
        ' each, and must change together.
        prmSQL = "INSERT INTO " & TableName & " ("
        prmSQL &= "  TERM_ID  "
        prmSQL &= " ,GROUP_SEQ  "
        prmSQL &= " ,DATA_SEQ "
        prmSQL &= " ,SERIAL_NO "
        prmSQL &= " ,MEAS_SEQ "
        prmSQL &= " ,PATIENT_ID "
        prmSQL &= " ,MEAS_DAY "
        prmSQL &= " ,MEAS_TIME "
        prmSQL &= " ,SAVE_TZ "
        prmSQL &= " ,GLUCOSE "
        prmSQL &= " ,HOSTSEND_FLG "
        prmSQL &= " ,HL_FLG "
        prmSQL &= " ,MARK "
        prmSQL &= " ,CAUSE_FLG "
        prmSQL &= " ,MEAS_USERID "
        prmSQL &= " ,SENSOR_LOTNO "
        prmSQL &= " ,SEND_TARGET_FLG "
        prmSQL &= " ) "
        prmSQL &= " VALUES ("
        ' Text fields are single-quoted with embedded quotes doubled, so A'B is written as 'A''B'.
        ' The two sequence keys are written bare after ToSqlNumber.
        prmSQL &= " '" & Replace(prmData.TermId, "'", "''") & "'"
        prmSQL &= ", " & ToSqlNumber(prmData.GroupSeq) & ""
        prmSQL &= ", " & ToSqlNumber(prmData.DataSeq) & ""
        prmSQL &= ", '" & Replace(prmData.SerialNo, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.MeasSeq, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.PatientId, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.MeasDay, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.MeasTime, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.SaveTz, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.Glucose, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.HostsendFlg, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.HlFlg, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.Mark, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.CauseFlg, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.MeasUserid, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.SensorLotno, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.SendTargetFlg, "'", "''") & "'"
        prmSQL &= " ) "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Update(ByVal prmData As DataPoctRpt001)

        Dim prmSQL As String

        ' TERM_ID, GROUP_SEQ and DATA_SEQ appear only in the WHERE clause and are never changed.
        ' The other 14 columns are all overwritten with prmData's values, including empty ones.
        prmSQL = "UPDATE " & TableName & " SET"
        prmSQL &= "  SERIAL_NO ='" & Replace(prmData.SerialNo, "'", "''") & "'"
        prmSQL &= " ,MEAS_SEQ ='" & Replace(prmData.MeasSeq, "'", "''") & "'"
        prmSQL &= " ,PATIENT_ID ='" & Replace(prmData.PatientId, "'", "''") & "'"
        prmSQL &= " ,MEAS_DAY ='" & Replace(prmData.MeasDay, "'", "''") & "'"
        prmSQL &= " ,MEAS_TIME ='" & Replace(prmData.MeasTime, "'", "''") & "'"
        prmSQL &= " ,SAVE_TZ ='" & Replace(prmData.SaveTz, "'", "''") & "'"
        prmSQL &= " ,GLUCOSE ='" & Replace(prmData.Glucose, "'", "''") & "'"
        prmSQL &= " ,HOSTSEND_FLG ='" & Replace(prmData.HostsendFlg, "'", "''") & "'"
        prmSQL &= " ,HL_FLG ='" & Replace(prmData.HlFlg, "'", "''") & "'"
        prmSQL &= " ,MARK ='" & Replace(prmData.Mark, "'", "''") & "'"
        prmSQL &= " ,CAUSE_FLG ='" & Replace(prmData.CauseFlg, "'", "''") & "'"
        prmSQL &= " ,MEAS_USERID ='" & Replace(prmData.MeasUserid, "'", "''") & "'"
        prmSQL &= " ,SENSOR_LOTNO ='" & Replace(prmData.SensorLotno, "'", "''") & "'"
        prmSQL &= " ,SEND_TARGET_FLG ='" & Replace(prmData.SendTargetFlg, "'", "''") & "'"
        prmSQL &= " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        prmSQL &= " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
        prmSQL &= " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As DataPoctRpt001)

        Dim prmSQL As String

        ' Removes the single row matching the full three-part key, quoting values the same way as
        ' Update.
        prmSQL = "DELETE FROM " & TableName & " "
        prmSQL &= " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        prmSQL &= " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
        prmSQL &= " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' レコード数の取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReCordCount() As Integer
        ' Reads the list without a Nothing check, so Loadbyp must have run first. The count is the
        ' number of rows that load returned.
        Return Me.DataPoctRpt001s.Count
    End Function

    ''' <summary>
    ''' 数値項目をSQL用の文字列に変換
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function ToSqlNumber(ByVal prmValue As String) As String
        ' Parsing with NumberStyles.Float and the invariant culture accepts surrounding spaces, a
        ' sign, a "." decimal point and an exponent, but not thousands separators. The output
        ' always uses "." whatever the machine culture, so " -3.5 " becomes -3.5. Text that does
        ' not parse throws FormatException, and Nothing throws ArgumentNullException.
        Return Decimal.Parse(prmValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class

End Namespace
