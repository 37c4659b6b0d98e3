Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' MST_METER_IMAGE(端末ごとの機器名前画像の設定：書体と3行の内容)のテーブル作成
    ''' </summary>
    Public Class DataMstMeterImageDao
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
        Public Sub CreateTable()
            ' One row per TERM_ID. The font name, size, style, colours and alignment are all text,
            ' for example a size of up to four characters. Each of the three lines has a
            ' one-character type and up to 50 characters of content.
            Dim sql As String = "CREATE TABLE MST_METER_IMAGE (" _
                & "   TERM_ID TEXT(15) " _
                & "  ,NAME_IMAGE_FONT_NAME TEXT(50) " _
                & "  ,NAME_IMAGE_FONT_SIZE TEXT(4) " _
                & "  ,NAME_IMAGE_FONT_STYLE TEXT(10) " _
                & "  ,NAME_IMAGE_FONT_COLOR TEXT(20) " _
                & "  ,NAME_IMAGE_BACK_COLOR TEXT(20) " _
                & "  ,NAME_IMAGE_ALIGIN TEXT(10) " _
                & "  ,ROW_1_CONTENT_TYPE TEXT(1) " _
                & "  ,ROW_1_ANY_CONTENT TEXT(50) " _
                & "  ,ROW_2_CONTENT_TYPE TEXT(1) " _
                & "  ,ROW_2_ANY_CONTENT TEXT(50) " _
                & "  ,ROW_3_CONTENT_TYPE TEXT(1) " _
                & "  ,ROW_3_ANY_CONTENT TEXT(50) " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID)" _
                & " )"
            ' Runs without parameters, and fails if the table already exists.
            DB.ExecuteSQL(sql, False)
        End Sub
    End Class
End Namespace
