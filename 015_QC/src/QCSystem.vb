''' <summary>
''' QC画面で使う区分値
''' </summary>
''' <remarks>
''' A module, so its enums are also reached without the QCSystem prefix (ErrorLevel.ErrorLevel1).
''' </remarks>
Public Module QCSystem

    ''' <summary>
    ''' ログレベル(QCCommon.OutputLog の LogLevel)
    ''' </summary>
    Public Enum ErrorLevel As Short
        ErrorLevel1 = QCConstants.LOG_LEVEL_ERROR
        [ERROR] = ErrorLevel1
    End Enum

    ''' <summary>
    ''' QCDB の戻り値
    ''' </summary>
    Public Enum DBResult As Integer
        ERROR_DB = QCDB.DB_RET_ERR
    End Enum

    ''' <summary>
    ''' 表示モード(QCDB.GetDisplayMode、0:1280×720 の窓表示 それ以外:最大化)
    ''' </summary>
    Public Enum DisplayMode As Integer
        MODE_4_3 = 0
    End Enum

    ''' <summary>
    ''' QCデータ一覧の取得方法(QCDB.GetQCDataList の並び順)
    ''' </summary>
    Public Enum CalculationType As Integer
        ' 集計用: シリアルNo毎に続けて並べる
        SELECT_MODE_AGGR = QCCommon.QCPrintSortDiv.SerialNo_Value
    End Enum

    ''' <summary>
    ''' 表示期間の月数
    ''' </summary>
    Public Enum CalcMonth As Integer
        ' ユーザー設定
        MONTH_SELF_SETTING = -1
    End Enum

End Module
