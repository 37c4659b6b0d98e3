Imports POCTMng.Common

''' <summary>
''' 一覧の行（POCTCalcData / POCTReserveCalcData / OrderCalcData / OrderReserveCalcData）の変換と保存
''' </summary>
''' <remarks>
''' The four row classes of the reading lists carry the same reading fields under the same names; the
''' conversions here read and write them late-bound, so that one copy serves the four view-models.
''' </remarks>
Friend Module CalcDataConvert

    ''' <summary>
    ''' Class name written to the action log when a DATA_HINKAI insert fails.
    ''' </summary>
    Private Const CLASS_NAME As String = "CalcDataConvert"

    ''' <summary>
    ''' 測定データ（BGDataDetail）を一覧の行に移す
    ''' </summary>
    ''' <param name="row">一覧の行</param>
    ''' <param name="prmDetail">測定データ</param>
    ''' <param name="prmSerialNo">機器シリアル番号</param>
    Friend Sub SetRow(ByVal row As Object, ByVal prmDetail As POCTDataDao.BGDataUnit.BGDataDetail, ByVal prmSerialNo As String)
        ' Every member access on row is late-bound, so a row type that lacks one of these members
        ' fails at run time with MissingMemberException, not at compile time.
        With prmDetail
            ' Mark first: the send setters apply its rule (Control, Delete, TmpErr are never sent).
            row.Mark = .Mark
            row.SerialNo = prmSerialNo
            row.PatientId = .PatientId
            row.PatientName = .PatientName
            row.CalcId = .CalcUserId
            row.CalcName = .MeasUserName
            ' Both auth types are kept on the row as the enum's numeric value in text; ToUnRegist
            ' later writes them unchanged to the status columns.
            row.MeasUserAuthType = CStr(CInt(.MeasUserAuthType))
            row.PatientAuthType = CStr(CInt(.PatientAuthType))
            ' The date is kept as yyyy/MM/dd text, and UpdatePatients sorts on this text; that
            ' matches date order because the fields are fixed-width, most significant first.
            row.CalcDate = .CalcDateValue.ToString("yyyy/MM/dd")
            ' Only the first four characters of the time value are formatted; any further
            ' characters are not carried onto the row.
            row.CalcTime = Common.Text.GetFormatTime(Left(.CalcTimeValue, 4))
            row.CalcDispTime = row.CalcTime
            row.CalcGlucose = CInt(.GlucoseValue)
            row.MarkDivName = ExSMBG.Hinkai.GetDivNameShort(.Mark)
            row.CauseId = .CauseId
            ' The cause name depends on both the glucose value and the cause ID.
            row.CauseName = POCTCommon.GetCauseName(CInt(.GlucoseValue), .CauseId)
            row.HLDiv = .HiLoDiv
            row.LotNo = .LotNo
            row.CalcSeq = .CalcSeqNo

            ' A fresh list is built for every row, with one item for each integer from
            ' TimeZoneDiv.None to TimeZoneDiv.LateNight inclusive, whose Id is that integer in
            ' text.
            Dim tzList As New List(Of CombItem)
            For tz As Integer = Structures.TimeZoneDiv.None To Structures.TimeZoneDiv.LateNight
                tzList.Add(New CombItem With {.Id = CStr(tz), .Name = Common.Text.GetTimezoneAllNameByID(CStr(tz))})
            Next
            row.TimeZoneList = tzList
            row.TimeZoneListIndex = CInt(POCTCommon.SetTimeZoneId(CStr(.TimeZoneId)))
            row.TimeZoneName = .TimeZoneName
            row.TimeZoneIsEnabled = True

            ' 送信: on unless the edit state (Reserve, Unread, NG) or the mark turns it off.
            row.IsSendEnabled = True
            ' Mark was assigned first and EditBtnType comes just after these defaults, so whatever
            ' the row's setters derive from them is applied on top of True.
            row.IsSend = True
            row.EditBtnType = .EditBtnType
            row.IsEditBtnEnabled = True
            row.IsDelete = .IsDelete

            ' Alerts are collected in the order same date-time, high, low; every "0" character in
            ' the high and low templates is replaced by the threshold, and the texts are joined
            ' with CRLF.
            Dim msg As New List(Of String)
            If .IsAlertSameMeasDatetime Then msg.Add(POCTCommon.AlertMessageCon)
            If .IsAlertHighValueOver Then msg.Add(POCTCommon.AlertMessageHighValueOver.Replace("0", .AlertHighValue))
            If .IsAlertLowValueUnder Then msg.Add(POCTCommon.AlertMessageLowValueUnder.Replace("0", .AlertLowValue))
            row.IsAlert = msg.Count > 0
            row.AlertMessage = String.Join(vbCrLf, msg)
        End With
    End Sub

    ''' <summary>
    ''' 表示用の血糖値
    ''' </summary>
    ''' <param name="prmGlucose">血糖値（mg/dL）</param>
    ''' <param name="prmUnitFlg">INF_MASTER.UNIT_FLG（"1": mg/dL、以外: mmol/L）</param>
    Friend Function GetGlucoseDisp(ByVal prmGlucose As Integer, ByVal prmUnitFlg As String) As String
        ' Flag "1" formats the mg/dL integer with no decimals, so 105 gives "105"; any other flag,
        ' empty included, uses the mmol/L display from Common.MathCalc.
        If prmUnitFlg = "1" Then
            Return prmGlucose.ToString("f0")
        End If
        Return Common.MathCalc.GetTransValuemmolDisp(prmGlucose)
    End Function

    ''' <summary>
    ''' 一覧の行を DATA_HINKAI のレコードにする
    ''' </summary>
    ''' <param name="row">一覧の行</param>
    ''' <param name="prmOrderNo">オーダー番号（オーダー以外は空）</param>
    ''' <param name="prmOrderDate">オーダー日（yyyyMMdd、オーダー以外は空）</param>
    Friend Function ToHinkai(ByVal row As Object, ByVal prmOrderNo As String, ByVal prmOrderDate As String) As DataHinkaiDao.DataHinkai
        ' Builds the record only; nothing is written here, and RegistHinkai is what inserts it.
        Dim rec As New DataHinkaiDao.DataHinkai
        Dim patientId As String = row.PatientId
        Dim measDay As String = Common.Text.GetDateYMD(row.CalcDate)

        ' The day a late-night reading counts for follows the patient's time zones (as CALRITIX does).
        Dim tzDao As New DataTimeZoneDao
        tzDao.LoadByPatientId(patientId)

        With rec
            .PatientId = patientId
            .MeasDay = measDay
            .MeasTime = Common.Text.GetConvertTimeToString(row.CalcTime)
            ' Seq is fixed at 0 and Meal is empty for every row converted here.
            .Seq = 0
            .Glucose = row.CalcGlucose
            .Meal = ""
            ' Mark is stored as the enum's numeric value in text, the same form used in ToUnRegist
            ' and in the order-unregistered record.
            .Mark = CStr(CInt(row.Mark))
            ' SaveDay is derived from MeasDay together with the MeasTime set above, so MeasTime
            ' has to be assigned before this line in the With block.
            .SaveDay = tzDao.GetMeasDate(CDate(Common.Text.GetDateByDigit8(measDay)), .MeasTime).ToString("yyyyMMdd")
            ' The row's TimeZoneId fills both Save_Tz and MeasTz, and SerialNo likewise fills both
            ' SerialNo and BcrUnitSerial.
            .Save_Tz = row.TimeZoneId
            .InputFlg = Structures.InputFlgDiv.Normal
            .MeasSeq = row.CalcSeq
            .SerialNo = row.SerialNo
            .CauseFlg = row.CauseId
            .DtRevisionTarget = ""
            .DtRevisionApply = ""
            .MeasTz = row.TimeZoneId
            .HLFlg = row.HLDiv
            .MeasUserId = row.CalcId
            .BcrUnitSerial = row.SerialNo
            ' HOSTSEND_FLG: 0 to send to the EHR, 9 not to send (as the auto-print rows).
            .HostSendFlg = If(CBool(row.IsSend), "0", "9")
            .SensorLotNo = row.LotNo
            ' RegistDate is local time to the second, while the sync stamps are UTC to the
            ' millisecond; SyncKeyDateTime copies SyncEnTDateTime, so both hold the same instant.
            .RegistDate = Common.Text.GetNow_yyyyMMddHHmmss()
            .SyncEnTDateTime = TimeZoneInfo.ConvertTimeToUtc(Now).ToString("yyyyMMddHHmmssfff")
            .SyncKeyDateTime = .SyncEnTDateTime
            ' Non-order callers pass an empty order number and date.
            .OrderNo = prmOrderNo
            .OrderDate = prmOrderDate
        End With
        Return rec
    End Function

    ''' <summary>
    ''' 一覧の行を DATA_POCT_UNREGIST（保留データ）のレコードにする
    ''' </summary>
    ''' <param name="row">一覧の行</param>
    ''' <param name="prmProductCd">機器コード</param>
    ''' <param name="prmSoftVer">ソフトバージョン</param>
    ''' <param name="prmOrderNo">オーダー番号（オーダー以外は空）</param>
    Friend Function ToUnRegist(ByVal row As Object, ByVal prmProductCd As String, ByVal prmSoftVer As String, ByVal prmOrderNo As String) As DataPoctUnRegistDao.Record
        ' The held record carries TermId = MachineName, which is the key
        ' Application.ReserveDataOpen uses to load this terminal's held readings.
        Dim rec As New DataPoctUnRegistDao.Record
        With rec
            .SerialNo = row.SerialNo
            .MeasDay = Common.Text.GetDateYMD(row.CalcDate)
            .MeasTime = Common.Text.GetConvertTimeToString(row.CalcTime)
            .MeasSeq = row.CalcSeq
            .ProductCd = prmProductCd
            .PatientId = row.PatientId
            .MeasUserid = row.CalcId
            .Glucose = row.CalcGlucose
            .HlFlg = row.HLDiv
            .Mark = CStr(CInt(row.Mark))
            .MeasTz = row.TimeZoneId
            .CauseFlg = row.CauseId
            .SensorLotno = row.LotNo
            ' The auth type strings set by SetRow become the patient and HCP ID status columns.
            .PatientIdStatus = row.PatientAuthType
            .MeasUseridStatus = row.MeasUserAuthType
            .RegistDatetime = Common.Text.GetNow_yyyyMMddHHmmss()
            .SoftVer = prmSoftVer
            .TermId = Environment.MachineName
            .OrderNo = prmOrderNo
        End With
        Return rec
    End Function

    ''' <summary>
    ''' 保留にする行か（患者・測定者が未確定: Reserve / Unread / NG）
    ''' </summary>
    Friend Function IsReserveRow(ByVal row As Object) As Boolean
        ' Any other EditBtnType value, including one outside the enum, gives False.
        Select Case CType(row.EditBtnType, Structures.EditBtnType)
            Case Structures.EditBtnType.Reserve, Structures.EditBtnType.Unread, Structures.EditBtnType.NG
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' 1行を DATA_HINKAI に登録する（未登録の患者・測定者の登録、送信端末、病棟の測定者履歴を含む）
    ''' </summary>
    ''' <param name="prmCom">共通処理</param>
    ''' <param name="row">一覧の行</param>
    ''' <param name="prmProductCd">機器コード</param>
    ''' <param name="prmOrderNo">オーダー番号（オーダー以外は空）</param>
    ''' <param name="prmOrderDate">オーダー日（yyyyMMdd、オーダー以外は空）</param>
    ''' <returns>登録できたか</returns>
    Friend Function RegistHinkai(ByVal prmCom As POCTCommon, ByVal row As Object, ByVal prmProductCd As String, ByVal prmOrderNo As String, ByVal prmOrderDate As String) As Boolean
        ' One timestamp is shared by the patient and HCP registrations of this row; the local name
        ' hides the Now function inside this method.
        Dim now As String = Common.Text.GetNow_yyyyMMddHHmmss()
        Dim patientId As String = row.PatientId
        Dim userId As String = row.CalcId

        Using patientDao As New DataPatientDao
            ' Steps run in the order patient, HCP, DATA_HINKAI; a False at any step returns at
            ' once, so later steps do not run and earlier ones are not reversed here.
            If Not patientDao.IsExsitsPatient(patientId) Then
                If Not prmCom.RegistPatientInfo(patientId, now) Then Return False
            End If
        End Using
        ' The HCP is registered only when IsUserIdNoread returns False for this ID.
        If Not prmCom.IsUserIdNoread(userId) Then
            If Not prmCom.RegistByUserId(userId, now) Then Return False
        End If

        Dim rec As DataHinkaiDao.DataHinkai = ToHinkai(row, prmOrderNo, prmOrderDate)
        Using hinkaiDao As New DataHinkaiDao
            ' On insert failure the patient ID, measurement day and time are logged before
            ' returning False.
            If Not hinkaiDao.Regist(rec) Then
                LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, "DATA_HINKAI regist failed: " & rec.PatientId & " " & rec.MeasDay & rec.MeasTime)
                Return False
            End If
        End Using

        ' These follow-ups run only after a successful insert, and their outcomes do not change
        ' the return value.
        prmCom.RegistInfPoctSendTermRec(prmProductCd, rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.MeasSeq)
        prmCom.UpdateReserveMeasUser(userId)
        Return True
    End Function

    ''' <summary>
    ''' オーダーの行を保存する: オーダーのない番号は DATA_ORDER_UNREGIST へ、ある番号は DATA_HINKAI へ
    ''' （同じオーダーの測定があれば DATA_HINKAI_LOG に移して置き換え）、オーダーを完了にする
    ''' </summary>
    ''' <param name="prmCom">共通処理</param>
    ''' <param name="row">オーダーの行（OrderCalcData / OrderReserveCalcData）</param>
    ''' <param name="prmProductCd">機器コード</param>
    ''' <param name="prmSoftVer">ソフトバージョン</param>
    ''' <param name="refOrderUnRegist">DATA_ORDER_UNREGIST に登録するレコード（ここに足す）</param>
    ''' <returns>DATA_HINKAI に登録したか（オーダー未登録の行は False）。失敗は例外</returns>
    Friend Function RegistOrderRow(ByVal prmCom As POCTCommon, ByVal row As Object, ByVal prmProductCd As String, ByVal prmSoftVer As String,
                                   ByVal refOrderUnRegist As List(Of DataOrderUnRegistDao.Record)) As Boolean
        ' OrderNo, OrderDate and IsExistsOrderNo are late-bound, so only the order row types can
        ' be passed here.
        Dim orderNo As String = row.OrderNo
        Dim orderDate As String = Common.Text.GetDateYMD(row.OrderDate)

        ' With no known order or an order date that converts to empty, the row is only added to
        ' refOrderUnRegist for the caller to write; nothing goes to DATA_HINKAI and False is
        ' returned.
        If Not CBool(row.IsExistsOrderNo) OrElse orderDate = "" Then
            Dim rec As New DataOrderUnRegistDao.Record
            With rec
                .TermId = Environment.MachineName
                .ProductCd = prmProductCd
                .SerialNo = row.SerialNo
                .OrderNo = orderNo
                .PatientId = row.PatientId
                .MeasUserid = row.CalcId
                .MeasDay = Common.Text.GetDateYMD(row.CalcDate)
                .MeasTime = Common.Text.GetConvertTimeToString(row.CalcTime)
                .MeasSeq = row.CalcSeq
                .Glucose = CStr(row.CalcGlucose)
                .HlFlg = row.HLDiv
                .Mark = CStr(CInt(row.Mark))
                .MeasTz = row.TimeZoneId
                .CauseFlg = row.CauseId
                .SensorLotno = row.LotNo
                .SoftVer = prmSoftVer
                .RegistDatetime = Common.Text.GetNow_yyyyMMddHHmmss()
                .HostSendFlg = If(CBool(row.IsSend), "0", "9")
                ' The order date is stored empty in this record even when the row carried one.
                .OrderDate = ""
            End With
            refOrderUnRegist.Add(rec)
            POCTCommon.Output_LocalWarnLogMsg_NoOrderNo(orderNo, orderDate)
            Return False
        End If

        Using hinkaiDao As New DataHinkaiDao
            ' An existing measurement for the same order is copied to DATA_HINKAI_LOG before it is
            ' deleted, so the replaced reading stays in the log; either failure throws instead of
            ' returning False.
            If hinkaiDao.IsExistsOrderNo(orderNo, orderDate) Then
                POCTCommon.Output_LocalWarnLogMsg_ExistsSameOrder(orderNo, orderDate, row.PatientId)
                Using logDao As New DataHinkaiLogDao
                    If Not logDao.SelectInsertfromDataHinkaibyOrderNo(orderNo, orderDate) Then Throw New Exception("DATA_HINKAI_LOG: " & orderNo)
                End Using
                If Not hinkaiDao.DeleteByOrderNo(orderNo, orderDate) Then Throw New Exception("DATA_HINKAI delete: " & orderNo)
            End If
        End Using

        ' Failure throws so the caller gets an exception; False is returned only on the no-order
        ' path above.
        If Not RegistHinkai(prmCom, row, prmProductCd, orderNo, orderDate) Then Throw New Exception("DATA_HINKAI: " & orderNo)
        Using orderDao As New DataOrderDao
            ' The order is marked complete only after the new DATA_HINKAI row is in place.
            orderDao.UpdateCompletebyKey(orderNo, orderDate)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' 保存した患者の最終測定（日付・時刻・追番）と来院履歴を更新する
    ''' </summary>
    ''' <param name="prmCom">共通処理</param>
    ''' <param name="prmSavedRows">DATA_HINKAI に登録した行</param>
    Friend Sub UpdatePatients(ByVal prmCom As POCTCommon, ByVal prmSavedRows As List(Of Object))
        ' Rows are grouped by patient ID text, so each patient gets exactly one PatientInfoUpdate
        ' call.
        For Each patientRows In prmSavedRows.GroupBy(Function(r) CStr(r.PatientId))
            ' Sorted by the text CalcDate & CalcTime; for one patient with an earlier and a later
            ' reading on the same day, the first date comes from the earlier row and the last
            ' date, time and sequence from the later one, and equal keys keep input order because
            ' OrderBy is stable.
            Dim ordered = patientRows.OrderBy(Function(r) CStr(r.CalcDate) & CStr(r.CalcTime)).ToList()
            Dim first As Object = ordered.First()
            Dim last As Object = ordered.Last()
            prmCom.PatientInfoUpdate(patientRows.Key, first.CalcDate, last.CalcDate, last.CalcTime, last.CalcSeq)
        Next
    End Sub

End Module
