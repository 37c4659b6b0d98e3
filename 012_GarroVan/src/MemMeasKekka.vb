''' <summary>
''' Decodes one 60-byte measurement-result block into typed fields and builds a CSV row from them.
''' CalcData must run first: it reads the numbers, the fixed-width ASCII strings and the three
''' packed flag bytes out of the block, and every property and GetCSVData only returns those decoded
''' copies. KekkaIndex picks which of three equal-sized blocks MemByteAddress points at. The
''' not-read flags decoded from byte 39 make GetCSVData and the expiry CSV properties write fixed
''' placeholders instead of the stored ID, lot numbers and expiry dates.
''' </summary>
Public Class MemMeasKekka
    Inherits MemBase

#Region "メモリマップ定義"
    ''' <summary>
    ''' Only MemByteAddress reads this; values 0–2 pick one of the three result blocks, and any
    ''' other value makes it return -1.
    ''' </summary>
    Private KekkaIndex As Integer
    '測定値番号ごとの測定結果数
    '選択した測定値についての算出結果を示す数値情報メモリ
    'ブロック先頭からのオフセットアドレス
    Private mMeasYear As Integer                                  '測定年月日
    Private mMeasMonth As Integer
    Private mMeasDay As Integer
    Private mMeasHour As Integer                                  '測定時分秒
    Private mMeasMinute As Integer
    Private mMeasSecond As Integer
    Private mGlucose As Integer                                   '測定値
    Private mMeasID As String                                     '測定ID
    Private mLotNoControl As String                               'ロット番号（コントロール液）
    Private mLotNoSensor As String                                'Lot No（センサストリップ）
    Private mMeasNo As Integer                                    '測定回数
    Private mControlRangeUP As Integer                            'コントロール数値範囲（上限）
    Private mControlRangeLOW As Integer                           'コントロール数値範囲（下限）
    Private mControlKigenYear As Integer                          'コントロール使用期限年
    Private mControlKigenMonth As Integer                         'コントロール使用期限月
    Private mSensorKigenYear As Integer                           'センサーストリップ使用期限年
    Private mSensorKigenMonth As Integer                          'センサーストリップ使用期限月
    Private mMeasNoNotReset As Integer                            '測定回数（リセット無し）

    ''' <summary>
    ''' Offsets 0 through 49 are contiguous, so each field starts where the previous one ends. For
    ''' example, MeasID at 8 with 15 bytes ends at 22, so LotNoControl starts at 23. Bytes 50–51 are
    ''' not mapped, and MeasNoNotReset at 52 lies inside the 60-byte block.
    ''' </summary>
    Public Const MEM_ADDRESS_Glucose As Integer = 0              '測定値
    Public Const MEM_ADDRESS_MeasYear As Integer = 2             '測定年月日
    Public Const MEM_ADDRESS_MeasMonth As Integer = 3
    Public Const MEM_ADDRESS_MeasDay As Integer = 4
    Public Const MEM_ADDRESS_MeasHour As Integer = 5             '測定時分秒
    Public Const MEM_ADDRESS_MeasMinute As Integer = 6
    Public Const MEM_ADDRESS_MeasSecond As Integer = 7
    Public Const MEM_ADDRESS_MeasID As Integer = 8               '測定ID
    Public Const MEM_ADDRESS_LotNoControl As Integer = 23        'ロット番号（コントロール液）
    Public Const MEM_ADDRESS_LotNoSensor As Integer = 30         'Lot No（センサストリップ）
    ''' <summary>
    ''' These three single bytes each pack several flags. SetRecvDataFlgA, SetRecvDataFlgB and
    ''' SetRecvDataNotReadFlg split them into separate fields, and the bytes themselves are never
    ''' stored.
    ''' </summary>
    Public Const MEM_ADDRESS_FlagA As Integer = 37               'フラグ（A）
    Public Const MEM_ADDRESS_FlagB As Integer = 38               'フラグ（B）
    Public Const MEM_ADDRESS_NotReadFlg As Integer = 39          '未読取状態フラグ
    Public Const MEM_ADDRESS_MeasNo As Integer = 40              '測定回数
    Public Const MEM_ADDRESS_ControlRangeUp As Integer = 42      'コントロール数値範囲（上限）
    Public Const MEM_ADDRESS_ControlRangeLow As Integer = 44     'コントロール数値範囲（下限）
    Public Const MEM_ADDRESS_ControlKigenYear As Integer = 46    'コントロール使用期限年
    Public Const MEM_ADDRESS_ControlKigenMonth As Integer = 47   'コントロール使用期限月
    Public Const MEM_ADDRESS_SensorKigenYear As Integer = 48     'センサーストリップ使用期限年
    Public Const MEM_ADDRESS_SensorKigenMonth As Integer = 49    'センサーストリップ使用期限月
    Public Const MEM_ADDRESS_MeasNoNotReset As Integer = 52      '測定回数（リセット無し）

#End Region

#Region "メモリマップサイズ定義"
    '測定値番号ごとの測定結果数
    '選択した測定値についての算出結果を示す数値情報メモリ
    'データサイズ（バイト数）
    Public Const MEM_SIZE_Glucose As Integer = 2                 '測定値
    Public Const MEM_SIZE_MeasYear As Integer = 1                '測定年月日
    Public Const MEM_SIZE_MeasMonth As Integer = 1
    Public Const MEM_SIZE_MeasDay As Integer = 1
    Public Const MEM_SIZE_MeasHour As Integer = 1                '測定時分秒
    Public Const MEM_SIZE_MeasMinute As Integer = 1
    Public Const MEM_SIZE_MeasSecond As Integer = 1
    Public Const MEM_SIZE_MeasID As Integer = 15                 '測定ID
    Public Const MEM_SIZE_LotNoControl As Integer = 7            'ロット番号（コントロール液）
    Public Const MEM_SIZE_LotNoSensor As Integer = 7             'Lot No（センサストリップ）
    Public Const MEM_SIZE_FlagA As Integer = 1                   'フラグ（A）
    Public Const MEM_SIZE_FlagB As Integer = 1                   'フラグ（B）
    Public Const MEM_SIZE_NotReadFlg As Integer = 1              '未読取状態フラグ　
    Public Const MEM_SIZE_MeasNo As Integer = 2                  '測定回数
    Public Const MEM_SIZE_ControlRangeUp As Integer = 2          'コントロール数値範囲（上限）
    Public Const MEM_SIZE_ControlRangeLow As Integer = 2         'コントロール数値範囲（下限）
    Public Const MEM_SIZE_ControlKigenYear As Integer = 1        'コントロール使用期限年
    Public Const MEM_SIZE_ControlKigenMonth As Integer = 1       'コントロール使用期限月
    Public Const MEM_SIZE_SensorKigenYear As Integer = 1         'センサーストリップ使用期限年
    Public Const MEM_SIZE_SensorKigenMonth As Integer = 1        'センサーストリップ使用期限月
    Public Const MEM_SIZE_MeasNoNotReset As Integer = 1          '測定回数（リセット無し）
#End Region

#Region "フラグ・取得情報"
    ''' <summary>
    ''' Filled from the FlagA byte at offset 37 by SetRecvDataFlgA.
    ''' </summary>
    Private mFlgA_Control As Integer                              'コントロール液測定結果判定
    Private mFlgA_Delete As Integer                               'データ削除
    Private mFlgA_TempWarning As Integer                          '温度警告
    Private mFlgA_ContorolType As Integer                         'QC種別
    Private mFlgA_Gouhi As Integer                                '合否判定
    Private mFlgA_MostHighLow As Integer                          '測定範囲

    ''' <summary>
    ''' Filled from the FlagB byte at offset 38 by SetRecvDataFlgB.
    ''' </summary>
    Private mFlgB_UpdateRireki As Integer                         '測定ID発行
    Private mFlgB_IDSet01 As Integer                              '測定IDセット有無（01）無しの場合ID連番（上）
    Private mFlgB_IDSet02 As Integer                              '測定IDセット有無（02）無しの場合ID連番（下）
    Private mFlgB_IDSet03 As Integer                              '測定IDセット有無（03）無しの場合ID手動入力

    ''' <summary>
    ''' A value of IS_READ.MIDOKU (1) here makes GetCSVData and ControlKigenCSV/SensorKigenCSV
    ''' output placeholders for the matching field.
    ''' </summary>
    Private mNReadFlg_Control As Integer                          'LotNo(コントロール液)未読取
    Private mNReadFlg_Sensor As Integer                           'LotNo（センサーストリップ）未読取
    Private mNReadFlg_MeasID As Integer                           '測定ID未読取
#End Region
#Region "アクセッサ"
    ''' <summary>
    ''' Builds one comma-separated row in a fixed column order. The order is glucose, the 12-digit
    ''' date/time, then length and padded text for the ID, control lot and sensor lot. The thirteen
    ''' flags follow, then the two counts, the control range, both expiry values and the unreset
    ''' count.
    ''' </summary>
    Function GetCSVData() As String
        Try
            Dim sb As New System.Text.StringBuilder
            sb.Append(mGlucose).Append(",")
            sb.Append(Me.MeasDatetimeCSV).Append(",")
            ' For an unread ID, the length column is the full field size (15) and the text is 15
            ' spaces. The row therefore keeps the same shape whatever bytes the block holds.
            If (mNReadFlg_MeasID = MemMeasKekka.IS_READ.MIDOKU) Then
                sb.Append(MEM_SIZE_MeasID).Append(",")
                sb.Append(New String(" "c, MemMeasKekka.MEM_SIZE_MeasID)).Append(",")
            Else
                ' The length is taken from the raw string before ConvCSVData and the text is
                ' padded to 15. For example, an ID "AB12" gives "4," followed by "AB12" and 11
                ' spaces.
                sb.Append(mMeasID.Length).Append(",")
                sb.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(mMeasID), MEM_SIZE_MeasID)).Append(",")
            End If
            ' Same placeholder rule as the ID, using the 7-byte control lot width.
            If (mNReadFlg_Control = MemMeasKekka.IS_READ.MIDOKU) Then
                sb.Append(MEM_SIZE_LotNoControl).Append(",")
                sb.Append(New String(" "c, MEM_SIZE_LotNoControl)).Append(",")
            Else
                sb.Append(mLotNoControl.Length).Append(",")
                sb.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(mLotNoControl), MEM_SIZE_LotNoControl)).Append(",")
            End If
            ' Same rule again for the sensor lot, also 7 bytes wide.
            If (mNReadFlg_Sensor = MemMeasKekka.IS_READ.MIDOKU) Then
                sb.Append(MEM_SIZE_LotNoSensor).Append(",")
                sb.Append(New String(" "c, MEM_SIZE_LotNoSensor)).Append(",")
            Else
                sb.Append(mLotNoSensor.Length).Append(",")
                sb.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(mLotNoSensor), MEM_SIZE_LotNoSensor)).Append(",")
            End If
            ' The flag columns follow the field order FlagA, FlagB, then not-read, not the bit
            ' order inside each byte.
            sb.Append(mFlgA_Control).Append(",")
            sb.Append(mFlgA_Delete).Append(",")
            sb.Append(mFlgA_TempWarning).Append(",")
            sb.Append(mFlgA_ContorolType).Append(",")
            sb.Append(mFlgA_Gouhi).Append(",")
            sb.Append(mFlgA_MostHighLow).Append(",")
            sb.Append(mFlgB_UpdateRireki).Append(",")
            sb.Append(mFlgB_IDSet01).Append(",")
            sb.Append(mFlgB_IDSet02).Append(",")
            sb.Append(mFlgB_IDSet03).Append(",")
            sb.Append(mNReadFlg_Control).Append(",")
            sb.Append(mNReadFlg_Sensor).Append(",")
            sb.Append(mNReadFlg_MeasID).Append(",")
            sb.Append(mMeasNo).Append(",")
            sb.Append(mControlRangeUP).Append(",")
            sb.Append(mControlRangeLOW).Append(",")
            ' Both expiry columns carry "----" when the matching lot is unread (see
            ' ControlKigenCSV).
            sb.Append(Me.ControlKigenCSV).Append(",")
            sb.Append(Me.SensorKigenCSV).Append(",")
            sb.Append(mMeasNoNotReset)
            Return sb.ToString
        Catch ex As Exception
            ' Any exception ends the row build. One example is a Nothing string when CalcData has
            ' not run, since .Length throws. The result is then an empty string, never a partial
            ' row.
            Return ""
        End Try
    End Function

    Public Overrides Function MemByteSize() As Integer
        ' Matches the 60 passed to MyBase.New and the 60-byte spacing of the addresses in
        ' MemByteAddress.
        Return 60

    End Function

    Public Overrides Function MemByteAddress() As Integer
        ' Three blocks at a 60-byte stride: index 0 gives 7680, 1 gives 7680 + 60 = 7740, and 2
        ' gives 7680 + 120 = 7800.
        Select Case KekkaIndex
            Case 0
                Return 7680
            Case 1
                Return 7740
            Case 2
                Return 7800
            Case Else
                Return -1
        End Select


    End Function

    ReadOnly Property MeasNo() As Integer
        Get
            Return mMeasNo
        End Get
    End Property

    'コントロール数値範囲（上限）
    ReadOnly Property ControlRangeUP() As Integer
        Get
            Return mControlRangeUP
        End Get
    End Property

    'コントロール数値範囲（下限）
    ReadOnly Property ControlRangeLOW() As Integer
        Get
            Return mControlRangeLOW
        End Get
    End Property

    'コントロール使用期限年
    ReadOnly Property ControlKigenYear() As Integer
        Get
            Return mControlKigenYear
        End Get
    End Property

    'コントロール使用期限月
    ReadOnly Property ControlKigenMonth() As Integer
        Get
            Return mControlKigenMonth
        End Get
    End Property

    'コントロール使用期限
    ReadOnly Property ControlKigenCSV() As String
        Get
            ' When the control lot is unread this returns "----". Otherwise it returns two-digit
            ' year then month, so year 9 and month 4 give "0904".
            If (mNReadFlg_Control = IS_READ.MIDOKU) Then
                Return "----"
            End If
            Return String.Format("{0:00}{1:00}", mControlKigenYear, mControlKigenMonth)
        End Get
    End Property

    'センサーストリップ使用期限年
    ReadOnly Property SensorKigenYear() As String
        Get
            ' Unlike ControlKigenYear this returns a string, and CStr adds no padding, so 4 gives
            ' "4".
            Return CStr(mSensorKigenYear)
        End Get
    End Property

    'センサーストリップ使用期限月
    ReadOnly Property SensorKigenMonth() As String
        Get
            Return CStr(mSensorKigenMonth)
        End Get
    End Property

    ReadOnly Property SensorKigenCSV() As String
        Get
            ' Same "----" rule as ControlKigenCSV, keyed on the sensor not-read flag.
            If (mNReadFlg_Sensor = IS_READ.MIDOKU) Then
                Return "----"
            End If
            Return String.Format("{0:00}{1:00}", mSensorKigenYear, mSensorKigenMonth)
        End Get
    End Property



    '最高最低
    ReadOnly Property FlgA_MostHighLow() As Integer
        Get
            Return mFlgA_MostHighLow
        End Get
    End Property

    '合否判定
    ReadOnly Property FlgA_Gouhi() As Integer
        Get
            Return mFlgA_Gouhi
        End Get
    End Property

    'QC種別
    ReadOnly Property FlgA_ContorolType() As Integer
        Get
            Return mFlgA_ContorolType
        End Get
    End Property

    '温度警告
    ReadOnly Property FlgA_TempWarning() As Integer
        Get
            Return mFlgA_TempWarning
        End Get
    End Property

    'コントロール
    ReadOnly Property FlgA_Control() As Integer
        Get
            Return mFlgA_Control
        End Get
    End Property

    '削除
    ReadOnly Property FlgA_Delete() As Integer
        Get
            Return mFlgA_Delete
        End Get
    End Property

    Private Sub SetRecvDataFlgA()
        Try
            ' All six reads use byte 37. If the last two arguments are taken as position and
            ' width, (7,1), (6,1), (5,1), (3,2), (2,1) and (0,2) cover positions 0–7 exactly once.
            ' On an exception the fields read so far keep their new values and the rest keep their
            ' old ones.
            mFlgA_Control = Me.GetIntValue(MEM_ADDRESS_FlagA, 7, 1)
            mFlgA_Delete = Me.GetIntValue(MEM_ADDRESS_FlagA, 6, 1)
            mFlgA_TempWarning = Me.GetIntValue(MEM_ADDRESS_FlagA, 5, 1)
            mFlgA_ContorolType = Me.GetIntValue(MEM_ADDRESS_FlagA, 3, 2)
            mFlgA_Gouhi = Me.GetIntValue(MEM_ADDRESS_FlagA, 2, 1)
            mFlgA_MostHighLow = Me.GetIntValue(MEM_ADDRESS_FlagA, 0, 2)

        Catch ex As Exception

        End Try
    End Sub

    'フラグB
    '測定IDセット有無（01）無しの場合ID連番（上）
    ReadOnly Property FlgB_IDSet01() As Integer
        Get
            Return mFlgB_IDSet01
        End Get
    End Property

    '測定IDセット有無（02）無しの場合ID連番（下）
    ReadOnly Property FlgB_IDSet02() As Integer
        Get
            Return mFlgB_IDSet02
        End Get
    End Property
    '測定IDセット有無（03）無しの場合ID手動入力
    ReadOnly Property FlgB_IDSet03() As Integer
        Get
            Return mFlgB_IDSet03
        End Get
    End Property

    '測定ID発行
    ReadOnly Property FlgB_UpdateRireki() As Integer
        Get
            Return mFlgB_UpdateRireki
        End Get
    End Property

    Private Sub SetRecvDataFlgB()
        Try
            ' Only positions 7, 2, 1 and 0 of FlagB are read. Positions 3–6 are not decoded into
            ' any field.
            mFlgB_UpdateRireki = Me.GetIntValue(MEM_ADDRESS_FlagB, 7, 1)
            mFlgB_IDSet01 = Me.GetIntValue(MEM_ADDRESS_FlagB, 2, 1)
            mFlgB_IDSet02 = Me.GetIntValue(MEM_ADDRESS_FlagB, 1, 1)
            mFlgB_IDSet03 = Me.GetIntValue(MEM_ADDRESS_FlagB, 0, 1)
        Catch ex As Exception

        End Try
    End Sub


    'LotNo(コントロール液)未読取
    ReadOnly Property NReadFlg_Control() As Integer
        Get
            Return mNReadFlg_Control
        End Get
    End Property

    'LotNo（センサーストリップ）未読取
    ReadOnly Property NReadFlg_Sensor() As Integer
        Get
            Return mNReadFlg_Sensor
        End Get
    End Property

    '測定ID未読取
    ReadOnly Property NReadFlg_MeasID() As Integer
        Get
            Return mNReadFlg_MeasID
        End Get
    End Property

    Private Sub SetRecvDataNotReadFlg()
        Try
            ' Positions 7, 5 and 3 of byte 39 are read, one per lot/ID field. The value 1 means
            ' not read (IS_READ.MIDOKU).
            mNReadFlg_Control = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 7, 1)
            mNReadFlg_Sensor = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 5, 1)
            mNReadFlg_MeasID = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 3, 1)

        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property LotNoSensor() As String
        Get
            Return mLotNoSensor
        End Get
    End Property

    Public ReadOnly Property LotNoControl() As String
        Get
            Return mLotNoControl
        End Get
    End Property

    Public ReadOnly Property MeasID() As String
        Get
            Return mMeasID
        End Get
    End Property

    Public ReadOnly Property MeasYear() As Integer
        Get
            Return mMeasYear
        End Get
    End Property

    Public ReadOnly Property FormatMeasDatetime() As String
        Get
            ' The stored year is a one-byte offset, so 2000 is added and printed with four digits.
            ' Every other part is padded to two digits.
            Return String.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}:{5:00}", _
                    mMeasYear + 2000, _
                    mMeasMonth, _
                    mMeasDay, _
                    mMeasHour, _
                    mMeasMinute, _
                    mMeasSecond)

        End Get
    End Property

    Public ReadOnly Property MeasDatetime() As String
        Get
            ' Same values as FormatMeasDatetime without separators: 14 characters when each part
            ' fits its width.
            Return String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", _
                    mMeasYear + 2000, _
                    mMeasMonth, _
                    mMeasDay, _
                    mMeasHour, _
                    mMeasMinute, _
                    mMeasSecond)

        End Get
    End Property
    Public ReadOnly Property MeasDatetimeCSV() As String
        Get
            ' Unlike MeasDatetime, this keeps the raw stored year with no 2000 added, giving 12
            ' characters. {0:00} pads 7 to "07", but a value of 100 or more would widen its part.
            Return String.Format("{0:00}{1:00}{2:00}{3:00}{4:00}{5:00}", _
                    mMeasYear, _
                    mMeasMonth, _
                    mMeasDay, _
                    mMeasHour, _
                    mMeasMinute, _
                    mMeasSecond)

        End Get
    End Property


    Public ReadOnly Property MeasMonth() As Integer
        Get
            Return mMeasMonth
        End Get
    End Property

    Public ReadOnly Property MeasDay() As Integer
        Get
            Return mMeasDay
        End Get
    End Property

    Public ReadOnly Property MeasHour() As Integer
        Get
            Return mMeasHour
        End Get
    End Property


    Public ReadOnly Property MeasMinute() As Integer
        Get
            Return mMeasMinute
        End Get
    End Property

    Public ReadOnly Property MeasSecond() As Integer
        Get
            Return mMeasSecond
        End Get
    End Property

    Public ReadOnly Property Glucose() As Integer
        Get
            Return mGlucose
        End Get
    End Property

    Public ReadOnly Property MeasNoNotReset() As Integer
        Get
            Return mMeasNoNotReset
        End Get
    End Property
#End Region

#Region "クラス操作関数"
    Public Sub New()
        ' The 60-byte size must match MemByteSize and the offset map above.
        MyBase.New(60)
    End Sub

    ''' <summary>
    ''' Call this after the block's bytes are present and before reading any property or GetCSVData.
    ''' An exception stops decoding at the failing field, and every later field keeps its previous
    ''' value.
    ''' </summary>
    Public Sub CalcData()
        Try
            mGlucose = Me.GetIntValue(MEM_ADDRESS_Glucose, MEM_SIZE_Glucose)                                            '測定値
            mMeasYear = Me.GetIntValue(MEM_ADDRESS_MeasYear, MEM_SIZE_MeasYear)                                         '測定年月日
            mMeasMonth = Me.GetIntValue(MEM_ADDRESS_MeasMonth, MEM_SIZE_MeasMonth)
            mMeasDay = Me.GetIntValue(MEM_ADDRESS_MeasDay, MEM_SIZE_MeasDay)
            mMeasHour = Me.GetIntValue(MEM_ADDRESS_MeasHour, MEM_SIZE_MeasHour)                                         '測定時分秒
            mMeasMinute = Me.GetIntValue(MEM_ADDRESS_MeasMinute, MEM_SIZE_MeasMinute)
            mMeasSecond = Me.GetIntValue(MEM_ADDRESS_MeasSecond, MEM_SIZE_MeasSecond)
            ' The three strings are fixed-width ASCII reads of 15, 7 and 7 bytes. Their raw
            ' lengths feed the GetCSVData length columns.
            mMeasID = Me.GetAsciiString(MEM_ADDRESS_MeasID, MEM_SIZE_MeasID)                                            '測定ID
            mLotNoControl = Me.GetAsciiString(MEM_ADDRESS_LotNoControl, MEM_SIZE_LotNoControl)                          'ロット番号（コントロール液）
            mLotNoSensor = Me.GetAsciiString(MEM_ADDRESS_LotNoSensor, MEM_SIZE_LotNoSensor)                             'Lot No（センサストリップ）
            ' The packed flag bytes are split by the helpers in the same pass.
            SetRecvDataFlgA()
            SetRecvDataFlgB()
            SetRecvDataNotReadFlg()
            mMeasNo = Me.GetIntValue(MEM_ADDRESS_MeasNo, MEM_SIZE_MeasNo)                                               '測定回数
            mControlRangeUP = Me.GetIntValue(MEM_ADDRESS_ControlRangeUp, MEM_SIZE_ControlRangeUp)                       'コントロール数値範囲（上限）
            mControlRangeLOW = Me.GetIntValue(MEM_ADDRESS_ControlRangeLow, MEM_SIZE_ControlRangeLow)                    'コントロール数値範囲（下限）
            mControlKigenYear = Me.GetIntValue(MEM_ADDRESS_ControlKigenYear, MEM_SIZE_ControlKigenYear)                 'コントロール使用期限年
            mControlKigenMonth = Me.GetIntValue(MEM_ADDRESS_ControlKigenMonth, MEM_SIZE_ControlKigenMonth)              'コントロール使用期限月
            mSensorKigenYear = Me.GetIntValue(MEM_ADDRESS_SensorKigenYear, MEM_SIZE_SensorKigenYear)                    'センサーストリップ使用期限年
            mSensorKigenMonth = Me.GetIntValue(MEM_ADDRESS_SensorKigenMonth, MEM_SIZE_SensorKigenMonth)                 'センサーストリップ使用期限月
            mMeasNoNotReset = Me.GetIntValue(MEM_ADDRESS_MeasNoNotReset, MEM_SIZE_MeasNoNotReset)                       '測定回数（リセット無し）


        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "列挙定数定義"
    '測定値状態
    Public Enum IS_READ As Integer
        ''' <summary>
        ''' The only two values GetCSVData and the expiry CSV properties test for. Any value other
        ''' than MIDOKU is treated as read.
        ''' </summary>
        KIDOKU = 0     '読取済み
        MIDOKU = 1     '未読取
    End Enum

#End Region

End Class
