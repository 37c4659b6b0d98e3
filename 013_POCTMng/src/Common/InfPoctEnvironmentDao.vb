' Holds per-terminal settings from INF_POCT_ENVIRONMENT, keyed by TERM_ID, with the default and
' allowed flag values exposed as public string constants. Loadbyp queries one terminal's rows, and
' SetDataTable rebuilds DataInfPoctEnvs from them. Regist then searches that list to choose Update
' or Insert, so Loadbyp must run before Regist. InitRegist inserts a default row for the current
' machine, and UpdateInitApprovalSetting fills empty approval settings across the whole table. All
' SQL goes through the shared My.Application.DB connection, with single quotes doubled in values.
Namespace Common
Public Class InfPoctEnvironmentDao
    Inherits BaseDao

    Private Const TableName As String = "INF_POCT_ENVIRONMENT"

    '自動印字区分デフォルト値
    Public Const DEF_AUTO_PRINT_FLG As String = "0"

    '自動測定器書き込み区分デフォルト値
    Public Const DEF_AUTO_METER_WRITE_FLG As String = "1"

    'データ読込みモードデフォルト値
    Public Const DEF_DATA_READ_MODE As String = "0"

    '承認設定 デフォルト値
    Public Const DEF_APPROVAL_SETTING As String = "111111"

    '自動測定器書き込み区分 = OFF
    Public Const AUTO_METER_WRITE_FLG_OFF As String = "0"
    '自動測定器書き込み区分 = ON
    Public Const AUTO_METER_WRITE_FLG_ON As String = "1"

    'データ読込みモード = 血糖・QC
    Public Const DATA_READ_MODE_GLUCOSE_QC As String = "0"
    'データ読込みモード = 血糖のみ
    Public Const DATA_READ_MODE_GLUCOSE_ONLY As String = "1"
    'データ読込みモード = QCのみ
    Public Const DATA_READ_MODE_QC_ONLY As String = "2"

    ''' <summary>
    ''' One table row, with every column held as a string.
    ''' </summary>
    Public Class DataInfPoctEnv
        Public TermId As String
        Public AutoPrintFlg As String
        Public AutoMeterWriteFlg As String
        Public DataReadMode As String
        Public ApprovalSetting As String
    End Class
    Public DataInfPoctEnvs As List(Of DataInfPoctEnv)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="dba"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dba As DBCommon)
        ' Assigns the given connection to the application-wide My.Application.DB, which every DAO
        ' in these files reads. This affects all later queries, not just this instance.
        My.Application.DB = dba
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Loadbyp(ByVal prmTermId As String)

        Dim sql As String = ""

        sql = " SELECT * FROM INF_POCT_ENVIRONMENT "
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "

        My.Application.DB.GetDataTable(sql)

        ' SetDataTable discards any earlier list, so DataInfPoctEnvs ends up holding only this
        ' terminal's rows, or an empty list when none exist.
        SetDataTable(My.Application.DB.GetDataTable(sql))

    End Sub
    Public Function IsExists(ByVal prmTermId As String) As Boolean
        Dim sql As String = ""
        Dim dt As New DataTable

        sql = " SELECT COUNT(*) FROM INF_POCT_ENVIRONMENT "
        sql = sql & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "

        dt = My.Application.DB.GetDataTable(sql)
        If dt IsNot Nothing Then
            ' COUNT(*) returns one row whose first column is the number of matches: 1 when the
            ' terminal already has a row, 0 otherwise. NullConvertZero sits between that value and
            ' the comparison.
            If NullConvertZero(dt.Rows(0).Item(0)) > 0 Then
                Return True
            Else
                Return False
            End If
        End If
        Return False

    End Function
    Public Sub Regist(ByVal prmData As DataInfPoctEnv)
        Dim found As Boolean = False
        Dim i As Integer
        ' The check uses the in-memory list, not the database. With DataInfPoctEnvs holding a row
        ' whose TermId is PC01, a prmData for PC01 goes to Update, and any other TermId goes to
        ' Insert.
        For i = 0 To DataInfPoctEnvs.Count - 1
            If DataInfPoctEnvs(i).TermId = prmData.TermId Then
                found = True
                Exit For
            End If
        Next
        If found Then
            Update(prmData)
        Else
            Insert(prmData)
        End If
    End Sub
    ''' <summary>
    ''' 初期レコード作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitRegist()
        Dim rec As New DataInfPoctEnv
        ' The key is the computer name, so each machine gets its own row, filled with the DEF_
        ' constants. No existence check is made before the insert.
        rec.TermId = Environment.MachineName
        rec.AutoPrintFlg = DEF_AUTO_PRINT_FLG
        rec.AutoMeterWriteFlg = DEF_AUTO_METER_WRITE_FLG
        rec.DataReadMode = DEF_DATA_READ_MODE
        rec.ApprovalSetting = DEF_APPROVAL_SETTING
        Insert(rec)
    End Sub
    ''' <summary>
    ''' ApprovalSettingのデフォルト値が"" or NULLの場合"111111"に更新
    ''' </summary>
    ''' <remarks>2016/06/22追加</remarks>
    Public Function UpdateInitApprovalSetting() As Boolean
        Dim sql As String = ""

        sql = "UPDATE INF_POCT_ENVIRONMENT"
        ' Changes every terminal's row, not a single TERM_ID, and the literal equals
        ' DEF_APPROVAL_SETTING. Returns whatever ExecuteSQL reports.
        sql += " SET APPROVAL_SETTING = '111111'"
        sql += " WHERE APPROVAL_SETTING IS NULL"
        sql += " OR APPROVAL_SETTING = ''"
        Return My.Application.DB.ExecuteSQL(sql)
    End Function
    ''' <summary>
    ''' DBから取得したデータをモデルに設定
    ''' </summary>
    ''' <param name="DbData"></param>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' A new list is created on each call, so rows from an earlier load never remain.
        DataInfPoctEnvs = New List(Of DataInfPoctEnv)

        For i = 0 To DbData.Rows.Count - 1
            Dim env As New DataInfPoctEnv  'POCT事業所情報
            env.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            env.AutoPrintFlg = NullConvert(DbData.Rows(i)("AUTO_PRINT_FLG"))
            env.AutoMeterWriteFlg = NullConvert(DbData.Rows(i)("AUTO_METER_WRITE_FLG"))
            env.DataReadMode = NullConvert(DbData.Rows(i)("DATA_READ_MODE"))
            env.ApprovalSetting = NullConvert(DbData.Rows(i)("APPROVAL_SETTING"))
            DataInfPoctEnvs.Add(env)
        Next i

    End Sub
    ''' <summary>
    ''' レコード追加
    ''' </summary>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Private Sub Insert(ByVal prmData As DataInfPoctEnv)
        Dim sql As String

        sql = "INSERT INTO INF_POCT_ENVIRONMENT ("
        sql = sql & "  TERM_ID  "
        sql = sql & " ,AUTO_PRINT_FLG  "
        sql = sql & " ,AUTO_METER_WRITE_FLG  "
        sql = sql & " ,DATA_READ_MODE  "
        sql = sql & " ,APPROVAL_SETTING  "
        sql = sql & " ) "
        sql = sql & " VALUES ("
        sql = sql & " '" & Replace(prmData.TermId, "'", "''") & "'"
        sql = sql & ", '" & Replace(prmData.AutoPrintFlg, "'", "''") & "'"
        sql = sql & ", '" & Replace(prmData.AutoMeterWriteFlg, "'", "''") & "'"
        sql = sql & ", '" & Replace(prmData.DataReadMode, "'", "''") & "'"
        sql = sql & ", '" & Replace(prmData.ApprovalSetting, "'", "''") & "'"
        sql = sql & " ) "

        My.Application.DB.ExecuteSQL(sql)
    End Sub
    ''' <summary>
    ''' レコード更新
    ''' </summary>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Private Sub Update(ByVal prmData As DataInfPoctEnv)
        Dim sql As String

        sql = "UPDATE INF_POCT_ENVIRONMENT SET"
        sql = sql & "  AUTO_PRINT_FLG ='" & Replace(prmData.AutoPrintFlg, "'", "''") & "'"
        sql = sql & "  ,AUTO_METER_WRITE_FLG ='" & Replace(prmData.AutoMeterWriteFlg, "'", "''") & "'"
        sql = sql & "  ,DATA_READ_MODE ='" & Replace(prmData.DataReadMode, "'", "''") & "'"
        sql = sql & "  ,APPROVAL_SETTING ='" & Replace(prmData.ApprovalSetting, "'", "''") & "'"
        ' TERM_ID is only matched and never changed, so Regist cannot move a row to another key.
        sql = sql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "
        My.Application.DB.ExecuteSQL(sql)
    End Sub
    ''' <summary>
    ''' レコード削除
    ''' </summary>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As DataInfPoctEnv)
        Dim sql As String

        sql = "DELETE FROM INF_POCT_ENVIRONMENT "
        sql = sql & " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "

        My.Application.DB.ExecuteSQL(sql)
    End Sub
    Public Function RecordCount() As Integer
        ' Returns 0 before any load has created the list, so callers can ask for the count without
        ' testing for Nothing.
        If DataInfPoctEnvs Is Nothing Then
            Return 0
        Else
            Return DataInfPoctEnvs.Count
        End If

    End Function

End Class
End Namespace
