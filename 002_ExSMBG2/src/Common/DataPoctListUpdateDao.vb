Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' POCT_LIST_UPDATE(POCT機器へ送るリストの更新時刻 HHmmss)へのアクセス処理クラス
    ''' </summary>
    Public Class DataPoctListUpdateDao
        Inherits BaseDao

        ''' <summary>初期の更新時刻(013_POCTMng の DataPoctListUpdateDao.DEF_POCT_UPDATE_TIME と同じ)</summary>
        Public Const DEF_POCT_UPDATE_TIME As String = "050000"

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Starts empty, so GetRecordcount returns 0 until Load runs.
        ''' </summary>
        Private _dt As New DataTable

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "POCT_LIST_UPDATE"
        End Sub

        Public Sub Load()
            ' Caches every row, so the caller can see whether a time is already stored.
            _dt = DB.GetDataTable("SELECT * FROM POCT_LIST_UPDATE", False)
        End Sub

        Public Function GetRecordcount() As Integer
            Return _dt.Rows.Count
        End Function

        ''' <summary>
        ''' 初期登録
        ''' </summary>
        Public Sub InitRegist()
            ' Inserts one row with "050000", which as HHmmss is 05:00:00. This method checks
            ' nothing, so confirm GetRecordcount is 0 after Load first.
            DB.ExecuteSQL("INSERT INTO POCT_LIST_UPDATE (UPDATE_TIME) VALUES (?)", New Object() {DEF_POCT_UPDATE_TIME})
        End Sub
    End Class
End Namespace
