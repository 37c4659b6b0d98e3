' Reads and writes rows of DATA_POCT_RPT_001, and this class identifies each row by the three
' columns TERM_ID, GROUP_SEQ and DATA_SEQ. Loadbyp selects the rows matching one key, and
' SetDataTable turns them into DataPoctRpt001 objects held in the public DataPoctRpt001s list.
' Regist then searches that list to choose between an UPDATE and an INSERT, so a Loadbyp for the
' same key has to come first. Unless a caller sets the list, it is Nothing before any load, and
' Regist and ReCordCount then throw NullReferenceException. All SQL is built as text: string
' values are quoted with doubled single quotes, and the two numeric keys pass through ToSqlNumber.
Namespace Common
Public Class DataPoctRpt001Dao
    Inherits POCTMng.Common.BaseDao

#Region "テーブル名の定義"

    Private Const TableName As String = "DATA_POCT_RPT_001"

#End Region

    ''' <summary>
    ''' One table row held as public string fields, including the numeric keys GroupSeq and DataSeq;
    ''' Insert and Update turn those two keys back into numbers with ToSqlNumber.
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
    ''' Within this class only SetDataTable assigns the list, and it replaces the whole list on
    ''' every Loadbyp; Regist and ReCordCount read it.
    ''' </summary>
    Public DataPoctRpt001s As List(Of DataPoctRpt001)

    Sub New()
    End Sub


    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String, prmDataSeq As String)
        Dim strSQL As String = ""

        '条件付き読込
        strSQL = " SELECT * FROM DATA_POCT_RPT_001 "
        ' Doubling each single quote keeps the value inside the literal, so a'b becomes 'a''b'.
        ' The two numeric keys go in unquoted after ToSqlNumber, which throws for text such as an
        ' empty string, so a bad key fails before any query runs.
        strSQL += " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        strSQL += " AND GROUP_SEQ =" & ToSqlNumber(prmGroupSeq) & " "
        strSQL += " AND DATA_SEQ =" & ToSqlNumber(prmDataSeq) & " "

        ' The WHERE clause fixes all three key columns, so this ordering only matters among rows
        ' that share the same key.
        strSQL += " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

        My.Application.DB.GetDataTable(strSQL)

        ' SetDataTable discards the previous list, so afterwards DataPoctRpt001s holds only the
        ' rows for this key, and an empty result leaves an empty list rather than Nothing.
        SetDataTable(My.Application.DB.GetDataTable(strSQL))

    End Sub

    '該当端末内の最大group_seqを返す
    Public Function GetMaxGroupSeqby() As Long
        Dim dt As DataTable

        Dim strSQL As String = ""
        Dim seq As Long = 0

        dt = New DataTable()

        ' The filter uses this computer's System.Environment.MachineName, not a terminal passed in
        ' by the caller. Because of GROUP BY, a terminal with no rows yields no result row instead
        ' of one NULL row, so the Rows.Count check leaves seq at 0.
        strSQL = " SELECT MAX(GROUP_SEQ) FROM DATA_POCT_RPT_001 "
        strSQL += " WHERE TERM_ID ='" & System.Environment.MachineName & "' "
        strSQL += " GROUP BY TERM_ID"

        dt = My.Application.DB.GetDataTable(strSQL)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                seq = Text.NullConvertZero(dt.Rows(0).Item(0))
            End If
        End If

        ' The result is one above the stored maximum, which is the next group number: a maximum of
        ' 7 returns 8, and a terminal with no rows returns 1.
        seq = seq + 1

        Return seq
    End Function

    Public Sub Regist(prmData As DataPoctRpt001)
        Dim bolistExist As Boolean = False

        ' Searches only the list from the last Loadbyp, so a row that exists in the table but was
        ' not loaded still goes to Insert.
        For i As Integer = 0 To DataPoctRpt001s.Count - 1

            ' Keys are compared as exact strings, so a loaded GroupSeq of "7" does not match a
            ' prmData.GroupSeq of "07", and the record goes to Insert instead of Update. And
            ' evaluates all three comparisons, with no short-circuit.
            If DataPoctRpt001s.Item(i).TermId = prmData.TermId And DataPoctRpt001s.Item(i).GroupSeq = prmData.GroupSeq And DataPoctRpt001s.Item(i).DataSeq = prmData.DataSeq Then
                'データ存在
                bolistExist = True
                ' Stops at the first match, because only whether a match exists matters, not where
                ' it is.
                Exit For
            End If
        Next

        If bolistExist = True Then
            '更新処理
            Update(prmData)
        Else
            '新規処理
            Insert(prmData)
        End If
    End Sub

    Private Sub SetDataTable(DbData As DataTable)
        Dim record As DataPoctRpt001

        ' Creates a new list on each call, so earlier contents are dropped rather than merged.
        DataPoctRpt001s = New List(Of DataPoctRpt001)()

        For i = 0 To DbData.Rows.Count - 1

            record = New DataPoctRpt001()
            record.TermId = Text.NullConvert(DbData.Rows(i)("TERM_ID"))
            ' The two key columns go through Text.NullConvertZero and every other column goes
            ' through Text.NullConvert, and the result is stored as a string that Regist later
            ' compares with caller-supplied keys.
            record.GroupSeq = Text.NullConvertZero(DbData.Rows(i)("GROUP_SEQ"))
            record.DataSeq = Text.NullConvertZero(DbData.Rows(i)("DATA_SEQ"))
            record.SerialNo = Text.NullConvert(DbData.Rows(i)("SERIAL_NO"))
            record.MeasSeq = Text.NullConvert(DbData.Rows(i)("MEAS_SEQ"))
            record.PatientId = Text.NullConvert(DbData.Rows(i)("PATIENT_ID"))
            record.MeasDay = Text.NullConvert(DbData.Rows(i)("MEAS_DAY"))
            record.MeasTime = Text.NullConvert(DbData.Rows(i)("MEAS_TIME"))
            record.SaveTz = Text.NullConvert(DbData.Rows(i)("SAVE_TZ"))
            record.Glucose = Text.NullConvert(DbData.Rows(i)("GLUCOSE"))
            record.HostsendFlg = Text.NullConvert(DbData.Rows(i)("HOSTSEND_FLG"))
            record.HlFlg = Text.NullConvert(DbData.Rows(i)("HL_FLG"))
            record.Mark = Text.NullConvert(DbData.Rows(i)("MARK"))
            record.CauseFlg = Text.NullConvert(DbData.Rows(i)("CAUSE_FLG"))
            record.MeasUserid = Text.NullConvert(DbData.Rows(i)("MEAS_USERID"))
            record.SensorLotno = Text.NullConvert(DbData.Rows(i)("SENSOR_LOTNO"))
            record.SendTargetFlg = Text.NullConvert(DbData.Rows(i)("SEND_TARGET_FLG"))

            Me.DataPoctRpt001s.Add(record)
        Next

    End Sub

    Public Sub Insert(prmData As DataPoctRpt001)
        ' The column list and the VALUES list have to stay in the same order and count, seventeen
        ' each, so a new column must be added in both places. This method is Public, so a caller
        ' can reach it directly without Regist's existence check.
        Dim strSQL As String = "INSERT INTO DATA_POCT_RPT_001 ("

        strSQL += "  TERM_ID  "
        strSQL += " ,GROUP_SEQ  "
        strSQL += " ,DATA_SEQ "
        strSQL += " ,SERIAL_NO "
        strSQL += " ,MEAS_SEQ "
        strSQL += " ,PATIENT_ID "
        strSQL += " ,MEAS_DAY "
        strSQL += " ,MEAS_TIME "
        strSQL += " ,SAVE_TZ "
        strSQL += " ,GLUCOSE "
        strSQL += " ,HOSTSEND_FLG "
        strSQL += " ,HL_FLG "
        strSQL += " ,MARK "
        strSQL += " ,CAUSE_FLG "
        strSQL += " ,MEAS_USERID "
        strSQL += " ,SENSOR_LOTNO "
        strSQL += " ,SEND_TARGET_FLG "
        strSQL += " ) "
        strSQL += " VALUES ("
        strSQL += " '" & Replace(prmData.TermId, "'", "''") & "'"
        ' GroupSeq and DataSeq are written unquoted as numbers, and every other value is a quoted
        ' string literal.
        strSQL += ", " & ToSqlNumber(prmData.GroupSeq) & ""
        strSQL += ", " & ToSqlNumber(prmData.DataSeq) & ""
        strSQL += ", '" & Replace(prmData.SerialNo, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.MeasSeq, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.PatientId, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.MeasDay, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.MeasTime, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.SaveTz, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.Glucose, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.HostsendFlg, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.HlFlg, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.Mark, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.CauseFlg, "'", "''") & "'"
        ' MeasUserid goes through Text.ConvertStr instead of the quote-doubling Replace used for
        ' the other columns, and Update handles it the same way.
        strSQL += ", '" & Text.ConvertStr(prmData.MeasUserid) & "'"
        strSQL += ", '" & Replace(prmData.SensorLotno, "'", "''") & "'"
        strSQL += ", '" & Replace(prmData.SendTargetFlg, "'", "''") & "'"

        strSQL += " ) "

        '登録実行
        My.Application.DB.ExecuteSQL(strSQL)
    End Sub

    Private Sub Update(prmData As DataPoctRpt001)
        ' Rewrites every non-key column from prmData, so a field left empty in prmData is written
        ' as an empty string rather than skipped.
        Dim strSQL As String = "UPDATE DATA_POCT_RPT_001 SET"

        strSQL += "  SERIAL_NO ='" & Replace(prmData.SerialNo, "'", "''") & "'"
        strSQL += " ,MEAS_SEQ ='" & Replace(prmData.MeasSeq, "'", "''") & "'"
        strSQL += " ,PATIENT_ID ='" & Replace(prmData.PatientId, "'", "''") & "'"
        strSQL += " ,MEAS_DAY ='" & Replace(prmData.MeasDay, "'", "''") & "'"
        strSQL += " ,MEAS_TIME ='" & Replace(prmData.MeasTime, "'", "''") & "'"
        strSQL += " ,SAVE_TZ ='" & Replace(prmData.SaveTz, "'", "''") & "'"
        strSQL += " ,GLUCOSE ='" & Replace(prmData.Glucose, "'", "''") & "'"
        strSQL += " ,HOSTSEND_FLG ='" & Replace(prmData.HostsendFlg, "'", "''") & "'"
        strSQL += " ,HL_FLG ='" & Replace(prmData.HlFlg, "'", "''") & "'"
        strSQL += " ,MARK ='" & Replace(prmData.Mark, "'", "''") & "'"
        strSQL += " ,CAUSE_FLG ='" & Replace(prmData.CauseFlg, "'", "''") & "'"
        strSQL += " ,MEAS_USERID ='" & Text.ConvertStr(prmData.MeasUserid) & "'"
        strSQL += " ,SENSOR_LOTNO ='" & Replace(prmData.SensorLotno, "'", "''") & "'"
        strSQL += " ,SEND_TARGET_FLG ='" & Replace(prmData.SendTargetFlg, "'", "''") & "'"

        ' The three key columns select the row and are never changed here; if no row matches, the
        ' UPDATE changes nothing.
        strSQL += " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        strSQL += " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
        strSQL += " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "
        My.Application.DB.ExecuteSQL(strSQL)
    End Sub


    Private Sub delete(prmData As DataPoctRpt001)
        Dim strSQL As String = "DELETE FROM DATA_POCT_RPT_001 "

        ' Uses the same three-column key as Update, so one call removes every row with this key.
        strSQL += " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        strSQL += " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
        strSQL += " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "

        My.Application.DB.ExecuteSQL(strSQL)
    End Sub

    Private Shared Function ToSqlNumber(prmValue As String) As String
        ' Parses with NumberStyles.Float under InvariantCulture and prints the value back the same
        ' way, so the output has only a sign, digits and a period on any machine culture. For
        ' example, " 12 " gives "12", "1.50" gives "1.50" and "1e2" gives "100". A thousands
        ' separator such as "1,000" or an empty string throws FormatException, and Nothing throws
        ' ArgumentNullException.
        Return Global.System.Decimal.Parse(prmValue, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture).ToString(Global.System.Globalization.CultureInfo.InvariantCulture)
    End Function


    Public Function ReCordCount() As Integer
        ' Returns the number of rows from the last Loadbyp, not a count of the table, and throws
        ' while DataPoctRpt001s is Nothing.
        Return DataPoctRpt001s.Count
    End Function

End Class
End Namespace
