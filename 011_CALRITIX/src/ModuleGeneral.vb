' Shared helpers that convert between byte arrays and strings one character at a time, and extract
' bit fields from one- or two-digit hex text. Other helpers pad, cut and repeat strings, validate
' a date and compute its weekday, and convert a DateTime to and from a 14-digit text stamp. Most
' conversion helpers catch exceptions and return a flag, a partial result or a fixed fallback
' instead of throwing.
Option Explicit On
Module ModuleGeneral
    ''' <summary>
    ''' Appends Chr of each byte from bData(iStart) onward. If an index runs past the array, the
    ''' function returns False, and strString keeps the characters built before the failure.
    ''' </summary>
    Public Function blByte2String(bData() As Byte, iStart As Integer, iLen As Integer, ByRef strString As String) As Boolean
        Dim i As Integer
        strString = ""
        Try
            For i = 1 To iLen
                strString = strString & Chr(bData(iStart + i - 1))
            Next
            blByte2String = True
        Catch ex As Exception
            blByte2String = False
        End Try
    End Function
    ''' <summary>
    ''' Works like blByte2String but reports no error. If the range runs past the array, it returns
    ''' the characters read so far. For example, with a 5-byte array, start 3 and length 4, it
    ''' returns 2 characters.
    ''' </summary>
    Public Function strByte2String(bData() As Byte, iStart As Integer, iLen As Integer) As String
        Dim i As Integer
        strByte2String = ""
        Try
            For i = 1 To iLen
                strByte2String = strByte2String & Chr(bData(iStart + i - 1))
            Next
        Catch ex As Exception

        End Try
    End Function
    Public Function blString2Byte(strString As String, iStartStr As Integer, iLen As Integer, ByRef bData() As Byte, iStartByte As Integer) As Boolean
        Dim i As Integer
        Try
            For i = 1 To iLen
                ' Mid without a length returns the rest of the string, and Asc takes its first
                ' character. Once the position passes the end of the string, Asc gets an empty
                ' string and throws, so the function returns False with the earlier bytes already
                ' written.
                bData(iStartByte + i - 1) = Asc(Mid(strString, iStartStr + i - 1))
            Next
            blString2Byte = True
        Catch ex As Exception
            blString2Byte = False
        End Try
    End Function
    Public Sub FillByte(ByRef bData() As Byte, Optional bFill As Byte = &H0)
        Dim i As Integer
        For i = 1 To bData.Length
            bData(i - 1) = bFill
        Next
    End Sub
    Public Function blIsCheckNumber(strText As String)
        Dim i As Integer
        Dim strLimit As String

        blIsCheckNumber = True

        Try
            ' An empty string skips the loop and counts as numeric. A single non-digit sets False,
            ' and that result stays False for the rest of the loop.
            For i = 1 To Len(strText)
                strLimit = Mid(strText, i, 1)
                If InStr("0123456789", strLimit) = 0 Then blIsCheckNumber = False
            Next
        Catch
            blIsCheckNumber = False
        End Try

    End Function
    ''' <summary>
    ''' Keeps only the first two characters, pads on the left with zeros, then parses as hex. For
    ''' example, "A" becomes "0A", which is 10, and "1F3" becomes "1F", which is 31.
    ''' </summary>
    Public Function bHex2Bin1(strText As String) As Byte
        If Len(strText) > 2 Then
            strText = Microsoft.VisualBasic.Left(strText, 2)
        End If
        strText = Microsoft.VisualBasic.Right("00" & strText, 2)
        bHex2Bin1 = Val("&H" & strText)
    End Function
    Public Function intHex2BinMultiBit(strText As String, intStartBit As Integer, intBitlen As Integer) As Integer
        Dim i, intVal, intChangeTo, b As Integer
        If intBitlen = 0 Then
            intHex2BinMultiBit = 0
            Exit Function
        End If
        ' The start bit is clamped to 0–15, and the length is cut so that start plus length is at
        ' most 16.
        If intStartBit > 15 Then intStartBit = 15
        If intStartBit < 0 Then intStartBit = 0
        If intBitlen + intStartBit > 16 Then
            intBitlen = 16 - intStartBit
        End If

        If Len(strText) > 2 Then
            strText = Microsoft.VisualBasic.Left(strText, 2)
        End If
        strText = Microsoft.VisualBasic.Right("00" & strText, 2)
        ' The "&H" text is converted to an Integer implicitly, so only two hex digits (0–255) ever
        ' reach the mask.
        intVal = "&H" & strText

        intChangeTo = 0
        ' Builds a mask of intBitlen ones starting at intStartBit. The masked value is then
        ' shifted down by dividing. For example, "B6" (182) with start 2 and length 3 gives a mask
        ' of 28, 182 And 28 is 20, and 20 divided by 4 gives 5.
        For i = intStartBit To intStartBit + intBitlen - 1
            intChangeTo = intChangeTo + 2 ^ i
        Next
        intVal = intVal And intChangeTo
        intVal = intVal / (2 ^ intStartBit)
        intHex2BinMultiBit = intVal
    End Function
    Public Function strRepeat(strChar As String, intNumber As Integer)
        Dim i As Integer
        strRepeat = ""
        ' A count of zero or less returns an empty string.
        While intNumber > 0
            strRepeat = strRepeat & strChar
            intNumber = intNumber - 1
        End While
    End Function
    Public Function strLeft(strString As String, intLength As Integer)
        Dim i As Integer
        Dim strChar As String = Nothing
        strLeft = strString
        ' A string no longer than intLength is returned unchanged. Otherwise the first intLength
        ' characters are copied one at a time.
        If Len(strString) > intLength Then
            For i = 1 To intLength
                strChar = strChar & Mid(strString, i, 1)
            Next
            strLeft = strChar
        End If
    End Function
    Public Function strRight(strString As String, intLength As Integer)
        Dim i As Integer
        Dim strChar As String = Nothing
        strRight = strString
        If Len(strString) > intLength Then
            ' Collects characters from the end backward and prepends each one. For example,
            ' "ABCDE" with 2 gives "DE".
            For i = Len(strString) To Len(strString) - intLength + 1 Step -1
                strChar = Mid(strString, i, 1) & strChar
            Next
            strRight = strChar
        End If
    End Function
    Public Sub ByteCopy(bSorce() As Byte, bDestination() As Byte)
        Dim i As Integer
        Try
            ' The destination's length sets how many bytes are copied. If the source is shorter,
            ' the exception is swallowed and the bytes copied so far are kept.
            For i = 1 To bDestination.Count
                bDestination(i - 1) = bSorce(i - 1)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False with iWeak set to -1 when the day exceeds the month's length. A month outside
    ''' 0–12 throws, because it indexes intAddDay directly.
    ''' </summary>
    Public Function blCheckDate(iYear As Integer, iMonth As Integer, iDay As Integer, ByRef iWeak As Integer) As Boolean
        Dim i As Integer
        Dim lngDay As Long
        Dim intAddDay(12) As Integer
        Dim intMaxDayinMonth As Integer

        intAddDay(0) = 0
        intAddDay(1) = 31
        intAddDay(2) = 28
        intAddDay(3) = 31
        intAddDay(4) = 30
        intAddDay(5) = 31
        intAddDay(6) = 30
        intAddDay(7) = 31
        intAddDay(8) = 31
        intAddDay(9) = 30
        intAddDay(10) = 31
        intAddDay(11) = 30
        intAddDay(12) = 31

        If (iYear Mod 4) = 0 Then intAddDay(2) = 29  'うるう年


        If iDay > intAddDay(iMonth) Then 'Invalid date
            blCheckDate = False
            iWeak = -1
            Exit Function
        End If

        ' Counts days from 2001-01-01 using an average of 1461 days per 4 years, then adds the
        ' earlier months and the day. Both 2001-01-01 and 2024-01-01 give a remainder of 1
        ' (Monday), so 0 means Sunday.
        lngDay = CInt(Int(((iYear - 2001) * 1461) / 4))
        For i = 1 To iMonth - 1
            lngDay = lngDay + intAddDay(i)
        Next
        lngDay = lngDay + iDay
        iWeak = lngDay Mod 7
        blCheckDate = True
    End Function
    ''' <summary>
    ''' Produces yyyyMMddHHmmss, for example "20240305070809" for 2024-03-05 07:08:09. If an
    ''' exception is raised, it returns fourteen zeros.
    ''' </summary>
    Public Function strTranse14DateTime(sDate As DateTime) As String
        strTranse14DateTime = Nothing
        Try
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Year, "0000")
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Month, "00")
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Day, "00")
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Hour, "00")
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Minute, "00")
            strTranse14DateTime = strTranse14DateTime & Format(sDate.Second, "00")
        Catch ex As Exception
            strTranse14DateTime = "00000000000000"
        End Try
    End Function

    Public Function dtranseFrom14DateTime(strDate As String) As DateTime
        Try
            ' Each field is read with Val, so missing text becomes 0. A resulting invalid date,
            ' such as month 0 from a short string, makes the constructor throw, and the function
            ' returns DateTime(0), which is 0001-01-01 00:00:00.
            dtranseFrom14DateTime = New DateTime(Val(Mid(strDate, 1, 4)), Val(Mid(strDate, 5, 2)), Val(Mid(strDate, 7, 2)), Val(Mid(strDate, 9, 2)), Val(Mid(strDate, 11, 2)), Val(Mid(strDate, 13, 2)))
        Catch ex As Exception
            dtranseFrom14DateTime = New DateTime(0)
        End Try
    End Function

End Module
