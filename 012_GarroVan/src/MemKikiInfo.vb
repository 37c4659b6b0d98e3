' Decodes a fixed 32-byte area read from memory address 32 into a software version string, a
' production year, month and day, and a serial number. Received bytes go in through SetRecvData,
' inherited from MemBase. CalcData then pulls each field from the buffer using the offset and size
' constants and stores it for the read-only properties.
Option Strict On

''' <summary>
''' 機器共通情報領域
''' </summary>
''' <remarks></remarks>
Public Class MemKikiInfo
    Inherits MemBase
    '--------------------------
    ' 読込アドレス
    '--------------------------
    Public Const MEM_ADDRESS_SoftwareVersion As Integer = &H0
    Public Const MEM_ADDRESS_ProdY As Integer = &H4
    Public Const MEM_ADDRESS_ProdM As Integer = &H5
    Public Const MEM_ADDRESS_ProdD As Integer = &H6
    ''' <summary>
    ''' Offsets are positions inside the received buffer, not device addresses, so the serial number
    ''' covers buffer bytes 7 through 18.
    ''' </summary>
    Public Const MEM_ADDRESS_SerialNo As Integer = &H7
    '--------------------------
    ' 読込長さ(ByteSize)
    '--------------------------
    Public Const MEM_SIZE_SoftwareVersion As Integer = 4
    Public Const MEM_SIZE_ProdY As Integer = 1
    Public Const MEM_SIZE_ProdM As Integer = 1
    Public Const MEM_SIZE_ProdD As Integer = 1
    Public Const MEM_SIZE_SerialNo As Integer = 12

    '--------------------------
    ' メンバ
    '--------------------------
    Private mSoftwareVersion As String
    Private mProdY As Integer
    Private mProdM As Integer
    Private mProdD As Integer
    Private mSerialNo As String

    '--------------------------
    ' プロパティ
    '--------------------------
    ReadOnly Property SoftwareVersion() As String
        Get
            Return mSoftwareVersion
        End Get
    End Property
    ReadOnly Property ProdY() As Integer
        Get
            Return mProdY
        End Get
    End Property
    ReadOnly Property ProdM() As Integer
        Get
            Return mProdM
        End Get
    End Property
    ReadOnly Property ProdD() As Integer
        Get
            Return mProdD
        End Get
    End Property
    ReadOnly Property SerialNo() As String
        Get
            Return mSerialNo
        End Get
    End Property


    Public Sub New()
        ' The buffer size equals the MemByteSize value, so the buffer holds exactly the area read.
        MyBase.New(32)
    End Sub
    Public Overrides Function MemByteSize() As Integer
        Return 32
    End Function
    Public Overrides Function MemByteAddress() As Integer
        Return 32
    End Function
    ''' <summary>
    ''' Must run after SetRecvData; before that, the zero-filled buffer yields empty strings and
    ''' zero for each date part, and each date part is a single byte from 0 to 255.
    ''' </summary>
    Public Sub CalcData()
        Try
            mSoftwareVersion = GetAsciiString(MEM_ADDRESS_SoftwareVersion, MEM_SIZE_SoftwareVersion)
            mProdY = GetIntValue(MEM_ADDRESS_ProdY, MEM_SIZE_ProdY)
            mProdM = GetIntValue(MEM_ADDRESS_ProdM, MEM_SIZE_ProdM)
            mProdD = GetIntValue(MEM_ADDRESS_ProdD, MEM_SIZE_ProdD)
            mSerialNo = GetAsciiString(MEM_ADDRESS_SerialNo, MEM_SIZE_SerialNo)
        Catch ex As Exception

        End Try
    End Sub

End Class
