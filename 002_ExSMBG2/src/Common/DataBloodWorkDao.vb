Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_BLOOD_WORK(血液検査結果)の項目追加
    ''' </summary>
    Public Class DataBloodWorkDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' 2版の項目(メモ)追加
        ''' </summary>
        Public Sub AddColumnVersion2()
            ' Adds MEMO as text of up to 255 characters. There is no existence check, so a second
            ' run asks the database for a column that already exists.
            DB.ExecuteSQL("ALTER TABLE T_BLOOD_WORK ADD COLUMN MEMO TEXT(255)", False)
        End Sub
    End Class
End Namespace
