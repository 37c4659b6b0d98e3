' Creates WORK_METER_SETUP through the DBCommonVer2 passed to the constructor. Each row holds
' settings for one terminal and serial number pair, with READ_DATETIME and WRITE_DATETIME 14
' characters wide, METER_DATE 8 and METER_TIME 4. Every column is TEXT, so dates, times and
' numeric settings come back as strings.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataWorkMeterSetupDao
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

            ' The key is the pair TERM_ID and SERIAL_NO, so one meter may have a row under each
            ' terminal but only one per terminal. NEW_SERIAL_NO is outside the key and can change
            ' without moving the row.
            sql = "CREATE TABLE WORK_METER_SETUP (" _
                & "   TERM_ID             TEXT(15)  " _
                & "  ,SERIAL_NO           TEXT(15)  " _
                & "  ,READ_DATETIME       TEXT(14)  " _
                & "  ,WRITE_DATETIME      TEXT(14)  " _
                & "  ,STATUS              TEXT(1)  " _
                & "  ,PRODUCT_CODE        TEXT(15)  " _
                & "  ,METER_DATE          TEXT(8)  " _
                & "  ,METER_TIME          TEXT(4)  " _
                & "  ,TIME_DISP           TEXT(8)  " _
                & "  ,UNIT_DISP           TEXT(1)  " _
                & "  ,YYMM_DISP           TEXT(1)  " _
                & "  ,BUZZER_VOLUME       TEXT(1)  " _
                & "  ,AVERAGE_DISP        TEXT(1)  " _
                & "  ,EVENT_FLG           TEXT(1)  " _
                & "  ,DATETIME_DISP       TEXT(1)  " _
                & "  ,CLOCK_DISP          TEXT(1)  " _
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
                & "  ,MEAS_TIMEBLOCK      TEXT(25)  " _
                & "  ,TARGET_VAL_LOWER    TEXT(4)  " _
                & "  ,TARGET_VAL_UPPER    TEXT(4)  " _
                & "  ,NEW_SERIAL_NO       TEXT(15) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID, SERIAL_NO)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
