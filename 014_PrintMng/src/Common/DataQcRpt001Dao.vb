' Reads, numbers and deletes quality-control measurement rows of DATA_QC_RPT_001, and turns their
' coded flags into report labels. Integer code constants are paired with label strings for the QC
' result, control mark, temperature error, reagent type and high/low flag. The shared name
' functions map a code to the text to print. Loadbyp selects one group for a term id, SetDataTable
' rebuilds DataQcRpt001s from the result, and ReCordCount reads its size. GetMaxGroupSeqby gives
' the next group number for this machine, while delete and deletebyp remove one record or a whole
' group.
Namespace Common
''' <summary>
''' DATA_QC_RPT_001アクセスクラス
''' </summary>
Public Class DataQcRpt001Dao : Inherits BaseDao
    Private Const TableName As String = "DATA_QC_RPT_001"

    ''' <summary>
    ''' QC result codes. For -1, GetQCPassName returns an empty string rather than
    ''' QC_PASS_KBN_NONE_STRING.
    ''' </summary>
    Public Const QC_PASS_KBN_NONE As Integer = -1
    Public Const QC_PASS_KBN_PASS As Integer = 0
    Public Const QC_PASS_KBN_NG As Integer = 1
    Public Const QC_PASS_KBN_NONE_STRING As String = "-"
    Public Const QC_PASS_KBN_PASS_STRING As String = "G"
    Public Const QC_PASS_KBN_NG_STRING As String = "NG"

    ''' <summary>
    ''' Control mark codes. In GetContMarkName, 0 prints as R, while 1 and -1 both print as nothing.
    ''' </summary>
    Public Const CONT_MARK_NONE As Integer = -1
    Public Const CONT_MARK_GLUCOSE As Integer = 0
    Public Const CONT_MARK_CONTROL As Integer = 1
    Public Const CONT_MARK_NONE_STRING As String = "-"
    Public Const CONT_MARK_GLUCOSE_STRING As String = "R"
    Public Const CONT_MARK_CONTROL_STRING As String = "CONT"

    ''' <summary>
    ''' Temperature error mark codes; only code 1 produces a visible mark.
    ''' </summary>
    Public Const TEMP_ERR_MARK_NO As Integer = 0
    Public Const TEMP_ERR_MARK_ERR As Integer = 1
    Public Const TEMP_ERR_MARK_NO_STRING As String = "-"
    Public Const TEMP_ERR_MARK_ERR_STRING As String = "○"

    ''' <summary>
    ''' Reagent type codes run from -1 to 3. Both -1 and 0 map to an empty label in
    ''' GetReagentTypeName.
    ''' </summary>
    Public Const REAGENT_TYPE_ERR As Integer = -1
    Public Const REAGENT_TYPE_NONE As Integer = 0
    Public Const REAGENT_TYPE_LOW As Integer = 1
    Public Const REAGENT_TYPE_NORMAL As Integer = 2
    Public Const REAGENT_TYPE_HIGH As Integer = 3
    Public Const REAGENT_TYPE_NONE_STRING As String = "Not Specified"
    Public Const REAGENT_TYPE_LOW_STRING As String = "Low"
    Public Const REAGENT_TYPE_NORMAL_STRING As String = "Normal"
    Public Const REAGENT_TYPE_HIGH_STRING As String = "High"
    Public Const REAGENT_TYPE_ERR_STRING As String = "-"

    ''' <summary>
    ''' High/low flag codes. Codes 1 and 2 print as Hi and Lo, 3 prints as N/A, and 0 or -1 print as
    ''' an empty string.
    ''' </summary>
    Public Const HI_LOW_FLG_ERR As Integer = -1
    Public Const HI_LOW_FLG_NONE As Integer = 0
    Public Const HI_LOW_FLG_HIGH As Integer = 1
    Public Const HI_LOW_FLG_LOW As Integer = 2
    Public Const HI_LOW_FLG_NA As Integer = 3
    Public Const HI_LOW_FLG_NONE_STRING As String = "Normal"
    Public Const HI_LOW_FLG_HIGH_STRING As String = "Hi"
    Public Const HI_LOW_FLG_LOW_STRING As String = "Lo"
    Public Const HI_LOW_FLG_NA_STRING As String = "N/A"
    Public Const HI_LOW_FLG_ERR_STRING As String = "-"

    ''' <summary>
    ''' One measurement row. GroupSeq, DataSeq and MeasValue are Integers here, while the coded
    ''' flags QcPass, ContMark, TempErrMark, HlFlg and ReagentType are kept as strings.
    ''' </summary>
    Public Class DataQcRpt001
        Public TermId As String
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

    ''' <summary>
    ''' Nothing until Loadbyp first runs; each load replaces it.
    ''' </summary>
    Public DataQcRpt001s As List(Of DataQcRpt001)

    ''' <summary>
    ''' Code 1 returns the error mark. Code 0 and any unlisted code return an empty string, so
    ''' TEMP_ERR_MARK_NO_STRING is not produced here.
    ''' </summary>
    Public Shared Function GetTempErrMarkName(nTempErrMark As Integer) As String

        Select Case nTempErrMark
            Case TEMP_ERR_MARK_NO
                Return ""
            Case TEMP_ERR_MARK_ERR
                Return TEMP_ERR_MARK_ERR_STRING
            Case Else

        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Maps 1, 2 and 3 to their labels. Code 0, -1 and any other value give an empty string; for
    ''' example, 4 returns "".
    ''' </summary>
    Public Shared Function GetHiLoFlgName(nHiLoFlg As Integer) As String

        Select Case nHiLoFlg
            Case HI_LOW_FLG_NONE
                Return ""
            Case HI_LOW_FLG_HIGH
                Return HI_LOW_FLG_HIGH_STRING
            Case HI_LOW_FLG_LOW
                Return HI_LOW_FLG_LOW_STRING
            Case HI_LOW_FLG_NA
                Return HI_LOW_FLG_NA_STRING
            Case Else

        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Code 0 gives G and 1 gives NG; -1 and every other value give an empty string.
    ''' </summary>
    Public Shared Function GetQCPassName(nQcPassKbn As Integer) As String

        Select Case nQcPassKbn
            Case QC_PASS_KBN_PASS
                Return QC_PASS_KBN_PASS_STRING
            Case QC_PASS_KBN_NG
                Return QC_PASS_KBN_NG_STRING
            Case Else

        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Only code 0 produces a label (R). Code 1 returns empty, so this function never returns the
    ''' CONT label.
    ''' </summary>
    Public Shared Function GetContMarkName(nContMarkKbn As Integer) As String

        Select Case nContMarkKbn
            Case CONT_MARK_GLUCOSE
                Return CONT_MARK_GLUCOSE_STRING
            Case CONT_MARK_CONTROL
                Return ""
            Case Else

        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Codes 1, 2 and 3 give Low, Normal and High; 0, -1 and any other value give an empty string.
    ''' </summary>
    Public Shared Function GetReagentTypeName(nReagentType As Integer) As String

        Select Case nReagentType
            Case REAGENT_TYPE_NONE
                Return ""
            Case REAGENT_TYPE_LOW
                Return REAGENT_TYPE_LOW_STRING
            Case REAGENT_TYPE_NORMAL
                Return REAGENT_TYPE_NORMAL_STRING
            Case REAGENT_TYPE_HIGH
                Return REAGENT_TYPE_HIGH_STRING
            Case Else

        End Select

        Return ""
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' SELECT文実行し、DataQcRpt001Daoメンバにデータを保持する
    ''' </summary>
    Public Sub Loadbyp(prmTermId As String, prmGroupSeq As String)
        Dim sql As String = ""
        sql = " SELECT * FROM DATA_QC_RPT_001 "
        ' Single quotes in the term id are doubled following SQL literal rules. Val turns the
        ' group text into a number, or 0 if the text does not start with digits.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        ' Rows come back in data sequence order within the group, and DataQcRpt001s keeps that
        ' order.
        sql = sql & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"
        DB.GetDataTable(sql)
        SetDataTable(DB.GetDataTable(sql))

    End Sub

    Public Function GetMaxGroupSeqby() As Long
        Dim seq As Long = 0
        Dim sql As String = ""
        Dim dt As New DataTable

        ' Counts only this machine's TERM_ID. With no rows there is no grouped result, so seq
        ' stays 0 and 1 is returned; an existing maximum of 7 gives 8.
        sql = " SELECT MAX(GROUP_SEQ) FROM DATA_QC_RPT_001 "
        sql = sql & " WHERE TERM_ID ='" & Environment.MachineName & "' "
        sql = sql & " GROUP BY TERM_ID"

        dt = DB.GetDataTable(sql)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                seq = Text.NullConvertZero(dt.Rows(0)(0))
            End If

        End If

        seq += 1

        Return seq
    End Function

    ''' <summary>
    ''' データセットされたテーブルをメンバ変数(DataQcRpt001s)へ保持する
    ''' </summary>
    Private Sub SetDataTable(DbData As DataTable)
        ' A fresh list on each call discards the previous load, and an empty result leaves an
        ' empty list.
        DataQcRpt001s = New List(Of DataQcRpt001)
        Dim intI As Integer
        For intI = 0 To DbData.Rows.Count - 1
            Dim data As New DataQcRpt001
            data.TermId = Text.NullConvert(DbData.Rows(intI).Item("TERM_ID"))
            ' GroupSeq, DataSeq and MeasValue go through NullConvertZero and are stored as
            ' Integers; the other columns go through NullConvert into strings.
            data.GroupSeq = Text.NullConvertZero(DbData.Rows(intI).Item("GROUP_SEQ"))
            data.DataSeq = Text.NullConvertZero(DbData.Rows(intI).Item("DATA_SEQ"))
            data.SetByotoId = Text.NullConvert(DbData.Rows(intI).Item("SET_BYOTO_ID"))
            data.SetTerm = Text.NullConvert(DbData.Rows(intI).Item("SET_TERM"))
            data.StartDate = Text.NullConvert(DbData.Rows(intI).Item("START_DATE"))
            data.EndDate = Text.NullConvert(DbData.Rows(intI).Item("END_DATE"))
            data.SetMeter = Text.NullConvert(DbData.Rows(intI).Item("SET_METER"))
            data.ByotoId = Text.NullConvert(DbData.Rows(intI).Item("BYOTO_ID"))
            data.SerialNo = Text.NullConvert(DbData.Rows(intI).Item("SERIAL_NO"))
            data.MeasUserid = Text.NullConvert(DbData.Rows(intI).Item("MEAS_USERID"))
            data.MeasDay = Text.NullConvert(DbData.Rows(intI).Item("MEAS_DAY"))
            data.MeasTime = Text.NullConvert(DbData.Rows(intI).Item("MEAS_TIME"))
            data.MeasValue = Text.NullConvertZero(DbData.Rows(intI).Item("MEAS_VALUE"))
            data.QcPass = Text.NullConvert(DbData.Rows(intI).Item("QC_PASS"))
            data.ContMark = Text.NullConvert(DbData.Rows(intI).Item("CONT_MARK"))
            data.TempErrMark = Text.NullConvert(DbData.Rows(intI).Item("TEMP_ERR_MARK"))
            data.HlFlg = Text.NullConvert(DbData.Rows(intI).Item("HL_FLG"))
            data.SensorLotno = Text.NullConvert(DbData.Rows(intI).Item("SENSOR_LOTNO"))
            data.ReagentLotno = Text.NullConvert(DbData.Rows(intI).Item("REAGENT_LOTNO"))
            data.QcMeasSeq = Text.NullConvert(DbData.Rows(intI).Item("QC_MEAS_SEQ"))
            data.ReagentType = Text.NullConvert(DbData.Rows(intI).Item("REAGENT_TYPE"))
            data.UpperLimit = Text.NullConvert(DbData.Rows(intI).Item("UPPER_LIMIT"))
            data.LowerLimit = Text.NullConvert(DbData.Rows(intI).Item("LOWER_LIMIT"))
            data.RegentExpryDate = Text.NullConvert(DbData.Rows(intI).Item("REGENT_EXPRY_DATE"))
            data.SensorExpryDate = Text.NullConvert(DbData.Rows(intI).Item("SENSOR_EXPRY_DATE"))

            DataQcRpt001s.Add(data)

        Next
    End Sub

    ''' <summary>
    ''' DataQcRpt001関連レコードを削除する
    ''' </summary>
    Public Sub delete(prmData As DataQcRpt001)

        Dim sql As String
        sql = "DELETE FROM DATA_QC_RPT_001 "

        ' GroupSeq and DataSeq are already Integers, so they are concatenated without Val. All
        ' three keys together select a single record.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & prmData.GroupSeq & " "
        sql = sql & " AND DATA_SEQ =" & prmData.DataSeq & " "

        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' DataQcRpt001関連レコードを削除する
    ''' </summary>
    Public Sub deletebyp(prmTermId As String, prmGroupSeq As String)

        Dim sql As String
        sql = "DELETE FROM DATA_QC_RPT_001 "

        ' Removes every data sequence of the group for the given term id.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
        sql = sql & " AND GROUP_SEQ =" & Val(prmGroupSeq) & " "

        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' 読込んだレコードの件数を取得する
    ''' </summary>
    ''' <returns>読込んだレコードの件数</returns>
    Public Function ReCordCount() As Integer
        ' Call only after Loadbyp. Before the first load the list is Nothing, and Count raises a
        ' NullReferenceException.
        Return DataQcRpt001s.Count
    End Function
End Class
End Namespace
