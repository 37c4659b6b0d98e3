''' <summary>
''' Holds two string-only record types: one for a measuring device's settings and one for a
''' terminal's custom image registration. It also provides shared routines that reset each record to
''' a blank state. Init and InitImage take the structure ByRef because structures are value types,
''' so the caller's own variable is overwritten rather than a copy. Both routines stamp TermID with
''' the local machine name and clear the other fields, giving a known starting point before fields
''' are filled.
''' </summary>
Public Class Setting

    ''設定項目情報Structure
    Public Structure Info
        ''' <summary>
        ''' Each field is a String, so flags, times and limits are kept as the coded text noted
        ''' beside them (for example 00 or 0900), not as numbers or dates.
        ''' </summary>
        Dim TermID As String                    '端末ID
        Dim SerialNo As String                  '個体ID
        Dim ReadDateTime As String              '個体データ取込日時
        Dim WriteDateTime As String             '個体データ取込日時
        Dim Status As String                    '取込状態
        Dim ProductCode As String               '製品コード
        Dim MeterDate As String                 '測定器日付
        Dim MeterTime As String                 '測定器時刻
        Dim TimeDisp As String                  '１２時間表示
        Dim NA_UnitDisp As String               '日本国内では採用していない　「mg/dl」モード選択(00はg/l)
        Dim NA_YYMMDisp As String               '日本国内では採用していない　「YYMMDD」表示(01はMMDDYY)
        Dim BuzzerVolume As String              'ブザー音(00は無し）(02は大音)
        Dim AverageDisp As String               '平均値表示
        Dim NA_EventFlg As String               '日本国内では採用していない   食事マーク(02 は 朝食マーク）
        Dim NA_DateTimeDisp As String           '日本国内では使用していない「日時表示」(チェック有りの時は  00)
        Dim NA_ClockDips As String              '日本国内では使用していない「時計表示」(「朝食前」「朝食後」の間にSY表示)
        Dim NA_AlarmFlg As String               '日本国内では採用していない　「測定時刻アラーム」(1:オン)
        Dim NA_AlarmTime As String              '日本国内では採用していない　「時刻設定」(0900 は9:00  0000は2400)
        Dim Alarm2_1 As String                  '警告１（朝食前）
        Dim Alarm2_2 As String                  '警告２（朝食後）
        Dim Alarm2_3 As String                  '警告３（昼食前）
        Dim Alarm2_4 As String                  '警告４（昼食後）
        Dim Alarm2_5 As String                  '警告５（夕食前）
        Dim Alarm2_6 As String                  '警告６（夕食後）
        Dim Alarm2_7 As String                  '警告７（就寝前）
        Dim BtSet As String                     '国内では採用してないBT
        Dim CustomDispTime As String            'カスタム画面表示時間
        Dim SearchTarget As String              '検索対象
        Dim DaltyPariod As String               '期間指定(00は当日 01は1日 02は2日 03は1週間 04は１か月)
        Dim GraphDisp As String                 'グラフ表示動作
        Dim DisplayBrightness As String         '表示輝度
        Dim MealElapsedSet As String            '食後経過時間
        Dim CustomMode As String                '初期カスタムモード
        Dim MeasTimeBlock As String             '測定時刻マーク（未使用）
        Dim TargetValLower As String            '目標値下限
        Dim TargetValUpper As String            '目標値上限
        Dim NewSerialNo As String               '新しいシリアル番号
    End Structure

    ''' <summary>
    ''' Resets the caller's Info in place; TermID comes from Environment.MachineName, so a freshly
    ''' initialised record names the terminal it was made on.
    ''' </summary>
    Public Shared Sub Init(ByRef tSetting As Setting.Info)
        tSetting.TermID = System.Environment.MachineName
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
        ' The only field besides TermID that is not left empty: the alarm time starts as four
        ' zeros, so it is already in the four-digit time form shown beside the field.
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
        tSetting.NewSerialNo = ""
    End Sub

    ''' <summary>
    ''' Pairs a terminal with image paths and a display time; like Info, every member is a String,
    ''' including the registration date.
    ''' </summary>
    Public Structure Image
        Dim TermID As String
        Dim CustomImagePath As String
        Dim CustomDispTime As String
        Dim NameImagePath As String
        Dim RegistDate As String
    End Structure

    ''' <summary>
    ''' Follows the same pattern as Init: overwrites the caller's Image in place, fills TermID with
    ''' the machine name and empties the paths, display time and date.
    ''' </summary>
    Public Shared Sub InitImage(ByRef tImage As Setting.Image)
        tImage.TermID = System.Environment.MachineName
        tImage.CustomImagePath = ""
        tImage.CustomDispTime = ""
        tImage.NameImagePath = ""
        tImage.RegistDate = ""
    End Sub

End Class
