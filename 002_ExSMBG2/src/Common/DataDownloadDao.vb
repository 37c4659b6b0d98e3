Imports ExSMBG2.Common
Namespace Common
''' <summary>
''' T_DL_STATUSテーブルへのアクセス処理クラス
''' </summary>
''' <remarks></remarks>
Public Class DataDownLoadDao : Inherits BaseDao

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
    ''' VarsionUp対応カラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnVersionUp()

        Dim strSQL As String
        strSQL = ""

        ' Upgrade step adding VERSION_NO as a long integer; existing rows get NULL in it.
        strSQL = "ALTER TABLE T_DL_STATUS ADD COLUMN VERSION_NO LONG"
        DB.ExecuteSQL(strSQL, False)
    End Sub

End Class
End Namespace
