' Reads and writes a set of site-wide and per-terminal settings kept in three database tables, and
' switches one flag in a settings file. GetOtherInfo fills an OtherInfo structure in two stages.
' It first loads fixed defaults through InitOtherInfo, then overwrites them with the non-null
' values from the first row of each table. UpdateOtherInfo writes the same fields back inside one
' transaction. The per-terminal table is keyed by machine name, each public function opens its own
' DBCommon connection and returns 0 on success or -1 on failure, and every value put into SQL text
' passes through SqlText.
Option Strict Off
Option Explicit On

Public Class MyOtherSetting
    Private Const CLASS_NAME As String = "MyOtherSetting"

    ''' <summary>
    ''' Set only on failure paths and never cleared on success, so a text from an earlier failure
    ''' stays until the next failure overwrites it.
    ''' </summary>
    Private mMessage As String

    ''' <summary>
    ''' Every field is a String, including flags and the minute count, so callers must convert
    ''' values themselves; the flag defaults are "0" or "1".
    ''' </summary>
    Public Structure OtherInfo
        Dim PUUpdDate As String    'ﾘｽﾄ更新時刻
        Dim UserAuthKbn As String 'ユーザー削除権限 ’apdckowner
        Dim UserAllAuthKbn As String 'ユーザー登録・削除権限
        Dim NameCheckKbn As String '氏名未入力チェックを行うか apdchknamekbn ’氏名チェックを行うかを選択追加（2011/08～）
        Dim PNameCheckKbn As String '氏名未入力チェックを行うか　氏名チェックを行うかを選択追加（2011/08～）
        Dim UNameCheckKbn As String '氏名未入力チェックを行うか　氏名チェックを行うかを選択追加（2011/08～）
        Dim SVDBKanshiKbn As String 'サーバー状態監視
        Dim AutoMeterWriteFlg As String 'メーター自動登録
        Dim DataReadMode As String 'DB書き込み時モード（ReadOnly?ReadWrite?）
        Dim InitUserId As String    'コントロールスプール操作ユーザーID
        Dim PUUpdDate2 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate3 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate4 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate5 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate6 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate7 As String    'ﾘｽﾄ更新時刻
        Dim PUUpdDate8 As String    'ﾘｽﾄ更新時刻
        Dim OrderNoregistKarteSend As String 'オーダ未登録時カルテ情報送信
        Dim FutureMinute As String    '未来時刻登録制限(分)
    End Structure

    Public Property Message() As String
        Get
            Message = mMessage
        End Get
        Set(ByVal Value As String)
            mMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills tOtherInfo in place and returns 0, or returns -1 with Message set; on failure the
    ''' structure keeps its defaults plus whatever fields were read before the exception.
    ''' </summary>
    Public Function GetOtherInfo(ByRef tOtherInfo As OtherInfo) As Integer

        Dim impDB As New CALRITIX.Common.DBCommon  'DBアクセス用
        Dim impTbl As New DataTable             'DBアクセス用データセット
        Dim strSQL As String

        Try
            'ローカル変数初期化
            Call InitOtherInfo(tOtherInfo)

            ' InitOtherInfo has already run at this point, so a failure at any later step leaves
            ' the fields not yet read at their defaults rather than unset.
            impDB.Connect()
            '1.List Update No マスタ
            strSQL = "SELECT * FROM POCT_LIST_UPDATE"
            impTbl = impDB.GetDataTable(strSQL)  'SQL文発行
            'View の戻り値0件
            If impTbl.Rows.Count = 0 Then
                ' With an empty table only PUUpdDate is written here, with the same value Init
                ' gave it; PUUpdDate2 to 8 keep their Init defaults.
                tOtherInfo.PUUpdDate = "050000"
            Else
                ' UPDATE_TIME gates the other seven columns: if it is NULL, all eight fields are
                ' reset at 97 even when UPDATE_TIME2 to 8 hold values.
                If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME")) = False Then
                    tOtherInfo.PUUpdDate = CStr(impTbl.Rows(0).Item("UPDATE_TIME"))
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME2")) = False Then
                        tOtherInfo.PUUpdDate2 = CStr(impTbl.Rows(0).Item("UPDATE_TIME2"))
                    Else
                        tOtherInfo.PUUpdDate2 = "110000"
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME3")) = False Then
                        tOtherInfo.PUUpdDate3 = CStr(impTbl.Rows(0).Item("UPDATE_TIME3"))
                    Else
                        tOtherInfo.PUUpdDate3 = "170000"
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME4")) = False Then
                        tOtherInfo.PUUpdDate4 = CStr(impTbl.Rows(0).Item("UPDATE_TIME4"))
                    Else
                        tOtherInfo.PUUpdDate4 = "210000"
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME5")) = False Then
                        tOtherInfo.PUUpdDate5 = CStr(impTbl.Rows(0).Item("UPDATE_TIME5"))
                    Else
                        tOtherInfo.PUUpdDate5 = ""
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME6")) = False Then
                        tOtherInfo.PUUpdDate6 = CStr(impTbl.Rows(0).Item("UPDATE_TIME6"))
                    Else
                        tOtherInfo.PUUpdDate6 = ""
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME7")) = False Then
                        tOtherInfo.PUUpdDate7 = CStr(impTbl.Rows(0).Item("UPDATE_TIME7"))
                    Else
                        tOtherInfo.PUUpdDate7 = ""
                    End If
                    If IsDBNull(impTbl.Rows(0).Item("UPDATE_TIME8")) = False Then
                        tOtherInfo.PUUpdDate8 = CStr(impTbl.Rows(0).Item("UPDATE_TIME8"))
                    Else
                        tOtherInfo.PUUpdDate8 = ""
                    End If
                Else
                    tOtherInfo.PUUpdDate = "050000"
                    tOtherInfo.PUUpdDate2 = "110000"
                    tOtherInfo.PUUpdDate3 = "170000"
                    tOtherInfo.PUUpdDate4 = "210000"
                    tOtherInfo.PUUpdDate5 = ""
                    tOtherInfo.PUUpdDate6 = ""
                    tOtherInfo.PUUpdDate7 = ""
                    tOtherInfo.PUUpdDate8 = ""
                End If
            End If

            'INF_POCT_MASTER
            strSQL = "SELECT * FROM INF_POCT_MASTER"
            ' Only row 0 is read, so any further rows in this table have no effect on the result.
            impTbl = impDB.GetDataTable(strSQL)  'SQL文発行
            'View の戻り値0件
            If impTbl.Rows.Count = 0 Then
                tOtherInfo.UserAuthKbn = "0"
                tOtherInfo.UserAllAuthKbn = "0"
                tOtherInfo.NameCheckKbn = "0"
                tOtherInfo.PNameCheckKbn = "0"
                tOtherInfo.UNameCheckKbn = "0"
                tOtherInfo.InitUserId = "MEQNET"
                tOtherInfo.OrderNoregistKarteSend = "0"
                tOtherInfo.FutureMinute = "3"
            Else
                If IsDBNull(impTbl.Rows(0).Item("MEAS_USER_AUTH_KBN")) = False Then
                    tOtherInfo.UserAuthKbn = CStr(impTbl.Rows(0).Item("MEAS_USER_AUTH_KBN"))
                Else
                    tOtherInfo.UserAuthKbn = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("MEAS_USER_ALL_AUTH_KBN")) = False Then
                    tOtherInfo.UserAllAuthKbn = CStr(impTbl.Rows(0).Item("MEAS_USER_ALL_AUTH_KBN"))
                Else
                    tOtherInfo.UserAllAuthKbn = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("NAME_CHECK_USE_KBN")) = False Then
                    tOtherInfo.NameCheckKbn = CStr(impTbl.Rows(0).Item("NAME_CHECK_USE_KBN"))
                Else
                    tOtherInfo.NameCheckKbn = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("PATIENT_NAME_CHECK_KBN")) = False Then
                    tOtherInfo.PNameCheckKbn = CStr(impTbl.Rows(0).Item("PATIENT_NAME_CHECK_KBN"))
                Else
                    tOtherInfo.PNameCheckKbn = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("MEAS_NAME_CHECK_KBN")) = False Then
                    tOtherInfo.UNameCheckKbn = CStr(impTbl.Rows(0).Item("MEAS_NAME_CHECK_KBN"))
                Else
                    tOtherInfo.UNameCheckKbn = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("INIT_USER_ID")) = False Then
                    tOtherInfo.InitUserId = CStr(impTbl.Rows(0).Item("INIT_USER_ID"))
                Else
                    tOtherInfo.InitUserId = "MEQNET"
                End If
                If IsDBNull(impTbl.Rows(0).Item("ORDER_NOREGIST_KARTE_SEND")) = False Then
                    tOtherInfo.OrderNoregistKarteSend = CStr(impTbl.Rows(0).Item("ORDER_NOREGIST_KARTE_SEND"))
                Else
                    tOtherInfo.OrderNoregistKarteSend = "0"
                End If
                If IsDBNull(impTbl.Rows(0).Item("FUTURE_MINUTE")) = False Then
                    tOtherInfo.FutureMinute = CStr(impTbl.Rows(0).Item("FUTURE_MINUTE"))
                Else
                    tOtherInfo.FutureMinute = "3"
                End If
            End If

            'INF_POCT_ENVIRONMENT
            strSQL = "SELECT * FROM INF_POCT_ENVIRONMENT"
            ' The key is the current machine name, so each terminal reads its own row, and
            ' UpdateOtherInfo writes back under the same key.
            strSQL = strSQL & " WHERE TERM_ID = '" & SqlText(System.Environment.MachineName) & "'"
            impTbl = impDB.GetDataTable(strSQL)  'SQL文発行
            'View の戻り値0件
            If impTbl.Rows.Count = 0 Then
                tOtherInfo.AutoMeterWriteFlg = "1"
                tOtherInfo.DataReadMode = "0"
            Else
                If IsDBNull(impTbl.Rows(0).Item("AUTO_METER_WRITE_FLG")) = False Then
                    tOtherInfo.AutoMeterWriteFlg = CStr(impTbl.Rows(0).Item("AUTO_METER_WRITE_FLG"))
                Else
                    tOtherInfo.AutoMeterWriteFlg = "1"
                End If
                If IsDBNull(impTbl.Rows(0).Item("DATA_READ_MODE")) = False Then
                    tOtherInfo.DataReadMode = CStr(impTbl.Rows(0).Item("DATA_READ_MODE"))
                Else
                    tOtherInfo.DataReadMode = "0"
                End If
            End If

            ' Disconnect is reached only on the success path; the catch block disconnects on
            ' failure.
            impDB.Disconnect()

            GetOtherInfo = 0
        Catch Excpt As Exception
            Try
                ' Errors from Disconnect are swallowed here so that the original exception is the
                ' one logged and the function still returns -1.
                Call impDB.Disconnect()
            Catch ex As Exception
            End Try
            Call MyCommon.OutputLog(CLASS_NAME, "GetOtherInfo", 1, Excpt.Message)
            Message = "Unable to connect database. Check database and network."
            GetOtherInfo = -1
        End Try
    End Function

    ''' <summary>
    ''' Writes every field of tOtherInfo to the three tables. ByRef is not needed for the result,
    ''' because the structure is only read.
    ''' </summary>
    Public Function UpdateOtherInfo(ByRef tOtherInfo As OtherInfo) As Integer

        Dim impDB As New CALRITIX.Common.DBCommon  'DBアクセス用
        Dim impTbl As New DataTable             'DBアクセス用データセット
        Dim strSQL As String

        Try
            impDB.Connect()
            ' The three UPDATEs share one transaction, and the catch at 244 rolls it back, so a
            ' failure in the second or third statement does not leave the first one committed.
            Call impDB.BeginTransaction()

            '1.List Update No マスタ
            strSQL = "UPDATE POCT_LIST_UPDATE SET "
            ' This UPDATE has no WHERE, so every row gets the same values. Empty fields are stored
            ' as empty text, not NULL: PUUpdDate5 = "" is read back as "" through the non-null
            ' branch in GetOtherInfo.
            strSQL = strSQL & " UPDATE_TIME = '" & SqlText(tOtherInfo.PUUpdDate) & "' "
            strSQL = strSQL & " , UPDATE_TIME2 = '" & SqlText(tOtherInfo.PUUpdDate2) & "' "
            strSQL = strSQL & " , UPDATE_TIME3 = '" & SqlText(tOtherInfo.PUUpdDate3) & "' "
            strSQL = strSQL & " , UPDATE_TIME4 = '" & SqlText(tOtherInfo.PUUpdDate4) & "' "
            strSQL = strSQL & " , UPDATE_TIME5 = '" & SqlText(tOtherInfo.PUUpdDate5) & "' "
            strSQL = strSQL & " , UPDATE_TIME6 = '" & SqlText(tOtherInfo.PUUpdDate6) & "' "
            strSQL = strSQL & " , UPDATE_TIME7 = '" & SqlText(tOtherInfo.PUUpdDate7) & "' "
            strSQL = strSQL & " , UPDATE_TIME8 = '" & SqlText(tOtherInfo.PUUpdDate8) & "' "
            Call impDB.ExecuteSQL(strSQL)

            ' This UPDATE also has no WHERE, so all rows are set, while GetOtherInfo reads only
            ' the first.
            strSQL = "UPDATE INF_POCT_MASTER SET "
            strSQL = strSQL & " MEAS_USER_AUTH_KBN     = '" & SqlText(tOtherInfo.UserAuthKbn) & "', "
            strSQL = strSQL & " MEAS_USER_ALL_AUTH_KBN = '" & SqlText(tOtherInfo.UserAllAuthKbn) & "', "
            strSQL = strSQL & " NAME_CHECK_USE_KBN = '" & SqlText(tOtherInfo.NameCheckKbn) & "', "
            strSQL = strSQL & " MEAS_NAME_CHECK_KBN = '" & SqlText(tOtherInfo.UNameCheckKbn) & "', "
            strSQL = strSQL & " PATIENT_NAME_CHECK_KBN = '" & SqlText(tOtherInfo.PNameCheckKbn) & "', "
            strSQL = strSQL & " ORDER_NOREGIST_KARTE_SEND = '" & SqlText(tOtherInfo.OrderNoregistKarteSend) & "', "
            strSQL = strSQL & " INIT_USER_ID = '" & SqlText(tOtherInfo.InitUserId) & "' "
            strSQL = strSQL & " ,FUTURE_MINUTE = '" & SqlText(tOtherInfo.FutureMinute) & "' "
            Call impDB.ExecuteSQL(strSQL)

            strSQL = "UPDATE INF_POCT_ENVIRONMENT SET "
            strSQL = strSQL & " AUTO_METER_WRITE_FLG = '" & SqlText(tOtherInfo.AutoMeterWriteFlg) & "' "
            strSQL = strSQL & " ,DATA_READ_MODE = '" & SqlText(tOtherInfo.DataReadMode) & "' "
            ' Only the current terminal's row is updated. A terminal with no row gets none
            ' inserted, so GetOtherInfo keeps returning the defaults for AutoMeterWriteFlg and
            ' DataReadMode on that machine.
            strSQL = strSQL & " WHERE TERM_ID = '" & SqlText(System.Environment.MachineName) & "' "
            Call impDB.ExecuteSQL(strSQL)

            Call impDB.CommitTransaction()
            impDB.Disconnect()

            UpdateOtherInfo = 0
        Catch Excpt As Exception
            Try
                Call impDB.RollbackTransaction()
                Call impDB.Disconnect()
            Catch ex As Exception
            End Try
            Call MyCommon.OutputLog(CLASS_NAME, "UpdateOtherInfo", 1, Excpt.Message)
            Message = "Unable to connect database. Check database and network."
            UpdateOtherInfo = -1
        End Try
    End Function

    ''' <summary>
    ''' Looks up a caller-given terminal ID rather than the machine name. bWriteFlg is True when no
    ''' row exists or the column is exactly "1", and False otherwise.
    ''' </summary>
    Public Function GetAutoMeterWriteFlg(ByVal strTermID As String, ByRef bWriteFlg As Boolean) As Integer

        Dim impDB As New CALRITIX.Common.DBCommon  'DBアクセス用
        Dim impTbl As New DataTable             'DBアクセス用データセット
        Dim strSQL As String

        Try
            impDB.Connect()

            'INF_POCT_ENVIRONMENT
            strSQL = "SELECT * FROM INF_POCT_ENVIRONMENT WHERE TERM_ID = '" & SqlText(strTermID) & "'"
            impTbl = impDB.GetDataTable(strSQL)  'SQL文発行
            'View の戻り値0件
            If impTbl.Rows.Count = 0 Then
                bWriteFlg = True
            Else
                Dim wk As String
                ' Concatenating with "" turns DBNull into an empty string, so a NULL column gives
                ' False here. GetOtherInfo gives "1" for the same NULL, so the two readers
                ' disagree on that case.
                wk = impTbl.Rows(0).Item("AUTO_METER_WRITE_FLG") & ""
                ' The comparison is exact and case-sensitive: " 1" or "01" yields False.
                If wk.Equals("1") Then
                    bWriteFlg = True
                Else
                    bWriteFlg = False
                End If
            End If

            impDB.Disconnect()

            GetAutoMeterWriteFlg = 0
        Catch Excpt As Exception
            Try
                Call impDB.Disconnect()
            Catch ex As Exception
            End Try
            Call MyCommon.OutputLog(CLASS_NAME, "GetAutoMeterWriteFlg", 1, Excpt.Message)
            Message = "Unable to connect database. Check database and network."
            GetAutoMeterWriteFlg = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw DATA_READ_MODE text for the given terminal, "0" when no row exists.
    ''' </summary>
    Public Function GetDataReadMode(ByVal strTermID As String, ByRef strReadMode As String) As Integer

        Dim impDB As New CALRITIX.Common.DBCommon  'DBアクセス用
        Dim impTbl As New DataTable             'DBアクセス用データセット
        Dim strSQL As String

        Try
            impDB.Connect()
            strSQL = "SELECT * FROM INF_POCT_ENVIRONMENT WHERE TERM_ID = '" & SqlText(strTermID) & "'"
            impTbl = impDB.GetDataTable(strSQL)  'SQL文発行
            'View の戻り値0件
            If impTbl.Rows.Count = 0 Then
                strReadMode = "0"
            Else
                ' A NULL column becomes "" here, whereas GetOtherInfo maps NULL to "0", so callers
                ' may see either value for an unset mode.
                strReadMode = CStr(impTbl.Rows(0).Item("DATA_READ_MODE") & "")
            End If

            impDB.Disconnect()
            GetDataReadMode = 0
        Catch Excpt As Exception
            Try
                Call impDB.Disconnect()
            Catch ex As Exception
            End Try
            Call MyCommon.OutputLog(CLASS_NAME, "GetDataReadMode", 1, Excpt.Message)
            Message = "Unable to connect database. Check database and network."
            GetDataReadMode = -1
        End Try
    End Function

    ''' <summary>
    ''' These values must match the fallbacks used in GetOtherInfo, because an empty table relies on
    ''' them; changing a default means changing both places.
    ''' </summary>
    Private Sub InitOtherInfo(ByRef tOtherInfo As OtherInfo)
        tOtherInfo.PUUpdDate = "050000"
        tOtherInfo.UserAuthKbn = "0"
        tOtherInfo.UserAllAuthKbn = "0"
        tOtherInfo.NameCheckKbn = "0"
        tOtherInfo.UNameCheckKbn = "0"
        tOtherInfo.PNameCheckKbn = "0"
        tOtherInfo.AutoMeterWriteFlg = "1"
        tOtherInfo.DataReadMode = "0"
        tOtherInfo.PUUpdDate2 = "110000"
        tOtherInfo.PUUpdDate3 = "170000"
        tOtherInfo.PUUpdDate4 = "210000"
        tOtherInfo.PUUpdDate5 = ""
        tOtherInfo.PUUpdDate6 = ""
        tOtherInfo.PUUpdDate7 = ""
        tOtherInfo.PUUpdDate8 = ""
        tOtherInfo.OrderNoregistKarteSend = "0"
        tOtherInfo.FutureMinute = "3"
    End Sub

    'SQL文字列リテラル用に単一引用符をエスケープ
    Private Function SqlText(ByVal strValue As String) As String
        ' Nothing maps to "", so the statement receives an empty quoted literal instead of failing
        ' on the Replace call.
        If strValue Is Nothing Then
            SqlText = ""
        Else
            ' Each single quote is doubled so that it stays inside the literal; for example a'b
            ' becomes a''b.
            SqlText = strValue.Replace("'", "''")
        End If
    End Function

    ''' <summary>
    ''' Writes "ON" or "OFF" for SVDbCheckFlg through the shared XML helper, retrying on failure;
    ''' returns 0 on success or -1 with mMessage set.
    ''' </summary>
    Public Function UpdateSVDBCheckConfig(ByVal strSVDbCheckKbn As String) As Integer

        Try
            Dim strFlg As Boolean = False
            Dim strFlgVal As String
            Dim wk As Integer = 0

            ' Only the exact string "1" selects ON; any other text selects OFF. A Nothing argument
            ' throws here and is caught by the outer handler, giving -1.
            If strSVDbCheckKbn.Equals("1") Then
                strFlgVal = "ON"
            Else
                strFlgVal = "OFF"
            End If
            ' This loop repeats until the call returns True, for a limited number of tries. Each
            ' failed try, an exception or a False result, waits 100 ms before the next one.
            Do Until strFlg = True
                Try

                    ' If this call throws, strFlg keeps its previous False value, so a swallowed
                    ' exception leads into the same retry path as a False result.
                    strFlg = CALRITIX.Common.XML.SetValueBySettingConfigSVDBCheck("env", "SVDbCheckFlg", strFlgVal)

                Catch ex As Exception
                    ' Once the retry count has reached 30, the exception is rethrown to the outer
                    ' catch, which puts the exception's own text into mMessage.
                    If wk >= 30 Then Throw
                End Try
                If strFlg = False Then
                    ' wk counts the failed tries: with wk running from 0 to 30 that allows 31
                    ' tries and 30 sleeps, about three seconds of waiting before giving up.
                    If wk >= 30 Then
                        mMessage = "Unable to update setting file."
                        UpdateSVDBCheckConfig = -1
                        Exit Function
                    End If
                    wk = wk + 1
                    Threading.Thread.Sleep(100)
                End If
            Loop
            ' Reached only after the helper has returned True.
            UpdateSVDBCheckConfig = 0
        Catch excpt As Exception
            mMessage = excpt.Message
            UpdateSVDBCheckConfig = -1
        End Try
    End Function

End Class
