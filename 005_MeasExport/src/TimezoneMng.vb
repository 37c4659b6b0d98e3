''' <summary>
''' 時間帯管理: a patient's eight time zones (INF_TIMEZONE ZONE_01 to ZONE_08, the HHmm start times of
''' Before breakfast, After breakfast, Before lunch, After lunch, Before dinner, After dinner, Before bed
''' and Nighttime) go once round the clock. A zone lasts from its start to the next zone's start, and
''' the last one up to Before breakfast. The day starts at Before breakfast.
''' </summary>
Public Class TimezoneMng

    Private Const ZONE_COUNT As Integer = 8

    ''' <summary>
    ''' 各時間帯の開始時刻(HHmm)。添字0が時間帯1(朝食前)
    ''' </summary>
    Private _ZoneStart As New List(Of String)

    ''' <summary>
    ''' Takes the first row of SQL.GetTimezoneInfo.
    ''' </summary>
    Public Sub New(ByVal prmTimezone As DataTable)
        For i As Integer = 1 To ZONE_COUNT
            _ZoneStart.Add(CStr(Common.Text.NullConvert(prmTimezone.Rows(0)("ZONE_" & i.ToString("00")))))
        Next
    End Sub

    ''' <summary>
    ''' 測定時刻(HHmm)の時間帯(1～8)。どの時間帯にも入らない場合は0(なし)
    ''' </summary>
    ''' <remarks>
    ''' With zones 0700, 0900, 1100, 1300, 1700, 1900, 2100, 0100: "0830" gives 1, "2330" and
    ''' "0030" give 7 (Before bed runs from 21:00 over midnight to 01:00).
    ''' </remarks>
    Public Function GetTimeZoneIdx(ByVal prmMeasTime As String) As String
        For i As Integer = 0 To ZONE_COUNT - 1
            Dim strStart As String = _ZoneStart(i)
            Dim strEnd As String = _ZoneStart((i + 1) Mod ZONE_COUNT)

            If strStart < strEnd Then
                If strStart <= prmMeasTime AndAlso prmMeasTime < strEnd Then
                    Return CStr(i + 1)
                End If
            ElseIf strStart > strEnd Then
                ' 日付をまたぐ時間帯
                If strStart <= prmMeasTime OrElse prmMeasTime < strEnd Then
                    Return CStr(i + 1)
                End If
            End If
        Next
        Return "0"
    End Function

    ''' <summary>
    ''' 測定時刻が朝食前の開始より前(日付が変わった後で、前日の時間帯に入る)ならTrue
    ''' </summary>
    Public Function IsDateOver(ByVal prmMeasTime As String) As Boolean
        Return (prmMeasTime < _ZoneStart(0))
    End Function

End Class
