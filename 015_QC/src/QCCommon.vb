' Holds the QC module's shared constants (messages, judgment and mark codes with their display
' strings, ward IDs, log levels) and static helpers that reformat date and time strings, map
' weekdays to short names and write leveled log files. Each numeric code is paired with a display
' string further down. OutputLog keeps one file per day of the month, reusing the name each month
' and deleting a file whose last write was not today. The string helpers swallow exceptions and
' return the input unchanged, or -1 from GetSecond, so malformed data never throws to the caller.
Imports QC.QCConstants

Public Class QCConstants

    ' 印刷有無メッセージ
    Public Const MSG_CSV_NO_DATA As String = "CSV output does not exist."
    Public Const MSG_CSV_COMP As String = "CSV output is completed."
    Public Const MSG_CSV_SFD_TITLE As String = "Save with a name."
    Public Const MSG_PRINT_NO_DATA As String = "Print material does not exist."
    Public Const PRINT_MNG_EXE As String = "PrintMng.exe"

    '----------------------
    ' QCマスタ関連
    '----------------------
    '病棟なし時表示部へのセットボタン
    Public Const NO_ENTRY_DATA_SET_BYOTO_ID As String = "UN"

    ' 単位
    Public Const TANI_GLUCOSE_MG As String = "mg/dL"
    Public Const TANI_GLUCOSE_MG_MMOL As String = "mmol/L"

    '件数単位
    Public Const TANI_DATA_KENSUU As String = ""

    ' 測定結果の判定結果定数
    Public Const QC_PASS_KBN_NONE As Integer = -1
    ''' <summary>
    ''' Judgment codes -1, 0 and 1 map to the display strings "-", "G" and "NG" below.
    ''' </summary>
    Public Const QC_PASS_KBN_PASS As Integer = 0
    Public Const QC_PASS_KBN_NG As Integer = 1

    ' 測定結果の判定結果文字列（画面表示用）
    Public Const QC_PASS_KBN_NONE_STRING As String = "-"
    Public Const QC_PASS_KBN_PASS_STRING As String = "G"
    Public Const QC_PASS_KBN_NG_STRING As String = "NG"

    ' コントロール依頼文字列定数
    Public Const CONT_MARK_NONE As Integer = -1
    Public Const CONT_MARK_GLUCOSE As Integer = 0
    Public Const CONT_MARK_CONTROL As Integer = 1

    Public Const CONT_MARK_NONE_STRING As String = "-"
    Public Const CONT_MARK_GLUCOSE_STRING As String = "R"
    Public Const CONT_MARK_CONTROL_STRING As String = "CONT"

    ' 削除マーク
    Public Const DEL_MARK_NO As Integer = 0
    Public Const DEL_MARK_DELL As Integer = 1
    Public Const DEL_MARK_DELL_SOFT As Integer = 9

    ' 参考情報 >○
    Public Const TEMP_ERR_MARK_NO As Integer = 0
    Public Const TEMP_ERR_MARK_ERR As Integer = 1

    ' 判定結果
    Public Const TEMP_ERR_MARK_NO_STRING As String = "-"
    Public Const TEMP_ERR_MARK_ERR_STRING As String = "○"

    '---- 以下Normal.unhでのみ使用する ----
    Public Const HI_LOW_FLG_ERR As Integer = -1
    Public Const HI_LOW_FLG_NONE As Integer = 0
    Public Const HI_LOW_FLG_HIGH As Integer = 1
    Public Const HI_LOW_FLG_LOW As Integer = 2
    Public Const HI_LOW_FLG_NA As Integer = 3

    Public Const HI_LOW_FLG_NONE_STRING As String = "Normal"
    Public Const HI_LOW_FLG_HIGH_STRING As String = "Hi"
    Public Const HI_LOW_FLG_LOW_STRING As String = "Lo"
    Public Const HI_LOW_FLG_NA_STRING As String = "N/A"
    Public Const HI_LOW_FLG_ERR_STRING As String = "-"
    '---- ここまで ----

    Public Const REAGENT_TYPE_ERR As Integer = -1
    Public Const REAGENT_TYPE_NONE As Integer = 0
    Public Const REAGENT_TYPE_LOW As Integer = 1
    Public Const REAGENT_TYPE_NORMAL As Integer = 2
    Public Const REAGENT_TYPE_HIGH As Integer = 3

    Public Const REAGENT_TYPE_NONE_STRING As String = "NS"
    Public Const REAGENT_TYPE_LOW_STRING As String = "Low"
    Public Const REAGENT_TYPE_NORMAL_STRING As String = "Normal"
    Public Const REAGENT_TYPE_HIGH_STRING As String = "High"

    Public Const REAGENT_TYPE_LOW_1_STRING As String = "L"
    Public Const REAGENT_TYPE_NORMAL_1_STRING As String = "N"
    Public Const REAGENT_TYPE_HIGH_1_STRING As String = "H"
    Public Const REAGENT_TYPE_ERR_STRING As String = "-"

    ' ノーマル:0 最大化:1
    Public Const DISPLAY_MODE_NORMAL As Integer = 0
    Public Const DISPLAY_MODE_MAXIMUM As Integer = 1

    ' 病棟使用区分
    Public Const BYOTO_USE_KBN_ON As String = "1"
    Public Const BYOTO_USE_KBN_OFF As String = "0"

    ' 表示期間
    Public Const DISP_KIKAN_1MONTH As String = "1 month"
    Public Const DISP_KIKAN_3MONTH As String = "3 months"
    Public Const DISP_KIKAN_6MONTH As String = "6 month"
    Public Const DISP_KIKAN_ANY_MONTH As String = "User settings"

    ''' <summary>
    ''' Index values 0 to 3 pair with the period labels above in the same order.
    ''' </summary>
    Public Const DISP_KIKAN_1MONTH_VALUE As Integer = 0
    Public Const DISP_KIKAN_3MONTH_VALUE As Integer = 1
    Public Const DISP_KIKAN_6MONTH_VALUE As Integer = 2
    Public Const DISP_KIKAN_ANY_MONTH_VALUE As Integer = 3

    ' 病棟番号
    Public Const BYOTO_ID_ALL As String = "-2"
    Public Const BYOTO_ID_UNSET As String = "-1"
    Public Const BYOTO_ID_OFF As String = "-9"

    '----------------------
    ' ログ関連
    '----------------------
    ' ログレベル
    Public Const LOG_LEVEL_NONE As Integer = 0
    Public Const LOG_LEVEL_ERROR As Integer = 1
    Public Const LOG_LEVEL_WARNING As Integer = 2
    Public Const LOG_LEVEL_DEBUG As Integer = 3

    Public Const STR_ERROR As String = "Error"
    Public Const STR_WARNING As String = "Warning"
    Public Const STR_DEBUG As String = "Debug"

    ' 病棟が未設定の時の文字列定数
    Public Const NO_ENTRY_DATA As String = "Ward is not set"

    ' 病棟が一括設定の時の文字列定数
    Public Const ALL_DATA As String = "All"

    ' 病棟が未設定の時の病棟名
    Public Const NO_ENTRY_DATA_NAME As String = "UN"

    ' 病棟が一括設定の時の病棟名
    Public Const ALL_DATA_SET_BYOTO_ID_STRING As String = "Show all"
    Public Const ALL_DATA_SET_BYOTO_ID As String = "ALL"
    Public Const ALL_DATA_NAME As String = "ALL"
    ' シリアルNo.一括設定の文字列定数
    Public Const ALL_DATA_SET_SERIAL_STRING As String = "Show all"

    ' 病棟の設定=OFF
    Public Const BYOTO_SET_OFF As String = "Ward settings are OFF"

End Class

''' <summary>
''' 操作ログ(LogWriter.WriteActionLog)の発生箇所
''' </summary>
Public Class CommonConst

    ' DBエラー
    Public Const OP_ERROR_DB As LogLib.LogWriter.OccuerdPointID = LogLib.LogWriter.OccuerdPointID.DataBase

End Class

Public Class QCCommon

    ''' <summary>
    ''' 日付表示フォーマットメソッド
    ''' </summary>
    ''' <param name="strDate">YYYYMMDD</param>
    ''' <param name="bZeroFlg">0付きか？(default=true 0付を返す)</param>
    ''' <returns>YYYY/MM(M)/DD(D)</returns>
    ''' <remarks></remarks>
    Public Shared Function DateConvert(ByVal strDate As String, Optional ByVal bZeroFlg As Boolean = True) As String
        Try
            '0表示なしの場合
            If bZeroFlg = False Then
                ' Example: "12340506" gives "1234/5/6" here and "1234/05/06" below. Characters
                ' past the eighth are ignored. Input shorter than eight characters, non-numeric
                ' month or day, or Nothing throws inside Try and is returned unchanged.
                Return strDate.Substring(0, 4) & "/" & CInt(strDate.Substring(4, 2)).ToString & "/" & CInt(strDate.Substring(6, 2)).ToString
            End If
            Return strDate.Substring(0, 4) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(6, 2)
        Catch ex As Exception
        End Try
        Return strDate

    End Function

    ''' <summary>
    ''' 日付再変換メソッド
    ''' </summary>
    ''' <param name="strDate">YYYY/MM(M)/DD(D)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DateReConvert(ByVal strDate As String) As String
        Try
            ' Needs exactly three parts. Month and day are padded to two digits but the year is
            ' not, so "1234/5/6" gives "12340506", reversing DateConvert. Any other part count is
            ' returned as given.
            If strDate.Split("/"c).Length = 3 Then
                Return strDate.Split("/"c)(0) & strDate.Split("/"c)(1).PadLeft(2, "0"c) & strDate.Split("/"c)(2).PadLeft(2, "0"c)
            End If
        Catch ex As Exception
        End Try
        Return strDate

    End Function


    ''' <summary>
    ''' 時間表示フォーマットメソッド
    ''' </summary>
    ''' <param name="strTime">hhmm</param>
    ''' <param name="bZeroFlg">0付きか？(default=true 0付を返す)</param>
    ''' <returns>hh:mm</returns>
    ''' <remarks></remarks>
    Public Shared Function TimeConvert(ByVal strTime As String, Optional ByVal bZeroFlg As Boolean = True) As String
        Try
            If bZeroFlg = False Then
                ' Example: "0905" gives "9:5" here and "09:05" below; characters after the fourth
                ' are ignored and shorter input comes back unchanged.
                Return (CInt(strTime.Substring(0, 2))).ToString & ":" & CInt(strTime.Substring(2, 2)).ToString
            End If
            Return strTime.Substring(0, 2).PadLeft(2, "0"c) & ":" & strTime.Substring(2, 2)
        Catch ex As Exception
        End Try
        Return strTime

    End Function

    ''' <summary>
    ''' 時間from秒取得メソッド
    ''' </summary>
    ''' <param name="strTime">hhmm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSecond(ByVal strTime As String) As Integer
        Try
            ' Seconds since midnight for an hhmm string, so "0130" gives 1*3600 + 30*60 = 5400.
            ' Input that is too short or not numeric returns -1.
            Return CInt(strTime.Substring(0, 2)) * 3600 + CInt(strTime.Substring(2, 2)) * 60
        Catch ex As Exception
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 曜日文字列取得
    ''' </summary>
    ''' <param name="dDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetYoubiString(ByVal dDate As DateTime) As String

        ' With Sunday as first day, Weekday numbers Sunday 1 through Saturday 7, so every DateTime
        ' matches one case; the empty string is only a fallback.
        Select Case Weekday(dDate, FirstDayOfWeek.Sunday)

            Case 1
                Return "Sun"

            Case 2
                Return "Mon"

            Case 3
                Return "Tue"

            Case 4
                Return "Wed"
            Case 5
                Return "Thu"
            Case 6
                Return "Fri"
            Case 7
                Return "Sat"

        End Select
        Return ""

    End Function


    ''' <summary>
    ''' Log出力メソッド
    ''' ファイルの更新日が今日でなければ削除し、ファイルの末尾に追記していく
    ''' </summary>
    ''' <param name="FileName">クラス名</param>
    ''' <param name="MethodName">クラス名：メソッド名</param>
    ''' <param name="LogLevel">0:出力しない 1:エラー以上 2:エラーと警告以上 3:デバッグ情報以上</param>
    ''' <param name="Message">ログメッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub OutputLog(ByVal FileName As String, ByVal MethodName As String, ByVal LogLevel As Short, ByVal Message As String)
        Try
            Dim iniPath As String = ""
            Dim logOutputSetting As Integer = 0
            Dim logFilePrefix As String = ""
            Dim logFileName As String
            Dim isOutputLog As Boolean = False
            Dim levelString As String = ""

            'DailyFileで使用する定数

            logFilePrefix = "log_"
            ' The name uses only the day of the month, e.g. log_07.txt on the 7th, so the same
            ' file name comes round each month.
            logFileName = logFilePrefix & DateTime.Now.ToString("dd") & ".txt"

            'ログレベルのチェック
            If LogLevel <> LOG_LEVEL_NONE And LogLevel <> LOG_LEVEL_ERROR And LogLevel <> LOG_LEVEL_WARNING And LogLevel <> LOG_LEVEL_DEBUG Then
                Exit Sub
            End If

            'ログファイル格納パス取得
            Try
                ' The setting is fixed at debug before anything here can throw, so every accepted
                ' level passes the filter and the None, error-only and warning branches below are
                ' not reached.
                logOutputSetting = LOG_LEVEL_DEBUG

                ' Log folder is LogQC\Log\ beside the executing assembly, not the working
                ' directory.
                iniPath = System.Reflection.Assembly.GetExecutingAssembly.Location
                iniPath = iniPath.Substring(0, iniPath.LastIndexOf("\"))
                iniPath = iniPath & "\LogQC\Log\"

                If System.IO.File.Exists(iniPath & logFileName) = True Then
                    ' Comparing full yyyyMMdd dates means a file left from the same day number in
                    ' an earlier month is deleted, so each file holds only today's entries.
                    If System.IO.File.GetLastWriteTime(iniPath & logFileName).ToString("yyyyMMdd").Equals( _
                     Now.ToString("yyyyMMdd")) Then
                    Else
                        'ファイルの更新された日付が今日ではなかった場合は削除
                        System.IO.File.Delete(iniPath & logFileName)
                    End If
                End If
            Catch ex As Exception
            End Try

            If logOutputSetting = LOG_LEVEL_NONE Then Exit Sub

            'フォルダーがなければ生成
            If Not System.IO.Directory.Exists(iniPath) Then
                System.IO.Directory.CreateDirectory(iniPath)
            End If

            'レベルの比較
            isOutputLog = False
            ' Cases mirror the LOG_LEVEL constants: 1 writes only errors, 2 errors and warnings, 3
            ' everything.
            Select Case logOutputSetting
                Case 1
                    'エラーのみ
                    If LogLevel = LOG_LEVEL_ERROR Then
                        isOutputLog = True
                    End If
                Case 2
                    '警告まで
                    If LogLevel = LOG_LEVEL_ERROR Or LogLevel = LOG_LEVEL_WARNING Then
                        isOutputLog = True
                    End If
                Case 3
                    'デバッグ：すべて
                    isOutputLog = True
            End Select

            'レベルを文字列に変換
            levelString = ""
            If LogLevel = LOG_LEVEL_ERROR Then
                levelString = STR_ERROR
            ElseIf LogLevel = LOG_LEVEL_WARNING Then
                levelString = STR_WARNING
            ElseIf LogLevel = LOG_LEVEL_DEBUG Then
                levelString = STR_DEBUG
            End If

            'ファイル出力
            If isOutputLog = True Then
                'エンコーディング指定
                Try
                    ' Appends with code page 932 (Shift_JIS) rather than the system default used
                    ' by Log.AddTestLog; open or write failures are swallowed by the surrounding
                    ' Catch.
                    Dim FileWrite As New IO.StreamWriter(iniPath & logFileName, True, System.Text.Encoding.GetEncoding(932))
                    Try
                        ' Fields are comma-separated (timestamp with milliseconds, level,
                        ' FileName, MethodName, Message); commas inside Message are not escaped.
                        FileWrite.WriteLine(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss fff") & "," & levelString & "," & FileName & "," & MethodName & "," & Message)
                    Finally
                        ' Closing in Finally releases the file even if WriteLine throws, so the
                        ' next call can reopen it.
                        FileWrite.Close()
                    End Try
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

    End Sub

#Region "Enum"
    ''' <summary>
    ''' ログレベル(OutputLog の LogLevel)
    ''' </summary>
    Public Enum Log_Level As Short
        ''' <summary>
        ''' Holds only ERROR, with the same value as LOG_LEVEL_ERROR.
        ''' </summary>
        [ERROR] = LOG_LEVEL_ERROR
    End Enum

    ''' <summary>
    ''' QCマスタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum QCPrintSortDiv As Integer
        DayTime = 0
        DayTime_Value = 1
        Value_DayTime = 2
        SerialNo = 3
        SerialNoDesc = 4
        SerialNo_Value = 5

        ''' <summary>
        ''' Min and Max span 0 to 2, so SerialNo, SerialNoDesc and SerialNo_Value (3 to 5) fall
        ''' outside that range.
        ''' </summary>
        Min = QCPrintSortDiv.DayTime
        Max = QCPrintSortDiv.Value_DayTime
    End Enum
    ''' <summary>
    ''' 病棟フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ByotoIDDiv As Integer
        ''' <summary>
        ''' Values match BYOTO_ID_UNSET, BYOTO_ID_ALL and BYOTO_ID_OFF.
        ''' </summary>
        NoData = -1
        All = -2
        ByotoUseKbnOff = -9
    End Enum

    ''' <summary>
    ''' グラフ表示区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum QCGraphDispKbn As Integer
        Normal = 0
        Expansion = 1

    End Enum


#End Region


End Class
