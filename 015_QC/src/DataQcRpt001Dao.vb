' Reads, counts and writes rows of DATA_QC_RPT_001, keyed by TERM_ID, GROUP_SEQ and DATA_SEQ,
' through the DBCommon connection held in _db. Loadbyp fetches the rows for one key, and
' SetDataTable converts them into DataQcRpt001 objects in the public DataQcRpt001s list. Regist
' then searches that list to choose between Update and Insert. GetMaxGroupSeqby gives the next
' GROUP_SEQ for this machine's TERM_ID. Each statement is built by string concatenation, with
' string values quoted through SqlStr and numeric fields written unquoted.
Option Explicit On

Imports QC.Common
Imports QC.QCCommon
Imports LogLib


''' <summary>
''' Data access for DATA_QC_RPT_001. Each instance opens its own connection when created, and it
''' stays open until Disconnect is called. Methods log their errors and do not rethrow them, except
''' Insert and Regist.
''' </summary>
Public Class DataQcRpt001Dao

    ' クラス名
    Private Const CLASS_NAME As String = "DataQcRpt001Dao"
    ''' <summary>
    ''' The table name is shared by every statement built in this class.
    ''' </summary>
    Private Const TableName As String = "DATA_QC_RPT_001"

#Region "フィールド"
    ''' <summary>
    ''' This stays Nothing until the first Loadbyp reaches SetDataTable, and each load replaces it
    ''' with a new list. Regist and ReCordCount read it, so calling them earlier raises
    ''' NullReferenceException, which Regist logs and rethrows.
    ''' </summary>
    Public DataQcRpt001s As List(Of DataQcRpt001)
#End Region

    'メンバー変数
    Private _db As DBCommon

    ''' <summary>
    ''' A connect failure is logged and swallowed, so construction still succeeds. If the DBCommon
    ''' constructor threw, _db stays Nothing and later calls fail with NullReferenceException.
    ''' </summary>
    Public Sub New()

        ' 初期処理
        _db = Nothing
        '初期化
        Try

            _db = Nothing

            'DB利用処理
            _db = New DBCommon()

            _db.Connect()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_Connect_Error,
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
            OutputLog(CLASS_NAME, _
                      "New", _
                      QCCommon.Log_Level.ERROR, _
                      ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Closes the connection opened in New.
    ''' </summary>
    Public Sub Disconnect()
        _db.Disconnect()
    End Sub

    'SQL文字列用に単一引用符を二重化
    Private Shared Function SqlStr(ByVal value As String) As String
        ' Nothing becomes an empty string, so the statement still gets an empty quoted literal.
        ' Each single quote is doubled, so A'B becomes A''B and stays inside the quoted literal.
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' prmTermId is quoted through SqlStr. The two sequence strings go through Val, which reads the
    ''' leading number and gives 0 for non-numeric text, so "12" and "12x" both query GROUP_SEQ = 12
    ''' and "" queries 0. Errors are logged and swallowed, and if the query throws, DataQcRpt001s
    ''' keeps its previous value.
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTermId As String, ByVal prmGroupSeq As String, ByVal prmDataSeq As String)
        Try

            Dim strSql As String = ""

            strSql = " SELECT * FROM " & TableName & " "
            strSql &= " WHERE TERM_ID ='" & SqlStr(prmTermId) & "' "
            strSql &= " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "
            strSql &= " AND DATA_SEQ =" & Val(prmDataSeq) & " "
            strSql &= " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

            '戻り値：DataTable
            _db.GetDataTable(strSql)

            ' SetDataTable replaces DataQcRpt001s with the rows of this result, and that list is
            ' what Regist later searches.
            SetDataTable(_db.GetDataTable(strSql))

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_Connect_Error,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            OutputLog(CLASS_NAME,
                      "Loadbyp",
                      QCCommon.Log_Level.ERROR,
                      ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Returns the highest GROUP_SEQ stored under this computer's name plus one, so a terminal with
    ''' rows up to 5 gets 6 and one with no rows gets 1. If the query or the conversion throws, the
    ''' increment is skipped, and 0 is returned after logging.
    ''' </summary>
    Public Function GetMaxGroupSeqby() As Long
        Dim Result As Long = 0
        Dim strSql As String = ""
        Dim dt As New DataTable
        Try
            strSql = " SELECT MAX(GROUP_SEQ) FROM " & TableName & " "
            ' Environment.MachineName goes into the literal as it is, so only rows written under
            ' this computer's name are counted.
            strSql &= " WHERE TERM_ID ='" & Environment.MachineName & "' "
            strSql &= " GROUP BY TERM_ID"

            '戻り値：DataTable
            dt = _db.GetDataTable(strSql)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Result = Text.NullConvertZero(dt.Rows(0).Item(0))
                End If

            End If

            Result = Result + 1

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_CMD_Exec_Error,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            OutputLog(CLASS_NAME,
                      "GetMaxGroupSeqby",
                      QCCommon.Log_Level.ERROR,
                      ex.Message)

        End Try


        Return Result

    End Function
#Region "保存処理"
    ''' <summary>
    ''' Decides between insert and update by searching the list from the last Loadbyp, not the
    ''' database. Load the same key first. Otherwise an existing row is treated as new and inserted
    ''' again. Errors from Insert and Update are logged here and then passed on to the caller.
    ''' </summary>
    Public Sub Regist(ByVal prmData As DataQcRpt001)
        Dim chk As Boolean
        Try
            ' Neither Insert nor Update changes DataQcRpt001s. Registering the same new key twice
            ' without calling Loadbyp in between therefore sends two inserts.
            chk = False
            'メンバーのデーターテーブルをキーを比較して存在するか判断
            For i As Integer = 0 To Me.DataQcRpt001s.Count - 1
                ' A match needs all three key fields to be equal, and the first match ends the
                ' search.
                If DataQcRpt001s(i).TermId = prmData.TermId And DataQcRpt001s(i).GroupSeq = prmData.GroupSeq And DataQcRpt001s(i).DataSeq = prmData.DataSeq Then
                    chk = True
                    Exit For
                End If
            Next
            'key一致したら更新
            If chk = True Then
                Update(prmData)
                ' Leaving here keeps a matched record from also being inserted.
                Exit Sub
            End If
            'key一致しなかったらインサート
            Insert(prmData)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_CMD_Exec_Error,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            OutputLog(CLASS_NAME,
                      "Regist",
                      QCCommon.Log_Level.ERROR,
                      ex.Message)
            ' A bare Throw passes the original exception and its stack trace on to the caller
            ' after logging.
            Throw

        End Try

    End Sub
#End Region

#Region "データセット"

    ''' <summary>
    ''' A new list is assigned before any row is read, so after a failure DataQcRpt001s holds only
    ''' the rows converted so far. That is none if DbData is Nothing, and the earlier rows if a
    ''' column is missing. The exception is logged and not rethrown.
    ''' </summary>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        Dim temp As DataQcRpt001
        Try

            Me.DataQcRpt001s = New List(Of DataQcRpt001)

            For ix As Integer = 0 To DbData.Rows.Count - 1

                temp = New DataQcRpt001()
                '照会IDに対応する項目を取得しレコードに保持
                temp.TermId = Text.NullConvert(DbData.Rows(ix).Item("TERM_ID"))
                ' GroupSeq, DataSeq and MeasValue are Integer fields, so their columns go through
                ' NullConvertZero, while string columns go through NullConvert.
                temp.GroupSeq = Text.NullConvertZero(DbData.Rows(ix).Item("GROUP_SEQ"))
                temp.DataSeq = Text.NullConvertZero(DbData.Rows(ix).Item("DATA_SEQ"))
                temp.SetByotoId = Text.NullConvert(DbData.Rows(ix).Item("SET_BYOTO_ID"))
                temp.SetTerm = Text.NullConvert(DbData.Rows(ix).Item("SET_TERM"))
                temp.StartDate = Text.NullConvert(DbData.Rows(ix).Item("START_DATE"))
                temp.EndDate = Text.NullConvert(DbData.Rows(ix).Item("END_DATE"))
                temp.SetMeter = Text.NullConvert(DbData.Rows(ix).Item("SET_METER"))
                temp.ByotoId = Text.NullConvert(DbData.Rows(ix).Item("BYOTO_ID"))
                temp.SerialNo = Text.NullConvert(DbData.Rows(ix).Item("SERIAL_NO"))
                temp.MeasUserid = Text.NullConvert(DbData.Rows(ix).Item("MEAS_USERID"))
                temp.MeasDay = Text.NullConvert(DbData.Rows(ix).Item("MEAS_DAY"))
                temp.MeasTime = Text.NullConvert(DbData.Rows(ix).Item("MEAS_TIME"))
                temp.MeasValue = Text.NullConvertZero(DbData.Rows(ix).Item("MEAS_VALUE"))
                temp.QcPass = Text.NullConvert(DbData.Rows(ix).Item("QC_PASS"))
                temp.ContMark = Text.NullConvert(DbData.Rows(ix).Item("CONT_MARK"))
                temp.TempErrMark = Text.NullConvert(DbData.Rows(ix).Item("TEMP_ERR_MARK"))
                temp.HlFlg = Text.NullConvert(DbData.Rows(ix).Item("HL_FLG"))
                temp.SensorLotno = Text.NullConvert(DbData.Rows(ix).Item("SENSOR_LOTNO"))
                temp.ReagentLotno = Text.NullConvert(DbData.Rows(ix).Item("REAGENT_LOTNO"))
                temp.QcMeasSeq = Text.NullConvert(DbData.Rows(ix).Item("QC_MEAS_SEQ"))
                temp.ReagentType = Text.NullConvert(DbData.Rows(ix).Item("REAGENT_TYPE"))
                temp.UpperLimit = Text.NullConvert(DbData.Rows(ix).Item("UPPER_LIMIT"))
                temp.LowerLimit = Text.NullConvert(DbData.Rows(ix).Item("LOWER_LIMIT"))
                temp.RegentExpryDate = Text.NullConvert(DbData.Rows(ix).Item("REGENT_EXPRY_DATE"))
                temp.SensorExpryDate = Text.NullConvert(DbData.Rows(ix).Item("SENSOR_EXPRY_DATE"))

                Me.DataQcRpt001s.Add(temp)

            Next
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DB_CMD_Exec_Error,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            OutputLog(CLASS_NAME, _
                      "SetDataTable", _
                      QCCommon.Log_Level.ERROR, _
                      ex.Message)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Public and without its own error handling, so exceptions reach the caller. Regist logs them
    ''' and passes them on.
    ''' </summary>
    Public Sub Insert(ByVal prmData As DataQcRpt001)

        Dim strSql As String

        ' The column list and the VALUES list both hold 26 entries in the same order, so adding or
        ' moving a column means changing both.
        strSql = "INSERT INTO " & TableName & " ("
        strSql &= "  TERM_ID  "
        strSql &= " ,GROUP_SEQ  "
        strSql &= " ,DATA_SEQ "
        strSql &= " ,SET_BYOTO_ID"
        strSql &= " ,SET_TERM"
        strSql &= " ,START_DATE"
        strSql &= " ,END_DATE"
        strSql &= " ,SET_METER"
        strSql &= " ,BYOTO_ID"
        strSql &= " ,SERIAL_NO"
        strSql &= " ,MEAS_USERID"
        strSql &= " ,MEAS_DAY"
        strSql &= " ,MEAS_TIME"
        strSql &= " ,MEAS_VALUE"
        strSql &= " ,QC_PASS"
        strSql &= " ,CONT_MARK"
        strSql &= " ,TEMP_ERR_MARK"
        strSql &= " ,HL_FLG"
        strSql &= " ,SENSOR_LOTNO"
        strSql &= " ,REAGENT_LOTNO"
        strSql &= " ,QC_MEAS_SEQ"
        strSql &= " ,REAGENT_TYPE"
        strSql &= " ,UPPER_LIMIT"
        strSql &= " ,LOWER_LIMIT"
        strSql &= " ,REGENT_EXPRY_DATE"
        strSql &= " ,SENSOR_EXPRY_DATE"
        strSql &= " ) "
        strSql &= " VALUES ("
        strSql &= " '" & SqlStr(prmData.TermId) & "'"
        ' Integer fields are written unquoted in default number form, so a GroupSeq of 3 becomes
        ' ", 3".
        strSql &= ", " & prmData.GroupSeq & ""
        strSql &= ", " & prmData.DataSeq & ""
        strSql &= ", '" & SqlStr(prmData.SetByotoId) & "'"
        strSql &= ", '" & SqlStr(prmData.SetTerm) & "'"
        strSql &= ", '" & SqlStr(prmData.StartDate) & "'"
        strSql &= ", '" & SqlStr(prmData.EndDate) & "'"
        strSql &= ", '" & SqlStr(prmData.SetMeter) & "'"
        strSql &= ", '" & SqlStr(prmData.ByotoId) & "'"
        strSql &= ", '" & SqlStr(prmData.SerialNo) & "'"
        ' MeasUserid goes through Text.ConvertStr instead of SqlStr, here and in Update, so its
        ' quoting depends on that helper.
        strSql &= ", '" & Text.ConvertStr(prmData.MeasUserid) & "'"
        strSql &= ", '" & SqlStr(prmData.MeasDay) & "'"
        strSql &= ", '" & SqlStr(prmData.MeasTime) & "'"
        strSql &= ", " & prmData.MeasValue & ""
        strSql &= ", '" & SqlStr(prmData.QcPass) & "'"
        strSql &= ", '" & SqlStr(prmData.ContMark) & "'"
        strSql &= ", '" & SqlStr(prmData.TempErrMark) & "'"
        strSql &= ", '" & SqlStr(prmData.HlFlg) & "'"
        strSql &= ", '" & SqlStr(prmData.SensorLotno) & "'"
        strSql &= ", '" & SqlStr(prmData.ReagentLotno) & "'"
        strSql &= ", '" & SqlStr(prmData.QcMeasSeq) & "'"
        strSql &= ", '" & SqlStr(prmData.ReagentType) & "'"
        strSql &= ", '" & SqlStr(prmData.UpperLimit) & "'"
        strSql &= ", '" & SqlStr(prmData.LowerLimit) & "'"
        strSql &= ", '" & SqlStr(prmData.RegentExpryDate) & "'"
        strSql &= ", '" & SqlStr(prmData.SensorExpryDate) & "'"
        strSql &= " ) "

        _db.ExecuteSQL(strSql)

    End Sub

    ''' <summary>
    ''' Writes every non-key column from prmData. The key fields appear only in the WHERE clause, so
    ''' this cannot change an existing row's key. There is no error handling, so exceptions go to
    ''' Regist.
    ''' </summary>
    Private Sub Update(ByVal prmData As DataQcRpt001)

        Dim strSql As String

        strSql = "UPDATE " & TableName & " SET"
        strSql &= " SET_BYOTO_ID ='" & SqlStr(prmData.SetByotoId) & "'"
        strSql &= " ,SET_TERM ='" & SqlStr(prmData.SetTerm) & "'"
        strSql &= " ,START_DATE ='" & SqlStr(prmData.StartDate) & "'"
        strSql &= " ,END_DATE ='" & SqlStr(prmData.EndDate) & "'"
        strSql &= " ,SET_METER ='" & SqlStr(prmData.SetMeter) & "'"
        strSql &= " ,BYOTO_ID ='" & SqlStr(prmData.ByotoId) & "'"
        strSql &= " ,SERIAL_NO ='" & SqlStr(prmData.SerialNo) & "'"
        strSql &= " ,MEAS_USERID ='" & Text.ConvertStr(prmData.MeasUserid) & "'"
        strSql &= " ,MEAS_DAY ='" & SqlStr(prmData.MeasDay) & "'"
        strSql &= " ,MEAS_TIME ='" & SqlStr(prmData.MeasTime) & "'"
        strSql &= " ,MEAS_VALUE =" & prmData.MeasValue & ""
        strSql &= " ,QC_PASS ='" & SqlStr(prmData.QcPass) & "'"
        strSql &= " ,CONT_MARK ='" & SqlStr(prmData.ContMark) & "'"
        strSql &= " ,TEMP_ERR_MARK ='" & SqlStr(prmData.TempErrMark) & "'"
        strSql &= " ,HL_FLG ='" & SqlStr(prmData.HlFlg) & "'"
        strSql &= " ,SENSOR_LOTNO ='" & SqlStr(prmData.SensorLotno) & "'"
        strSql &= " ,REAGENT_LOTNO ='" & SqlStr(prmData.ReagentLotno) & "'"
        strSql &= " ,QC_MEAS_SEQ ='" & SqlStr(prmData.QcMeasSeq) & "'"
        strSql &= " ,REAGENT_TYPE ='" & SqlStr(prmData.ReagentType) & "'"
        strSql &= " ,UPPER_LIMIT ='" & SqlStr(prmData.UpperLimit) & "'"
        strSql &= " ,LOWER_LIMIT ='" & SqlStr(prmData.LowerLimit) & "'"
        strSql &= " ,REGENT_EXPRY_DATE ='" & SqlStr(prmData.RegentExpryDate) & "'"
        strSql &= " ,SENSOR_EXPRY_DATE ='" & SqlStr(prmData.SensorExpryDate) & "'"
        strSql &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSql &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSql &= " AND DATA_SEQ =" & prmData.DataSeq & " "

        _db.ExecuteSQL(strSql)

    End Sub

    ''' <summary>
    ''' Removes the row whose three key values equal those of prmData, ignoring all other fields of
    ''' prmData. Exceptions are not caught here.
    ''' </summary>
    Private Sub delete(ByVal prmData As DataQcRpt001)

        Dim strSql As String

        strSql = "DELETE FROM " & TableName & " "
        strSql &= " WHERE TERM_ID ='" & SqlStr(prmData.TermId) & "' "
        strSql &= " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        strSql &= " AND DATA_SEQ =" & prmData.DataSeq & " "

        _db.ExecuteSQL(strSql)

    End Sub

    Public Function ReCordCount() As Integer
        ' Counts the list from the last Loadbyp, not the table, and raises NullReferenceException
        ' before any load.
        Return DataQcRpt001s.Count
    End Function

#Region "サブクラス"
    'テーブルカラムに応じて作成
    Public Class DataQcRpt001
        'フィールドの定義
        Public TermId As String
        ''' <summary>
        ''' GroupSeq, DataSeq and MeasValue are the only numeric fields. Insert, Update and delete
        ''' write them without quotes, so they must stay numeric types.
        ''' </summary>
        Public GroupSeq As Integer
        Public DataSeq As Integer
        Public SetByotoId As String
        Public SetTerm As String
        Public StartDate As String
        Public EndDate As String
        Public SetMeter As String
        Public ByotoId As String
        Public SerialNo As String
        Public MeasUserid As String
        Public MeasDay As String
        Public MeasTime As String
        Public MeasValue As Integer
        Public QcPass As String
        Public ContMark As String
        Public TempErrMark As String
        Public HlFlg As String
        Public SensorLotno As String
        Public ReagentLotno As String
        Public QcMeasSeq As String
        Public ReagentType As String
        Public UpperLimit As String
        Public LowerLimit As String
        Public RegentExpryDate As String
        Public SensorExpryDate As String

    End Class
#End Region
End Class
