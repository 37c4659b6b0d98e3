''' <summary>
''' Each integer code is paired with a _STRING label that appears on screen and on printouts, so
''' changing a label changes the visible text, not the stored code. The ward IDs and usage flags are
''' strings and are compared as text. The Hi and Lo labels match what GetHLFlgName returns.
''' </summary>
Public Class PrintMngConst

    ''' <summary>　病棟設定オフ時のメッセージ </summary>
    Public Const NO_ENTRY_DATA As String = "Ward is not set"
    ''' <summary>　病棟設定オフ時のデータ値 </summary>
    Public Const ALL_DATA As String = "All"
    ''' <summary>　病棟設定使用区分がオフの場合 </summary>
    Public Const BYOTO_SET_OFF As String = "Ward settings are OFF"

    ''' <summary>　病棟未設定 </summary>
    Public Const NO_ENTRY_DATA_SET_BYOTO_ID As String = "UN"
    ''' <summary>　全病棟 </summary>
    Public Const ALL_DATA_SET_BYOTO_ID As String = "ALL"
    ''' <summary>　全病棟 </summary>
    Public Const ALL_DATA_SET_BYOTO_ID_STRING As String = "Show all"

    ''' <summary>QC合否区分 未設定 </summary>
    Public Const QC_PASS_KBN_NONE As Integer = -1
    ''' <summary>QC合否区分 合格 </summary>
    Public Const QC_PASS_KBN_PASS As Integer = 0
    ''' <summary>QC合否区分 不合格 </summary>
    Public Const QC_PASS_KBN_NG As Integer = 1
    ''' <summary>QC合否区分(未設定) </summary>
    Public Const QC_PASS_KBN_NONE_STRING As String = "-"
    ''' <summary>QC合否区分(合格) </summary>
    Public Const QC_PASS_KBN_PASS_STRING As String = "G"
    ''' <summary>QC合否区分(不合格) </summary>
    Public Const QC_PASS_KBN_NG_STRING As String = "NG"

    ''' <summary>コントロールマーク　未設定値 </summary>
    Public Const CONT_MARK_NONE As Integer = -1
    ''' <summary>コントロールマーク 血糖値測定 </summary>
    Public Const CONT_MARK_GLUCOSE As Integer = 0
    ''' <summary>コントロールマーク コントロール測定 </summary>
    Public Const CONT_MARK_CONTROL As Integer = 1
    ''' <summary>コントロールマーク(未設定) </summary>
    Public Const CONT_MARK_NONE_STRING As String = "-"
    ''' <summary>コントロールマーク(血糖値測定) </summary>
    Public Const CONT_MARK_GLUCOSE_STRING As String = "R"
    ''' <summary>コントロールマーク(コントロール測定) </summary>
    Public Const CONT_MARK_CONTROL_STRING As String = "CONT" ' R→CONT に変更 20150529

    ''' <summary>削除マーク　削除なし </summary>
    Public Const DEL_MARK_NO As Integer = 0
    ''' <summary>削除マーク 削除 </summary>
    Public Const DEL_MARK_DELL As Integer = 1
    ''' <summary>
    ''' This value matches MarkDiv.SoftDel = 9, and the two must stay equal.
    ''' </summary>
    Public Const DEL_MARK_DELL_SOFT As Integer = 9

    ''' <summary>一時エラーマーク 一時エラーなし </summary>
    Public Const TEMP_ERR_MARK_NO As Integer = 0
    ''' <summary>一時エラーマーク 一時エラーあり </summary>
    Public Const TEMP_ERR_MARK_ERR As Integer = 1
    ''' <summary>一時エラーマーク(なし) </summary>
    Public Const TEMP_ERR_MARK_NO_STRING As String = "-"
    ''' <summary>一時エラーマーク (あり)</summary>
    Public Const TEMP_ERR_MARK_ERR_STRING As String = "○"

    ''' <summary>High Low フラグ(値エラー)</summary>
    Public Const HI_LOW_FLG_ERR As Integer = -1
    ''' <summary>High Low フラグ(通常値) </summary>
    Public Const HI_LOW_FLG_NONE As Integer = 0
    ''' <summary>High Low フラグ(High) </summary>
    Public Const HI_LOW_FLG_HIGH As Integer = 1
    ''' <summary>High Low フラグ(Low) </summary>
    Public Const HI_LOW_FLG_LOW As Integer = 2
    ''' <summary>High Low フラグ(N/A) </summary>
    Public Const HI_LOW_FLG_NA As Integer = 3
    ''' <summary>High Low フラグ(通常値) </summary>
    Public Const HI_LOW_FLG_NONE_STRING As String = "Normal"
    ''' <summary>High Low フラグ(High) </summary>
    Public Const HI_LOW_FLG_HIGH_STRING As String = "Hi"
    ''' <summary>High Low フラグ(Low) </summary>
    Public Const HI_LOW_FLG_LOW_STRING As String = "Lo"
    ''' <summary>High Low フラグ(N/A) </summary>
    Public Const HI_LOW_FLG_NA_STRING As String = "N/A"
    ''' <summary>High Low フラグ(値エラー)</summary>
    Public Const HI_LOW_FLG_ERR_STRING As String = "-"

    ''' <summary>試験紙種類  未設定</summary>
    Public Const REAGENT_TYPE_ERR As Integer = -1
    ''' <summary>試験紙種類 未設定</summary>
    Public Const REAGENT_TYPE_NONE As Integer = 0
    ''' <summary>試験紙種類 Low </summary>
    Public Const REAGENT_TYPE_LOW As Integer = 1
    ''' <summary>試験紙種類 Normal </summary>
    Public Const REAGENT_TYPE_NORMAL As Integer = 2
    ''' <summary>試験紙種類 High </summary>
    Public Const REAGENT_TYPE_HIGH As Integer = 3
    ''' <summary>試験紙種類  未設定</summary>
    Public Const REAGENT_TYPE_NONE_STRING As String = "NS"
    ''' <summary>試験紙種類 Low </summary>
    Public Const REAGENT_TYPE_LOW_STRING As String = "Low"
    ''' <summary>試験紙種類 Normal </summary>
    Public Const REAGENT_TYPE_NORMAL_STRING As String = "Normal"
    ''' <summary>試験紙種類 High </summary>
    Public Const REAGENT_TYPE_HIGH_STRING As String = "High"
    ''' <summary>試験紙種類 Low 1文字用 </summary>
    Public Const REAGENT_TYPE_LOW_1_STRING As String = "L"
    ''' <summary>試験紙種類 Normal 1文字用 </summary>
    Public Const REAGENT_TYPE_NORMAL_1_STRING As String = "N"
    ''' <summary>試験紙種類 High 1文字用 </summary>
    Public Const REAGENT_TYPE_HIGH_1_STRING As String = "H"
    ''' <summary>試験紙種類  未設定</summary>
    Public Const REAGENT_TYPE_ERR_STRING As String = "-"


    ''' <summary>病棟使用区分(使用する)</summary>
    Public Const BYOTO_USE_KBN_ON As String = "1"
    ''' <summary>病棟使用区分(使用しない)</summary>
    Public Const BYOTO_USE_KBN_OFF As String = "0"


    ''' <summary>表示対象期間(1ヶ月)</summary>
    Public Const DISP_KIKAN_1MONTH As String = "1 month"
    ''' <summary>表示対象期間(3ヶ月)</summary>
    Public Const DISP_KIKAN_3MONTH As String = "3 months"
    ''' <summary>表示対象期間(6ヶ月)</summary>
    Public Const DISP_KIKAN_6MONTH As String = "6 months"
    ''' <summary>表示対象期間(全部)</summary>
    Public Const DISP_KIKAN_ANY_MONTH As String = "User settings"

    ''' <summary>病棟ID（全病棟）</summary>
    Public Const BYOTO_ID_ALL As String = "-2"
    ''' <summary>病棟ID（未設定）</summary>
    Public Const BYOTO_ID_UNSET As String = "-1"
    ''' <summary>病棟ID(設定のみ)</summary>
    Public Const BYOTO_ID_OFF As String = "-9"

End Class
