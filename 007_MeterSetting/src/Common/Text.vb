' Shared helpers that move values between database and screen: numeric checks and conversions,
' HHmm and yyyyMMdd formatting, Shift_JIS byte lengths, period and weekday labels, and font
' sizing. Com_IsNumeric gates the numeric and digit-string conversions, and GetByteCount underlies
' the byte-length checks. The date-time helpers build on GetDateByDigit8 and GetFormatTime, whose
' empty results make the later parse throw.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace Common
Public Class Text

  Public Const RepSpaceChar As String = "<Space>"

  ''' <summary>
  ''' Non-numeric input, DBNull included, gives Nothing; anything else becomes a Decimal.
  ''' </summary>
  Public Shared Function GetGCNbyDB(ByVal dValue As Object) As Object
    If Not Com_IsNumeric(dValue) Then
      Return Nothing
    End If
    Return CDec(dValue)
  End Function

  Public Shared Function BooleanToValue(ByVal prmBoolean As Boolean) As String
    If prmBoolean Then
      Return "1"
    End If
    Return "0"
  End Function

  ''' <summary>
  ''' Works like GetGCNbyDB, except that non-numeric input gives Decimal zero.
  ''' </summary>
  Public Shared Function GetGCNbyDB_to_ZERO(ByVal dValue As Object) As Object
    If Not Com_IsNumeric(dValue) Then
      Return Decimal.Zero
    End If
    Return CDec(dValue)
  End Function

  ''' <summary>
  ''' Works in the reverse direction: non-numeric input becomes DBNull.Value, and numeric input
  ''' becomes a Double.
  ''' </summary>
  Public Shared Function GetDBbyGCN(ByVal dValue As Object) As Object
    If Not Com_IsNumeric(dValue) Then
      Return DBNull.Value
    End If
    Return CDbl(dValue)
  End Function

  Public Shared Function GetCommaFormat(ByVal value As Object) As String
    If Not Com_IsNumeric(value) Then
      Return ""
    End If
    ' CLng rounds halves to even. The all-# pattern prints 1234567 as "1,234,567" and prints zero
    ' as an empty string.
    Return String.Format("{0:###,###,###}", CLng(value))
  End Function

  Public Shared Function GetDateByDigit8(ByVal value As Object) As String
    If Not Com_IsNumeric(value) Then
      Return ""
    End If
    ' Length is read late-bound, so value must be a String; only exactly eight numeric characters
    ' pass.
    If value.Length <> 8 Then
      Return ""
    End If
    ' Inserts slashes without any calendar check, so "12345678" becomes "1234/56/78".
    Return CInt(value).ToString("0000/00/00")
  End Function

  Public Shared Function getConvertDateTime(ByVal DateValue As String, ByVal TimeValue As String) As DateTime
    Dim baseDate As DateTime = CDate(GetDateByDigit8(DateValue))
    ' "2400" means midnight at the end of the day, so it becomes 00:00 on the following date.
    If TimeValue = "2400" Then
      baseDate = baseDate.AddDays(1)
      TimeValue = "0000"
    End If
    Dim rtnDate As DateTime = DateTime.ParseExact(baseDate.ToString("yyyy/MM/dd") & " " & GetFormatTime(TimeValue), "yyyy/MM/dd HH:mm", Nothing)
    Return rtnDate
  End Function

  Public Shared Function GetFormatTime(ByVal value As Object) As String
    If Not Com_IsNumeric(value) Then
      Return ""
    End If
    If value.Length <> 4 Then
      Return ""
    End If
    ' Turns "0930" into "09:30". The digits are not range-checked here, so "9999" fails only
    ' later, in ParseExact.
    Return value.ToString().Substring(0, 2) & ":" & value.ToString().Substring(2, 2)
  End Function

  ''' <summary>
  ''' Combines HHmm with today's date. A value that is not four digits makes ParseExact throw
  ''' FormatException.
  ''' </summary>
  Public Shared Function getConvertDateTime(ByVal value As Object) As DateTime
    Dim rtnDate As DateTime = DateTime.ParseExact(Now.ToString("yyyy/MM/dd") & " " & GetFormatTime(value), "yyyy/MM/dd HH:mm", Nothing)
    Return rtnDate
  End Function

  ''' <summary>
  ''' Returns whole minutes from start to end, wrapping past midnight. "2200" to "0130" moves the
  ''' end forward a day and gives 210; equal times give 0.
  ''' </summary>
  Public Shared Function GetTimeInterval(ByVal startTime As String, ByVal endTime As String) As Integer
    Dim interval As TimeSpan
    Dim endDate As DateTime
    ' "2400" is tomorrow's 00:00. So "2400" to "0100" first yields an end before the start, which
    ' the wrap turns into 60.
    Dim startDate As DateTime = If(startTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(startTime))
    endDate = If(endTime = "2400", getConvertDateTime("0000").AddDays(1), getConvertDateTime(endTime))
    If endDate < startDate Then
      endDate = endDate.AddDays(1)
    End If
    interval = endDate - startDate
    Return CInt(interval.TotalMinutes)
  End Function

  Public Shared Function GetConvertTimeToString(ByVal value As Object) As String
    Dim rtn As String = ""
    If IsNothing(value) Then
      Return rtn
    End If
    ' Accepts only the HH:mm shape, five characters with a colon at index 2. "09:30" gives "0930",
    ' while "9:30" gives "".
    If value.Length <> 5 Then
      Return rtn
    End If
    If value.ToString().Substring(2, 1) <> ":" Then
      Return rtn
    End If
    rtn = value.ToString().Substring(0, 2) & value.ToString().Substring(3, 2)
    Return rtn
  End Function

  Public Shared Function GetFormatDateTime(ByVal value As Object) As String
    Dim rtn As String = ""
    If IsNothing(value) Then
      Return rtn
    End If
    ' Expects fourteen characters laid out as yyyyMMddHHmmss. Only the date part is checked,
    ' through GetDateByDigit8, and when that check fails the result starts with a space.
    If value.Length <> 14 Then
      Return rtn
    End If
    rtn = GetDateByDigit8(value.ToString().Substring(0, 8)) & " " & value.ToString().Substring(8, 2) & ":" & value.ToString().Substring(10, 2) & ":" & value.ToString().Substring(12, 2)
    Return rtn
  End Function

  ''' <summary>
  ''' Stricter than IsNumeric. It rejects text whose Shift_JIS byte count differs from its length,
  ''' such as full-width digits, and any text containing e, so "1e5" fails.
  ''' </summary>
  Public Shared Function Com_IsNumeric(ByVal expression As Object) As Boolean
    If Not IsNumeric(expression) Then
      Return False
    End If
    If GetByteCount(expression.ToString()) <> expression.ToString().Length Then
      Return False
    End If
    If expression.ToString().ToLower().IndexOf("e") > -1 Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Nothing and DBNull both become ""; other values pass through unchanged.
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
  ''' Works like NullConvert, but Nothing and DBNull both become Nothing.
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
  ''' True when every character encodes to one Shift_JIS byte; an empty string gives True. The loop
  ''' stops at the first wider character.
  ''' </summary>
  Public Shared Function CheckHalfSizeFont(ByVal prmString As String) As Boolean
    Dim byteCount As Integer
    Dim rtn As Boolean = True
    byteCount = 0
    For i As Integer = 0 To prmString.Length - 1
      byteCount = GetByteCount(prmString.Substring(i, 1))
      If byteCount > 1 Then
        rtn = False
        Exit For
      End If
    Next
    Return rtn
  End Function

  Public Shared Function GetByteCount(ByVal StringValue As String) As Integer
    If IsNothing(StringValue) Then
      Return 0
    End If
    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Return enc.GetByteCount(StringValue)
  End Function

  ''' <summary>
  ''' Keeps at most CutByte Shift_JIS bytes without splitting a character. For example, "あいう" cut at
  ''' 3 gives "あ", because adding い would make 4. The loop stops at the first character that does
  ''' not fit.
  ''' </summary>
  Public Shared Function GetLeftB(ByVal StringValue As String, ByVal CutByte As Integer) As String
    Dim oneChar As String
    Dim byteCount As Integer = 0
    oneChar = ""
    Dim rtn As String = ""
    If StringValue = "" Then
      Return rtn
    End If
    For i As Integer = 0 To StringValue.Length - 1
      oneChar = Mid(StringValue, i + 1, 1)
      byteCount = GetByteCount(rtn) + GetByteCount(oneChar)
      If byteCount > CutByte Then
        Exit For
      End If
      rtn &= oneChar
    Next
    Return rtn
  End Function

  Public Shared Function comStringToByte(ByVal strLineData As String) As Byte()
    Return System.Text.Encoding.GetEncoding(932).GetBytes(strLineData)
  End Function

  Public Shared Function MidB(ByVal bteTarget As Byte(), ByVal intStart As Integer, ByVal intByteSize As Integer) As String
    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ' intStart is one-based, like Mid, so MidB(b, 1, 4) decodes bytes 0 to 3. NUL bytes become
    ' spaces, and a range beyond the array throws.
    Return enc.GetString(bteTarget, intStart - 1, intByteSize).ToString().Replace(vbNullChar, " ")
  End Function

  Public Shared Function GetTermName(ByVal PrmStartDate As String, ByVal PrmEndDate As String) As String
    Dim dayCount As Integer
    Dim monthCount As Integer
    Dim rtn As String = ""
    ' Counts days inclusively by starting one day early, so equal start and end dates give 1.
    dayCount = CInt(DateDiff(DateInterval.Day, CDate(PrmStartDate).AddDays(-1), CDate(PrmEndDate)))
    ' A whole-month span takes priority. Otherwise a multiple of seven days gives weeks, so 14
    ' days gives "( 2 週間 )"; anything else gives "".
    If LoadMonthTerm(CDate(PrmStartDate), CDate(PrmEndDate), monthCount) Then
      rtn = "( " & CStr(monthCount) & " ヶ月 )"
      Return rtn
    End If
    If dayCount Mod 7 = 0 Then
      rtn = "( " & CStr(dayCount / 7) & " 週間 )"
      Return rtn
    End If
    Return rtn
  End Function

  ''' <summary>
  ''' Tries n from 1 to 12: the span is n whole months when EndDate minus n months plus one day
  ''' equals StartDate. So an end on day 15 and a start on day 16 of the previous month gives 1.
  ''' Times of day must also match, and on no match prmMonthCount is left unchanged.
  ''' </summary>
  Public Shared Function LoadMonthTerm(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByRef prmMonthCount As Integer) As Boolean
    Dim rtn As Boolean = False
    Dim checkDate As DateTime
    Dim monthIndex As Integer = 1
    Do
      checkDate = EndDate.AddMonths(-monthIndex)
      checkDate = checkDate.AddDays(1)
      If checkDate = StartDate Then
        prmMonthCount = monthIndex
        rtn = True
        Exit Do
      End If
      monthIndex += 1
    Loop While monthIndex <= 12
    Return rtn
  End Function

  ''' <summary>
  ''' Reads seven flags, Monday first through Sunday, so "1000001" gives "月日". A non-empty string
  ''' shorter than seven characters throws from Substring.
  ''' </summary>
  Public Shared Function GetYoubiGroupName(ByVal prmYoubiGroup As String) As String
    Dim rtn As String = ""
    If prmYoubiGroup = "" Then
      Return rtn
    End If
    If prmYoubiGroup.Substring(0, 1) = "1" Then
      rtn &= "月"
    End If
    If prmYoubiGroup.Substring(1, 1) = "1" Then
      rtn &= "火"
    End If
    If prmYoubiGroup.Substring(2, 1) = "1" Then
      rtn &= "水"
    End If
    If prmYoubiGroup.Substring(3, 1) = "1" Then
      rtn &= "木"
    End If
    If prmYoubiGroup.Substring(4, 1) = "1" Then
      rtn &= "金"
    End If
    If prmYoubiGroup.Substring(5, 1) = "1" Then
      rtn &= "土"
    End If
    If prmYoubiGroup.Substring(6, 1) = "1" Then
      rtn &= "日"
    End If
    Return rtn
  End Function

  Public Shared Function MeasureString(ByVal text As String, ByVal fontsize As Double, ByVal typeFace As Typeface) As Size
    Dim ft As New FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.RightToLeft, typeFace, fontsize, Brushes.Black)
    Dim rtnSize As New Size(ft.WidthIncludingTrailingWhitespace, ft.Height)
    Return rtnSize
  End Function

  Public Shared Function IsOsXp() As Boolean
    Dim os As OperatingSystem = Environment.OSVersion
    Dim rtn As Boolean
    Select Case os.Platform
      Case PlatformID.Win32NT
        ' Only version 5.1 on the NT platform gives True; every other platform or version gives
        ' False.
        If os.Version.Major = 5 AndAlso os.Version.Minor = 1 Then
          rtn = True
        End If
    End Select
    Return rtn
  End Function

  ''' <summary>
  ''' Starts at 7 and grows by 2 until the text reaches the label's inner width or height, then
  ''' steps back once. If 7, 9 and 11 fit and 13 does not, it returns 11; if 7 already fails, it
  ''' returns 5. Width and Height must be set explicitly, because NaN makes both comparisons false
  ''' and the loop never ends.
  ''' </summary>
  Public Shared Function GetFontSize(ByVal MaxText As String, ByVal SetLabel As Label) As Double
    Dim fontSize As Double = 7
    Dim stepSize As Double
    Dim isLoop As Boolean = True
    Dim face As Typeface = Nothing
    stepSize = 2
    face = New Typeface(SetLabel.FontFamily, SetLabel.FontStyle, SetLabel.FontWeight, SetLabel.FontStretch)
    If MaxText = "" Then
      Return fontSize
    End If
    Do While isLoop
      Dim maxHeight, maxWidth As Double
      Dim textSize As Size = MeasureString(MaxText, fontSize, face)
      maxWidth = SetLabel.Width - (SetLabel.Padding.Left + SetLabel.Padding.Right)
      maxHeight = SetLabel.Height - (SetLabel.Padding.Top + SetLabel.Padding.Bottom)
      If textSize.Width >= maxWidth Or textSize.Height >= maxHeight Then
        isLoop = False
        fontSize -= stepSize
      Else
        fontSize += 2
      End If
    Loop
    Return fontSize
  End Function

  ''' <summary>
  ''' Runs the same search as the Label overload, measured against the TextBlock's size and padding.
  ''' </summary>
  Public Shared Function GetFontSize(ByVal MaxText As String, ByVal SetLabel As TextBlock) As Double
    Dim fontSize As Double = 7
    Dim stepSize As Double
    Dim isLoop As Boolean = True
    stepSize = 2
    Dim face As Typeface = Nothing
    face = New Typeface(SetLabel.FontFamily, SetLabel.FontStyle, SetLabel.FontWeight, SetLabel.FontStretch)
    If MaxText = "" Then
      Return fontSize
    End If
    Do While isLoop
      Dim maxHeight, maxWidth As Double
      Dim textSize As Size = MeasureString(MaxText, fontSize, face)
      maxWidth = SetLabel.Width - (SetLabel.Padding.Left + SetLabel.Padding.Right)
      maxHeight = SetLabel.Height - (SetLabel.Padding.Top + SetLabel.Padding.Bottom)
      If textSize.Width >= maxWidth Or textSize.Height >= maxHeight Then
        isLoop = False
        fontSize -= stepSize
      Else
        fontSize += 2
      End If
    Loop
    Return fontSize
  End Function

End Class
End Namespace
