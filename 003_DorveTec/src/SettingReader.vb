' Reads the configuration of a connected meter over the HID link on a background thread and writes
' it into a database work table. The constructor prepares a Setting.Info record and a thread that
' is not yet running, and ReadStart launches it. The thread reads a header for product code and
' serial number, then runs one Send/Read exchange per step through shared receive fields, parsing
' each reply into the record at fixed character offsets. It reports progress after each step and
' signals the end through the base class's _ErrFlg and _ExecFlg. UpdateDataBase then replaces the
' row for the terminal ID with the collected values inside one transaction. Log lines are
' marshalled onto the form's UI thread.
Imports System.Threading
Imports SVHID

Public Class SettingReader
    Inherits BaseProcess

    ''' <summary>
    ''' The signature matches frmMain.addLog, so BeginInvoke in AddLogInfo can wrap that method and
    ''' pass the two strings through.
    ''' </summary>
    Public Delegate Sub AddLog(ByVal p1 As String, ByVal p2 As String)

    Dim HeaderStr As String
    ''' <summary>
    ''' This carries the raw hexadecimal settings text from GetMeterSetting to SetMeterSetting. It
    ''' is why those two steps must run in that order.
    ''' </summary>
    Dim prmMeterSeting3 As String
    Dim mMessage As String

    ''' <summary>
    ''' This record is filled step by step by the read thread. The getters and UpdateDataBase read
    ''' it afterwards.
    ''' </summary>
    Dim tSetting As Setting.Info

    ''' <summary>
    ''' Every command exchange reuses these receive fields. Each step resets them through InitBuffer
    ''' and then overwrites them with its own reply.
    ''' </summary>
    Dim reciveStr As String
    Dim bBuffer() As Byte = Nothing

    ''' <summary>
    ''' This holds the Send result of the most recent exchange only.
    ''' </summary>
    Dim result As Boolean

    ' メッセージ
    ' -------------------------------------------------------
    Public Property Message() As String
        Get
            ' The text is filled when the read or the database write fails, either with the
            ' exception message or with the fixed cable-disconnected text.
            Return mMessage
        End Get
        Set(ByVal value As String)
            mMessage = value
        End Set
    End Property

    ' ************************************************************************************
    '   設定データ
    ' ************************************************************************************
    Public Function GetSettingInfo() As Setting.Info
        ' This returns the record the read thread fills. Called before the read completes, it
        ' shows only the fields set so far.
        Return tSetting
    End Function

    ' ************************************************************************************
    '   端末ID
    ' ************************************************************************************
    Public Function GetTermID() As String
        ' TermID is not assigned anywhere in this class, so its value is whatever Setting.Init
        ' placed in the record.
        Return tSetting.TermID
    End Function

    ' ************************************************************************************
    '   シリアルNo
    ' ************************************************************************************
    Public Function GetSerialNo() As String
        ' The serial number is taken from header characters 7 to 26 with surrounding spaces
        ' trimmed, and it is empty until the read has parsed the header.
        Return tSetting.SerialNo
    End Function

    ' ************************************************************************************
    '   [ NEW ]
    ' ************************************************************************************
    Public Sub New(ByVal frm As frmMain, ByRef clSVHID As SVHID)
        ' The HID object is handed to the base class, which performs the Send, Read and header
        ' operations used by every read step.
        MyBase.New(clSVHID)

        ' This handler forwards the base class's AddComent event to the form's log through
        ' WriteBaseFromLog.
        AddHandler AddComent, AddressOf WriteBaseFromLog

        Me._frm = frm
        ' The thread is created here but not started. A Thread object can run only once, so each
        ' instance supports a single read.
        Me._Process = New Thread(AddressOf SettingReadProcess)

        ' The record is created before any read so the getters never see Nothing.
        Call Me.InitSetting()
    End Sub

    ' ************************************************************************************
    '   初期処理
    ' ************************************************************************************
    Private Sub InitSetting()

        tSetting = New Setting.Info

        ' Setting.Init receives the new record to set up its fields before any reply is parsed
        ' into it.
        Call Setting.Init(tSetting)

    End Sub

    ' ************************************************************************************
    '   読取り処理開始
    ' ************************************************************************************
    Public Sub ReadStart()

        Try

            ' Starting the thread a second time raises ThreadStateException, which the empty Catch
            ' absorbs, so repeated calls do nothing.
            Call Me._Process.Start()

        Catch ex As Exception

        End Try

    End Sub

    ' ************************************************************************************
    '   モード設定[ NEW ]
    ' ************************************************************************************
    Private Sub setMode()

        Call InitBuffer()

        ' The reply to "COMMAND" is stored only until the next step overwrites reciveStr, and none
        ' of its content is parsed.
        result = MyBase.Send("COMMAND", Nothing)
        reciveStr = MyBase.Read(bBuffer)

    End Sub

    ' ************************************************************************************
    '   受信変数初期化
    ' ************************************************************************************
    Private Sub InitBuffer()
        ' Clearing both fields before each exchange keeps one step from parsing the reply of the
        ' previous one.
        reciveStr = ""
        bBuffer = Nothing
    End Sub

    ' ************************************************************************************
    '   読取り処理
    ' ************************************************************************************
    Private Sub SettingReadProcess()

        ' Every step is inside this Try, so a short reply, a missing "|" or non-hex settings text
        ' throws and ends the whole read through the Catch with Error_Cable_OffLine.
        Try

            ' 現在進捗
            Dim processCnt As Integer = 0

            ' ヘッダー（シリアル番号等）の取得
            HeaderStr = MyBase.GetHeaderStr()

            ' ヘッダーが正常に受信できていない場合
            If HeaderStr = "" Then
                ' No header ends the read in error, as a download does.
                Me._ErrFlg = BaseProcess.StatusCode.Error_Cable_OffLine
                ' Throughout this method, _ErrFlg is assigned before _ExecFlg. By the time
                ' Complete is visible, the outcome code is already set.
                Me._ExecFlg = BaseProcess.StatusCode.Complete
                Exit Sub
            End If

            ' 製品コード
            tSetting.ProductCode = HeaderStr.Substring(0, 7)

            ' シリアルNo
            tSetting.SerialNo = HeaderStr.Substring(7, 20)
            ' Header characters 0 to 6 became the product code and 7 to 26 the serial number. A
            ' header shorter than 27 characters throws in Substring and lands in the Catch.
            tSetting.SerialNo = Trim(tSetting.SerialNo)

            ' モード設定
            Call setMode()
            processCnt += 1
            ' processCnt counts completed steps, so the reported values run 1 to 7, one after each
            ' exchange or conversion.
            SetProcessCount(processCnt)

            ' 機体日時 + 環境設定
            Call GetDateTime()
            processCnt += 1
            SetProcessCount(processCnt)

            ' 測定器設定　※こちらの処理が行われていないと、以降の処理に失敗する。
            Call GetMeterSetting()
            ' This step must come before SetMeterSetting, which converts the text it leaves in
            ' prmMeterSeting3.
            processCnt += 1
            SetProcessCount(processCnt)

            ' 測定器設定の変換
            Call SetMeterSetting()
            processCnt += 1
            SetProcessCount(processCnt)

            ' アラーム設定
            Call GetAlarmSetting()
            processCnt += 1
            SetProcessCount(processCnt)

            ' 血糖下限値設定
            Call GetGluLowSetting()
            processCnt += 1
            SetProcessCount(processCnt)

            ' パワーオフ
            Call SetPowerOff()
            processCnt += 1
            SetProcessCount(processCnt)

            ' 成功コード
            Me._ErrFlg = StatusCode.Success

            ' 実行フラグを成功にする
            Me._ExecFlg = StatusCode.Complete

        Catch ex As Exception

            ' Both branches record the same error code, and only the text differs. When the HID
            ' connection is still up, the raw exception message is kept; otherwise a fixed
            ' cable-disconnected message is used.
            If BaseProcess.GetHidConnFlg Then
                Me.Message = ex.Message
            Else
                ' ケーブルが抜かれて正常に処理ができない
                Me.Message = "Cannot receive normally because cable has been disconnected from the meter."
            End If

            'エラーコード
            Me._ErrFlg = StatusCode.Error_Cable_OffLine

            ' 実行フラグを成功にする
            Me._ExecFlg = StatusCode.Complete

        End Try

    End Sub

    ' ************************************************************************************
    '   アラーム設定を取得する
    ' ************************************************************************************
    Private Sub GetAlarmSetting()

        ' The R010| reply is parsed as five fixed-width fields, and the flag is set to "0"
        ' regardless of the reply.
        Call InitBuffer()

        result = MyBase.Send("R010|", Nothing)
        reciveStr = MyBase.Read(bBuffer)

        With tSetting

            ' アラームステータス状況0:なし1:あり
            .NA_AlarmFlg = "0"

            ' The reply needs at least 25 characters. Characters 0 to 4 go to Alarm_1, and each
            ' following block of five goes to the next alarm, ending with 20 to 24 in Alarm_5.
            .Alarm_1 = reciveStr.Substring(0, 5)
            .Alarm_2 = reciveStr.Substring(5, 5)
            .Alarm_3 = reciveStr.Substring(10, 5)
            .Alarm_4 = reciveStr.Substring(15, 5)
            .Alarm_5 = reciveStr.Substring(20, 5)

        End With

    End Sub

    ' ************************************************************************************
    '   機体時刻取得[ NEW ]
    ' ************************************************************************************
    Private Sub GetDateTime()

        Call InitBuffer()

        result = MyBase.Send("R001|", Nothing)
        reciveStr = MyBase.Read(bBuffer)

        Dim pos As Integer = reciveStr.IndexOf("|")
        ' The first six characters of the R001| reply become the meter date and the next four the
        ' meter time. UpdateDataBase later puts "20" in front of the date.
        tSetting.MeterDate = reciveStr.Substring(0, 6)
        tSetting.MeterTime = reciveStr.Substring(6, 4)

    End Sub

    ' ************************************************************************************
    '   測定器設定取得
    ' ************************************************************************************
    Private Sub GetMeterSetting()

        reciveStr = ""

        ' バッファ初期化
        Call InitBuffer()

        result = MyBase.Send("R000|", Nothing)
        reciveStr = MyBase.Read(bBuffer)
        Dim pos As Integer = reciveStr.IndexOf("|")
        ' The settings text is everything before the first "|". If the reply has no "|", IndexOf
        ' gives -1 and Substring throws, which ends the read.
        prmMeterSeting3 = reciveStr.Substring(0, pos)

    End Sub

    ''' <summary>
    ''' Converts the hex text to a 16-character binary string and reads fixed positions from it. For
    ''' example, "1A5" is 421, giving "0000000110100101", which sets BuzzerVolume "1", Hypo "1",
    ''' FormatDate "0", FormatTime "1" and AverageDisp "1". Non-hex text throws. More than four hex
    ''' digits give a longer string, so the fixed positions then fall outside the low 16 bits.
    ''' </summary>
    Private Sub SetMeterSetting()

        ' 16進数の設定値を16桁の2進数文字列に変換
        Dim strBinary As String = Convert.ToString(Convert.ToInt32(prmMeterSeting3, 16), 2).PadLeft(16, "0"c)
        While strBinary.Length < 16
            strBinary = "0" & strBinary
        End While

        Dim bvTmp As String = ""
        ' The last two characters are the two lowest bits. The chain below turns "00", "01", "10"
        ' and "11" into the digits "0" to "3".
        Dim buzzerVal As String = Right(strBinary, 2)

        ' ブザー音量
        If buzzerVal = "00" Then
            bvTmp = "0"
        ElseIf buzzerVal = "01" Then
            bvTmp = "1"
        ElseIf buzzerVal = "10" Then
            bvTmp = "2"
        Else
            bvTmp = "3"
        End If


        ' Index 0 is the most significant bit, so index 15 is bit 0. Hypo reads bit 2, FormatDate
        ' bit 3, FormatTime bit 5, and the average selector bits 10 to 8.
        With tSetting

            ' ブザー音量
            .BuzzerVolume = bvTmp

            ' 低血糖設定
            .Hypo = strBinary.Substring(13, 1)

            ' 年月日表示設定
            .FormatDate = strBinary.Substring(12, 1)

            ' 時間表示設定
            .FormatTime = strBinary.Substring(10, 1)

            '   アベレージ
            Select Case strBinary.Substring(5, 3)
                ' Only the patterns "000" to "100" are mapped. "101", "110" and "111" leave
                ' AverageDisp at whatever value it already held.
                Case "000"
                    .AverageDisp = "0"
                Case "001"
                    .AverageDisp = "1"
                Case "010"
                    .AverageDisp = "2"
                Case "011"
                    .AverageDisp = "3"
                Case "100"
                    .AverageDisp = "4"
            End Select


        End With

    End Sub

    ' ************************************************************************************
    '   血糖値下限設定取得[ NEW ]
    ' ************************************************************************************
    Private Sub GetGluLowSetting()

        Call InitBuffer()

        result = MyBase.Send("R009|", Nothing)
        reciveStr = MyBase.Read(bBuffer)

        With tSetting
            ' The first three characters of the R009| reply are kept as the lower target value. A
            ' reply shorter than three characters throws.
            .TargetValLower = reciveStr.Substring(0, 3)
        End With

    End Sub

    ' ************************************************************************************
    '   SQL文字列のエスケープ
    ' ************************************************************************************
    Private Function EscapeSql(ByVal value As String) As String
        ' Nothing passes through unchanged, and VB's & operator treats it as an empty string when
        ' the SQL text is built.
        If value Is Nothing Then
            Return value
        End If
        ' Doubling each single quote keeps values inside the quoted SQL literals they are placed
        ' in.
        Return value.Replace("'", "''")
    End Function

    ' ************************************************************************************
    '   データベースへの登録
    ' ************************************************************************************
    Public Function UpdateDataBase(ByRef dba As DorveTec.Common.DBCommon) As Boolean

        ' On any failure, the Catch rolls the whole transaction back, so the delete and the insert
        ' take effect together or not at all.
        Try

            Dim SQLStr As String = ""

            ' 設定
            Call dba.BeginTransaction()

            ' DELETE文
            SQLStr = "DELETE FROM WORK_METER_SETUP"
            ' Deleting by terminal ID first means each run replaces that terminal's earlier row
            ' instead of adding another.
            SQLStr = SQLStr & " WHERE TERM_ID = '" & EscapeSql(tSetting.TermID) & "'"

            Call dba.ExecuteSQL(SQLStr)

            ' 未送信データ用のステータス（0:未送信を設定）
            tSetting.Status = "0"


            ' INSERT文
            SQLStr = "INSERT INTO WORK_METER_SETUP ( "
            ' Columns and values are matched by position, 37 of each. Adding or removing a column
            ' needs a value at the same place in the VALUES list.
            SQLStr = SQLStr & "   TERM_ID, "
            SQLStr = SQLStr & "   SERIAL_NO, "
            SQLStr = SQLStr & "   READ_DATETIME, "
            SQLStr = SQLStr & "   WRITE_DATETIME, "
            SQLStr = SQLStr & "   STATUS, "
            SQLStr = SQLStr & "   PRODUCT_CODE, "
            SQLStr = SQLStr & "   METER_DATE, "
            SQLStr = SQLStr & "   METER_TIME, "
            SQLStr = SQLStr & "   TIME_DISP, "
            SQLStr = SQLStr & "   UNIT_DISP, "
            SQLStr = SQLStr & "   YYMM_DISP, "
            SQLStr = SQLStr & "   BUZZER_VOLUME, "
            SQLStr = SQLStr & "   AVERAGE_DISP, "
            SQLStr = SQLStr & "   EVENT_FLG, "
            SQLStr = SQLStr & "   DATETIME_DISP, "
            SQLStr = SQLStr & "   CLOCK_DISP, "
            SQLStr = SQLStr & "   ALARM_FLG, "
            SQLStr = SQLStr & "   ALARM_TIME, "
            SQLStr = SQLStr & "   ALARM2_1, "
            SQLStr = SQLStr & "   ALARM2_2, "
            SQLStr = SQLStr & "   ALARM2_3, "
            SQLStr = SQLStr & "   ALARM2_4, "
            SQLStr = SQLStr & "   ALARM2_5, "
            SQLStr = SQLStr & "   ALARM2_6, "
            SQLStr = SQLStr & "   ALARM2_7, "
            SQLStr = SQLStr & "   BT_SET, "
            SQLStr = SQLStr & "   CUSTOM_DISP_TIME, "
            SQLStr = SQLStr & "   SEARCH_TARGET, "
            SQLStr = SQLStr & "   DALTY_PARIOD, "
            SQLStr = SQLStr & "   GRAPH_DISP, "
            SQLStr = SQLStr & "   DISPLAY_BRIGHTNESS, "
            SQLStr = SQLStr & "   MEAL_ELAPSED_SET, "
            SQLStr = SQLStr & "   CUSTOM_MODE, "
            SQLStr = SQLStr & "   MEAS_TIMEBLOCK, "
            SQLStr = SQLStr & "   TARGET_VAL_LOWER, "
            SQLStr = SQLStr & "   TARGET_VAL_UPPER, "
            SQLStr = SQLStr & "   NEW_SERIAL_NO "
            SQLStr = SQLStr & " ) VALUES ( "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.TermID) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.SerialNo) & "', "
            ' READ_DATETIME gets the local time as 14 digits, and WRITE_DATETIME is left empty.
            SQLStr = SQLStr & " '" & Now.ToString("yyyyMMddHHmmss") & "', "
            SQLStr = SQLStr & " '', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Status) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.ProductCode) & "', "
            ' Putting "20" in front turns the six-character meter date into eight characters.
            SQLStr = SQLStr & " '" & "20" & EscapeSql(tSetting.MeterDate) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.MeterTime) & "', "
            ' FormatTime fills TIME_DISP and, two lines down, FormatDate fills YYMM_DISP, while
            ' UNIT_DISP between them is left empty.
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.FormatTime) & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.FormatDate) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.BuzzerVolume) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.AverageDisp) & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            ' Alarm_1 to Alarm_5 fill ALARM2_1 to ALARM2_5, and ALARM2_6 and ALARM2_7 get empty
            ' strings.
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Alarm_1) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Alarm_2) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Alarm_3) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Alarm_4) & "', "
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Alarm_5) & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            ' TARGET_VAL_LOWER gets the Hypo bit followed by the three-character lower value, so
            ' "1" and "070" are stored as "1070".
            SQLStr = SQLStr & " '" & EscapeSql(tSetting.Hypo) & EscapeSql(tSetting.TargetValLower) & "', "
            SQLStr = SQLStr & " '" & "" & "', "
            SQLStr = SQLStr & " '" & "" & "' "
            SQLStr = SQLStr & " )"

            Call dba.ExecuteSQL(SQLStr)

            ' 確定
            Call dba.CommitTransaction()
            ' The success line is logged only after the commit has returned.
            AddLogInfo("DB登録", "結果" & " 成功!!")
            Return True

        Catch ex As Exception

            AddLogInfo("DB登録エラー", "結果" & ex.Message)

            ' The rollback runs after the failure is logged. Message keeps the exception text for
            ' the caller, and the return value is False.
            Call dba.RollbackTransaction()

            Message = ex.Message

            Return False

        End Try

    End Function

    Public Sub AddLogInfo(ByVal p1 As String, ByVal p2 As String)
        ' BeginInvoke queues addLog on the form's UI thread without waiting, so this can be called
        ' from the read thread as well as from the UI thread.
        Me._frm.BeginInvoke(New AddLog(AddressOf Me._frm.addLog), p1, p2)
    End Sub

    Private Sub WriteBaseFromLog(ByVal sender As Object, ByVal e As EventArgs)

        ' The base class's LogMessage1 and LogMessage2 are forwarded as the two log columns each
        ' time it raises AddComent.
        AddLogInfo(LogMessage1, LogMessage2)

    End Sub

End Class
