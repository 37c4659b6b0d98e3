''' <summary>
''' Mirrors a 128-byte communication/clock-control block. It builds the fixed-length write commands
''' that set the device clock and then its checksum. PreUpdateTimeSetInfo must run first: it
''' captures the PC clock into the date bytes the command builders send. It also writes the same
''' values into the inherited checksum buffer, so CalcCheckSum, called by SetBaseCmd_UpdateCheckSum,
''' sums bytes that match what was written. CalcData separately decodes the block's request,
''' clock-setting state and device date fields.
''' </summary>
Public Class MemMotionControl
    Inherits MemBase
#Region "メモリマップ"
    '通信制御系情報
    'ブロック先頭からのオフセットアドレス
    Public Const MEM_ADDRESS_USBConnectRequest As Integer = 0            'USB接続要求
    ''' <summary>
    ''' Offsets 0–11 are contiguous (4-byte request, 2-byte setting state, six 1-byte date parts).
    ''' The checksum sits at 104–105, and bytes 12–103 are unmapped here but still included in
    ''' CalcCheckSum's sum.
    ''' </summary>
    Public Const MEM_ADDRESS_TimeSetInfo As Integer = 4                  '時計設定指示
    Public Const MEM_ADDRESS_DeviceYear As Integer = 6                   'ディバイス日付（年）
    Public Const MEM_ADDRESS_DeviceMonth As Integer = 7                  'ディバイス日付（月）
    Public Const MEM_ADDRESS_DeviceDay As Integer = 8                    'ディバイス日付（日）
    Public Const MEM_ADDRESS_DeviceHour As Integer = 9                   'ディバイス日付（時）
    Public Const MEM_ADDRESS_DeviceMinute As Integer = 10                'ディバイス日付（分）
    Public Const MEM_ADDRESS_DeviceSecond As Integer = 11                'ディバイス日付（秒）
    Public Const MEM_ADDRESS_CheckSum As Integer = 104                   'チェックサム

    '通信制御系情報
    'データサイズ（バイト数）
    Public Const MEM_SIZE_USBConnectRequest As Integer = 4                    'USB接続要求
    Public Const MEM_SIZE_TimeSetInfo As Integer = 2                          '時計設定指示
    Public Const MEM_SIZE_DeviceYear As Integer = 1                           'ディバイス日付（年）
    Public Const MEM_SIZE_DeviceMonth As Integer = 1                          'ディバイス日付（月）
    Public Const MEM_SIZE_DeviceDay As Integer = 1                            'ディバイス日付（日）
    Public Const MEM_SIZE_DeviceHour As Integer = 1                           'ディバイス日付（時）
    Public Const MEM_SIZE_DeviceMinute As Integer = 1                         'ディバイス日付（分）
    Public Const MEM_SIZE_DeviceSecond As Integer = 1                         'ディバイス日付（秒）
    Public Const MEM_SIZE_CheckSum As Integer = 2                             'チェックサム

    ''' <summary>
    ''' One span over the six one-byte date parts, offsets 6 through 11.
    ''' </summary>
    Public Const MEM_ADDRESS_DeviceDateTime As Integer = 6                   '時刻用連続アドレス
    Public Const MEM_SIZE_DeviceDateTime As Integer = 6                       '時刻用連続アドレス

    ''' <summary>
    ''' Set only by CalcData; 0 until it runs.
    ''' </summary>
    Private mUSBConnectRequest As Integer                                   'USB接続要求
    Private mTimeSetInfo As Integer                                         '時計設定指示
    Private mDeviceYear As Integer                                          'ディバイス日付（年）
    Private mDeviceMonth As Integer                                         'ディバイス日付（月）
    Private mDeviceDay As Integer                                           'ディバイス日付（日）
    Private mDeviceHour As Integer                                          'ディバイス日付（時）
    Private mDeviceMinute As Integer                                        'ディバイス日付（分）
    Private mDeviceSecond As Integer                                        'ディバイス日付（秒）
#End Region

#Region "アクセッサ"
    '時計情報用PC現在日時
    Private mDatenow As Date
    ''' <summary>
    ''' Set only by PreUpdateTimeSetInfo and read by the command builders. Each stays 0 until that
    ''' method runs, so a command built earlier carries zeros.
    ''' </summary>
    Private dateYear As Byte
    Private dateMonth As Byte
    Private dateDay As Byte
    Private dateHour As Byte
    Private dateMinute As Byte
    Private dateSecond As Byte


    Public ReadOnly Property USBConnectRequest() As Integer
        Get
            Return mUSBConnectRequest
        End Get
    End Property

    Public ReadOnly Property TimeSetInfo() As Integer
        Get
            Return mTimeSetInfo
        End Get
    End Property

    Public ReadOnly Property TimeSetInfoDisp() As String
        Get
            ' 0 (OTHER) and any value outside 1–4 fall through to the "no instruction" text.
            Select Case mTimeSetInfo
                Case TIME_SET_INFO.GMN_HYOJI_SHIJI
                    Return "設定画面表示指示"
                Case TIME_SET_INFO.GMN_HYOJI
                    Return "設定画面表示"
                Case TIME_SET_INFO.START_SHIJI
                    Return "設定画面指示"
                Case TIME_SET_INFO.SET_OK
                    Return "設定完了"
                Case Else
                    Return "指示なし"
            End Select
        End Get
    End Property

#End Region

#Region "クラス操作関数"
    Public Sub New()
        ' 128 matches MemByteSize and the checksum range below.
        MyBase.New(128)
    End Sub
    ''' <summary>
    ''' An exception stops decoding at the failing field, leaving later fields at their previous
    ''' values.
    ''' </summary>
    Public Sub CalcData()
        Try
            mUSBConnectRequest = Me.GetIntValue(MEM_ADDRESS_USBConnectRequest, MEM_SIZE_USBConnectRequest)
            mTimeSetInfo = Me.GetIntValue(MEM_ADDRESS_TimeSetInfo, MEM_SIZE_TimeSetInfo)
            mDeviceYear = Me.GetIntValue(MEM_ADDRESS_DeviceYear, MEM_SIZE_DeviceYear)
            mDeviceMonth = Me.GetIntValue(MEM_ADDRESS_DeviceMonth, MEM_SIZE_DeviceMonth)
            mDeviceDay = Me.GetIntValue(MEM_ADDRESS_DeviceDay, MEM_SIZE_DeviceDay)
            mDeviceHour = Me.GetIntValue(MEM_ADDRESS_DeviceHour, MEM_SIZE_DeviceHour)
            mDeviceMinute = Me.GetIntValue(MEM_ADDRESS_DeviceMinute, MEM_SIZE_DeviceMinute)
            mDeviceSecond = Me.GetIntValue(MEM_ADDRESS_DeviceSecond, MEM_SIZE_DeviceSecond)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "列挙定数定義"
    '時計設定情報
    Public Enum TIME_SET_INFO As Integer
        GMN_HYOJI_SHIJI = 1     '設定画面表示指示
        GMN_HYOJI = 2           '設定画面表示
        START_SHIJI = 3         '時刻設定指示
        SET_OK = 4              '設定完了
        OTHER = 0 'その他
    End Enum
#End Region

#Region "時刻情報参照用"
    Public ReadOnly Property date_Year() As Byte
        Get
            Return dateYear
        End Get
    End Property
    Public ReadOnly Property date_Month() As Byte
        Get
            Return dateMonth
        End Get
    End Property
    Public ReadOnly Property date_Day() As Byte
        Get
            Return dateDay
        End Get
    End Property

    Public ReadOnly Property date_Hour() As Byte
        Get
            Return dateHour
        End Get
    End Property

    Public ReadOnly Property date_Minute() As Byte
        Get
            Return dateMinute
        End Get
    End Property

    Public ReadOnly Property date_Second() As Byte
        Get
            Return dateSecond
        End Get
    End Property

#End Region

#Region "旧ロジック：日付変換チェックサム再計算"
    ''' <summary>
    ''' The date bytes are refreshed on every call whatever the argument. Only GMN_HYOJI_SHIJI and
    ''' START_SHIJI also patch the checksum buffer, and on any exception the method returns quietly.
    ''' </summary>
    Public Sub PreUpdateTimeSetInfo(ByVal TimeSetInfo As TIME_SET_INFO)
        Try

            '更新するタイミングでDateTime取得
            mDatenow = Nothing
            ' The year is stored as an offset from 2000 in one byte. CByte throws for a result
            ' outside 0–255, and then no buffer bytes are updated.
            mDatenow = Now
            dateYear = CByte(mDatenow.Year - 2000)
            dateMonth = CByte(mDatenow.Month)
            dateDay = CByte(mDatenow.Day)
            dateHour = CByte(mDatenow.Hour)
            dateMinute = CByte(mDatenow.Minute)
            dateSecond = CByte(mDatenow.Second)

            Select Case TimeSetInfo
                Case TIME_SET_INFO.GMN_HYOJI_SHIJI
                    '時計情報をチェックサムに更新
                    '1.時計設定情報
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_TimeSetInfo) = ComFunc.LowerValue(TimeSetInfo)
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_TimeSetInfo + 1) = ComFunc.UpperValue(TimeSetInfo)
                    '2.ディバイス日付
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceYear) = dateYear
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceMonth) = dateMonth

                Case TIME_SET_INFO.START_SHIJI

                    '時計情報をチェックサムに更新
                    '1.時計設定情報
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_TimeSetInfo) = ComFunc.LowerValue(TimeSetInfo)
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_TimeSetInfo + 1) = ComFunc.UpperValue(TimeSetInfo)
                    '2.ディバイス日付
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceYear) = dateYear
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceMonth) = dateMonth
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceDay) = dateDay
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceHour) = dateHour
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceMinute) = dateMinute
                    mBytRecvDataForCalcChecksum(MEM_ADDRESS_DeviceSecond) = dateSecond

                ' GMN_HYOJI and every other value leave the checksum buffer unchanged; only the
                ' date bytes were refreshed.
                Case TIME_SET_INFO.GMN_HYOJI

            End Select


        Catch ex As Exception

        End Try
    End Sub
#End Region

    Public Overrides Function MemByteSize() As Integer
        Return 128
    End Function
    Public Overrides Function MemByteAddress() As Integer
        Return 7876
    End Function
    ''' <summary>
    ''' Builds the same 11-byte frame as SetBaseCmd_UpdateDateTime01 for the same TimeSetInfo.
    ''' SendCommand is replaced with a new object even when it was passed in non-empty.
    ''' </summary>
    Public Sub SetBaseCmd_UpdateTimeSetInfo(ByRef SendCommand As BaseCmd, ByVal TimeSetInfo As TIME_SET_INFO)

        Try
            Dim intWriteAddress As Integer = 1970

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78


            ' MEM_ADDRESS_DeviceSecond is 11, used here as a byte count, so bytData runs from
            ' index 0 to 10.
            SendCommand.DataLength = MEM_ADDRESS_DeviceSecond    '送信する書込み先アドレスまでのデータ長

            Dim bytNewData(SendCommand.DataLength - 1) As Byte
            '2.USB接続要求（ 4byte）
            bytNewData(0) = &HFF
            bytNewData(1) = &H82
            bytNewData(2) = &H3
            bytNewData(3) = &H4B
            bytNewData(4) = &H21
            '3.書込み先アドレス（2byte）
            bytNewData(5) = ComFunc.LowerValue(intWriteAddress)
            bytNewData(6) = ComFunc.UpperValue(intWriteAddress)

            '4.時計設定情報
            bytNewData(7) = ComFunc.LowerValue(TimeSetInfo)
            bytNewData(8) = ComFunc.UpperValue(TimeSetInfo)

            '5.ディバイス日付
            bytNewData(9) = dateYear
            bytNewData(10) = dateMonth
            SendCommand.Data = bytNewData
        Catch ex As Exception

        End Try
    End Sub

    '時刻設定情報１回目用（1.設定画面表示 or 3.設定指示）
    Public Sub SetBaseCmd_UpdateDateTime01(ByRef SendCommand As BaseCmd, ByVal TimeSetInfo As TIME_SET_INFO)

        Try
            Dim intWriteAddress As Integer = 1970

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78


            SendCommand.DataLength = MEM_ADDRESS_DeviceSecond    '送信する書込み先アドレスまでのデータ長

            Dim bytNewData(SendCommand.DataLength - 1) As Byte
            '2.USB接続要求（ 4byte）
            bytNewData(0) = &HFF
            bytNewData(1) = &H82
            bytNewData(2) = &H3
            bytNewData(3) = &H4B
            bytNewData(4) = &H21
            '3.書込み先アドレス（2byte）
            bytNewData(5) = ComFunc.LowerValue(intWriteAddress)
            bytNewData(6) = ComFunc.UpperValue(intWriteAddress)

            '4.時計設定情報
            bytNewData(7) = ComFunc.LowerValue(TimeSetInfo)
            bytNewData(8) = ComFunc.UpperValue(TimeSetInfo)

            '5.ディバイス日付
            bytNewData(9) = dateYear
            bytNewData(10) = dateMonth

            SendCommand.Data = bytNewData
        Catch ex As Exception

        End Try
    End Sub

    '時刻設定情報２回目用（2.時刻設定指示 or 4.設定画面表示）
    Public Sub SetBaseCmd_UpdateDateTime02(ByRef SendCommand As BaseCmd)

        Try
            Dim intWriteAddress As Integer = 1971

            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78


            SendCommand.DataLength = MEM_ADDRESS_DeviceSecond    '送信する書込み先アドレスまでのデータ長

            Dim bytNewData(SendCommand.DataLength - 1) As Byte
            '2.USB接続要求（ 4byte）
            bytNewData(0) = &HFF
            bytNewData(1) = &H82
            bytNewData(2) = &H3
            bytNewData(3) = &H4B
            bytNewData(4) = &H21
            '3.書込み先アドレス（2byte）
            bytNewData(5) = ComFunc.LowerValue(intWriteAddress)
            bytNewData(6) = ComFunc.UpperValue(intWriteAddress)

            '5.ディバイス日付
            bytNewData(7) = dateDay
            bytNewData(8) = dateHour
            bytNewData(9) = dateMinute
            bytNewData(10) = dateSecond

            SendCommand.Data = bytNewData
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Call this after PreUpdateTimeSetInfo so the checksum covers the bytes just written. If
    ''' CalcCheckSum fails, its -1 is sent as the value.
    ''' </summary>
    Public Sub SetBaseCmd_UpdateCheckSum(ByRef SendCommand As BaseCmd)

        Try
            Dim intWriteCheckSumAddress As Integer = 1995
            Dim intCheckSum As Integer = CalcCheckSum()

            '送信データにチェックサム値を格納
            SendCommand = New BaseCmd
            SendCommand.Address = 0
            SendCommand.Command = &H78

            SendCommand.DataLength = MEM_ADDRESS_DeviceSecond    '送信する書込み先アドレスまでのデータ長

            Dim bytNewData(SendCommand.DataLength - 1) As Byte
            '2.USB接続要求（ 4byte）
            bytNewData(0) = &HFF
            bytNewData(1) = &H82
            bytNewData(2) = &H3
            bytNewData(3) = &H4B
            bytNewData(4) = &H21
            '3.書込み先アドレス（2byte）
            bytNewData(5) = ComFunc.LowerValue(intWriteCheckSumAddress)
            bytNewData(6) = ComFunc.UpperValue(intWriteCheckSumAddress)

            '4.チェックサム
            bytNewData(7) = ComFunc.LowerValue(intCheckSum)
            bytNewData(8) = ComFunc.UpperValue(intCheckSum)

            ' Zero filler keeps the frame at the 11 bytes that DataLength declares.
            bytNewData(9) = 0
            bytNewData(10) = 0
            SendCommand.Data = bytNewData
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds bytes 0 through 103, everything before the checksum at offset 104. Any exception, such
    ''' as a buffer shorter than 104 bytes, returns -1 instead of a sum.
    ''' </summary>
    Public Function CalcCheckSum() As Integer
        Try
            Dim intCalcChecksum As Integer = 0

            Dim i As Integer = 0
            For i = 0 To 103
                intCalcChecksum = intCalcChecksum + mBytRecvDataForCalcChecksum(i)
            Next
            Return intCalcChecksum
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class
