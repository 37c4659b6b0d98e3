''' <summary>
''' Holds shared constants: the application name, processing-kind codes 1 and 2 with -1 for none,
''' and a default image name ending in a period. It also holds nine Japanese labels for image
''' alignment, covering the top, middle and bottom rows each at left, centre and right, and two
''' meter-type codes, 1 and 2.
''' </summary>
Public Class MyConstants
    ''' <summary>アプリケーション名</summary>
    Public Const APP_NAME = "MeterImageSettings"

    '処理区分
    Public Const SYORI_KBN_IMAGE As Integer = 1
    Public Const SYORI_KBN_DATASEND As Integer = 2
    ''' <summary>処理区分</summary>
    Public Const SYORI_KBN_NONE As Integer = -1


    ''' <summary>デフォルトイメージ</summary>
    Public Const DEFAULT_IMG_NAME = "default."

    ''' <summary>画像位置</summary>
    Public Const IMG_POSITION_01_LEFT_TOP As String = "上端左寄せ"
    Public Const IMG_POSITION_02_CENTER_TOP As String = "上端中央寄せ"
    Public Const IMG_POSITION_03_RIGHT_TOP As String = "上端右寄せ"
    Public Const IMG_POSITION_04_LEFT_CENTER As String = "中段左寄せ"
    Public Const IMG_POSITION_05_CENTER As String = "中段中央寄せ"
    Public Const IMG_POSITION_06_RIGHT_CENTER As String = "中段右寄せ"
    Public Const IMG_POSITION_07_LEFT_BOTTOM As String = "下段左寄せ"
    Public Const IMG_POSITION_08_CENTER_BOTTOM As String = "下段中央寄せ"
    Public Const IMG_POSITION_09_RIGHT_BOTTOM As String = "下段右寄せ"


    ''' <summary>メータータイプ</summary>
    Public Const METER_TYPE_GT1830 As Integer = 1
    Public Const METER_TYPE_GT1840 As Integer = 2
End Class
