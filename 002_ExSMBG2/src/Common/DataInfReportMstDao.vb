' Reads and maintains INF_REPORT_MASTER rows, each holding a report id, a name and a display flag.
' LoadbyReportID fills an in-memory list through SetRecord, and GetRecordCount reports on that
' list. The update and add methods write straight to the table through the DBCommonVer2 given to
' the constructor. Callers pass ids one lower than the stored REPORT_ID: LoadbyReportID,
' UpdateRecHistgramByTimezone and UpdateReportName all add one before querying.
' AddRecHistgramByTimezone stores its id unchanged.
Imports System.Windows
Imports ExSMBG2.Common
Imports LogLib
Imports LogLib.LogWriter

Namespace Common
''' <summary>
''' INF_REPORT_MASTERテーブルへのアクセス処理クラス
''' </summary>
''' <remarks></remarks>
Public Class DataInfReportMstDao : Inherits BaseDao
    Private Const CLASS_NAME As String = "DataInfReportMstDao"
    Private DataInfReportMasts As List(Of DataInfReportMst)
    Private DB As DBCommonVer2
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' レポートIDによるレコードの取得
    ''' </summary>
    ''' <param name="ReportID"></param>
    ''' <remarks></remarks>
    Public Sub LoadbyReportID(ByVal ReportID As String)
        Dim strSQL As String = ""
        strSQL = "SELECT * FROM INF_REPORT_MASTER"
        ' & binds more loosely than +, so CDbl(ReportID) + 1 is computed first. For example,
        ' ReportID "2" yields WHERE REPORT_ID = '3'. A non-numeric ReportID makes CDbl throw.
        strSQL += " WHERE REPORT_ID = '" & CDbl(ReportID) + 1 & "'"
        SetRecord(DB.GetDataTable(strSQL, False))
    End Sub

    ''' <summary>
    ''' レコード件数の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordCount() As Integer
        ' Only SetRecord creates the list, so LoadbyReportID must run before this is called.
        Return DataInfReportMasts.Count
    End Function

    ''' <summary>
    ''' レコードからの値の設定
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetRecord(ByVal DbData As DataTable)
        ' Each call replaces the list, so it reflects only the latest load. An empty result gives
        ' a count of zero.
        DataInfReportMasts = New List(Of DataInfReportMst)
        For Cnt As Integer = 0 To DbData.Rows.Count - 1
            Dim rec As New DataInfReportMst

            rec.ReportId = DbData.Rows(Cnt)("REPORT_ID")
            rec.ReportName = Text.NullConvert(DbData.Rows(Cnt)("REPORT_NAME"))
            rec.ReportDisp = Text.NullConvert(DbData.Rows(Cnt)("REPORT_DISP"))
            DataInfReportMasts.Add(rec)
        Next
    End Sub

    Public Sub UpdateRecHistgramByTimezone(ByVal ReportId As String, Optional ByVal ReportName As String = "", Optional ByVal ReportDisp As String = "")
        ' With nothing to set, the statement would read SET WHERE, so the method returns before
        ' opening a transaction.
        If ReportName = "" AndAlso ReportDisp = "" Then
            Return
        End If

        DB.BeginTransaction()
        Try
            Dim strwhere As String
            Dim strSQL As String = ""
            strwhere = ""

            strSQL = "UPDATE INF_REPORT_MASTER SET"
            ' Builds the SET list in strwhere, adding a comma only when both parts are present.
            ' For example, ReportName "A" with ReportDisp "1" gives REPORT_NAME = ... ,
            ' REPORT_DISP = ...
            If ReportName <> "" Then
                strwhere += "  REPORT_NAME   =  " & DB.GetEntryString(ReportName)
            End If
            If ReportDisp <> "" Then
                If strwhere <> "" Then
                    strwhere += "  , "
                End If
                strwhere += "  REPORT_DISP   =  " & DB.GetEntryString(ReportDisp)
            End If
            strSQL += strwhere

            strSQL += " WHERE REPORT_ID   = " & DB.GetEntryString(CDbl(ReportId) + 1)

            DB.ExecuteSQL(strSQL, False)
            DB.CommitTransaction()

        Catch ex As Exception
            ' A failure is logged, rolled back and reported through OutPutErr, but it is not
            ' rethrown, so the caller returns normally either way.
            LogWriter.WriteActionLog(OccuerdPointID.FILE_ERR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            DB.RollbackTransaction()
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
        End Try


    End Sub

    Public Sub AddRecHistgramByTimezone()

        DB.BeginTransaction()
        Try
            Dim DBRecHistgramByTimezone As New DataInfReportMst
            ' Stored as 7 with no offset, so LoadbyReportID finds this row when passed "6".
            DBRecHistgramByTimezone.ReportId = 7
            ' Reads the title from the running WPF application's resources, so Application.Current
            ' must exist when this runs.
            DBRecHistgramByTimezone.ReportName = Application.Current.Resources.Item("TitleHistGramByTimezoneReport")
            DBRecHistgramByTimezone.ReportDisp = "1"
            insert(DBRecHistgramByTimezone)
            DB.CommitTransaction()

        Catch ex As Exception
            LogWriter.WriteActionLog(OccuerdPointID.FILE_ERR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            DB.RollbackTransaction()
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
        End Try


    End Sub

    Private Sub insert(ByVal prmRec As DataInfReportMst)
        Dim strSQL As String
        strSQL = ""
        '項目追加========================================================================================
        strSQL = "INSERT INTO INF_REPORT_MASTER ("
        strSQL += "  REPORT_ID "
        strSQL += " ,REPORT_NAME "
        strSQL += " ,REPORT_DISP "
        strSQL += " ) VALUES ( "
        ' All three values are written as quoted text; ReportName alone has its single quotes
        ' doubled.
        strSQL += "'" & prmRec.ReportId & "'"
        strSQL += ",'" & Replace(prmRec.ReportName, "'", "''") & "'"
        strSQL += ",'" & prmRec.ReportDisp & "'"
        strSQL += " )  "

        DB.ExecuteSQL(strSQL, False)


    End Sub

    ''' <summary>
    ''' レポート名の更新
    ''' </summary>
    ''' <param name="ReportId"></param>
    ''' <param name="ReportName"></param>
    ''' <remarks></remarks>
    Public Sub UpdateReportName(ByVal ReportId As String, ByVal ReportName As String)
        Dim strSQL As String = ""
        ' Counts rows for the shifted id whose name differs from the new one. The UPDATE below
        ' runs only when that count is above zero, so an unchanged name or an unknown id writes
        ' nothing. No transaction or Try is used here, so exceptions reach the caller.
        strSQL = "SELECT COUNT(*) FROM INF_REPORT_MASTER"
        strSQL += " WHERE REPORT_ID = '" & CDbl(ReportId) + 1 & "'"
        strSQL += " AND REPORT_NAME <> '" & Replace(ReportName, "'", "''") & "'"

        Dim tbl As DataTable
        tbl = DB.GetDataTable(strSQL, False)
        If tbl.Rows.Count > 0 AndAlso tbl.Rows(0).Item(0) > 0 Then
            strSQL = "UPDATE INF_REPORT_MASTER SET"
            strSQL += "  REPORT_NAME = " & DB.GetEntryString(ReportName)
            strSQL += " WHERE REPORT_ID = " & DB.GetEntryString(CDbl(ReportId) + 1)

            DB.ExecuteSQL(strSQL, False)

        End If
    End Sub

    ''' <summary>
    ''' INF_REPORT_MASTER保持クラス
    ''' </summary>
    ''' <remarks></remarks>
	Public Class DataInfReportMst
		''' <summary>
		''' ReportId is a string. SetRecord fills it from REPORT_ID, and AddRecHistgramByTimezone
		''' fills it from the integer 7; both values are converted implicitly.
		''' </summary>
		Public ReportId As String
		Public ReportName As String
		Public ReportDisp As String
	End Class

End Class
End Namespace
