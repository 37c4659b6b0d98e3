' Shared helpers and user-facing message text for the CALRITIX screens: image formats looked up
' from file extensions, font-style names and rebuilt styles, pruning of aged files, pixel-width
' wrapping of drawn text, byte-aware numeric checks, digit-string date and time formatting, a
' half-width katakana check, a leveled text logger and a one-time database seed. The date helpers
' chain together: getConvertDateTime calls GetDateByDigit8 and GetFormatTime, both gate on
' Com_IsNumeric, and that relies on GetByteCount. OutputLog reads its folder and threshold from
' configuration on its first call and caches both in shared fields. InitDB is the one instance
' member and reports failure through Message.
Imports System.Text


Public Class MyCommon

    Public Const MY_PG As String = "CALRITIX"
    Public Const CONFIRM As String = "Check"
    Public Const BTN_DETAIL As String = "Detail"
    Public Const BTN_RESEND As String = "Resend"
    Public Const BTN_DELETE As String = "Delete"

    Public Const CONFIRM_CLOSE As String = "Your edits will be canceled and exited?"

    Public Const INCOMPLETE_REGIST As String = "Unable to register."
    Public Const COMPLETE_REGIST As String = "Registry is completed."
    Public Const ISREGIST As String = "Are you sure to register?"
    Public Const NO_REGIST As String = "Data to register does not exist."
    Public Const SELECT_REGIST As String = "Select data to register."
    Public Const CANT_REGIST As String = "Unregistered data cannot be registered."
    Public Const ERROR_REGIST As String = "Registry error"

    Public Const INCOMPLETE_DELETE As String = "Unable to delete."
    Public Const COMPLETE_DELETE As String = "Delete is completed."
    Public Const ISDELETE As String = "Are you sure to delete?"
    Public Const NO_DELETE As String = "Data to delete does not exist."
    Public Const SELECT_DELETE As String = "Select data to delete."
    Public Const ERROR_DELETE As String = "Delete error"

    Public Const INCOMPLETE_PRINT As String = "Unable to print."
    Public Const COMPLETE_PRINT As String = "Print is completed."
    Public Const ISPRINT As String = "Are you sure to print?"
    Public Const NO_PRINT As String = "Print material does not exist."
    Public Const ERROR_PRINT As String = "Print error"

    ''' <summary>
    ''' First and last minute of a day in HH:mm form.
    ''' </summary>
    Public Const START_TIME As String = "00:00"
    Public Const END_TIME As String = "23:59"

    Public Const RESULT_COUNT As String = " "

    Public Const INCOMPLETE_OUTPUT_FLD As String = "It was not output to send destination folder."
    Public Const COMPLETE_OUTPUT_UNSEND_FLD As String = "File is output to unsent folder."

    ''' <summary>
    ''' Declared without As, so the string literal gives this constant its String type.
    ''' </summary>
    Public Const TITLE_ORDER_NO = "Request number"

    Public Const TITLE_BYOTO = "Ward"

    Private mMessage As String

    ''' <summary>
    ''' Carries the error text InitDB sets on failure, for the caller to show; nothing in this class
    ''' clears it.
    ''' </summary>
    Public Property Message() As String
        Get
            Return mMessage
        End Get
        Set(ByVal value As String)
            mMessage = value
        End Set
    End Property


#Region " Log 関連 "

    'ログ関連
    Private Shared mLogPath As String = ""
    ''' <summary>
    ''' -1 marks the threshold as not yet read. The first OutputLog call replaces it with the
    ''' configured level, or with LOG_LEVEL_NONE if that setting cannot be converted. mLogPath is
    ''' reloaded the same way while it still holds its initial value.
    ''' </summary>
    Private Shared mLogLevel As Integer = -1 'ログレベル


    ''' <summary>
    ''' Expects a lower-case extension without its dot, and the match is case-sensitive. "JPG",
    ''' ".jpg" and any unlisted extension get Nothing, which callers must handle.
    ''' </summary>
    Public Shared Function GetImageFormat(ByVal strExt As String) As System.Drawing.Imaging.ImageFormat

        Dim fmt As System.Drawing.Imaging.ImageFormat = Nothing

        Select Case strExt
            Case "jpg", "jpeg"
                fmt = System.Drawing.Imaging.ImageFormat.Jpeg
            Case "png"
                fmt = System.Drawing.Imaging.ImageFormat.Png
            Case "gif"
                fmt = System.Drawing.Imaging.ImageFormat.Gif
            Case "bmp"
                fmt = System.Drawing.Imaging.ImageFormat.Bmp
        End Select

        Return fmt

    End Function


    ''' <summary>
    ''' Joins the names of the set flags with commas in the fixed order bold, italic, underline,
    ''' strikeout; Bold Or Italic gives "Bold characters,Italic type".
    ''' </summary>
    Public Shared Function GetFontStyleName(ByVal nStyle As System.Drawing.FontStyle) As String

        Try
            Dim strTmp As String = ""
            If nStyle = Drawing.FontStyle.Regular Then
                Return "Standard"
            End If
            If (nStyle And Drawing.FontStyle.Bold) = Drawing.FontStyle.Bold Then
                strTmp = strTmp & "Bold characters,"
            End If
            If (nStyle And Drawing.FontStyle.Italic) = Drawing.FontStyle.Italic Then
                strTmp = strTmp & "Italic type,"
            End If
            If (nStyle And Drawing.FontStyle.Underline) = Drawing.FontStyle.Underline Then
                strTmp = strTmp & "Underline,"
            End If
            If (nStyle And Drawing.FontStyle.Strikeout) = Drawing.FontStyle.Strikeout Then
                strTmp = strTmp & "Strike-through,"
            End If
            ' Drops the final comma. If no known flag was set the string is empty, Substring gets
            ' length -1 and throws, and the catch returns an empty string.
            Return strTmp.Substring(0, strTmp.Length - 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds a style from only the four known flags. Adding acts like Or here because each flag
    ''' is a distinct bit (Bold 1, Italic 2, Underline 4, Strikeout 8) added at most once, so Bold
    ''' plus Underline gives 5.
    ''' </summary>
    Public Shared Function GetFontStyle(ByVal f As System.Drawing.Font) As System.Drawing.FontStyle

        ' Starts at 0, which is Regular, so adding is correct even when Bold is absent.
        Dim fontStyle1 As System.Drawing.FontStyle

        Try
            If f.Style = Drawing.FontStyle.Regular Then
                Return Drawing.FontStyle.Regular
            End If
            If (f.Style And Drawing.FontStyle.Bold) = Drawing.FontStyle.Bold Then
                fontStyle1 = Drawing.FontStyle.Bold
            End If
            If (f.Style And Drawing.FontStyle.Italic) = Drawing.FontStyle.Italic Then
                fontStyle1 = fontStyle1 + Drawing.FontStyle.Italic
            End If
            If (f.Style And Drawing.FontStyle.Underline) = Drawing.FontStyle.Underline Then
                fontStyle1 = fontStyle1 + Drawing.FontStyle.Underline
            End If
            If (f.Style And Drawing.FontStyle.Strikeout) = Drawing.FontStyle.Strikeout Then
                fontStyle1 = fontStyle1 + Drawing.FontStyle.Strikeout
            End If

            Return fontStyle1

        Catch ex As Exception
            ' A null font also ends up here, because reading its Style throws, and it comes back
            ' as Regular.
            Return Drawing.FontStyle.Regular
        End Try
    End Function


    ''' <summary>
    ''' Deletes files directly in strFolder, not in subfolders, that were created more than nDelDay
    ''' calendar days ago. DateDiff by day counts date boundaries crossed, so with nDelDay 7 a file
    ''' made eight days ago is deleted and one made seven days ago stays. A missing folder, or a
    ''' failure while listing it, does nothing and raises nothing.
    ''' </summary>
    Public Shared Sub DeleteOldFile(ByVal strFolder As String, ByVal nDelDay As Integer)

        ' A file that cannot be deleted is skipped and the pass goes on with the remaining files.
        Try
            If System.IO.Directory.Exists(strFolder) = True Then
                Dim arrFiles() As String = System.IO.Directory.GetFiles(strFolder)
                For i As Integer = arrFiles.Length - 1 To 0 Step -1
                    '何日前の制限を超えたら削除
                    If DateDiff(DateInterval.Day, System.IO.File.GetCreationTime(arrFiles(i)), Now) > nDelDay Then
                        Try
                            System.IO.File.Delete(arrFiles(i))
                        Catch exDel As Exception
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns strLine with CrLf inserted so that each line measures no wider than nWidth in font f
    ''' on g. Breaks fall between characters, not at word boundaries: with room for three
    ''' characters, "ABCDEFG" becomes "ABC", "DEF" and "G".
    ''' </summary>
    Public Shared Function AdjustImageString(ByVal strLine As String, ByVal g As Graphics, ByVal f As Drawing.Font, ByVal nWidth As Single) As String

        Dim sf As New Drawing.StringFormat
        Dim sz As Drawing.SizeF
        Dim strWk As String = ""
        Dim strNext As String = ""

        sf.FormatFlags = Drawing.StringFormatFlags.MeasureTrailingSpaces
        '長さが収まっていればその行でOK
        sz = g.MeasureString(strLine, f, nWidth * 2, sf)
        sf.Dispose()
        If sz.Width <= nWidth Then
            Return strLine
        End If

        ' Takes the longest prefix that fits, or one character when none fits, then wraps the remainder recursively.
        strWk = AdjustImageString2(strLine, g, f, nWidth)
        ' Taking at least one character makes each recursive call work on a strictly shorter
        ' string, so the recursion always ends.
        If strWk.Length = 0 AndAlso strLine.Length > 0 Then strWk = strLine.Substring(0, 1)
        ' Measuring prefixes one at a time can find no overflow even though the whole line
        ' measured too wide. The line is then returned unsplit rather than recursing on an empty
        ' remainder.
        If strWk.Length = strLine.Length Then Return strLine
        strLine = strLine.Substring(strWk.Length)
        strNext = AdjustImageString(strLine, g, f, nWidth)

        Return strWk & vbCrLf & strNext

    End Function


    ''' <summary>
    ''' Measures ever longer prefixes and returns the longest one that still fits nWidth. The result
    ''' is empty when the first character alone overflows, and each character tried costs one
    ''' MeasureString call.
    ''' </summary>
    Private Shared Function AdjustImageString2(ByVal strLine As String, ByVal g As Graphics, ByVal f As Drawing.Font, ByVal nWidth As Single) As String

        Dim sf As New Drawing.StringFormat
        Dim sz As Drawing.SizeF
        Dim strWk As String = ""

        sf.FormatFlags = Drawing.StringFormatFlags.MeasureTrailingSpaces

        '１文字ずつ増やしていき、長さをオーバーしたらその一つ前の長さを出力
        For l As Integer = 0 To strLine.Length - 1
            sz = g.MeasureString(strLine.Substring(0, l + 1), f, nWidth * 2, sf)
            If sz.Width > nWidth Then
                '１つ前の長さを返す
                sf.Dispose()
                Return strLine.Substring(0, l)
            End If
        Next

        '折り返しなしの時は、文字列全体を返す
        sf.Dispose()
        Return strLine

    End Function

    ''' <summary>
    ''' Byte数カウント
    ''' </summary>
    ''' <param name="StringValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetByteCount(ByVal StringValue As String) As Integer

        ' Nothing counts as zero bytes. Otherwise the count is taken in the encoding
        ' CALRITIX.Common.Csv.GetEncoding returns, so one character can add more than one byte.
        If IsNothing(StringValue) Then Return 0
        Dim sjisEnc As System.Text.Encoding = CALRITIX.Common.Csv.GetEncoding()

        ' 文字列のバイト数を数える
        Dim byteCount As Integer = sjisEnc.GetByteCount(StringValue)

        Return byteCount
    End Function

    ''' <summary>
    ''' Byte数カウントを考慮して判定
    ''' </summary>
    ''' <param name="expression"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean

        ' Three gates apply in turn: VB's IsNumeric, one byte per character, and no exponent
        ' letter. "12.5" passes, while "1e5", which IsNumeric accepts, is refused.
        If Not IsNumeric(expression) Then Return False

        '文字列の長さとByte数が一致しなければ数字でない
        If GetByteCount(expression.ToString()) <> expression.ToString().Length Then Return False

        If expression.ToString().ToLower().IndexOf("e") > -1 Then Return False

        Return True

    End Function

    ''' <summary>
    ''' 日付8桁をフォーマット
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDateByDigit8(ByVal value As Object) As String
        ' Only an 8-character value that passes Com_IsNumeric is formatted, and anything else
        ' yields an empty string. The slashes in the numeric format are literals, so 12345678
        ' gives "1234/56/78" with no calendar check.
        If Not Com_IsNumeric(value) Then Return ""
        If value.Length <> 8 Then Return ""
        Return CType(value, Integer).ToString("0000/00/00")
    End Function

    ''' <summary>
    ''' 日付をフォーマット
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDateByDigit14(ByVal value As Object) As String
        If Not Com_IsNumeric(value) Then Return ""
        If value.Length <> 14 Then Return ""
        ' Fourteen digits exceed the Integer range, so the value goes through Long; 12345678901234
        ' becomes "1234/56/78 90:12:34".
        Return CType(value, Long).ToString("0000/00/00 00:00:00")
    End Function

    ''' <summary>
    ''' 時間をフォーマット
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormatTime(ByVal value As Object) As String
        If Not Com_IsNumeric(value) Then Return ""
        If value.Length <> 4 Then Return ""
        ' Inserts a colon into a 4-digit HHmm string, so "0930" becomes "09:30". Digits are not
        ' range-checked, and "2400" becomes "24:00".
        Return value.ToString().Substring(0, 2) & ":" & value.ToString().Substring(2, 2)
    End Function

    ''' <summary>
    ''' 日付と時間の文字列を日付型に変換
    ''' </summary>
    ''' <param name="DateValue"></param>
    ''' <param name="TimeValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getConvertDateTime(ByVal DateValue As String, ByVal TimeValue As String) As Date

        ' DateValue must be an 8-digit yyyyMMdd string. A rejected value yields an empty string,
        ' and the conversion to Date then throws, which this method does not catch.
        Dim dt As Date = CType(GetDateByDigit8(DateValue), Date)
        ' "2400" is not a clock time ParseExact accepts, so it becomes 00:00 of the next day; on a
        ' month's last day this rolls into the next month.
        If TimeValue = "2400" Then
            dt = dt.AddDays(1)
            TimeValue = "0000"
        End If

        ' Parses with the current culture; TimeValue must be four digits, and seconds are always
        ' zero.
        Dim ret As Date = Date.ParseExact(dt.ToString("yyyy/MM/dd") & " " & GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)

        Return ret

    End Function

    ''' <summary>
    ''' 全データが半角カタカナか
    ''' </summary>
    ''' <param name="strData">データ文字列</param>
    ''' <returns>半角カタカナならTrue、半角カタカナ以外が含まれていればFalseを返す</returns>
    Public Shared Function IsHankakuKana(ByVal strData As String) As Boolean

        'エンコード済みの文字列のバイト数をカウントする
        Dim sjisEnc As New System.Text.ASCIIEncoding()

        '文字列を１つ１つの文字に分割する
        Dim data() As Char = strData.ToCharArray()
        Dim iCnt As Integer
        ' Accepts only characters U+FF65 to U+FF9F, the half-width katakana forms, plus the ASCII
        ' space. A digit or a full-width space returns False at once, and an empty string returns
        ' True.
        For iCnt = 0 To data.Length - 1
            '文字列が半角カタカナか、スペースかをチェックする
            If ((ChrW(&HFF65) <= data(iCnt) AndAlso data(iCnt) <= ChrW(&HFF9F)) Or (" "c = data(iCnt))) = False Then
                Return False
            End If
        Next iCnt

        Return True
    End Function

    ''' <summary>
    ''' ログ出力関数
    ''' </summary>
    ''' <param name="FileName">処理のあった正式なファイル名</param>
    ''' <param name="MethodName">処理のあったメソッド名</param>
    ''' <param name="LogLevel">書き込むログのレベル</param>
    ''' <param name="Message">ログに書き込むメッセージ</param>
    Public Shared Sub OutputLog(ByVal FileName As String, _
                                ByVal MethodName As String, _
                                ByVal LogLevel As Short, _
                                ByVal Message As String)
        ' Appends one line "yyyy/MM/dd HH:mm:ss fff,level,file,method,message" in code page 932
        ' when the call's level passes the configured threshold. Every failure, from reading
        ' settings to writing, is swallowed, so logging never raises into the caller.
        Try
            Dim strFolder As String = ""
            Dim nLogLevel As Integer = 0
            ' The name holds only the day of month, so at most 31 files rotate, and the same name
            ' returns a month later.
            Dim strFileName As String = "log_" & DateTime.Now.ToString("dd") & ".txt"
            Dim bChk As Boolean = False
            Dim strWriteLevel As String = ""


            'ログレベルチェック
            '0,1,2,3範囲外は失敗
            If LogLevel <> MyConstants.LOG_LEVEL_NONE And _
                LogLevel <> MyConstants.LOG_LEVEL_ERROR And _
                LogLevel <> MyConstants.LOG_LEVEL_WARNING And _
                LogLevel <> MyConstants.LOG_LEVEL_DEBUG Then
                Exit Sub
            End If

            Try
                ' A LogPath in CALRITIX.config overrides poct/BGHidLogPath. The path is joined to the
                ' file name by plain concatenation, so it must end with a separator.
                If mLogPath.Equals("") Then

                    mLogPath = CALRITIX.Common.XML.GetValueBySettingConfig("poct", "BGHidLogPath")
                    Dim configXml As New myXML("CALRITIX.config")

                    Dim configdata As String = configXml.GetValueBySettingConfig("Settings", "LogPath") & ""
                    If Not configdata.Equals("") Then
                        mLogPath = configdata
                    End If
                End If

                If mLogLevel = -1 Then
                    Try
                        Dim configXml As New myXML("CALRITIX.config")
                        ' A LogLevel that is missing or not a number turns logging off for the
                        ' rest of the process, because the cached value no longer equals -1.
                        mLogLevel = CType(configXml.GetValueBySettingConfig("Settings", "LogLevel"), Integer)
                    Catch ex As Exception
                        mLogLevel = MyConstants.LOG_LEVEL_NONE
                    End Try
                End If

                strFolder = mLogPath
                nLogLevel = mLogLevel

                If System.IO.File.Exists(strFolder & strFileName) = True Then
                    ' Comparing the full yyyyMMdd date, not just the day, tells last month's file
                    ' apart from today's.
                    Dim strDate As String = System.IO.File.GetLastWriteTime(strFolder & strFileName).ToString("yyyyMMdd")
                    If Not strDate.Equals(Now().ToString("yyyyMMdd")) Then
                        'その月のログファイルが存在していたら日付チェックして違っていたら削除する
                        System.IO.File.Delete(strFolder & strFileName)
                    End If
                End If
            Catch ex As Exception

            End Try

            '「なし」は処理なし
            If nLogLevel = MyConstants.LOG_LEVEL_NONE Then
                ' Also reached when settings could not be read, since nLogLevel then keeps its
                ' initial 0.
                Exit Sub
            End If

            If System.IO.Directory.Exists(strFolder) = False Then
                System.IO.Directory.CreateDirectory(strFolder)
            End If

            bChk = False
            ' A WARNING call under an ERROR threshold writes nothing. A threshold outside 1 to 3
            ' leaves bChk False.
            Select Case nLogLevel
                Case MyConstants.LOG_LEVEL_ERROR
                    '「エラー」は　ERROR ならOK
                    If LogLevel = MyConstants.LOG_LEVEL_ERROR Then
                        bChk = True
                    End If
                Case MyConstants.LOG_LEVEL_WARNING
                    '「ワーニング」は ERRORとWARNINGならOK
                    If LogLevel = MyConstants.LOG_LEVEL_ERROR Or _
                        LogLevel = MyConstants.LOG_LEVEL_WARNING Then
                        bChk = True
                    End If
                Case MyConstants.LOG_LEVEL_DEBUG
                    '「デバッグ」はすべてOK
                    bChk = True
            End Select

            '書き込み対象
            strWriteLevel = ""
            ' A LOG_LEVEL_NONE call let through by a DEBUG threshold gets an empty level column.
            If LogLevel = MyConstants.LOG_LEVEL_ERROR Then
                strWriteLevel = MyConstants.STR_ERROR
            ElseIf LogLevel = MyConstants.LOG_LEVEL_WARNING Then
                strWriteLevel = MyConstants.STR_WARNING
            ElseIf LogLevel = MyConstants.LOG_LEVEL_DEBUG Then
                strWriteLevel = MyConstants.STR_DEBUG
            End If

            If bChk = True Then
                Try
                    ' True opens the file in append mode. The Finally closes the writer even when
                    ' the write fails.
                    Dim d As New System.IO.StreamWriter(strFolder & strFileName, True, System.Text.Encoding.GetEncoding(932))
                    Try
                        d.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss fff") & "," & _
                                    strWriteLevel & "," & _
                                    FileName & "," & _
                                    MethodName & "," & _
                                    Message)
                    Finally
                        d.Close()
                    End Try
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            '例外出でも落とさない
        End Try
    End Sub

#End Region


    '2010.02.04
    '******************************************************************************
    '	機能：	DB初期処理
    '******************************************************************************
    Public Function InitDB() As Integer

        ' Connects to the database, and if INF_POCT_MASTER has no rows, inserts one row seeded
        ' from MyConstants. An existing row is left untouched, so repeat calls change nothing.
        ' Returns DB_RET_OK, or DB_RET_ERROR with Message set.
        Dim cnn As New CALRITIX.Common.DBCommon()
        Dim dt As New DataTable
        Dim strSql As String = ""

        Try
            cnn.Connect()

            ''INF_POCT_MASTER
            strSql = "SELECT COUNT(*) AS REC_NUM FROM INF_POCT_MASTER"
            dt = cnn.GetDataTable(strSql)

            ' COUNT(*) returns exactly one row, so Rows(0) exists whenever the query succeeds.
            If dt.Rows(0).Item("REC_NUM") = 0 Then
                strSql = "INSERT INTO INF_POCT_MASTER ( "
                strSql = strSql & " BYOTO_USE_KBN, "
                strSql = strSql & " MEAS_USER_AUTH_KBN "
                strSql = strSql & " ) VALUES ( "
                strSql = strSql & "'" & MyConstants.INF_MASTER_BYOTO_USE_KBN & "', "
                strSql = strSql & "'" & MyConstants.INF_MASTER_MEAS_USER_AUTH_KBN & "' "
                strSql = strSql & " )"
                cnn.ExecuteSQL(strSql)
            End If

            cnn.Disconnect()
            Return MyConstants.DB_RET_OK

        Catch ex As Exception
            ' The disconnect's own error is ignored so the caller still gets DB_RET_ERROR.
            Try
                cnn.Disconnect()
            Catch ex1 As Exception
            End Try
            Message = "Unable to connect database. Check database and network."
            Return MyConstants.DB_RET_ERROR
        End Try

    End Function

End Class
