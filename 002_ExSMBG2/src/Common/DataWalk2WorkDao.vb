Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_WALK2_WORK(歩数の取込ワーク)のテーブル作成
    ''' </summary>
    Public Class DataWalk2WorkDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' The composite key allows one STEPS row per patient, date and time, so a second row
            ' with the same three values is rejected. Dates take 8 characters and times 4.
            Dim sql As String = "CREATE TABLE T_WALK2_WORK(" _
                & "  PATIENT_ID TEXT(15) " _
                & " ,ENTRY_DATE TEXT(8) " _
                & " ,ENTRY_TIME TEXT(4) " _
                & " ,STEPS SHORT " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, ENTRY_DATE, ENTRY_TIME)" _
                & " )"
            ' There is no existence guard here; VersionUp00020 calls this only after isExistsTable
            ' finds T_WALK2_WORK missing.
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
