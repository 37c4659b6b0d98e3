Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region "Constant and variable declaration"
	'================================================================
	' Constants
	'================================================================

#End Region

#Region "Function module declaration"
#Region "Module name: GetDBIDUpDate (only in the previous version of POCTServer)"
    '------------------------------------------------------------------------
    'Function name  : GetDBIDUpdate
    'Overview       : Obtain ID update data from ID update information DB.
    '                 (Not used in the new version of POCTServer)
    'Argument       : str P update date time Specify the date time that are stored in the ID update information DB for patients.
    '                 str N update date time Specify the date time that are stored in the ID update information DB for users.
    'Return value   : None
    'Notes    Return "00000000000000" if no record can be read from the ID update information DB.
    '------------------------------------------------------------------------
    Public Sub GetDBIDUpdate(ByRef strPUpdateDT As String, ByRef strNUpdateDT As String)
        Dim objDBAccess As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dtList As New DataTable
        Dim sTableName As String = "POCT_ID_RENEWAL_INF"
        Dim strSerial As String
        Dim defTim As String = "00000000000000"

        ' The outputs start as all zeros and change to vbNullString only on a connect or query
        ' failure. This lets callers tell an empty table from an error.
        strPUpdateDT = defTim
        strNUpdateDT = defTim

        Try
            objDBAccess.Connect()
        Catch Excep As Exception
            strPUpdateDT = vbNullString
            strNUpdateDT = vbNullString
            Exit Sub
        End Try

        Try

            'Obtain date time comparison reference
            strSerial = ""
            ' The reference row is the one whose SERIAL_NO is twenty "-" characters.
            strSerial = "SELECT * FROM " & sTableName & " WHERE SERIAL_NO = '" & ModuleGeneral.strRepeat("-", 20) & "'"
            dtList = objDBAccess.GetDataTable(strSerial)
            ' Exactly one row is required. With zero rows or several rows, both outputs keep
            ' "00000000000000".
            If dtList.Rows.Count = 1 Then
                strNUpdateDT = dtList.Rows(0).Item("USER_UP_DATE").ToString
                strPUpdateDT = dtList.Rows(0).Item("PATIENT_UP_DATE").ToString
            Else
                ' The disconnect must happen here, because Exit Sub skips the disconnect at the
                ' end.
                objDBAccess.Disconnect()
                Exit Sub
            End If

        Catch Excep As Exception
            Try
                objDBAccess.Disconnect()
            Catch excep2 As Exception
            End Try
            strPUpdateDT = vbNullString
            strNUpdateDT = vbNullString
            Exit Sub
        End Try

        Try
            objDBAccess.Disconnect()
        Catch Excep As Exception
            'Nothing
        End Try
    End Sub
#End Region

#Region "Module name: GetDBListUpDate"
    '------------------------------------------------------------------------
    'Function name  : strGetDBListUpDate
    'Overview       : Obtain List Update data from List Update infomation DB.
    'Return value   : strGetDBListUpDate:List Update timestamp is >> success
    '               : vbNullString                            is >> failler
    'Note           : Return "000000" if no record can be read from the List update information DB.
    '------------------------------------------------------------------------
    Public Function strGetDBListUpDate() As String
        Dim objDBAccess As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dtList As New DataTable
        Dim sTableName As String = "POCT_LIST_UPDATE"
        Dim strDT As String
        Dim strBasedTim As String = "000000"

        ' "000000" is returned when the table does not hold exactly one row. vbNullString is
        ' returned only when connecting or querying fails.
        strDT = strBasedTim

        Try
            objDBAccess.Connect()
        Catch Excep As Exception
            'Failed
            strGetDBListUpDate = vbNullString
            Exit Function
        End Try

        Try
            'Obtain date time comparison reference
            Dim strSQL As String = ""
            strSQL = "SELECT * FROM " & sTableName
            dtList = objDBAccess.GetDataTable(strSQL)
            If dtList.Rows.Count = 1 Then
                strDT = dtList.Rows(0).Item("UPDATE_TIME").ToString
            Else
                ' The disconnect must happen here, because Exit Function skips the disconnect at
                ' the end.
                objDBAccess.Disconnect()
                strGetDBListUpDate = strDT
                Exit Function
            End If

        Catch Excep As Exception
            Try
                objDBAccess.Disconnect()
            Catch Excep2 As Exception
                'Nothing
            End Try
            strGetDBListUpDate = vbNullString
            Exit Function
        End Try

        Try
            objDBAccess.Disconnect()
        Catch Excep As Exception
            'Nothing
        End Try
        strGetDBListUpDate = strDT
    End Function
#End Region

#Region "Module name: GetDBListUpDateList"
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    'Function name  : GetDBListUpDateList
    'Overview       : Obtain List Update data from List Update infomation DB.
    'Argument       : [OUT] aryUpDateList              : The list update time stamps
    '                                                 
    '------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub GetDBListUpDateList(ByRef aryUpDateList As ArrayList)
        Dim objDBAccess As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dtList As New DataTable
        Dim sTableName As String = "POCT_LIST_UPDATE"
        Dim strDT As String
        Dim strBasedTim As String = "000000"

        strDT = strBasedTim

        ' On a connect or query failure, the list is left as it was passed in, so an unchanged
        ' list is the only sign of failure.
        Try
            objDBAccess.Connect()
        Catch Excep As Exception
            ' 失敗
            Exit Sub
        End Try

        Try
            'Obtain date time comparison reference
            Dim strSQL As String = ""
            strSQL = "SELECT * FROM " & sTableName
            dtList = objDBAccess.GetDataTable(strSQL)
            If dtList.Rows.Count = 1 Then
                ' If any of UPDATE_TIME2 to UPDATE_TIME8 is missing, Item throws. The catch then
                ' removes the entries already added and appends UPDATE_TIME alone. For example, a
                ' table with only UPDATE_TIME yields one entry holding UPDATE_TIME.
                Dim intStartCnt As Integer = aryUpDateList.Count
                Try
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME2").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME3").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME4").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME5").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME6").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME7").ToString & "")
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME8").ToString & "")
                Catch Excep As Exception
                    aryUpDateList.RemoveRange(intStartCnt, aryUpDateList.Count - intStartCnt)
                    aryUpDateList.Add(dtList.Rows(0).Item("UPDATE_TIME").ToString & "")
                End Try
            Else
                ' With zero rows or several rows, nothing is added to the list.
                objDBAccess.Disconnect()
                Exit Sub
            End If

        Catch Excep As Exception
            Try
                objDBAccess.Disconnect()
            Catch Excep2 As Exception
                'Nothing
            End Try
            Exit Sub
        End Try

        ' Sub関数なので 結果は何もセットせず
        Try
            objDBAccess.Disconnect()
        Catch Excep As Exception
            'Nothing
        End Try
    End Sub
#End Region

#Region "Module name: blUpdateSyncPInfo"
    '------------------------------------------------------------------------------
    'Function name  : blUpdateSyncPInfo
    'Overview       : Register synchronous patient information (WORK_POCT_PNAME_SYNC).
    '                 Call blUpdateSyncPInfoAllData and blUpdateSyncPInfoByoto corresponding to ward settings.
    'Class name     : MyPUsetting
    'Method name    : GetDBUpdateRights
    '                 InitDBUpdateRights
    'Argument       : str Serial No. Serial No. of terminal
    'Return value   : Boolean True=Normal end / False=Abnormal end
    '------------------------------------------------------------------------------
    Public Function blUpdateSyncPInfo(Optional ByVal strSerialNo As String = "") As Boolean
        Dim objMyPUSetting As MyPUSetting
        Dim intRetCode As Integer
        Dim blFlag As Boolean                       'True if synchronous patient information (all data) is obtained
        Dim objMyByoto As MyByoto
        Dim blByotoFlag As Boolean                  'Ward setting flag.  Handled as per ward setting if True
        Dim blUpdateEnabled As Boolean              'Synchronous patient information DB table lock rights flag  True if DB update is enabled
        Dim byotoInf As MyByoto.ByotoInfo           'Ward information

        objMyPUSetting = New MyPUSetting
        objMyByoto = New MyByoto
        blUpdateEnabled = False

        ' The lock holder key is the machine name plus "_" and the serial, for example "PC01" and
        ' "123" give "PC01_123". The same key must be passed to InitDBUpdateRights on every exit,
        ' or the right stays held under this name.
        If Not strSerialNo.Equals("") Then
            strSerialNo = "_" & strSerialNo
        End If

        ' Check and obtain DB update rights
        intRetCode = objMyPUSetting.GetDBUpdateRights(Environment.MachineName & strSerialNo, blUpdateEnabled)
        If intRetCode = -1 Then
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 1, "Error occurred when obtaining synchronous patient information DB update right." & objMyPUSetting.Message)
            blUpdateSyncPInfo = False
            Exit Function
        ElseIf Not blUpdateEnabled Then
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 2, "No synchronous user information DB update right")

            ' For abnormal end or no DB update rights, check timeout
            intRetCode = objMyPUSetting.CheckDBUpdateTimeout()
            If intRetCode = -1 Then
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 1, "Error occurred when checking synchronous patient information DB update right timeout check." & objMyPUSetting.Message)
                blUpdateSyncPInfo = False
                Exit Function
            End If
            blUpdateSyncPInfo = False
            Exit Function
        End If

        ' Confirm ward setting
        byotoInf = New MyByoto.ByotoInfo
        blByotoFlag = False
        ' A failed ward check does not stop the sync. blByotoFlag is forced to False, so only the
        ' all-data registration runs.
        intRetCode = objMyByoto.CheckByotoSetting(blByotoFlag, byotoInf, 0)
        If intRetCode = -1 Then
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 1, "Error occurred when checking ward settings." & objMyByoto.Message)
            blByotoFlag = False
        End If

        ' Register synchronous patient information (all data)
        MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 2, "Register synchronous patient information for all data.")
        ' All data is registered first. Per-ward registration runs only if that succeeded and the
        ' ward setting is on.
        blFlag = blUpdateSyncPInfoAllData()

        ' Return error if registration of all data ended abnormally
        If Not blFlag Then
            ' The update right is released on every exit path after it was obtained. The earlier
            ' exits never obtained it, so they do not call InitDBUpdateRights.
            objMyPUSetting.InitDBUpdateRights(Environment.MachineName & strSerialNo)
            blUpdateSyncPInfo = blFlag
            Exit Function
        End If

        If blByotoFlag Then
            ' Register synchronous patient information depending on target ward
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfo", 2, "Register synchronous patient information per ward.")
            blFlag = blUpdateSyncPInfoByoto(byotoInf)

            ' Return error if registration per ward ended abnormally
            If Not blFlag Then
                objMyPUSetting.InitDBUpdateRights(Environment.MachineName & strSerialNo)
                blUpdateSyncPInfo = blFlag
                Exit Function
            End If
        End If

        ' Disable DB update rights
        objMyPUSetting.InitDBUpdateRights(Environment.MachineName & strSerialNo)
        blUpdateSyncPInfo = True
    End Function
#End Region

#Region "Module name: blUpdateSyncPInfoAllData"
    '------------------------------------------------------------------------------
    'Function name   : blUpdateSyncPInfoAllData
    'Overview        : Register synchronous patient information to WORK_POCT_PNAME_SYNC (all data).
    'Argument        : None
    'Return value    : Boolean  True=Normal end / False=Abnormal end
    'File operation  : INF_PATIENT
    '                  INF_TIMEZONE
    '                  INF_CONFIG
    '                  WORK_POCT_PNAME_SYNC
    '------------------------------------------------------------------------------
    Public Function blUpdateSyncPInfoAllData() As Boolean
        ' The DELETE and the inserts share one transaction. If the select or any insert fails,
        ' the delete is rolled back as well. When no patient rows exist, the delete is committed,
        ' WORK_POCT_PNAME_SYNC is left empty, and that case still returns True.
        Dim objDBAccess As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dtInfPat As New DataTable
        Dim dtInfZone As New DataTable
        Dim strSQL As String
        Dim strRow As String
        Dim intRecNo As Integer
        Dim intCurrectCnt As Integer
        Dim strTable As String = "INF_PATIENT"             'Patient information table
        Dim strZoneTable As String = "INF_TIMEZONE"         'Time-block range inf
        Dim strCNTable As String = "INF_CONFIG"             'System configuration information table (No. of high/low values)
        Dim strMasterTable As String = "WORK_POCT_PNAME_SYNC"       'Master table for CCT
        Dim strOrderKey As String = "LAST_ACCESS_DATETIME"
        Dim flag As Boolean

        flag = False


        'Connect to DB
        Try
            objDBAccess.Connect()
        Catch Excep As Exception
            blUpdateSyncPInfoAllData = False
            Exit Function
        End Try

        'Delete data in tables
        Try
            strSQL = ""
            Try
                'Delete tables
                strSQL = "DELETE FROM " & strMasterTable
                objDBAccess.BeginTransaction()
                objDBAccess.ExecuteSQL(strSQL)
            Catch Excep As Exception
                Try
                    objDBAccess.RollbackTransaction()
                    objDBAccess.Disconnect()
                Catch excep2 As Exception
                End Try
                blUpdateSyncPInfoAllData = False
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoAllData", 1, "Error occurred when deleting synchronous patient information." & Excep.Message)
                Exit Function
            End Try

            'Obtain information of synchronized targets - all data
            strSQL = "" & _
                     "SELECT TOP " & MAX_SYNC_INFO & " " & _
                     "X.PATIENT_ID AS PATIENT_ID, " & _
                     "X.NAME_KANA as NAME_KANA, " & _
                     "Z.NORMAL_MIN1 as NORMAL_MIN, " & _
                     "Z.NORMAL_MAX1 as NORMAL_MAX, " & _
                     "Y.ZONE_01 as ZONE_01, " & _
                     "Y.ZONE_02 as ZONE_02, " & _
                     "Y.ZONE_03 as ZONE_03, " & _
                     "Y.ZONE_04 as ZONE_04, " & _
                     "Y.ZONE_05 as ZONE_05, " & _
                     "Y.ZONE_06 as ZONE_06, " & _
                     "Y.ZONE_07 as ZONE_07, " & _
                     "Y.ZONE_08 as ZONE_08 " & _
                     " FROM (" & strTable & " X " & _
                     "LEFT OUTER JOIN " & strZoneTable & " Y ON X.PATIENT_ID = Y.PATIENT_ID) " & _
                     " LEFT OUTER JOIN " & strCNTable & " Z ON X.PATIENT_ID = Z.PATIENT_ID " & _
                     " ORDER BY " & strOrderKey & " DESC"

            dtInfPat = objDBAccess.GetDataTable(strSQL)

            'If no synchronous patient information exists, synchronisation process ends
            If dtInfPat.Rows.Count = 0 Then
                objDBAccess.CommitTransaction()
                Try
                    objDBAccess.Disconnect()
                Catch ex As Exception
                End Try
                blUpdateSyncPInfoAllData = True
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoAllData", 2, "No synchronous patient information")
                Exit Function
            End If

            'If number of patients exceeded 100, process up to 100 patients
            intCurrectCnt = dtInfPat.Rows.Count
            ' This cap is the TOP MAX_SYNC_INFO of the select.
            If intCurrectCnt > MAX_SYNC_INFO Then
                intCurrectCnt = MAX_SYNC_INFO
            End If

            'Insert record
            strSQL = ""
            ' The column order here must match the order in which values are appended in the loop,
            ' 15 values in all.
            strSQL = "INSERT INTO " & strMasterTable & "("
            strSQL = strSQL & "BYOTO_ID,"
            strSQL = strSQL & "SYNC_ID,"
            strSQL = strSQL & "PATIENT_KANA,"
            strSQL = strSQL & "PNAME_DISPLAY,"
            strSQL = strSQL & "ID_TYPE,"

            strSQL = strSQL & "MEAS_TIMEBLOCK1,"
            strSQL = strSQL & "MEAS_TIMEBLOCK2,"
            strSQL = strSQL & "MEAS_TIMEBLOCK3,"
            strSQL = strSQL & "MEAS_TIMEBLOCK4,"
            strSQL = strSQL & "MEAS_TIMEBLOCK5,"
            strSQL = strSQL & "MEAS_TIMEBLOCK6,"
            strSQL = strSQL & "MEAS_TIMEBLOCK7,"
            strSQL = strSQL & "MEAS_TIMEBLOCK8,"
            strSQL = strSQL & "TARGET_LOWER_LIMIT,"
            strSQL = strSQL & "TARGET_UPPER_LIMIT"
            strSQL = strSQL & ") VALUES ("

            Try

                ' The loop counts from 1, so rows are read at intRecNo - 1.
                For intRecNo = 1 To intCurrectCnt

                    'Stringing data to insert
                    strRow = strSQL
                    'Byoto ID will register '-1'
                    strRow = strRow & "'-1', "
                    ' Apostrophes are doubled because the statement is built by concatenation, and
                    ' a single quote in the value would end the literal early.
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("PATIENT_ID").ToString.Replace("'", "''") & "', "
                    ' CStr throws on a null NAME_KANA. This sends control to the catch below,
                    ' which rolls back every row inserted so far.
                    strRow = strRow & "'" & CALRITIX.Common.Text.ConvertStr(CStr(dtInfPat.Rows(intRecNo - 1).Item("NAME_KANA"))) & "', "

                    'Patient name
                    strRow = strRow & "'" & CStr(0) & "', "
                    'ID type
                    strRow = strRow & "'" & CStr(0) & "', "

                    'Pre-breakfast
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_01").ToString.Replace("'", "''") & "', "
                    'Post-breakfast
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_02").ToString.Replace("'", "''") & "', "
                    'Pre-lunch
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_03").ToString.Replace("'", "''") & "', "
                    'Post-lunch
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_04").ToString.Replace("'", "''") & "', "
                    'Before supper
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_05").ToString.Replace("'", "''") & "', "
                    'After supper
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_06").ToString.Replace("'", "''") & "', "
                    'Before sleeping
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_07").ToString.Replace("'", "''") & "', "
                    'Other
                    strRow = strRow & "'" & dtInfPat.Rows(intRecNo - 1).Item("ZONE_08").ToString.Replace("'", "''") & "', "

                    Dim intVal As Integer

                    'Limit values
                    intVal = CInt(Val(dtInfPat.Rows(intRecNo - 1).Item("NORMAL_MIN").ToString))
                    'Replace (if out of range) with initial value
                    If intVal < MIN_LOW_VALUE Or MAX_LOW_VALUE < intVal Then
                        intVal = Def_LOW_VALUE
                    End If
                    ' The limits are written unquoted as numbers, while every other value is
                    ' quoted as a string.
                    strRow = strRow & "" & intVal.ToString & ", "

                    'High value
                    intVal = CInt(Val(dtInfPat.Rows(intRecNo - 1).Item("NORMAL_MAX").ToString))
                    'Replace (if out of range) with initial value
                    If intVal < MIN_HIGH_VALUE Or MAX_HIGH_VALUE < intVal Then
                        intVal = Def_HIGH_VALUE
                    End If
                    strRow = strRow & "" & intVal.ToString

                    strRow = strRow & ")"

                    objDBAccess.ExecuteSQL(strRow)
                Next

                ' A single commit covers all rows, so either every selected patient is inserted or
                ' none are.
                objDBAccess.CommitTransaction()

                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoAllData", 2, "Register " & CStr(intCurrectCnt) & " data")
            Catch Excep As Exception
                Try
                    objDBAccess.RollbackTransaction()
                    objDBAccess.Disconnect()
                Catch excep2 As Exception
                End Try
                blUpdateSyncPInfoAllData = False
                MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoAllData", 1, "Error occurred when exporting synchronous patient information." & Excep.Message)
                Exit Function
            End Try

        Catch Excep As Exception
            Try
                objDBAccess.RollbackTransaction()
                objDBAccess.Disconnect()
            Catch Excep2 As Exception
            End Try
            blUpdateSyncPInfoAllData = False
            MyCommon.OutputLog(CLASS_NAME, "blUpdateSyncPInfoAllData", 1, "Unexpected error occurred when updating synchronous patient information (all data). " & Excep.Message)
            Exit Function
        End Try

        Try
            objDBAccess.Disconnect()
        Catch ex As Exception
        End Try

        blUpdateSyncPInfoAllData = True

    End Function
#End Region

#End Region

End Class
