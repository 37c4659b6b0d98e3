Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports CALRITIX.Common

''' <summary>
''' Between calls an instance carries only Message and _dbKarte, so one instance can serve several
''' operations in a row as long as Message is read right after the call that failed.
''' </summary>
Public Class MyByoto

    ''' <summary>
    ''' Passed as the first argument of each OutputLog call, so the log lines from these methods
    ''' carry the class name.
    ''' </summary>
    Private Const CLASS_NAME As String = "MyByoto"

    ''' <summary>
    ''' Backing field for Message. It is set only on failure paths and never cleared, so after a
    ''' successful call it can still hold text from an earlier failure.
    ''' </summary>
    Private mMessage As String
    ''' <summary>
    ''' Connection to the second database, created anew in GetKartePatientByotoCodeList and kept as
    ''' a field so that the Catch there closes the same object the Try opened.
    ''' </summary>
    Private _dbKarte As DBCommonKarte

    ''' <summary>
    ''' Read after a -1 result for the user-facing text. The Catch blocks all set the same
    ''' connection wording whatever the exception was, while GetInfkarteOptionRec sets a separate
    ''' text when no option record exists.
    ''' </summary>
    Public Property Message() As String
        Get
            Return mMessage
        End Get
        Set(ByVal Value As String)
            mMessage = Value
        End Set
    End Property

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     メータID病棟取得 </summary>
    ''' <param name="strSerialNo">   (I)checkするメータID </param>
    ''' <param name="tByotoInfo">    (O)メータIDレコード </param>
    ''' <returns>    0:チェックOK 
    '''              1:該当データなし
    '''             -1:DBエラー </returns>
    ''' -------------------------------------------------------------------
    Public Function GetMeterByotoID(ByVal strSerialNo As String, ByRef tByotoInfo As ByotoInfo) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String

        ' Returns 1 rather than -1 when the serial number has no row, so callers can tell an
        ' unmapped meter from a database error.
        Try

            '-- メータID存在チェック --
            cDBCom.Connect()

            '-- 病棟一覧取得SQL作成 --
            strSql = "SELECT b.*, a.BYOTO_ID AS METER_BYOTO_ID "
            ' The LEFT JOIN starts from the meter table, so a meter whose BYOTO_ID has no
            ' INF_POCT_BYOTO row still yields one row, with the b columns null.
            strSql += " FROM INF_POCT_METER_LOCATION a LEFT JOIN INF_POCT_BYOTO b "
            strSql += "   ON a.BYOTO_ID = b.BYOTO_ID "
            strSql += " WHERE a.SERIAL_NO = '" & EscapeSql(strSerialNo) & "' "

            dt = cDBCom.GetDataTable(strSql)
            ' When there is no meter row, ByotoID becomes -1 (held as the string "-1" under Option
            ' Strict Off) and the text fields become empty. The connection is closed here because
            ' the early Return skips the Disconnect below.
            If dt.Rows.Count = 0 Then
                tByotoInfo.ByotoID = -1
                tByotoInfo.ByotoName = ""
                tByotoInfo.Keyword1 = ""
                tByotoInfo.Keyword2 = ""
                tByotoInfo.Keyword3 = ""
                cDBCom.Disconnect()
                Return 1
            End If

            '-- Byoto情報取得 --
            tByotoInfo.ByotoID = NullConvert(dt.Rows(0)("METER_BYOTO_ID"))
            ' The ID was taken from a.BYOTO_ID through the METER_BYOTO_ID alias, because
            ' b.BYOTO_ID is null when the Byoto row is missing. Appending "" turns a Nothing
            ' result into an empty string, and only row 0 is read if a serial number appears more
            ' than once.
            tByotoInfo.ByotoName = NullConvert(dt.Rows(0)("BYOTO_NAME")) & ""
            tByotoInfo.Keyword1 = NullConvert(dt.Rows(0)("KEY_WORD1")) & ""
            tByotoInfo.Keyword2 = NullConvert(dt.Rows(0)("KEY_WORD2")) & ""
            tByotoInfo.Keyword3 = NullConvert(dt.Rows(0)("KEY_WORD3")) & ""

            '-- 切断 --
            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                ' Disconnect is wrapped so that a failure to close, for example after Connect
                ' itself threw, is swallowed and the original exception is the one logged.
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "GetMeterByotoID", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     メータ病棟情報更新 </summary>
    ''' <param name="strSerialNo">        (I)編集するメータID </param>
    ''' <param name="strByotoID">         (I)編集するBYOTO_ID </param>
    ''' <param name="strMachineName">     (I)編集するMACHINE_NAME </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function UpdateMeterByotoID(ByVal strSerialNo As String, _
                                       ByVal strByotoID As String, _
                                       ByVal strMachineName As String) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String

        ' Both writes run in one transaction, so the location insert or update and the
        ' PATIENT_UP_DATE reset either commit together or roll back together.
        Try
            '-- Db接続 --
            cDBCom.Connect()

            '-- Transaction 開始 --
            cDBCom.BeginTransaction()

            '-- 既存レコード検索SQL作成 --
            strSql = "SELECT COUNT(*) AS REC_NUM "
            strSql += " FROM INF_POCT_METER_LOCATION "
            strSql += " WHERE SERIAL_NO = '" + EscapeSql(strSerialNo) + "' "

            dt = cDBCom.GetDataTable(strSql)

            ' REC_NUM is compared late-bound under Option Strict Off. A count of zero inserts a
            ' new row, and any other count updates every row with that SERIAL_NO.
            If dt.Rows(0)("REC_NUM") = 0 Then
                '-- ＤＢにない場合は、新規追加 --
                '-- 新規追加用SQL作成 --
                strSql = "INSERT INTO INF_POCT_METER_LOCATION ( "
                strSql += " SERIAL_NO, "
                strSql += " BYOTO_ID, "
                strSql += " MACHINE_NAME, "
                strSql += " ENTRY_DATE "
                strSql += " ) VALUES ( "
                strSql += "'" + EscapeSql(strSerialNo) + "', "
                strSql += "'" + EscapeSql(strByotoID) + "', "
                ' The machine name is trimmed before storing, and the UPDATE branch trims it too,
                ' so outer spaces from the caller are never written.
                strSql += "'" + EscapeSql(Trim(strMachineName)) + "', "
                ' Now is local time formatted as 14 zero-padded digits (year, month, day, 24-hour
                ' hour, minute, second), so these strings sort in time order; the UPDATE branch
                ' refreshes ENTRY_DATE the same way.
                strSql += "'" + Now.ToString("yyyyMMddHHmmss") + "' "
                strSql += " )"
            Else
                '-- 編集用SQL作成 --
                strSql = "UPDATE INF_POCT_METER_LOCATION SET "
                strSql += " BYOTO_ID = '" + EscapeSql(strByotoID) + "', "
                strSql += " MACHINE_NAME = '" + EscapeSql(Trim(strMachineName)) + "', "
                strSql += " ENTRY_DATE = '" + Now.ToString("yyyyMMddHHmmss") + "' "
                strSql += " WHERE SERIAL_NO = '" + EscapeSql(strSerialNo) + "' "
            End If

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)


            ' PATIENT_UP_DATE is set to an empty string for this serial every time the mapping is
            ' written, whether or not the Byoto changed. If POCT_ID_RENEWAL_INF has no row for the
            ' serial, nothing is updated and no row is added. GetMeterByotoList reads this column
            ' back through its join.
            strSql = "UPDATE POCT_ID_RENEWAL_INF SET "
            strSql += " PATIENT_UP_DATE = '' "
            strSql += " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "' "

            ' Logged before the statement runs, so the line appears even when the UPDATE then
            ' fails and everything rolls back.
            OutputLog(CLASS_NAME, "UpdateMeterByotoID", 3, "Update date for POCT_ID_RENEWAL_INF(PATIENT_UP_DATE) '" & strSerialNo & "'->''")

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)


            '-- Commit --
            cDBCom.CommitTransaction()

            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                ' RollbackTransaction sits inside the inner Try so that any exception from it or
                ' from Disconnect is swallowed and the original error is the one logged.
                cDBCom.RollbackTransaction()
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "UpdateMeterByotoID", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     メータ病棟情報一覧取得 </summary>
    ''' <param name="strByotoName">      (I)検索する病棟名 </param>
    ''' <param name="strMachineName">    (I)検索する機械名 </param>
    ''' <param name="aryMeterList">      (O)メータレコード </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function GetMeterByotoList(ByVal strByotoName As String, _
                                      ByVal strMachineName As String, _
                                      ByVal bAllFlg As Boolean, _
                                      ByVal bByotoFlg As Boolean, _
                                      ByRef aryMeterList As ArrayList) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String
        Dim strWhere As String = ""
        Dim nCnt As Integer

        Dim tMeterInfo As MeterInfo

        Try

            ' Nothing inputs become empty strings so the .Equals checks below cannot throw; an
            ' empty string means no filter for that field.
            If (IsNothing(strByotoName)) Then
                strByotoName = ""
            End If

            If (IsNothing(strMachineName)) Then
                strMachineName = ""
            End If

            '-- メータID存在チェック --
            cDBCom.Connect()

            '-- 病棟一覧取得SQL作成 --
            strSql = "SELECT a.*, b.BYOTO_NAME, c.USER_UP_DATE, c.PATIENT_UP_DATE "
            ' The first join is parenthesized because Access requires this when two joins are
            ' chained. Both joins are LEFT, so meters without a Byoto or without a renewal row are
            ' still listed, with nulls in those columns.
            strSql += " FROM (INF_POCT_METER_LOCATION a LEFT JOIN INF_POCT_BYOTO b "
            strSql += "   ON a.BYOTO_ID = b.BYOTO_ID) "
            strSql += " LEFT JOIN POCT_ID_RENEWAL_INF c "
            strSql += "   ON a.SERIAL_NO = c.SERIAL_NO "

            ' With bByotoFlg False, strByotoName is ignored. A non-empty name filters by
            ' substring. An empty name with bAllFlg False keeps only meters with no Byoto name (an
            ' unmatched BYOTO_ID or a blank name), and an empty name with bAllFlg True adds no
            ' Byoto filter. For example, (True, "", False) lists only unassigned meters.
            If (bByotoFlg) Then
                If (Not strByotoName.Equals("")) Then
                    If (Not strWhere.Equals("")) Then
                        strWhere += " AND b.BYOTO_NAME LIKE '%" + EscapeSql(strByotoName) + "%' "
                    Else
                        strWhere = " WHERE b.BYOTO_NAME LIKE '%" + EscapeSql(strByotoName) + "%' "
                    End If
                Else
                    If (Not bAllFlg) Then
                        If (Not strWhere.Equals("")) Then
                            strWhere += " AND (b.BYOTO_NAME IS NULL OR b.BYOTO_NAME = '') "
                        Else
                            strWhere = " WHERE (b.BYOTO_NAME IS NULL OR b.BYOTO_NAME = '') "
                        End If
                    End If
                End If
            End If

            ' The machine-name filter does not depend on the flags: it joins with AND when a Byoto
            ' condition exists and otherwise starts the WHERE clause. Both filters wrap the value
            ' in %, so "A" matches any name containing A.
            If (Not strMachineName.Equals("")) Then
                If (Not strWhere.Equals("")) Then
                    strWhere += " AND a.MACHINE_NAME LIKE '%" + EscapeSql(strMachineName) + "%' "
                Else
                    strWhere = " WHERE a.MACHINE_NAME LIKE '%" + EscapeSql(strMachineName) + "%' "
                End If
            End If

            strSql += strWhere

            ' Sorted by Byoto name and then serial, so the meters of one Byoto come out together.
            strSql += " ORDER BY b.BYOTO_NAME, a.SERIAL_NO "

            dt = cDBCom.GetDataTable(strSql)

            ' Rows are appended to the caller's list, which must already exist. The list is not
            ' cleared, so two calls with the same list accumulate both results.
            If (dt.Rows.Count > 0) Then
                '-- 一覧情報取得 --
                For nCnt = 0 To dt.Rows.Count - 1

                    tMeterInfo = New MeterInfo

                    ' BYOTO_ID comes from the meter table's a.* columns, so it is filled even when
                    ' the Byoto name is empty.
                    tMeterInfo.ByotoID = NullConvert(dt.Rows(nCnt)("BYOTO_ID"))
                    tMeterInfo.ByotoName = NullConvert(dt.Rows(nCnt)("BYOTO_NAME")) & ""
                    tMeterInfo.SerialNo = NullConvert(dt.Rows(nCnt)("SERIAL_NO")) & ""
                    tMeterInfo.MachineName = NullConvert(dt.Rows(nCnt)("MACHINE_NAME")) & ""
                    tMeterInfo.EntryDate = NullConvert(dt.Rows(nCnt)("ENTRY_DATE")) & ""
                    ' USER_UP_DATE and PATIENT_UP_DATE come from the renewal table and are empty
                    ' strings when the meter has no renewal row.
                    tMeterInfo.UserUpDate = NullConvert(dt.Rows(nCnt)("USER_UP_DATE")) & ""
                    tMeterInfo.PatientUpDate = NullConvert(dt.Rows(nCnt)("PATIENT_UP_DATE")) & ""

                    aryMeterList.Add(tMeterInfo)

                Next
            End If

            '-- 切断 --
            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "GetMeterByotoList", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟情報取得（端末紐付け情報） </summary>
    ''' <param name="tByotoInfo">    (O)病棟情報 </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function GetByotoInfo(ByRef tByotoInfo As ByotoInfo) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String
        Dim nCnt As Integer

        Dim tByotoListinfo As ByotoListInfo

        Try

            '-- 構造体の初期化 --
            InitByotoInfo(tByotoInfo)

            '-- Db接続 --
            cDBCom.Connect()

            '-- 病棟使用区分取得SQL作成 --
            strSql = "SELECT BYOTO_USE_KBN FROM INF_POCT_MASTER"

            '-- SQL実行 --
            dt = cDBCom.GetDataTable(strSql)

            ' UseKbn defaults to "0" when INF_POCT_MASTER has no row or holds a null flag; only
            ' the first row is read. The check methods treat "1" as on.
            If dt.Rows.Count = 0 Then
                tByotoInfo.UseKbn = "0"
            Else
                If Not IsDBNull(dt.Rows(0)("BYOTO_USE_KBN")) Then
                    tByotoInfo.UseKbn = dt.Rows(0)("BYOTO_USE_KBN")
                Else
                    tByotoInfo.UseKbn = "0"
                End If
            End If


            '-- 端末に紐付けられた病棟を検索 --
            strSql = "SELECT a.*, b.BYOTO_NAME, b.KEY_WORD1, b.KEY_WORD2, b.KEY_WORD3 "
            strSql += " FROM INF_POCT_TERM_LOCATION a, INF_POCT_BYOTO b "
            ' The current machine name is the TERM_ID key. This inner join drops a terminal whose
            ' BYOTO_ID has no INF_POCT_BYOTO row, so that case lands in the -1 branch below, the
            ' same as an unmapped terminal.
            strSql += " WHERE a.BYOTO_ID = b.BYOTO_ID AND a.TERM_ID = '" & System.Environment.MachineName & "' "

            dt = cDBCom.GetDataTable(strSql)


            ' -1 marks that this terminal has no Byoto, which differs from the 0 that
            ' InitByotoInfo sets; CheckByotoSettingByTerm requires at least 1.
            If dt.Rows.Count = 0 Then
                '初期値なし
                tByotoInfo.ByotoID = -1
                tByotoInfo.ByotoName = ""
                tByotoInfo.Keyword1 = ""
                tByotoInfo.Keyword2 = ""
                tByotoInfo.Keyword3 = ""
            Else
                'Byoto情報取得
                tByotoInfo.ByotoID = NullConvert(dt.Rows(0)("BYOTO_ID"))
                tByotoInfo.ByotoName = NullConvert(dt.Rows(0)("BYOTO_NAME")) & ""
                tByotoInfo.Keyword1 = NullConvert(dt.Rows(0)("KEY_WORD1")) & ""
                tByotoInfo.Keyword2 = NullConvert(dt.Rows(0)("KEY_WORD2")) & ""
                tByotoInfo.Keyword3 = NullConvert(dt.Rows(0)("KEY_WORD3")) & ""
            End If

            '-- 病棟一覧取得SQL作成 --
            strSql = "SELECT * FROM INF_POCT_BYOTO "
            ' BYOTO_ID is text, so it is cast to integer for ordering: for 1, 2 and 10 a text sort
            ' gives 1, 10, 2, while the cast gives 1, 2, 10. Access uses CINT and other databases
            ' CONVERT.
            If (cDBCom.GetDbType().ToUpper() = "ACCESS") Then
                strSql += " ORDER BY CINT(BYOTO_ID) "
            Else
                strSql += " ORDER BY CONVERT(INT,BYOTO_ID) "
            End If

            '-- SQL実行 --
            dt = cDBCom.GetDataTable(strSql)

            If dt.Rows.Count > 0 Then
                For nCnt = 0 To dt.Rows.Count - 1
                    '-- Byoto情報取得 --
                    tByotoListinfo = New ByotoListInfo

                    tByotoListinfo.ByotoID = NullConvert(dt.Rows(nCnt)("BYOTO_ID"))
                    tByotoListinfo.ByotoName = NullConvert(dt.Rows(nCnt)("BYOTO_NAME")) & ""
                    tByotoListinfo.Keyword1 = NullConvert(dt.Rows(nCnt)("KEY_WORD1")) & ""
                    tByotoListinfo.Keyword2 = NullConvert(dt.Rows(nCnt)("KEY_WORD2")) & ""
                    tByotoListinfo.Keyword3 = NullConvert(dt.Rows(nCnt)("KEY_WORD3")) & ""

                    ' Entries go into the list InitByotoInfo created at the start, so each call
                    ' returns only this call's rows.
                    tByotoInfo.ByotoList.Add(tByotoListinfo)

                Next
            End If

            '-- 切断 --
            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "GetByotoInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function


    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟設定確認(端末に関連づけられている病棟) </summary>
    ''' <param name="checkF">        (O)判定結果（True/False) </param>
    ''' <param name="tByotoInfo">    (O)病棟情報 </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function CheckByotoSetting(ByRef checkF As Boolean, _
                                      ByRef tByotoInfo As ByotoInfo, _
                                      Optional ByVal nPUKbn As Integer = 0) As Integer

        Dim nRet As Integer
        Dim strSql As String

        '-- 病棟情報取得 --
        nRet = GetByotoInfo(tByotoInfo)
        ' On -1, checkF is False. tByotoInfo may then be only partly filled, because GetByotoInfo
        ' resets it first and stops at the failing query.
        If nRet = -1 Then
            checkF = False
            Return -1
        End If

        '-- 使用区分が使用中 --
        If (tByotoInfo.UseKbn = "1") Then

            Dim cDBCom As New DBCommon
            Dim dt As New DataTable

            Try
                '-- Db接続 --
                cDBCom.Connect()

                '-- 件数取得SQL作成 --
                If (nPUKbn = 0) Then
                    ' With nPUKbn 0, the count covers patients that have both an INF_TIMEZONE and
                    ' an INF_CONFIG row; these are inner joins, so a patient with several matching
                    ' rows is counted once per combination. Any other nPUKbn counts INF_MEAS_USER
                    ' rows.
                    strSql = "SELECT COUNT(X.PATIENT_ID) AS REC_NUM "
                    strSql += " FROM INF_PATIENT X, INF_TIMEZONE Y, INF_CONFIG Z "
                    strSql += " WHERE X.PATIENT_ID = Y.PATIENT_ID AND X.PATIENT_ID = Z.PATIENT_ID "
                    '-- SQL実行 --
                    dt = cDBCom.GetDataTable(strSql)
                Else
                    strSql = "SELECT COUNT(USER_ID) AS REC_NUM "
                    strSql += " FROM INF_MEAS_USER "
                    '-- SQL実行 --
                    dt = cDBCom.GetDataTable(strSql)
                End If

                ' checkF is True only when the count is above 100: a count of 100 gives False and
                ' 101 gives True. Both outcomes return 0; only a database error returns -1.
                If NullConvertZero(dt.Rows(0)("REC_NUM")) <= 100 Then
                    OutputLog(CLASS_NAME, "CheckByotoSetting", 2, "Ward settings are ON but there is no ward patient data synchronization since patient data is less than 100...")
                    checkF = False
                Else
                    ' 読み込み
                    checkF = True
                End If

                '-- 切断 --
                cDBCom.Disconnect()

            Catch ex As Exception
                'DBアクセスエラー
                checkF = False
                Try
                    cDBCom.Disconnect()
                Catch ex2 As Exception
                End Try

                OutputLog(CLASS_NAME, "CheckByotoSetting", 1, ex.Message)
                Message = "Unable to connect database. Check database and network."
                Return -1
            End Try

        Else
            ' When UseKbn is anything but "1", no count is run, and the result is False with a
            ' return of 0.
            OutputLog(CLASS_NAME, "CheckByotoSetting", 2, "Ward settings are OFF so there is no ward patient data synchronization...")
            checkF = False
        End If

        Return 0

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟より使用デバイス有効判定(端末に関連づけられている病棟) </summary>
    ''' <param name="checkF">        (O)判定結果（True/False) </param>
    ''' <param name="tByotoInfo">    (O)病棟情報 </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function CheckByotoSettingByTerm(ByRef checkF As Boolean, _
                                            ByRef tByotoInfo As ByotoInfo) As Integer

        Dim nRet As Integer

        '-- 病棟情報取得 --
        nRet = GetByotoInfo(tByotoInfo)
        If nRet = -1 Then
            checkF = False
            Return -1
        End If

        '-- 使用区分が使用中
        If tByotoInfo.UseKbn = "1" And tByotoInfo.ByotoID >= 1 Then
            ' True requires both the flag "1" and a mapped Byoto. ByotoID is a string, and under
            ' Option Strict Off the >= 1 test converts it to a number, so "-1" and "0" fail while
            ' "3" passes. And evaluates both operands.
            checkF = True
        Else
            checkF = False
        End If

        Return 0

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟情報更新(端末紐付け情報) </summary>
    ''' <param name="tByotoInfo">        (I)更新データ </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function UpdateByotoInfo(ByRef tByotoInfo As ByotoInfo) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String

        Try
            '-- Db接続 --
            cDBCom.Connect()

            '-- Transaction 開始 --
            cDBCom.BeginTransaction()

            '-- 病棟使用区分の変更 --
            strSql = "UPDATE INF_POCT_MASTER SET "
            ' The UPDATE has no WHERE clause, so the flag is written to every INF_POCT_MASTER row;
            ' GetByotoInfo reads it back from the first row.
            strSql += " BYOTO_USE_KBN = '" & EscapeSql(tByotoInfo.UseKbn) & "' "

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)

            '-- 既存レコード検索SQL作成 --
            strSql = "SELECT COUNT(*) AS REC_NUM "
            strSql += " FROM INF_POCT_TERM_LOCATION "
            strSql += " WHERE TERM_ID = '" & System.Environment.MachineName & "'"

            dt = cDBCom.GetDataTable(strSql)

            ' Insert or update keyed by the current machine name, in the same transaction as the
            ' flag change so both commit together. ByotoList is not written here; list entries are
            ' changed through UpdateByotoListInfo.
            If NullConvertZero(dt.Rows(0)("REC_NUM")) = 0 Then
                '-- ＤＢにない場合は、新規追加SQL作成 --
                strSql = "INSERT INTO INF_POCT_TERM_LOCATION ( "
                strSql += " TERM_ID, "
                strSql += " BYOTO_ID "
                strSql += " ) VALUES ( "
                strSql += "'" & System.Environment.MachineName & "', "
                strSql += "'" & EscapeSql(tByotoInfo.ByotoID) & "' "
                strSql += " )"
            Else
                '-- 編集用SQL作成 --
                strSql = "UPDATE INF_POCT_TERM_LOCATION SET "
                strSql += " BYOTO_ID = '" & EscapeSql(tByotoInfo.ByotoID) & "' "
                strSql += " WHERE TERM_ID = '" & System.Environment.MachineName & "'"
            End If

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)

            '-- Commit --
            cDBCom.CommitTransaction()

            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.RollbackTransaction()
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "UpdateByotoInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟情報（表示用)更新 </summary>
    ''' <param name="tByotoListInfo">    (I)更新データ </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function UpdateByotoListInfo(ByVal nIdx As Integer, ByRef tByotoListInfo As ByotoListInfo) As Integer

        Dim cDBCom As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String

        Try
            '-- Db接続 --
            cDBCom.Connect()

            ' nIdx only chooses the statement: -1 inserts a new Byoto with the given ByotoID, and
            ' any other value updates the row with that ByotoID. Neither branch checks for an
            ' existing row, and since only one statement runs, no transaction is opened.
            If (nIdx = -1) Then
                '-- 新規追加用SQL作成 --
                strSql = "INSERT INTO INF_POCT_BYOTO ( "
                strSql += " BYOTO_ID, "
                strSql += " BYOTO_NAME, "
                strSql += " KEY_WORD1, "
                strSql += " KEY_WORD2, "
                strSql += " KEY_WORD3 "
                strSql += " ) VALUES ( "
                strSql += "'" & EscapeSql(tByotoListInfo.ByotoID) & "', "
                strSql += "'" & EscapeSql(tByotoListInfo.ByotoName) & "', "
                strSql += "'" & EscapeSql(tByotoListInfo.Keyword1) & "', "
                strSql += "'" & EscapeSql(tByotoListInfo.Keyword2) & "', "
                strSql += "'" & EscapeSql(tByotoListInfo.Keyword3) & "' "
                strSql += " )"
            Else
                '-- 編集用SQL作成 --
                strSql = "UPDATE INF_POCT_BYOTO SET "
                strSql += " BYOTO_NAME = '" & EscapeSql(tByotoListInfo.ByotoName) & "', "
                strSql += " KEY_WORD1 = '" & EscapeSql(tByotoListInfo.Keyword1) & "', "
                strSql += " KEY_WORD2 = '" & EscapeSql(tByotoListInfo.Keyword2) & "', "
                strSql += " KEY_WORD3 = '" & EscapeSql(tByotoListInfo.Keyword3) & "' "
                ' BYOTO_ID is the key the WHERE clause matches, so it is never changed here; an ID
                ' with no row updates nothing.
                strSql += " WHERE BYOTO_ID = '" & EscapeSql(tByotoListInfo.ByotoID) & "' "
            End If


            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)

            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "UpdateByotoListInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟情報（表示用)削除 </summary>
    ''' <param name="strByotoID">    (I)削除BYOTO_ID </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function DeleteByotoListInfo(ByVal strByotoID As String) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String
        Dim dt As New DataTable

        Try
            '-- Db接続 --
            cDBCom.Connect()
            ' The three deletes share one transaction, so the Byoto row and the terminal and meter
            ' mappings that point to it are removed together or not at all.
            cDBCom.BeginTransaction()

            ' 病棟情報の削除
            strSql = "DELETE FROM INF_POCT_BYOTO WHERE BYOTO_ID = '" & EscapeSql(strByotoID) & "'"

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)

            ' 病棟自動追尾機能で端末に割り当てていた病棟を配置していた場合、当該設定も個別に解除
            strSql = "DELETE FROM INF_POCT_TERM_LOCATION WHERE BYOTO_ID = '" & EscapeSql(strByotoID) & "'"

            '-- SQL実行 --
            cDBCom.ExecuteSQL(strSql)

            ' メータ病棟紐付情報も削除する
            strSql = "DELETE FROM INF_POCT_METER_LOCATION WHERE BYOTO_ID = '" & EscapeSql(strByotoID) & "'"

            ' After commit, GetMeterByotoID returns 1 for meters that pointed at this ID, and
            ' GetByotoInfo reports ByotoID -1 for terminals that did.
            cDBCom.ExecuteSQL(strSql)

            cDBCom.CommitTransaction()

            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.RollbackTransaction()
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "DeleteByotoListInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     次の病棟ID取得 </summary>
    ''' <param name="strByotoID">    (O)次のBYOTO_ID </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function GetNextByotoID(ByRef strByotoID As String) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String
        Dim dt As New DataTable

        Try
            '-- Db接続 --
            cDBCom.Connect()

            '-- BYOTO_ID MAX値取得 --
            If (cDBCom.GetDbType().ToUpper() = "ACCESS") Then
                ' MAX is taken over the integer cast so that 10 outranks 9; as text, MAX of "9"
                ' and "10" would be "9", and the next ID would be 10 again.
                strSql = "SELECT MAX(CINT(BYOTO_ID)) AS BYOTO_ID FROM INF_POCT_BYOTO"
            Else
                strSql = "SELECT MAX(CONVERT(INT,BYOTO_ID)) AS BYOTO_ID FROM INF_POCT_BYOTO"
            End If

            '-- SQL実行 --
            dt = cDBCom.GetDataTable(strSql)

            ' On an empty table, MAX yields one row holding null, which the IsDBNull branch turns
            ' into "1"; the Rows.Count check covers a result with no row at all.
            If dt.Rows.Count = 0 Then
                strByotoID = "1"
            Else
                If Not IsDBNull(dt.Rows(0)("BYOTO_ID")) Then
                    ' For example, a maximum of 7 gives 8, stored back in the string as "8" under
                    ' Option Strict Off.
                    strByotoID = CInt(dt.Rows(0)("BYOTO_ID")) + 1
                Else
                    strByotoID = "1"
                End If
            End If


            '-- 切断 --
            cDBCom.Disconnect()

            Return 0

        Catch ex As Exception
            'DBアクセスエラー
            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception
            End Try

            OutputLog(CLASS_NAME, "GetNextByotoID", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟情報構造体の初期化 </summary>
    ''' -------------------------------------------------------------------
    Private Sub InitByotoInfo(ByRef tByotoInfo As ByotoInfo)

        ' Resets every field before GetByotoInfo fills it; ByotoID 0 is then overwritten there
        ' with a real ID or with -1.
        tByotoInfo.UseKbn = "0"
        tByotoInfo.ByotoID = 0
        tByotoInfo.ByotoName = ""
        tByotoInfo.Keyword1 = ""
        tByotoInfo.Keyword2 = ""
        tByotoInfo.Keyword3 = ""

        ' A new ArrayList on every call, so a ByotoInfo reused across calls keeps no entries from
        ' an earlier list, and the Add calls in GetByotoInfo always have a list to add to.
        Dim ArrByotoList As New ArrayList()
        tByotoInfo.ByotoList = ArrByotoList

    End Sub

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟テーブル構造体 </summary>
    ''' -------------------------------------------------------------------
    Public Structure ByotoInfo
        Dim UseKbn As String                  '使用区分
        ''' <summary>
        ''' A String even though it holds numbers. Integer values such as -1 are stored by implicit
        ''' conversion, and the &gt;= test in CheckByotoSettingByTerm converts it back.
        ''' </summary>
        Dim ByotoID As String
        Dim ByotoName As String
        Dim Keyword1 As String         '検索キーワード１
        Dim Keyword2 As String         '検索キーワード２
        Dim Keyword3 As String         '検索キーワード３
        ''' <summary>
        ''' After GetByotoInfo, holds one ByotoListInfo per INF_POCT_BYOTO row in numeric ID order;
        ''' on a new ByotoInfo it is Nothing until InitByotoInfo runs.
        ''' </summary>
        Dim ByotoList As ArrayList
    End Structure

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     病棟一覧構造体 </summary>
    ''' -------------------------------------------------------------------
    Public Structure ByotoListInfo
        Dim ByotoID As String
        Dim ByotoName As String
        Dim Keyword1 As String         '検索キーワード１
        Dim Keyword2 As String         '検索キーワード２
        Dim Keyword3 As String         '検索キーワード３
    End Structure

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     Meter一覧構造体 </summary>
    ''' -------------------------------------------------------------------
    Public Structure MeterInfo
        ''' <summary>
        ''' One row of GetMeterByotoList. Every field is a string, empty where the column was null,
        ''' and the date fields keep the text format they are stored in.
        ''' </summary>
        Dim ByotoID As String
        Dim ByotoName As String
        Dim SerialNo As String
        Dim MachineName As String
        Dim EntryDate As String
        Dim UserUpDate As String
        Dim PatientUpDate As String
    End Structure


    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     同期対象患者とメータ内患者の一致チェック </summary>
    ''' <param name="strSerialNo">   (I)checkするメータID </param>
    ''' <param name="bEqualsFlg">    (O)一致あり(True/False) </param>
    ''' -------------------------------------------------------------------
    Public Sub CheckSycnPatientMeterDataCheck(ByVal strSerialNo As String, ByRef bEqualsFlg As Boolean)

        Dim dt_meter As DataTable
        Dim dt_now As DataTable
        Dim ret As Integer
        Dim nCnt As Integer

        Try

            dt_now = New DataTable
            dt_meter = New DataTable

            '-- デフォルトデータ取得(同期対象) --
            ret = GetSyncPatientDataTable(dt_now)
            ' An error in either fetch leaves bEqualsFlg False, which is the same result as a
            ' mismatch, so a caller cannot tell the two apart.
            If ret = -1 Then
                bEqualsFlg = False
                Return
            End If

            '-- メータにセットされているデータを取得 --
            ret = GetNowMeterPatientDataTable(strSerialNo, dt_meter)
            If ret = -1 Then
                bEqualsFlg = False
                Return
            End If

            '-- 件数の一致チェック --
            ' 同期データとメーターの件数が一致してから、同期患者集合とメーター内患者集合が一致するかチェックする
            If (dt_now.Rows.Count = dt_meter.Rows.Count) Then
                ' Both tables are sorted by PATIENT_KANA descending, so comparing position by
                ' position compares the two name lists. For example, sync C, B, A against meter C,
                ' B, A gives True, while meter C, A, A has the same count but fails at the second
                ' row.
                For nCnt = 1 To dt_now.Rows.Count
                    If dt_now.Rows(nCnt - 1)("PATIENT_KANA").Equals(dt_meter.Rows(nCnt - 1)("PATIENT_KANA")) = False Then
                        bEqualsFlg = False
                        Return
                    End If
                Next
                bEqualsFlg = True
                Return
            End If

            ' Different row counts skip the loop and end False; two empty tables count as equal
            ' and give True.
            bEqualsFlg = False


        Catch ex As Exception
            ' Any exception, such as a table without a PATIENT_KANA column, ends with False.
            bEqualsFlg = False
        End Try


    End Sub

    ''' <summary>
    ''' Same comparison as CheckSycnPatientMeterDataCheck, over USER_KANANAME from the user sync
    ''' rows and the meter's user rows, with the same False result on error or mismatch.
    ''' </summary>
    Public Sub CheckSycnUserMeterDataCheck(ByVal strSerialNo As String, ByRef bEqualsFlg As Boolean)

        Dim dt_meter As DataTable
        Dim dt_now As DataTable
        Dim ret As Integer
        Dim nCnt As Integer

        Try

            dt_now = New DataTable
            dt_meter = New DataTable

            '-- デフォルトデータ取得(同期対象) --
            ret = GetSyncUserDataTable(dt_now)
            If ret = -1 Then
                bEqualsFlg = False
                Return
            End If

            '-- メータにセットされているデータを取得 --
            ret = GetNowMeterUserDataTable(strSerialNo, dt_meter)
            If ret = -1 Then
                bEqualsFlg = False
                Return
            End If

            '-- 件数の一致チェック --
            If (dt_now.Rows.Count = dt_meter.Rows.Count) Then
                ' Positional match relies on both queries sorting USER_KANANAME descending.
                For nCnt = 1 To dt_now.Rows.Count
                    If dt_now.Rows(nCnt - 1)("USER_KANANAME").Equals(dt_meter.Rows(nCnt - 1)("USER_KANANAME")) = False Then
                        bEqualsFlg = False
                        Return
                    End If
                Next
                bEqualsFlg = True
                Return
            End If

            bEqualsFlg = False


        Catch ex As Exception
            bEqualsFlg = False
        End Try


    End Sub


    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     同期対象患者情報を取得する </summary>
    ''' <param name="dt">         データ格納用テーブル(O) </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------
    Public Function GetSyncPatientDataTable(ByRef dt As DataTable) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String = ""
        Dim tByotoInfo As ByotoInfo

        Dim ret As Integer
        Dim bResult As Boolean

        Try


            ' CheckByotoSettingByTerm fills tByotoInfo; only bResult and the Byoto ID and name are
            ' used here.
            tByotoInfo = New ByotoInfo

            '-- 端末に紐付けられた病棟情報を取得 --
            ret = CheckByotoSettingByTerm(bResult, tByotoInfo)

            ' After a failed GetByotoInfo, Message already holds its text, so that text is
            ' appended to the log line.
            If ret = -1 Then
                OutputLog(CLASS_NAME, "GetSyncPatientDataTable", 1, "Error occurred when obtaining ward information." & Message)
                Return -1
            End If

            'DB接続
            cDBCom.Connect()

            '患者一覧取得
            If (bResult = False) Then
                ' Without an active Byoto, only the shared rows with BYOTO_ID '-1' are returned,
                ' and no 100-row cap applies.
                strSql = "SELECT * FROM WORK_POCT_PNAME_SYNC WHERE BYOTO_ID = '-1' ORDER BY PATIENT_KANA DESC"
                OutputLog(CLASS_NAME, "GetSyncPatientDataTable", 3, "Synchronous patient information (no ward)...")
            Else
                OutputLog(CLASS_NAME, "GetSyncPatientDataTable", 3, "Synchronous patient information(" & tByotoInfo.ByotoName & ")...")
                strSql = "SELECT * "

                strSql += " FROM ( " ' X のカッコ
                ' TOP 100 over rows ordered by SORT_NO keeps this Byoto's own rows first and fills
                ' the rest with shared rows; for example, 80 own rows and 50 shared rows yield all
                ' 80 plus 20 shared.
                strSql += " SELECT TOP 100 * "
                strSql += " FROM "
                strSql += " ( "
                ' SORT_NO 1 marks this Byoto's own rows and 2 the shared '-1' rows. The NOT IN
                ' drops a shared row when this Byoto already has a row with the same PATIENT_KANA,
                ' so one name is not taken from both sides.
                strSql += " SELECT 1 AS SORT_NO "
                strSql += "       ,a.* "
                strSql += "   FROM WORK_POCT_PNAME_SYNC a "
                strSql += " WHERE a.BYOTO_ID = '" & EscapeSql(tByotoInfo.ByotoID) & "' "
                strSql += " UNION ALL "
                strSql += " SELECT 2 AS SORT_NO "
                strSql += "       ,b.* "
                strSql += "   FROM WORK_POCT_PNAME_SYNC b "
                strSql += " WHERE b.BYOTO_ID = '-1' "
                strSql += "   AND b.PATIENT_KANA NOT IN (SELECT c.PATIENT_KANA FROM WORK_POCT_PNAME_SYNC c WHERE c.BYOTO_ID = '" & EscapeSql(tByotoInfo.ByotoID) & "') "
                strSql += " ) x "
                strSql += " ORDER BY SORT_NO) y "
                ' The outer query re-sorts the kept rows by PATIENT_KANA descending, the order
                ' GetNowMeterPatientDataTable also uses, which the row-by-row check in
                ' CheckSycnPatientMeterDataCheck depends on.
                strSql += " ORDER BY PATIENT_KANA DESC "
            End If

            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetSyncPatientDataTable", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' User counterpart of GetSyncPatientDataTable: the same two cases and the same 100-row cap,
    ''' over WORK_POCT_UNAME_SYNC, excluding and sorting by USER_KANANAME.
    ''' </summary>
    Public Function GetSyncUserDataTable(ByRef dt As DataTable) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String = ""
        Dim tByotoInfo As ByotoInfo

        Dim ret As Integer
        Dim bResult As Boolean

        Try


            tByotoInfo = New ByotoInfo

            '-- 端末に紐付けられた病棟情報を取得 --
            ret = CheckByotoSettingByTerm(bResult, tByotoInfo)

            If ret = -1 Then
                OutputLog(CLASS_NAME, "GetSyncUserDataTable", 1, "Error occurred when obtaining ward information." & Message)
                Return -1
            End If

            'DB接続
            cDBCom.Connect()

            'UserM一覧取得
            If (bResult = False) Then
                strSql = "SELECT * FROM WORK_POCT_UNAME_SYNC WHERE BYOTO_ID = '-1' ORDER BY USER_KANANAME DESC"
                OutputLog(CLASS_NAME, "GetSyncUserDataTable", 3, "Synchronous HCP information (no ward)...")
            Else
                OutputLog(CLASS_NAME, "GetSyncUserDataTable", 3, "Synchronous HCP information(" & tByotoInfo.ByotoName & ")...")
                strSql = "SELECT * "
                strSql += " FROM ( " ' X のカッコ
                strSql += " SELECT TOP 100 * "
                strSql += " FROM "
                strSql += " ( "
                strSql += " SELECT 1 AS SORT_NO "
                strSql += "       ,a.* "
                strSql += "   FROM WORK_POCT_UNAME_SYNC a "
                strSql += " WHERE a.BYOTO_ID = '" & EscapeSql(tByotoInfo.ByotoID) & "' "
                strSql += " UNION ALL "
                strSql += " SELECT 2 AS SORT_NO "
                strSql += "       ,b.* "
                strSql += "   FROM WORK_POCT_UNAME_SYNC b "
                strSql += " WHERE b.BYOTO_ID = '-1' "
                strSql += "   AND b.USER_KANANAME NOT IN (SELECT c.USER_KANANAME FROM WORK_POCT_UNAME_SYNC c WHERE c.BYOTO_ID = '" & EscapeSql(tByotoInfo.ByotoID) & "') "
                strSql += " ) x "
                strSql += " ORDER BY SORT_NO) y "
                strSql += " ORDER BY USER_KANANAME DESC "
            End If

            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetSyncUserDataTable", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     メータ現在情報(患者)を取得する </summary>
    ''' <param name="strSerialNo">         メータID(I) </param>
    ''' <param name="dt">                  データ格納用テーブル(O) </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------
    Public Function GetNowMeterPatientDataTable(ByVal strSerialNo As String, ByRef dt As DataTable) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String = ""

        Try

            'DB接続
            cDBCom.Connect()

            '患者一覧取得
            strSql = "SELECT * FROM METER_POCT_PNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "' ORDER BY PATIENT_KANA DESC"
            ' The descending PATIENT_KANA order matches the output of GetSyncPatientDataTable;
            ' changing either order breaks the positional comparison.
            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetNowMeterPatientDataTable", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' User counterpart of GetNowMeterPatientDataTable: the meter's rows from METER_POCT_UNAME,
    ''' sorted by USER_KANANAME descending to line up with GetSyncUserDataTable.
    ''' </summary>
    Public Function GetNowMeterUserDataTable(ByVal strSerialNo As String, ByRef dt As DataTable) As Integer

        Dim cDBCom As New DBCommon
        Dim strSql As String = ""

        Try

            'DB接続
            cDBCom.Connect()

            'UserM一覧取得
            strSql = "SELECT * FROM METER_POCT_UNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "' ORDER BY USER_KANANAME DESC"
            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetNowMeterUserDataTable", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' Returns the INF_MEAS_USER rows whose USER_ID is listed in POCT_RESERVE_MEAS_USER for the
    ''' given ByotoId. IN filters rather than joins, so a user listed twice appears once, and with
    ''' no ORDER BY the row order is not fixed.
    ''' </summary>
    Public Function GetDataTableinPoctReserveMeasUser(ByVal ByotoId As String, ByRef dt As DataTable) As Integer
        Dim cDBCom As New DBCommon

        Try
            cDBCom.Connect()

            Dim strSql As String = ""

            strSql += "SELECT * FROM INF_MEAS_USER "
            strSql += " WHERE USER_ID IN (SELECT USER_ID FROM POCT_RESERVE_MEAS_USER WHERE BYOTO_ID = '" & EscapeSql(ByotoId) & "')"

            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetDataTableinPoctReserveMeasUser", 1, ex.Message)

            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' The complement of GetDataTableinPoctReserveMeasUser for the same ByotoId, with the most
    ''' recent LAST_ACCESS_DATETIME first.
    ''' </summary>
    Public Function GetDataTablenotinPoctReserveMeasUser(ByVal ByotoId As String, ByRef dt As DataTable) As Integer
        Dim cDBCom As New DBCommon

        Try
            cDBCom.Connect()

            Dim strSql As String = ""

            strSql += "SELECT * FROM INF_MEAS_USER "
            strSql += " WHERE USER_ID NOT IN ( "
            strSql += "  SELECT USER_ID FROM POCT_RESERVE_MEAS_USER WHERE BYOTO_ID = '" & EscapeSql(ByotoId) & "') "
            strSql += " ORDER BY LAST_ACCESS_DATETIME DESC"

            dt = cDBCom.GetDataTable(strSql)

            'DB切断
            cDBCom.Disconnect()

            Return 0
        Catch ex As Exception

            Try
                cDBCom.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetDataTablenotinPoctReserveMeasUser", 1, ex.Message)

            Message = "Unable to connect database. Check database and network."
            Return -1
        End Try


    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     患者一覧取得_カルテ病棟コード</summary>
    ''' <param name="aryByotoCodeList">       (O)ArrayList 病棟コード一覧 </param>
    ''' <returns>    0:OK
    '''             -1:Error </returns>
    ''' -------------------------------------------------------------------
    Public Function GetKartePatientByotoCodeList(ByRef aryByotoCodeList As ArrayList) As Integer

        Dim dt As New DataTable
        Dim strSql As String = ""
        Dim strKnjDbPath As String
        Dim strKnjTblName As String

        'INF_KARTE_OPTIONレコード取得
        Dim infkarteOptrec As DataInfKarteOptionDao.InfkarteOption = GetInfkarteOptionRec()
        ' GetInfkarteOptionRec returns Nothing both when this machine has no option row and on a
        ' database error. It has already set mMessage, so the method returns -1 without touching
        ' the second database.
        If (infkarteOptrec Is Nothing) Then
            Return -1
        End If
        strKnjDbPath = infkarteOptrec.KnjDbPath
        strKnjTblName = infkarteOptrec.KnjTblName

        Try
            ' A new DBCommonKarte on each call, connected with the option record's settings. The
            ' table name from the same record goes to both the DAO constructor and
            ' GetByotoCodeList.
            _dbKarte = New DBCommonKarte

            'DB接続
            _dbKarte.Connect(infkarteOptrec)

            Dim dao As DataKartePatientDao = New DataKartePatientDao(_dbKarte, strKnjTblName)

            ' Fills the caller's list, which must already exist.
            dao.GetByotoCodeList(strKnjTblName, aryByotoCodeList)

            'DB切断
            _dbKarte.Disconnect()

            Return 0

        Catch ex As Exception
            Try
                _dbKarte.Disconnect()
            Catch ex2 As Exception

            End Try

            OutputLog(CLASS_NAME, "GetKartePatientByotoCodeList", 1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Loads the INF_KARTE_OPTION record for the current machine name from the main database, or
    ''' returns Nothing with mMessage set.
    ''' </summary>
    Private Function GetInfkarteOptionRec() As DataInfKarteOptionDao.InfkarteOption

        Dim cDBCom As New DBCommon

        Try

            'DB接続
            cDBCom.Connect()

            Dim infkarteOptrec As DataInfKarteOptionDao.InfkarteOption
            ' The Using block disposes of the DAO before the connection is closed below.
            Using dao As New DataInfKarteOptionDao(CObj(cDBCom))
                dao.LoadByTemId(System.Environment.MachineName)
                infkarteOptrec = dao.GetRecord()
            End Using

            ' Nothing here means this machine has no row; the text set here tells that case apart
            ' from the connection failure in the Catch.
            If infkarteOptrec Is Nothing Then
                mMessage = "KartePatient information is not registered to INF_KARTE_OPTION table."
                cDBCom.Disconnect()
                Return Nothing
            End If

            'DB切断
            cDBCom.Disconnect()

            Return infkarteOptrec

        Catch ex As Exception
            cDBCom.Disconnect()

            OutputLog(CLASS_NAME, "GetInfkarteOptionRec", 1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return Nothing
        End Try

    End Function

    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     SQL文字列リテラル用のエスケープ </summary>
    ''' -------------------------------------------------------------------
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        ' Doubles each single quote so the value stays inside a quoted SQL literal: O'Brien
        ' becomes O''Brien. It leaves % and _ alone, so in the LIKE filters of GetMeterByotoList
        ' those characters still act as wildcards.
        Return Replace(strValue, "'", "''")
    End Function


End Class
