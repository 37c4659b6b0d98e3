Imports LogLib
Imports POCTMng.Common

Public Class BGQCConverter

Private Const CLASS_NAME As String = "BGQCConverter"
''' <summary>
''' Shared across all instances. Each list conversion resets it at the start, so it reflects
''' only the most recent conversion.
''' </summary>
Public Shared LastQcMeasSeq As String
Private POCTCom As POCTCommon = New POCTCommon
Private Const GLUCOSE_HI_VAL As Integer = 800               ''# Glucose value. Equivalent to Hi.
Private Const GLUCOSE_LO_VAL As Integer = 10                ''# Glucose value. Equivalent to Lo.

#Region "Public Methods"
    Public Function ConvertRfidQCList(prmDatText As List(Of String())) As POCTQCDao.BGQCUnit

        Dim res As New POCTQCDao.BGQCUnit
        LastQcMeasSeq = String.Empty

        ''# Set header data
        With res
            .SirialNo = TrimQuotes(prmDatText(0)(1))
            .SoftVer = TrimQuotes(prmDatText(0)(0))
        End With

        ''# Convert the data lines.
        Dim wDataLine As POCTQCDao.BGQCUnit.BGQCDetail
        If prmDatText.Count >= 2 Then
            For i As Integer = 1 To prmDatText.Count - 1 Step 1
                wDataLine = ConvertRfidDetail(prmDatText(i), i)
                If wDataLine Is Nothing Then
                    Continue For
                End If
                res.DataList.Add(wDataLine)
            Next
        End If

        Return res

    End Function


    ''' <summary>
    ''' Convert the user IDs of the retrieved QC data.
    ''' </summary>
    ''' <param name="BGQCDetailList"></param>
    ''' <remarks></remarks>
    Public Sub ConvertQCDataListWithDB(BGQCDetailList As POCTQCDao.BGQCUnit)

        Try
            ''# Convert user ID.
            If BGQCDetailList.DataList.Count >= 1 Then
                For i As Integer = 0 To BGQCDetailList.DataList.Count - 1 Step 1

                    With BGQCDetailList.DataList(i)
                        ' Converts in place. If an exception occurs partway through, the IDs
                        ' already converted stay converted when the error is rethrown.
                        .CalcUserId = POCTCom.getConvMeasIdDigit(.CalcUserId)
                    End With
                Next
            End If
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID._001, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "")
            MSGB.OpenMessageForm("Unable to convert QC data to DB." & vbCrLf & ex.Message)
            Throw

        End Try
    End Sub
    Private Function TrimQuotes(prmstring As String) As String
        Dim NewString As String = ""
        ' Only collapses each doubled quote into one, so a""b becomes a"b. Quotes at either
        ' end are not removed.
        NewString = prmstring.Replace("""""", """")
        Return NewString
    End Function
#End Region

#Region "Private Methods"

    Public Function ConvertDataList(prmDatText As List(Of String)) As POCTQCDao.BGQCUnit

        Dim res As New POCTQCDao.BGQCUnit
        LastQcMeasSeq = String.Empty
        ''# Set header data
        With res
            ' Header layout: product code in characters 0 to 6, a 20-character serial field at
            ' 7 to 26, and the version at 27 to 30. The header line must be at least 31
            ' characters long.
            .ProductCode = prmDatText(0).Substring(0, 7)
            .SirialNo = prmDatText(0).Substring(7, 20)
            ' Keeps only the last 12 characters of the 20-character serial field.
            .SirialNo = .SirialNo.Substring(.SirialNo.Length - 12)
            .SoftVer = prmDatText(0).Substring(27, 4)
        End With
        ''# Convert the data lines.
        Dim wDataLine As POCTQCDao.BGQCUnit.BGQCDetail
        If prmDatText.Count >= 2 Then
            For i As Integer = 1 To prmDatText.Count - 1 Step 1
                wDataLine = ConvertDetail(prmDatText(i), i)
                If wDataLine Is Nothing Then
                    Continue For
                End If
                res.DataList.Add(wDataLine)
            Next
        End If

        Return res

    End Function

#Region "Converting Methods for RFID"
    ''' <summary>
    ''' Convert to data objects (1 line).
    ''' </summary>
    ''' <param name="targetRow">Data string (POSTDAT)</param>
    ''' <returns>QC data class for detail lines.</returns>
    ''' <remarks></remarks>
    Private Function ConvertRfidDetail(targetRow As String(), prmRowNo As Integer) As POCTQCDao.BGQCUnit.BGQCDetail
        Dim res As New POCTQCDao.BGQCUnit.BGQCDetail
        ' Updated before each field so that the catch block names the field that failed.
        Dim dataName As String = ""
        Try
            With res
                ''# Retrieving the glucose level.
                dataName = "Measurement data"
                .GlucoseValue = targetRow(0)
                ''# Retrieving the measurement timing (date).
                dataName = "Measurement date"

                Try
                    ' Same as in the fixed-width path. A bad date drops the row without any
                    ' log or message, while every other field failure rethrows.
                    .CalcDateValue = CDate(Common.Text.GetDateByDigit8("20" & targetRow(1).Substring(0, 6)))
                Catch ex As Exception
                    Return Nothing
                End Try

                ''# Retrieving the measurement timing (time).
                dataName = "Measurement time"
                .CalcTimeValue = targetRow(1).Substring(6)
                ''# The control flag. 0: measurement data. 1: control data
                dataName = "Control flag"
                .ControlMark = targetRow(8)
                ''# The delete flag. 0: normal. 1: deleted.
                dataName = "Delete flag"
                .DeleteMark = targetRow(9)
                ''# The temperature warning. 0: normal. 1: out of the requirements.
                dataName = "Temperature warning"
                .TempErrMark = targetRow(10)
                ''# The control type. 1:control 1. 2: control 2. 3: control3. Others: case missed
                dataName = "Control type"
                .ControlType = targetRow(11)
                ''# The result of quality control. 0: success. 1: failure.
                dataName = "Good/NG"
                .QCPass = targetRow(12)
                ''# The HiLo alert. 0: normal. 1: HI. 2: LOW
                dataName = "Hi/Lo"
                .HiLo = targetRow(13)
                ''# Replace glucose data if HI or LO.
                If .HiLo = "1" Then
                    .GlucoseValue = CStr(GLUCOSE_HI_VAL)
                End If
                If .HiLo = "2" Then
                    .GlucoseValue = CStr(GLUCOSE_LO_VAL)
                End If
                ''# Update history
                dataName = "Update history"
                .UpdDiv = targetRow(14)
                ''# ID setting (Control)
                dataName = "ID setting (control)"
                .CntrolIdReadSetting = targetRow(15)
                ''# ID setting (HCP)
                dataName = "ID setting (HCP)"
                .CalcIdReadSetting = targetRow(16)
                ''# ID setting (Sensor)
                dataName = "ID setting (sensor)"
                .SenserReadSetting = targetRow(17)
                ''# Control ID is not imported.
                dataName = "Control ID is not imported"
                .ControReadFlg = targetRow(18)
                ''# Sensor ID is not imported.
                dataName = "Sensor ID is not imported"
                .SenserIdReadFlg = targetRow(19)
                ''# User ID is not read.
                dataName = "User ID is not read"
                .CalcIdReadFlg = targetRow(20)
                ''# The measurement No.
                dataName = "Measurement No"
                .CalcNo = targetRow(21)
                ''# The upper limit of the control range.
                dataName = "Control range upper limit"
                .RangeUpper = targetRow(22)
                ''# The lower limit of the control range.
                dataName = "Control range lower limit"
                .RangeLower = targetRow(23)
                ''# The measurement sequence number.
                dataName = "Measurement sequence number"
                ' Each RFID row needs at least 27 fields. Values are copied as strings, with
                ' no bit decoding.
                .CalcSeqNo = targetRow(26)

                '' The user ID.
                dataName = "User ID"
                Dim userIdLen As Integer = Integer.Parse(targetRow(2))
                ' The length comes from field 2 and must not exceed the length of field 3.
                ' Otherwise Substring throws and the row is reported as "User ID".
                .CalcUserId = targetRow(3).Substring(0, userIdLen)
                '' The lot No. for the control solution equivalent to the measurement data.(Lnsm)
                dataName = "Lot No.(control)"
                Dim CntrolIdLen As Integer = Integer.Parse(targetRow(4))
                .ControlLotNo = targetRow(5).Substring(0, CntrolIdLen)
                ''# The lot No. for the sensor equivalent to the measurement data.(Lnsm)
                dataName = "Lot No.(sensor)"
                Dim senserlotLen As Integer = Integer.Parse(targetRow(6))
                .SenserLotNo = targetRow(7).Substring(0, senserlotLen)
                ''# The expiration date of control solution(NENGETU).
                dataName = "Expiration date(control)"
                .ExproationConNengetu = targetRow(24)
                ''# The expiration date of sensor(NENGETU).
                dataName = "Expiration date(sensor)"
                .ExproationLotNengetu = targetRow(25)

                ' Records the sequence number of the last row converted. Rows skipped for a
                ' bad date do not update it, and it stays empty if no row converts.
                LastQcMeasSeq = .CalcSeqNo

            End With

            Return res

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID._001, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "Unable to convert QC data on the " & prmRowNo & "th line from RFID.Item:" & dataName)
            MSGB.OpenMessageForm("Unable to convert QC data on the " & prmRowNo & "th line from RFID." & vbCrLf & "Item:" & dataName & vbCrLf & ex.Message)
            ' The error is shown and then rethrown. One bad row aborts the whole list, and the
            ' rows converted before it are discarded with the result.
            Throw
        End Try

    End Function
#End Region

#Region "Converting Methods for HID"
    ''' <summary>
    ''' Convert to data objects (1 line).
    ''' </summary>
    ''' <param name="targetRow">Data string (POSTDAT)</param>
    ''' <returns>QC data class for detail lines.</returns>
    ''' <remarks></remarks>
    Private Function ConvertDetail(targetRow As String, prmRowNo As Integer) As POCTQCDao.BGQCUnit.BGQCDetail
        Dim res As New POCTQCDao.BGQCUnit.BGQCDetail
        Dim dataName As String = ""
        Try
            With res
                ''# Retrieving the glucose level.
                dataName = "Measurement data"
                .GlucoseValue = targetRow.Substring(0, 4)
                ''# Retrieving the measurement timing (date).
                dataName = "Measurement date"               ''# Error log message.

                Try
                    ' Two digits of "20" are prefixed to the six-digit date to make an
                    ' eight-digit date. If parsing fails, the row is returned as Nothing and
                    ' the caller silently skips it, without the log and message that other
                    ' fields get.
                    .CalcDateValue = CDate(Common.Text.GetDateByDigit8("20" & targetRow.Substring(4, 6)))
                Catch ex As Exception
                    Return Nothing
                End Try

                ''# Retrieving the measurement timing (time).
                dataName = "Measurement time"               ''# Error log message.
                .CalcTimeValue = targetRow.Substring(10, 6)

                ''# Here, the flag A should be separated in bit to be analyzed into the necessary information.
                dataName = "Flag A"                         ''# Error log message.
                Dim Tmpstr As String = targetRow.Substring(16, 2)
                ' Each flag is two hex digits turned into an eight-character binary string,
                ' padded on the left. Character 0 is the most significant bit. For example,
                ' "1A" is 26, which is "11010", padded to "00011010". A non-hex pair throws
                ' here and is reported under this flag's name.
                Dim Bstr As String = Right("00000000" & Convert.ToString(Convert.ToInt32(Tmpstr, 16), 2), 8)
                ''# The control flag. 0: measurement data. 1: control data
                .ControlMark = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr.Substring(4), "0001"))
                ''# The delete flag. 0: normal. 1: deleted.
                .DeleteMark = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr.Substring(4), "0010"))
                ''# The temperature warning. 0: normal. 1: out of the requirements.
                .TempErrMark = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr.Substring(4), "0100"))
                ''# The control type. 1:control 1. 2: control 2. 3: control3. Others: case missed
                .ControlType = Me.GetControlType(Bstr)
                ''# The result of quality control. 0: success. 1: failure.
                Dim wQCpass As String = Bstr.Substring(2, 1)
                .QCPass = wQCpass
                ''# The HiLo alert. 0: normal. 1: HI. 2: LOW
                .HiLo = Me.GetHilo(Bstr)
                ''# Replace glucose data if HI or LO.
                If .HiLo = "1" Then
                    .GlucoseValue = CStr(GLUCOSE_HI_VAL)
                End If
                If .HiLo = "2" Then
                    .GlucoseValue = CStr(GLUCOSE_LO_VAL)
                End If

                ''# And here, the flag B should be separated in bit to be analyzed.
                dataName = "Flag B"                         ''# Error log message.
                Dim Tmpstr2 As String = targetRow.Substring(18, 2)
                Dim Bstr2 As String = Right("00000000" & Convert.ToString(Convert.ToInt32(Tmpstr2, 16), 2), 8)
                ''# Update history
                .UpdDiv = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr2.Substring(4), "0001"))
                ''# ID setting (Control)
                .CntrolIdReadSetting = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr2.Substring(0, 4), "0010"))
                ''# ID setting (HCP)
                .CalcIdReadSetting = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr2.Substring(0, 4), "0100"))
                ''# ID setting (Sensor)
                .SenserReadSetting = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr2.Substring(0, 4), "1000"))

                ''# And here, the flag c should be separated in bit to be analyzed.
                dataName = "Flag C"                         ''# Error log message.
                Dim Tmpstr3 As String = targetRow.Substring(20, 2)
                Dim Bstr3 As String = Right("00000000" & Convert.ToString(Convert.ToInt32(Tmpstr3, 16), 2), 8)
                ''# Control ID is not imported.
                .ControReadFlg = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr3.Substring(4), "0001"))
                ''# Control expiration date is not imported.
                .ControlExproationReadFlg = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr3.Substring(4), "0010"))
                ''# Sensor ID is not imported.
                .SenserIdReadFlg = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr3.Substring(4), "0100"))
                ''# Sensor expiration date is not imported.
                .SenserExproationReadFlg = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr3.Substring(4), "1000"))
                ''# User ID is not read.
                .CalcIdReadFlg = Common.Text.BooleanToValue(Common.MathCalc.BitCalculate(Bstr3.Substring(0, 4), "0001"))

                ''# The measurement No.
                dataName = "Measurement No"                 ''# Error log message.
                .CalcNo = targetRow.Substring(22, 5)
                ''# The upper limit of the control range.
                dataName = "Control range upper limit"      ''# Error log message.
                .RangeUpper = targetRow.Substring(27, 4)
                ''# The lower limit of the control range.
                dataName = "Control range lower limit"      ''# Error log message.
                ' The lower limit is 3 characters wide and the upper limit is 4.
                .RangeLower = targetRow.Substring(31, 3)
                ''# The measurement sequence number.
                dataName = "Measurement sequence number"    ''# Error log message.
                .CalcSeqNo = targetRow.Substring(34, 5)


                '' The user ID.
                dataName = "User ID"                        ''# Error log message.
                Dim userIdLen As Integer = Integer.Parse(targetRow.Substring(39, 2))
                ' The user ID occupies a fixed 15-character slot. The two-digit length prefix
                ' must be between 0 and 15, or Substring throws and the whole conversion is
                ' aborted.
                .CalcUserId = targetRow.Substring(41, 15).Substring(0, userIdLen)
                '' The lot No. for the control solution equivalent to the measurement data.(Lnsm)
                dataName = "Lot No.(control)"               ''# Error log message.
                Dim CntrolIdLen As Integer = Integer.Parse(targetRow.Substring(56, 2))
                ' Lot number slots are 7 characters wide, so the length prefix must be between
                ' 0 and 7.
                .ControlLotNo = targetRow.Substring(58, 7).Substring(0, CntrolIdLen)
                ''# The lot No. for the sensor equivalent to the measurement data.(Lnsm)
                dataName = "Lot No.(sensor)"                ''# Error log message.
                Dim senserlotLen As Integer = Integer.Parse(targetRow.Substring(65, 2))
                .SenserLotNo = targetRow.Substring(67, 7).Substring(0, senserlotLen)
                ''# The expiration date of control solution(NENGETU).
                dataName = "Expiration date(control)"       ''# Error log message.
                .ExproationConNengetu = targetRow.Substring(74, 4)
                ''# The expiration date of sensor(NENGETU).
                dataName = "Expiration date (sensor)"       ''# Error log message.
                ' A detail line must be at least 82 characters long. A shorter line throws on
                ' the first field that does not fit.
                .ExproationLotNengetu = targetRow.Substring(78, 4)

                LastQcMeasSeq = .CalcSeqNo

            End With
            Return res

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID._001, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex, "Unable to convert QC data on the " & prmRowNo & "th line from HID. Item:" & dataName)
            MSGB.OpenMessageForm("Unable to convert QC data on the " & prmRowNo & "th line from HID." & vbCrLf & "Item:" & dataName & vbCrLf & ex.Message)
            Throw
        End Try

    End Function
#End Region

#Region "Private Mthods Common"
    ' Determines the control type from bits 3 and 4 of flag A.
    ' bit3 = 0, bit4 = 1 : control 1
    ' bit3 = 1, bit4 = 0 : control 2
    ' bit3 = 1, bit4 = 1 : control 3
    ' otherwise          : 0
    Private Function GetControlType(ByVal BitA As String) As String
        Dim ControlType As String = "0"
        Dim Bits As String

        Bits = BitA.Substring(3, 1)
        Dim Bit1 As String = BitA.Substring(4, 1)

        If Bits = "1" And Bit1 = "1" Then

            ControlType = "3"

        End If
        If Bits = "1" And Bit1 = "0" Then

            ControlType = "2"

        End If
        If Bits = "0" And Bit1 = "1" Then

            ControlType = "1"

        End If

        Return ControlType

    End Function

    Private Function GetHilo(ByVal BitA As String) As String
        Dim HiLo As String = "0"
        ' Character 0 means LO and character 1 means HI. If both are set, HI wins because it
        ' is checked second.
        If BitA.Substring(0, 1) = "1" Then

            HiLo = "2"
        End If

        If BitA.Substring(1, 1) = "1" Then

            HiLo = "1"
        End If

        Return HiLo
    End Function

#End Region 'Private Method Common

#End Region

End Class
