' Builds the DATA_FREE_INPUT table by splicing the table name set in the constructor into a CREATE
' TABLE statement and running it through the given DBCommonVer2.
Imports ExSMBG2.Common

Namespace Common
    Public Class DataFreeInputDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "DATA_FREE_INPUT"
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String
            sql = ""

            sql = "CREATE TABLE " & _TableName & " ("
            sql = sql & "  PATIENT_ID TEXT(15) "
            sql = sql & " ,MEAS_DAY  TEXT(8) "
            ' MEMO and COMMENT are bracketed so the parser reads them as column names rather than
            ' keywords.
            sql = sql & " ,[MEMO] TEXT(255) "
            sql = sql & " ,[COMMENT] TEXT(255) "

            ' The key pairs patient and day, so each patient has at most one memo row per day.
            sql = sql & " ,CONSTRAINT PK_DATA_WEIGHT PRIMARY KEY (PATIENT_ID, MEAS_DAY)"
            sql = sql & " )"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
