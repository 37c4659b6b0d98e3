''' <summary>
''' Decodes a 16-byte control-data management block into six one-byte values: three pass/fail
''' numbers and three QC-alarm numbers. CalcData fills the fields from offsets 0–5, and the
''' properties return only those copies, so CalcData must run before they are read. The block at
''' 7860 ends exactly where MemMotionControl's block starts (7860 + 16 = 7876).
''' </summary>
Public Class MemQCDataKanri
    Inherits MemBase
#Region "メモリマップ"
    'コントロールデータ管理ブロック情報
    'ブロック先頭からのオフセットアドレス
    Public Const MEM_ADDRESS_GouhiLow As Integer = 0                   '合否判定数値低
    Public Const MEM_ADDRESS_GouhiNormal As Integer = 1                '合否判定数値正常
    Public Const MEM_ADDRESS_GouhiHigh As Integer = 2                  '合否判定数値高
    Public Const MEM_ADDRESS_QCAlarmLow As Integer = 3                 'QCアリラーム測定値低
    Public Const MEM_ADDRESS_QCAlarmNormal As Integer = 4              'QCアリラーム測定値正常
    Public Const MEM_ADDRESS_QCAlarmHigh As Integer = 5                'QCアリラーム測定値高

    'コントロールデータ管理ブロック情報
    'データサイズ（バイト数）
    Public Const MEM_SIZE_GouhiLow As Integer = 1                   '合否判定数値低
    Public Const MEM_SIZE_GouhiNormal As Integer = 1                '合否判定数値正常
    Public Const MEM_SIZE_GouhiHigh As Integer = 1                  '合否判定数値高
    Public Const MEM_SIZE_QCAlarmLow As Integer = 1                 'QCアリラーム測定値低
    Public Const MEM_SIZE_QCAlarmNormal As Integer = 1              'QCアリラーム測定値正常
    Public Const MEM_SIZE_QCAlarmHigh As Integer = 1                'QCアリラーム測定値高


    ''' <summary>
    ''' Filled only by CalcData; 0 until it runs.
    ''' </summary>
    Private mGouhiLow As Integer
    Private mGouhiNormal As Integer
    Private mGouhiHigh As Integer
    Private mQCAlarmLow As Integer
    Private mQCAlarmNormal As Integer
    Private mQCAlarmHigh As Integer
#End Region

#Region "アクセッサ"
    Public ReadOnly Property GouhiLow() As Integer
        Get
            Return mGouhiLow
        End Get
    End Property

    Public ReadOnly Property GouhiNormal() As Integer
        Get
            Return mGouhiNormal
        End Get
    End Property

    Public ReadOnly Property GouhiHigh() As Integer
        Get
            Return mGouhiHigh
        End Get
    End Property

    Public ReadOnly Property QCAlarmLow() As Integer
        Get
            Return mQCAlarmLow
        End Get
    End Property

    Public ReadOnly Property QCAlarmNormal() As Integer
        Get
            Return mQCAlarmNormal
        End Get
    End Property

    Public ReadOnly Property QCAlarmHigh() As Integer
        Get
            Return mQCAlarmHigh
        End Get
    End Property
#End Region

#Region "クラス操作関数"
    Public Sub New()
        ' 16 matches MemByteSize.
        MyBase.New(16)
    End Sub
    Public Overrides Function MemByteSize() As Integer
        Return 16
    End Function
    Public Overrides Function MemByteAddress() As Integer
        ' Starts at 7800 + 60, right after the third MemMeasKekka block.
        Return 7860
    End Function

    ''' <summary>
    ''' An exception stops decoding at the failing field, leaving later fields at their previous
    ''' values.
    ''' </summary>
    Public Sub CalcData()
        Try
            mGouhiLow = Me.GetIntValue(MEM_ADDRESS_GouhiLow, MEM_SIZE_GouhiLow)                   '合否判定数値低
            mGouhiNormal = Me.GetIntValue(MEM_ADDRESS_GouhiNormal, MEM_SIZE_GouhiNormal)          '合否判定数値正常
            mGouhiHigh = Me.GetIntValue(MEM_ADDRESS_GouhiHigh, MEM_SIZE_GouhiHigh)                '合否判定数値高
            mQCAlarmLow = Me.GetIntValue(MEM_ADDRESS_QCAlarmLow, MEM_SIZE_QCAlarmLow)             'QCアリラーム測定値低
            mQCAlarmNormal = Me.GetIntValue(MEM_ADDRESS_QCAlarmNormal, MEM_SIZE_QCAlarmNormal)    'QCアリラーム測定値正常
            mQCAlarmHigh = Me.GetIntValue(MEM_ADDRESS_QCAlarmHigh, MEM_SIZE_QCAlarmHigh)          'QCアリラーム測定値高
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "列挙定数定義"
    '合否判定状態
    Public Enum GOUHI As Integer
        ''' <summary>
        ''' NO_USE (2) is a third state beside pass (0) and fail (1).
        ''' </summary>
        PASS = 0
        NG = 1
        NO_USE = 2
    End Enum

    'QCアラーム
    Public Enum QC_ALARM As Integer
        ''' <summary>
        ''' KIKAN_OK is 1 and KIKAN_NG is 2, even though NG is declared first; compare by name, not
        ''' by order.
        ''' </summary>
        PASS = 0
        KIKAN_NG = 2
        KIKAN_OK = 1
    End Enum
#End Region
End Class
