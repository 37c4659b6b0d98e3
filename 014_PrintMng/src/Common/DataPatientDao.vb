Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports PrintMng.Common.Text
Imports PrintMng.Common.Com

Namespace Common

    '/// <summary>
    '/// INF_PATIENTを操作するクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class DataPatientDao
        Inherits BaseDao


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataPatients As New List(Of DataPatient)

        ''' <summary>登録・更新・削除が失敗したときのメッセージ</summary>
        Public Property ErrorMsg As String = ""

        ''' <summary>
        ''' コンストラクタ（接続は BaseDao の既定のもの）
        ''' </summary>
        Public Sub New()
            _TableName = "INF_PATIENT"
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="prmDB">Dbオブジェクト</param>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "INF_PATIENT"
        End Sub

        ''' <summary>
        ''' Returns the list held by this object, not a copy. Changes the caller makes to it also
        ''' change what GetRecord and GetRecordCount see.
        ''' </summary>
        Public Function GetAll() As List(Of DataPatient)
            Return Me.DataPatients
        End Function

        ''' <summary>
        ''' Idx is converted with CInt. An index outside 0 to GetRecordCount() - 1 throws
        ''' ArgumentOutOfRangeException, and a value that cannot be converted to an integer throws
        ''' before the list is read.
        ''' </summary>
        Public Function GetRecord(ByVal Idx As Object) As DataPatient
            Return Me.DataPatients(CInt(Idx))
        End Function

        Public Function GetRecordCount() As Integer
            Return Me.DataPatients.Count
        End Function


        ''' <summary>
        ''' PatientID is the key. The 40 text fields after it map by position to TextColumns through
        ''' GetTextValues and SetTextValues. NormalMax and NormalMin are handled separately as
        ''' integers.
        ''' </summary>
        Public Class DataPatient
            Public PatientID As String
            Public PatientNm As String
            Public MailAddr As String
            Public FaxNo As String
            Public ReportFlg As String
            Public RegistDate As String
            Public NameKana As String
            Public NameKanji As String
            Public Seibetu As String
            Public Birthday As String
            Public PostNo As String
            Public Address As String
            Public TelNo As String
            Public RenrakuName As String
            Public RenrakuTel As String
            Public RenrakuKankei As String
            Public CardSerial As String
            Public DmType As String
            ''' <summary>
            ''' The range limits are plain integers, so a patient whose limits were never filled in
            ''' holds 0 for both.
            ''' </summary>
            Public NormalMax As Integer
            Public NormalMin As Integer
            Public StartTz As String
            Public RangeTz As String
            Public LastMeterDate As String
            Public LastMeterTime As String
            Public LastMeasStDate As String
            Public LastMeterCode As String
            Public TenkiKbn As String
            Public LastDownLoad As String
            Public MeterCode As String
            Public SaveDateTime As String
            Public MeterDataDisp As String
            Public SMtDataDisp As String
            Public NyugaiFlg As String
            Public LastMeasSeq As String
            Public NyuinDate As String
            Public TaiinDate As String
            Public ByotoCode As String
            Public RoomNo As String
            Public eSMBGID As String
            Public LastMeasDate As String
            Public ProtocolNo As String
            Public LastConfirmDateTime As String
            Public LastAccessDateTime As String
        End Class

        ''' <summary>
        ''' Returns the PATIENT_NM for the given ID. An unknown ID gives an empty string. A stored
        ''' null name is passed through NullConvertNothing instead of taking that path.
        ''' </summary>
        Public Function GetPatientName(ByVal prmPatientId As String) As String
            Dim sql As String = ""
            Dim patientName As String

            ' Single quotes in the ID are doubled so the value cannot end the SQL literal early.
            sql = "SELECT PATIENT_NM FROM INF_PATIENT WHERE PATIENT_ID='" & Replace(prmPatientId, "'", "''") & "'"

            Dim dt As DataTable = DB.GetDataTable(sql)
            If dt.Rows.Count > 0 Then
                patientName = CStr(Text.NullConvertNothing(dt.Rows(0).Item("PATIENT_NM")))

                Return patientName
            End If
            Return ""
        End Function

        ''' <summary>
        ''' INF_PATIENT の文字列カラム。GetTextValues / SetTextValues のフィールドと同じ順。
        ''' </summary>
        Private Shared ReadOnly TextColumns As String() = {
            "PATIENT_NM", "MAIL_ADDR", "FAX_NO", "REPORT_FLG", "REGIST_DATE", "NAME_KANA", "NAME_KANJI",
            "SEIBETU", "BIRTHDAY", "POST_NO", "ADDRESS", "TEL_NO", "RENRAKU_NAME", "RENRAKU_TEL",
            "RENRAKU_KANKEI", "CARD_SERIAL", "DM_TYPE", "START_TZ", "RANGE_TZ", "LAST_METER_DATE",
            "LAST_METER_TIME", "LAST_MEAS_ST_DATE", "LAST_METER_CODE", "TENKI_KBN", "LAST_DOWNLOAD",
            "METER_CODE", "SAVE_DATETIME", "METER_DATA_DISP", "SMT_DATA_DISP", "NYUGAI_FLG", "LAST_MEAS_SEQ",
            "NYUIN_DATE", "TAIIN_DATE", "BYOTO_CODE", "ROOM_NO", "ESMBG_ID", "LAST_MEAS_DATE", "PROTOCOL_ID",
            "CONFIRM_DATETIME", "LAST_ACCESS_DATETIME"}

        ''' <summary>
        ''' The order must match TextColumns exactly, because each column name is found by index.
        ''' The names differ in places, so ProtocolNo is written to PROTOCOL_ID and
        ''' LastConfirmDateTime to CONFIRM_DATETIME.
        ''' </summary>
        Private Shared Function GetTextValues(ByVal rec As DataPatient) As String()
            With rec
                Return New String() {
                    .PatientNm, .MailAddr, .FaxNo, .ReportFlg, .RegistDate, .NameKana, .NameKanji,
                    .Seibetu, .Birthday, .PostNo, .Address, .TelNo, .RenrakuName, .RenrakuTel,
                    .RenrakuKankei, .CardSerial, .DmType, .StartTz, .RangeTz, .LastMeterDate,
                    .LastMeterTime, .LastMeasStDate, .LastMeterCode, .TenkiKbn, .LastDownLoad,
                    .MeterCode, .SaveDateTime, .MeterDataDisp, .SMtDataDisp, .NyugaiFlg, .LastMeasSeq,
                    .NyuinDate, .TaiinDate, .ByotoCode, .RoomNo, .eSMBGID, .LastMeasDate, .ProtocolNo,
                    .LastConfirmDateTime, .LastAccessDateTime}
            End With
        End Function

        ''' <summary>
        ''' v must hold 40 entries in TextColumns order, and index 39 is the last one read.
        ''' </summary>
        Private Shared Sub SetTextValues(ByVal rec As DataPatient, ByVal v As String())
            With rec
                .PatientNm = v(0) : .MailAddr = v(1) : .FaxNo = v(2) : .ReportFlg = v(3) : .RegistDate = v(4)
                .NameKana = v(5) : .NameKanji = v(6) : .Seibetu = v(7) : .Birthday = v(8) : .PostNo = v(9)
                .Address = v(10) : .TelNo = v(11) : .RenrakuName = v(12) : .RenrakuTel = v(13)
                .RenrakuKankei = v(14) : .CardSerial = v(15) : .DmType = v(16) : .StartTz = v(17)
                .RangeTz = v(18) : .LastMeterDate = v(19) : .LastMeterTime = v(20) : .LastMeasStDate = v(21)
                .LastMeterCode = v(22) : .TenkiKbn = v(23) : .LastDownLoad = v(24) : .MeterCode = v(25)
                .SaveDateTime = v(26) : .MeterDataDisp = v(27) : .SMtDataDisp = v(28) : .NyugaiFlg = v(29)
                .LastMeasSeq = v(30) : .NyuinDate = v(31) : .TaiinDate = v(32) : .ByotoCode = v(33)
                .RoomNo = v(34) : .eSMBGID = v(35) : .LastMeasDate = v(36) : .ProtocolNo = v(37)
                .LastConfirmDateTime = v(38) : .LastAccessDateTime = v(39)
            End With
        End Sub

        ''' <summary>
        ''' 患者IDで読み込む
        ''' </summary>
        Public Sub LoadByPatientId(ByVal prmPatientId As String)
            ' Loading replaces the held list, even when no row matches and the new list is empty.
            Dim sql As String = "SELECT * FROM " & _TableName & " WHERE PATIENT_ID = ?"
            ' The ID is passed as a parameter rather than joined into the SQL text as in
            ' GetPatientName.
            Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmPatientId})

            DataPatients = New List(Of DataPatient)
            For Each row As DataRow In dt.Rows
                Dim rec As New DataPatient
                ' Each column passes through NullConvert before CStr, so null cells do not reach
                ' the fields as DBNull.
                rec.PatientID = CStr(Text.NullConvert(row.Item("PATIENT_ID")))
                Dim values(TextColumns.Length - 1) As String
                ' Columns are read by the names in TextColumns, so a result that lacks any of them
                ' makes row.Item throw.
                For i As Integer = 0 To TextColumns.Length - 1
                    values(i) = CStr(Text.NullConvert(row.Item(TextColumns(i))))
                Next
                SetTextValues(rec, values)
                ' Null range limits become 0, the same value an unset field holds.
                rec.NormalMax = If(IsDBNull(row.Item("NORMAL_MAX")), 0, CInt(row.Item("NORMAL_MAX")))
                rec.NormalMin = If(IsDBNull(row.Item("NORMAL_MIN")), 0, CInt(row.Item("NORMAL_MIN")))
                DataPatients.Add(rec)
            Next
        End Sub

        ''' <summary>
        ''' 患者IDが登録済みか
        ''' </summary>
        Public Function IsExsitsPatient(ByVal prmPatientId As String) As Boolean
            Dim sql As String = "SELECT PATIENT_ID FROM " & _TableName & " WHERE PATIENT_ID = ?"
            ' Any matching row gives True. NullConvert is applied to the ID before it is used as
            ' the parameter.
            Return DB.GetDataTable(sql, New Object() {Text.NullConvert(prmPatientId)}).Rows.Count > 0
        End Function

        ''' <summary>
        ''' レコードセット
        ''' </summary>
        Public Sub SetRecord(ByVal prmDataPatients As List(Of DataPatient))
            ' The caller's list is kept by reference. Later changes the caller makes to it, and
            ' changes made by SetLastAccessDateTime, act on the same records.
            Me.DataPatients = prmDataPatients
        End Sub

        ''' <summary>
        ''' セットしたレコードすべての最終アクセス日時を設定する（Regist の前に呼ぶ）
        ''' </summary>
        Public Sub SetLastAccessDateTime(ByVal prmLastAccessDateTime As String)
            ' Every record in the held list gets the same value. Regist or Update() then writes it
            ' as LAST_ACCESS_DATETIME.
            For Each rec As DataPatient In Me.DataPatients
                rec.LastAccessDateTime = prmLastAccessDateTime
            Next
        End Sub

        ''' <summary>
        ''' 登録処理（セットしたレコードを、患者IDがあれば更新、なければ追加）
        ''' </summary>
        ''' <returns>True:登録成功 False:登録失敗（ErrorMsg にメッセージ）</returns>
        Public Function Regist() As Boolean
            Try
                For Each rec As DataPatient In Me.DataPatients
                    Dim ret As Boolean
                    ' Each record is checked on its own, so one list can mix new and existing
                    ' patients.
                    If IsExsitsPatient(rec.PatientID) Then
                        ret = Update(rec)
                    Else
                        ret = Insert(rec)
                    End If
                    ' The loop stops at the first failure. Records earlier in the list have
                    ' already been written by then, and Insert or Update has set ErrorMsg.
                    If Not ret Then
                        Return False
                    End If
                Next
                Return True
            Catch ex As Exception
                ' Only an exception thrown outside Insert and Update, such as one from
                ' IsExsitsPatient, reaches here.
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 追加（Nothing のカラムは空文字で入る）
        ''' </summary>
        Public Function Insert(ByVal prmRec As DataPatient) As Boolean
            Try
                Dim values As New List(Of Object)
                ' values holds PATIENT_ID, the 40 text columns and the two range limits, in the
                ' order of the column list. That is 43 values in all, so 43 placeholders are
                ' generated.
                values.Add(Text.NullConvert(prmRec.PatientID))
                For Each value As String In GetTextValues(prmRec)
                    values.Add(Text.NullConvert(value))
                Next
                ' The range limits are sent as integers, so a patient whose limits were never set
                ' is stored with 0.
                values.Add(prmRec.NormalMax)
                values.Add(prmRec.NormalMin)

                Dim sql As String = "INSERT INTO " & _TableName & " (PATIENT_ID, " & String.Join(", ", TextColumns) & ", NORMAL_MAX, NORMAL_MIN)"
                sql &= " VALUES (" & String.Join(", ", Enumerable.Repeat("?", values.Count)) & ")"
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to add " & _TableName & "."
                    Return False
                End If
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 更新（患者IDの行の、Nothing でない文字列フィールドのカラムだけを書き換える）
        ''' </summary>
        ''' <remarks>
        ''' A record made with New and filled in part (the EHR update) changes only those columns; a
        ''' loaded record writes them all. NORMAL_MAX/NORMAL_MIN are written only by Insert.
        ''' </remarks>
        Public Function Update(ByVal prmRec As DataPatient) As Boolean
            Try
                Dim sets As New List(Of String)
                Dim values As New List(Of Object)
                ' A field that is Nothing is left out of SET, but an empty string is still
                ' written. A record from GetLightPatientRec therefore replaces every text column.
                Dim textValues As String() = GetTextValues(prmRec)
                For i As Integer = 0 To TextColumns.Length - 1
                    If textValues(i) IsNot Nothing Then
                        sets.Add(TextColumns(i) & " = ?")
                        values.Add(textValues(i))
                    End If
                Next
                ' When every text field is Nothing, nothing is sent and True is returned.
                If sets.Count = 0 Then
                    Return True
                End If
                ' The patient ID is added last to fill the WHERE placeholder that follows the SET
                ' values.
                values.Add(Text.NullConvert(prmRec.PatientID))

                ' For a record with only PatientNm and TelNo set, this gives SET PATIENT_NM = ?,
                ' TEL_NO = ? WHERE PATIENT_ID = ? with three values.
                Dim sql As String = "UPDATE " & _TableName & " SET " & String.Join(", ", sets) & " WHERE PATIENT_ID = ?"
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to update " & _TableName & "."
                    Return False
                End If
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' セットした（または読み込んだ）レコードを更新する
        ''' </summary>
        Public Function Update() As Boolean
            ' Stops at the first record that fails, and records before it remain updated.
            For Each rec As DataPatient In Me.DataPatients
                If Not Update(rec) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' 最終アクセス日時を更新する
        ''' </summary>
        Public Function updateLastAccessTime(ByVal prmPatientId As String, ByVal prmLastAccessDateTime As String) As Boolean
            ' Only LAST_ACCESS_DATETIME is written here, unlike SetLastAccessDateTime, which
            ' changes records in memory for a later Regist.
            Dim sql As String = "UPDATE " & _TableName & " SET LAST_ACCESS_DATETIME = ? WHERE PATIENT_ID = ?"
            Try
                Return DB.ExecuteSQL(sql, New Object() {Text.NullConvert(prmLastAccessDateTime), Text.NullConvert(prmPatientId)})
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 新規患者用の最小限のレコード（患者ID、カードシリアル "0"、入院外来区分 "2"、他は空文字）
        ''' </summary>
        Public Shared Function GetLightPatientRec(ByVal prmPatientId As String) As DataPatient
            Dim rec As New DataPatient
            ' All 40 text fields start as empty strings, so Update writes every column for this
            ' record. The ID, card serial and in/out flag are set afterwards so that SetTextValues
            ' does not overwrite them.
            Dim values(TextColumns.Length - 1) As String
            For i As Integer = 0 To values.Length - 1
                values(i) = ""
            Next
            SetTextValues(rec, values)
            rec.PatientID = prmPatientId
            rec.CardSerial = "0"
            ' "2" is also the value that DeletePatientInfoNoDataHinkai and GetDeleteAllPatientData
            ' select, so a new patient made here who has no readings can be removed by them.
            rec.NyugaiFlg = "2"
            Return rec
        End Function

        ''' <summary>
        ''' 退院（入院外来区分 "2"）で測定データがなく、最終アクセスが指定日時より前の患者を削除する
        ''' </summary>
        ''' <param name="prmMinDate">この日時（yyyyMMddHHmmss）より前のアクセスが対象</param>
        Public Function DeletePatientInfoNoDataHinkai(ByVal prmMinDate As String) As Boolean
            Dim sql As String = "DELETE FROM " & _TableName & " WHERE NYUGAI_FLG = '2'"
            ' The comparison is on text, so prmMinDate must use the same layout as the stored
            ' value. A null LAST_ACCESS_DATETIME never satisfies <, so those patients are kept.
            sql &= " AND LAST_ACCESS_DATETIME < ?"
            ' The correlated subquery refers to the outer table by its name, which is why
            ' _TableName appears on both sides.
            sql &= " AND NOT EXISTS (SELECT * FROM DATA_HINKAI WHERE DATA_HINKAI.PATIENT_ID = " & _TableName & ".PATIENT_ID)"
            Try
                ' Returns the result of ExecuteSQL. An exception returns False and puts its
                ' message in ErrorMsg.
                Return DB.ExecuteSQL(sql, New Object() {Text.NullConvert(prmMinDate)})
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 一括削除の対象（退院で測定データのない患者）の患者ID
        ''' </summary>
        Public Function GetDeleteAllPatientData() As DataTable
            ' Uses the same conditions as DeletePatientInfoNoDataHinkai but without the
            ' access-time limit. The table is returned as given, and no rows are deleted.
            Dim sql As String = "SELECT PATIENT_ID FROM " & _TableName & " WHERE NYUGAI_FLG = '2'"
            sql &= " AND NOT EXISTS (SELECT * FROM DATA_HINKAI WHERE DATA_HINKAI.PATIENT_ID = " & _TableName & ".PATIENT_ID)"
            ' No Try is used here, so any exception from GetDataTable reaches the caller.
            Return DB.GetDataTable(sql)
        End Function

        ''' <summary>
        ''' 患者を削除する（INF_PATIENT と、その患者の INF_CONFIG・INF_TIMEZONE）
        ''' </summary>
        Public Function DeletePatientData(ByVal prmPatientId As String) As Boolean
            Try
                ' INF_PATIENT is deleted first, then INF_CONFIG and INF_TIMEZONE. A failure stops
                ' the loop, and the earlier tables stay deleted for that patient.
                For Each table As String In New String() {_TableName, "INF_CONFIG", "INF_TIMEZONE"}
                    If Not DB.ExecuteSQL("DELETE FROM " & table & " WHERE PATIENT_ID = ?", New Object() {Text.NullConvert(prmPatientId)}) Then
                        Return False
                    End If
                Next
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
