Namespace Common
    ''' <summary>
    '''   テキストクラス
    '''   (共通)
    ''' </summary>
    ''' <remarks>
    ''' The one copy for the parts that hold none of their own; each links this file and gives it its
    ''' root namespace. Codes of the Structures enums are written as numbers here, because not every
    ''' part that links this file builds a Structures class.
    ''' </remarks>
    Partial Public Class Text

#Region "値　series"

        ''' <summary>
        '''   数値チェック
        ''' </summary>
        ''' <param name="expression">確認する文字列</param>
        ''' <returns>False=数字でない、True=数字</returns>
        Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean
            If Not IsNumeric(expression) Then
                Return False
            End If
            ' A character that takes two Shift_JIS bytes, such as a full-width digit, makes the byte
            ' count exceed the length and is rejected.
            If GetByteCount(expression.ToString()) <> expression.ToString().Length Then
                Return False
            End If
            ' Rejects exponent forms such as "1e3".
            If expression.ToString().ToLower().IndexOf("e") > -1 Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        '''   文字列のバイト数
        ''' </summary>
        Public Shared Function GetByteCount(ByVal StringValue As String) As Integer
            If IsNothing(StringValue) Then
                Return 0
            End If
            ' Shift_JIS uses 1 byte for half-width characters and 2 for full-width ones.
            Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(StringValue)
        End Function

        ''' <summary>
        '''   ヌル関数(Nothing、DBNullは空文字)
        ''' </summary>
        Public Shared Function NullConvert(ByVal Value As Object) As Object
            If IsNothing(Value) Then
                Return ""
            End If
            If IsDBNull(Value) Then
                Return ""
            End If
            Return Value
        End Function

        ''' <summary>
        '''   ヌル関数(Nothing、DBNullはNothing)
        ''' </summary>
        Public Shared Function NullConvertNothing(ByVal Value As Object) As Object
            If IsNothing(Value) Then
                Return Nothing
            End If
            If IsDBNull(Value) Then
                Return Nothing
            End If
            Return Value
        End Function

        ''' <summary>
        '''   ヌル関数(Nothing、DBNullは0)
        ''' </summary>
        Public Shared Function NullConvertZero(ByVal Value As Object) As Object
            If IsNothing(Value) Then
                Return 0
            End If
            If IsDBNull(Value) Then
                Return 0
            End If
            Return Value
        End Function

        ''' <summary>
        '''   SQL文字列リテラル用に変換する
        ''' </summary>
        ''' <param name="prmStr">変換文字列(Nothing、DBNullは空文字)</param>
        ''' <returns>単一引用符を二重にし、前後の空白を除いた文字列</returns>
        Public Shared Function ConvertStr(ByVal prmStr As Object) As String
            ' The same rule as DBCommon.ConvertStr, for callers that hold no DB object.
            Return Trim(CStr(NullConvert(prmStr)).Replace("'", "''"))
        End Function

        ''' <summary>
        '''   文字列の内容を取得する(DB用)
        ''' </summary>
        ''' <param name="Value">対象値</param>
        ''' <param name="GetDbType">取得方法(ACCESS以外はNを付与する)</param>
        Public Shared Function GetStringDBConvert(ByVal Value As Object, ByVal GetDbType As String) As String
            ' A quoted literal: " a'b " becomes N'a''b' (or 'a''b' for ACCESS). Nothing and DBNull
            ' become an empty literal.
            Dim rtn As String = "'" & Trim(CStr(NullConvert(Value)).Replace("'", "''")) & "'"
            If GetDbType.ToUpper <> "ACCESS" Then
                rtn = "N" & rtn
            End If
            Return rtn
        End Function

        ''' <summary>
        '''   ブーリアンを真偽値に変換
        ''' </summary>
        Public Shared Function BooleanToValue(ByVal prmBoolean As Boolean) As String
            If prmBoolean Then
                Return "1"
            End If
            Return "0"
        End Function

#End Region

#Region "日付　series"

        ''' <summary>
        '''   8桁の日付の書式変換(yyyyMMdd → yyyy/MM/dd)
        ''' </summary>
        Public Shared Function GetDateByDigit8(ByVal value As Object) As String
            If Not Com_IsNumeric(value) Then
                Return ""
            End If
            ' Exactly 8 digits are required. "12345678" is shown as "1234/56/78".
            If value.Length <> 8 Then
                Return ""
            End If
            Return CInt(value).ToString("0000/00/00")
        End Function

        ''' <summary>
        '''   日付をyyyyMMddに変換する
        ''' </summary>
        ''' <param name="value">日付、または日付として読める文字列</param>
        ''' <returns>yyyyMMdd(日付でない場合は空文字)</returns>
        Public Shared Function GetDateYMD(ByVal value As Object) As String
            If Not IsDate(value) Then
                Return ""
            End If
            Return CDate(value).ToString("yyyyMMdd")
        End Function

        ''' <summary>
        '''   日付をyyyyMMddに変換する(yyyy/MM/dd → yyyyMMdd)
        ''' </summary>
        ''' <returns>8桁の値はそのまま、日付でない値は空文字</returns>
        Public Shared Function GetDateFormat8By10(ByVal value As Object) As String
            If Com_IsNumeric(value) AndAlso CStr(value).Length = 8 Then
                Return CStr(value)
            End If
            Return GetDateYMD(value)
        End Function

        ''' <summary>
        '''   日付を漢字表記にする(yyyy年MM月dd日)
        ''' </summary>
        ''' <param name="value">日付、または日付として読める文字列</param>
        Public Shared Function GetDateYMDKanji(ByVal value As Object) As String
            If Not IsDate(value) Then
                Return ""
            End If
            Return CDate(value).ToString("yyyy年MM月dd日")
        End Function

        ''' <summary>
        '''   yyyy/MM/dd形式の文字列を漢字表記にする(yyyy年MM月dd日)
        ''' </summary>
        Public Shared Function GetDateYMDKanjibyStr(ByVal value As String) As String
            ' The text is cut, not parsed: "2024/01/05" gives "2024年01月05日". Anything that is not
            ' ten characters with "/" at 5 and 8 gives "".
            If IsNothing(value) OrElse value.Length <> 10 OrElse value.Substring(4, 1) <> "/" OrElse value.Substring(7, 1) <> "/" Then
                Return ""
            End If
            Return value.Substring(0, 4) & "年" & value.Substring(5, 2) & "月" & value.Substring(8, 2) & "日"
        End Function

        ''' <summary>
        '''   漢字表記の日付をyyyy/MM/ddにする(GetDateYMDKanjibyStrの逆)
        ''' </summary>
        Public Shared Function GetDate10fromYMDKanji(ByVal value As String) As String
            If IsNothing(value) Then
                Return ""
            End If
            Dim rtn As String = value.Replace("年", "/").Replace("月", "/").Replace("日", "")
            If Not IsDate(rtn) Then
                Return ""
            End If
            Return CDate(rtn).ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        '''   日付の書式チェック
        ''' </summary>
        ''' <returns>True=日付として読める</returns>
        Public Shared Function IsDateFormat(ByVal value As String) As Boolean
            If IsNothing(value) OrElse Trim(value) = "" Then
                Return False
            End If
            Return IsDate(value)
        End Function

#End Region

#Region "時間帯　series"

        ''' <summary>
        '''   時間帯の書式変換(HHmm → HH:mm)
        ''' </summary>
        Public Shared Function GetFormatTime(ByVal value As Object) As String
            If Not Com_IsNumeric(value) Then
                Return ""
            End If
            If value.Length <> 4 Then
                Return ""
            End If
            ' "0930" becomes "09:30". Any other length, or non-numeric text, gives "".
            Return value.ToString().Substring(0, 2) & ":" & value.ToString().Substring(2, 2)
        End Function

        ''' <summary>
        '''   6桁の時刻の書式変換(HHmmss → HH:mm)
        ''' </summary>
        Public Shared Function GetFormatTime6To4(ByVal value As Object) As String
            If Not Com_IsNumeric(value) Then
                Return ""
            End If
            If value.Length <> 6 Then
                Return ""
            End If
            ' The seconds are dropped: "093015" becomes "09:30".
            Return GetFormatTime(value.ToString().Substring(0, 4))
        End Function

        ''' <summary>
        '''   時刻を漢字表記にする(HH時mm分)
        ''' </summary>
        ''' <param name="value">HHmm、HH:mm または HHmmss</param>
        Public Shared Function GetFormatTimeKanji(ByVal value As Object) As String
            Dim rtn As String = CStr(NullConvert(value)).Replace(":", "")
            If Not Com_IsNumeric(rtn) OrElse rtn.Length < 4 Then
                Return ""
            End If
            ' "0930" and "09:30" both give "09時30分"; seconds are dropped.
            Return rtn.Substring(0, 2) & "時" & rtn.Substring(2, 2) & "分"
        End Function

        ''' <summary>
        '''   時間の書式チェック(HH:mm)
        ''' </summary>
        Public Shared Function isTimeFormat(ByVal value As String) As Boolean
            Dim dummy As Date
            ' Exactly five characters with two-digit hour and minute, so that GetConvertTimeToString
            ' accepts the value afterwards. "24:00" and "9:30" are refused.
            Return Date.TryParseExact(value, "HH:mm", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dummy)
        End Function

        ''' <summary>
        '''   時間を文字列にして、対象を返す(HH:mm → HHmm)
        ''' </summary>
        Public Shared Function GetConvertTimeToString(ByVal value As Object) As String
            Dim rtn As String = ""
            If IsNothing(value) Then
                Return rtn
            End If
            If value.Length <> 5 Then
                Return rtn
            End If
            If value.ToString().Substring(2, 1) <> ":" Then
                Return rtn
            End If
            ' Reverses GetFormatTime: "09:30" becomes "0930".
            rtn = value.ToString().Substring(0, 2) & value.ToString().Substring(3, 2)
            Return rtn
        End Function

        ''' <summary>
        '''   時刻の値をHHmmの文字列にする
        ''' </summary>
        ''' <param name="value">時刻、または時刻として読める文字列(H:mm、HH:mm)</param>
        ''' <returns>HHmm(時刻でない場合は空文字)</returns>
        Public Shared Function GetConvertTimeValueToString(ByVal value As Object) As String
            If Not IsDate(value) Then
                Return ""
            End If
            ' Unlike GetConvertTimeToString the hour may have one digit: "7:05" gives "0705".
            Return CDate(value).ToString("HHmm")
        End Function

#End Region

#Region "日時　series"

        ''' <summary>
        '''   固定桁数の日時の編集(yyyyMMddHHmmss → yyyy/MM/dd HH:mm:ss)
        ''' </summary>
        Public Shared Function GetFormatDateTime(ByVal value As Object) As String
            Dim rtn As String = ""
            If IsNothing(value) Then
                Return rtn
            End If
            If value.Length <> 14 Then
                Return rtn
            End If
            ' Only the first 8 characters are checked as digits; a date part that fails leaves just
            ' " HH:mm:ss".
            rtn = GetDateByDigit8(value.ToString().Substring(0, 8)) & " " & value.ToString().Substring(8, 2) & ":" & value.ToString().Substring(10, 2) & ":" & value.ToString().Substring(12, 2)
            Return rtn
        End Function

        ''' <summary>
        '''   14桁の日時の書式変換(yyyyMMddHHmmss → yyyy/MM/dd HH:mm:ss)
        ''' </summary>
        ''' <returns>14桁の数字でない場合は空文字</returns>
        Public Shared Function GetDateTimeByDigit14(ByVal value As Object) As String
            If Not Com_IsNumeric(value) Then
                Return ""
            End If
            Return GetFormatDateTime(value)
        End Function

        ''' <summary>
        '''   14桁の日時の書式変換(yyyyMMddHHmmss → yyyy/MM/dd HH:mm)
        ''' </summary>
        Public Shared Function GetFormatYMDTime(ByVal value As Object) As String
            Dim rtn As String = GetDateTimeByDigit14(value)
            If rtn = "" Then
                Return rtn
            End If
            Return rtn.Substring(0, 16)
        End Function

        ''' <summary>
        '''   14桁の日時の漢字表記(yyyyMMddHHmmss → yyyy年MM月dd日 HH時mm分)
        ''' </summary>
        Public Shared Function GetFormatYMDTimeKanji(ByVal value As Object) As String
            If GetDateTimeByDigit14(value) = "" Then
                Return ""
            End If
            Return GetDateYMDKanjibyStr(GetDateByDigit8(value.ToString().Substring(0, 8))) & " " & GetFormatTimeKanji(value.ToString().Substring(8, 4))
        End Function

        ''' <summary>
        '''   14桁の日時を日付型にする(yyyyMMddHHmmss)
        ''' </summary>
        Public Shared Function GetFormatDateTimeWithSecond(ByVal value As String) As Date
            ' Text that is not 14 digits of a real date and time throws FormatException.
            Return Date.ParseExact(value, "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        '''   現在日時(yyyyMMddHHmmss)
        ''' </summary>
        Public Shared Function GetNow_yyyyMMddHHmmss() As String
            Return Now.ToString("yyyyMMddHHmmss")
        End Function

#End Region

#Region "名称　series"

        ''' <summary>
        '''   時間帯の名称(Structures.TimeZoneDiv: 0=None … 8=LateNight, 9=All)
        ''' </summary>
        ''' <remarks>
        ''' The name functions below take the code as text, as the DB columns hold it; a number or an
        ''' enum value passed in converts to its digits. An empty or unknown code gives "".
        ''' </remarks>
        Public Shared Function GetTimezoneAllNameByID(ByVal prmTimeZoneId As String) As String
            Select Case prmTimeZoneId
                Case "0"
                    Return "None"
                Case "1"
                    Return "Before breakfast"
                Case "2"
                    Return "After breakfast"
                Case "3"
                    Return "Before lunch"
                Case "4"
                    Return "After lunch"
                Case "5"
                    Return "Before dinner"
                Case "6"
                    Return "After dinner"
                Case "7"
                    Return "Before bed"
                Case "8"
                    Return "Nighttime"
                Case "9"
                    Return "All"
            End Select
            Return ""
        End Function

        ''' <summary>
        '''   認証結果(POCTAuth: "OK"、"NG"、"NO")を Structures.POCTAuthType の値にする
        ''' </summary>
        ''' <returns>OK=0、NG=1、それ以外はNO=3</returns>
        Public Shared Function GetAuthType(ByVal prmAuth As String) As Integer
            Select Case Trim(CStr(NullConvert(prmAuth)))
                Case "OK"
                    Return 0
                Case "NG"
                    Return 1
            End Select
            ' "NO" and anything the meter did not fill count as not authenticated.
            Return 3
        End Function

        ''' <summary>
        '''   処理状態(Structures.OrderStatusDiv)に当たるオーダーフラグ(ORDER_STATUS)の一覧
        ''' </summary>
        ''' <returns>SQLの IN ( ) にそのまま置ける値リスト</returns>
        Public Shared Function GetOrderFlgbyStatus(ByVal prmOrderStatus As Integer) As String
            ' OrderFlgDiv: 1=Insert, 2=Update, 3=Delete.
            Select Case prmOrderStatus
                Case 1      ' Enabled(Ordered): 登録済・変更済
                    Return "'1','2'"
                Case 2      ' UnEnabled(Delete): 削除済
                    Return "'3'"
            End Select
            ' All
            Return "'1','2','3'"
        End Function

        ''' <summary>
        '''   処理状態の名称(Structures.OrderStatusDiv: 0=All、1=Ordered、2=Delete)
        ''' </summary>
        Public Shared Function GetOrderStatusName(ByVal prmOrderStatus As String) As String
            Select Case prmOrderStatus
                Case "0"
                    Return "All"
                Case "1"
                    Return "Valid"
                Case "2"
                    Return "Deleted"
            End Select
            Return ""
        End Function

        ''' <summary>
        '''   オーダーフラグ(ORDER_STATUS、Structures.OrderFlgDiv)の名称
        ''' </summary>
        Public Shared Function GetOrderFlgName(ByVal prmOrderFlg As String) As String
            Select Case prmOrderFlg
                Case "1"
                    Return "Registered"
                Case "2"
                    Return "Changed"
                Case "3"
                    Return "Deleted"
            End Select
            Return ""
        End Function

        ''' <summary>
        '''   完了区分の名称(Structures.OrderCompleteStatusDiv: 0=未完了、1=完了、2=すべて)
        ''' </summary>
        Public Shared Function GetOrderCompleteStatusName(ByVal prmCompleteStatus As String) As String
            Select Case prmCompleteStatus
                Case "0"
                    Return "Incomplete"
                Case "1"
                    Return "Complete"
                Case "2"
                    Return "All"
            End Select
            Return ""
        End Function

        ''' <summary>
        '''   登録区分の名称(Structures.OrderEntryTypeDiv: 0=通常、1=手動設定、2=すべて)
        ''' </summary>
        Public Shared Function GetOrderEntryTypeName(ByVal prmRegistKbn As String) As String
            Select Case prmRegistKbn
                Case "0"
                    Return "Auto"
                Case "1"
                    Return "Manual"
                Case "2"
                    Return "All"
            End Select
            Return ""
        End Function

        ''' <summary>
        '''   オーダー有無の名称(Structures.OrderRegistDiv: 0=登録済、1=未登録、2=すべて)
        ''' </summary>
        Public Shared Function GetOrderRegistName(ByVal prmOrderRegist As String) As String
            Select Case prmOrderRegist
                Case "0"
                    Return "Registered"
                Case "1"
                    Return "Unregistered"
                Case "2"
                    Return "All"
            End Select
            Return ""
        End Function

#End Region

        ''' <summary>
        '''   患者IDの先頭ゼロ補填
        ''' </summary>
        ''' <param name="prmPatientId">患者ID</param>
        ''' <param name="prmMasterRec">マスタ(DataMasterDao.DataMaster: IdMaxLength、IdZeroPaddingEntry)</param>
        Public Shared Function GetZeroEntryPatientId(ByVal prmPatientId As Object, ByVal prmMasterRec As Object) As String
            Dim rtn As String = CStr(NullConvert(prmPatientId))
            ' With IdMaxLength 8 and IdZeroPaddingEntry "1", "1234" becomes "00001234". PadLeft never
            ' shortens, so longer IDs are unchanged.
            If CDbl(prmMasterRec.IdMaxLength) > 0 AndAlso prmMasterRec.IdZeroPaddingEntry = "1" Then
                rtn = rtn.PadLeft(CInt(prmMasterRec.IdMaxLength), "0"c)
            End If
            Return rtn
        End Function

    End Class

    ''' <summary>
    '''   テキストクラスの拡張メソッド
    ''' </summary>
    Public Module TextExtension

        ''' <summary>
        '''   日付を漢字表記にする(yyyy年MM月dd日)
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetDateYMDKanji(ByVal value As Date) As String
            Return Text.GetDateYMDKanji(value)
        End Function

        ''' <summary>
        '''   時刻を漢字表記にする(HH時mm分)
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetFormatTimeKanji(ByVal value As String) As String
            Return Text.GetFormatTimeKanji(value)
        End Function

    End Module
End Namespace
