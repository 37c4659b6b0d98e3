' Reads the INF_POCT_BYOTO table and resolves a patient's BYOTO row through the INF_PATIENT table.
' Loadbyp fills the public DataInfByotos list via SetDataTable, and RecordCount reports the list's
' size. IsExists, GetByotoId, GetByotoName and GetByotoNamebyByotoId each run their own query on
' the inherited DB object and leave the list untouched. A patient is linked to a row when the
' patient's BYOTO_CODE equals any one of that row's KEY_WORD1, KEY_WORD2 or KEY_WORD3.
Option Explicit On

Namespace Common
''' <summary>
'''　病棟マスタのSQL文を格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class InfPoctByotoDao
    Inherits BaseDao

    ''' <summary>
    ''' テーブル名称定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TableName As String = "INF_POCT_BYOTO"

    ''' <summary>
    '''　構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public DataInfByotos As List(Of DataInfByoto)

    ''' <summary>
    ''' One INF_POCT_BYOTO row. The three KeyWord fields hold the codes that GetByotoId and
    ''' GetByotoName compare with a patient's BYOTO_CODE.
    ''' </summary>
    Public Class DataInfByoto
        Public ByotoId As String
        Public ByotoName As String
        Public KeyWord1 As String
        Public KeyWord2 As String
        Public KeyWord3 As String
    End Class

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
    Public Sub Loadbyp(ByVal prmByotoId As String)

        Dim SQLtext As String = ""

        SQLtext = " SELECT * FROM " & TableName & " "
        ' BYOTO_ID is compared as quoted text with single quotes doubled.
        SQLtext = SQLtext & " WHERE BYOTO_ID ='" & Replace(prmByotoId, "'", "''") & "' "

        'データ取得SQL発効
        DB.GetDataTable(SQLtext)

        'エンティティにセット
        SetDataTable(DB.GetDataTable(SQLtext))

    End Sub

    ''' <summary>
    ''' 該当レコードが存在を判定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsExists(ByVal prmByotoId As String) As Boolean

        Dim SQLtext As String = ""
        Dim dt As New DataTable

        ' COUNT(*) returns exactly one row even when nothing matches, so Rows(0) exists whenever a
        ' table comes back.
        SQLtext = " SELECT COUNT(*) FROM " & TableName & " "
        SQLtext = SQLtext & " WHERE BYOTO_ID ='" & Replace(prmByotoId, "'", "''") & "' "

        dt = DB.GetDataTable(SQLtext)

        If Not dt Is Nothing AndAlso NullConvertZero(dt.Rows(0)(0)) > 0 Then
            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' 病棟ＩＤの取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetByotoId(ByVal prmPatientId As String) As String

        Dim SQLtext As String = ""
        Dim dt As New DataTable
        Dim prmByotoId As String

        prmByotoId = String.Empty

        SQLtext = " SELECT BYOTO_ID"
        SQLtext &= " FROM"
        SQLtext &= "   INF_POCT_BYOTO "
        ' Pairs each INF_POCT_BYOTO row with the patient's INF_PATIENT row. For example, a
        ' BYOTO_CODE of 3W matches a row whose KEY_WORD2 is 3W.
        SQLtext &= "   ,INF_PATIENT IP"
        SQLtext &= " WHERE"
        SQLtext &= "   IP.PATIENT_ID = '" & Replace(prmPatientId, "'", "''") & "'"
        SQLtext &= "   AND ( "
        SQLtext &= "     IP.BYOTO_CODE = KEY_WORD1 "
        SQLtext &= "     OR IP.BYOTO_CODE = KEY_WORD2 "
        SQLtext &= "     OR IP.BYOTO_CODE = KEY_WORD3"
        SQLtext &= "   ) "
        ' Excludes a blank patient code so that it cannot match blank KEY_WORD columns of
        ' unrelated rows.
        SQLtext &= "   AND IP.BYOTO_CODE <> ''"

        dt = DB.GetDataTable(SQLtext)


        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

            ' With several matching rows only the first is used, and with no ORDER BY the database
            ' decides which row comes first. With no match the result stays String.Empty.
            prmByotoId = NullConvert(dt.Rows(0)("BYOTO_ID"))

        End If

        Return prmByotoId

    End Function
    ''' <summary>
    ''' 病棟名の取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetByotoName(ByVal prmPatientId As String) As String

        Dim SQLtext As String = ""
        Dim dt As New DataTable
        Dim prmByotoName As String

        prmByotoName = String.Empty

        ' Same join and filters as GetByotoId, but returns the name column instead.
        SQLtext = " SELECT BYOTO_NAME"
        SQLtext &= " FROM"
        SQLtext &= "   INF_POCT_BYOTO "
        SQLtext &= "   ,INF_PATIENT IP"
        SQLtext &= " WHERE"
        SQLtext &= "   IP.PATIENT_ID = '" & Replace(prmPatientId, "'", "''") & "'"
        SQLtext &= "   AND ( "
        SQLtext &= "     IP.BYOTO_CODE = KEY_WORD1 "
        SQLtext &= "     OR IP.BYOTO_CODE = KEY_WORD2 "
        SQLtext &= "     OR IP.BYOTO_CODE = KEY_WORD3"
        SQLtext &= "   ) "
        SQLtext &= "   AND IP.BYOTO_CODE <> ''"

        dt = DB.GetDataTable(SQLtext)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

            prmByotoName = NullConvert(dt.Rows(0)("BYOTO_NAME"))

        End If


        Return prmByotoName

    End Function

    ''' <summary>
    ''' 病棟名の取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetByotoNamebyByotoId(ByVal prmByotoId As String) As String

        Dim SQLtext As String = ""
        Dim dt As New DataTable
        Dim prmByotoName As String

        prmByotoName = String.Empty

        SQLtext = " SELECT BYOTO_NAME"
        SQLtext &= " FROM"
        SQLtext &= "   INF_POCT_BYOTO "
        SQLtext &= " WHERE"
        SQLtext &= " BYOTO_ID = '" & Replace(prmByotoId, "'", "''") & "'"


        dt = DB.GetDataTable(SQLtext)

        ' Unlike GetByotoName, which returns an empty string when nothing matches, this returns
        ' the fixed text "Ward is not set." both for an unknown BYOTO_ID and for a Nothing result
        ' table.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                prmByotoName = NullConvert(dt.Rows(0)("BYOTO_NAME"))
            Else
                prmByotoName = "Ward is not set."
            End If
        Else
            prmByotoName = "Ward is not set."
        End If


        Return prmByotoName

    End Function


    ''' <summary>
    ''' テーブル構造に値を代入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' Replaces the list on each call; an empty result leaves an empty list.
        Me.DataInfByotos = New List(Of DataInfByoto)
        Dim DataInfByoto As DataInfByoto

        For i As Integer = 0 To DbData.Rows.Count - 1
            DataInfByoto = New DataInfByoto

            DataInfByoto.ByotoId = NullConvert(DbData.Rows(i)("BYOTO_ID"))
            DataInfByoto.ByotoName = NullConvert(DbData.Rows(i)("BYOTO_NAME"))
            DataInfByoto.KeyWord1 = NullConvert(DbData.Rows(i)("KEY_WORD1"))
            DataInfByoto.KeyWord2 = NullConvert(DbData.Rows(i)("KEY_WORD2"))
            DataInfByoto.KeyWord3 = NullConvert(DbData.Rows(i)("KEY_WORD3"))
            'リストに追加
            Me.DataInfByotos.Add(DataInfByoto)
        Next

    End Sub
    ''' <summary>
    ''' レコード数の取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RecordCount() As Integer

        ' Returns 0 rather than throwing when Loadbyp has never run.
        If Not DataInfByotos Is Nothing Then
            Return DataInfByotos.Count
        End If
        Return 0

    End Function

End Class

End Namespace
