Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_CONDITION(血糖の絞込み条件設定)の項目追加
    ''' </summary>
    Public Class DataInfConditionDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' カラム追加(フリー文字列)
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            ' The DDL is built by joining strings. For example, ("MEMO", 100) gives ALTER TABLE
            ' INF_CONDITION ADD COLUMN MEMO TEXT(100). The statement fails if the column already
            ' exists, so each column is added only once.
            DB.ExecuteSQL("ALTER TABLE INF_CONDITION ADD COLUMN " & prmColumnName & " TEXT(" & prmColumnLength & ")", False)
        End Sub
    End Class
End Namespace
