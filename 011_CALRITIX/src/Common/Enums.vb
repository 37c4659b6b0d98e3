Namespace Common

    ''' <summary>
    ''' ログ種別（MyCommon.OutputLog のログレベル）
    ''' </summary>
    Public Enum LOG_TYPE
        NONE = MyConstants.LOG_LEVEL_NONE
        [ERROR] = MyConstants.LOG_LEVEL_ERROR
        WARNING = MyConstants.LOG_LEVEL_WARNING
        DEBUG = MyConstants.LOG_LEVEL_DEBUG
    End Enum

    ''' <summary>
    ''' 充電状態表示（ClassMainFormTask.DispChargeStatus の表示番号：""、"Charging"、"Full"）
    ''' </summary>
    Public Enum pgbStatus
        pbsBatEmpty = 0         '表示なし（メータ未接続）
        pbsChargeing = 1        '充電中
        pbsChargStart = 2       '充電完了
    End Enum

End Namespace
