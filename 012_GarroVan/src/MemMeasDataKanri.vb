''' <summary>
''' 測定結果(測定履歴）
''' </summary>
''' <remarks></remarks>
Public Class MemMeasDataKanri
    Inherits MemBase

    Public Enum CONTDATA
        DATA_NASHI = 0
        DATA_ARI = 1
    End Enum

    ''' <summary>
    ''' Values of the three control bits decoded into the RecordUmu fields.
    ''' </summary>
    Public Enum RECORD_UMU
        NASHI = 0
        ARI = 1
    End Enum

    'Memoryアドレス
    Public Const MEM_ADDRESS_GLU_DATACOUNT As Integer = 0
    Public Const MEM_ADDRESS_GLU_NEWDATAINDEX As Integer = 2
    Public Const MEM_ADDRESS_CONTROL As Integer = 4
    Public Const MEM_ADDRESS_TOTAL_MEAS_COUNT As Integer = 5

    'Memoryレングス
    Public Const MEM_SIZE_GLU_DATACOUNT As Integer = 2
    Public Const MEM_SIZE_GLU_NEWDATAINDEX As Integer = 2
    Public Const MEM_SIZE_CONTROL As Integer = 1
    Public Const MEM_SIZE_TOTAL_MEAS_COUNT As Integer = 2

    'Bitアドレス
    Public Const BIT_ADDRESS_CONT_HIGH As Integer = 7
    Public Const BIT_ADDRESS_CONT_NORMAL As Integer = 6
    Public Const BIT_ADDRESS_CONT_LOW As Integer = 5

    'Bitレングス
    Public Const BIT_SIZE_CONT_HIGH As Integer = 1
    Public Const BIT_SIZE_CONT_NORMAL As Integer = 1
    Public Const BIT_SIZE_CONT_LOW As Integer = 1


    Private mGluDataCount As Integer
    Private mGluNewDataIndex As Integer
    Private mTotalMeasCount As Integer

    Private mRecordUmuHigh As Integer
    Private mRecordUmuNormal As Integer
    Private mRecordUmuLow As Integer

    Public ReadOnly Property RecordUmuHigh As Integer
        Get
            Return Me.mRecordUmuHigh
        End Get
    End Property

    Public ReadOnly Property RecordUmuNormal As Integer
        Get
            Return Me.mRecordUmuNormal
        End Get
    End Property

    Public ReadOnly Property RecordUmuLow As Integer
        Get
            Return Me.mRecordUmuLow
        End Get
    End Property

    ''' <summary>
    ''' Reads bits 7, 6 and 5 of the CONTROL byte as one-bit flags; errors leave the earlier values
    ''' in place.
    ''' </summary>
    Private Sub CalcDataCont()
        Try
            mRecordUmuHigh = Me.GetIntValue(MEM_ADDRESS_CONTROL, 7, 1)
            mRecordUmuNormal = Me.GetIntValue(MEM_ADDRESS_CONTROL, 6, 1)
            mRecordUmuLow = Me.GetIntValue(MEM_ADDRESS_CONTROL, 5, 1)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()
        MyBase.New(16)
    End Sub

    Public Overrides Function MemByteSize() As Integer
        Return 16
    End Function

    ''' <summary>
    ''' The 16-byte header is read from address 64, of which bytes 0-6 are decoded.
    ''' </summary>
    Public Overrides Function MemByteAddress() As Integer
        Return 64
    End Function

    Public ReadOnly Property GluDataCount As Integer
        Get
            Return Me.mGluDataCount
        End Get
    End Property

    Public ReadOnly Property GluNewDataIndex As Integer
        Get
            Return Me.mGluNewDataIndex
        End Get
    End Property

    ''' <summary>
    ''' 最新のインデックス (未測定の場合は-1)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GluLastDataIndex As Integer
        Get
            If Me.mGluDataCount = 0 Then
                Return -1
            End If
            ' A zero next-slot index wraps to slot 99; otherwise the latest record is the slot
            ' just before it, so index 5 gives 4. The count check comes first, so an empty store
            ' reports -1 even if the index is nonzero.
            If Me.mGluNewDataIndex = 0 Then
                Return 99
            End If
            Return (Me.mGluNewDataIndex - 1)
        End Get
    End Property

    ''' <summary>
    ''' Reads the data count and next index (2 bytes each), the control bits and the 2-byte total
    ''' count. Any exception is swallowed, so fields decoded before the failure hold new values and
    ''' the rest keep old ones.
    ''' </summary>
    Public Sub CalcData()
        Try
            mGluDataCount = Me.GetIntValue(MEM_ADDRESS_GLU_DATACOUNT, MEM_SIZE_GLU_DATACOUNT)       '測定データ数
            mGluNewDataIndex = Me.GetIntValue(MEM_ADDRESS_GLU_NEWDATAINDEX, MEM_SIZE_GLU_NEWDATAINDEX)     '最新のインデックス
            CalcDataCont()
            mTotalMeasCount = Me.GetIntValue(MEM_ADDRESS_TOTAL_MEAS_COUNT, MEM_SIZE_TOTAL_MEAS_COUNT)                         '総測定回数
        Catch ex As Exception
        End Try
    End Sub

End Class
