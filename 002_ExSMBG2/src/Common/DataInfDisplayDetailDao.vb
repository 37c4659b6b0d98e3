' Creates and extends INF_DISPLAY_DETAIL, a table of one-character display switches with one row
' per TERM_ID. CreateTable lays down the base columns in TEXT(n) syntax. addColumnForCause adds
' two more columns and can rewrite its statement for SQL Server. AddTextColumn and
' AddTextColumnSqlServer each add a caller-named column, one per dialect. Every statement names
' the table literally rather than through _TableName, so a rename means editing each string.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataInfDisplayDetailDao
        Inherits BaseDao
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            sql = "CREATE TABLE INF_DISPLAY_DETAIL (" _
                & "   TERM_ID       TEXT(30)  " _
                & "  ,LB_STATRSULT  TEXT(1)  " _
                & "  ,LB_MEASTIME   TEXT(1)  " _
                & "  ,TG_GRAPHLINE  TEXT(1)  " _
                & "  ,TG_TRENDLINE  TEXT(1)  " _
                & "  ,TG_AVELINE    TEXT(1)  " _
                & "  ,TG_MONTHMOVING_AVELINE  TEXT(1)  " _
                & "  ,TG_WEEKMOVING_AVELINE  TEXT(1)  " _
                & "  ,DTG_GRAPHLINE  TEXT(1)  " _
                & "  ,DTG_GRAPHCURVES  TEXT(1)  " _
                & "  ,DTG_GRAPHCURVEB  TEXT(1)  " _
                & "  ,DTG_AVGSD_SPLINE  TEXT(1)  " _
                & "  ,DTG_SPLINE  TEXT(1)  " _
                & "  ,DTG_SDRENGE  TEXT(1)  " _
                & "  ,HG_BEFOREMEAL_AFTER_MEAL  TEXT(1)  " _
                & "  ,WTG_SDRENGE  TEXT(1)  " _
                & "  ,PC_BEFEREMEAL_AFTERMEAL  TEXT(1) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub
        Public Sub addColumnForCause(Optional ByVal isSqlServer As Boolean = False)
            Dim sql As String
            sql = ""

            sql = "ALTER TABLE INF_DISPLAY_DETAIL ADD COLUMN " _
                    & "   LB_CAUSE_ICON TEXT(1)  " _
                    & "  ,TT_CAUSE_ICON  TEXT(1)  "

            ' A plain, case-sensitive substring replace turns "ADD COLUMN LB_CAUSE_ICON TEXT(1),
            ' TT_CAUSE_ICON TEXT(1)" into "ADD LB_CAUSE_ICON nvarchar(1), TT_CAUSE_ICON
            ' nvarchar(1)". It would also alter any column name that contains COLUMN or TEXT.
            If (isSqlServer) Then
                sql = sql.Replace("COLUMN", "")
                sql = sql.Replace("TEXT", "nvarchar")
            End If

            DB.ExecuteSQL(sql, False)

        End Sub

        ''' <summary>
        ''' テキスト項目追加
        ''' </summary>
        Public Sub AddTextColumnSqlServer(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            Dim sql As String
            sql = ""

            ' The name is inserted unquoted and the length becomes its decimal text, so
            ' ("NOTE_FLG", 2) yields "ADD  NOTE_FLG nvarchar(2)". The name must already be a valid
            ' identifier.
            sql = "ALTER TABLE INF_DISPLAY_DETAIL ADD " & " " & prmColumnName & " nvarchar(" & prmColumnLength & ")"

            DB.ExecuteSQL(sql, False)

        End Sub
        ''' <summary>
        ''' テキスト項目追加
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            Dim sql As String
            sql = ""

            ' Same shape as the SQL Server variant but with ADD COLUMN and TEXT(n), the form the
            ' default dialect expects.
            sql = "ALTER TABLE INF_DISPLAY_DETAIL ADD COLUMN " & " " & prmColumnName & " TEXT(" & prmColumnLength & ")"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
