' Creates MST_METER_SETUP, a table of meter setting sets keyed by SET_ID, by running one CREATE
' TABLE statement through the DBCommonVer2 passed to the constructor. Every column is declared
' TEXT, including numeric-looking ones such as NAME_IMAGE_FONT_SIZE, BUZZER_VOLUME and
' TARGET_VAL_LOWER. Code reading the table therefore gets strings and must convert them itself.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataMstMeterSetupDao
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

            ' TIME_DISP, the ALARM2_n group and BT_SET through TARGET_VAL_UPPER have the same
            ' names and widths as in WORK_METER_SETUP, so a width change here should be checked
            ' against that table. ALARM2_1 to ALARM2_7 are seven separate 8-character columns
            ' rather than a child table, so each is addressed by its own name.
            sql = "CREATE TABLE MST_METER_SETUP (" _
                & "   SET_ID              TEXT(14)  " _
                & "  ,SET_NAME            TEXT(100)  " _
                & "  ,CUSTOM_IMAGE_PATH   TEXT(255)  " _
                & "  ,NAME_IMAGE_SEND_FLG TEXT(1)  " _
                & "  ,NAME_IMAGE_TYPE     TEXT(1)  " _
                & "  ,NAME_OTHER_CONTENT  TEXT(255)  " _
                & "  ,NAME_IMAGE_FONT_NAME   TEXT(50)  " _
                & "  ,NAME_IMAGE_FONT_STYLE  TEXT(50)  " _
                & "  ,NAME_IMAGE_FONT_SIZE   TEXT(3)  " _
                & "  ,NAME_IMAGE_FONT_SET    TEXT(50)  " _
                & "  ,NAME_IMAGE_FONT_COLOR  TEXT(50)  " _
                & "  ,NAME_IMAGE_BACK_COLOR  TEXT(50)  " _
                & "  ,NAME_IMAGE_ALIGIN      TEXT(50)  " _
                & "  ,TIME_DISP           TEXT(8)  " _
                & "  ,YYMM_DISP           TEXT(1)  " _
                & "  ,BUZZER_VOLUME       TEXT(1)  " _
                & "  ,AVERAGE_DISP        TEXT(1)  " _
                & "  ,ALARM_FLG           TEXT(1)  " _
                & "  ,ALARM_TIME          TEXT(4)  " _
                & "  ,ALARM2_1            TEXT(8)  " _
                & "  ,ALARM2_2            TEXT(8)  " _
                & "  ,ALARM2_3            TEXT(8)  " _
                & "  ,ALARM2_4            TEXT(8)  " _
                & "  ,ALARM2_5            TEXT(8)  " _
                & "  ,ALARM2_6            TEXT(8)  " _
                & "  ,ALARM2_7            TEXT(8)  " _
                & "  ,BT_SET              TEXT(2)  " _
                & "  ,CUSTOM_DISP_TIME    TEXT(2)  " _
                & "  ,SEARCH_TARGET       TEXT(15)  " _
                & "  ,DALTY_PARIOD        TEXT(1)  " _
                & "  ,GRAPH_DISP          TEXT(2)  " _
                & "  ,DISPLAY_BRIGHTNESS  TEXT(1)  " _
                & "  ,MEAL_ELAPSED_SET    TEXT(2)  " _
                & "  ,CUSTOM_MODE         TEXT(12)  " _
                & "  ,MEAS_TIMEBLOCK         TEXT(25)  " _
                & "  ,TARGET_VAL_LOWER         TEXT(4)  " _
                & "  ,TARGET_VAL_UPPER         TEXT(4)  " _
                & "  ,METER_TYPE         TEXT(7)  " _
                & "  ,REGIST_DATE         TEXT(25) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (SET_ID)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
