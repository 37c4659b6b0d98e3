Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' SMT_ESMBG_WALK_INPUT(スマートフォンから入力された1日の歩数)のテーブル作成
    ''' </summary>
    Public Class DataSmtEsmbgWalkInputDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' One row per patient per eight-character ENTRY_DATE. STEPS is SHORT, a 16-bit
            ' integer, so it holds values from −32768 to 32767.
            Dim sql As String = "CREATE TABLE SMT_ESMBG_WALK_INPUT(" _
                & "  PATIENT_ID TEXT(15) " _
                & " ,ENTRY_DATE TEXT(8) " _
                & " ,STEPS SHORT " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, ENTRY_DATE)" _
                & " )"
            ' Fails if the table already exists.
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
