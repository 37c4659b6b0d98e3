Namespace Common
''' <summary>
''' INF_TIMEZONE（患者別の時間帯設定）テーブル用Daoクラス
''' </summary>
''' <remarks>
''' One row per patient: ZONE_01 to ZONE_08 hold the start time (HHmm) of the eight meal time zones,
''' before breakfast to nighttime, in daily order.
''' </remarks>
Public Class DataTimeZoneDao
    Inherits BaseDao

    ''' <summary>時間帯の数</summary>
    Private Const ZONE_COUNT As Integer = 8

    ''' <summary>データレコード</summary>
    Public Class TimeZone
        ''' <summary>
        ''' Each zone field keeps the text exactly as it was read or set. GetZoneTimes passes it
        ''' through ToHHmm only when times are compared, so "7:05", "0705" and "070500" all count as
        ''' the same start time.
        ''' </summary>
        Public PatientID As String
        Public Zone01 As String
        Public Zone02 As String
        Public Zone03 As String
        Public Zone04 As String
        Public Zone05 As String
        Public Zone06 As String
        Public Zone07 As String
        Public Zone08 As String
    End Class

    ''' <summary> 時間帯レコードのリスト </summary>
    Private DataTimeZones As New List(Of TimeZone)

    ''' <summary>Regist が失敗したときのメッセージ</summary>
    Public Property ErrorMsg As String = ""

    ''' <summary>
    ''' コンストラクタ（接続は BaseDao の既定のもの）
    ''' </summary>
    Public Sub New()
        ' _TableName goes into every SQL statement here, including the correlated NOT EXISTS in
        ' DeletePatientIdNoInfPatient, so both constructors must set it.
        _TableName = "INF_TIMEZONE"
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB">Dbオブジェクト</param>
    Public Sub New(ByVal prmDB As DBCommon)
        ' Statements then run through the caller's DBCommon instead of the connection BaseDao
        ' provides by default.
        DB = prmDB
        _TableName = "INF_TIMEZONE"
    End Sub

    ''' <summary>
    ''' レコード件数取得
    ''' </summary>
    Public Function GetReordCount() As Integer
        ' Counts the in-memory list from the last LoadByPatientId or SetRecord, not the rows in
        ' the database.
        Return DataTimeZones.Count
    End Function

    ''' <summary>
    ''' レコードセット
    ''' </summary>
    Public Sub SetRecord(ByVal prmTimeZones As List(Of TimeZone))
        ' The caller's list object itself is kept, not a copy, so later changes the caller makes
        ' to it are seen by Regist and GetTimeZoneIdx.
        DataTimeZones = prmTimeZones
    End Sub

    ''' <summary>
    ''' 患者IDで読み込む
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    Public Sub LoadByPatientId(ByVal prmPatientId As String)
        ' The patient ID is bound as a parameter; only the table name is concatenated into the
        ' text.
        Dim sql As String = "SELECT * FROM " & _TableName & " WHERE PATIENT_ID = ?"
        Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmPatientId})

        ' A new list replaces the old one before any row is read, so a patient with no row leaves
        ' it empty, and GetTimeZoneIdx then returns 0 for every time.
        DataTimeZones = New List(Of TimeZone)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim rec As New TimeZone
            With rec
                .PatientID = CStr(Text.NullConvert(dt.Rows(i).Item("PATIENT_ID")))
                .Zone01 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_01")))
                .Zone02 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_02")))
                .Zone03 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_03")))
                .Zone04 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_04")))
                .Zone05 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_05")))
                .Zone06 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_06")))
                .Zone07 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_07")))
                .Zone08 = CStr(Text.NullConvert(dt.Rows(i).Item("ZONE_08")))
            End With
            DataTimeZones.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' 登録処理（患者IDの行があれば更新、なければ追加）
    ''' </summary>
    ''' <returns>True:登録成功 False:登録失敗（ErrorMsg にメッセージ）</returns>
    Public Function Regist() As Boolean
        ' Each record gets its own statement and no transaction is begun here, so when a later
        ' record fails, the records before it stay written.
        Try
            For Each rec As TimeZone In DataTimeZones
                ' Values are added in the order of the ? markers: ZONE_01 to ZONE_08, then
                ' PATIENT_ID. That order fits both the UPDATE (PATIENT_ID last, in WHERE) and the
                ' INSERT (PATIENT_ID as the last column), so one list serves both.
                Dim values As New List(Of Object)
                values.Add(Text.NullConvert(rec.Zone01))
                values.Add(Text.NullConvert(rec.Zone02))
                values.Add(Text.NullConvert(rec.Zone03))
                values.Add(Text.NullConvert(rec.Zone04))
                values.Add(Text.NullConvert(rec.Zone05))
                values.Add(Text.NullConvert(rec.Zone06))
                values.Add(Text.NullConvert(rec.Zone07))
                values.Add(Text.NullConvert(rec.Zone08))
                values.Add(Text.NullConvert(rec.PatientID))

                Dim sql As String
                ' The table is queried again for every record, so if the list holds two records
                ' with the same patient ID, the first is inserted and the second updates that row.
                If IsExists(rec.PatientID) Then
                    sql = "UPDATE " & _TableName & " SET ZONE_01 = ?, ZONE_02 = ?, ZONE_03 = ?, ZONE_04 = ?"
                    sql &= ", ZONE_05 = ?, ZONE_06 = ?, ZONE_07 = ?, ZONE_08 = ? WHERE PATIENT_ID = ?"
                Else
                    sql = "INSERT INTO " & _TableName & " (ZONE_01, ZONE_02, ZONE_03, ZONE_04, ZONE_05, ZONE_06, ZONE_07, ZONE_08, PATIENT_ID)"
                    sql &= " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
                End If
                ' A False result gives a fixed message naming the table; an exception gives its
                ' own text. Both return False.
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to register " & _TableName & "."
                    Return False
                End If
            Next
            ' An empty list writes nothing and still returns True.
            Return True
        Catch ex As Exception
            ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' INF_PATIENT にない患者IDの行を削除する
    ''' </summary>
    Public Function DeletePatientIdNoInfPatient() As Boolean
        Dim sql As String = "DELETE FROM " & _TableName
        sql &= " WHERE NOT EXISTS (SELECT * FROM INF_PATIENT WHERE INF_PATIENT.PATIENT_ID = " & _TableName & ".PATIENT_ID)"
        Try
            ' ErrorMsg is set only when an exception is thrown; a plain False from ExecuteSQL
            ' leaves the previous message in place.
            Return DB.ExecuteSQL(sql)
        Catch ex As Exception
            ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 測定時刻から時間帯（1～8）を求める
    ''' </summary>
    ''' <param name="prmTime">測定時刻（HHmm、HHmmss、HH:mm など）</param>
    ''' <returns>時間帯ID、どの時間帯にも入らなければ 0</returns>
    ''' <remarks>
    ''' Uses the first loaded (or set) record. A zone runs from its start time up to the next zone's
    ''' start; the zone whose start is later than the next one's runs past midnight, so with zone 8
    ''' starting 22:00 and zone 1 at 07:00, 01:30 is zone 8.
    ''' </remarks>
    Public Function GetTimeZoneIdx(ByVal prmTime As String) As Integer
        ' With nothing loaded or set, every time falls in no zone.
        If DataTimeZones.Count = 0 Then
            Return 0
        End If
        ' Only the first record is used, even when the list holds several.
        Dim zones As String() = GetZoneTimes(DataTimeZones(0))
        ' A time ToHHmm cannot read becomes "". "" is less than any non-blank end, so the
        ' midnight-crossing branch below matches it, and such a time returns the zone that wraps
        ' past midnight, if there is one.
        Dim time As String = ToHHmm(prmTime)

        ' Zone i ends where zone i+1 starts. Mod wraps zone 8 onto zone 1, so the last zone runs
        ' until the day's first zone begins.
        For i As Integer = 0 To ZONE_COUNT - 1
            Dim startTime As String = zones(i)
            Dim endTime As String = zones((i + 1) Mod ZONE_COUNT)
            ' A blank start skips that zone, and a blank next start also skips the zone before it,
            ' so times in that stretch give 0.
            If startTime = "" OrElse endTime = "" Then
                Continue For
            End If
            ' Plain string comparison orders times correctly because ToHHmm always yields four
            ' digits ("0930" < "1100"). A zone whose start equals the next start matches neither
            ' branch and is never returned.
            If startTime < endTime Then
                If startTime <= time AndAlso time < endTime Then
                    ' With zone 1 at 0700 and zone 2 at 0900, "0815" satisfies 0700 <= 0815 < 0900
                    ' and returns 1.
                    Return i + 1
                End If
            ElseIf startTime > endTime Then
                ' With zone 8 at 2200 and zone 1 at 0700, both "2330" (>= 2200) and "0130" (<
                ' 0700) return 8.
                If time >= startTime OrElse time < endTime Then
                    Return i + 1
                End If
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' 測定日時の保存日（その時間帯が属する日）を求める
    ''' </summary>
    ''' <param name="prmMeasDay">測定日</param>
    ''' <param name="prmMeasTime">測定時刻</param>
    ''' <returns>
    ''' 測定日。ただし日付をまたぐ時間帯の午前0時以降の測定は前日
    ''' </returns>
    Public Function GetMeasDate(ByVal prmMeasDay As Date, ByVal prmMeasTime As String) As Date
        Dim idx As Integer = GetTimeZoneIdx(prmMeasTime)
        If idx = 0 Then
            Return prmMeasDay
        End If
        ' Reached only when the index is non-zero, so the list holds at least one record here.
        Dim zones As String() = GetZoneTimes(DataTimeZones(0))
        ' A reading before its zone's start time lies in the part of the zone after midnight.
        If ToHHmm(prmMeasTime) < zones(idx - 1) Then
            ' With zone 8 starting at 2200, a reading at 0130 gets index 8, and "0130" < "2200"
            ' moves it to the day before; a reading at 2330 keeps its day. In a zone that does not
            ' wrap, the time is never before the start, so only the wrapping zone can move the
            ' date.
            Return prmMeasDay.AddDays(-1)
        End If
        Return prmMeasDay
    End Function

    ''' <summary>
    ''' 時間帯名を返す
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Shared Function GetTimezoneNameByID(ByVal prmTimeZoneId As Integer) As String
        ' IDs outside 1 to 8, including the 0 that GetTimeZoneIdx returns for no zone, fall
        ' through to "".
        Select Case prmTimeZoneId
            Case 1
                Return "Before breakfast"
            Case 2
                Return "After breakfast"
            Case 3
                Return "Before lunch"
            Case 4
                Return "After lunch"
            Case 5
                Return "Before dinner"
            Case 6
                Return "After dinner"
            Case 7
                Return "Before bed"
            Case 8
                Return "Nighttime"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' 時間帯の略称を返す（一覧の狭い列用）
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Shared Function GetTimezoneShortNameByID(ByVal prmTimeZoneId As Integer) As String
        ' Same ID order as GetTimezoneNameByID; any other ID gives "".
        Select Case prmTimeZoneId
            Case 1
                Return "BB"
            Case 2
                Return "AB"
            Case 3
                Return "BL"
            Case 4
                Return "AL"
            Case 5
                Return "BD"
            Case 6
                Return "AD"
            Case 7
                Return "BS"
            Case 8
                Return "MN"
        End Select
        Return ""
    End Function

    ' ---------------------------------------------------------------------------------------------------- Private

    Private Function IsExists(ByVal prmPatientId As String) As Boolean
        Dim sql As String = "SELECT PATIENT_ID FROM " & _TableName & " WHERE PATIENT_ID = ?"
        ' The ID is put through the same Text.NullConvert as in Regist before the lookup, so the
        ' check matches what Regist then writes.
        Return DB.GetDataTable(sql, New Object() {Text.NullConvert(prmPatientId)}).Rows.Count > 0
    End Function

    Private Shared Function GetZoneTimes(ByVal prmRec As TimeZone) As String()
        ' Array index i holds zone i+1, which the i + 1 in GetTimeZoneIdx and the idx - 1 in
        ' GetMeasDate both rely on.
        Return New String() {ToHHmm(prmRec.Zone01), ToHHmm(prmRec.Zone02), ToHHmm(prmRec.Zone03), ToHHmm(prmRec.Zone04),
                             ToHHmm(prmRec.Zone05), ToHHmm(prmRec.Zone06), ToHHmm(prmRec.Zone07), ToHHmm(prmRec.Zone08)}
    End Function

    ''' <summary>
    ''' "7:05", "0705", "070500" → "0705"; anything that is not a time → ""
    ''' </summary>
    Private Shared Function ToHHmm(ByVal prmTime As String) As String
        If prmTime Is Nothing Then
            Return ""
        End If
        Dim digits As String = prmTime.Trim()
        If digits.Contains(":") Then
            Dim parts As String() = digits.Split(":"c)
            ' Only the text before the first colon and the text after it are used. "7:05" becomes
            ' "0705", "7:05:30" becomes "0705", "12:" becomes "1200", and "7:5" becomes "0750"
            ' because minutes are padded on the right.
            digits = parts(0).PadLeft(2, "0"c) & parts(1).PadRight(2, "0"c)
        End If
        ' Text without a colon must begin with four numeric characters: "070500" gives "0705" and
        ' "705" gives "". The hour and minute values are not range-checked, so "2599" passes.
        If digits.Length < 4 OrElse Not IsNumeric(digits.Substring(0, 4)) Then
            Return ""
        End If
        Return digits.Substring(0, 4)
    End Function

End Class
End Namespace
