' Windows Forms window for a patient import tool. The designer-generated half declares the
' controls, and this half adds constants, state fields, the constructor and disposal. The controls
' include log and error list boxes, delete and optimization buttons, mode check boxes, a
' background worker and an optimization timer. Each constant name that ends in a setting key is
' paired with an MC_DEF_ default held as a string. Integer and Boolean fields sit beside those
' strings, so each value must be parsed before it is used.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These control fields stay Nothing until InitializeComponent assigns them. Because they are
    ''' WithEvents, handlers declared with Handles are attached again whenever a field is
    ''' reassigned.
    ''' </summary>
    Friend WithEvents EndToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EndToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lst_Log As System.Windows.Forms.ListBox
    Friend WithEvents Chk_TimerEventDisp As System.Windows.Forms.CheckBox
    Friend WithEvents Lst_Err As System.Windows.Forms.ListBox
    ''' <summary>
    ''' The BackgroundWorker raises DoWork on a thread-pool thread, so the controls above must not
    ''' be touched from DoWork directly.
    ''' </summary>
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnDelPatient As System.Windows.Forms.Button
    Friend WithEvents btnDelUser As System.Windows.Forms.Button
    Friend WithEvents btnOptimization As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents TimerOptimization As System.Windows.Forms.Timer
    Friend WithEvents chkRegistMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonDataPatientDelete As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLinkMode As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblKnjDbType As System.Windows.Forms.Label
    Friend WithEvents lblDbType As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnReloadDBInfo As System.Windows.Forms.Button
    Friend WithEvents txtErrorLog As System.Windows.Forms.TextBox
    Friend WithEvents chkTempCheckOutput As System.Windows.Forms.CheckBox

    'ログ先頭固定文字
    Private Const MC_LOG_TOP_CHAR As String = "PDATA"

    ''' <summary>
    ''' The timer interval is bounded to 1..60 as integers, while the default MC_TIMER is the string
    ''' "30", which falls inside that range.
    ''' </summary>
    Private Const MC_MINLEN_TIMER As Integer = 1 'タイマー間隔の最小長
    Private Const MC_MAXLEN_TIMER As Integer = 60 'タイマー間隔の最大長
    Private Const MC_MAXLEN_KANA As Integer = 50 'カナの最大長
    Private Const MC_MAXLEN_NAME As Integer = 50 '名称の最大長
    Private Const MC_MAXLEN_PID As Integer = 15 'ＩＤの最大長
    Private Const MC_MAXLEN_BYOTO As Integer = 30 '病棟の最大長
    Private Const MC_MAXLEN_ROOM As Integer = 30 '病室の最大長
    ''' <summary>
    ''' The room length is 15 here, against 30 for MC_MAXLEN_ROOM.
    ''' </summary>
    Private Const MC_MAXLEN_ROOM_ORMON As Integer = 15 'オムロン用病室の最大長
    Private Const MC_MAXLEN_BED As Integer = 15 'ベッドの最大長

    ''' <summary>
    ''' Each CSV row is expected to split into 11 parts.
    ''' </summary>
    Private Const MC_CSV_SPLIT_CNT As Integer = 11 '1行の区切り数

    Private Const MC_TIMER As String = "30"
    Private Const MC_YYYYMMDDHHMMSS As String = "yyyy/MM/dd HH:mm:ss" '日付フォーマット YYYYMMDDHHMMSS
    ''' <summary>
    ''' This format always gives 14 digits: 4 for the year and 2 each for month, day, hour, minute
    ''' and second. It is Public, so other classes can share it.
    ''' </summary>
    Public Const MC_YYYYMMDDHHMMSS14 As String = "yyyyMMddHHmmss" '日付フォーマット YYYYMMDDHHMMSS
    Private Const MC_YYYYMMDD As String = "yyyyMMdd" '日付フォーマット YYYYMMDD
    ''' <summary>
    ''' Both defaults are the same Public text, so other classes can compare a kana or name value
    ''' against it.
    ''' </summary>
    Public Const MC_KANA_DEFAULT As String = "Not registered"   'カナのデフォルト値
    Public Const MC_NAME_DEFAULT As String = "Not registered"   '名称のデフォルト値
    Private Const MC_WARNLOG_TOP As String = "Warn_" '出力警告ログ先頭文字列
    Private Const MC_WARNLOG_ON As String = "ON" '出力警告ログ要素文字列
    ''' <summary>
    ''' ON, On and on are three separate spellings. A match against these constants is therefore
    ''' case by case, and a spelling such as "oN" equals none of them.
    ''' </summary>
    Private Const MC_WARNLOG_ON1 As String = "On" '出力警告ログ要素文字列
    Private Const MC_WARNLOG_ON2 As String = "on" '出力警告ログ要素文字列
    Private Const MC_WARNLOG_OFF As String = "OFF" '出力警告ログ要素文字列
    ''' <summary>
    ''' The backslashes at both ends let this folder name sit between a base path and a file name by
    ''' plain concatenation.
    ''' </summary>
    Private Const MC_LOCAL_LOG As String = "\PatientLog\" 'ログ出力フォルダ(ローカル)
    Private Const MC_OPTIMIZATION_ON As String = "ON" 'データベース最適化要素文字列
    Private Const MC_OPTIMIZATION_ON1 As String = "On" 'データベース最適化要素文字列
    Private Const MC_OPTIMIZATION_ON2 As String = "on" 'データベース最適化要素文字列
    Private Const MC_OPTIMIZATION_OFF As String = "OFF" 'データベース最適化要素文字列
    Private Const MC_OPTIMIZATION_TIME As String = "0000" 'データベース最適化の実行時間固定値
    Private Const MC_SPEEDUP_COUNT As Double = 10000 '前回比速度パフォーマンス計算用カウント数

    Private Const MC_TEMP_CHECK_OUTPUT_ON As String = "ON" 'CSV残チェック＆出力
    Private Const MC_TEMP_CHECK_OUTPUT_OFF As String = "OFF" 'CSV残チェック＆出力
    ''' <summary>
    ''' These are setting key names. Each one is paired with an MC_DEF_ value below.
    ''' </summary>
    Private Const MC_REGIST_MODE As String = "RegistMode" '登録モード
    Private Const MC_NONDATA_PATIENT_DELETE As String = "NonDataPatientDelete" 'データのない患者削除機能
    Private Const MC_DELETE_DAY_COUNT As String = "DeleteDayCount" 'データのない患者削除登録後日数
    Private Const MC_TIMER_CHECK_COUNT As String = "TimerCheckCount" 'タイマーチェック回数
    Private Const MC_TEMP_CHECK_OUTPUT As String = "TempCheckOutput" 'CSV出力機能
    Private Const MC_CHECK_CSV_WAIT_SEC As String = "CheckCsvWaitSec" 'CSV取込処理・Csv存在チェック待機秒数

    ''' <summary>
    ''' The defaults are strings, for example "90" days and "120" checks, while mintDeleteDayCount
    ''' and mintTimerCheckCount are Integers, so each default needs a conversion.
    ''' </summary>
    Private Const MC_DEF_DELETE_DELETE_DAY_COUNT As String = "90" 'データのない患者削除登録後日数
    Private Const MC_DEF_TIMER_CHECK_COUNT As String = "120" 'タイマーチェック回数
    Private Const MC_DEF_TEMP_CHECK_OUTPUT As String = "OFF" 'CSV残チェック＆出力
    Private Const MC_DEF_CHECK_CSV_WAIT_SEC As String = "0" 'CSV取込処理・Csv存在チェック待機秒数

    ''' <summary>
    ''' These are table and column names used as text.
    ''' </summary>
    Private Const MC_MAIN_TABLE As String = "INF_PATIENT" '患者メイン情報テーブル
    Private Const MC_INF_MEAS_USER As String = "INF_MEAS_USER" '測定者手動入力
    Private Const MC_EASCKJ_EATBKJ As String = "EASCKJ_EATBKJ" '前回値マスタ
    Private Const MC_EE_KJID As String = "KJID" '前回値マスタ
    Private Const MC_EE_KJNM As String = "KJNM" '前回値マスタ
    Private Const MC_EE_KJKNM As String = "KJKNM" '前回値マスタ
    ''' <summary>
    ''' Each extension includes its leading dot, so it can be appended straight to a file name.
    ''' </summary>
    Private Const MC_EXT_CSV As String = ".csv" '拡張子(Csv)
    Private Const MC_EXT_IDX As String = ".idx" '拡張子(Idx)
    Private Const MC_EXT_LOG As String = ".log" '拡張子(Log)

    Private _IsProcessEnd As Boolean
    Private _IsUseDataTable As Boolean

    Private mstrCsvSavePath As String
    Private mstrCsvSavePathOmron As String
    Private mstrTableName As String
    Private mstrDBPath As String
    Private mstrMdb As String

    Private mstrKnjDyType As String     '感受DB種類
    Private mstrLogTopChar As String    'ログ先頭固定文字
    Private mstrTimer As String     'タイマー間隔
    Private mstrIdMaxLen As String  'ＩＤの長さ
    Private mstrOmronLink As String 'オムロン血圧計連携
    Private mstrWarnLog As String   '警告ログ出力
    Private mstrOptimization As String 'データベース最適化
    Private mstrOptimizationTime As String 'データベース最適化時間（暫定）
    Private mIsOptimization As Boolean '最適化が必要かどうか
    Private mIsStartOptimization As Boolean '最適化を開始する処理をすべきか判断するフラグ
    Private mblnRegistMode As Boolean '登録モード
    Private mblnNonDataPatientDelete As Boolean 'データ無し患者削除機能
    Private mintDeleteDayCount As Integer 'データのない患者削除登録後日数
    Private mintTimerCheckCount As Integer 'タイマーチェック回数
    Private mstrTempCheckOutput As String 'CSV残チェック＆出力
    ''' <summary>
    ''' Its default, MC_DEF_CHECK_CSV_WAIT_SEC, is "0".
    ''' </summary>
    Private mCheckCsvWaitSec As Integer 'CSV取込処理・Csv存在チェック待機秒数
    Private mintIdMaxLenZeroPadding As Integer  'ZeroPaddingを行うIDの長さ

    ''' <summary>
    ''' The Idx, Csv and Log entries each come as a triple: the source, the OK destination and the
    ''' NG destination.
    ''' </summary>
    Private mstrIndex As String     'Idx
    Private mstrIndex_OK As String  'Idx正常時出力場所
    Private mstrIndex_NG As String  'Idx異常時出力場所
    Private mstrData As String      'Csv
    Private mstrData_OK As String   'Csv正常時出力場所
    Private mstrData_NG As String   'Csv異常時出力場所
    Private mstrLog As String       'Log
    Private mstrLog_OK As String    'Log正常時出力場所
    Private mstrLog_NG As String    'Log異常時出力場所


    Private _dbMdb As Common.DBCommonKarte
    Private _dbSS As Common.DBCommon

    ''' <summary>
    ''' These start as String.Empty rather than Nothing, so string comparison and concatenation work
    ''' before the first assignment.
    ''' </summary>
    Private mstrName As String = String.Empty
    Private mstrNameKana As String = String.Empty
    Private mstrNameKanji As String = String.Empty
    Private mstrNow As String

    Private IsCmd_ExecuteStart As Boolean = False


    Private mstrPatientInfoLink As String

    Private P_CsvSavePath As String

    Private G_PatientInf As TypePatientInf

    Private P_PatientKarte As TypePatientKarte

    Private P_dtPatientKarteAll As DataTable

    Private P_dtPatientInfAll As DataTable

    Private Timer1Count As Integer

    Private isDoWork As Boolean

    ''' <summary>
    ''' Unlike MC_LOCAL_LOG, this folder name has no leading backslash, only a trailing one.
    ''' </summary>
    Private Const MC_LOCAL_DEL_LOG As String = "DeleteInfoLog\"

    ''' <summary>
    ''' InitializeComponent must run first, because every control field stays Nothing until it
    ''' returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed components
            ' are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
