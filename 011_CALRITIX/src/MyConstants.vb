''' <summary>
''' Holds named values shared across the program: log thresholds and the level labels OutputLog
''' writes, status codes from database routines, setting defaults, limits for the normal value
''' range, on/off flag codes, seed values InitDB writes into INF_POCT_MASTER, date-format strings,
''' and fixed ward labels and IDs. Many flags are the strings "0" and "1" rather than numbers. The
''' class holds no state.
''' </summary>
Public Class MyConstants

    'ログレベル定数
    Public Const LOG_LEVEL_NONE As Integer = 0      'ログレベル：なし
    ''' <summary>
    ''' Levels rise with verbosity: a configured threshold of 1 logs errors only, 2 logs errors and
    ''' warnings, 3 logs everything, and 0 turns logging off.
    ''' </summary>
    Public Const LOG_LEVEL_ERROR As Integer = 1     'ログレベル：エラーログ
    Public Const LOG_LEVEL_WARNING As Integer = 2   'ログレベル：ワーニング
    Public Const LOG_LEVEL_DEBUG As Integer = 3     'ログレベル：デバッグログ

    'ログ種類定数
    Public Const STR_ERROR As String = "Error"        'エラーログ
    ''' <summary>
    ''' These labels fill the second column of each log line, chosen by the level passed to
    ''' OutputLog rather than by the threshold.
    ''' </summary>
    Public Const STR_WARNING As String = "Warning"      'ワーニング
    Public Const STR_DEBUG As String = "Debug"        'デバッグログ

#Region " SQLサーバー接続テスト結果 "

    ''' <summary>
    ''' InitDB returns DB_RET_OK on success and DB_RET_ERROR after any failure; the other two codes
    ''' are positive and so stay distinct from both.
    ''' </summary>
    Public Const DB_RET_OK As Integer = 0
    Public Const DB_RET_ERROR As Integer = -1
    Public Const DB_RET_NOREC As Integer = 1
    Public Const DB_RET_WRONG As Integer = 2

#End Region
    '******************************************************************************
    ' 有りフラグ
    '******************************************************************************
    '院内ユーザ登録有り無しフラグ定数
    Public Const BYOTO_USE_KBN_ON As String = "1"
    ''' <summary>
    ''' Equal to INF_MASTER_BYOTO_USE_KBN, so a freshly seeded master row starts with the ward
    ''' setting off.
    ''' </summary>
    Public Const BYOTO_USE_KBN_OFF As String = "0"

    '******************************************************************************
    ' 時間情報
    '******************************************************************************
    '更新時間デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME As String = "050000"
    '更新時間2デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME2 As String = "110000"
    '更新時間3デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME3 As String = "170000"
    '更新時間4デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME4 As String = "210000"
    '更新時間5デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME5 As String = ""
    '更新時間6デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME6 As String = ""
    '更新時間7デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME7 As String = ""
    '更新時間8デフォルト値定数
    Public Const DEF_POCT_UPDATE_TIME8 As String = ""

    '******************************************************************************
    ' フラグ定数
    '******************************************************************************
    'オーダ未登録時カルテ送信定数(0:送信する 1:送信しない)
    Public Const DEF_ORDER_NOREGIST_KARTE_SEND As String = "0"
    '測定時刻の未来時間の最大値定数
    Public Const DEF_FUTURE_MINUTE As String = "3"
    '測定者認証方法区分方法定数(0:手入力、１：認証結果)
    Public Const DEF_MEAS_USER_AUTH_KBN As String = "0"
    ''' <summary>
    ''' Default for the all-user variant of the authentication flag, matching
    ''' MEAS_USER_ALL_AUTH_KBN_OFF further down.
    ''' </summary>
    Public Const DEF_MEAS_USER_ALL_AUTH_KBN As String = "0"
    '名寄せフラグ定数
    Public Const DEF_NAME_CHECK_KBN As String = "0"
    'SVDB監視定数
    Public Const DEF_SV_DBKANSHI_USE_KBN As String = "0"
    'POCT未登録データチェック設定
    Public Const DEF_DATA_POCT_UNREGIST_CHECK_KBN As String = "0"
    '同一測定時刻チェックフラグ定数
    Public Const DEF_ALERT_SAME_MEAS_DATETIME As String = "0"
    '高値ありフラグ定数
    Public Const DEF_ALERT_HIGH_VALUE_OVER As String = "0"
    '低値ありフラグ定数
    Public Const DEF_ALERT_LOW_VALUE_UNDER As String = "0"
    '同一内容オーダチェックフラグ定数
    Public Const DEF_ALERT_SAME_ORDER As String = "0"
    '完結済みオーダチェックフラグ定数
    Public Const DEF_ALERT_COMPLATE_ORDER As String = "0"
    '他測定実施日時定数
    Public Const DEF_ALERT_OTHER_MEAS_DATE As String = "0"
    '使用者IDデフォルト値定数
    Public Const DEF_INIT_USER_ID As String = "MEQNET"
    'POCT保存データ削除機能有り無し定数(0:無し、1:有り)
    Public Const DEF_USE_POCT_DELETE_KBN As String = "0"

    '19-09-29 パラメータ追加
    '患者ID桁数表示区分
    Public Const DEF_WRITE_PATIENT_ID_DIGIT_USE As String = "0"
    '患者ID桁数
    Public Const DEF_WRITE_PATIENT_ID_DIGIT As String = "0"
    '検体ID桁数表示区分
    Public Const DEF_WRITE_MEAS_ID_DIGIT_USE As String = "0"
    '検体ID桁数
    Public Const DEF_WRITE_MEAS_ID_DIGIT As String = "0"
    '患者ID読込桁数表示区分
    Public Const DEF_READ_PATIENT_ID_DIGIT_USE As String = "0"
    '患者ID読込桁数
    Public Const DEF_READ_PATIENT_ID_DIGIT As String = "0"
    '検体ID読込桁数表示区分
    Public Const DEF_READ_MEAS_ID_DIGIT_USE As String = "0"
    '検体ID読込桁数
    Public Const DEF_READ_MEAS_ID_DIGIT As String = "0"
    '患者ID前ゼロ表示区分
    Public Const DEF_READ_PATIENT_ID_PADDING_DEL As String = "0"
    '検体ID前ゼロ表示区分
    Public Const DEF_READ_MEAS_ID_PADDING_DEL As String = "0"

    'HI LOデータアラート設定
    Public Const DEF_HILO_DATA_ALERT As String = "1"
    'カルテ送信excelファイル定数
    Public Const DEF_HILO_DATA_KARTE_SEND As String = "0"
    'HI/LO表示区分定数
    Public Const DEF_HILO_USE_KBN As String = "0"
    '結果異常データアラート設定
    Public Const DEF_ABNORMAL_DATA_ALERT As String = "1"
    '自動印字設定
    Public Const DEF_AUTO_PRINT_FLG As String = "0"
    '自動メータ書込設定
    Public Const DEF_AUTO_METER_WRITE_FLG As String = "1"
    '測定データ取込モード
    Public Const DEF_DATA_READ_MODE As String = "0"

    '自動メータ書込設定定数
    Public Const AUTO_METER_WRITE_FLG_OFF As String = "0"
    ''' <summary>
    ''' DEF_AUTO_METER_WRITE_FLG above is "1", equal to this ON value, so automatic meter writing
    ''' defaults to on.
    ''' </summary>
    Public Const AUTO_METER_WRITE_FLG_ON As String = "1"
    '測定データ取込モード定数
    Public Const DATA_READ_MODE_GLUCOSE_QC As String = "0"         'QC+血糖
    ''' <summary>
    ''' The three import modes are distinct single-digit strings, and DEF_DATA_READ_MODE above is
    ''' "0", the combined mode.
    ''' </summary>
    Public Const DATA_READ_MODE_GLUCOSE_ONLY As String = "1"            '血糖のみ
    Public Const DATA_READ_MODE_QC_ONLY As String = "2"            'QCのみ

    '承認子設定
    Public Const DEF_APPROVAL_SETTING As String = "11111111"

    ''' <summary>
    ''' Both hold "1", the same character that fills all eight positions of DEF_APPROVAL_SETTING.
    ''' </summary>
    Public Const DEF_APPROVAL_SETTING7 As String = "1"
    Public Const DEF_APPROVAL_SETTING8 As String = "1"

    '病棟ＩＤデフォルト値定数
    Public Const DEF_BYOTO_ID_NO_SET As String = "9999"
    '病棟名称デフォルト値定数
    Public Const DEF_BYOTO_NAME_NO_SET As String = "Ward is not set."


    '検索キー定数
    Public Const SEARCH_KEY_NONE As Integer = 0
    ''' <summary>
    ''' Each numeric key from 1 to 3 has a two-letter string twin below; SEARCH_KEY_NONE has none.
    ''' </summary>
    Public Const SEARCH_KEY_ID As Integer = 1
    Public Const SEARCH_KEY_KN As Integer = 2
    Public Const SEARCH_KEY_BY As Integer = 3
    Public Const SEARCH_KEY_ID_STRING As String = "ID"
    Public Const SEARCH_KEY_KN_STRING As String = "KN"
    Public Const SEARCH_KEY_BY_STRING As String = "BY"

    '患者依頼IDによるデフォルト値定数
    Public Const DEF_PATIENT_IRAI_ID_KBN As Integer = 0
    '患者ID・依頼IDによる名寄せデフォルト値定数
    Public Const DEF_PATIENT_NAME_DISP_KBN As Integer = 0

    '患者依頼IDによる定数
    Public Const PATIENT_IRAI_ID_KBN_PAT As Integer = 0
    ''' <summary>
    ''' DEF_PATIENT_IRAI_ID_KBN is 0, equal to PATIENT_IRAI_ID_KBN_PAT, so the patient mode is the
    ''' default.
    ''' </summary>
    Public Const PATIENT_IRAI_ID_KBN_IRAI As Integer = 1
    '患者ID・依頼IDによる名寄せ定数
    Public Const PATIENT_NAME_DISP_KBN_ON As Integer = 0
    ''' <summary>
    ''' Here 0 means ON and 1 means OFF, the reverse of the string flags in this class, so
    ''' DEF_PATIENT_NAME_DISP_KBN defaults to ON.
    ''' </summary>
    Public Const PATIENT_NAME_DISP_KBN_OFF As Integer = 1

    '******************************************************************************
    ' 最小最大
    '******************************************************************************
    'デフォルト正常最小値定数
    Public Const DEF_NORMAL_MIN As Integer = 70
    'デフォルト正常最大値定数
    Public Const DEF_NORMAL_MAX As Integer = 180
    '入力値制限
    '正常最小値
    Public Const NORMAL_MIN_MIN As Integer = 10
    ''' <summary>
    ''' The lower bound may range from 10 to 100 and the upper bound from 120 to 800. The ranges do
    ''' not overlap, so any accepted lower bound stays below any accepted upper bound. The defaults
    ''' 70 and 180 fall inside their ranges.
    ''' </summary>
    Public Const NORMAL_MIN_MAX As Integer = 100
    '正常大
    Public Const NORMAL_MAX_MIN As Integer = 120
    Public Const NORMAL_MAX_MAX As Integer = 800

    '******************************************************************************
    ' ON OFF
    '******************************************************************************
    '測定者認証方法定数
    Public Const MEAS_USER_AUTH_KBN_ON As String = "1"
    Public Const MEAS_USER_AUTH_KBN_OFF As String = "0"
    Public Const MEAS_USER_ALL_AUTH_KBN_ON As String = "1"
    Public Const MEAS_USER_ALL_AUTH_KBN_OFF As String = "0"

    '名寄せフラグ定数
    Public Const NAME_CHECK_KBN_ON As String = "1"
    Public Const NAME_CHECK_KBN_OFF As String = "0"

    'SVDB監視定数
    Public Const SV_DBKANSHI_KBN_ON As String = "1"
    Public Const SV_DBKANSHI_KBN_OFF As String = "0"
    '未登録有り無しフラグ定数
    Public Const USE_POCT_UNREGIST_KBN_ON As String = "1"
    Public Const USE_POCT_UNREGIST_KBN_OFF As String = "0"

    'POCT保存データ削除機能有り無し定数(0:無し、1:有り)
    Public Const USE_POCT_DELETE_KBN_ON As String = "1"
    Public Const USE_POCT_DELETE_KBN_OFF As String = "0"

    '******************************************************************************
    ' DB格納時に必要となる定数
    '******************************************************************************
    ' INF_MASTER
    '院内ユーザ登録有り無し初期値
    Public Const INF_MASTER_BYOTO_USE_KBN As String = "0"
    ''' <summary>
    ''' Declared without As, so the literal sets its String type. InitDB writes it into
    ''' MEAS_USER_AUTH_KBN when seeding, and it equals MEAS_USER_AUTH_KBN_ON.
    ''' </summary>
    Public Const INF_MASTER_MEAS_USER_AUTH_KBN = "1"
    'SVDB監視フラグ定数
    Public Const SV_DBKANSHI_FLG_ON As String = "ON"
    ''' <summary>
    ''' Text forms of the monitoring flag, unlike the "1"/"0" codes of SV_DBKANSHI_KBN_ON and _OFF.
    ''' </summary>
    Public Const SV_DBKANSHI_FLG_OFF As String = "OFF"

    '******************************************************************************
    '機能：  参照用定数
    '******************************************************************************
    Public Const MC_KANA_DEFAULT As String = ""
    Public Const MC_NAME_DEFAULT As String = "Not registered"
    ''' <summary>
    ''' Produces the 14-digit stamps GetDateByDigit14 accepts, and MC_DEF_LA_TIME is already in that
    ''' form.
    ''' </summary>
    Public Const MC_YYYYMMDDHHMMSS14 As String = "yyyyMMddHHmmss"
    ''' <summary>
    ''' Eight-digit form, the length GetDateByDigit8 and getConvertDateTime expect.
    ''' </summary>
    Public Const MC_YYYYMMDD As String = "yyyyMMdd"
    Public Const MC_DEF_LA_TIME As String = "19000101000000"

    '******************************************************************************
    ' フォルダー関連定数
    '******************************************************************************
    '全ての病棟ID定数
    Public Const NO_ENTRY_DATA As String = "Ward is not set." '01.27.10
    ''' <summary>
    ''' NO_ENTRY_DATA has the same text as DEF_BYOTO_NAME_NO_SET.
    ''' </summary>
    Public Const ALL_DATA As String = "All" '01.27.10
    Public Const BYOTO_SET_OFF As String = "Ward settings are OFF" '02.09.10
    Public Const NO_ENTRY_DATA_SET_BYOTO_ID As String = "UN" '02.09.10
    Public Const ALL_DATA_SET_BYOTO_ID As String = "ALL" '02.09.10
    Public Const GLUCOSE_UNIT As String = "mg/dL"

End Class
