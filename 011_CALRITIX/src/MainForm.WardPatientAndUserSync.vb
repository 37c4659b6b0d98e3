Option Explicit On

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ' Classname

    '''=========================================================================
    '''<summary>Register synchronous patient information per Ward.</summary>
    ''' <param name="tByotoInfo">(OUT)Ward settings information</param>
    ''' <returns>True:Normal end、False:Abnormal end</returns>
    '''=========================================================================
    Public Function blUpdateSyncPInfoByoto(ByRef tByotoInfo As MyByoto.ByotoInfo) As Boolean
        ' Constant
        Dim strTBL_INF_PATIENT As String = "INF_PATIENT"                   ' Patient information table
        Dim strTBL_INF_TIMEZONE As String = "INF_TIMEZONE"                 ' Timezone Definition Information Table
        Dim strTBL_INF_CONFIG As String = "INF_CONFIG"                    ' Personal Settings Table
        Dim strTBL_WORK_POCT_PNAME_SYNC As String = "WORK_POCT_PNAME_SYNC"  ' POC-T Synchronous patient information table
        Dim strLAST_ACCESS_DATETIME As String = "LAST_ACCESS_DATETIME"           ' LAST_ACCESS_DATETIME

        ' Check Variable
        Dim objDBCA As New Common.DBCommon          ' DBCommon class
        Dim tblINF_PATIENT As New DataTable         ' INF_PATIENT Table
        Dim tblWork As New DataTable                ' Work Table

        Dim strWork As String
        Dim strSQLSelect As String
        Dim strSQLInsert As String
        Dim strSQLInsertValue As String
        Dim intRecordCount As Integer
        Dim lngWork As Integer
        Dim i As Integer
        Dim j As Integer

        Dim blResult As Boolean

        ' Initialization
        blResult = False
        ' A failed connection returns False before any ward is touched, and nothing is logged for
        ' it.
        Try
            objDBCA.Connect()
        Catch ex As Exception
            blResult = False
            Return blResult
        End Try
        Try
            ' Initialization
            strSQLSelect = ""
            strWork = ""
            ' Each ward is committed in its own transaction. If a later ward fails, the wards
            ' already committed stay in the work table even though the function returns False.
            For j = 0 To tByotoInfo.ByotoList.Count - 1
                ' A ward with all three keywords empty is skipped. Without this check the WHERE
                ' clause would be an empty "( )" and the query would fail.
                If CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword1.Equals("") And CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword2.Equals("") And CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword3.Equals("") Then
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoByoto", 2, "Keywordsなし(" & CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).ByotoName & ")...")
                    Continue For
                End If

                ' TOP 100 together with ORDER BY LAST_ACCESS_DATETIME DESC keeps the 100 patients
                ' accessed most recently in the ward.
                strSQLSelect = "SELECT TOP " & MAX_SYNC_INFO
                strSQLSelect = strSQLSelect & " X.PATIENT_ID AS PATIENT_ID, "                    ' Patient ID
                strSQLSelect = strSQLSelect & " X.NAME_KANA as NAME_KANA, "                    ' Kana Name
                strSQLSelect = strSQLSelect & " Z.NORMAL_MIN1 as NORMAL_MIN, "                    ' Normal Limits 1 lower limit
                strSQLSelect = strSQLSelect & " Z.NORMAL_MAX1 as NORMAL_MAX, "                  ' Normal Limits 1 upper limit
                strSQLSelect = strSQLSelect & " Y.ZONE_01 as ZONE_01, "                          ' Time Period 01
                strSQLSelect = strSQLSelect & " Y.ZONE_02 as ZONE_02, "                          ' Time Period 02
                strSQLSelect = strSQLSelect & " Y.ZONE_03 as ZONE_03, "                          ' Time Period 03
                strSQLSelect = strSQLSelect & " Y.ZONE_04 as ZONE_04, "                          ' Time Period 04
                strSQLSelect = strSQLSelect & " Y.ZONE_05 as ZONE_05, "                          ' Time Period 05
                strSQLSelect = strSQLSelect & " Y.ZONE_06 as ZONE_06, "                          ' Time Period 06
                strSQLSelect = strSQLSelect & " Y.ZONE_07 as ZONE_07, "                          ' Time Period 07
                strSQLSelect = strSQLSelect & " Y.ZONE_08 as ZONE_08 "                           ' Time Period 08
                strSQLSelect = strSQLSelect & "  FROM ("
                strSQLSelect = strSQLSelect & strTBL_INF_PATIENT
                ' The outer joins keep patients that have no time zone or config row. Their ZONE
                ' and NORMAL columns come back null, and the Convert.ToString calls below write
                ' null zones as empty strings.
                strSQLSelect = strSQLSelect & "  X LEFT OUTER JOIN "
                strSQLSelect = strSQLSelect & strTBL_INF_TIMEZONE
                strSQLSelect = strSQLSelect & "  Y ON X.PATIENT_ID = Y.PATIENT_ID) "
                strSQLSelect = strSQLSelect & "  LEFT OUTER JOIN "
                strSQLSelect = strSQLSelect & strTBL_INF_CONFIG
                strSQLSelect = strSQLSelect & "  Z ON X.PATIENT_ID = Z.PATIENT_ID "
                strSQLSelect = strSQLSelect & "  WHERE ( "

                ' The pattern must be reset for every ward, or the previous ward's keywords would
                ' carry over.
                strWork = ""
                ' Keywords go into LIKE, so any wildcard in a keyword widens the match. Single
                ' quotes are doubled so a quote in a keyword cannot end the literal. Non-empty
                ' keywords are joined with OR, in the order 1, 2, 3.
                If Not CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword1.Equals("") Then
                    strWork = " X.BYOTO_CODE LIKE '" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword1, "'", "''") & "' "
                End If
                If Not CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword2.Equals("") Then
                    If Not strWork.Equals("") Then
                        strWork = strWork & " OR X.BYOTO_CODE LIKE '" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword2, "'", "''") & "' "
                    Else
                        strWork = " X.BYOTO_CODE LIKE '" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword2, "'", "''") & "' "
                    End If
                End If
                If Not CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword3.Equals("") Then
                    If Not strWork.Equals("") Then
                        strWork = strWork & " OR X.BYOTO_CODE LIKE '" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword3, "'", "''") & "' "
                    Else
                        strWork = " X.BYOTO_CODE LIKE '" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).Keyword3, "'", "''") & "' "
                    End If
                End If
                strSQLSelect = strSQLSelect & strWork
                strSQLSelect = strSQLSelect & " ) "
                strSQLSelect = strSQLSelect & "  ORDER BY "
                strSQLSelect = strSQLSelect & strLAST_ACCESS_DATETIME
                strSQLSelect = strSQLSelect & "  DESC"

                tblINF_PATIENT = objDBCA.GetDataTable(strSQLSelect)

                ' A ward with no matching patients only logs a message and writes nothing.
                If tblINF_PATIENT.Rows.Count <> 0 Then
                    intRecordCount = tblINF_PATIENT.Rows.Count
                    ' The query already returns at most MAX_SYNC_INFO rows, the same cap as here.
                    If intRecordCount > MAX_SYNC_INFO Then
                        intRecordCount = MAX_SYNC_INFO
                    End If


                    ' Create First Insert Query
                    strSQLInsert = "INSERT INTO " & strTBL_WORK_POCT_PNAME_SYNC & "("
                    strSQLInsert = strSQLInsert & "BYOTO_ID,"                     ' Byoto ID
                    strSQLInsert = strSQLInsert & "SYNC_ID,"                      ' Synchronous ID
                    strSQLInsert = strSQLInsert & "PATIENT_KANA,"                      ' Patient kana
                    strSQLInsert = strSQLInsert & "PNAME_DISPLAY,"                     ' Patient name for fspread display
                    strSQLInsert = strSQLInsert & "ID_TYPE,"                    ' ID type# (Admin、Outpatient、Inpatient、Patient、Other)
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK1,"                     ' Time Period 1
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK2,"                     ' Time Period 2
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK3,"                       ' Time Period3
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK4,"                       ' Time Period4
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK5,"                       ' Time Period5
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK6,"                       ' Time Period6
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK7,"                       ' Time Period7
                    strSQLInsert = strSQLInsert & "MEAS_TIMEBLOCK8,"                       ' Time Period8
                    strSQLInsert = strSQLInsert & "TARGET_LOWER_LIMIT,"                        ' Lower Limit
                    strSQLInsert = strSQLInsert & "TARGET_UPPER_LIMIT"                        ' Upper Limit
                    strSQLInsert = strSQLInsert & ") VALUES ("

                    Try
                        'Begin Transaction
                        objDBCA.BeginTransaction()

                        ' The loop counts from 1, so rows are read as i - 1.
                        For i = 1 To intRecordCount
                            ' Create Insert Query value 
                            strSQLInsertValue = strSQLInsert
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).ByotoID, "'", "''") & "', " ' Ward ID
                            ' SYNC_ID is filled with the patient ID.
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("PATIENT_ID")), "'", "''") & "', " ' Synchronous ID
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("NAME_KANA")), "'", "''") & "', " ' Patient kana
                            ' PNAME_DISPLAY and ID_TYPE are always written as the text '0'.
                            strSQLInsertValue = strSQLInsertValue & "'" & 0 & "', " 'Patient name for fspread display
                            strSQLInsertValue = strSQLInsertValue & "'" & 0 & "', " 'ID type# (Admin、Outpatient、Inpatient、Patient、Other)
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_01")), "'", "''") & "', " 'Time Period 1
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_02")), "'", "''") & "', " 'Time Period 2
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_03")), "'", "''") & "', " 'Time Period 3
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_04")), "'", "''") & "', " 'Time Period 4
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_05")), "'", "''") & "', " 'Time Period 5
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_06")), "'", "''") & "', " 'Time Period 6
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_07")), "'", "''") & "', " 'Time Period 7
                            strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("ZONE_08")), "'", "''") & "', " 'Time Period 8


                            ' Val reads only the leading number of the text. For example, "95.5
                            ' mg" gives 95.5, and CInt rounds it to 96. Text with no leading
                            ' number gives 0, which is below 10, so the default 70 is used.
                            lngWork = CInt(Val(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("NORMAL_MIN"), Globalization.CultureInfo.InvariantCulture)))
                            If (lngWork < MIN_LOW_VALUE Or MAX_LOW_VALUE < lngWork) Then
                                lngWork = Def_LOW_VALUE
                            End If
                            ' The limits are inserted as bare numbers with no quotes, unlike the
                            ' other columns.
                            strSQLInsertValue = strSQLInsertValue & "" & lngWork.ToString() & ", "

                            ' Same rule for the upper limit. For example, 150 gives 180, and 800
                            ' is kept.
                            lngWork = CInt(Val(Convert.ToString(tblINF_PATIENT.Rows(i - 1).Item("NORMAL_MAX"), Globalization.CultureInfo.InvariantCulture)))
                            If (lngWork < MIN_HIGH_VALUE Or MAX_HIGH_VALUE < lngWork) Then
                                lngWork = Def_HIGH_VALUE
                            End If
                            strSQLInsertValue = strSQLInsertValue & "" & lngWork.ToString()

                            strSQLInsertValue = strSQLInsertValue & ")"

                            ' Execute Insert Query 
                            objDBCA.ExecuteSQL(strSQLInsertValue)
                        Next

                        'Commit Transaction
                        objDBCA.CommitTransaction()

                        ' Output Log
                        MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoByoto", 2, "Register " & intRecordCount & " data.(" & CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).ByotoName & ")...")
                    Catch excp As Exception
                        'Rollback Transaction
                        Try
                            ' Rollback undoes only the current ward's inserts.
                            objDBCA.RollbackTransaction()
                            ' Disconnect with Database
                            objDBCA.Disconnect()
                        Catch ex As Exception
                            'Nothing to do
                        End Try
                        ' Set Return Value
                        blResult = False
                        ' Output Log
                        MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoByoto", 1, "Error occurred when exporting synchronous patient information:" & excp.Message)

                        Return blResult
                    End Try
                Else
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoByoto", 2, "No synchronous patient information(" & CType(tByotoInfo.ByotoList(j), MyByoto.ByotoListInfo).ByotoName & ")...")
                End If
            Next

        Catch ex As Exception
            ' Disconnect with Database
            Try
                objDBCA.Disconnect()
            Catch excpt As Exception
                'Nothing to do
            End Try

            ' Set Return Value
            blResult = False

            ' Output Log
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoByoto", 2, "Unexpected error occurred when updating synchronous patient information (every ward):" & ex.Message)
            Return blResult
        End Try

        ' Disconnect with Database
        Try
            objDBCA.Disconnect()
        Catch excpt As Exception
            'Nothing to do
        End Try

        ' Set Return Value
        blResult = True

        Return blResult
    End Function

    '''=========================================================================
    '''<summary>Register synchronous user information</summary>
    ''' <param name="strSerialNo">PU Serial number</param>
    ''' <returns>True:Normal end、False:Abnormal end</returns>
    '''=========================================================================
    Public Function blUpdateSyncNInfoPrecedence(Optional ByVal strSerialNo As String = "") As Boolean
        ' Flow: check the update right for this PC, register the full user list, then register per
        ' ward if ward use is on, and always release the right once it was held and a step has
        ' run.
        Try
            ' Check Variable
            Dim intRet As Integer                           ' Return Value
            Dim objMyPUSetting As New MyPUSetting           ' MyPUSetting class
            Dim blUpdateByoto As Boolean                    ' Byoto Available Flag
            Dim objMyByoto As New MyByoto                   ' MyByoto class
            Dim tInfo As New MyByoto.ByotoInfo              ' Ward information
            Dim blRet As Boolean                            ' Return Value of User transfer
            Dim blUpdateUserRights As Boolean               ' Synchronous user information DB update right

            ' (In case of a tools connection) Acquisition of PC name
            If Not strSerialNo.Equals("") Then
                ' The right is held under the machine name plus "_" plus the serial number. For
                ' example, PC01 with serial 123 gives "PC01_123". With no serial, the machine name
                ' alone is the key.
                strSerialNo = "_" & strSerialNo
            End If

            ' Initial Value
            blUpdateUserRights = False

            ' Check whether Synchronous user information DB update right exists

            intRet = objMyPUSetting.GetDBUpdateRightsUser(Environment.MachineName & strSerialNo, blUpdateUserRights)

            ' Process when error occurs
            If intRet = -1 Then
                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when obtaining synchronous user information right." & objMyPUSetting.Message)

                ' Set Return Value
                blUpdateSyncNInfoPrecedence = False

                ' An error while reading the right returns False, and nothing is released because
                ' nothing was taken.
                Exit Function
            End If

            ' When Synchronous user information DB update right is non-existent
            If blUpdateUserRights = False Then
                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 2, "No synchronous user information DB update right.")

                ' Check Synchronous user information DB update right timeout
                intRet = objMyPUSetting.CheckDBUpdateTimeoutUser()

                ' Process when error occurs
                If intRet = -1 Then
                    ' Output Log
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when checking synchronous patient information DB update right timeout check." & objMyPUSetting.Message)

                    ' Set Return Value
                    blUpdateSyncNInfoPrecedence = False

                    ' Without the right, only the timeout check runs. The function returns False
                    ' whatever that check finds.
                    Exit Function
                End If

                ' Set Return Value
                blUpdateSyncNInfoPrecedence = False

                Exit Function
            End If


            ' Confirm on the Ward settings table
            blUpdateByoto = False
            ' An error while reading the ward settings is logged and treated as ward use off. The
            ' full registration still runs.
            intRet = objMyByoto.CheckByotoSetting(blUpdateByoto, tInfo, 1)
            If intRet = -1 Then
                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when checking ward settings." & objMyByoto.Message)
                blUpdateByoto = False
            End If

            ' Register synchronous user information for all data. (If Byoto Available Flag is ON, Synchronous User Information will be registered per Ward.)
            ' Output Log
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 2, "Register synchronous user information for all data.")
            ' The full list is registered before the per-ward lists. If it fails, the per-ward
            ' step is skipped.
            blRet = blUpdateSyncNInfoData()

            ' Every exit after the right is held calls InitDBUpdateRightsUser with the same key
            ' that was checked above.
            If blRet = False Then
                ' Synchronous user information DB update right initialization
                objMyPUSetting.InitDBUpdateRightsUser(Environment.MachineName & strSerialNo)

                blUpdateSyncNInfoPrecedence = blRet

                Exit Function
            End If


            ' Register synchronous user information for each ward
            If blUpdateByoto = True Then

                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 2, "Register synchronous user information per ward.")
                blRet = blUpdateSyncNInfoByotoData(tInfo)

                If blRet = False Then
                    ' Synchronous user information DB update right initialization
                    objMyPUSetting.InitDBUpdateRightsUser(Environment.MachineName & strSerialNo)

                    blUpdateSyncNInfoPrecedence = blRet

                    Exit Function
                End If
            End If

            ' Synchronous user information DB update right initialization
            objMyPUSetting.InitDBUpdateRightsUser(Environment.MachineName & strSerialNo)

            ' When the per-ward step ran, the result is its result. Otherwise it is the result of
            ' the full registration.
            blUpdateSyncNInfoPrecedence = blRet

        Catch ex As Exception
            ' Set Return Value
            blUpdateSyncNInfoPrecedence = False

        End Try
    End Function


    '''=========================================================================
    '''<summary>Register synchronous user information(full).</summary>
    ''' <returns>True:Normal end、False:Abnormal end</returns>
    '''=========================================================================
    Public Function blUpdateSyncNInfoDataPrecedence() As Boolean
        ' Constant
        Dim strTBL_INF_MEAS_USER As String = "INF_MEAS_USER"                    ' Measured User Information Table
        Dim strTBL_WORK_POCT_UNAME_SYNC As String = "WORK_POCT_UNAME_SYNC"      ' POC-T Synchronous User Information Table
        Dim strLAST_ACCESS_DATETIME As String = "LAST_ACCESS_DATETIME"                ' LAST_ACCESS_DATETIME

        ' Check Variable
        Dim objDBCA As New Common.DBCommon              ' DBCommon class
        Dim tblINF_MEAS_USER As New DataTable           ' INF_MEAS_USER Table
        Dim tblINF_MEAS_USER1 As New DataTable          ' INF_MEAS_USER Table
        Dim tblINF_MEAS_USER2 As New DataTable          ' INF_MEAS_USER Table
        Dim tblWORK_POCT_UNAME_SYNC As DataTable        ' WORK_POCT_UNAME_SYNC Table
        Dim strWork As String = ""
        Dim strSQL As String
        Dim strSQLInsert As String
        Dim strSQLInsertValue As String
        Dim intRecordCount As Integer
        Dim i As Integer

        Dim blResult As Boolean
        Dim objMyByoto As MyByoto

        ' Initialization 
        blUpdateSyncNInfoDataPrecedence = False
        ' make a connection with db
        Try
            ' A failed connection returns False and is not logged.
            objDBCA.Connect()
        Catch ex As Exception
            blUpdateSyncNInfoDataPrecedence = False
            Exit Function
        End Try
        Try
            ' Make byoto class instance
            objMyByoto = New MyByoto

            Dim tByotoInfo As New MyByoto.ByotoInfo
            Dim intRet As Integer           ' Return value

            intRet = objMyByoto.GetByotoInfo(tByotoInfo)
            If intRet = -1 Then
                objDBCA.Disconnect()
                blUpdateSyncNInfoDataPrecedence = False
                Exit Function
            End If
            ' if the use Ward flag on ward information is used, get reserved user information
            If tByotoInfo.UseKbn = "1" Then
                If tByotoInfo.ByotoID >= 1 Then
                    intRet = objMyByoto.GetDataTableinPoctReserveMeasUser(tByotoInfo.ByotoID, tblINF_MEAS_USER1)
                    If intRet = -1 Then
                        ' Output Log
                        MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfoDataPrecedence", 1, "Error occurred when obtaining user information that is set for every ward." & objMyByoto.Message)
                        objDBCA.Disconnect()
                        blUpdateSyncNInfoDataPrecedence = False
                        Exit Function
                    End If
                End If
            End If
            ' if the use Ward flag on ward information is used or not used, get usual userinformation
            intRet = objMyByoto.GetDataTablenotinPoctReserveMeasUser(tByotoInfo.ByotoID, tblINF_MEAS_USER2)
            If intRet = -1 Then
                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfoDataPrecedence", 1, "Error occurred when obtaining usual user information." & objMyByoto.Message)
                objDBCA.Disconnect()
                blUpdateSyncNInfoDataPrecedence = False
                Exit Function
            End If
            ' copy usual user information to reserved user information
            tblINF_MEAS_USER1.Merge(tblINF_MEAS_USER2)
            ' With no users at all, the work table is neither cleared nor created, and the
            ' function returns True.
            If tblINF_MEAS_USER1.Rows.Count <> 0 Then
                'POC-Tの予約情報を更新する場合は
                '該当のWORK_POCT_UNAME_SYNCのデータを削除後更新を行う
                '(POC-Tテーブルの時だけ)

                ' Synchronous user information is deleted.
                ' Acquiring the existence of Synchronous user information
                ' Preparation of SQL
                Try
                    ' This SELECT only tests whether the work table exists. Success leads to
                    ' deleting its rows. Any exception is taken to mean the table is missing, and
                    ' it is created below.
                    strSQL = "SELECT * FROM " & strTBL_WORK_POCT_UNAME_SYNC

                    ' Acquisition Data Table synchronous user information 
                    tblWORK_POCT_UNAME_SYNC = objDBCA.GetDataTable(strSQL)
                    blResult = True
                Catch ex As Exception
                    blResult = False
                End Try
                If blResult = True Then
                    ' Delete all Synchronous user information
                    ' Preparation of SQL
                    Try
                        ' The delete stays in the transaction that the inserts below commit, so a
                        ' failed insert rolls the delete back as well.
                        objDBCA.BeginTransaction()
                        strSQL = "DELETE FROM " & strTBL_WORK_POCT_UNAME_SYNC

                        ' Delete SQL
                        objDBCA.ExecuteSQL(strSQL)

                        ' Delete completion
                    Catch ex As Exception
                        Try
                            objDBCA.RollbackTransaction()

                            ' Release database connection
                            objDBCA.Disconnect()
                        Catch excpt As Exception
                        End Try
                        ' Set Return Value
                        blUpdateSyncNInfoDataPrecedence = False

                        ' Output Log
                        MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when deleting synchronous user information." & ex.Message)

                        Exit Function
                    End Try
                Else
                    ' Create the synchronous user information table if it does not exist
                    Try
                        ' The created table has only USER_ID CHAR(15) and USER_KANANAME CHAR(100).
                        ' Values longer than that may be rejected or cut, depending on the
                        ' database.
                        strSQL = "CREATE TABLE " & strTBL_WORK_POCT_UNAME_SYNC & " ("
                        strSQL = strSQL & "USER_ID CHAR(15), "
                        strSQL = strSQL & "USER_KANANAME CHAR(100) "
                        strSQL = strSQL & ")"
                        objDBCA.BeginTransaction()
                        objDBCA.ExecuteSQL(strSQL)
                        objDBCA.CommitTransaction()

                    Catch ex As Exception
                        Try
                            objDBCA.RollbackTransaction()
                            objDBCA.Disconnect()
                        Catch excpt As Exception
                        End Try
                        blUpdateSyncNInfoDataPrecedence = False
                        Exit Function

                    End Try

                End If

                ' Register synchronous user information
                ' Preparation of SQL Create 1Insert command
                intRecordCount = tblINF_MEAS_USER1.Rows.Count
                ' At most 100 users are written. Any rows beyond the first 100 of the merged table
                ' are dropped.
                If intRecordCount > MAX_SYNC_INFO Then
                    intRecordCount = MAX_SYNC_INFO
                End If

                ' Preparation of SQL Insert 1 First SQL string (to quote)

                strSQLInsert = "INSERT INTO " & strTBL_WORK_POCT_UNAME_SYNC & "("
                strSQLInsert = strSQLInsert & "USER_ID,"       'User_ID
                strSQLInsert = strSQLInsert & "USER_KANANAME"       'kana Name
                strSQLInsert = strSQLInsert & ") VALUES ("
                ' All inserts run in one transaction, the delete's one when the table existed, so a
                ' failure rolls back every user written in this call and the delete.
                Try
                    ' Begin_transaction
                    If blResult = False Then objDBCA.BeginTransaction()
                    For i = 1 To intRecordCount

                        ' Insert SQL preparation (record value addition)
                        strSQLInsertValue = strSQLInsert
                        strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_MEAS_USER1.Rows(i - 1).Item("USER_ID")), "'", "''") & "', "  ' User ID
                        strSQLInsertValue = strSQLInsertValue & "'" & Replace(Convert.ToString(tblINF_MEAS_USER1.Rows(i - 1).Item("USER_KANANAME")), "'", "''") & "' "    ' Furigana name
                        strSQLInsertValue = strSQLInsertValue & ")"


                        ' Insert SQL executed
                        objDBCA.ExecuteSQL(strSQLInsertValue)

                    Next
                    ' Commit processing
                    objDBCA.CommitTransaction()
                    ' Output Log
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfoDataPrecedence", 2, "Register " & intRecordCount & " data.")
                Catch ex As Exception
                    'Rollback Transaction
                    Try
                        objDBCA.RollbackTransaction()

                        'Cut connection with database
                        objDBCA.Disconnect()
                    Catch exp As Exception
                        'Do nothing
                    End Try
                    ' Set Return Value
                    blUpdateSyncNInfoDataPrecedence = False
                    ' Output Log
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfoDataPrecedence", 1, "Error occurred when exporting synchronous user information." & ex.Message)
                    Exit Function
                End Try

            End If
            Try
                objDBCA.Disconnect()
            Catch exp As Exception
                'Do nothing
            End Try
            ' True is also returned when no users were found and nothing was written.
            blUpdateSyncNInfoDataPrecedence = True
        Catch ex As Exception
            Try
                objDBCA.Disconnect()
            Catch exp As Exception
                'Do nothing
            End Try
            blUpdateSyncNInfoDataPrecedence = False
            ' Output Log
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfoDataPrecedence", 1, "Unexpected error occurred when updating synchronous user information." & ex.Message)
            Exit Function
        End Try

    End Function

    '''=========================================================================
    '''<summary>Register synchronous user information</summary>
    ''' <returns>True:Normal end、False:Abnormal end</returns>
    '''=========================================================================
    Public Function blUpdateSyncNInfo() As Boolean
        ' This is the simpler path. The right is keyed by the machine name only and there is no
        ' per-ward step. The right is released after the full registration whether it worked or
        ' not.
        Try
            Dim intRet As Integer                           ' Return Value
            Dim objMyPUSetting As New MyPUSetting           ' MyPUSetting class
            Dim blRetUserAllData As Boolean                 ' Return Value of All users information registration
            Dim objMyByoto As New MyByoto                   ' MyByoto class
            Dim blUpdateUserRights As Boolean               ' Synchronous user information DB update right

            ' Initial value
            blUpdateUserRights = False

            ' Check whether Synchronous User Information DB Update Right exists
            intRet = objMyPUSetting.GetDBUpdateRightsUser(Environment.MachineName, blUpdateUserRights)

            ' An error occurance
            If intRet = -1 Then
                ' Put Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when obtaining synchronous user information right." & objMyPUSetting.Message)

                ' Set Return value
                blUpdateSyncNInfo = False

                Exit Function
            End If

            ' When Synchronous User Information DB Update Rightis not given
            If blUpdateUserRights = False Then
                ' Output Log
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 2, "No synchronous user information DB update right.")

                ' Check timeout of Synchronous User Information DB Update Right
                intRet = objMyPUSetting.CheckDBUpdateTimeoutUser()

                ' An error occurance
                If intRet = -1 Then
                    ' Output Log
                    MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncNInfo", 1, "Error occurred when checking synchronous patient information DB update right timeout check." & objMyPUSetting.Message)

                    ' Set Return value
                    blUpdateSyncNInfo = False

                    Exit Function
                End If

                ' Set Return value
                blUpdateSyncNInfo = False

                ' Without the right, the timeout check runs and the function returns False.
                Exit Function
            End If

            ' Register Synchronous User Information
            blRetUserAllData = blUpdateSyncNInfoData()

            ' Initialize Synchronous User Information DB Update Right
            objMyPUSetting.InitDBUpdateRightsUser(Environment.MachineName)

            ' Set Return value
            blUpdateSyncNInfo = blRetUserAllData
        Catch ex As Exception
            blUpdateSyncNInfo = False

        End Try

    End Function


End Class
