' Converts raw digit strings into display text, DateTime values, decimals and SQL string literals.
' Com_IsNumeric guards the converters: it rejects values that are not numeric, that contain any
' character taking more than one byte in the CSV encoding, or that use exponent notation. Because
' byte counts come from Csv.GetEncoding, that check depends on the configured encoding. The time
' helpers read "2400" as 00:00 on the next day.
Namespace Common
    Public Class Text
        ''' <summary>
        ''' Ｃ＿ＤＳＴ＿ＳＶＲに格納する値へ変換する
        ''' </summary>
        ''' <param name="dValue">変換元値</param>
        ''' <returns>変換後の値</returns>
        ''' <remarks></remarks>
        Public Shared Function GetGCNbyDB(ByVal dValue As Object) As Object
            ' Anything Com_IsNumeric rejects, such as "", "1e3" or full-width digits, gives
            ' Nothing. "12.5" gives the Decimal 12.5.
            If Com_IsNumeric(dValue) = False Then
                Return Nothing
            Else
                Return CDec(dValue)
            End If
        End Function

        ''' <summary>
        ''' ｙｙｙｙ／ｍｔ／ｄｄへ変換
        ''' </summary>
        ''' <param name="value">対象</param>
        ''' <returns>変換後の値</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDateByDigit8(value As Object) As String
            If Com_IsNumeric(value) = False Then
                Return ""
            End If
            ' Length is resolved at run time because value is Object, so the caller must pass a
            ' string. "12345678" passes the check, CInt gives 12345678, and the pattern inserts
            ' slashes to make "1234/56/78".
            If value.Length <> 8 Then
                Return ""
            Else
                Return CInt(value).ToString("0000/00/00")
            End If
        End Function


        ''' <summary>
        ''' C＿TMP＿MEASUREのDATEをC_TMP_TIMEをDateTimeに変換
        ''' </summary>
        ''' <param name="DateValue">測定日</param>
        ''' <param name="TimeValue">測定時刻</param>
        ''' <returns>DateTime</returns>
        ''' <remarks></remarks>
        Public Shared Function getConvertDateTime(DateValue As String, TimeValue As String) As DateTime
            Dim oConvertDate As DateTime
            ' The slashed string is turned into a DateTime by implicit conversion. If
            ' GetDateByDigit8 returns "", the conversion throws and the caller must handle it.
            oConvertDate = GetDateByDigit8(DateValue)

            ' "2400" moves the date on one day and becomes 00:00. For example, day D with "2400"
            ' gives D+1 at 00:00.
            If TimeValue = "2400" Then
                oConvertDate = oConvertDate.AddDays(1)
                TimeValue = "0000"
            End If
            ' With a Nothing provider, ParseExact uses the current culture. A time that
            ' GetFormatTime rejects leaves "" after the space, and the parse throws.
            Dim getTime As DateTime = Date.ParseExact(oConvertDate.ToString("yyyy/MM/dd") & " " & GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)

            Return getTime
        End Function
        ''' <summary>
        ''' hhmmをhh:mmへ変換して格納する
        ''' </summary>
        ''' <param name="value">現在の値</param>
        ''' <returns>変換後の値</returns>
        ''' <remarks></remarks>
        Public Shared Function GetFormatTime(value As Object) As String
            If Com_IsNumeric(value) = False Then
                Return ""
            End If
            If value.Length <> 4 Then
                Return ""
            Else
                ' "0930" gives "09:30". The length check only accepts four characters, so "930"
                ' gives "".
                Return value.ToString.Substring(0, 2) & ":" & value.ToString.Substring(2, 2)
            End If
        End Function

        ''' <summary>
        ''' This overload puts the time on today's date, so GetTimeInterval compares both times on
        ''' the same day before adjusting.
        ''' </summary>
        Public Shared Function getConvertDateTime(value As Object) As DateTime
            Dim getTime As DateTime = Date.ParseExact(Now().ToString("yyyy/MM/dd") & " " & GetFormatTime(value), "yyyy/MM/dd HH:mm", Nothing)
            Return getTime
        End Function

        ''' <summary>
        ''' ２つの時刻のインターバルを取得する
        ''' </summary>
        ''' <param name="startTime">対象１</param>
        ''' <param name="endTime">対象２</param>
        ''' <returns>インターバル(分)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetTimeInterval(startTime As String, endTime As String) As Integer
            Dim oStartTime As DateTime = If(startTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(startTime))
            Dim oEndTime As DateTime = If(endTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(endTime))
            ' An end time earlier than the start time is read as crossing midnight. Start "2300"
            ' and end "0100" give 120 minutes. Start "2400" and end "0100" move the end one day
            ' ahead, giving 60 minutes. Equal times give 0.
            If DateTime.Compare(oEndTime, oStartTime) < 0 Then
                oEndTime = oEndTime.AddDays(1)
            End If
            Dim ts As TimeSpan = oEndTime - oStartTime
            ' TotalMinutes is a Double that is implicitly converted to Integer. Both times fall on
            ' whole minutes, so no fraction is lost.
            Return ts.TotalMinutes
        End Function
        ''' <summary>
        ''' DateTimeを4桁の時刻に変換して返す(文字列)
        ''' </summary>
        ''' <param name="value">元の値</param>
        ''' <returns>時刻(hhmm)</returns>
        ''' <remarks></remarks>
        Public Shared Function GetConvertTimeToString(value As Object) As String
            Dim GetCString As String = ""
            If IsNothing(value) = True Then
                Return GetCString
            End If

            ' The value must be exactly "hh:mm", with a colon at index 2. "09:30" gives "0930",
            ' while "9:30" or "0930" give "".
            If value.Length <> 5 Then
                Return GetCString
            End If
            If value.ToString.Substring(2, 1) <> ":" Then
                Return GetCString
            End If
            GetCString = value.ToString.Substring(0, 2) & value.ToString.Substring(3, 2)
            Return GetCString
        End Function
        ''' <summary>
        ''' 文字列が実数として解釈できるかを判定する関数
        ''' </summary>
        ''' <param name="expression">実数の文字列</param>
        ''' <returns>True:実数として解釈できる</returns>
        ''' <remarks></remarks>
        Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean
            ' 文字列が数値として解釈できるものでないなら
            If Not IsNumeric(expression) Then
                Return False ' False の返却
            End If

            ' 全角文字を含んでいるなら
            If GetByteCount(expression.ToString) <> expression.ToString.Length Then
                Return False ' False の返却
            End If

            ' 指数表現を含んでいるなら
            If expression.ToString.ToLower().IndexOf("e") > -1 Then
                Return False ' False の返却
            End If

            ' 全ての条件をクリアしているなら
            Return True ' True の返却

        End Function


        'DB格納用に文字列の変換を行います。
        ''' <summary>
        ''' 文字列の内容を取得する(DB用)
        ''' </summary>
        ''' <param name="Value">対象値</param>
        ''' <param name="GetDbType">取得方法</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetStringDBConvert(ByVal Value As Object, ByVal GetDbType As String)
            ' Quotes are doubled before the value is trimmed and wrapped, so " O'Neil " gives
            ' N'O''Neil'. Nothing and DBNull give N'' (or '' for ACCESS). The type name is
            ' compared after ToUpper, so "access" or "Access" also skip the N prefix.
            GetStringDBConvert = ""

            If IsNothing(Value) Then
                Value = ""
            End If

            If IsDBNull(Value) Then
                Value = ""
            End If

            ' '対応
            Value = Value.Replace("'", "''")

            '空白トリム
            Value = Trim(Value)

            '文字列用シングルコーテーション設定
            GetStringDBConvert = "'" & Value & "'"

            '頭にNを付与する
            If GetDbType.ToUpper <> "ACCESS" Then
                GetStringDBConvert = "N" & GetStringDBConvert
            End If

        End Function

        ''' <summary>
        ''' Nullをアプリケーション内で使用できるように変換する(Nothing)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NullConvertNothing(ByVal Value)
            ' Unlike NullConvert below, this keeps Nothing rather than turning it into "". Nothing
            ' and DBNull both become Nothing.
            If IsNothing(Value) Then
                Return Nothing
            ElseIf IsDBNull(Value) Then
                Return Nothing
            Else
                Return Value
            End If
        End Function

        ''' <summary>
        ''' Nullをアプリケーション内で使用できるように変換する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NullConvert(ByVal Value)
            If IsNothing(Value) Then
                Return ""
            ElseIf IsDBNull(Value) Then
                Return ""
            Else
                Return Value
            End If
        End Function

        ''' <summary>
        ''' 文字列のByte数を求める
        ''' </summary>
        Public Shared Function GetByteCount(ByVal StringValue As String) As Integer

            '   入力無し
            If IsNothing(StringValue) Then
                Return 0
            End If

            'CSVのエンコーディングを使う
            Dim Enc As System.Text.Encoding = Csv.GetEncoding
            Return Enc.GetByteCount(StringValue)
        End Function

    End Class
End Namespace
