' Brings an existing database schema up to the current layout through guarded steps. Each step
' first checks whether a table, column, column type, column width or primary key is already in the
' wanted state, and changes it only when it is not, so a rerun skips finished steps.
' VersionUp00020 is the main sequence. VersionUp00020SqlServer repeats only its last group with
' the SQL Server flag set, and VersionUpChareng adds text columns to the two C48 info tables. Most
' steps are small wrappers that open one DAO on the shared DB object inside Using and make a
' single schema call; DropPrimaryKey instead walks an ADOX catalog on Conn and sends ALTER TABLE
' statements through DB.
Partial Public Class DBVersionUp
    Implements IDisposable

#Region "バージョンアップ"

    ''' <summary>
    ''' Adds one text column through the send-info DAO, passing the name, length and SQL Server flag
    ''' straight through; the DAO is disposed as soon as the call returns.
    ''' </summary>
    Private Sub C48SendInfAddTextColumn(ByVal prmColumnName As String, ByVal prmLength As Integer, Optional ByVal isSqlserver As Boolean = False)

        Using DAO As New Common.DataCharengeSendInfoDao(DB)
            DAO.addTxtColumn(prmColumnName, prmLength, isSqlserver)
        End Using

    End Sub

    ''' <summary>
    ''' Adds the three picture-path columns and the two time columns to T_C48_INFO_WORK first, then
    ''' the same five to T_C48_INFO, so both tables end with the same column set. Each add is
    ''' skipped when isExistsColumn already finds the column, which lets this run again on a partly
    ''' upgraded database.
    ''' </summary>
    Private Sub VersionUpChareng(Optional ByVal isSqlserver As Boolean = False)

        ' The third argument of isExistsColumn carries an optional WHERE clause, as the
        ' DATA_HINKAI checks further down show; here it is empty.
        If isExistsColumn("T_C48_INFO_WORK", "DOCT_MEMO_PIC_PATH", "") = False Then
            C48InfWorkAddTextColumn("DOCT_MEMO_PIC_PATH", 255, isSqlserver)
        End If

        If isExistsColumn("T_C48_INFO_WORK", "OTHER1_PIC_PATH", "") = False Then
            C48InfWorkAddTextColumn("OTHER1_PIC_PATH", 255, isSqlserver)
        End If

        If isExistsColumn("T_C48_INFO_WORK", "OTHER2_PIC_PATH", "") = False Then

            C48InfWorkAddTextColumn("OTHER2_PIC_PATH", 255, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO_WORK", "START_TIME", "") = False Then


            ' The time columns are only 4 characters wide, against 255 for the path columns, so
            ' any value written to them later must fit in 4 characters.
            C48InfWorkAddTextColumn("START_TIME", 4, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO_WORK", "END_TIME", "") = False Then

            C48InfWorkAddTextColumn("END_TIME", 4, isSqlserver)
        End If

        ' Same five columns for the main table, in the same order and with the same lengths as the
        ' work table above.
        If isExistsColumn("T_C48_INFO", "DOCT_MEMO_PIC_PATH", "") = False Then

            C48InfAddTextColumn("DOCT_MEMO_PIC_PATH", 255, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO", "OTHER1_PIC_PATH", "") = False Then


            C48InfAddTextColumn("OTHER1_PIC_PATH", 255, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO", "OTHER2_PIC_PATH", "") = False Then


            C48InfAddTextColumn("OTHER2_PIC_PATH", 255, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO", "START_TIME", "") = False Then       'GT1720

            C48InfAddTextColumn("START_TIME", 4, isSqlserver)

        End If

        If isExistsColumn("T_C48_INFO", "END_TIME", "") = False Then       'GT1720

            C48InfAddTextColumn("END_TIME", 4, isSqlserver)

        End If

    End Sub

    ''' <summary>
    ''' Work-table counterpart of C48InfAddTextColumn, taking the same arguments; a new DAO is built
    ''' for every column, so five missing columns mean five DAO lifetimes.
    ''' </summary>
    Private Sub C48InfWorkAddTextColumn(ByVal prmColumnName As String, ByVal prmLength As Integer, Optional ByVal isSqlserver As Boolean = False)

        Using DAO As New Common.DataCharengeInfoWorkDao(DB)
            '   text型かVARCHAR(?)かの判断だけ
            DAO.addtxtColumn(prmColumnName, prmLength, isSqlserver)

        End Using

    End Sub

    ''' <summary>
    ''' Called only from VersionUpChareng, once for each column found missing in T_C48_INFO.
    ''' </summary>
    Private Sub C48InfAddTextColumn(ByVal prmColumnName As String, ByVal prmLength As Integer, Optional ByVal isSqlserver As Boolean = False)

        Using DAO As New Common.DataCharengeInfoDao(DB)
            '   text型かVARCHAR(?)かの判断だけ
            DAO.addtxtColumn(prmColumnName, prmLength, isSqlserver)

        End Using

    End Sub

    ''' <summary>
    ''' Main upgrade sequence with no error handling, so an exception from any DAO call stops the
    ''' remaining steps, and the next run resumes because completed steps are skipped. Order matters
    ''' where a later check depends on an earlier creation: T_C48_SEND_INFO is created before its
    ''' CHECK columns are retyped, INF_AUTO_PRINT before its PDF/XPS columns, T_POMP_STOP before its
    ''' key is dropped, and SMT_RECIVE_CONFIG before its network columns.
    ''' </summary>
    Private Sub VersionUp00020()

        '----------------------------------------------------------------------------
        '   テーブル作成等
        '----------------------------------------------------------------------------

        '   GA1011 """""    職員向けダイエット機能　""""""""
        If isExistsTable("T_C48_SEND_INFO") = False Then
            MakeCharengeSendInfo()
        End If

        ' Each CHECK_*_TIME column of the send-info table is changed from Int to float one column
        ' at a time. A column that is no longer Int is left alone, so an interrupted run just
        ' finishes the rest. The C48 info tables get different handling further down, where the
        ' same names become string columns.
        If isColumnType("T_C48_SEND_INFO", "CHECK_01_1_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_01_1_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_01_2_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_01_2_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_02_1_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_02_1_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_02_2_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_02_2_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_03_1_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_03_1_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_03_2_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_03_2_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_04_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_04_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_05_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_05_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_06_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_06_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_07_1_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_07_1_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_07_2_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_07_2_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_07_3_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_07_3_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_07_4_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_07_4_TIME")
        End If

        If isColumnType("T_C48_SEND_INFO", "CHECK_07_5_TIME", "Int") = True Then
            AlterFloatColumn("CHECK_07_5_TIME")
        End If


        ' INF_AUTO_PRINT must exist before the four column checks that follow.
        If isExistsTable("INF_AUTO_PRINT") = False Then
            MakeInfAutoPrint()
        End If

        If isExistsColumn("INF_AUTO_PRINT", "AUTO_PDF_TARGET", "") = False Then
            MakeAutoPdfTargetColumn()
        End If

        If isExistsColumn("INF_AUTO_PRINT", "PDF_PATH", "") = False Then
            MakeAutoPdPathColumn()
        End If

        If isExistsColumn("INF_AUTO_PRINT", "AUTO_XPS_TARGET", "") = False Then
            MakeAutoXpsTargetColumn()
        End If

        If isExistsColumn("INF_AUTO_PRINT", "XPS_PATH", "") = False Then
            MakeAutoXpsPathColumn()
        End If

        If isExistsTable("INF_DOC_COMMENT") = False Then
            MakeInfDocComment()
        End If

        If isExistsTable("INF_CHARENGE_TIMING") = False Then
            MakeInfOtherTiming()
        End If

        ' Each INF_MASTER step tests only one marker column, so the called method must add that
        ' column, or the step repeats on every run; for example, ID_MAX_LENGTH gates
        ' MakeRelationColumn.
        If isExistsColumn("INF_MASTER", "DL_INTERVAL_HIKAKU", "") = False Then
            MakeDlIntervalHikakuColumn()
        End If

        If isExistsColumn("INF_MASTER", "ID_MAX_LENGTH", "") = False Then
            MakeRelationColumn()
        End If

        If isExistsColumn("INF_MASTER", "PATIENT_INFO_LINK", "") = False Then
            MakePatientLinkColumn()
        End If

        If isExistsTable("INF_DOWNLOAD_LOG") = False Then
            MakeDLLog()
        End If
        If isExistsColumn("INF_PATIENT", "NYUGAI_FLG", "") = False Then
            MakeNyugaiFlgColumn()
        End If
        If isExistsTable("T_SMT_VERSION") = False Then
            MakeSmtVersion()
        End If

        If isExistsColumn("T_DL_STATUS", "VERSION_NO", "") = False Then
            MakeVersionUpColumn()
        End If

        If isExistsTable("T_WALK2_WORK") = False Then
            MakeWalk2Work()
        End If

        If isExistsTable("SMT_ESMBG_WALK_INPUT") = False Then
            MakeSmtEsmbgWalkInput()
        End If
        If isExistsColumn("T_BLOOD_WORK", "MEMO", "") = False Then
            MakeBloodWorkAddColumn()
        End If
        ' Adding CLINIC_NAME to INF_MVALUE needs a value read from the master DAO; see
        ' MakeClinicNameColumn.
        If isExistsColumn("INF_MVALUE", "CLINIC_NAME", "") = False Then
            MakeClinicNameColumn()
        End If

        If isExistsColumn("INF_ENVIRONMENT", "CSV_SAVE_PATH", "") = False Then
            MakCsvSavePathAddColumn()
        End If

        If isExistsTable("T_POMP_STOP") = False Then
            MakePompStop()
        End If

        ' Keys are removed from 22 tables, 11 data tables each paired with its _WORK twin and the
        ' work table handled first. Each drop runs only while isExistPrimaryKey still reports a
        ' key for that table.
        If isExistPrimaryKey("T_FOOD_WORK") = True Then
            DropPrimaryKey("T_FOOD_WORK")
        End If

        If isExistPrimaryKey("T_FOOD") = True Then
            DropPrimaryKey("T_FOOD")
        End If

        If isExistPrimaryKey("T_FOOD_PICTURE_WORK") = True Then
            DropPrimaryKey("T_FOOD_PICTURE_WORK")
        End If

        If isExistPrimaryKey("T_FOOD_PICTURE") = True Then
            DropPrimaryKey("T_FOOD_PICTURE")
        End If

        If isExistPrimaryKey("T_EVENT_WORK") = True Then
            DropPrimaryKey("T_EVENT_WORK")
        End If

        If isExistPrimaryKey("T_EVENT") = True Then
            DropPrimaryKey("T_EVENT")
        End If

        If isExistPrimaryKey("T_INSULIN_WORK") = True Then
            DropPrimaryKey("T_INSULIN_WORK")
        End If

        If isExistPrimaryKey("T_INSULIN") = True Then
            DropPrimaryKey("T_INSULIN")
        End If

        If isExistPrimaryKey("T_MEMO_WORK") = True Then
            DropPrimaryKey("T_MEMO_WORK")
        End If

        If isExistPrimaryKey("T_MEMO") = True Then
            DropPrimaryKey("T_MEMO")
        End If

        If isExistPrimaryKey("T_C48_INFO_WORK") = True Then
            DropPrimaryKey("T_C48_INFO_WORK")
        End If

        If isExistPrimaryKey("T_C48_INFO") = True Then
            DropPrimaryKey("T_C48_INFO")
        End If

        If isExistPrimaryKey("T_BASAL_WORK") = True Then
            DropPrimaryKey("T_BASAL_WORK")
        End If

        If isExistPrimaryKey("T_BASAL") = True Then
            DropPrimaryKey("T_BASAL")
        End If

        If isExistPrimaryKey("T_BASAL_INFO_WORK") = True Then
            DropPrimaryKey("T_BASAL_INFO_WORK")
        End If

        If isExistPrimaryKey("T_BASAL_INFO") = True Then
            DropPrimaryKey("T_BASAL_INFO")
        End If

        If isExistPrimaryKey("T_BASAL_TEMP_WORK") = True Then
            DropPrimaryKey("T_BASAL_TEMP_WORK")
        End If

        If isExistPrimaryKey("T_BASAL_TEMP") = True Then
            DropPrimaryKey("T_BASAL_TEMP")
        End If

        If isExistPrimaryKey("T_BOLUS_WORK") = True Then
            DropPrimaryKey("T_BOLUS_WORK")
        End If

        If isExistPrimaryKey("T_BOLUS") = True Then
            DropPrimaryKey("T_BOLUS")
        End If

        If isExistPrimaryKey("T_POMP_STOP_WORK") = True Then
            DropPrimaryKey("T_POMP_STOP_WORK")
        End If

        ' T_POMP_STOP was created earlier in this method when it was missing, so it exists by the
        ' time its key is checked.
        If isExistPrimaryKey("T_POMP_STOP") = True Then
            DropPrimaryKey("T_POMP_STOP")
        End If

        ' For DATA_HINKAI the third argument is a WHERE clause selecting the latest MEAS_DAY; the
        ' same clause is reused for the MEAS_USERID and HOSTSEND_FLG checks below.
        If isExistsColumn("DATA_HINKAI", "MEAS_SEQ", " WHERE MEAS_DAY =(SELECT MAX(MEAS_DAY) FROM DATA_HINKAI)") = False Then
            AddColumnHinkaiForGt1830()
        End If

        If isExistsTable("INF_CAUSE") = False Then
            MakeInfCause()
        End If

        If isExistsTable("WORK_METER_SETUP") = False Then
            MakeWorkMeterSetup()
        End If
        If isExistsColumn("INF_MASTER", "SEND_SETTING_KBN", "") = False Then
            AddColumnMasterForGt1830()
        End If

        If isExistsTable("MST_METER_SETUP") = False Then
            MakeMeterSetup()
        End If
        If isExistsTable("WORK_METER_SETUP") = False Then
            MakeWkMeterSetup()
        End If

        If isExistsColumn("INF_ENVIRONMENT", "ALL_DOWNLOAD", "") = False Then
            AddColumnEnviromentFor1830()
        End If

        If isExistsColumn("INF_PATIENT", "LAST_MEAS_SEQ", "") = False Then
            AddColumnPatientFor1830()
        End If

        If isExistsTable("WORK_METER_IMAGE") = False Then
            MakeWrkMeterImage()
        End If

        If isExistsTable("INF_DISPLAY_MODE") = False Then
            MakeInfDisplayMode()
        End If


        If isExistsTable("INF_DISPLAY_DETAIL") = False Then
            MakeInfDisplayDetail()
        End If

        If isExistsColumn("INF_MASTER", "ESMBG", "") = False Then
            AddcolumnMasterEsmbg()
        End If

        If isExistsColumn("INF_ENVIRONMENT", "CONTENTS_PATH", "") = False Then
            AddClumnContentsPath()
        End If

        If isExistsTable("INF_KARTE_OPTION") = False Then
            MakeInfKarteOption()
        End If

        If isExistsTable("MST_METER_IMAGE") = False Then
            MakeMstMeterImage()
        End If

        If isExistsColumn("INF_AUTO_PRINT", "PDF_PID_FOLDER", "") = False Then
            AddColumnPidFolder()
        End If

        If isExistsTable("M_EVENT") = False Then
            MakeMstEvent()
        End If

        ' MEAS_USERID and HOSTSEND_FLG are gated separately, so a database that already has the
        ' first column still gets the second.
        If isExistsColumn("DATA_HINKAI", "MEAS_USERID", " WHERE MEAS_DAY =(SELECT MAX(MEAS_DAY) FROM DATA_HINKAI)") = False Then
            AddColumnHinkaiForBGM()
        End If

        If isExistsColumn("DATA_HINKAI", "HOSTSEND_FLG", " WHERE MEAS_DAY =(SELECT MAX(MEAS_DAY) FROM DATA_HINKAI)") = False Then
            AddColumnHinkaiForBGM2()
        End If

        If isExistsColumn("INF_PATIENT", "NYUIN_DATE", "") = False Then
            AddColumnPatientForBGM()
        End If

        If isExistsColumn("INF_ENVIRONMENT", "CSV_SAVE_PATH2", "") = False Then
            AddColumnEnviromentForBGM()
        End If


        '#######################################################################
        '   カラムの型の変更
        '#######################################################################

        Dim colnms As New List(Of String)

        colnms.Add("CHECK_01_1_TIME")
        colnms.Add("CHECK_01_2_TIME")

        colnms.Add("CHECK_02_1_TIME")
        colnms.Add("CHECK_02_2_TIME")

        colnms.Add("CHECK_03_1_TIME")
        colnms.Add("CHECK_03_2_TIME")
        colnms.Add("CHECK_04_TIME")
        colnms.Add("CHECK_05_TIME")
        colnms.Add("CHECK_06_TIME")

        colnms.Add("CHECK_07_1_TIME")
        colnms.Add("CHECK_07_2_TIME")
        colnms.Add("CHECK_07_3_TIME")
        colnms.Add("CHECK_07_4_TIME")
        colnms.Add("CHECK_07_5_TIME")

        ' The 14 CHECK column names are converted from Int to string in T_C48_INFO_WORK here
        ' (index 0 to 13), then in T_C48_INFO by the next loop. A column whose type is no longer
        ' Int is skipped, so an interrupted run resumes with the remaining columns.
        For i As Integer = 0 To colnms.Count - 1

            If isColumnType("T_C48_INFO_WORK", colnms(i), "Int") = True Then

                AlterStrColumnC48InfoWork(colnms(i))
            End If


        Next
        ' Same list and rule for the main table, run only after every work-table column has been
        ' handled.
        For i As Integer = 0 To colnms.Count - 1

            If isColumnType("T_C48_INFO", colnms(i), "Int") = True Then

                AlterStrColumnC48Info(colnms(i))
            End If

        Next

        ' SMT_RECIVE_CONFIG is created here, ahead of the five column checks on it that follow.
        If isExistsTable("SMT_RECIVE_CONFIG") = False Then
            MakeSmtReciveConfig()
        End If
        If isExistsColumn("INF_DISPLAY_DETAIL", "LB_CAUSE_ICON", "") = False Then
            AddColumnDisplayDetailForCause()
        End If
        ' REGIST_SEQ is added and then numbered in one step; see AddColumnRegistSeq.
        If isExistsColumn("T_C48_SEND_INFO", "REGIST_SEQ", "") = False Then
            AddColumnRegistSeq()
        End If
        ' DOWNLOAD_TIME is altered whenever IsMatchColumnDigits does not report a width of 4, for
        ' example when the column is wider or narrower than 4.
        If DB.IsMatchColumnDigits("INF_DOWNLOAD_LOG", "DOWNLOAD_TIME", 4) = False Then
            AlterColumnDownLoadTime()
        End If

        If isExistsColumn("SMT_RECIVE_CONFIG", "USE_EXTERNAL_NETWORK", "") = False Then
            AddColumnExternalNetwork()
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "SECURITY_VALUE", "") = False Then
            AddColumnSecurityValue()
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "PASS_WORD", "") = False Then
            AddColumnPassWord()
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "IP_ADDRESS", "") = False Then
            AddColumnIpAdress()
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "NETWORK_SSID", "") = False Then
            AddColumnNetworkSSid()
        End If
        If isExistsColumn("INF_ENVIRONMENT", "LOCK_STATUS", "") = False Then
            AddColumnLockStatus()
        End If
    End Sub

    ''' <summary>
    ''' SQL Server branch. It repeats only the checks from LB_CAUSE_ICON onward, in the same order,
    ''' passing True as isSqlserver to each wrapper. It creates no tables, so INF_DISPLAY_DETAIL,
    ''' T_C48_SEND_INFO, INF_DOWNLOAD_LOG, SMT_RECIVE_CONFIG and INF_ENVIRONMENT must already exist
    ''' when it runs.
    ''' </summary>
    Private Sub VersionUp00020SqlServer()
        If isExistsColumn("INF_DISPLAY_DETAIL", "LB_CAUSE_ICON", "") = False Then
            AddColumnDisplayDetailForCause(True)
        End If
        If isExistsColumn("T_C48_SEND_INFO", "REGIST_SEQ", "") = False Then
            AddColumnRegistSeq(True)
        End If

        If DB.IsMatchColumnDigits("INF_DOWNLOAD_LOG", "DOWNLOAD_TIME", 4) = False Then
            AlterColumnDownLoadTime(True)
        End If

        If isExistsColumn("SMT_RECIVE_CONFIG", "USE_EXTERNAL_NETWORK", "") = False Then
            AddColumnExternalNetwork(True)
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "SECURITY_VALUE", "") = False Then
            AddColumnSecurityValue(True)
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "PASS_WORD", "") = False Then
            AddColumnPassWord(True)
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "IP_ADDRESS", "") = False Then
            AddColumnIpAdress(True)
        End If
        If isExistsColumn("SMT_RECIVE_CONFIG", "NETWORK_SSID", "") = False Then
            AddColumnNetworkSSid(True)
        End If
        If isExistsColumn("INF_ENVIRONMENT", "LOCK_STATUS", "") = False Then
            AddColumnLockStatus(True)
        End If
    End Sub

    ''' <summary>
    ''' The wrappers from here down take an optional isSqlserver that defaults to False. The main
    ''' sequence omits it, and only VersionUp00020SqlServer passes True.
    ''' </summary>
    Private Sub AddColumnLockStatus(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataEnvironmentDao(DB)
            DAO.AddColumnLockStatus(isSqlserver)
        End Using
    End Sub

    ''' <summary>
    ''' Gated on NETWORK_SSID, so the DAO call must create that exact column for the step to count
    ''' as done.
    ''' </summary>
    Private Sub AddColumnNetworkSSid(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.addColumnNetWorkSSid(isSqlserver)
        End Using
    End Sub

    Private Sub AddColumnExternalNetwork(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.addColumnUseExternalNetwork(isSqlserver)
        End Using
    End Sub

    Private Sub AddColumnSecurityValue(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.addColumnSecurityValue(isSqlserver)
        End Using
    End Sub

    Private Sub AddColumnPassWord(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.addColumnPassWord(isSqlserver)
        End Using
    End Sub

    Private Sub AddColumnIpAdress(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.AddColumnIpAddress(isSqlserver)
        End Using
    End Sub

    Private Sub AlterColumnDownLoadTime(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataDownloadLogDao(DB)
            DAO.AlterColumnDownLoadTime(isSqlserver)
        End Using
    End Sub

    ''' <summary>
    ''' The numbering call comes after the add, on the same DAO instance. Because callers skip this
    ''' method once REGIST_SEQ exists, numbering happens only on the run that adds the column.
    ''' </summary>
    Private Sub AddColumnRegistSeq(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataCharengeSendInfoDao(DB)
            DAO.AddColumnRegistSeq(isSqlserver)

            DAO.NumberingRegistSeq()
        End Using
    End Sub

    ''' <summary>
    ''' Gated on LB_CAUSE_ICON in INF_DISPLAY_DETAIL, so the DAO call must add that column for the
    ''' step to be skipped on later runs.
    ''' </summary>
    Private Sub AddColumnDisplayDetailForCause(Optional ByVal isSqlserver As Boolean = False)
        Using DAO As New Common.DataInfDisplayDetailDao(DB)
            DAO.addColumnForCause(isSqlserver)
        End Using
    End Sub

    Private Sub MakeSmtReciveConfig()
        Using DAO As New Common.DataSmtReciveConfigDao(DB)
            DAO.CreateTable()
        End Using

    End Sub

    ''' <summary>
    ''' Converts one named column of T_C48_INFO; called once for each CHECK column that isColumnType
    ''' still reports as Int.
    ''' </summary>
    Private Sub AlterStrColumnC48Info(ByVal prmColumnName As String)

        Using DAO As New Common.DataCharengeInfoDao(DB)

            DAO.AlterStrColumn(prmColumnName)

        End Using
    End Sub

    ''' <summary>
    ''' Converts one named column of T_C48_INFO_WORK; the loop over the work table calls it before
    ''' any main-table column is touched.
    ''' </summary>
    Private Sub AlterStrColumnC48InfoWork(ByVal prmColumnName As String)

        Using DAO As New Common.DataCharengeInfoWorkDao(DB)

            DAO.AlterStrColumn(prmColumnName)

        End Using
    End Sub

    ''' <summary>
    ''' Gated on CSV_SAVE_PATH2 of INF_ENVIRONMENT, so the DAO call must add that column for the
    ''' step to be marked finished.
    ''' </summary>
    Private Sub AddColumnEnviromentForBGM()

        Using DAO As New Common.DataEnvironmentDao(DB)
            DAO.addColumnBGM()
        End Using

    End Sub

    Private Sub MakeMstEvent()
        Using DAO As New Common.DataMEventDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    Private Sub MakeMstMeterImage()
        Using DAO As New Common.DataMstMeterImageDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    Private Sub MakeInfKarteOption()
        Using DAO As New Common.DataInfKarteOptionDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    ''' <summary>
    ''' Gated on the ESMBG column of INF_MASTER, so addColumnSMBG must create that column or this
    ''' step reruns each time.
    ''' </summary>
    Private Sub AddcolumnMasterEsmbg()
        Using DAO As New Common.DataMasterDao(DB)
            DAO.addColumnSMBG()
        End Using
    End Sub

    Private Sub MakeInfDisplayDetail()
        Using DAO As New Common.DataInfDisplayDetailDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    Private Sub MakeInfDisplayMode()
        Using DAO As New Common.DataInfDisplayModeDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    Private Sub MakeWrkMeterImage()
        Using DAO As New Common.WrkMeterImageDao(DB)
            DAO.CreateTable()
        End Using
    End Sub

    ''' <summary>
    ''' Gated on LAST_MEAS_SEQ in INF_PATIENT.
    ''' </summary>
    Private Sub AddColumnPatientFor1830()
        Using DAO As New Common.DataPatientDao(DB)
            DAO.addColumnForGt1830()
        End Using
    End Sub

    Private Sub AddColumnPidFolder()

        Using DAO As New Common.DataAutoPrintDao(DB)
            DAO.AddClumnPidFolder()
        End Using

    End Sub

    Private Sub AddClumnContentsPath()
        Using DAO As New Common.DataEnvironmentDao(DB)
            DAO.addColumnContentsPath()
        End Using
    End Sub

    Private Sub AddColumnEnviromentFor1830()
        Using DAO As New Common.DataEnvironmentDao(DB)
            DAO.addColumnForGt1830()
        End Using
    End Sub

    ''' <summary>
    ''' Gated on SEND_SETTING_KBN in INF_MASTER; the patient and environment steps with the same
    ''' method name are gated on their own marker columns.
    ''' </summary>
    Private Sub AddColumnMasterForGt1830()
        Using DAO As New Common.DataMasterDao(DB)
            DAO.addColumnForGt1830()
        End Using
    End Sub

    Private Sub AddColumnPatientForBGM()

        Using DAO As New Common.DataPatientDao(DB)
            DAO.addColumnForBGM()

        End Using

    End Sub

    Private Sub AddColumnHinkaiForBGM()

        Using DAO As New Common.DataHinkaiDao(DB)
            DAO.addColumnForBGM()
        End Using

    End Sub

    Private Sub AddColumnHinkaiForBGM2()

        Using DAO As New Common.DataHinkaiDao(DB)
            DAO.addColumnForBGM2()
        End Using

    End Sub

    ''' <summary>
    ''' Gated on MEAS_SEQ in DATA_HINKAI, checked with the latest-MEAS_DAY clause.
    ''' </summary>
    Private Sub AddColumnHinkaiForGt1830()
        Using DAO As New Common.DataHinkaiDao(DB)
            DAO.addColumnForGt1830()
        End Using

    End Sub

    Private Sub MakeWorkMeterSetup()

        Using DAO As New Common.DataWorkMeterSetupDao(DB)
            DAO.CreateTable()
        End Using

    End Sub

    Private Sub MakeMeterSetupLog()
        Using DAO As New Common.DataMeterSetupLogDao(DB)
            DAO.CreateTable()

        End Using

    End Sub

    Private Sub MakeWkMeterSetup()
        Using DAO As New Common.DataWorkMeterSetupDao(DB)
            DAO.CreateTable()

        End Using

    End Sub

    Private Sub MakeMeterSetup()
        Using DAO As New Common.DataMstMeterSetupDao(DB)
            DAO.CreateTable()
        End Using

    End Sub

    ''' <summary>
    ''' Reads the schema through a late-bound ADOX catalog on Conn. For each catalog entry whose
    ''' Type is "TABLE" and whose Name equals strTableName, every item of its Keys collection is
    ''' dropped by name through DropExeute. That covers every key ADOX lists for the table, not only
    ''' the primary one. If no table matches, nothing is dropped and no error is raised.
    ''' </summary>
    Private Sub DropPrimaryKey(ByVal strTableName As String)

        Dim strKey As String = ""

        ' catalog is a late-bound ADOX.Catalog. The late-bound member calls below compile only with
        ' Option Strict Off.
        Dim catalog As Object = CreateObject("ADOX.Catalog")

        ' The catalog reads the schema through Conn, while the drops themselves go through
        ' DB.ExecuteSQL.
        catalog.ActiveConnection = Conn

        Try
        For Each tbl As Object In catalog.Tables

            If tbl.Type = "TABLE" AndAlso tbl.Name = strTableName Then

                For Each key As Object In tbl.keys

                    ' The key name is used exactly as ADOX reports it, as the constraint name in
                    ' the ALTER statement.
                    strKey = key.Name

                    DropExeute(strTableName, strKey)

                Next

            End If

        Next
        Finally
            ' Runs even when a drop throws, closing the connection the catalog was attached to.
            catalog.ActiveConnection.Close()
        End Try

        catalog = Nothing

    End Sub

    ''' <summary>
    ''' Builds the statement by plain concatenation. For example, table T_FOOD with key name K gives
    ''' "ALTER TABLE T_FOOD DROP CONSTRAINT K", which is then handed to DB.ExecuteSQL.
    ''' </summary>
    Private Sub DropExeute(ByVal strTableName As String, ByVal keyName As String)

        Dim strSql As String

        strSql = "ALTER TABLE " & strTableName
        strSql = strSql & " DROP CONSTRAINT " & keyName

        DB.ExecuteSQL(strSql, False)

    End Sub

    ''' <summary>
    ''' Reads the clinic name first, then alters INF_MVALUE with it. The master DAO is loaded, the
    ''' ClinicName of its first record (index 0) is read, and that DAO is disposed before
    ''' AlterClinicColumn runs on the outer DAO. Load must yield at least one record for
    ''' GetRecord(0) to have something to return.
    ''' </summary>
    Private Sub MakeClinicNameColumn()

        Using DAO As New Common.DataInfMvalueDao(DB)
            Dim clinic As String = ""

            Using dao2 As New Common.DataMasterDao(DB)
                dao2.Load()
                clinic = dao2.GetRecord(0).ClinicName

            End Using

            DAO.AlterClinicColumn(clinic)

        End Using
    End Sub

    ''' <summary>
    ''' Gated on CSV_SAVE_PATH in INF_ENVIRONMENT.
    ''' </summary>
    Private Sub MakCsvSavePathAddColumn()

        Using DAO As New Common.DataEnvironmentDao(DB)

            DAO.AddColumnCsvSave()

        End Using

    End Sub

    ''' <summary>
    ''' Gated on the MEMO column of T_BLOOD_WORK, so AddColumnVersion2 must add MEMO for the step to
    ''' be recognised as done.
    ''' </summary>
    Private Sub MakeBloodWorkAddColumn()

        Using DAO As New Common.DataBloodWorkDao(DB)
            DAO.AddColumnVersion2()
        End Using

    End Sub

    ''' <summary>
    ''' Gated on VERSION_NO in T_DL_STATUS, so AddColumnVersionUp must create that column for the
    ''' step to be marked finished.
    ''' </summary>
    Private Sub MakeVersionUpColumn()

        Using DAO As New Common.DataDownLoadDao(DB)
            DAO.AddColumnVersionUp()
        End Using

    End Sub

    Private Sub MakeSmtVersion()

        Using DAO As New Common.DataSmtVersionDao(DB)
            DAO.CreateTbl()
        End Using

    End Sub

    Private Sub MakeWalk2Work()

        Using DAO As New Common.DataWalk2WorkDao(DB)
            DAO.CreateTbl()
        End Using

    End Sub

    ''' <summary>
    ''' Creates INF_CAUSE only after the main sequence has found it missing.
    ''' </summary>
    Private Sub MakeInfCause()

        Using DAO As New Common.DataInfCauseDao(DB)

            DAO.CreateTable()

        End Using

    End Sub

    Private Sub MakePompStop()

        Using DAO As New Common.DataPompStopDao(DB)

            DAO.CreateTbl()

        End Using

    End Sub
    Private Sub MakeSmtEsmbgWalkInput()

        Using DAO As New Common.DataSmtEsmbgWalkInputDao(DB)
            DAO.CreateTbl()
        End Using

    End Sub

    ''' <summary>
    ''' Gated on NYUGAI_FLG in INF_PATIENT, so AddColumnNyugaiFlg must add that column for the check
    ''' to pass next time.
    ''' </summary>
    Private Sub MakeNyugaiFlgColumn()

        Using DAO As New Common.DataPatientDao(DB)
            DAO.AddColumnNyugaiFlg()

        End Using

    End Sub

    ''' <summary>
    ''' Creates INF_DOWNLOAD_LOG. Later in the main sequence the same DAO class alters DOWNLOAD_TIME
    ''' whenever its width is not reported as 4.
    ''' </summary>
    Private Sub MakeDLLog()

        Using DAO As New Common.DataDownloadLogDao(DB)

            DAO.CreateTbl()

        End Using

    End Sub

    ''' <summary>
    ''' Gated on DL_INTERVAL_HIKAKU in INF_MASTER, so AddColumnIntervalHikaku must add that column.
    ''' </summary>
    Private Sub MakeDlIntervalHikakuColumn()

        Using DAO As New Common.DataMasterDao(DB)

            DAO.AddColumnIntervalHikaku()

        End Using

    End Sub

    ''' <summary>
    ''' Gated on ID_MAX_LENGTH rather than a column named after the method, so AddColumnRelation
    ''' must add ID_MAX_LENGTH for the step to be skipped on later runs.
    ''' </summary>
    Private Sub MakeRelationColumn()

        Using DAO As New Common.DataMasterDao(DB)

            DAO.AddColumnRelation()

        End Using

    End Sub

#End Region

End Class
