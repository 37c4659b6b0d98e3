' Defines Info, a record of one terminal's meter settings and status held as strings, and Init,
' which resets a record in place. Init stamps the current machine name as TermID and empties the
' serial number, meter date and time, buzzer volume, average display and five alarm fields. Every
' other field keeps whatever value the record already had.
Imports DorveTec.Common

Public Class Setting

    Public Structure Info

        Public TermID As String                 'MCH_CODE VARCHAR(30)
        Public writeDateTime As String          '書き込み日時                             [yyyy/MM/dd hh:mm:ss
        Public ReadDateTime As String           '読み込み日時                             yyyy/MM/dd hh:mm:ss]
        Public ProductCode As String
        Public Status As String                 '00		正常終了
        '01		読取不可
        '02		設定値不備
        '03		テスト完了
        '04		コントロール中
        Public SerialNo As String
        Public MeterDate As String
        Public MeterTime As String
        Public Hypo As String
        '01 ていけつとう読取済み（低血糖読取機能）
        '09 てんけつ中
        '10 取り込み可の測定結果あり（データ取り込み機能）
        '（読取機能、種類選択、要コントロール測定）

        '02 糖尿
        '07 コントロール（データ取り込み機能の場合のみ）
        '08 ケトン
        Public FormatDate As String
        Public FormatTime As String
        Public BuzzerVolume As String
        Public AverageDisp As String
        Public NA_AlarmFlg As String
        Public Alarm_1 As String
        Public Alarm_2 As String
        Public Alarm_3 As String
        Public Alarm_4 As String
        Public Alarm_5 As String
        Public TargetValLower As String
    End Structure

    ''' <summary>
    ''' The record is taken ByRef because Info is a value type; passed ByVal, the caller's record
    ''' would stay unchanged.
    ''' </summary>
    Public Shared Sub Init(ByRef tSetting As Info)
        tSetting.TermID = System.Environment.MachineName
        tSetting.SerialNo = ""
        tSetting.MeterDate = ""
        tSetting.MeterTime = ""
        tSetting.BuzzerVolume = ""
        tSetting.AverageDisp = ""
        tSetting.Alarm_1 = ""
        tSetting.Alarm_2 = ""
        tSetting.Alarm_3 = ""
        tSetting.Alarm_4 = ""
        tSetting.Alarm_5 = ""
    End Sub

End Class
