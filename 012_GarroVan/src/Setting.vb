''' <summary>
''' 測定器設定値用クラス
''' </summary>
Public Class Setting
    ''' <summary>
    ''' 測定器設定値構造体
    ''' </summary>
    Public Structure Info
        ''' <summary>端末ID</summary>
        Dim TermID As String
        ''' <summary>測定器シリアル番号</summary>
        Dim SerialNo As String
        ''' <summary>読み込み日時</summary>
        Dim ReadDateTime As String
        ''' <summary>書き込み日時</summary>
        Dim WriteDateTime As String
        ''' <summary>状態</summary>
        Dim Status As String
        ''' <summary>製品コード</summary>
        Dim ProductCode As String
        ''' <summary>測定者年月日</summary>
        Dim MeterDate As String
        ''' <summary>測定者時分秒</summary>
        Dim MeterTime As String
        ''' <summary>時刻表示方式(時刻表示方式(0:30分単位、1:1分単位、2:12時間表示)))</summary>
        Dim TimeDisp As String
        ''' <summary>Ｎａ単位表示(0:mmol/L、1:Eq/L、2:mg/100ml)</summary>
        Dim NA_UnitDisp As String
        ''' <summary>Ｎａ年月日表示(0:無し、1:年月、2:年月日、3:月日)</summary>
        Dim NA_YYMMDisp As String
        ''' <summary>ブザー音量</summary>
        Dim BuzzerVolume As String
        ''' <summary>瞬間値・平均値表示(0:瞬間値、1:平均値)</summary>
        Dim AverageDisp As String
        ''' <summary>Ｎａイベントフラグ(0:無し、1:前回測定時)</summary>
        Dim NA_EventFlg As String
        ''' <summary>Ｎａ年月日表示(0:無し、1:年月日付、2:日数表示)</summary>
        Dim NA_DateTimeDisp As String
        ''' <summary>Ｎａ時刻アラーム指定(現在時分)</summary>
        Dim NA_ClockDips As String
        ''' <summary>Ｎａアラームフラグ(0:オフ、1:オン)</summary>
        Dim NA_AlarmFlg As String
        ''' <summary>Ｎａアラーム時刻</summary>
        Dim NA_AlarmTime As String
        ''' <summary>Ｎａアラーム（月、火、水)</summary>
        Dim Alarm2_1 As String
        ''' <summary>Ｎａアラーム（木、金、土)</summary>
        Dim Alarm2_2 As String
        ''' <summary>Ｎａアラーム（日、月、水)</summary>
        Dim Alarm2_3 As String
        ''' <summary>Ｎａアラーム（木、金、土)</summary>
        Dim Alarm2_4 As String
        ''' <summary>Ｎａアラーム（日、祝日)</summary>
        Dim Alarm2_5 As String
        ''' <summary>Ｎａアラーム（moning,midday,evening)</summary>
        Dim Alarm2_6 As String
        ''' <summary>Ｎａアラーム（bed time)</summary>
        Dim Alarm2_7 As String
        ''' <summary>定時測定時間設定</summary>
        Dim BtSet As String
        ''' <summary>項目表示リスト指定</summary>
        Dim CustomDispTime As String
        ''' <summary>表示対象測定項目の指定</summary>
        Dim SearchTarget As String
        ''' <summary>“～日”時表示時の期間</summary>
        Dim DaltyPariod As String
        ''' <summary>経過テーブルのグラフ表示</summary>
        Dim GraphDisp As String
        ''' <summary>画面の明るさ</summary>
        Dim DisplayBrightness As String
        ''' <summary>目標測定開始時刻の設定</summary>
        Dim MealElapsedSet As String
        ''' <summary>カスタム表示設定</summary>
        Dim CustomMode As String
        ''' <summary>目標測定間隔</summary>
        Dim MeasTimeBlock As String
        ''' <summary>目標測定設定 上限値</summary>
        Dim TargetValLower As String
        ''' <summary>目標測定設定 下限値</summary>
        Dim TargetValUpper As String
        ''' <summary>新規シリアル番号</summary>
        Dim NewSerialNo As String
    End Structure
    ''' <summary>
    ''' 利用者画像情報構造体
    ''' </summary>
    Public Structure Image
        ''' <summary>端末ID</summary>
        Dim TermID As String
        ''' <summary>カスタム画像フォルダパス</summary>
        Dim CustomImagePath As String
        ''' <summary>表示時間</summary>
        Dim CustomDispTime As String
        ''' <summary>名前表示画像</summary>
        Dim NameImagePath As String
        ''' <summary>Register data</summary>
        Dim RegistDate As String
    End Structure

    ''' <summary>
    ''' 測定器設定値クラスを初期化します。
    ''' </summary>
    ''' <param name="tSetting">測定器設定値</param>
    Public Shared Sub Init(ByRef tSetting As Info)
        ' Info is a Structure, so it is passed ByRef so that the caller's own value is reset and
        ' not a copy. TermID takes the local machine name, and every other field starts empty
        ' except the alarm time.
        tSetting.TermID = Environment.MachineName
        ' An empty string marks a setting not yet read from, or set for, the meter.
        tSetting.SerialNo = ""
        tSetting.ReadDateTime = ""
        tSetting.WriteDateTime = ""
        tSetting.Status = ""
        tSetting.ProductCode = ""
        tSetting.MeterDate = ""
        tSetting.MeterTime = ""
        tSetting.TimeDisp = ""
        tSetting.NA_UnitDisp = ""
        tSetting.NA_YYMMDisp = ""
        tSetting.BuzzerVolume = ""
        tSetting.AverageDisp = ""
        tSetting.NA_EventFlg = ""
        tSetting.NA_DateTimeDisp = ""
        tSetting.NA_ClockDips = ""
        tSetting.NA_AlarmFlg = ""
        ' Four digits in hhmm form, so code such as MyCommon.GetFormatTime that needs four digits
        ' turns it into "00:00" instead of returning an empty string.
        tSetting.NA_AlarmTime = "0000"
        tSetting.Alarm2_1 = ""
        tSetting.Alarm2_2 = ""
        tSetting.Alarm2_3 = ""
        tSetting.Alarm2_4 = ""
        tSetting.Alarm2_5 = ""
        tSetting.Alarm2_6 = ""
        tSetting.Alarm2_7 = ""
        tSetting.BtSet = ""
        tSetting.CustomDispTime = ""
        tSetting.SearchTarget = ""
        tSetting.DaltyPariod = ""
        tSetting.GraphDisp = ""
        tSetting.DisplayBrightness = ""
        tSetting.MealElapsedSet = ""
        tSetting.CustomMode = ""
        tSetting.MeasTimeBlock = ""
        tSetting.TargetValLower = ""
        tSetting.TargetValUpper = ""
        ' NewSerialNo also starts empty, like SerialNo, so both serial fields begin unset until a
        ' value is assigned.
        tSetting.NewSerialNo = ""
    End Sub

    ''' <summary>
    ''' 利用者画像情報クラスを初期化します。
    ''' </summary>
    ''' <param name="tImage">利用者情報画像</param>
    Public Shared Sub InitImage(ByRef tImage As Image)
        ' Works like Init, and is ByRef for the same value-type reason: the terminal ID comes from
        ' the machine name, and the paths, display time and registration value start empty.
        tImage.TermID = Environment.MachineName
        tImage.CustomImagePath = ""
        tImage.CustomDispTime = ""
        tImage.NameImagePath = ""
        tImage.RegistDate = ""
    End Sub

End Class
