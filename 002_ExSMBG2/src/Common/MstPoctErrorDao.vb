Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' MST_POCT_ERROR(POCT機器のエラーマスタ。013_POCTMng のバージョンアップで作成)の説明文の更新
    ''' </summary>
    Public Class MstPoctErrorDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            ' The UPDATE below names the table itself, so changing _TableName alone does not
            ' redirect it.
            _TableName = "MST_POCT_ERROR"
        End Sub

        ''' <summary>
        ''' エラーIDの説明文を更新
        ''' </summary>
        Public Sub UpdateErrorExplanation(ByVal prmErrorId As String, ByVal prmExplanation As String)
            ' The ? markers bind by position, so the explanation must come before the error ID in
            ' the array. An unknown ERROR_ID updates no rows.
            DB.ExecuteSQL("UPDATE MST_POCT_ERROR SET ERROR_EXPLANATION = ? WHERE ERROR_ID = ?", New Object() {prmExplanation, prmErrorId})
        End Sub
    End Class
End Namespace
