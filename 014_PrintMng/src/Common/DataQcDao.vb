' Reads quality-control measurements from DATA_QC for printing, joined with the meter location,
' ward and measuring-user tables through the inherited DB object. The two serial-list methods
' collect the meters that still have undeleted QC data for a ward choice. The data-list query then
' returns the matching rows as a DataSet, filtered by meter, ward and an inclusive day range and
' sorted by a print sort code. SetRecord turns one of those rows into a Record with display text
' for day, time, limits and coded flags. Query methods report through the DB_RET_* codes and leave
' the exception text in Message when they fail.
Imports LogLib
Imports PrintMng.Common.DataQcRpt001Dao
Namespace Common

    ''' <summary>
    ''' SQL is built by string concatenation; every caller-supplied value is embedded with each
    ''' single quote doubled by Replace, and the fixed constants are embedded as quoted literals.
    ''' </summary>
    Public Class DataQcDao : Inherits BaseDao

        ''' <summary>
        ''' Source name passed to the action log when SetRecord fails.
        ''' </summary>
        Private Const CLASS_NAME As String = "DataQcDao"

        '----------------------------------------------
        '   テーブル構造体(DATA_QC)
        '----------------------------------------------
        Public Structure Record

            '------------
            '   表示情報
            '------------

            Public Key As String
            Public SerialNo As String
            Public ByotoName As String
            Public MachineName As String
            Public MeasDay As String
            Public MeasTime As String

            ''' <summary>
            ''' Display forms made by DateConvert and TimeConvert; MeasDay and MeasTime keep the raw
            ''' column text.
            ''' </summary>
            Public MeasDayConv As String
            Public MeasTimeConv As String
            Public MeasValue As Integer

            ''' <summary>
            ''' For QCPass, ContMark, HiLoFlg and ReagentType, SetRecord stores -1 when the column
            ''' is null or empty before looking up the matching name, while DelMark and TempErrMark
            ''' fall back to 0.
            ''' </summary>
            Public QCPass As Integer
            Public QCPassName As String

            Public ContMark As Integer
            Public ContMarkName As String

            Public DelMark As Integer

            Public TempErrMark As Integer
            Public TempErrMarkName As String

            Public HiLoFlg As Integer
            Public HiLoFlgName As String

            Public SensorLotNo As String
            Public ReagentLotNo As String

            Public MeasUserID As String
            Public MeasUserName As String
            Public QCMeasSeq As Integer

            Public ReagentType As Integer
            Public ReagentTypeName As String

            ''' <summary>
            ''' Kept as strings so one field can hold a rounded whole number, text that would not
            ''' convert, or "-" when the column is empty.
            ''' </summary>
            Public UpperLimit As String
            Public LowerLimit As String

            ''' <summary>
            ''' Filled with the yyyy/MM/dd form of the expiry columns, or the raw text when it is
            ''' too short to convert.
            ''' </summary>
            Public ReagentExpiryDate As String
            Public SensorExpiryDate As String
            Public ByotoId As String


        End Structure

        ''' <summary>
        ''' Query results: 1 when rows were found, 2 when an exception was caught (text in Message),
        ''' 3 when the query ran but nothing matched.
        ''' </summary>
        Public Const DB_RET_OK As Integer = 1
        Public Const DB_RET_ERR As Integer = 2
        Public Const DB_RET_NO_REC As Integer = 3

        ''' <summary>
        ''' The DB_RET_* codes as an enum, for the callers that compare against it.
        ''' </summary>
        Public Enum ReturnCode As Integer
            Success = DB_RET_OK
            Fail = DB_RET_ERR
            NoRecord = DB_RET_NO_REC
        End Enum

        ''' <summary>
        ''' 試験紙種類 (REAGENT_TYPE), the values of PrintMngConst.REAGENT_TYPE_*
        ''' </summary>
        Public Enum ReagentType As Integer
            NONE = PrintMngConst.REAGENT_TYPE_NONE
            LOW = PrintMngConst.REAGENT_TYPE_LOW
            NORMAL = PrintMngConst.REAGENT_TYPE_NORMAL
            HIGH = PrintMngConst.REAGENT_TYPE_HIGH
        End Enum

        '------------------------------------------
        '   定数定義
        '------------------------------------------
        '   削除区分
        Public Const DEL_MARK_NO As Integer = 0
        ''' <summary>
        ''' Only DEL_MARK_NO is used by the queries here, embedded in quotes so the filter reads
        ''' DEL_MARK = '0'; rows marked 1 or 9 are left out alike.
        ''' </summary>
        Public Const DEL_MARK_DELL As Integer = 1
        Public Const DEL_MARK_DELL_SOFT As Integer = 9

        '----------------------------
        '   private公開変数
        '----------------------------
        Private _Message As String

        ''' <summary>
        ''' Holds the text of the last caught exception and is never cleared on success, so it is
        ''' only meaningful right after DB_RET_ERR or a throw from SetRecord.
        ''' </summary>
        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal Value As String)
                _Message = Value
            End Set
        End Property
        '********************************************************************************
        '   名称: QC対象のMACHINE NO取得
        '-------------------------------------------------------------------------------
        '   機能: QC対象のMACHINE NOを取得する
        '-------------------------------------------------------------------------------
        '   引数: arySerialNo    - QC DATA MACHINE一覧(MACHINE NOとMACHINE NAMEのセット)
        '-------------------------------------------------------------------------------
        '   戻値: Integer            - 処理結果
        '********************************************************************************
        Function GetSerialNoList(ByVal strByotoID As String, ByRef arySerialNo As ArrayList) As Integer

            ' Appends one "serial (ward, meter)" string per meter to arySerialNo without clearing
            ' it first, so the NO_REC test also counts entries the caller put there beforehand.
            Try

                Dim strSQL As String = ""
                Dim byotoName As String = ""
                Dim machineName As String = ""

                '-----------------------------------------------
                '   Machine No  病棟一覧Object生成
                '-----------------------------------------------
                If strByotoID.Equals("-9") Then
                    ' Ward choice "-9" uses LEFT JOINs, so meters with QC data but no row in
                    ' INF_POCT_METER_LOCATION are still listed, with null ward and machine names.
                    strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                    strSQL += " FROM (( "
                    strSQL += "     SELECT DISTINCT SERIAL_NO  "
                    strSQL += "     FROM DATA_QC "
                    strSQL += "     WHERE DEL_MARK  = '" & DEL_MARK_NO & "') a LEFT JOIN INF_POCT_METER_LOCATION b "
                    strSQL += "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    strSQL += "   ON b.BYOTO_ID = c.BYOTO_ID  "
                    strSQL += " ORDER BY a.SERIAL_NO "

                Else
                    ' Every other choice INNER JOINs the location table, dropping meters without a
                    ' location; "-2" keeps all located meters and any other value keeps only that
                    ' BYOTO_ID.
                    strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                    strSQL += " FROM (( "
                    strSQL += "     SELECT DISTINCT SERIAL_NO  "
                    strSQL += "     FROM DATA_QC "
                    strSQL += "     WHERE DEL_MARK  = '" & DEL_MARK_NO & "') a INNER JOIN INF_POCT_METER_LOCATION b "
                    strSQL += "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    strSQL += "   ON b.BYOTO_ID = c.BYOTO_ID  "
                    If Not strByotoID.Equals("-2") Then
                        ' The ward id is the one caller value in this query; doubling its quotes
                        ' keeps it inside the SQL literal.
                        strSQL = strSQL + " WHERE b.BYOTO_ID = '" + Replace(strByotoID, "'", "''") + "' "
                    End If
                    strSQL += " ORDER BY a.SERIAL_NO "
                End If

                ' The DISTINCT subquery yields each undeleted serial once; the joins add one row
                ' per matching location.
                Dim dsList As DataSet = DB.GetDataSet(strSQL)
                For i As Integer = 0 To dsList.Tables(0).Rows.Count - 1
                    ' Concatenating with "" turns DBNull from the outer joins into an empty
                    ' string, which then gets the placeholder; e.g. serial A100 with no location
                    ' row becomes "A100 (Ward not set, Meter not set)".
                    byotoName = dsList.Tables(0).Rows(i)("BYOTO_NAME") & ""
                    machineName = dsList.Tables(0).Rows(i)("MACHINE_NAME") & ""
                    If byotoName.Equals("") Then
                        byotoName = "Ward not set"
                    End If
                    If machineName.Equals("") Then
                        machineName = "Meter not set"
                    End If
                    ' Only the ward and meter names are trimmed; the serial number is used as the
                    ' column returns it.
                    arySerialNo.Add(dsList.Tables(0).Rows(i)("SERIAL_NO") & " (" & Trim(byotoName) & ", " & Trim(machineName) & ")")
                Next

                If arySerialNo.Count = 0 Then
                    Return DB_RET_NO_REC
                End If

                Return DB_RET_OK
            Catch ex As Exception
                ' Any failure, including a null list passed in, ends here and yields DB_RET_ERR.
                Message = ex.Message
                Return DB_RET_ERR
            End Try


        End Function
        ''' <summary>
        ''' Runs the same query with the same ward rules as GetSerialNoList, but collects only the
        ''' bare serial numbers, in SERIAL_NO order.
        ''' </summary>
        Function GetSerialNoOnlyList(ByVal strByotoID As String, ByRef arySerialNo As ArrayList) As Integer

            Try

                Dim strSQL As String = ""
                Dim byotoName As String = ""
                Dim machineName As String = ""

                '-----------------------------------------------
                '   Machine No  病棟一覧Object生成
                '-----------------------------------------------
                If strByotoID.Equals("-9") Then
                    strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                    strSQL += " FROM (( "
                    strSQL += "     SELECT DISTINCT SERIAL_NO  "
                    strSQL += "     FROM DATA_QC "
                    strSQL += "     WHERE DEL_MARK  = '" & DEL_MARK_NO & "') a LEFT JOIN INF_POCT_METER_LOCATION b "
                    strSQL += "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    strSQL += "   ON b.BYOTO_ID = c.BYOTO_ID  "
                    strSQL += " ORDER BY a.SERIAL_NO "

                Else
                    strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                    strSQL += " FROM (( "
                    strSQL += "     SELECT DISTINCT SERIAL_NO  "
                    strSQL += "     FROM DATA_QC "
                    strSQL += "     WHERE DEL_MARK  = '" & DEL_MARK_NO & "') a INNER JOIN INF_POCT_METER_LOCATION b "
                    strSQL += "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    strSQL += "   ON b.BYOTO_ID = c.BYOTO_ID  "
                    If Not strByotoID.Equals("-2") Then
                        strSQL = strSQL + " WHERE b.BYOTO_ID = '" + Replace(strByotoID, "'", "''") + "' "
                    End If
                    strSQL += " ORDER BY a.SERIAL_NO "
                End If

                Dim dsList As DataSet = DB.GetDataSet(strSQL)
                For i As Integer = 0 To dsList.Tables(0).Rows.Count - 1
                    byotoName = dsList.Tables(0).Rows(i)("BYOTO_NAME") & ""
                    machineName = dsList.Tables(0).Rows(i)("MACHINE_NAME") & ""
                    If byotoName.Equals("") Then
                        byotoName = "Ward not set"
                    End If
                    If machineName.Equals("") Then
                        machineName = "Meter not set"
                    End If
                    ' Adds the column value itself, so the list items are whatever type the
                    ' provider returns for SERIAL_NO, not the formatted strings of
                    ' GetSerialNoList.
                    arySerialNo.Add(dsList.Tables(0).Rows(i)("SERIAL_NO"))
                Next

                If arySerialNo.Count = 0 Then
                    Return DB_RET_NO_REC
                End If

                Return DB_RET_OK
            Catch ex As Exception
                Message = ex.Message
                Return DB_RET_ERR
            End Try


        End Function
        ''' <summary>
        ''' Fills userDS with undeleted rows whose MEAS_DAY lies between the two bounds inclusive,
        ''' for one meter or for all when strSerialNo is empty. The ward choices match
        ''' GetSerialNoList, plus "-1" for rows with no ward name.
        ''' </summary>
        Function GetQCDataList(ByVal strSerialNo As String, ByVal strByotoID As String, ByVal strStrDate As String, ByVal strEndDate As String, _
                               ByRef userDS As DataSet, Optional ByVal prmQcPrintSortDiv As String = "") As Integer

            Try

                Dim sSQL As String = ""

                '-----------------------------------------------
                '   Machine No  病棟一覧Object生成
                '-----------------------------------------------
                If strByotoID.Equals("-9") Then
                    sSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
                    sSQL += " FROM ((( SELECT * FROM DATA_QC "
                    ' MEAS_DAY is compared as text, so the bounds must have the same fixed-width
                    ' form as the stored values; with eight-digit yyyyMMdd text, the string order
                    ' matches day order.
                    sSQL += " WHERE (MEAS_DAY >= '" & Replace(strStrDate, "'", "''") & "' AND MEAS_DAY <= '" & Replace(strEndDate, "'", "''") & "') "
                    sSQL += "   AND DEL_MARK  = '" & DEL_MARK_NO & "' "
                    If Not strSerialNo.Equals("") Then
                        sSQL += "   AND SERIAL_NO = '" & Replace(strSerialNo, "'", "''") & "' "
                    End If
                    sSQL += " ) a LEFT JOIN INF_POCT_METER_LOCATION b "
                    sSQL += " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    sSQL += " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
                    sSQL += " ON a.MEAS_USERID = d.USER_ID  "

                Else
                    sSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
                    sSQL += " FROM ((( SELECT * FROM DATA_QC "
                    sSQL += " WHERE (MEAS_DAY >= '" & Replace(strStrDate, "'", "''") & "' AND MEAS_DAY <= '" & Replace(strEndDate, "'", "''") & "') "
                    sSQL += "   AND DEL_MARK  = '" & DEL_MARK_NO & "' "
                    If Not strSerialNo.Equals("") Then
                        sSQL += "   AND SERIAL_NO = '" & Replace(strSerialNo, "'", "''") & "' "
                    End If
                    sSQL += " ) a INNER JOIN INF_POCT_METER_LOCATION b "
                    sSQL += " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                    sSQL += " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
                    sSQL += " ON a.MEAS_USERID = d.USER_ID  "

                    ' "-1" keeps located meters whose ward has no INF_POCT_BYOTO row, or a null
                    ' name, since the LEFT JOIN leaves BYOTO_NAME null in both cases.
                    If strByotoID.Equals("-1") Then
                        sSQL += " WHERE c.BYOTO_NAME IS NULL "
                    ElseIf Not strByotoID.Equals("-2") Then
                        sSQL = sSQL + " WHERE b.BYOTO_ID = '" + Replace(strByotoID, "'", "''") + "' "
                    End If
                End If
                '検査日時降順
                Select Case prmQcPrintSortDiv
                    ' Sort codes: "0" newest first, "1" day then reagent type, "2" reagent type
                    ' then newest, "3" and "4" serial ascending and descending, "5" and "6"
                    ' serial, reagent type and oldest first; anything else, including the default
                    ' "", sorts by ward id then newest.
                    Case "0"
                        sSQL += " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "
                    Case "1"
                        sSQL += " ORDER BY a.MEAS_DAY DESC, a.REAGENT_TYPE DESC "
                    Case "2"
                        sSQL += " ORDER BY  a.REAGENT_TYPE DESC , a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "
                    Case "3"
                        sSQL += " ORDER BY  a.SERIAL_NO "
                    Case "4"
                        sSQL += " ORDER BY  a.SERIAL_NO DESC "
                    Case "5"
                        sSQL += " ORDER BY  a.SERIAL_NO , a.REAGENT_TYPE , a.MEAS_DAY , a.MEAS_TIME , a.QC_MEAS_SEQ "
                    Case "6"
                        ' Code "6" gives exactly the same order as "5".
                        sSQL += " ORDER BY  a.SERIAL_NO , a.REAGENT_TYPE , a.MEAS_DAY , a.MEAS_TIME , a.QC_MEAS_SEQ "
                    Case Else
                        sSQL += " ORDER BY b.BYOTO_ID, a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "

                End Select

                ' On DB_RET_NO_REC, userDS still holds the empty result set rather than Nothing.
                userDS = DB.GetDataSet(sSQL)

                If userDS.Tables(0).Rows.Count = 0 Then
                    Return DB_RET_NO_REC
                End If

                Return DB_RET_OK

            Catch ex As Exception
                ' Writes the backing field directly, which has the same effect as setting Message.
                _Message = ex.Message
                Return DB_RET_ERR
            End Try

        End Function
        ''' <summary>
        ''' Copies one row from GetQCDataList into tQCDataInfo. The row must have the DATA_QC
        ''' columns plus BYOTO_ID, BYOTO_NAME, MACHINE_NAME and USER_NAME, or the lookup throws. A
        ''' failure partway through leaves the fields set so far already changed.
        ''' </summary>
        Sub SetRecord(ByVal dtRow As DataRow, ByRef tQCDataInfo As Record)

            Try

                ' Key joins serial, raw day and raw time with commas; e.g. A100, 12340506 and 0930
                ' give "A100,12340506,0930".
                tQCDataInfo.Key = dtRow("SERIAL_NO") & "," & dtRow("MEAS_DAY") & "," & dtRow("MEAS_TIME")

                tQCDataInfo.SerialNo = dtRow("SERIAL_NO") & ""
                tQCDataInfo.ByotoName = dtRow("BYOTO_NAME") & ""
                tQCDataInfo.ByotoId = dtRow("BYOTO_ID") & ""
                tQCDataInfo.MachineName = dtRow("MACHINE_NAME") & ""
                tQCDataInfo.MeasDay = dtRow("MEAS_DAY") & ""
                tQCDataInfo.MeasTime = dtRow("MEAS_TIME") & ""

                tQCDataInfo.MeasDayConv = DateConvert(dtRow("MEAS_DAY") & "", True)
                tQCDataInfo.MeasTimeConv = TimeConvert(dtRow("MEAS_TIME") & "", True)
                ' MEAS_VALUE is assigned without an empty check, so a null value raises and goes
                ' to the logging catch below.
                tQCDataInfo.MeasValue = dtRow("MEAS_VALUE")

                ' Testing the text form catches both DBNull and empty values before the Integer
                ' assignment, which would fail on either.
                If Not (dtRow("QC_PASS") & "").Equals("") Then
                    tQCDataInfo.QCPass = dtRow("QC_PASS")
                Else
                    tQCDataInfo.QCPass = -1
                End If
                tQCDataInfo.QCPassName = GetQCPassName(tQCDataInfo.QCPass)

                If Not (dtRow("CONT_MARK") & "").Equals("") Then
                    tQCDataInfo.ContMark = dtRow("CONT_MARK")
                Else
                    tQCDataInfo.ContMark = -1
                End If
                tQCDataInfo.ContMarkName = GetContMarkName(tQCDataInfo.ContMark)

                ' A missing delete mark is treated as 0, the same as DEL_MARK_NO.
                If Not (dtRow("DEL_MARK") & "").Equals("") Then
                    tQCDataInfo.DelMark = dtRow("DEL_MARK")
                Else
                    tQCDataInfo.DelMark = 0
                End If
                If Not (dtRow("TEMP_ERR_MARK") & "").Equals("") Then
                    tQCDataInfo.TempErrMark = dtRow("TEMP_ERR_MARK")
                Else
                    tQCDataInfo.TempErrMark = 0
                End If
                tQCDataInfo.TempErrMarkName = GetTempErrMarkName(tQCDataInfo.TempErrMark)

                If Not (dtRow("HL_FLG") & "").Equals("") Then
                    tQCDataInfo.HiLoFlg = dtRow("HL_FLG")
                Else
                    tQCDataInfo.HiLoFlg = -1
                End If
                tQCDataInfo.HiLoFlgName = GetHiLoFlgName(tQCDataInfo.HiLoFlg)

                tQCDataInfo.SensorLotNo = dtRow("SENSOR_LOTNO") & ""
                tQCDataInfo.ReagentLotNo = dtRow("REAGENT_LOTNO") & ""
                tQCDataInfo.MeasUserID = dtRow("MEAS_USERID") & ""
                tQCDataInfo.MeasUserName = dtRow("USER_NAME") & ""
                tQCDataInfo.QCMeasSeq = dtRow("QC_MEAS_SEQ") & ""

                If Not (dtRow("REAGENT_TYPE") & "").Equals("") Then
                    tQCDataInfo.ReagentType = dtRow("REAGENT_TYPE")
                Else
                    tQCDataInfo.ReagentType = -1
                End If
                tQCDataInfo.ReagentTypeName = GetReagentTypeName(tQCDataInfo.ReagentType)


                '----------------------------------------------------------------
                '   UpperLimitをstring型に変更してから認識する
                '----------------------------------------------------------------
                If Not (dtRow("UPPER_LIMIT") & "").Equals("") Then
                    ' CInt on the text rounds decimals, e.g. "12.6" is stored as "13"; text that
                    ' CInt cannot parse raises inside this inner Try and is kept unchanged
                    ' instead.
                    Try
                        tQCDataInfo.UpperLimit = CInt(dtRow("UPPER_LIMIT") & "")
                    Catch ex As Exception
                        tQCDataInfo.UpperLimit = dtRow("UPPER_LIMIT") & ""
                    End Try
                Else
                    ' A null or empty limit is shown as "-".
                    tQCDataInfo.UpperLimit = "-"
                End If

                '----------------------------------------------------------------
                '   LowerLimitをstring型に変更してから認識する
                '----------------------------------------------------------------
                If Not (dtRow("LOWER_LIMIT") & "").Equals("") Then
                    Try
                        tQCDataInfo.LowerLimit = CInt(dtRow("LOWER_LIMIT") & "")
                    Catch ex As Exception
                        tQCDataInfo.LowerLimit = dtRow("LOWER_LIMIT") & ""
                    End Try
                Else
                    tQCDataInfo.LowerLimit = "-"
                End If

                ' The reagent expiry column is read under the name REGENT_EXPRY_DATE; both expiry
                ' values pass through DateConvert, so short or empty text stays as it is.
                tQCDataInfo.ReagentExpiryDate = DateConvert(dtRow("REGENT_EXPRY_DATE") & "", True)
                tQCDataInfo.SensorExpiryDate = DateConvert(dtRow("SENSOR_EXPRY_DATE") & "", True)

            Catch ex As Exception
                '   例外が発生したらログを書き込み、例外を上げる
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.OperationLog, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                ' After logging, the message is kept and the exception is rethrown, so callers see
                ' the failure instead of a half-filled Record.
                _Message = ex.Message

                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' 日付表示フォーマット (yyyyMMdd → yyyy/MM/dd; bZeroFlg False: yyyy/M/d), as 015's QCCommon.
        ''' Text that does not fit is returned unchanged.
        ''' </summary>
        Private Shared Function DateConvert(ByVal strDate As String, Optional ByVal bZeroFlg As Boolean = True) As String
            ' Converts eight-digit day text, e.g. "12340506" to "1234/05/06", or "1234/5/6" when
            ' bZeroFlg is False. Characters past the eighth are dropped, and text too short for
            ' Substring throws inside the Try and is returned unchanged.
            Try
                If bZeroFlg = False Then
                    Return strDate.Substring(0, 4) & "/" & CInt(strDate.Substring(4, 2)).ToString & "/" & CInt(strDate.Substring(6, 2)).ToString
                End If
                Return strDate.Substring(0, 4) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(6, 2)
            Catch ex As Exception
            End Try
            Return strDate
        End Function

        ''' <summary>
        ''' 時間表示フォーマット (HHmm → HH:mm; bZeroFlg False: H:m), as 015's QCCommon.
        ''' Text that does not fit is returned unchanged.
        ''' </summary>
        Private Shared Function TimeConvert(ByVal strTime As String, Optional ByVal bZeroFlg As Boolean = True) As String
            ' Converts four-digit time text, e.g. "0930" to "09:30", or "9:30" when bZeroFlg is
            ' False. A longer value such as "093015" loses its seconds, and text shorter than four
            ' characters is returned unchanged.
            Try
                If bZeroFlg = False Then
                    Return (CInt(strTime.Substring(0, 2))).ToString & ":" & CInt(strTime.Substring(2, 2)).ToString
                End If
                ' The substring is already two characters long, so PadLeft never changes it here.
                Return strTime.Substring(0, 2).PadLeft(2, "0"c) & ":" & strTime.Substring(2, 2)
            Catch ex As Exception
            End Try
            Return strTime
        End Function

    End Class


End Namespace
