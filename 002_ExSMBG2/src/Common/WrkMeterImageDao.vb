' Creates WORK_METER_IMAGE, named by the _TableName set in the constructor, through the shared
' DBCommonVer2. The table stores image paths, a display time and a registration time per TERM_ID.
Imports ExSMBG2.Common


Namespace Common
    Public Class WrkMeterImageDao
        Inherits BaseDao
        Private DB As DBCommonVer2
        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "WORK_METER_IMAGE"
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            ' No primary key is declared, so the table itself allows several rows with the same
            ' TERM_ID.
            sql = "CREATE TABLE " & _TableName & " (" _
                & "   TERM_ID  TEXT(15)  " _
                & "  ,CUSTOM_IMAGE_PATH  TEXT(255)  " _
                & "  ,CUSTOM_DISP_TIME  TEXT(2)  " _
                & "  ,NAME_IMAGE_PATH     TEXT(255)  " _
                & "  ,REGIST_DATE      TEXT(14) " _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub

    End Class
End Namespace
