' Reads and writes the settings row of INF_POCT_ENVIRONMENT, with one row per TERM_ID. Loadbyp
' fills the public DataInfPoctEnvs list through SetDataTable, which also pads ApprovalSetting.
' Regist then checks that list to choose Update or Insert, so it needs a prior load. InitRegist
' inserts a default row for the current machine name. GetInfPoctEnvData opens and closes its own
' DBCommon instead of the inherited DB, so it also works on an instance built with the
' parameterless constructor, which assigns no DB.
Option Explicit On

Namespace Common
''' <summary>
'''　POCT環境マスタのSQL文を格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class InfPoctEnvironmentDao
    Inherits BaseDao

    ''' <summary>
    ''' テーブル名称定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TableName As String = "INF_POCT_ENVIRONMENT"

    ''' <summary>
    '''　構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public DataInfPoctEnvs As List(Of DataInfPoctEnv)

    ''' <summary>
    ''' One settings row with all five columns held as text. SetDataTable pads ApprovalSetting
    ''' toward eight characters.
    ''' </summary>
    Public Class DataInfPoctEnv
        Public TermId As String
        Public AutoPrintFlg As String
        Public AutoMeterWriteFlg As String
        Public DataReadMode As String
        Public ApprovalSetting As String
    End Class

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDB As DBCommon)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' 検索
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Loadbyp(ByVal prmTermId As String)

        Dim SQLtext As String = ""

        SQLtext = " SELECT * FROM " & TableName & " "
        SQLtext = SQLtext & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "

        'データ取得SQL発効
        DB.GetDataTable(SQLtext)

        'エンティティにセット
        SetDataTable(DB.GetDataTable(SQLtext))

    End Sub

    ''' <summary>
    ''' 該当レコードが存在を判定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsExists(ByVal prmTermId As String) As Boolean

        Dim SQLtext As String = ""
        Dim dt As New DataTable

        SQLtext = " SELECT COUNT(*) FROM " & TableName & " "
        SQLtext = SQLtext & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "

        dt = DB.GetDataTable(SQLtext)

        ' COUNT(*) returns one row even with no match, so Rows(0) exists whenever a table comes
        ' back.
        If Not dt Is Nothing AndAlso NullConvertZero(dt.Rows(0)(0)) > 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Regist(ByVal prmData As DataInfPoctEnv)

        Dim bExistFlg As Boolean = False

        ' Matches on TermId alone against the list from the last Loadbyp. The list is Nothing
        ' until that load runs, so calling Regist first throws.
        For i As Integer = 0 To Me.DataInfPoctEnvs.Count - 1
            If Me.DataInfPoctEnvs(i).TermId = prmData.TermId Then
                bExistFlg = True
                Exit For
            End If
        Next

        If bExistFlg Then
            Update(prmData)
        Else
            Insert(prmData)
        End If
    End Sub
    ''' <summary>
    ''' 初期登録
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitRegist()
        ' Goes straight to Insert without consulting IsExists or the loaded list.
        Dim typInfData As DataInfPoctEnv
        Try
            typInfData = New DataInfPoctEnv
            ' The row is keyed by this computer's name.
            typInfData.TermId = System.Environment.MachineName

            '"0"(off)をセット
            typInfData.AutoPrintFlg = "0"
            ' Only AutoPrintFlg and DataReadMode start at "0". AutoMeterWriteFlg starts at "1",
            ' and ApprovalSetting starts as eight "1" characters.
            typInfData.AutoMeterWriteFlg = "1"
            typInfData.DataReadMode = "0"
            typInfData.ApprovalSetting = "11111111"

            '登録処理
            Insert(typInfData)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' テーブル構造に値を代入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        Me.DataInfPoctEnvs = New List(Of DataInfPoctEnv)
        Dim typInfData As DataInfPoctEnv


        For i As Integer = 0 To DbData.Rows.Count - 1
            typInfData = New DataInfPoctEnv

            typInfData.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            typInfData.AutoPrintFlg = NullConvert(DbData.Rows(i)("AUTO_PRINT_FLG"))
            typInfData.AutoMeterWriteFlg = NullConvert(DbData.Rows(i)("AUTO_METER_WRITE_FLG"))
            typInfData.DataReadMode = NullConvert(DbData.Rows(i)("DATA_READ_MODE"))
            typInfData.ApprovalSetting = NullConvert(DbData.Rows(i)("APPROVAL_SETTING"))

            '設定が無い場合は、横並びでセットする
            If Len(typInfData.ApprovalSetting) < 7 Then
                typInfData.ApprovalSetting &= "1"
            End If
            If Len(typInfData.ApprovalSetting) < 8 Then
                typInfData.ApprovalSetting &= "1"
            End If
            'リストに追加
            Me.DataInfPoctEnvs.Add(typInfData)
        Next

    End Sub

    ''' <summary>
    ''' 挿入処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Insert(ByVal prmData As DataInfPoctEnv)

        Dim prmSQL As String

        ' The column list here and the VALUES list below must keep the same order, five columns
        ' each.
        prmSQL = "INSERT INTO " & TableName & " ("
        prmSQL &= "  TERM_ID  "
        prmSQL &= " ,AUTO_PRINT_FLG  "
        prmSQL &= " ,AUTO_METER_WRITE_FLG  "
        prmSQL &= " ,DATA_READ_MODE  "
        prmSQL &= " ,APPROVAL_SETTING  "
        prmSQL &= " ) "
        prmSQL &= " VALUES ("
        prmSQL &= " '" & Replace(prmData.TermId, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.AutoPrintFlg, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.AutoMeterWriteFlg, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.DataReadMode, "'", "''") & "'"
        prmSQL &= ", '" & Replace(prmData.ApprovalSetting, "'", "''") & "'"
        prmSQL &= " ) "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Update(ByVal prmData As DataInfPoctEnv)

        Dim prmSQL As String

        ' Overwrites the four settings of the row for prmData.TermId; TermId itself is never
        ' changed.
        prmSQL = "UPDATE " & TableName & " SET"
        prmSQL &= "  AUTO_PRINT_FLG ='" & Replace(prmData.AutoPrintFlg, "'", "''") & "'"
        prmSQL &= "  ,AUTO_METER_WRITE_FLG ='" & Replace(prmData.AutoMeterWriteFlg, "'", "''") & "'"
        prmSQL &= "  ,DATA_READ_MODE ='" & Replace(prmData.DataReadMode, "'", "''") & "'"
        prmSQL &= "  ,APPROVAL_SETTING ='" & Replace(prmData.ApprovalSetting, "'", "''") & "'"
        prmSQL &= " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub delete(ByVal prmData As DataInfPoctEnv)

        Dim prmSQL As String

        prmSQL = "DELETE FROM " & TableName & " "
        prmSQL &= " WHERE TERM_ID ='" & Replace(prmData.TermId, "'", "''") & "' "

        DB.ExecuteSQL(prmSQL)

    End Sub

    ''' <summary>
    ''' レコード数の取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RecordCount() As Integer

        ' Returns 0 rather than throwing when nothing has been loaded.
        If Not DataInfPoctEnvs Is Nothing Then
            Return DataInfPoctEnvs.Count
        End If
        Return 0

    End Function
    ''' <summary>
    ''' POCT環境マスタの取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetInfPoctEnvData(ByVal prmTermId As String) As DataInfPoctEnv

        ' This local DBCommon hides the inherited DB within this function, so the query here never
        ' uses the object given to the constructor.
        Dim DB As New DBCommon
        Dim dt As New DataTable
        Dim SQLtext As String

        Dim InfEnvDatas As New DataInfPoctEnv

        Try
            DB.Connect()

            SQLtext = " SELECT * FROM " & TableName & " "
            SQLtext = SQLtext & " WHERE TERM_ID ='" & Replace(prmTermId, "'", "''") & "' "
            'データセット

            SetDataTable(DB.GetDataTable(SQLtext))
            ' Also replaces DataInfPoctEnvs as a side effect. When no row exists, the caller gets
            ' a new DataInfPoctEnv whose fields are all Nothing, not Nothing itself.
            If Me.DataInfPoctEnvs.Count > 0 Then
                InfEnvDatas = Me.DataInfPoctEnvs(0)
            End If

            DB.Disconnect()
            Return InfEnvDatas

        Catch ex As Exception
            ' Any failure, including one in Connect, returns Nothing after a disconnect attempt
            ' whose own errors are ignored. Callers therefore see three outcomes: a filled row, an
            ' empty row, or Nothing.
            Try
                DB.Disconnect()
            Catch ex2 As Exception

            End Try
            Return Nothing
        End Try


    End Function

End Class

End Namespace
