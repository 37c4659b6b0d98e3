''' <summary>
''' Converts between raw HID report bytes and readable text, builds outgoing reports and checks bit
''' patterns written as binary strings. GetByteToString walks a received byte array and decodes each
''' run of bytes above 31 as UTF-8. It turns every byte at or below 31 into a bracketed tag through
''' GetControlCharactor, so a reply reads like "[STX]AB[ETX]". GetWriteBuffer goes the other way: it
''' places a control byte, UTF-8 command text or raw data at the start of a zero-filled report sized
''' by SVHIDConstants.REPORT_SIZE.
''' </summary>
Public Class SVHIDCommon

    Private Const REPORT_SIZE As Integer = 64

    ''' <summary>
    ''' Get string at byte started [SOH]([STX]...
    ''' </summary>
    Public Shared Function GetByteToString(ByVal dData() As Byte) As String
        Try
            Dim resultStr As String = ""
            Dim j As Integer = 0
            Dim aryTemp() As Byte

            ' j counts the current run of bytes above 31, so when a control byte arrives at i the
            ' run occupies the j positions just before i.
            For i As Integer = 0 To dData.Length - 1
                If dData(i) <= 31 Then
                    If j > 0 Then
                        aryTemp = New Byte(j - 1) {}

                        ' Fills the run from its end. For dData {2, 65, 66, 3}, at i = 3 with j =
                        ' 2 it sets aryTemp(1) = 66 and aryTemp(0) = 65, giving "[STX]AB[ETX]".
                        For k As Integer = 0 To j - 1
                            aryTemp(j - 1 - k) = dData(i - 1 - k)
                        Next

                        ' The run is decoded as one piece, so multi-byte UTF-8 characters stay
                        ' intact, because all of their bytes are at least 128 and never split a
                        ' run.
                        resultStr += System.Text.Encoding.UTF8.GetString(aryTemp)
                    End If

                    resultStr += GetControlCharactor(dData(i))
                    j = 0
                Else
                    j += 1
                End If
            Next

            ' A text run that is not followed by a control byte is still pending after the loop,
            ' so it is flushed here from the end of the array.
            If j > 0 Then
                aryTemp = New Byte(j - 1) {}

                For k As Integer = 0 To j - 1
                    aryTemp(j - 1 - k) = dData(dData.Length - 1 - k)
                Next

                resultStr += System.Text.Encoding.UTF8.GetString(aryTemp)

            End If

            Return resultStr


        Catch ex As Exception
            ' Any failure, such as a null dData, yields an empty string rather than partial text.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' コントロールキャラクタに変換する
    ''' </summary>
    ''' <returns>Value of Control Charactor</returns>
    Public Shared Function GetControlCharactor(ByVal nCode As Integer) As String
        Dim strControl As String


        ' Codes without a defined tag fall through to Case Else. A tab (9), NUL (0) or EOF (26)
        ' therefore appears as "[9]", "[0]" or "[26]".
        Select Case nCode
            Case SVHIDConstants.CTL_SOH
                strControl = SVHIDConstants.CTL_SOH_STR
                Exit Select
            Case SVHIDConstants.CTL_STX
                strControl = SVHIDConstants.CTL_STX_STR
                Exit Select
            Case SVHIDConstants.CTL_ETX
                strControl = SVHIDConstants.CTL_ETX_STR
                Exit Select
            Case SVHIDConstants.CTL_EOT
                strControl = SVHIDConstants.CTL_EOT_STR
                Exit Select
            Case SVHIDConstants.CTL_ENQ
                strControl = SVHIDConstants.CTL_ENQ_STR
                Exit Select
            Case SVHIDConstants.CTL_ACK
                strControl = SVHIDConstants.CTL_ACK_STR
                Exit Select
            Case SVHIDConstants.CTL_LF
                strControl = SVHIDConstants.CTL_LF_STR
                Exit Select
            Case SVHIDConstants.CTL_CR
                strControl = SVHIDConstants.CTL_CR_STR
                Exit Select
            Case SVHIDConstants.CTL_NAK
                strControl = SVHIDConstants.CTL_NAK_STR
                Exit Select
            Case SVHIDConstants.CTL_SYN
                strControl = SVHIDConstants.CTL_SYN_STR
                Exit Select
            Case SVHIDConstants.CTL_ETB
                strControl = SVHIDConstants.CTL_ETB_STR
                Exit Select
            Case SVHIDConstants.CTL_CAN
                strControl = SVHIDConstants.CTL_CAN_STR
                Exit Select
            Case Else
                strControl = "[" & CStr(nCode) & "]"
                Exit Select
        End Select


        Return strControl

    End Function

    ''' <summary>
    ''' Build write buffer for a command
    ''' </summary>
    ''' <param name="strCmd">Command string</param>
    ''' <param name="bData">Data bytes</param>
    ''' <returns>Buffer of report size</returns>
    Public Shared Function GetWriteBuffer(ByVal strCmd As String, ByVal bData() As Byte) As Byte()
        ' VB sizes the array as upper bound REPORT_SIZE - 1, so it holds 64 bytes, all zero, and
        ' any unused tail is zero padding.
        Dim bBuffer(SVHIDConstants.REPORT_SIZE - 1) As Byte
        Dim nDataLength As Integer

        ' With no data the length stays 0 and the data copy below does nothing.
        If Not IsNothing(bData) Then
            nDataLength = bData.Length
        End If

        ' Only the exact strings "[EOT]" and "[ENQ]" become single control bytes. Any other text,
        ' including other tags, is sent as its UTF-8 bytes, which must fit within REPORT_SIZE
        ' bytes or the copy throws.
        Select Case strCmd
            Case SVHIDConstants.CTL_EOT_STR
                bBuffer(0) = SVHIDConstants.CTL_EOT
            Case SVHIDConstants.CTL_ENQ_STR
                bBuffer(0) = SVHIDConstants.CTL_ENQ
            Case Else
                Dim bCmd() As Byte = System.Text.Encoding.UTF8.GetBytes(strCmd)

                For i As Integer = 0 To bCmd.Length - 1
                    bBuffer(i) = bCmd(i)
                Next
        End Select

        ' The data fills a report that has no command text (SendBinary). Callers of a command
        ' pass the command's own bytes as data, so they are not appended a second time.
        If strCmd = "" Then
            ' Data longer than REPORT_SIZE bytes would index past the buffer, so callers must keep
            ' it within one report.
            For i As Integer = 0 To nDataLength - 1
                bBuffer(i) = bData(i)
            Next
        End If

        Return bBuffer
    End Function

    ''' <summary>
    ''' BitOperation
    ''' </summary>
    ''' <param name="prmTargetBit">Input bit array</param>
    ''' <param name="prmBit">bit array compare with target value</param>
    ''' <returns>True if match</returns>
    Public Shared Function BitOperation(ByVal prmTargetBit As String, ByVal prmBit As String) As Boolean
        Dim rtnCheck As Boolean = False

        ' Both strings are parsed as base-2 numbers, ANDed, then reformatted and left-padded to
        ' the target's length before comparing as text. Target "1011" with mask "0011" gives 11
        ' And 3 = 3, formatted "11" and padded to "0011", so it matches. The mask "11" gives
        ' "0011" ≠ "11", so prmBit must be written at the target's length, and non-binary text
        ' throws FormatException.
        If Convert.ToString(Convert.ToInt32(prmTargetBit, 2) And Convert.ToInt32(prmBit, 2), 2).PadLeft(prmTargetBit.Length, "0"c) = prmBit Then
            rtnCheck = True
        End If

        Return rtnCheck
    End Function

    ''' <summary>
    ''' Change true/false to 1/0
    ''' </summary>
    ''' <param name="prmBln">True/False value</param>
    ''' <returns>Return 1 or 0 value</returns>
    Public Shared Function BlntoValue(ByVal prmBln As Boolean) As String
        ' Yields a single binary digit, the same characters BitOperation parses.
        If prmBln Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

End Class
