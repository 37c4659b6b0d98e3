' Three data access classes share one pattern over three print work tables: order print, QC print
' and unregistered measurement print. Rows in each table are keyed by terminal ID, group sequence
' and data sequence. GetMaxGroupSeqby gives the next free group number for this machine. Loadbyp
' fills an in-memory list of typed records with either one keyed row or a whole group, and
' deletebyp removes a whole group. The record list stays Nothing until a Loadbyp call runs, so
' ReCordCount depends on a load having happened first.
Namespace Common
''' <summary>
''' オーダ印字　データアクセスオブジェクト
''' </summary>
''' <remarks></remarks>
Public Class DataOrderRpt001Dao
    Inherits BaseDao

    Private Const TableName As String = "DATA_ORDER_RPT_001"

    ''' <summary>
    ''' レコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Records As List(Of Record)


    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)
        ' The two sequence strings are turned into numbers with Val and then CLng, so "12" gives
        ' 12, an empty or non-numeric string gives 0, and "2.6" rounds to 3. The terminal ID has
        ' each single quote doubled, so a value such as A'B stays inside the SQL string literal.
        Dim strSql As String = ""

        strSql = " SELECT * FROM DATA_ORDER_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        strSql += " AND DATA_SEQ =" & CLng(Val(prmDataSeq)) & " "
        strSql += " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)
        ' SetDataTable maps the query result and replaces Records, so a key that matches nothing
        ' leaves Records as an empty list rather than Nothing.
        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = ""


        strSql = " SELECT * FROM DATA_ORDER_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        ' In a whole-group load, rows come back sorted by order number and then order date, and
        ' Records keeps that order.
        strSql += " ORDER BY ORDER_NO, ORDER_DATE"
        DB.GetDataTable(strSql)

        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' グループシーケンスの最大+1を取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetMaxGroupSeqby() As Long
        ' The maximum is taken for Environment.MachineName, not for a terminal ID passed in, so
        ' the result applies only to the machine running this code.
        Dim retMax As Long = 0
        Dim strSql As String = ""
        Dim dt As New DataTable


        strSql = " SELECT MAX(GROUP_SEQ) FROM DATA_ORDER_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Environment.MachineName & "' "
        ' With GROUP BY TERM_ID, a machine that has no rows gets no result row at all, instead of
        ' a single row holding NULL. The Rows.Count check below then leaves retMax at 0.
        strSql += " GROUP BY TERM_ID"
        dt = DB.GetDataTable(strSql)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            retMax = Text.NullConvertZero(dt.Rows(0).Item(0))
        End If
        ' For example, stored groups 3 and 7 give MAX 7 and a result of 8. With no rows for this
        ' machine the result is 1.
        retMax += 1

        Return retMax
    End Function

    ''' <summary>
    ''' データモデルを設定する
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' Each call makes a new list, so rows from an earlier load are dropped from Records. A
        ' reference a caller kept to the old list still holds the old rows.
        Records = New List(Of Record)

        ' One Record is built per DataTable row, in the order the query's ORDER BY produced.
        ' Columns are read by name, so if a named column is missing from the result, DataRow.Item
        ' throws.
        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim od As New Record()               ' オーダデータモデル

            od.TermId = Text.NullConvert(DbData.Rows(i).Item("TERM_ID"))
            od.GroupSeq = Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ"))
            od.DataSeq = Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ"))
            od.OrderNo = Text.NullConvert(DbData.Rows(i).Item("ORDER_NO"))
            od.OrderDate = Text.NullConvert(DbData.Rows(i).Item("ORDER_DATE"))
            od.PatientId = Text.NullConvert(DbData.Rows(i).Item("PATIENT_ID"))
            od.OrderStatus = Text.NullConvert(DbData.Rows(i).Item("ORDER_STATUS"))
            od.OrderTz = Text.NullConvert(DbData.Rows(i).Item("ORDER_TZ"))
            od.RegistKbn = Text.NullConvert(DbData.Rows(i).Item("REGIST_KBN"))
            od.LastAccessDatetime = Text.NullConvert(DbData.Rows(i).Item("LAST_ACCESS_DATETIME"))
            od.CompleteStatus = Text.NullConvert(DbData.Rows(i).Item("COMPLETE_STATUS"))
            od.CompleteDatetime = Text.NullConvert(DbData.Rows(i).Item("COMPLETE_DATETIME"))

            ' データモデルをコレクションに追加
            Records.Add(od)
        Next

    End Sub
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As Record)
        ' Removes the single row matching the record's full key. GroupSeq and DataSeq are Integer
        ' fields, so they are joined into the SQL directly, while the terminal ID still has its
        ' quotes doubled.
        Dim strSql As String = "DELETE FROM DATA_ORDER_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSql += " AND DATA_SEQ =" & prmData.DataSeq & " "

        DB.ExecuteSQL(strSql, False)
    End Sub


    ''' <summary>
    ''' レコード数を返す
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReCordCount() As Integer
        ' Records is only assigned in SetDataTable, so one of the Loadbyp overloads must run
        ' first. Otherwise Records is Nothing and this call throws.
        Return Me.Records.Count
    End Function
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub deletebyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        ' Removes every row of one group for the given terminal, not a single record. prmGroupSeq
        ' goes through Val and CLng, so an empty or non-numeric value targets group 0.
        Dim strSql As String = "DELETE FROM DATA_ORDER_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "

        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' レコードを表すデータモデル
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Record
        ''' <summary>
        ''' TermId, GroupSeq and DataSeq form the key that delete uses. Dates, times and statuses
        ''' are kept as strings exactly as SetDataTable read them.
        ''' </summary>
        Public TermId As String                 ' 端末ID
        Public GroupSeq As Integer              ' グループシーケンス
        Public DataSeq As Integer               ' データシーケンス
        Public OrderNo As String                ' オーダーNO
        Public OrderDate As String              ' 検体測定日
        Public PatientId As String              ' 患者管理コード
        Public OrderStatus As String            ' オーダー発行状態
        Public OrderTz As String                ' タイムゾーン
        Public RegistKbn As String              ' 登録区分
        Public LastAccessDatetime As String     ' 最終アクセス日時
        Public CompleteStatus As String         ' 結果返信状態
        Public CompleteDatetime As String       ' 結果返信日時
    End Class
End Class

''' <summary>
''' 精度管理印字 データアクセスオブジェクト
''' </summary>
''' <remarks></remarks>
Public Class DataQcRpt002Dao
    Inherits BaseDao

    Private Const TableName As String = "DATA_QC_RPT_002"

    ''' <summary>
    ''' レコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Records As List(Of Record)


    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)
        ' Same single-key lookup as the order DAO, run against the QC print table, with the same
        ' Val and CLng conversion of both sequence strings.
        Dim strSql As String = ""

        strSql = " SELECT * FROM DATA_QC_RPT_002 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        strSql += " AND DATA_SEQ =" & CLng(Val(prmDataSeq)) & " "
        strSql += " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = ""


        strSql = " SELECT * FROM DATA_QC_RPT_002 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        ' Unlike the order table, a QC group is sorted by its key, so Records lists the rows in
        ' DATA_SEQ order within the group.
        strSql += " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)

        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' グループシーケンスの最大+1を取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetMaxGroupSeqby() As Long
        Dim retMax As Long = 0
        Dim strSql As String = ""
        Dim dt As New DataTable


        strSql = " SELECT MAX(GROUP_SEQ) FROM DATA_QC_RPT_002 "
        ' Same next-group rule as the order DAO: this machine's MAX plus one, or 1 when the
        ' machine has no rows. The counter is kept separately for each print table, because each
        ' query reads only its own table.
        strSql += " WHERE TERM_ID ='" & Environment.MachineName & "' "
        strSql += " GROUP BY TERM_ID"
        dt = DB.GetDataTable(strSql)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            retMax = Text.NullConvertZero(dt.Rows(0).Item(0))
        End If
        retMax += 1

        Return retMax
    End Function

    ''' <summary>
    ''' データモデルを設定する
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' This list is replaced on every load, and a zero-row result leaves it empty.
        Records = New List(Of Record)

        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim data As New Record() ' データモデル

            data.TermId = Text.NullConvert(DbData.Rows(i).Item("TERM_ID"))
            data.GroupSeq = Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ"))
            data.DataSeq = Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ"))
            data.SetByotoId = Text.NullConvert(DbData.Rows(i).Item("SET_BYOTO_ID"))
            data.StartDate = Text.NullConvert(DbData.Rows(i).Item("START_DATE"))
            data.EndDate = Text.NullConvert(DbData.Rows(i).Item("END_DATE"))
            data.SetMeter = Text.NullConvert(DbData.Rows(i).Item("SET_METER"))
            ' BYOTO_ID is read into an Integer field here, while SET_BYOTO_ID stays text.
            data.ByotoId = Text.NullConvertZero(DbData.Rows(i).Item("BYOTO_ID"))
            data.SerialNo = Text.NullConvert(DbData.Rows(i).Item("SERIAL_NO"))

            ' データモデルをコレクションに追加
            Records.Add(data)
        Next

    End Sub
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As Record)
        Dim strSql As String = "DELETE FROM DATA_QC_RPT_002 "
        strSql += " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        ' The key values come from the Integer fields of the record, so no Val conversion is
        ' needed here.
        strSql += " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSql += " AND DATA_SEQ =" & prmData.DataSeq & " "

        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' レコード数を返す
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReCordCount() As Integer
        ' This fails the same way as the order DAO if no Loadbyp has run, because Records is still
        ' Nothing.
        Return Me.Records.Count
    End Function
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub deletebyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = "DELETE FROM DATA_QC_RPT_002 "
        ' Deletes the whole group for the terminal. A non-numeric group string becomes 0.
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "

        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' レコードを表すデータモデル
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Record
        ''' <summary>
        ''' Only ByotoId and the two sequence fields are numeric. The use-start date, final expiry
        ''' date and meter number are held as strings.
        ''' </summary>
        Public TermId As String         ' 端末ID
        Public GroupSeq As Integer      ' グループシーケンス
        Public DataSeq As Integer       ' データシーケンス
        Public SetByotoId As String     ' セット病棟コード
        Public StartDate As String      ' 使用開始日
        Public EndDate As String        ' 最終使用期限
        Public SetMeter As String       ' 測定器番号
        Public ByotoId As Integer       ' 病棟ID
        Public SerialNo As String       ' 測定器シリアルNO
    End Class
End Class

''' <summary>
''' 未登録測定結果印字  データアクセスオブジェクト 
''' </summary>
''' <remarks></remarks>
Public Class DataUnregistRpt001Dao
    Inherits BaseDao

    Private Const TableName As String = "DATA_UNREGIST_RPT_001"

    ''' <summary>
    ''' レコード
    ''' </summary>
    ''' <remarks></remarks>
    Public DataUnregistRpt001s As List(Of DataUnregistRpt001)


    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)
        Dim strSql As String = ""

        ' Single-row lookup on the full key. The terminal ID is quote-doubled and both sequence
        ' strings go through Val and CLng, as in the other two DAOs.
        strSql = " SELECT * FROM DATA_UNREGIST_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        strSql += " AND DATA_SEQ =" & CLng(Val(prmDataSeq)) & " "
        strSql += " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' 印字データを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = ""

        strSql = " SELECT * FROM DATA_UNREGIST_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "
        ' Group rows are ordered by meter serial number, then by measurement day, time and count.
        ' The list therefore keeps each meter's measurements together in measurement order.
        strSql += " ORDER BY SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ"
        DB.GetDataTable(strSql)

        SetDataTable(DB.GetDataTable(strSql))
    End Sub
    ''' <summary>
    ''' グループシーケンスの最大+1を取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetMaxGroupSeqby() As Long
        Dim retMax As Long = 0
        Dim strSql As String = ""
        Dim dt As New DataTable


        strSql = " SELECT MAX(GROUP_SEQ) FROM DATA_UNREGIST_RPT_001 "
        ' Next group number for this machine in the unregistered-result table: the stored MAX plus
        ' one, or 1 when the machine has no rows.
        strSql += " WHERE TERM_ID ='" & Environment.MachineName & "' "
        strSql += " GROUP BY TERM_ID"
        dt = DB.GetDataTable(strSql)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            retMax = Text.NullConvertZero(dt.Rows(0).Item(0))
        End If
        retMax += 1

        Return retMax
    End Function

    ''' <summary>
    ''' データモデルを設定する
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' In this class the loaded rows go into DataUnregistRpt001s rather than Records, and
        ' ReCordCount reads that list.
        DataUnregistRpt001s = New List(Of DataUnregistRpt001)

        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim lbmData As New DataUnregistRpt001() ' データモデル

            lbmData.TermId = Text.NullConvert(DbData.Rows(i).Item("TERM_ID"))
            lbmData.GroupSeq = Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ"))
            lbmData.DataSeq = Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ"))
            lbmData.SerialNo = Text.NullConvert(DbData.Rows(i).Item("SERIAL_NO"))
            lbmData.MeasSeq = Text.NullConvert(DbData.Rows(i).Item("MEAS_SEQ"))
            lbmData.ByotoId = Text.NullConvert(DbData.Rows(i).Item("BYOTO_ID"))
            lbmData.OrderNo = Text.NullConvert(DbData.Rows(i).Item("ORDER_NO"))
            lbmData.OrderDate = Text.NullConvert(DbData.Rows(i).Item("ORDER_DATE"))
            lbmData.PatientId = Text.NullConvert(DbData.Rows(i).Item("PATIENT_ID"))
            lbmData.UserId = Text.NullConvert(DbData.Rows(i).Item("USER_ID"))
            lbmData.MeasDay = Text.NullConvert(DbData.Rows(i).Item("MEAS_DAY"))
            lbmData.MeasTime = Text.NullConvert(DbData.Rows(i).Item("MEAS_TIME"))
            lbmData.SensorLotno = Text.NullConvert(DbData.Rows(i).Item("SENSOR_LOTNO"))
            lbmData.MeasTz = Text.NullConvert(DbData.Rows(i).Item("MEAS_TZ"))
            ' GLUCOSE is the only measurement column mapped to an Integer. MEAS_SEQ and BYOTO_ID
            ' stay strings in this model, unlike BYOTO_ID in the QC record.
            lbmData.Glucose = Text.NullConvertZero(DbData.Rows(i).Item("GLUCOSE"))
            lbmData.HostsendFlg = Text.NullConvert(DbData.Rows(i).Item("HOSTSEND_FLG"))
            lbmData.HlFlg = Text.NullConvert(DbData.Rows(i).Item("HL_FLG"))
            lbmData.Mark = Text.NullConvert(DbData.Rows(i).Item("MARK"))
            lbmData.CauseFlg = Text.NullConvert(DbData.Rows(i).Item("CAUSE_FLG"))

            ' データモデルをコレクションに追加
            DataUnregistRpt001s.Add(lbmData)
        Next

    End Sub
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As DataUnregistRpt001)
        ' Deletes one row by the record's full key. The sequences come from the Integer fields and
        ' are joined into the SQL as they are.
        Dim strSql As String = "DELETE FROM DATA_UNREGIST_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        strSql += " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSql += " AND DATA_SEQ =" & prmData.DataSeq & " "

        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' レコード数を返す
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReCordCount() As Integer
        ' DataUnregistRpt001s is only set by SetDataTable, so a Loadbyp call must come first or
        ' this call throws.
        Return Me.DataUnregistRpt001s.Count
    End Function
    ''' <summary>
    ''' レコードを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub deletebyp(ByVal prmTermId As String, ByVal prmGroupSeq As String)
        Dim strSql As String = "DELETE FROM DATA_UNREGIST_RPT_001 "
        strSql += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        ' A group string of "5x" becomes 5 through Val, and an empty string becomes 0, so the
        ' delete then removes every row of that group for the terminal.
        strSql += " AND GROUP_SEQ =" & CLng(Val(prmGroupSeq)) & " "

        DB.ExecuteSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' レコードを表すデータモデル
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DataUnregistRpt001

        ''' <summary>
        ''' TermId, GroupSeq and DataSeq form the key that delete uses. The measurement day and time
        ''' are separate string fields, and they are the sort keys of the whole-group load.
        ''' </summary>
        Public TermId As String      '端末ID
        Public GroupSeq As Integer      'グループシーケンス
        Public DataSeq As Integer      'データシーケンス
        Public SerialNo As String     '測定器シリアルNO
        Public MeasSeq As String     '測定回数
        Public ByotoId As String     '病棟ID
        Public OrderNo As String   'オーダNO
        Public OrderDate As String   'オーダ日
        Public PatientId As String   '患者管理CD

        Public UserId As String   'ログインID
        Public MeasDay As String     '測定器の測定日時
        Public MeasTime As String   '測定器の測定時間
        Public SensorLotno As String '測定のロット番号
        Public MeasTz As String     'タイムゾーン
        Public Glucose As Integer '血糖値
        Public HostsendFlg As String '送信フラグ

        '端末で入力
        Public HlFlg As String       'HLフラグ

        ''' <summary>
        ''' Mark and CauseFlg are copied from their columns as text, with no conversion beyond
        ''' Text.NullConvert.
        ''' </summary>
        Public Mark As String       '目印
        Public CauseFlg As String       '発生事由フラグ
    End Class

End Class
End Namespace
