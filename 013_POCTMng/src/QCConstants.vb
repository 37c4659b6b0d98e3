''' <summary>
''' Shared constants for POCT QC display: glucose unit labels, and integer codes paired with display
''' strings for QC pass/NG, control mark, temporary error, Hi/Lo and reagent type. Delete-mark
''' codes, display modes and ward-use flags have no string pairs; the ward-use flags are themselves
''' strings ("1" and "0") rather than integers. The name lookups in POCTQCDao compare an incoming
''' code with these integers; -1 and any unlisted code map to "-". These are Const values, so they
''' are compiled into every assembly that uses them, and a change only takes effect once those
''' assemblies are rebuilt.
''' </summary>
Public Class QCConstants

    ''' <summary>
    ''' 単位名称（血糖値）
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TANI_GLUCOSE_MG As String = "mg/dL"
    Public Const TANI_GLUCOSE_MG_MMOL As String = "mmol/L"

    ''' <summary>
    ''' 単位名称（件数）
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TANI_DATA_KENSUU As String = ""

    '// QC有効NG区分（POCT）
    Public Const QC_PASS_KBN_NONE As Integer = -1
    Public Const QC_PASS_KBN_PASS As Integer = 0
    Public Const QC_PASS_KBN_NG As Integer = 1
    '// QC有効NG区分（POCT名称）
    Public Const QC_PASS_KBN_NONE_STRING As String = "-"
    Public Const QC_PASS_KBN_PASS_STRING As String = "PASS"
    Public Const QC_PASS_KBN_NG_STRING As String = "NG"
    '// CONT区分（POCT）
    Public Const CONT_MARK_NONE As Integer = -1
    Public Const CONT_MARK_GLUCOSE As Integer = 0
    Public Const CONT_MARK_CONTROL As Integer = 1
    '// CONT区分（POCT名称）
    Public Const CONT_MARK_NONE_STRING As String = "-"
    Public Const CONT_MARK_GLUCOSE_STRING As String = "R"
    Public Const CONT_MARK_CONTROL_STRING As String = "CONT"
    '// DEL区分（POCT）
    Public Const DEL_MARK_NO As Integer = 0
    Public Const DEL_MARK_DELL As Integer = 1
    Public Const DEL_MARK_DELL_SOFT As Integer = 9
    '// テンポラリエラー（POCT）
    Public Const TEMP_ERR_MARK_NO As Integer = 0
    Public Const TEMP_ERR_MARK_ERR As Integer = 1
    '// テンポラリエラー（POCT名称）
    Public Const TEMP_ERR_MARK_NO_STRING As String = "-"
    Public Const TEMP_ERR_MARK_ERR_STRING As String = "○"
    '// HI/LO区分（POCT）
    Public Const HI_LOW_FLG_ERR As Integer = -1
    Public Const HI_LOW_FLG_NONE As Integer = 0
    Public Const HI_LOW_FLG_HIGH As Integer = 1
    Public Const HI_LOW_FLG_LOW As Integer = 2
    Public Const HI_LOW_FLG_NA As Integer = 3
    '// HI/LO区分（POCT名称）
    Public Const HI_LOW_FLG_NONE_STRING As String = "Normal"
    Public Const HI_LOW_FLG_HIGH_STRING As String = "Hi"
    Public Const HI_LOW_FLG_LOW_STRING As String = "Lo"
    Public Const HI_LOW_FLG_NA_STRING As String = "N/A"
    Public Const HI_LOW_FLG_ERR_STRING As String = "-"
    '// Reagent Type
    Public Const REAGENT_TYPE_ERR As Integer = -1
    Public Const REAGENT_TYPE_NONE As Integer = 0
    Public Const REAGENT_TYPE_LOW As Integer = 1
    Public Const REAGENT_TYPE_NORMAL As Integer = 2
    Public Const REAGENT_TYPE_HIGH As Integer = 3
    '// Reagent Type
    Public Const REAGENT_TYPE_NONE_STRING As String = "None"
    Public Const REAGENT_TYPE_LOW_STRING As String = "Low"
    Public Const REAGENT_TYPE_NORMAL_STRING As String = "Normal"
    Public Const REAGENT_TYPE_HIGH_STRING As String = "High"
    Public Const REAGENT_TYPE_ERR_STRING As String = "-"

    '// 表示モード
    Public Const DISPLAY_MODE_NORMAL As Integer = 0
    Public Const DISPLAY_MODE_MAXIMUM As Integer = 1

    '// 病棟使用区分
    Public Const BYOTO_USE_KBN_ON As String = "1"
    Public Const BYOTO_USE_KBN_OFF As String = "0"

End Class
