' Creates INF_GRAPH_JK_TZ through the DBCommonVer2 passed to the constructor; the table holds
' eight one-character TIMEZONE flags per patient.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataInfGraphJkTzDao
        Inherits BaseDao
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            ' PATIENT_ID alone is the key, so each patient has at most one row, and all eight
            ' flags live together in it.
            sql = "CREATE TABLE INF_GRAPH_JK_TZ (" _
                & "   PATIENT_ID TEXT(15)  " _
                & "  ,TIMEZONE_1   TEXT(1)  " _
                & "  ,TIMEZONE_2   TEXT(1)  " _
                & "  ,TIMEZONE_3   TEXT(1)  " _
                & "  ,TIMEZONE_4   TEXT(1)  " _
                & "  ,TIMEZONE_5   TEXT(1)  " _
                & "  ,TIMEZONE_6   TEXT(1)  " _
                & "  ,TIMEZONE_7   TEXT(1)  " _
                & "  ,TIMEZONE_8   TEXT(1) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID )" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub

    End Class
End Namespace
