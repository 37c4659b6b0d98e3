' Keeps one meter-setup row in a local WORK_METER_SETUP table and moves it between the database
' and a WorkMeterSetup object. CreateTable builds the table keyed on terminal and serial number.
' Load reads the table, and Convert turns its first row into the single cached record that
' GetRecord returns, so a Load that finds a row must come before GetRecord. Update writes a record
' back by its key, and Delete removes the rows of a terminal. All SQL is built by string
' concatenation, with each value passed through EscapeSql, and run through the inherited DB
' object.
Namespace Common
Public Class DataWorkMeterSetupDao
    Inherits BaseDao
    ''' <summary>
    ''' Stores the given object in the inherited DB member. Every query in this class goes through
    ''' it, so it must be usable before any other method is called.
    ''' </summary>
    Public Sub New(ByVal prmDB As Object)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' Only Convert assigns this, replacing it with a new list that holds exactly one record. It
    ''' stays Nothing until a Load finds at least one row.
    ''' </summary>
    Private _WorkMeterSetupList As System.Collections.Generic.List(Of WorkMeterSetup)

    ''' <summary>
    ''' Returns the record built from the first table row. If no Load has found a row yet, the list
    ''' is Nothing and this call throws a NullReferenceException. A later Load that finds no rows
    ''' leaves the earlier record in place.
    ''' </summary>
    Public Function GetRecord() As WorkMeterSetup
        Return _WorkMeterSetupList.Item(0)
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal; for example,
    ''' it's becomes it''s. Concatenating with an empty string first turns Nothing into an empty
    ''' string, so unset properties are written as empty text.
    ''' </summary>
    Private Function EscapeSql(ByVal value As Object) As String
        Return Replace(CStr(value & ""), "'", "''")
    End Function

    ''' <summary>
    ''' Removes every row whose TERM_ID equals the key, whatever its serial number. Any exception
    ''' from building or running the statement is caught and dropped, so the caller cannot tell
    ''' whether anything was deleted.
    ''' </summary>
    Public Sub Delete(ByVal prmKey As String)
        Try
            Dim strSql As String = "DELETE FROM WORK_METER_SETUP WHERE TERM_ID='" + EscapeSql(prmKey) + "' "
            DB.ExecuteSQL(strSql)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row matching both TermId and SerialNo, which together
    ''' form the table's primary key. At most one row changes, and none if that pair is absent.
    ''' Properties that are Nothing are stored as empty strings rather than left unchanged.
    ''' Properties pair with columns only through this text, so MeasElapsedSet, for example, is
    ''' written to MEAL_ELAPSED_SET.
    ''' </summary>
    Public Sub Update(ByVal prmRec As WorkMeterSetup)
        Dim strSql As String = "UPDATE WORK_METER_SETUP SET  " _
                                   & " READ_DATETIME='" & EscapeSql(prmRec.ReadDateTime) & "'" _
                                   & " ,WRITE_DATETIME='" & EscapeSql(prmRec.WriteDateTime) & "'" _
                                   & " ,STATUS='" & EscapeSql(prmRec.Status) & "'" _
                                   & " ,PRODUCT_CODE='" & EscapeSql(prmRec.ProductCode) & "'" _
                                   & " ,METER_DATE='" & EscapeSql(prmRec.MeterDate) & "'" _
                                   & " ,METER_TIME='" & EscapeSql(prmRec.MeterTime) & "'" _
                                   & " ,TIME_DISP='" & EscapeSql(prmRec.TimeDisp) & "'" _
                                   & " ,UNIT_DISP='" & EscapeSql(prmRec.UnitDisp) & "'" _
                                   & " ,YYMM_DISP='" & EscapeSql(prmRec.YYMMDisp) & "'" _
                                   & " ,BUZZER_VOLUME='" & EscapeSql(prmRec.BuzzerVolume) & "'" _
                                   & " ,AVERAGE_DISP='" & EscapeSql(prmRec.AverageDisp) & "'" _
                                   & " ,EVENT_FLG  ='" & EscapeSql(prmRec.EventFlg) & "'" _
                                   & " ,DATETIME_DISP ='" & EscapeSql(prmRec.DateTimeDisp) & "'" _
                                   & " ,CLOCK_DISP  ='" & EscapeSql(prmRec.ClockDisp) & "'" _
                                   & " ,ALARM_FLG ='" & EscapeSql(prmRec.AlarmFlg) & "'" _
                                   & " ,ALARM_TIME='" & EscapeSql(prmRec.AlarmTime) & "'" _
                                   & " ,ALARM2_1='" & EscapeSql(prmRec.Alarm2_1) & "'" _
                                   & " ,ALARM2_2='" & EscapeSql(prmRec.Alarm2_2) & "'" _
                                   & " ,ALARM2_3='" & EscapeSql(prmRec.Alarm2_3) & "'" _
                                   & " ,ALARM2_4='" & EscapeSql(prmRec.Alarm2_4) & "'" _
                                   & " ,ALARM2_5='" & EscapeSql(prmRec.Alarm2_5) & "'" _
                                   & " ,ALARM2_6='" & EscapeSql(prmRec.Alarm2_6) & "'" _
                                   & " ,ALARM2_7='" & EscapeSql(prmRec.Alarm2_7) & "'" _
                                   & " ,BT_SET='" & EscapeSql(prmRec.BtSet) & "'" _
                                   & " ,CUSTOM_DISP_TIME='" & EscapeSql(prmRec.CustomDispTime) & "'" _
                                   & " ,SEARCH_TARGET='" & EscapeSql(prmRec.SearchTarget) & "'" _
                                   & " ,DALTY_PARIOD='" & EscapeSql(prmRec.DaltyPariod) & "'" _
                                   & " ,GRAPH_DISP='" & EscapeSql(prmRec.GraphDisp) & "'" _
                                   & " ,DISPLAY_BRIGHTNESS='" & EscapeSql(prmRec.DisplayBrightness) & "'" _
                                   & " ,MEAL_ELAPSED_SET='" & EscapeSql(prmRec.MeasElapsedSet) & "'" _
                                   & " ,CUSTOM_MODE='" & EscapeSql(prmRec.CustomMode) & "'" _
                                   & " ,MEAS_TIMEBLOCK='" & EscapeSql(prmRec.MeasTimeBlock) & "'" _
                                   & " ,TARGET_VAL_LOWER='" & EscapeSql(prmRec.TargetValLower) & "'" _
                                   & " ,TARGET_VAL_UPPER='" & EscapeSql(prmRec.TargetValUpper) & "'" _
                                   & " ,NEW_SERIAL_NO='" & EscapeSql(prmRec.NewSerialNo) & "'" _
                                   & " ,METER_SETTING_1840_3='" & EscapeSql(prmRec.MeterSetting1840_3) & "'" _
                                   & "  WHERE TERM_ID='" & EscapeSql(prmRec.TermId) & "'" _
                                   & " AND SERIAL_NO='" & EscapeSql(prmRec.SerialNo) & "'"
        ' Errors from the database are not caught here and reach the caller.
        DB.ExecuteSQL(strSql)
    End Sub

    ''' <summary>
    ''' Column widths here set what each field can hold. The composite primary key on TERM_ID and
    ''' SERIAL_NO is what lets Update address a single row.
    ''' </summary>
    Public Sub CreateTable()
        Dim strSql As String
        strSql = "CREATE TABLE WORK_METER_SETUP ( " _
            & "  TERM_ID             TEXT(15)   " _
            & ",SERIAL_NO           TEXT(15)   " _
            & ",READ_DATETIME       TEXT(14)   " _
            & ",WRITE_DATETIME      TEXT(14)   " _
            & ",STATUS              TEXT(1)   " _
            & ",PRODUCT_CODE        TEXT(15)   " _
            & ",METER_DATE          TEXT(8)   " _
            & ",METER_TIME          TEXT(4)   " _
            & ",TIME_DISP           TEXT(8)   " _
            & ",UNIT_DISP           TEXT(1)   " _
            & ",YYMM_DISP           TEXT(1)   " _
            & ",BUZZER_VOLUME       TEXT(1)   " _
            & ",AVERAGE_DISP        TEXT(1)   " _
            & ",EVENT_FLG           TEXT(1)   " _
            & ",DATETIME_DISP       TEXT(1)   " _
            & ",CLOCK_DISP          TEXT(1)   " _
            & ",ALARM_FLG           TEXT(1)   " _
            & ",ALARM_TIME          TEXT(4)   " _
            & ",ALARM2_1            TEXT(8)   " _
            & ",ALARM2_2            TEXT(8)   " _
            & ",ALARM2_3            TEXT(8)   " _
            & ",ALARM2_4            TEXT(8)   " _
            & ",ALARM2_5            TEXT(8)   " _
            & ",ALARM2_6            TEXT(8)   " _
            & ",ALARM2_7            TEXT(8)   " _
            & ",BT_SET              TEXT(2)   " _
            & ",CUSTOM_DISP_TIME    TEXT(2)   " _
            & ",SEARCH_TARGET       TEXT(15)   " _
            & ",DALTY_PARIOD        TEXT(1)   " _
            & ",GRAPH_DISP          TEXT(2)   " _
            & ",DISPLAY_BRIGHTNESS  TEXT(1)   " _
            & ",MEAL_ELAPSED_SET    TEXT(2)   " _
            & ",CUSTOM_MODE         TEXT(10)   " _
            & ",MEAS_TIMEBLOCK      TEXT(25)   " _
            & ",TARGET_VAL_LOWER    TEXT(4)   " _
            & ",TARGET_VAL_UPPER    TEXT(4)   " _
            & ",NEW_SERIAL_NO       TEXT(15)  " _
            & ",METER_SETTING_1840_3 TEXT(2)  " _
            & ",CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID, SERIAL_NO) )"

        ' Any failure, from the database or otherwise, propagates to the caller.
        DB.ExecuteSQL(strSql)
    End Sub

    ''' <summary>
    ''' Reads every row but keeps only the first, through Convert. An empty table leaves the cached
    ''' list untouched. Failures are shown in a message box prefixed with "Load Error" and are not
    ''' rethrown, so a caller cannot assume GetRecord will work after Load returns.
    ''' </summary>
    Public Sub Load()
        Dim strSql As String = ""

        Try
            strSql = "SELECT * " _
            & " FROM WORK_METER_SETUP"

            ' The same query runs twice: once to count the rows and again to get the table passed
            ' to Convert. Both calls therefore reach the database.
            If DB.GetDataTable(strSql, False).Rows.Count > 0 Then
                Convert(DB.GetDataTable(strSql, False))
            End If
        Catch ex As Exception
            System.Windows.MessageBox.Show("Load Error" & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Copies each column of the first row, looked up by name, into a new WorkMeterSetup and
    ''' ignores any later rows. Each value goes through Text.NullConvert before assignment. A column
    ''' name not present in the table makes the DataRow indexer throw, and Load catches that.
    ''' </summary>
    Private Sub Convert(ByVal prmDt As System.Data.DataTable)
        ' Creating a new list on each call discards any record cached by an earlier Load.
        _WorkMeterSetupList = New System.Collections.Generic.List(Of WorkMeterSetup)

        Dim rec As New WorkMeterSetup

        rec.TermId = Text.NullConvert(prmDt.Rows(0)("TERM_ID"))
        rec.SerialNo = Text.NullConvert(prmDt.Rows(0)("SERIAL_NO"))
        rec.ReadDateTime = Text.NullConvert(prmDt.Rows(0)("READ_DATETIME"))
        rec.WriteDateTime = Text.NullConvert(prmDt.Rows(0)("WRITE_DATETIME"))
        rec.Status = Text.NullConvert(prmDt.Rows(0)("STATUS"))
        rec.ProductCode = Text.NullConvert(prmDt.Rows(0)("PRODUCT_CODE"))
        rec.MeterDate = Text.NullConvert(prmDt.Rows(0)("METER_DATE"))
        rec.MeterTime = Text.NullConvert(prmDt.Rows(0)("METER_TIME"))
        rec.TimeDisp = Text.NullConvert(prmDt.Rows(0)("TIME_DISP"))
        rec.UnitDisp = Text.NullConvert(prmDt.Rows(0)("UNIT_DISP"))
        rec.YYMMDisp = Text.NullConvert(prmDt.Rows(0)("YYMM_DISP"))
        rec.BuzzerVolume = Text.NullConvert(prmDt.Rows(0)("BUZZER_VOLUME"))
        rec.AverageDisp = Text.NullConvert(prmDt.Rows(0)("AVERAGE_DISP"))
        rec.EventFlg = Text.NullConvert(prmDt.Rows(0)("EVENT_FLG"))
        rec.DateTimeDisp = Text.NullConvert(prmDt.Rows(0)("DATETIME_DISP"))
        rec.ClockDisp = Text.NullConvert(prmDt.Rows(0)("CLOCK_DISP"))
        rec.AlarmFlg = Text.NullConvert(prmDt.Rows(0)("ALARM_FLG"))
        rec.AlarmTime = Text.NullConvert(prmDt.Rows(0)("ALARM_TIME"))
        rec.Alarm2_1 = Text.NullConvert(prmDt.Rows(0)("ALARM2_1"))
        rec.Alarm2_2 = Text.NullConvert(prmDt.Rows(0)("ALARM2_2"))
        rec.Alarm2_3 = Text.NullConvert(prmDt.Rows(0)("ALARM2_3"))
        rec.Alarm2_4 = Text.NullConvert(prmDt.Rows(0)("ALARM2_4"))
        rec.Alarm2_5 = Text.NullConvert(prmDt.Rows(0)("ALARM2_5"))
        rec.Alarm2_6 = Text.NullConvert(prmDt.Rows(0)("ALARM2_6"))
        rec.Alarm2_7 = Text.NullConvert(prmDt.Rows(0)("ALARM2_7"))
        rec.BtSet = Text.NullConvert(prmDt.Rows(0)("BT_SET"))
        rec.CustomDispTime = Text.NullConvert(prmDt.Rows(0)("CUSTOM_DISP_TIME"))
        rec.SearchTarget = Text.NullConvert(prmDt.Rows(0)("SEARCH_TARGET"))
        rec.DaltyPariod = Text.NullConvert(prmDt.Rows(0)("DALTY_PARIOD"))
        rec.MeasElapsedSet = Text.NullConvert(prmDt.Rows(0)("MEAL_ELAPSED_SET"))
        rec.GraphDisp = Text.NullConvert(prmDt.Rows(0)("GRAPH_DISP"))
        rec.DisplayBrightness = Text.NullConvert(prmDt.Rows(0)("DISPLAY_BRIGHTNESS"))
        rec.CustomMode = Text.NullConvert(prmDt.Rows(0)("CUSTOM_MODE"))
        rec.MeasTimeBlock = Text.NullConvert(prmDt.Rows(0)("MEAS_TIMEBLOCK"))
        rec.TargetValLower = Text.NullConvert(prmDt.Rows(0)("TARGET_VAL_LOWER"))
        rec.TargetValUpper = Text.NullConvert(prmDt.Rows(0)("TARGET_VAL_UPPER"))
        rec.NewSerialNo = Text.NullConvert(prmDt.Rows(0)("NEW_SERIAL_NO"))
        rec.MeterSetting1840_3 = Text.NullConvert(prmDt.Rows(0)("METER_SETTING_1840_3"))

        ' After Convert the list always holds exactly one element, which is what GetRecord's index
        ' 0 relies on.
        _WorkMeterSetupList.Add(rec)
    End Sub


    ''' <summary>
    ''' Holds one row's values as plain properties. Convert fills them and Update reads them.
    ''' </summary>
    Public Class WorkMeterSetup
        Public Property TermId As String
        Public Property SerialNo As String
        Public Property ReadDateTime As String
        Public Property WriteDateTime As String
        Public Property Status As String
        Public Property ProductCode As String
        Public Property MeterDate As String
        Public Property MeterTime As String
        Public Property TimeDisp As String
        ''' <summary>
        ''' Declared as Object, unlike its neighbours. Convert assigns it the NullConvert result,
        ''' and Update turns it into text through CStr inside EscapeSql.
        ''' </summary>
        Public Property UnitDisp As Object
        Public Property YYMMDisp As String
        Public Property BuzzerVolume As String
        Public Property AverageDisp As String
        Public Property EventFlg As String
        Public Property DateTimeDisp As String
        Public Property ClockDisp As String
        Public Property AlarmFlg As String
        Public Property AlarmTime As String
        Public Property Alarm2_1 As String
        Public Property Alarm2_2 As String
        Public Property Alarm2_3 As String
        Public Property Alarm2_4 As String
        Public Property Alarm2_5 As String
        Public Property Alarm2_6 As String
        Public Property Alarm2_7 As String
        Public Property BtSet As String
        Public Property CustomDispTime As String
        Public Property SearchTarget As String
        Public Property DaltyPariod As String
        Public Property GraphDisp As String
        Public Property DisplayBrightness As String
        Public Property MeasElapsedSet As String
        Public Property CustomMode As String
        Public Property MeasTimeBlock As String
        Public Property TargetValLower As String
        Public Property TargetValUpper As String
        ''' <summary>
        ''' These two are declared in a different order than the table's columns, which does not
        ''' matter because Convert and Update both map by name.
        ''' </summary>
        Public Property MeterSetting1840_3 As String
        Public Property NewSerialNo As String

    End Class

End Class
End Namespace
