' Creates INF_METER_SETUP_LOG via the DBCommonVer2 from the constructor. SERIAL_NO is the sole
' key, so the table keeps one SET_ID and REGIST_DATE per serial number, and a second row for the
' same serial is rejected.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataMeterSetupLogDao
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

            sql = "CREATE TABLE INF_METER_SETUP_LOG (" _
                & "   SERIAL_NO   TEXT(15)  " _
                & "  ,SET_ID      TEXT(1)  " _
                & "  ,REGIST_DATE TEXT(14) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
