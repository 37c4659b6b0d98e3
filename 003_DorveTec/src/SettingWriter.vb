Imports System.Threading

''' <summary>
''' The reverse of SettingReader. GetSettingData loads the terminal's WORK_METER_SETUP row (filled
''' by SettingReader, edited by the meter setting program); WriteStart sends it to the meter on its
''' own worker thread, one command and reply per step, in the same framing the reader reads:
''' W001 clock, W000 meter setting (over the current R000 value), W010 alarms, W009 glucose lower
''' limit. Every path that ends the write sets _ExecFlg to Complete, and _ErrFlg separates success
''' from failure.
''' </summary>
Public Class SettingWriter
    Inherits BaseProcess

    Public Delegate Sub AddLog(ByVal p1 As String, ByVal p2 As String)

    Dim HeaderStr As String
    Dim mMessage As String

    Dim tSetting As Setting.Info

    Dim reciveStr As String
    Dim bBuffer() As Byte = Nothing

    ' メッセージ
    ' -------------------------------------------------------
    Public Property Message() As String
        Get
            Return mMessage
        End Get
        Set(ByVal value As String)
            mMessage = value
        End Set
    End Property

    ' ************************************************************************************
    '   シリアルNo（読み込んだ設定データの）
    ' ************************************************************************************
    Public Function GetSerialNo() As String
        Return tSetting.SerialNo
    End Function

    ' ************************************************************************************
    '   [ NEW ]
    ' ************************************************************************************
    Public Sub New(ByVal frm As frmMain, ByRef clSVHID As SVHID)
        MyBase.New(clSVHID)

        AddHandler AddComent, AddressOf WriteBaseFromLog

        Me._frm = frm
        ' Like SettingReader, a writer runs its write once.
        Me._Process = New Thread(AddressOf SettingWriteProcess)

    End Sub

    ' ************************************************************************************
    '   設定データの取得（WORK_METER_SETUP）
    ' ************************************************************************************
    ''' <summary>
    ''' Reads the row of the terminal (the machine name when prmTermID is "", as Setting.Init
    ''' sets it) and, when prmSerialNo is given, of that serial. On failure TermID stays Nothing
    ''' and Message tells why.
    ''' </summary>
    Public Function GetSettingData(ByVal dba As DorveTec.Common.DBCommon, ByVal prmTermID As String, ByVal prmSerialNo As String) As Setting.Info

        tSetting = New Setting.Info

        Try
            If prmTermID = "" Then
                prmTermID = System.Environment.MachineName
            End If

            Dim strSql As String = "SELECT * FROM WORK_METER_SETUP WHERE TERM_ID = ?"
            Dim prms As New List(Of Object) From {prmTermID}
            If prmSerialNo <> "" Then
                strSql &= " AND SERIAL_NO = ?"
                prms.Add(prmSerialNo)
            End If
            Dim dt As DataTable = dba.GetDataTable(strSql, prms.ToArray)

            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                With tSetting
                    .TermID = NullConvert(row("TERM_ID"))
                    .SerialNo = NullConvert(row("SERIAL_NO"))
                    .ReadDateTime = NullConvert(row("READ_DATETIME"))
                    .writeDateTime = NullConvert(row("WRITE_DATETIME"))
                    .Status = NullConvert(row("STATUS"))
                    .ProductCode = NullConvert(row("PRODUCT_CODE"))
                    ' The table holds yyyyMMdd; the meter takes yyMMdd, as SettingReader reads it.
                    .MeterDate = Right(NullConvert(row("METER_DATE")), 6)
                    .MeterTime = NullConvert(row("METER_TIME"))
                    .FormatTime = NullConvert(row("TIME_DISP"))
                    .FormatDate = NullConvert(row("YYMM_DISP"))
                    .BuzzerVolume = NullConvert(row("BUZZER_VOLUME"))
                    .AverageDisp = NullConvert(row("AVERAGE_DISP"))
                    .Alarm_1 = NullConvert(row("ALARM2_1"))
                    .Alarm_2 = NullConvert(row("ALARM2_2"))
                    .Alarm_3 = NullConvert(row("ALARM2_3"))
                    .Alarm_4 = NullConvert(row("ALARM2_4"))
                    .Alarm_5 = NullConvert(row("ALARM2_5"))
                    ' TARGET_VAL_LOWER is Hypo and the lower limit joined, e.g. "1070".
                    Dim strLower As String = NullConvert(row("TARGET_VAL_LOWER"))
                    .Hypo = Left(strLower, 1)
                    .TargetValLower = Mid(strLower, 2, 3)
                End With
            End If

            If IsNothing(tSetting.TermID) Then
                Message = "No setting data for " & prmTermID & "."
            End If

        Catch ex As Exception
            tSetting = New Setting.Info
            Message = ex.Message
        End Try

        Return tSetting

    End Function

    ' ************************************************************************************
    '   書込み処理開始
    ' ************************************************************************************
    Public Sub WriteStart(ByVal prmSetting As Setting.Info)

        Try

            tSetting = prmSetting
            ' As in SettingReader, a second start of the same thread throws and is ignored.
            Call Me._Process.Start()

        Catch ex As Exception

        End Try

    End Sub

    ' ************************************************************************************
    '   書込み処理
    ' ************************************************************************************
    Private Sub SettingWriteProcess()

        Try

            ' 現在進捗（1 はデータベース読込み済み）
            Dim processCnt As Integer = 1

            ' ヘッダー（シリアル番号等）の取得
            HeaderStr = MyBase.GetHeaderStr()

            If HeaderStr = "" Then
                Throw New Exception("No reply from the meter.")
            End If

            ' モード設定
            Call SendCommand("COMMAND")
            processCnt += 1
            SetProcessCount(processCnt)

            ' 機体日時
            Call SendCommand("W001" & tSetting.MeterDate & tSetting.MeterTime & "00|")
            processCnt += 1
            SetProcessCount(processCnt)

            ' 測定器設定（今の設定を読み、ここで扱わないビットはそのまま残す）
            Call SendCommand("R000|")
            Call SendCommand("W000" & GetMeterSetting(reciveStr.Substring(0, reciveStr.IndexOf("|"))) & "|")
            processCnt += 1
            SetProcessCount(processCnt)

            ' アラーム設定
            With tSetting
                Call SendCommand("W010" & .Alarm_1 & .Alarm_2 & .Alarm_3 & .Alarm_4 & .Alarm_5 & "|")
            End With
            processCnt += 1
            SetProcessCount(processCnt)

            ' 血糖下限値設定
            Call SendCommand("W009" & tSetting.TargetValLower & "|")
            processCnt += 1
            SetProcessCount(processCnt)

            ' パワーオフ
            Call SetPowerOff()
            processCnt += 1
            SetProcessCount(processCnt)

            ' 成功コード
            Me._ErrFlg = StatusCode.Success

            ' 実行フラグを完了にする
            Me._ExecFlg = StatusCode.Complete

        Catch ex As Exception

            If BaseProcess.GetHidConnFlg Then
                Me.Message = ex.Message
            Else
                ' ケーブルが抜かれて正常に処理ができない
                Me.Message = "Cannot send normally because cable has been disconnected from the meter."
            End If

            'エラーコード
            Me._ErrFlg = StatusCode.Error_Cable_OffLine

            ' 実行フラグを完了にする
            Me._ExecFlg = StatusCode.Complete

        End Try

    End Sub

    ' ************************************************************************************
    '   コマンド送信（送信失敗、NAK はエラー）
    ' ************************************************************************************
    Private Sub SendCommand(ByVal strCmd As String)

        reciveStr = ""
        bBuffer = Nothing

        If Not MyBase.Send(strCmd, Nothing) Then
            Throw New Exception(strCmd & " could not be sent.")
        End If
        reciveStr = MyBase.Read(bBuffer)
        AddLogInfo(strCmd, "結果" & reciveStr)

        If reciveStr.IndexOf("NAK") <> -1 Then
            Throw New Exception(strCmd & " was refused by the meter.")
        End If

    End Sub

    ''' <summary>
    ''' The reverse of SettingReader.SetMeterSetting over the meter's current value (hex, as R000
    ''' answers it): in its 16-character bit string, index 0 the highest bit, average goes to 5-7,
    ''' FormatTime to 10, FormatDate to 12, Hypo to 13 and the buzzer to 14-15; the other bits stay.
    ''' Sent as 4 hex digits: current "01A5" with buzzer "3" and Hypo "0" gives "01A3".
    ''' </summary>
    Private Function GetMeterSetting(ByVal prmCurrent As String) As String

        Dim strBinary As Char() = Convert.ToString(Convert.ToInt32(prmCurrent, 16), 2).PadLeft(16, "0"c).ToCharArray

        With tSetting
            Convert.ToString(CInt(.AverageDisp), 2).PadLeft(3, "0"c).CopyTo(0, strBinary, 5, 3)
            strBinary(10) = CChar(.FormatTime)
            strBinary(12) = CChar(.FormatDate)
            strBinary(13) = CChar(.Hypo)
            Convert.ToString(CInt(.BuzzerVolume), 2).PadLeft(2, "0"c).CopyTo(0, strBinary, 14, 2)
        End With

        Return Convert.ToInt32(New String(strBinary), 2).ToString("X4")

    End Function

    Public Sub AddLogInfo(ByVal p1 As String, ByVal p2 As String)
        ' Queued to the form's UI thread without waiting, as in SettingReader.
        Me._frm.BeginInvoke(New AddLog(AddressOf Me._frm.addLog), p1, p2)
    End Sub

    Private Sub WriteBaseFromLog(ByVal sender As Object, ByVal e As EventArgs)

        AddLogInfo(LogMessage1, LogMessage2)

    End Sub

End Class
