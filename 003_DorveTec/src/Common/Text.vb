' Shared helpers that convert between database values, numeric strings, and display or SQL
' formats, plus Shift_JIS byte-length utilities. Com_IsNumeric guards most converters, and each
' converter returns Nothing, 0, DBNull or an empty string when the check fails. The time helpers
' pass four-digit "HHmm" strings through GetFormatTime before parsing, and treat "2400" as
' midnight of the next day. Several functions read .Length on an Object parameter, which resolves
' only through late binding.
Imports System.Text

Namespace Common
  ''' <summary>
  '''   テキストクラス
  '''   (共通)
  ''' </summary>
  ''' <remarks></remarks>
  Public Class Text

    ''' <summary>
    ''' 空白文字列
    ''' </summary>
    ''' <remarks></remarks>
    Public Const RepSpaceChar As String = "<Space>"

#Region "関数"

#Region "値　series"

    ''' <summary>
    '''   データベース格納値を数値に変換
    ''' </summary>
    ''' <param name="dValue">格納値</param>
    ''' <returns>数値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGCNbyDB(ByVal dValue As Object) As Object

      ' Nothing, DBNull and non-numeric text give Nothing; numeric input is returned as a Decimal.
      If Com_IsNumeric(dValue) = False Then
        Return Nothing
      End If

      Return CDec(dValue)
    End Function

    ''' <summary>
    '''   データベース格納値を数値に変換(数値でない場合は0)
    ''' </summary>
    ''' <param name="dValue">格納値</param>
    ''' <returns>数値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetGCNbyDB_to_ZERO(ByVal dValue As Object) As Object

      ' Same check as GetGCNbyDB, but a failing value becomes Decimal zero instead of Nothing.
      If Com_IsNumeric(dValue) = False Then
        Return 0D
      End If

      Return CDec(dValue)
    End Function

    ''' <summary>
    '''   数値をデータベース格納値に変換
    ''' </summary>
    ''' <param name="dValue">値</param>
    ''' <returns>格納値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBbyGCN(ByVal dValue As Object) As Object

      ' The reverse direction: non-numeric input becomes DBNull.Value, and numbers become Double,
      ' not Decimal.
      If Com_IsNumeric(dValue) = False Then
        Return DBNull.Value
      End If

      Return CDbl(dValue)
    End Function

#Region "カンマ付　series"


    ''' <summary>
    '''   カンマを編集
    ''' </summary>
    ''' <returns>カンマ有り値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCommaFormat(ByVal value As Object) As String

      If Com_IsNumeric(value) = False Then
        Return ""
      End If

      ' CLng rounds halves to even first. With only # placeholders, 1234567 gives "1,234,567" and
      ' 0 gives an empty string.
      Return String.Format("{0:###,###,###}", CLng(value))
    End Function

#End Region

#End Region

#Region "日付　series"

    ''' <summary>
    '''   8桁の日付の書式変換
    ''' </summary>
    ''' <param name="value">変換値</param>
    ''' <returns>日付化編集値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDateByDigit8(ByVal value As Object) As String

      If Com_IsNumeric(value) = False Then
        Return ""
      End If

      If value.Length <> 8 Then
        Return ""
      End If

      ' The digits are formatted back with literal slashes, so "12345678" becomes "1234/56/78". No
      ' check is made that the parts form a real date.
      Return CInt(value).ToString("0000/00/00")
    End Function

    ''' <summary>
    '''   日付をSQL文用に変換する
    ''' </summary>
    ''' <param name="DateValue">変換日付値</param>
    ''' <param name="TimeValue">変換時間値</param>
    ''' <returns>日付化編集値</returns>
    ''' <remarks></remarks>
    Public Shared Function getConvertDateTime(ByVal DateValue As String, ByVal TimeValue As String) As DateTime

      ' The string returned by GetDateByDigit8 is converted to a Date implicitly, using the
      ' current culture.
      Dim dt As DateTime = GetDateByDigit8(DateValue)

      '時間が24:00の場合に日付を翌日にする
      If TimeValue = "2400" Then
        ' A time of "2400" is stored as "0000" on the following day, because the HH pattern
        ' accepts only 00 to 23.
        dt = dt.AddDays(1)
        TimeValue = "0000"
      End If

      Return DateTime.ParseExact(dt.ToString("yyyy/MM/dd") & " " & GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)

    End Function

#End Region

#Region "時間帯　series"

    ''' <summary>
    '''   時間帯の書式変換
    ''' </summary>
    ''' <param name="value">時間帯値</param>
    ''' <returns>時間帯編集値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormatTime(ByVal value As Object) As String

      If Com_IsNumeric(value) = False Then
        Return ""
      End If

      If value.Length <> 4 Then
        Return ""
      End If

      ' "0930" becomes "09:30"; input must be numeric and exactly four characters.
      Return value.ToString.Substring(0, 2) & ":" & value.ToString.Substring(2, 2)
    End Function

    ''' <summary>
    '''   時間をSQL文用に変換する
    ''' </summary>
    ''' <param name="value">値</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Shared Function getConvertDateTime(ByVal value As Object) As DateTime

      ' Combines today's date with the given HHmm time. "2400" cannot be parsed, so callers map it
      ' first, as GetTimeInterval does.
      Return DateTime.ParseExact(Now.ToString("yyyy/MM/dd") & " " & GetFormatTime(value), "yyyy/MM/dd HH:mm", Nothing)
    End Function

    ''' <summary>
    '''   時間間隔を取得する
    ''' </summary>
    ''' <param name="startTime">開始時刻</param>
    ''' <param name="endTime">終了時刻</param>
    ''' <returns>間隔</returns>
    ''' <remarks>TimeSpan型というデータ型もあるので使ってもよい</remarks>
    Public Shared Function GetTimeInterval(ByVal startTime As String, ByVal endTime As String) As Integer

      ' "2400" becomes midnight at the start of the next day, so an end of "2400" after a start of
      ' "0900" gives 900 minutes.
      Dim st As DateTime = If(startTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(startTime))
      Dim en As DateTime = If(endTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(endTime))

      'スタート時刻より前の時刻の場合は１日追加する
      If en < st Then
        ' An end earlier than the start is taken as the next day. For example, "2200" to "0130"
        ' gives 210 minutes; equal times give 0.
        en = en.AddDays(1)
      End If

      Return CInt((en - st).TotalMinutes)

    End Function

    ''' <summary>
    '''   時間を文字列にして、対象を返す
    ''' </summary>
    ''' <param name="value">値</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetConvertTimeToString(ByVal value As Object) As String

      Dim rValue As String
      rValue = ""

      If IsNothing(value) Then
        Return rValue
      End If

      If value.Length <> 5 Then
        Return rValue
      End If

      ' Reverse of GetFormatTime: "09:30" becomes "0930". The value must be exactly five
      ' characters with a colon at index 2.
      If value.ToString.Substring(2, 1) <> ":" Then
        Return rValue
      End If

      rValue = value.ToString.Substring(0, 2) & value.ToString.Substring(3, 2)

      Return rValue
    End Function

#End Region

#Region "日時　series"

    ''' <summary>
    '''   固定桁数の日時の編集
    ''' </summary>
    ''' <param name="value">変換値</param>
    ''' <returns>日付化編集値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormatDateTime(ByVal value As Object) As String

      Dim rValue As String
      rValue = ""

      If IsNothing(value) Then
        Return rValue
      End If

      ' Expects fourteen digits in date-then-time order. "12345678901234" gives "1234/56/78
      ' 90:12:34". If the first eight characters fail GetDateByDigit8, the date part is empty but
      ' the time part is still appended.
      If value.Length <> 14 Then
        Return rValue
      End If

      rValue = GetDateByDigit8(value.ToString.Substring(0, 8)) & " " & _
               value.ToString.Substring(8, 2) & ":" & _
               value.ToString.Substring(10, 2) & ":" & _
               value.ToString.Substring(12, 2)

      Return rValue
    End Function

#End Region

    ''' <summary>
    '''   数値チェック
    ''' </summary>
    ''' <param name="expression">確認する文字列</param>
    ''' <returns>False=数字でない、True=数字</returns>
    ''' <remarks></remarks>
    Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean

      'strictがonの場合正しく動作しない
      '数字かどうかチェック
      If IsNumeric(expression) = False Then
        ' IsNumeric alone is not enough: its result is refined by the byte-count and exponent
        ' checks below.
        Return False
      Else
        'バイト数と文字列の長さは等しいかチェック
        If GetByteCount(expression.ToString) <> expression.ToString.Length Then
          ' Each full-width character takes two Shift_JIS bytes, so full-width digits give a byte
          ' count larger than the length and are rejected.
          Return False
        End If
      End If

      'Eが含まれてる場合は数字でないとする
      If expression.ToString.ToLower.IndexOf("e") > -1 Then
        ' Rejects exponent notation such as "1e5", which IsNumeric accepts.
        Return False
      End If

      Return True
    End Function

    ''' <summary>
    '''   ヌル関数
    ''' </summary>
    ''' <param name="Value">比較する値</param>
    ''' <returns>変換された値</returns>
    ''' <remarks></remarks>
    Public Shared Function NullConvert(ByVal Value As Object) As Object

      ' Nothing and DBNull both become an empty string; any other value is returned unchanged.
      If IsNothing(Value) Then
        Return ""
      End If

      If IsDBNull(Value) Then
        Return ""
      End If

      Return Value
    End Function

    ''' <summary>
    '''   ヌル関数
    ''' </summary>
    ''' <param name="Value">比較する値</param>
    ''' <returns>変換された値</returns>
    ''' <remarks></remarks>
    Public Shared Function NullConvertNothing(ByVal Value As Object) As Object

      ' Same as NullConvert, but both cases become Nothing, so callers can test with IsNothing.
      If IsNothing(Value) Then
        Return Nothing
      End If

      If IsDBNull(Value) Then
        Return Nothing
      End If

      Return Value
    End Function

    ''' <summary>
    '''   半角フォントチェック
    ''' </summary>
    ''' <param name="prmString">チェックする文字列</param>
    ''' <returns>True=半角のみ、False=全角文字を含む</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckHalfSizeFont(ByVal prmString As String) As Boolean

      Dim result As Boolean = True

      ' An empty string passes the loop untouched and counts as half-width only.
      For i As Integer = 0 To prmString.Length - 1

        If GetByteCount(prmString.Substring(i, 1)) > 1 Then
          result = False
          Exit For
        End If

      Next

      Return result
    End Function

    ''' <summary>
    '''   文字列のバイト数
    ''' </summary>
    ''' <param name="StringValue">文字列</param>
    ''' <returns>文字列のバイト数</returns>
    ''' <remarks></remarks>
    Public Shared Function GetByteCount(ByVal StringValue As String) As Integer

      If IsNothing(StringValue) Then
        Return 0
      End If

      ' Nothing counts as zero bytes; otherwise each half-width character counts 1 and each
      ' full-width character counts 2.
      Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(StringValue)
    End Function

    ''' <summary>
    ''' 　文字列を切り捨てる関数
    ''' </summary>
    ''' <param name="StringValue">変換文字列</param>
    ''' <param name="CutByte">変換バイト数</param>
    ''' <returns>文字列</returns>
    ''' <remarks>文字列を指定したバイト数以内で返す</remarks>
    Public Shared Function GetLeftB(ByVal StringValue As String, ByVal CutByte As Integer) As String

      '一文字分の文字列
      Dim OneCharacter As String = ""

      'カット済の文字列
      Dim CutString As String = ""

      ' Characters are added while the running Shift_JIS byte total stays within CutByte, so a
      ' two-byte character is never split. The loop stops at the first character that does not
      ' fit: "aあb" with CutByte 2 gives "a", even though "b" alone would fit.
      If StringValue = "" Then
        Return CutString
      End If

      '文字列を一文字ずつ変換
      For i As Integer = 0 To StringValue.Length - 1
        '一文字を取り出す
        OneCharacter = Mid(StringValue, i + 1, 1)
        '指定バイト数を超えるとき
        If (GetByteCount(CutString) + GetByteCount(OneCharacter)) > CutByte Then
          Exit For
        End If
        CutString = CutString & OneCharacter
      Next

      Return CutString
    End Function

    ''' <summary>
    '''   文字列をバイト配列に変換
    ''' </summary>
    ''' <param name="strLineData">文字列</param>
    ''' <returns>変換後バイト配列</returns>
    ''' <remarks></remarks>
    Public Shared Function comStringToByte(ByVal strLineData As String) As Byte()

      ' Encodes with code page 932; MidB reads such bytes back.
      Return System.Text.Encoding.GetEncoding(932).GetBytes(strLineData)
    End Function

    ''' <summary>
    '''   ブーリアンを真偽値に変換
    ''' </summary>
    ''' <param name="prmBoolean">Booleanフラグ</param>
    ''' <returns>変換後真偽値</returns>
    ''' <remarks></remarks>
    Public Shared Function BooleanToValue(ByVal prmBoolean As Boolean) As String

      If prmBoolean = True Then
        Return "1"
      Else
        Return "0"
      End If
    End Function

    ''' <summary>
    '''   バイト配列(文字列エンコード:シフトJIS)および指定されたバイト数の取得
    ''' </summary>
    ''' <param name="bteTarget">バイト配列</param>
    ''' <param name="intStart">開始位置</param>
    ''' <param name="intByteSize">取得バイト数</param>
    ''' <returns>戻り文字列（Shift-JIS）</returns>
    ''' <remarks></remarks>
    Public Shared Function MidB(ByVal bteTarget As Byte(), ByVal intStart As Integer, ByVal intByteSize As Integer) As String

      ' intStart is 1-based, and intByteSize bytes are decoded from that offset. NUL characters in
      ' the decoded text are replaced with spaces.
      Return System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bteTarget, intStart - 1, intByteSize).ToString.Replace(Chr(0), " ")
    End Function

    ''' <summary>
    '''   指定期間の月数を計算する
    ''' </summary>
    ''' <param name="StartDate">開始日時</param>
    ''' <param name="EndDate">終了日時</param>
    ''' <param name="prmMonthCount">期間の月数(out)</param>
    ''' <returns>True=指定期間が月単位である、False=指定期間が月単位でない</returns>
    ''' <remarks></remarks>
    Public Shared Function LoadMonthTerm(ByVal StartDate As Date, ByVal EndDate As Date, ByRef prmMonthCount As Integer) As Boolean

      Dim result As Boolean = False

      ' Tries 1 to 12 months back from EndDate, adds one day, and looks for an exact match with
      ' StartDate. For example, a start on the 16th and an end on the 15th three months later
      ' gives 3.
      For i As Integer = 1 To 12

        Dim pDate As Date = EndDate.AddMonths(-i)
        pDate = pDate.AddDays(1)

        If pDate = StartDate Then
          prmMonthCount = i
          result = True
          Exit For
        End If
      Next

      ' If there is no match, including spans longer than 12 months or start and end dates that
      ' carry times, the result is False and prmMonthCount is left unchanged.
      Return result
    End Function

    ''' <summary>
    ''' XPか否か
    ''' </summary>
    ''' <returns>True XPである False XPではない</returns>
    ''' <remarks></remarks>
    Public Shared Function IsOsXp() As Boolean

      Dim result As Boolean

      Dim osInfo As OperatingSystem = System.Environment.OSVersion

      Select Case osInfo.Platform
        Case PlatformID.Win32NT

          ' Only a Win32NT platform with version 5.1 returns True.
          If osInfo.Version.Major = 5 AndAlso osInfo.Version.Minor = 1 Then
            result = True
          Else
            result = False
          End If
        Case Else
          result = False
      End Select

      Return result

    End Function

#End Region

  End Class
End Namespace
