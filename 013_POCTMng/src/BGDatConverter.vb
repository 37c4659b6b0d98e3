' Turns blood glucose measurements into a POCTDataDao.BGDataUnit, which holds header fields plus a
' DataList of BGDataDetail rows. The data comes from fixed-width HID text lines, from RFID rows
' already split into string arrays, or from unregistered database records, and each source has a
' plain and an order-number variant. The public list converters read the header from the first row
' and pass each later row to a private detail converter. That converter slices the fields and
' decodes the hex flag bytes through the Get* helpers, and a row whose date cannot be parsed is
' dropped. The ...WithDB subs run afterwards on a parsed unit: they convert IDs and auth codes,
' remove rows that POCTCommon reports as existing, resolve names and time zones, and set alert and
' edit flags, while the DB converters do the same enrichment inline. The shared LastMeasSeq is
' cleared by each list converter and then set by each file row that converts.
Imports POCTMng.POCTDataDao
Imports System.Windows

Public Class BGDatConverter

    ''' <summary>
    ''' Instance POCTCommon helper used by the ...WithDB subs for ID conversion, name lookups,
    ''' duplicate checks and alerts; the two DB list converters create their own local instance
    ''' instead.
    ''' </summary>
    Dim POCTCom As New POCTCommon

    ''' <summary>
    ''' Source name written to LogWriter.WriteActionLog in the catch blocks of this class.
    ''' </summary>
    Private Const CLASS_NAME As String = "BGDatConverter"
    ''' <summary>
    ''' Shared by all instances. Each list converter clears it first, and each HID or RFID detail
    ''' converter overwrites it with its row's CalcSeqNo once that row has converted, so after a
    ''' file conversion it holds the sequence number of the last row kept. The DB converters clear
    ''' it and never set it, so it stays empty after them.
    ''' </summary>
    Public Shared LastMeasSeq As String

    ''' <summary>
    ''' Column positions inside one RFID detail row (a String array); the RFID detail converters
    ''' index targetRow with these values. Positions 13, 14 and 16 have no member and are never
    ''' read.
    ''' </summary>
    Private Enum numRfidDetail
        GlucoseValue = 0        '血糖値
        CalcDateTimeValue = 1   '測定日時
        MarkControl = 2         '測定マーク(Control)
        MarkDelete = 3          '測定マーク(Delete)
        MarkTmpErr = 4          '測定マーク(温度警告)
        ValueDiv = 5            '高値・低値
        HiLoDiv = 6             'Hi/Lo
        TimeZone = 7            'タイムゾーン
        MngIdReadSetting = 8    '患者・オーダーID設定
        CalcIdReadSetting = 9   '実施者ID設定
        SenserNoReadSetting = 10 'センサー番号設定
        CauseId = 11            '原因入力フラグ
        UserUpdte = 12         'ユーザーアップデート
        OrderUnreadFlg = 15     'オーダーナンバー未読み取りフラグ
        CalcNo = 17             '測定No
        CIdLength = 18          '実施者ID 入力桁数
        CalcUserId = 19         '実施者ID
        PIdLength = 20          '患者ID  入力桁数
        PatientId = 21          '患者ID
        OIdLength = 22          'オーダーNo 入力桁数
        OrderNo = 23            'オーダーNo
        lIdLength = 24          'Lot No. 入力桁数
        LotNo = 25              'Lot No.
        ExproationNengetu = 26  '有効期限
        CalcSeqNo = 27          '測定SEQ
        MeasUserAuth = 28       '測定者の認証
        PatientAuth = 29       '患者の認証
    End Enum

    ''' <summary>
    ''' Glucose values written in place of the reading when the Hi/Lo result is H or L. The 600
    ''' value is used only by the non-order HID and RFID converters when the serial number trims to
    ''' seven characters; the order converters use 800 for every H reading.
    ''' </summary>
    Private Const GLUCOSE_HI_VAL_BY_SERIAL As Integer = 600
    Private Const GLUCOSE_HI_VAL As Integer = 800
    Private Const GLUCOSE_LO_VAL As Integer = 10

    ''' <summary>
    ''' データリスト変換（DB）
    ''' </summary>
    ''' <param name="UnRegistData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertDBDataList(ByVal UnRegistData As List(Of Common.DataPoctUnRegistDao.Record)) As POCTDataDao.BGDataUnit

        ' Builds a BGDataUnit from unregistered database records and enriches each row in place,
        ' unlike the file paths where enrichment is a separate ...WithDB step. SerialNo, SoftVer
        ' and ProductCode on the header are overwritten by every record, so they end up holding
        ' the last record's values. An empty input returns a unit with default header fields and
        ' an empty DataList.
        Dim BGData As New POCTDataDao.BGDataUnit
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail
        Dim comCIP01 As New POCTCommon

        '最終測定SEQ
        LastMeasSeq = String.Empty

        With BGData
            For iCnt = 0 To UnRegistData.Count - 1
                With UnRegistData.Item(iCnt)
                    BGDataList = New POCTDataDao.BGDataUnit.BGDataDetail
                    BGData.SerialNo = .SerialNo
                    BGData.SoftVer = .SoftVer
                    BGData.ProductCode = .ProductCd
                    BGData.IsUnregist = True
                    ' ConvertDBDataDetail only copies columns; the block below then converts the
                    ' ID digits, resolves names and time zone, and sets the edit, alert and delete
                    ' flags on that one row.
                    BGDataList = ConvertDBDataDetail(UnRegistData(iCnt))
                    With BGDataList

                        '患者ID
                        .PatientId = comCIP01.getConvPatientIdDigit(.PatientId)
                        '実施者ID
                        .CalcUserId = comCIP01.getConvMeasIdDigit(.CalcUserId)

                        '患者名取得
                        .PatientName = comCIP01.GetPatientNameStatusUpd(.PatientId, .PatientAuthType, False)
                        '実施者名取得
                        .MeasUserName = comCIP01.GetUserNameStatusUpd(.CalcUserId, .MeasUserAuthType, False)

                        'タイムゾーン
                        If .TimeZone = "" Or .TimeZone = "0" Then
                            ' An empty or "0" time zone code both map to ID 0, whose display name
                            ' comes from the Tz0Name application resource rather than from the
                            ' time zone table.
                            .TimeZoneId = 0
                            .TimeZoneName = My.Application.Resources("Tz0Name")
                        Else
                            ' Any other code is assigned straight to TimeZoneId, and the short
                            ' name is then looked up by that ID through DataTimeZoneDao.
                            .TimeZoneId = .TimeZone
                            .TimeZoneName = Common.DataTimeZoneDao.GetTimezoneShortNameByID(.TimeZoneId)
                        End If

                        '編集ボタン活性フラグ
                        .EditBtnType = comCIP01.GetEditBtnType(.PatientAuthType, .MeasUserAuthType)
                        '未読み取り文字列取得
                        .PatientId = comCIP01.GetNoreadIdText(.PatientId, .PatientId.Length)
                        ' Both IDs are replaced with GetNoreadIdText's result only after the name
                        ' lookups and GetEditBtnType above have used the digit-converted IDs;
                        ' moving these two lines earlier would feed that returned text to the
                        ' lookups instead.
                        .CalcUserId = comCIP01.GetNoreadIdText(.CalcUserId, .CalcUserId.Length)

                        '高値
                        comCIP01.SetAlertHighValueOver(BGDataList)

                        '低値
                        comCIP01.SetAlertLowValueUnder(BGDataList)

                        '測定データ削除可否設定
                        comCIP01.SetIsDeleteEnabled(BGDataList)
                    End With
                    ' The per-row checks run before the row is appended, and
                    ' SetAlertSameMeasDatetime runs after the loop so that it compares the
                    ' complete list.
                    BGData.DataList.Add(BGDataList)
                End With
            Next

            '同一測定日時
            comCIP01.SetAlertSameMeasDatetime(BGData)

        End With

        Return BGData
    End Function

    ''' <summary>
    ''' データリスト変換（データ行）
    ''' </summary>
    ''' <param name="UnRegistData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertDBDataDetail(ByVal UnRegistData As Common.DataPoctUnRegistDao.Record) As POCTDataDao.BGDataUnit.BGDataDetail


        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail

        ' Copies one database record into a new BGDataDetail with no lookups or flag decoding;
        ' ConvertDBDataDetailOrder reuses it and only adds the order number. SerialNo and
        ' ProductCd are carried on the row as well as on the unit header.
        With UnRegistData


            BGDataList.SerialNo = .SerialNo
            BGDataList.ProductCd = .ProductCd

            '患者ID
            BGDataList.PatientId = .PatientId
            '実施者ID
            BGDataList.CalcUserId = .MeasUserid
            '測定日時
            BGDataList.CalcDateValue = Common.Text.GetDateByDigit8(.MeasDay)
            '測定時刻（時分）
            BGDataList.CalcTimeValue = .MeasTime
            '測定時刻（時分秒）
            BGDataList.CalcTimeSecValue = .MeasTime & "00"
            '測定SEQ
            BGDataList.CalcSeqNo = .MeasSeq
            '血糖値
            BGDataList.GlucoseValue = .Glucose
            'Hi/Lo
            BGDataList.HiLoDiv = .HlFlg
            '測定マーク
            BGDataList.Mark = .Mark
            'タイムゾーン
            BGDataList.TimeZone = .MeasTz
            '原因入力フラグ
            BGDataList.CauseId = .CauseFlg
            'Lot No.
            BGDataList.LotNo = .SensorLotno
            '患者の認証
            BGDataList.PatientAuthType = .PatientIdStatus
            '測定者の認証
            BGDataList.MeasUserAuthType = .MeasUseridStatus
            '登録日時
            BGDataList.RegistDateTime = Mid(.RegistDatetime, 1, 4) & "/" & _
                                        Mid(.RegistDatetime, 5, 2) & "/" & _
                                        Mid(.RegistDatetime, 7, 2) & " " & _
                                        Mid(.RegistDatetime, 9, 2) & ":" & _
                                        Mid(.RegistDatetime, 11, 2) & ":" & _
                                        Mid(.RegistDatetime, 13, 2)
        End With

        ' MeasTime holds only hours and minutes, so "00" is appended to form CalcTimeSecValue.
        ' RegistDatetime is read as 14 digits YYYYMMDDhhmmss and re-punctuated with Mid into
        ' YYYY/MM/DD hh:mm:ss. Mid returns an empty piece instead of throwing when the text is
        ' shorter, so a short value yields partly empty separators.
        Return BGDataList

    End Function

    ''' <summary>
    ''' データリスト変換(RFID用)
    ''' </summary>
    ''' <param name="prmDatText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertRfidDataList(ByVal prmDatText As List(Of String())) As POCTDataDao.BGDataUnit

        '内部変数定義
        Dim BGData As New POCTDataDao.BGDataUnit
        ' Builds a BGDataUnit from RFID rows already split into fields. Row 0 is the header: field
        ' 0 is the software version, field 1 the serial number and field 2 ByotoAuth, each passed
        ' through TrimQuotes. ProductCode is not set on this path, and an empty list throws at
        ' prmDatText(0) with no handler here.
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail
        Dim firstRow As String()   '先頭データ
        Dim isSerial7 As Boolean
        '最終測定SEQ
        LastMeasSeq = String.Empty

        With BGData

            firstRow = prmDatText(0)
            .SerialNo = TrimQuotes(firstRow(1))
            .SoftVer = TrimQuotes(firstRow(0))
            .ByotoAuth = TrimQuotes(firstRow(2))
            isSerial7 = False
            ' isSerial7 is passed to every detail row. With a serial that trims to seven
            ' characters, an H reading becomes 600 instead of 800, and the cause code is kept as
            ' read instead of being remapped.
            If Trim(.SerialNo).Length = 7 Then
                isSerial7 = True
            End If


            ' Rows 1 onward are measurements, and iCnt goes along as the row number shown in error
            ' messages. A row whose date cannot be parsed comes back as Nothing and is skipped,
            ' while any other row error is rethrown by the detail converter and ends the whole
            ' conversion.
            If prmDatText.Count >= 2 Then
                For iCnt = 1 To prmDatText.Count - 1

                    BGDataList = ConvertRfidDetail(prmDatText(iCnt), iCnt, isSerial7)
                    If Not BGDataList Is Nothing Then
                        .DataList.Add(BGDataList)
                    End If

                Next
            End If
        End With

        Return BGData

    End Function
    ''' <summary>
    ''' ダブルクォートを削除
    ''' </summary>
    ''' <param name="prmstring"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TrimQuotes(ByVal prmstring As String) As String
        ' Collapses each pair of consecutive double quotes into a single quote, so the text
        ' ""ABC"" becomes "ABC". Lone quotes are left in place. Calling it on Nothing throws
        ' NullReferenceException.
        Dim res As String
        res = ""
        res = prmstring.Replace("""""", """")
        Return res
    End Function

    ''' <summary>
    ''' データリスト変換
    ''' </summary>
    ''' <param name="prmDatText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertDataList(ByVal prmDatText As List(Of String)) As POCTDataDao.BGDataUnit

        '内部変数定義
        Dim BGData As New POCTDataDao.BGDataUnit
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail

        '最終測定SEQ
        LastMeasSeq = String.Empty

        Dim isSerial7 As Boolean
        With BGData
            .ProductCode = prmDatText(0).Substring(0, 7)
            .SerialNo = prmDatText(0).Substring(7, 20)
            ' Keeping the last 12 characters leaves SerialNo exactly 12 characters long, so the
            ' seven-character test below passes only when Trim removes padding spaces, e.g. five
            ' spaces followed by a seven-character serial.
            .SerialNo = .SerialNo.Substring(.SerialNo.Length - 12)

            .SoftVer = prmDatText(0).Substring(27, 4)
            .ByotoAuth = prmDatText(0).Substring(31, 1)
            isSerial7 = False
            If Trim(.SerialNo).Length = 7 Then
                isSerial7 = True
            End If
            ' Same row loop as ConvertRfidDataList. Rows with an unparsable date are dropped, and
            ' isSerial7 becomes ConvertDetail's isConvHlValue, which selects the 600 substitute
            ' for H readings.
            If prmDatText.Count >= 2 Then
                For iCnt = 1 To prmDatText.Count - 1

                    BGDataList = ConvertDetail(prmDatText(iCnt), iCnt, isSerial7)
                    If Not BGDataList Is Nothing Then
                        .DataList.Add(BGDataList)
                    End If

                Next
            End If
        End With

        Return BGData

    End Function


    ''' <summary>
    ''' データリスト変換(DB+補正)
    ''' </summary>
    ''' <param name="BGDataDetailList"></param>
    ''' <remarks></remarks>
    Public Sub ConvertDataListWithDB(ByRef BGDataDetailList As POCTDataDao.BGDataUnit)

        '内部変数定義
        Dim index As Integer
        ' Post-processes a unit parsed from a file. It converts the auth codes and ID digits,
        ' removes rows that POCTCommon reports as existing, resolves time zone and names, and sets
        ' the alerts. Rows are deleted from the list during the loop, so rowNo tracks the current
        ' list position separately from the For counter.
        Dim maxRowNo As Integer
        Dim rowNo As Integer

        Try
            ' maxRowNo starts as the last valid index and drops by one on each removal, so the
            ' exit test after the increment stops the loop once all remaining rows are processed.
            maxRowNo = BGDataDetailList.DataList.Count - 1
            rowNo = 0
            ' Trace with 3 rows where row 0 is removed: maxRowNo drops to 1 and rowNo stays 0. The
            ' next pass handles the former row 1 at index 0, then index 1, after which rowNo 2 > 1
            ' exits. If every row is removed, the For limit (evaluated once) runs out and DataList
            ' ends empty.
            If BGDataDetailList.DataList.Count >= 1 Then
                '健診データの件数分処理を行う
                For index = 0 To maxRowNo
                    ' The auth types are converted first because the name lookups and
                    ' GetEditBtnType below are passed PatientAuthType and MeasUserAuthType.
                    With BGDataDetailList.DataList(rowNo)

                        '測定者の認証
                        .MeasUserAuthType = Common.Text.GetAuthType(.MeasUserAuth)

                        '患者の認証
                        .PatientAuthType = Common.Text.GetAuthType(.PatientAuth)


                        '患者ID
                        .PatientId = POCTCom.getConvPatientIdDigit(.PatientId)
                        '測定者ID
                        .CalcUserId = POCTCom.getConvMeasIdDigit(.CalcUserId)

                        '測定結果によるデータの削除
                        If POCTCom.IsExistsKeyDataHinkai(BGDataDetailList.SerialNo, .CalcDateValue, .CalcTimeValue, .CalcSeqNo, .GlucoseValue) Then
                            ' A matching measurement is updated with this row's cause and lot
                            ' number. The row is then dropped from the list unless IsAllDownLoad2
                            ' returns True, in which case it goes on through the rest of the
                            ' processing.
                            POCTCom.UpdateKeyDataHinkai(BGDataDetailList.SerialNo, .CalcDateValue, .CalcTimeValue, .CalcSeqNo, .GlucoseValue, .CauseId, .LotNo)
                            If Not POCTCom.IsAllDownLoad2() Then
                                ' RemoveAt shifts the later rows down one place, so rowNo must not
                                ' advance; Continue For skips both the increment and the exit
                                ' test.
                                BGDataDetailList.DataList.RemoveAt(rowNo)
                                maxRowNo = maxRowNo - 1
                                Continue For
                            End If
                        End If

                        'タイムゾーン
                        If .TimeZone = "" Or .TimeZone = "0" Then
                            ' Same time zone rule as ConvertDBDataList: an empty or "0" code
                            ' becomes ID 0 with the Tz0Name resource, and any other code is looked
                            ' up by ID.
                            .TimeZoneId = 0
                            .TimeZoneName = My.Application.Resources("Tz0Name")
                        Else
                            .TimeZoneId = .TimeZone
                            .TimeZoneName = Common.DataTimeZoneDao.GetTimezoneShortNameByID(.TimeZoneId)
                        End If

                        '患者名取得
                        .PatientName = POCTCom.GetPatientNameStatusUpd(.PatientId, .PatientAuthType, False)
                        '実施者名取得
                        .MeasUserName = POCTCom.GetUserNameStatusUpd(.CalcUserId, .MeasUserAuthType, False)

                        '編集ボタン活性フラグ
                        .EditBtnType = POCTCom.GetEditBtnType(.PatientAuthType, .MeasUserAuthType)
                        '未読み取り文字列取得
                        .PatientId = POCTCom.GetNoreadIdText(.PatientId, .PatientId.Length)
                        ' As in ConvertDBDataList, the IDs are replaced with GetNoreadIdText's
                        ' result only after the name and edit-button lookups have used them.
                        .CalcUserId = POCTCom.GetNoreadIdText(.CalcUserId, .CalcUserId.Length)

                        '高値
                        POCTCom.SetAlertHighValueOver(BGDataDetailList.DataList(rowNo))

                        '低値
                        POCTCom.SetAlertLowValueUnder(BGDataDetailList.DataList(rowNo))

                        '測定データ削除可否設定
                        POCTCom.SetIsDeleteEnabled(BGDataDetailList.DataList(rowNo))

                    End With

                    ' Advanced only for rows that are kept; passing maxRowNo ends the loop even
                    ' when the For counter still has passes left.
                    rowNo = rowNo + 1

                    If rowNo > maxRowNo Then Exit For
                Next

                '同一測定日時
                POCTCom.SetAlertSameMeasDatetime(BGDataDetailList)
            End If

        Catch ex As Exception
            ' A failure is written to the action log and the error log, shown in a message box,
            ' and then rethrown, so the caller still receives the exception.
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)
            Common.Log.AddErrLog(ex, "")
            Common.MSGB.OpenMessageForm("Unable to convert blood glucose data to DB." & vbCrLf & ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' データリスト変換（データ行）
    ''' </summary>
    ''' <param name="targetRow">変換対象１行</param>
    ''' <param name="prmRowNo">行No</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertRfidDetail(ByVal targetRow As String(), _
                                       ByVal prmRowNo As Integer, _
                                       ByVal isSerial7 As Boolean) As POCTDataDao.BGDataUnit.BGDataDetail

        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail
        ' Converts one RFID row into a BGDataDetail, reading fields by the numRfidDetail
        ' positions. setItemName is updated before each field so that a failure names the item
        ' being converted. An unparsable date returns Nothing and the row is skipped; any other
        ' exception is logged, shown and rethrown.
        Dim setItemName As String = ""
        Dim lotNoLen As Integer
        Dim patientIdLen As Integer
        Dim calcUserIdLen As Integer
        Dim mark As Structures.MarkDiv

        Try

            'RFID用変換
            With BGDataList

                '-----------------------------------------------------------
                '測定データ
                setItemName = "Measurement data"
                ' The glucose text is stored as read, with doubled quotes collapsed; the Hi/Lo
                ' step further down may overwrite it.
                .GlucoseValue = TrimQuotes(targetRow(numRfidDetail.GlucoseValue))

                '-------------------------------------------------------
                ' 測定日時(YYMMDDhhmm)(最初の２桁は"20"を補う。)
                setItemName = "Measurement date"
                ' The first six characters of the date-time field are prefixed with "20" to form
                ' an eight-digit date. Any exception from the Substring or from GetDateByDigit8,
                ' including a field shorter than six characters, makes the method return Nothing
                ' instead of raising an error.
                Try
                    .CalcDateValue = Common.Text.GetDateByDigit8("20" & targetRow(numRfidDetail.CalcDateTimeValue).Substring(0, 6))
                Catch ex As Exception
                    Return Nothing
                End Try

                '-------------------------------------------------------
                '時刻(HHMM)
                setItemName = "Measurement time"
                ' CalcTimeValue keeps four characters (hhmm) from position 6, and CalcTimeSecValue
                ' takes everything from position 6 to the end, so its length follows the field. A
                ' field shorter than ten characters throws here, outside the date handler, and
                ' ends in the outer catch.
                .CalcTimeValue = targetRow(numRfidDetail.CalcDateTimeValue).Substring(6, 4)
                .CalcTimeSecValue = targetRow(numRfidDetail.CalcDateTimeValue).Substring(6)

                '-------------------------------------------------------
                'マーク
                mark = Structures.MarkDiv.Normal
                ' The three mark columns are tested in the order Delete, TmpErr, Control, and each
                ' later "1" overwrites the earlier result, so Control has the highest priority and
                ' Delete the lowest. With no "1" the mark stays Normal.
                setItemName = "Delete flag"
                If targetRow(numRfidDetail.MarkDelete) = "1" Then
                    mark = Structures.MarkDiv.Delete
                End If
                setItemName = "Temperature warning"
                If targetRow(numRfidDetail.MarkTmpErr) = "1" Then
                    mark = Structures.MarkDiv.TmpErr
                End If
                ' This item name comes from the application resources. The other item names are
                ' fixed English text.
                setItemName = My.Application.Resources("MarkDivControl")
                If targetRow(numRfidDetail.MarkControl) = "1" Then
                    mark = Structures.MarkDiv.Control
                End If
                .Mark = mark


                '-------------------------------------------------------
                '高値・低値
                setItemName = "High/low value"
                ' ValueDiv receives the text "High value" or "Low value" for the codes "1" and
                ' "2", and an empty string otherwise.
                .ValueDiv = GetRfIdValueDiv(targetRow(numRfidDetail.ValueDiv))

                '-------------------------------------------------------
                'Hi/Lo（通信フォーマットの測定結果を使用）
                setItemName = "Hi/Lo"
                ' An H result replaces the glucose text with 600 for seven-character serials and
                ' with 800 otherwise, and L replaces it with 10. Any other code keeps the reading.
                .HiLoDiv = GetRfidHiLoDiv(targetRow(numRfidDetail.HiLoDiv))
                If .HiLoDiv = "H" Then
                    If isSerial7 Then
                        .GlucoseValue = GLUCOSE_HI_VAL_BY_SERIAL
                    Else
                        .GlucoseValue = GLUCOSE_HI_VAL
                    End If
                End If
                If .HiLoDiv = "L" Then
                    .GlucoseValue = GLUCOSE_LO_VAL
                End If

                '-------------------------------------------------------
                ' タイムゾーン
                setItemName = "Time zone"
                ' The time zone code is kept raw here; ConvertDataListWithDB later turns it into
                ' TimeZoneId and a display name.
                .TimeZone = targetRow(numRfidDetail.TimeZone)

                '-------------------------------------------------------
                'フラグB（患者・オーダーID設定）
                '-------------------------------------------------------
                '患者・オーダーID設定
                setItemName = "ID setting (patient/order)"
                ' The three ID setting columns are copied unchanged, whereas the HID path derives
                ' the same properties from flag byte B.
                .MngIdReadSetting = targetRow(numRfidDetail.MngIdReadSetting)

                '-------------------------------------------------------
                '実施者ID設定
                setItemName = "ID setting (HCP)"
                .CalcIdReadSetting = targetRow(numRfidDetail.CalcIdReadSetting)

                '-------------------------------------------------------
                'センサー番号設定
                setItemName = "ID setting (sensor)"
                .SenserNoReadSetting = targetRow(numRfidDetail.SenserNoReadSetting)

                '-------------------------------------------------------
                '原因入力フラグ
                setItemName = "Cause"
                ' Seven-character serials keep the cause code as read. Other serials are mapped
                ' through GetRFIDCauseId, e.g. code "3" becomes "4" and "12" becomes "1".
                If isSerial7 Then
                    .CauseId = targetRow(numRfidDetail.CauseId)
                Else
                    .CauseId = GetRFIDCauseId(targetRow(numRfidDetail.CauseId))
                End If
                .UserUpdte = targetRow(numRfidDetail.UserUpdte)

                '-------------------------------------------------------
                ' 測定No
                '-------------------------------------------------------
                setItemName = "Measurement No"
                ' Doubled quotes are collapsed in the glucose text, the measurement number and
                ' both IDs, but not in the lot number, expiry, sequence number or auth columns.
                .CalcNo = TrimQuotes(targetRow(numRfidDetail.CalcNo))

                '-------------------------------------------------------
                ' 測定者ID
                '-------------------------------------------------------
                setItemName = "HCP ID"
                ' Each ID has its own length column, and the ID is cut to that many characters,
                ' e.g. length "5" on ABCDE followed by padding gives ABCDE. A non-numeric length
                ' makes Integer.Parse throw, and a length longer than the field makes Substring
                ' throw; both end in the catch below.
                calcUserIdLen = Integer.Parse(targetRow(numRfidDetail.CIdLength))
                .CalcUserId = TrimQuotes(targetRow(numRfidDetail.CalcUserId))
                .CalcUserId = .CalcUserId.Substring(0, calcUserIdLen)

                '-------------------------------------------------------
                ' 患者ID
                '-------------------------------------------------------
                setItemName = "Patient ID"
                patientIdLen = Integer.Parse(targetRow(numRfidDetail.PIdLength))
                .PatientId = TrimQuotes(targetRow(numRfidDetail.PatientId))
                .PatientId = .PatientId.Substring(0, patientIdLen)

                '-------------------------------------------------------
                ' Lot No
                '-------------------------------------------------------
                setItemName = "Lot No."
                ' The lot number follows the same length-then-cut rule, without TrimQuotes.
                lotNoLen = Integer.Parse(targetRow(numRfidDetail.lIdLength))
                .LotNo = targetRow(numRfidDetail.LotNo)
                .LotNo = .LotNo.Substring(0, lotNoLen)

                '-------------------------------------------------------
                ' 有効期限
                '-------------------------------------------------------
                setItemName = "Expiration date"
                .ExproationNengetu = targetRow(numRfidDetail.ExproationNengetu)

                '-------------------------------------------------------
                ' 測定SEQ
                '-------------------------------------------------------
                setItemName = "Measurement sequence number"
                ' CalcSeqNo also becomes LastMeasSeq at the end of the method, but only once every
                ' field of the row has converted.
                .CalcSeqNo = targetRow(numRfidDetail.CalcSeqNo)

                '-------------------------------------------------------
                ' 測定者認証
                '-------------------------------------------------------
                setItemName = "Authorization of HCP"
                .MeasUserAuth = targetRow(numRfidDetail.MeasUserAuth)

                '-------------------------------------------------------
                ' 患者認証
                '-------------------------------------------------------
                setItemName = "Authorization of patient"
                .PatientAuth = targetRow(numRfidDetail.PatientAuth)

                '-------------------------------------------------------
                '削除データ
                .IsDelete = False

                '-------------------------------------------------------
                '登録データ
                '　　編集ボタン活性フラグ
                .EditBtnType = Structures.EditBtnType.None

                '最終測定SEQ
                LastMeasSeq = .CalcSeqNo

            End With

        Catch ex As Exception
            ' A row failure is reported with its row number and the last item name set, shown in a
            ' message box, and rethrown, which stops ConvertRfidDataList because it has no handler
            ' of its own.
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)

            Common.Log.AddErrLog(ex, "Unable to convert glucose data on the " & _
                                 prmRowNo & "th line from RFID.Item:" & setItemName)

            Common.MSGB.OpenMessageForm("Unable to convert glucose data on the " & _
            prmRowNo & "th line from RFID." & vbCrLf & "Item:" & _
            setItemName & vbCrLf & ex.Message)
            Throw
        End Try

        Return BGDataList
    End Function

    ''' <summary>
    ''' データリスト変換（データ行）
    ''' </summary>
    ''' <param name="targetRow">変換対象１行</param>
    ''' <param name="prmRowNo">行No</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertDetail(ByVal targetRow As String, _
                                   ByVal prmRowNo As Integer, _
                                   ByVal isConvHlValue As Boolean) As POCTDataDao.BGDataUnit.BGDataDetail

        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail
        ' Converts one fixed-width HID measurement row. Character positions are 0-3 glucose, 4-9
        ' YYMMDD, 10-15 hhmmss, 16-17 flag A, 18-19 flag B, 20-21 flag C, 22-23 flag D, 24-28
        ' measurement number, 29-30 patient ID length, 31-45 patient ID, 46-50 sequence number,
        ' 51-52 HCP ID length, 53-67 HCP ID, 68-69 lot length, 70-76 lot, 77-80 expiry, and 81-82
        ' and 83-84 the auth codes. A row therefore needs at least 85 characters.
        Dim setItemName As String = ""

        Dim flgA As String
        Dim flgB As String
        Dim flgC As String
        Dim flgD As String
        Dim lotNoLen As Integer
        Dim patientIdLen As Integer
        Dim calcUserIdLen As Integer

        Try
            'HID用変換
            With BGDataList
                '-----------------------------------------------------------
                '測定データ
                setItemName = "Measurement data"
                ' Glucose is four characters of text as stored in the row, and it is replaced
                ' below for H or L readings.
                .GlucoseValue = targetRow.Substring(0, 4)

                '-------------------------------------------------------
                ' 測定日時(YYMMDDhhmm)(最初の２桁は"20"を補う。)
                setItemName = "Measurement date"
                ' Only the date step returns Nothing on failure, which makes the caller skip the
                ' row. A row shorter than ten characters also lands here, because the Substring is
                ' inside this Try.
                Try
                    .CalcDateValue = Common.Text.GetDateByDigit8("20" & targetRow.Substring(4, 6))
                Catch ex As Exception
                    Return Nothing
                End Try

                '-------------------------------------------------------
                '時刻(HHMM)
                setItemName = "Measurement time"
                ' The hhmm and hhmmss values overlap, since both start at character 10.
                .CalcTimeValue = targetRow.Substring(10, 4)
                .CalcTimeSecValue = targetRow.Substring(10, 6)

                '-------------------------------------------------------
                'フラグA
                setItemName = "Flag A"
                ' Flag A is two hex digits. GetMark reads its low nibble, while GetValueDiv and
                ' GetHiLoDiv read its high nibble. A non-hex pair makes Convert.ToInt32 throw,
                ' which is reported as item Flag A.
                flgA = targetRow.Substring(16, 2)
                .Mark = GetMark(flgA)
                .ValueDiv = GetValueDiv(flgA)
                .HiLoDiv = GetHiLoDiv(flgA)
                If .HiLoDiv = "H" Then
                    ' isConvHlValue carries the list converter's isSerial7 result: True gives 600
                    ' for H, and False gives 800.
                    If isConvHlValue Then
                        .GlucoseValue = GLUCOSE_HI_VAL_BY_SERIAL
                    Else
                        .GlucoseValue = GLUCOSE_HI_VAL
                    End If
                End If
                If .HiLoDiv = "L" Then
                    .GlucoseValue = GLUCOSE_LO_VAL
                End If

                '-------------------------------------------------------
                'フラグB
                setItemName = "Flag B"
                ' The low nibble of flag B gives the time zone code, and its high nibble gives the
                ' three ID read settings.
                flgB = targetRow.Substring(18, 2)
                '-------------------------------------------------------
                'タイムゾーン
                .TimeZone = GetTimezone(flgB)

                '-------------------------------------------------------
                '患者・オーダーID設定
                .MngIdReadSetting = GetMngIdReadSetting(flgB)

                '-------------------------------------------------------
                '実施者ID設定
                .CalcIdReadSetting = GetCalcIdReadSetting(flgB)

                '-------------------------------------------------------
                'センサー番号設定
                .SenserNoReadSetting = GetSenserNoReadSetting(flgB)

                '-------------------------------------------------------
                'フラグC
                setItemName = "Flag C"
                ' The low nibble of flag C gives the cause code, and its high nibble gives the
                ' user update flag.
                flgC = targetRow.Substring(20, 2)
                '-------------------------------------------------------
                '原因入力フラグ
                .CauseId = GetCauseId(flgC)

                '-------------------------------------------------------
                'ユーザーアップデート
                .UserUpdte = GetUserUpdate(flgC)

                '-------------------------------------------------------
                'フラグD
                setItemName = "Flag D"
                flgD = targetRow.Substring(22, 2)

                '-------------------------------------------------------
                ' 測定No(5桁)
                setItemName = "Measurement No"
                .CalcNo = targetRow.Substring(24, 5)

                '-------------------------------------------------------
                ' 患者ID(15桁)
                setItemName = "Patient ID"
                ' The two-digit length sets how many of the 15 ID characters are kept, e.g. "07"
                ' keeps the first seven. A length above 15 makes Substring throw.
                patientIdLen = Integer.Parse(targetRow.Substring(29, 2))
                .PatientId = targetRow.Substring(31, 15).Substring(0, patientIdLen)

                '-------------------------------------------------------
                ' 測定SEQ
                setItemName = "Measurement sequence number"
                ' The sequence number is five characters, stored untrimmed, and also becomes
                ' LastMeasSeq at the end.
                .CalcSeqNo = targetRow.Substring(46, 5)

                '-------------------------------------------------------
                ' 測定者ID
                setItemName = "HCP ID"
                ' The HCP ID uses the same two-digit length rule over its own 15-character field.
                calcUserIdLen = Integer.Parse(targetRow.Substring(51, 2))
                .CalcUserId = targetRow.Substring(53, 15).Substring(0, calcUserIdLen)

                '-------------------------------------------------------
                ' Lot No(7バイト)
                setItemName = "Lot No."
                ' The lot number has a two-digit length over a seven-character field, so a length
                ' above 7 throws.
                lotNoLen = Integer.Parse(targetRow.Substring(68, 2))
                .LotNo = targetRow.Substring(70, 7).Substring(0, lotNoLen)

                '-------------------------------------------------------
                ' 有効期限
                setItemName = "Expiration date"
                .ExproationNengetu = targetRow.Substring(77, 4)

                '-------------------------------------------------------
                ' 測定者認証
                setItemName = "Authorization of HCP"
                .MeasUserAuth = targetRow.Substring(81, 2)

                '-------------------------------------------------------
                ' 患者認証
                setItemName = "Authorization of patient"
                .PatientAuth = targetRow.Substring(83, 2)

                '-------------------------------------------------------
                '削除データ
                .IsDelete = False

                '-------------------------------------------------------
                '登録データ
                '　　編集ボタン活性フラグ
                .EditBtnType = Structures.EditBtnType.None

                '最終測定SEQ
                LastMeasSeq = .CalcSeqNo

            End With

        Catch ex As Exception
            ' Same reporting as ConvertRfidDetail, with HID in the text. The exception is
            ' rethrown, and because ConvertDataList has no handler it reaches that method's
            ' caller.
            LogLib.LogWriter.WriteActionLog(
              LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
              CLASS_NAME,
              System.Diagnostics.EventLogEntryType.Error,
              ex.Message)

            Common.Log.AddErrLog(ex, "Unable to convert glucose data on the " & _
                                 prmRowNo & "th line from HID.Item:" & setItemName)

            Common.MSGB.OpenMessageForm("Unable to convert glucose data on the " & _
           prmRowNo & "th line from HID." & vbCrLf & "Item:" & _
           setItemName & vbCrLf & ex.Message)
            Throw
        End Try

        Return BGDataList

    End Function

    ''' <summary>
    ''' Mark Get
    ''' </summary>
    ''' <param name="prmFlgA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMark(ByVal prmFlgA As String) As Structures.MarkDiv
        ' Decodes the mark from the low nibble of flag A. The hex pair becomes an eight-character
        ' binary string left-padded with zeros: "0D" is 13, "1101", then "00001101", whose low
        ' nibble is "1101". The masks are tried in the order Delete, TmpErr, Control, and the last
        ' one BitCalculate accepts wins; with none accepted the result is Normal.
        GetMark = Structures.MarkDiv.Normal
        Dim strFlgA As String
        strFlgA = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(prmFlgA, 16), 2), 8)
        If Common.MathCalc.BitCalculate(strFlgA.Substring(4), "0010") = True Then
            GetMark = Structures.MarkDiv.Delete
        End If
        If Common.MathCalc.BitCalculate(strFlgA.Substring(4), "0100") = True Then
            GetMark = Structures.MarkDiv.TmpErr
        End If
        If Common.MathCalc.BitCalculate(strFlgA.Substring(4), "0001") = True Then
            GetMark = Structures.MarkDiv.Control
        End If
    End Function

    ''' <summary>
    ''' 高値・低値
    ''' </summary>
    ''' <param name="prmHL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRfIdValueDiv(ByVal prmHL As String) As String
        ' Maps the RFID high/low column: "1" gives "High value", "2" gives "Low value", and
        ' anything else gives an empty string.
        GetRfIdValueDiv = ""
        If prmHL = "1" Then
            GetRfIdValueDiv = "High value"
        End If
        If prmHL = "2" Then
            GetRfIdValueDiv = "Low value"
        End If
    End Function

    ''' <summary>
    ''' Get 高値・低値
    ''' </summary>
    ''' <param name="prmFlgA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetValueDiv(ByVal prmFlgA As String) As String
        ' HID counterpart that reads the high nibble of flag A, where "Low value" wins when both
        ' masks pass because it is tested last. For "25" the binary is "00100101" and the nibble
        ' tested is "0010".
        GetValueDiv = ""
        Dim strFlgA As String
        strFlgA = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(prmFlgA, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgA.Substring(0, 4), "0001")) Then
            GetValueDiv = "High value"
        End If
        If (Common.MathCalc.BitCalculate(strFlgA.Substring(0, 4), "0010")) Then
            GetValueDiv = "Low value"
        End If
    End Function

    ''' <summary>
    ''' Hi/Lo
    ''' </summary>
    ''' <param name="prmFlgA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHiLoDiv(ByVal prmFlgA As String)
        ' Returns "H" or "L" from the high nibble of flag A, or an empty string. "L" wins when
        ' both masks pass. Declared without a return type, so it returns an Object holding a
        ' String, which the detail converters compare with "H" and "L".
        GetHiLoDiv = ""
        Dim strFlgA As String
        strFlgA = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(prmFlgA, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgA.Substring(0, 4), "0100")) Then
            GetHiLoDiv = "H"
        End If
        If (Common.MathCalc.BitCalculate(strFlgA.Substring(0, 4), "1000")) Then
            GetHiLoDiv = "L"
        End If
    End Function

    ''' <summary>
    ''' Get Hi/Lo
    ''' </summary>
    ''' <param name="prmHilo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRfidHiLoDiv(ByVal prmHilo As String) As Object
        ' For the RFID Hi/Lo column, "1" gives "H", "2" gives "L", and anything else gives an
        ' empty string, returned as Object.
        Dim hilo As String
        hilo = ""
        If prmHilo = "1" Then
            hilo = "H"
        End If
        If prmHilo = "2" Then
            hilo = "L"
        End If
        Return hilo
    End Function

    ''' <summary>
    ''' Get TimeZone
    ''' </summary>
    ''' <param name="FlgB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTimezone(ByVal FlgB As String) As String
        ' Turns the low nibble of flag B into a time zone code. The patterns "0000" to "1000" are
        ' tried in order with results "" and "1" to "8", and a later accepted pattern replaces an
        ' earlier result. If none is accepted the result stays empty.
        Dim retstr As String
        Dim strFlgB As String
        retstr = ""
        strFlgB = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgB, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0000")) Then
            retstr = ""
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0001")) Then
            retstr = "1"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0010")) Then
            retstr = "2"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0011")) Then
            retstr = "3"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0100")) Then
            retstr = "4"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0101")) Then
            retstr = "5"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0110")) Then
            retstr = "6"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "0111")) Then
            retstr = "7"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(4), "1000")) Then
            retstr = "8"
        End If
        Return retstr
    End Function
    ''' <summary>
    ''' 患者・オーダーID設定
    ''' </summary>
    ''' <param name="FlgB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMngIdReadSetting(ByVal FlgB As String) As String
        ' Reads the patient/order ID setting from the high nibble of flag B. Patterns "0000" to
        ' "0011" give "0" to "3", with the last accepted one winning, and the default is "0".
        Dim retstr As String
        Dim strFlgB As String
        retstr = "0"
        strFlgB = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgB, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "0000")) Then
            retstr = "0"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "0001")) Then
            retstr = "1"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "0010")) Then
            retstr = "2"
        End If
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "0011")) Then
            retstr = "3"
        End If
        Return retstr
    End Function

    ''' <summary>
    ''' センサー番号設定
    ''' </summary>
    ''' <param name="FlgB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSenserNoReadSetting(ByVal FlgB As String) As String
        ' Sensor number setting: "1" when BitCalculate accepts the high nibble of flag B with
        ' "0100", otherwise "0".
        Dim retstr As String
        Dim strFlgB As String
        retstr = "0"
        strFlgB = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgB, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "0100")) Then
            retstr = "1"
        End If
        Return retstr
    End Function

    ''' <summary>
    ''' 実施者ID設定
    ''' </summary>
    ''' <param name="FlgB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCalcIdReadSetting(ByVal FlgB As String) As String
        ' HCP ID setting: "1" when the high nibble of flag B is accepted with "1000", otherwise
        ' "0". This is the same nibble that GetMngIdReadSetting and GetSenserNoReadSetting read.
        Dim retstr As String
        Dim strFlgB As String
        retstr = "0"
        strFlgB = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgB, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgB.Substring(0, 4), "1000")) Then
            retstr = "1"
        End If
        Return retstr
    End Function


    ''' <summary>
    ''' 原因入力フラグ
    ''' </summary>
    ''' <param name="FlgC"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCauseId(ByVal FlgC As String) As String
        ' Maps the low nibble of flag C to a cause code with the same table as GetRFIDCauseId,
        ' using the nibble patterns for 1 to 12 in place of the RFID codes. Pairs 1-2 give "6",
        ' 3-4 give "4", 5-6 give "3", 7-8 give "7" and 9-10 give "5", while 11 gives "2" and 12
        ' gives "1". Later patterns override earlier ones, and the default is "0".
        Dim causeId As String
        Dim strFlgC As String
        Dim strFlgC2 As String
        causeId = "0"
        strFlgC = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgC, 16), 2), 8)
        strFlgC2 = strFlgC.Substring(4)
        If (Common.MathCalc.BitCalculate(strFlgC2, "0000")) Then
            causeId = "0"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0001")) Then
            causeId = "6"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0010")) Then
            causeId = "6"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0011")) Then
            causeId = "4"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0100")) Then
            causeId = "4"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0101")) Then
            causeId = "3"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0110")) Then
            causeId = "3"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "0111")) Then
            causeId = "7"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "1000")) Then
            causeId = "7"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "1001")) Then
            causeId = "5"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "1010")) Then
            causeId = "5"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "1011")) Then
            causeId = "2"
        End If
        If (Common.MathCalc.BitCalculate(strFlgC2, "1100")) Then
            causeId = "1"
        End If
        Return causeId
    End Function

    ''' <summary>
    ''' RFID用 原因入力フラグ変換処理
    ''' </summary>
    ''' <param name="prmCauseID">RFIDの原因コード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRFIDCauseId(ByVal prmCauseID As String) As String

        ' The RFID cause code is compared as text, so "04" or " 4" do not match "4" and fall
        ' through to "0", as does any code outside "0" to "12". Example: "10" gives "5".
        GetRFIDCauseId = "0"

        If prmCauseID = "0" Then
            GetRFIDCauseId = "0"
        ElseIf prmCauseID = "1" Then
            GetRFIDCauseId = "6"
        ElseIf prmCauseID = "2" Then
            GetRFIDCauseId = "6"
        ElseIf prmCauseID = "3" Then
            GetRFIDCauseId = "4"
        ElseIf prmCauseID = "4" Then
            GetRFIDCauseId = "4"
        ElseIf prmCauseID = "5" Then
            GetRFIDCauseId = "3"
        ElseIf prmCauseID = "6" Then
            GetRFIDCauseId = "3"
        ElseIf prmCauseID = "7" Then
            GetRFIDCauseId = "7"
        ElseIf prmCauseID = "8" Then
            GetRFIDCauseId = "7"
        ElseIf prmCauseID = "9" Then
            GetRFIDCauseId = "5"
        ElseIf prmCauseID = "10" Then
            GetRFIDCauseId = "5"
        ElseIf prmCauseID = "11" Then
            GetRFIDCauseId = "2"
        ElseIf prmCauseID = "12" Then
            GetRFIDCauseId = "1"
        End If

    End Function

    ''' <summary>
    ''' ユーザーアップデート取得
    ''' </summary>
    ''' <param name="FlgC"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUserUpdate(ByVal FlgC As String) As String
        ' User update flag: "1" when the high nibble of flag C is accepted with "1000", otherwise
        ' "0".
        Dim retstr As String
        Dim strFlgC As String
        retstr = "0"
        strFlgC = Microsoft.VisualBasic.Right("00000000" & System.Convert.ToString(System.Convert.ToInt32(FlgC, 16), 2), 8)
        If (Common.MathCalc.BitCalculate(strFlgC.Substring(0, 4), "1000")) Then
            retstr = "1"
        End If
        Return retstr
    End Function

    ''' <summary>
    ''' オーダーデータリスト変換
    ''' </summary>
    ''' <param name="prmDatText">PCでHIDから読み込んだdatの内容</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertOrderDataList(ByVal prmDatText As List(Of String)) As POCTDataDao.BGDataUnit

        'データセットの宣言
        Dim BGData As New POCTDataDao.BGDataUnit
        ' Order-number variant of ConvertDataList with the same header layout but no
        ' seven-character serial test, so order rows use 800 for H. Errors, including a short
        ' header, are logged and rethrown here without a message box; errors raised by a row have
        ' already been shown by ConvertOrderDetail.
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail

        Try
            '最終測定SEQ
            LastMeasSeq = String.Empty

            With BGData
                .ProductCode = prmDatText(0).Substring(0, 7)
                .SerialNo = prmDatText(0).Substring(7, 20)
                .SerialNo = .SerialNo.Substring(.SerialNo.Length - 12)

                .SoftVer = prmDatText(0).Substring(27, 4)
                .ByotoAuth = prmDatText(0).Substring(31, 1)
                If prmDatText.Count >= 2 Then
                    For iCnt = 1 To prmDatText.Count - 1

                        ' Rows with an unparsable date come back as Nothing and are left out of
                        ' DataList.
                        BGDataList = ConvertOrderDetail(prmDatText(iCnt), iCnt)
                        If Not BGDataList Is Nothing Then
                            .DataList.Add(BGDataList)
                        End If


                    Next
                End If
            End With

            Return BGData

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)

            Common.Log.AddErrLog(ex, "")

            Throw
        End Try

    End Function

    ''' <summary>
    ''' RFID用オーダーデータリスト変換
    ''' </summary>
    ''' <param name="prmDatText">PCでHIDから読み込んだdatの内容</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertOrderRfidDataList(ByVal prmDatText As List(Of String())) As POCTDataDao.BGDataUnit

        'データセットの宣言
        Dim BGData As New POCTDataDao.BGDataUnit
        ' Order-number variant of ConvertRfidDataList. It reads the same header fields from row 0
        ' and skips Nothing rows the same way, but it passes no serial length flag, and it logs
        ' and rethrows errors itself.
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail
        Dim firstRow As String()   '先頭データ

        Try
            '最終測定SEQ
            LastMeasSeq = String.Empty

            With BGData
                firstRow = prmDatText(0)
                .SerialNo = TrimQuotes(firstRow(1))
                .SoftVer = TrimQuotes(firstRow(0))
                .ByotoAuth = TrimQuotes(firstRow(2))
                If prmDatText.Count >= 2 Then
                    For iCnt = 1 To prmDatText.Count - 1

                        BGDataList = ConvertOrderRfidDetail(prmDatText(iCnt), iCnt)
                        If Not BGDataList Is Nothing Then
                            .DataList.Add(BGDataList)
                        End If

                    Next
                End If
            End With

            Return BGData

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)

            Common.Log.AddErrLog(ex, "")

            Throw
        End Try

    End Function
    ''' <summary>
    ''' データリスト変換(DB+補正)
    ''' </summary>
    ''' <param name="BGDataDetailList"></param>
    ''' <param name="prmFileType">変換元ファイルの種類</param>
    ''' <remarks></remarks>
    Public Sub ConvertOrderDataListWithDB(ByRef BGDataDetailList As POCTDataDao.BGDataUnit, ByVal prmFileType As PoctDataFileMng.FileType)

        '内部変数定義
        Dim index As Integer
        ' Order variant of ConvertDataListWithDB using the same removal loop on rowNo and
        ' maxRowNo. The patient ID is not digit-converted, and the time zone comes from
        ' POCTCommon.SetTimeZoneId and SetTimeZoneName. The edit button follows OrderUnreadFlg,
        ' unread order numbers get placeholder text, and order alerts are added. prmFileType only
        ' chooses which placeholder function is used.
        Dim maxRowNo As Integer
        Dim rowNo As Integer

        Try
            maxRowNo = BGDataDetailList.DataList.Count - 1
            rowNo = 0
            If BGDataDetailList.DataList.Count >= 1 Then
                '健診データの件数分処理を行う
                For index = 0 To maxRowNo
                    ' The auth types are converted first because the name lookups below are passed
                    ' PatientAuthType and MeasUserAuthType.
                    With BGDataDetailList.DataList(rowNo)

                        '測定者の認証
                        .MeasUserAuthType = Common.Text.GetAuthType(.MeasUserAuth)

                        '患者の認証
                        .PatientAuthType = Common.Text.GetAuthType(.PatientAuth)


                        '患者ID
                        .PatientId = .PatientId
                        '測定者ID
                        .CalcUserId = POCTCom.getConvMeasIdDigit(.CalcUserId)

                        '測定結果によるデータの削除
                        If POCTCom.IsExistsKeyDataHinkai(BGDataDetailList.SerialNo, .CalcDateValue, .CalcTimeValue, .CalcSeqNo, .GlucoseValue) Then
                            ' Same removal rule as the non-order path: matching measurements are
                            ' updated and then dropped unless IsAllDownLoad2 returns True.
                            POCTCom.UpdateKeyDataHinkai(BGDataDetailList.SerialNo, .CalcDateValue, .CalcTimeValue, .CalcSeqNo, .GlucoseValue, .CauseId, .LotNo)
                            If Not POCTCom.IsAllDownLoad2() Then
                                BGDataDetailList.DataList.RemoveAt(rowNo)
                                maxRowNo = maxRowNo - 1
                                Continue For
                            End If
                        End If

                        'タイムゾーン
                        .TimeZoneId = POCTCommon.SetTimeZoneId(.TimeZone)
                        ' TimeZoneName is resolved from the ID computed on the line above, so
                        ' these two steps must stay in this order.
                        .TimeZoneName = POCTCommon.SetTimeZoneName(.TimeZoneId)

                        '実施者名取得
                        .MeasUserName = POCTCom.GetUserNameStatusUpd(.CalcUserId, .MeasUserAuthType, False)

                        '未読み取りオーダー表示
                        POCTCom.SetEditBtnType(.OrderUnreadFlg, BGDataDetailList.DataList(rowNo))

                        '患者名取得
                        .PatientName = POCTCom.GetPatientNameStatusUpdOrder(.PatientId, .PatientAuthType)
                        ' When the order number is unread, HID files get text from GetNoreadText
                        ' based only on the length, while other file types pass the order number
                        ' itself to GetNoreadIdText.
                        If .OrderUnreadFlg = 1 Then 'オーダー未読取
                            If prmFileType = PoctDataFileMng.FileType.HidDat Then
                                .OrderNo = POCTCom.GetNoreadText(.OrderNo.Length)
                            Else
                                .OrderNo = POCTCom.GetNoreadIdText(.OrderNo, .OrderNo.Length)
                            End If
                        End If

                        '測定マークが完了の場合 アラート表示
                        POCTCom.SetAlertComplateOrder(BGDataDetailList.DataList(rowNo))

                        '他の測定者の測定日時の場合 アラート表示
                        POCTCom.SetAlertOtherMeasDate(BGDataDetailList.DataList(rowNo))

                        '未読み取り文字列取得
                        .PatientId = POCTCom.GetNoreadIdText(.PatientId, .PatientId.Length)
                        ' The IDs are replaced only after the name lookups, the edit button
                        ' setting and the order alerts above have used them.
                        .CalcUserId = POCTCom.GetNoreadIdText(.CalcUserId, .CalcUserId.Length)

                        '高値
                        POCTCom.SetAlertHighValueOver(BGDataDetailList.DataList(rowNo))

                        '低値
                        POCTCom.SetAlertLowValueUnder(BGDataDetailList.DataList(rowNo))

                        '測定データ削除可否設定
                        POCTCom.SetIsDeleteEnabled(BGDataDetailList.DataList(rowNo))

                    End With

                    ' Incremented only for kept rows, as in ConvertDataListWithDB.
                    rowNo = rowNo + 1

                    If rowNo > maxRowNo Then Exit For
                Next

                '同一測定日時
                POCTCom.SetAlertSameMeasDatetime(BGDataDetailList)

                'アラート設定(同一オーダー)
                POCTCom.SetAlertSameOrder(BGDataDetailList)
            End If

        Catch ex As Exception
            ' Logged, shown and rethrown, like the non-order sub.
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)
            Common.Log.AddErrLog(ex, "")
            Common.MSGB.OpenMessageForm("Unable to convert blood glucose data (request No.) to DB." & vbCrLf & ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' オーダーデータリスト変換（DB）
    ''' </summary>
    ''' <param name="UnRegistData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertDBDataListOrder(ByVal UnRegistData As List(Of Common.DataPoctUnRegistDao.Record)) As POCTDataDao.BGDataUnit

        ' Order variant of ConvertDBDataList. Each record becomes a row carrying its order number
        ' and is enriched in place, and failures are logged and rethrown. The header fields again
        ' end with the last record's values.
        Dim BGData As New POCTDataDao.BGDataUnit
        Dim BGDataList As POCTDataDao.BGDataUnit.BGDataDetail
        Dim comCIP01 As New POCTCommon

        Try
            '最終測定SEQ
            LastMeasSeq = String.Empty

            With BGData
                For iCnt = 0 To UnRegistData.Count - 1
                    With UnRegistData.Item(iCnt)
                        BGDataList = New POCTDataDao.BGDataUnit.BGDataDetail
                        BGData.SerialNo = .SerialNo
                        BGData.SoftVer = .SoftVer
                        BGData.ProductCode = .ProductCd
                        BGData.IsUnregist = True
                        BGDataList = ConvertDBDataDetailOrder(UnRegistData(iCnt))
                        With BGDataList
                            '患者ID
                            .PatientId = .PatientId
                            '実施者ID
                            .CalcUserId = comCIP01.getConvMeasIdDigit(.CalcUserId)

                            '患者名取得
                            .PatientName = comCIP01.GetPatientNameStatusUpdOrder(.PatientId, .PatientAuthType)
                            '実施者名取得
                            .MeasUserName = comCIP01.GetUserNameStatusUpd(.CalcUserId, .MeasUserAuthType, False)

                            '未読み取りオーダー表示
                            If comCIP01.IsOrderNoNoread(.OrderNo) Then
                                ' The flag is set only when IsOrderNoNoread returns True;
                                ' otherwise the row keeps its initial OrderUnreadFlg. It must be
                                ' set before SetEditBtnType, which receives it.
                                .OrderUnreadFlg = 1
                            End If
                            comCIP01.SetEditBtnType(.OrderUnreadFlg, BGDataList)

                            'タイムゾーン
                            .TimeZoneId = POCTCommon.SetTimeZoneId(.TimeZone)
                            ' The time zone ID and name come from POCTCommon's shared helpers, as
                            ' in ConvertOrderDataListWithDB.
                            .TimeZoneName = POCTCommon.SetTimeZoneName(.TimeZoneId)

                            '未読み取り文字列取得
                            .PatientId = comCIP01.GetNoreadIdText(.PatientId, .PatientId.Length)
                            .CalcUserId = comCIP01.GetNoreadIdText(.CalcUserId, .CalcUserId.Length)

                            '高値
                            comCIP01.SetAlertHighValueOver(BGDataList)

                            '低値
                            comCIP01.SetAlertLowValueUnder(BGDataList)

                            'オーダー完了
                            comCIP01.SetAlertComplateOrder(BGDataList)

                            '他の測定者の測定日時か？
                            comCIP01.SetAlertOtherMeasDate(BGDataList)

                            '測定データ削除可否設定
                            comCIP01.SetIsDeleteEnabled(BGDataList)
                        End With
                        ' Rows are appended one at a time, and the whole-list checks for same
                        ' date/time and same order run after the loop.
                        BGData.DataList.Add(BGDataList)
                    End With
                Next

                '同一測定日時
                comCIP01.SetAlertSameMeasDatetime(BGData)

                'アラート設定(同一オーダー)
                comCIP01.SetAlertSameOrder(BGData)

            End With
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(
                LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
                CLASS_NAME,
                System.Diagnostics.EventLogEntryType.Error,
                ex.Message)

            Common.Log.AddErrLog(ex, "")

            Throw
        End Try
        Return BGData

    End Function

    ''' <summary>
    ''' オーダーデータリスト変換（データ行）
    ''' </summary>
    ''' <param name="UnRegistData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertDBDataDetailOrder(ByVal UnRegistData As Common.DataPoctUnRegistDao.Record) As POCTDataDao.BGDataUnit.BGDataDetail

        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail

        ' Reuses the plain record copy and adds only the order number.
        BGDataList = ConvertDBDataDetail(UnRegistData)

        With UnRegistData
            'オーダーNo.
            BGDataList.OrderNo = .OrderNo
        End With

        Return BGDataList

    End Function

    ''' <summary>
    ''' オーダーデータ行の変換
    ''' </summary>
    ''' <param name="targetRow"></param>
    ''' <param name="prmRowNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertOrderDetail(ByVal targetRow As String, ByVal prmRowNo As Integer) As POCTDataDao.BGDataUnit.BGDataDetail

        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail
        ' HID order row converter with the same fixed-width layout as ConvertDetail, except that
        ' characters 29-45 hold an order number length and a 15-character order number in place of
        ' the patient ID. The patient ID is set empty.
        Dim setItemName As String = ""

        Dim flgA As String
        Dim flgB As String
        Dim flgC As String
        Dim flgD As String
        Dim lotNoLen As Integer
        Dim calcUserIdLen As Integer
        Dim calcOrderNoLen As Integer

        Try
            'HID用変換(オーダーNo.)
            With BGDataList
                '-----------------------------------------------------------
                '測定データ
                setItemName = "Measurement data"
                .GlucoseValue = targetRow.Substring(0, 4)

                '-------------------------------------------------------
                ' 測定日時(YYMMDDhhmm)(最初の２桁は"20"を補う。)
                setItemName = "Measurement date"
                Try
                    .CalcDateValue = Common.Text.GetDateByDigit8("20" & targetRow.Substring(4, 6))
                Catch ex As Exception
                    Return Nothing
                End Try

                '-------------------------------------------------------
                '時刻(HHMM)
                setItemName = "Measurement time"
                .CalcTimeValue = targetRow.Substring(10, 4)
                .CalcTimeSecValue = targetRow.Substring(10, 6)

                '-------------------------------------------------------
                'フラグA
                setItemName = "Flag A"
                flgA = targetRow.Substring(16, 2)
                .Mark = GetMark(flgA)
                .ValueDiv = GetValueDiv(flgA)
                .HiLoDiv = GetHiLoDiv(flgA)
                ' This path uses 800 for H whatever the serial length, and 10 for L.
                If .HiLoDiv = "H" Then
                    .GlucoseValue = GLUCOSE_HI_VAL
                End If
                If .HiLoDiv = "L" Then
                    .GlucoseValue = GLUCOSE_LO_VAL
                End If

                '-------------------------------------------------------
                'フラグB
                setItemName = "Flag B"
                flgB = targetRow.Substring(18, 2)
                '-------------------------------------------------------
                'タイムゾーン
                .TimeZone = GetTimezone(flgB)

                '-------------------------------------------------------
                '患者・オーダーID設定
                .MngIdReadSetting = GetMngIdReadSetting(flgB)

                '-------------------------------------------------------
                '実施者ID設定
                .CalcIdReadSetting = GetCalcIdReadSetting(flgB)

                '-------------------------------------------------------
                'センサー番号設定
                .SenserNoReadSetting = GetSenserNoReadSetting(flgB)

                '-------------------------------------------------------
                'フラグC
                setItemName = "Flag C"
                flgC = targetRow.Substring(20, 2)
                '-------------------------------------------------------
                '原因入力フラグ
                .CauseId = GetCauseId(flgC)

                '-------------------------------------------------------
                'ユーザーアップデート
                .UserUpdte = GetUserUpdate(flgC)

                '-------------------------------------------------------
                'フラグD
                setItemName = "Flag D"
                flgD = targetRow.Substring(22, 2)

                '-------------------------------------------------------
                ' 測定No(5桁)
                setItemName = "Measurement No"
                .CalcNo = targetRow.Substring(24, 5)

                '-------------------------------------------------------
                ' 患者ID
                setItemName = "Patient ID"
                .PatientId = ""

                '-------------------------------------------------------
                ' オーダーNo(15桁)
                setItemName = "Request number"
                ' The length field sets how many of the 15 order characters are kept, e.g. "15"
                ' keeps them all. A length above 15 makes Substring throw.
                calcOrderNoLen = Integer.Parse(targetRow.Substring(29, 2))
                .OrderNo = targetRow.Substring(31, 15).Substring(0, calcOrderNoLen)

                ' Only a full 15-character order number is tested. All zeros, all spaces or all
                ' dashes mark it unread (1), and any other value marks it read (0). A shorter
                ' length leaves OrderUnreadFlg at the row's initial value.
                If calcOrderNoLen = 15 Then
                    If .OrderNo = StrDup(15, "0") Then
                        .OrderUnreadFlg = 1
                    ElseIf .OrderNo = StrDup(15, " ") Then
                        .OrderUnreadFlg = 1
                    ElseIf .OrderNo = StrDup(15, "-") Then
                        .OrderUnreadFlg = 1
                    Else
                        .OrderUnreadFlg = 0
                    End If
                End If


                '-------------------------------------------------------
                ' 測定SEQ
                setItemName = "Measurement sequence number"
                ' The sequence number sits at 46-50, as in ConvertDetail, and becomes LastMeasSeq
                ' at the end.
                .CalcSeqNo = targetRow.Substring(46, 5)


                '-------------------------------------------------------
                ' 測定者ID
                setItemName = "HCP ID"
                calcUserIdLen = Integer.Parse(targetRow.Substring(51, 2))
                .CalcUserId = targetRow.Substring(53, 15).Substring(0, calcUserIdLen)

                '-------------------------------------------------------
                ' Lot No(7バイト)
                setItemName = "Lot No."
                lotNoLen = Integer.Parse(targetRow.Substring(68, 2))
                .LotNo = targetRow.Substring(70, 7).Substring(0, lotNoLen)

                '-------------------------------------------------------
                ' 有効期限
                setItemName = "Expiration date"
                .ExproationNengetu = targetRow.Substring(77, 4)

                '-------------------------------------------------------
                ' 測定者認証 
                setItemName = "Authorization of HCP"
                .MeasUserAuth = targetRow.Substring(81, 2)

                '-------------------------------------------------------
                ' 患者認証 
                setItemName = "Authorization of patient"
                .PatientAuth = targetRow.Substring(83, 2)

                '-------------------------------------------------------
                '削除データ
                .IsDelete = False

                '-------------------------------------------------------
                '登録データ
                '　　編集ボタン活性フラグ
                .EditBtnType = Structures.EditBtnType.None

                '最終測定SEQ
                LastMeasSeq = .CalcSeqNo

            End With

        Catch ex As Exception
            ' A row failure is logged with its row number and item, shown, and rethrown to
            ' ConvertOrderDataList, which logs it again.
            LogLib.LogWriter.WriteActionLog(
               LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
               CLASS_NAME,
               System.Diagnostics.EventLogEntryType.Error,
               ex.Message)

            Common.Log.AddErrLog(ex, "Unable to convert glucose data on the " & _
                                 prmRowNo & "th line from HID(request No.)." & vbCrLf & _
                                 "Item:" & setItemName)

            Common.MSGB.OpenMessageForm("Unable to convert glucose data on the " & _
                 prmRowNo & "th line from HID(request No.)." & vbCrLf & "Item:" & _
                 setItemName & vbCrLf & ex.Message)

            Throw
        End Try

        Return BGDataList

    End Function

    ''' <summary>
    ''' オーダーデータ行の変換(RFID用)
    ''' </summary>
    ''' <param name="targetRow"></param>
    ''' <param name="prmRowNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertOrderRfidDetail(ByVal targetRow As String(), ByVal prmRowNo As Integer) As POCTDataDao.BGDataUnit.BGDataDetail

        '内部変数定義
        Dim BGDataList As New POCTDataDao.BGDataUnit.BGDataDetail
        ' RFID order row converter with the same columns and the same mark, Hi/Lo and ID rules as
        ' ConvertRfidDetail, plus the order number, its length and the unread flag from their own
        ' columns. The cause code goes through GetRFIDCauseId for every serial, and H becomes 800.
        Dim setItemName As String = ""

        Dim lotNoLen As Integer
        Dim patientIdLen As Integer
        Dim calcUserIdLen As Integer
        Dim calcOrderNoLen As Integer
        Dim mark As Structures.MarkDiv

        Try
            'RFID用変換(オーダーNo.)
            With BGDataList
                '-----------------------------------------------------------
                '測定データ
                setItemName = "Measurement data"
                .GlucoseValue = TrimQuotes(targetRow(numRfidDetail.GlucoseValue))

                '-------------------------------------------------------
                ' 測定日時(YYMMDDhhmm)(最初の２桁は"20"を補う。)
                setItemName = "Measurement date"
                Try
                    .CalcDateValue = Common.Text.GetDateByDigit8("20" & targetRow(numRfidDetail.CalcDateTimeValue).Substring(0, 6))
                Catch ex As Exception
                    ' An unparsable date returns Nothing, and ConvertOrderRfidDataList leaves the
                    ' row out.
                    Return Nothing
                End Try

                '-------------------------------------------------------
                '時刻(HHMM)
                setItemName = "Measurement time"
                .CalcTimeValue = targetRow(numRfidDetail.CalcDateTimeValue).Substring(6, 4)
                .CalcTimeSecValue = targetRow(numRfidDetail.CalcDateTimeValue).Substring(6)

                '-------------------------------------------------------
                'マーク
                mark = Structures.MarkDiv.Normal
                setItemName = "Delete flag"
                ' Mark priority is the same as in ConvertRfidDetail: Control over TmpErr over
                ' Delete.
                If targetRow(numRfidDetail.MarkDelete) = "1" Then
                    mark = Structures.MarkDiv.Delete
                End If
                setItemName = "Temperature warning"
                If targetRow(numRfidDetail.MarkTmpErr) = "1" Then
                    mark = Structures.MarkDiv.TmpErr
                End If
                setItemName = My.Application.Resources("MarkDivControl")
                If targetRow(numRfidDetail.MarkControl) = "1" Then
                    mark = Structures.MarkDiv.Control
                End If
                .Mark = mark


                '-------------------------------------------------------
                '高値・低値
                setItemName = "High/low value"
                .ValueDiv = GetRfIdValueDiv(targetRow(numRfidDetail.ValueDiv))

                '-------------------------------------------------------
                'Hi/Lo（通信フォーマットの測定結果を使用）
                setItemName = "Hi/Lo"
                .HiLoDiv = GetRfidHiLoDiv(targetRow(numRfidDetail.HiLoDiv))
                If .HiLoDiv = "H" Then
                    .GlucoseValue = GLUCOSE_HI_VAL
                End If
                If .HiLoDiv = "L" Then
                    .GlucoseValue = GLUCOSE_LO_VAL
                End If

                '-------------------------------------------------------
                ' タイムゾーン
                setItemName = "Time zone"
                .TimeZone = targetRow(numRfidDetail.TimeZone)

                '-------------------------------------------------------
                'フラグB（患者・オーダーID設定）
                '-------------------------------------------------------
                '患者・オーダーID設定
                setItemName = "ID setting (patient/order)"
                .MngIdReadSetting = targetRow(numRfidDetail.MngIdReadSetting)

                '-------------------------------------------------------
                '実施者ID設定
                setItemName = "ID setting (HCP)"
                .CalcIdReadSetting = targetRow(numRfidDetail.CalcIdReadSetting)

                '-------------------------------------------------------
                'センサー番号設定
                setItemName = "ID setting (sensor)"
                .SenserNoReadSetting = targetRow(numRfidDetail.SenserNoReadSetting)

                '-------------------------------------------------------
                '原因入力フラグ
                setItemName = "Cause"
                ' Unlike ConvertRfidDetail, the cause code is remapped regardless of serial
                ' length.
                .CauseId = GetRFIDCauseId(targetRow(numRfidDetail.CauseId))
                .UserUpdte = targetRow(numRfidDetail.UserUpdte)

                '-------------------------------------------------------
                ' 測定No
                setItemName = "Measurement No"
                .CalcNo = TrimQuotes(targetRow(numRfidDetail.CalcNo))

                '-------------------------------------------------------
                ' 測定者ID
                setItemName = "HCP ID"
                calcUserIdLen = Integer.Parse(targetRow(numRfidDetail.CIdLength))
                .CalcUserId = TrimQuotes(targetRow(numRfidDetail.CalcUserId))
                .CalcUserId = .CalcUserId.Substring(0, calcUserIdLen)

                '-------------------------------------------------------
                ' 患者ID
                setItemName = "Patient ID"
                patientIdLen = Integer.Parse(targetRow(numRfidDetail.PIdLength))
                .PatientId = TrimQuotes(targetRow(numRfidDetail.PatientId))
                .PatientId = .PatientId.Substring(0, patientIdLen)
                '空白のみの場合はトリム
                If patientIdLen = 15 Then
                    ' A 15-character patient ID made only of spaces becomes an empty string, while
                    ' shorter all-space IDs are kept as they are.
                    If .PatientId = StrDup(15, " ") Then
                        .PatientId = Trim(.PatientId)
                    End If
                End If

                'オーダー番号
                setItemName = "Request number"
                ' The order number follows the length-then-cut rule. The unread flag is taken
                ' directly from its column after collapsing doubled quotes, rather than derived
                ' from the number as the HID path does.
                calcOrderNoLen = Integer.Parse(targetRow(numRfidDetail.OIdLength))
                .OrderNo = TrimQuotes(targetRow(numRfidDetail.OrderNo))
                .OrderNo = .OrderNo.Substring(0, calcOrderNoLen)
                .OrderUnreadFlg = TrimQuotes(targetRow(numRfidDetail.OrderUnreadFlg))

                '-------------------------------------------------------
                ' Lot No
                setItemName = "Lot No."
                ' The lot number is cut by its length column without TrimQuotes, as in
                ' ConvertRfidDetail.
                lotNoLen = Integer.Parse(targetRow(numRfidDetail.lIdLength))
                .LotNo = targetRow(numRfidDetail.LotNo)
                .LotNo = .LotNo.Substring(0, lotNoLen)


                '-------------------------------------------------------
                ' 有効期限
                setItemName = "Expiration date"
                .ExproationNengetu = targetRow(numRfidDetail.ExproationNengetu)

                '-------------------------------------------------------
                ' 測定SEQ
                setItemName = "Measurement sequence number"
                .CalcSeqNo = targetRow(numRfidDetail.CalcSeqNo)


                '-------------------------------------------------------
                ' 測定者認証 
                setItemName = "Authorization of HCP"
                .MeasUserAuth = targetRow(numRfidDetail.MeasUserAuth)

                '-------------------------------------------------------
                ' 患者認証 
                setItemName = "Authorization of patient"
                .PatientAuth = targetRow(numRfidDetail.PatientAuth)

                '-------------------------------------------------------
                '削除データ
                .IsDelete = False

                '-------------------------------------------------------
                '登録データ
                '　　編集ボタン活性フラグ
                .EditBtnType = Structures.EditBtnType.None

                '最終測定SEQ
                LastMeasSeq = .CalcSeqNo

            End With

        Catch ex As Exception
            ' A row failure is reported with its row number and item, shown, and rethrown to
            ' ConvertOrderRfidDataList, which logs it again.
            LogLib.LogWriter.WriteActionLog(
               LogLib.LogWriter.OccuerdPointID.POCT_ACTION,
               CLASS_NAME,
               System.Diagnostics.EventLogEntryType.Error,
               ex.Message)

            Common.Log.AddErrLog(ex, "Unable to convert glucose data on the " & _
                                 prmRowNo & "th line from RFID(request No.)." & _
                                 "Item:" & setItemName)

            Common.MSGB.OpenMessageForm("Unable to convert glucose data on the " & _
                 prmRowNo & "th line from RFID(request No.)." & vbCrLf & "Item:" & _
                 setItemName & vbCrLf & ex.Message)
            Throw
        End Try

        Return BGDataList

    End Function

End Class
