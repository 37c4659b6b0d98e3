Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_POMP_STOP(インスリンポンプの停止履歴)のテーブル作成
    ''' </summary>
    Public Class DataPompStopDao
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
            ' The key is patient, start date and start time, so each patient can have one stop per
            ' start moment. The eight-character dates and four-character times are text, and the
            ' end columns are not part of the key.
            Dim sql As String = "CREATE TABLE T_POMP_STOP(" _
                & "  PATIENT_ID TEXT(15) " _
                & " ,DATE_STR TEXT(8) " _
                & " ,TIME_STR TEXT(4) " _
                & " ,DATE_END TEXT(8) " _
                & " ,TIME_END TEXT(4) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, DATE_STR, TIME_STR)" _
                & " )"
            ' Fails if the table already exists.
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
