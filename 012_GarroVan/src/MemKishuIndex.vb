''' <summary>
''' Reads a 16-byte area at memory address 0 and turns its first 6 bytes into a spaced hex string
''' identifying the model. After SetRecvData, CalcData fills KishuID. KishuIDCSV strips the spaces
''' from it, and IsKishuIDEquals strips them and compares the result against KISHU_ID.
''' </summary>
Public Class MemKishuIndex
    Inherits MemBase
    '--------------------------
    ' 読込アドレス
    '--------------------------
    Public Const MEM_ADDRESS_KishuID As Integer = 0
    '--------------------------
    ' 読込長さ(ByteSize)
    '--------------------------
    Public Const MEM_SIZE_KishuID As Integer = 6
    Public Const KISHU_ID As String = "010900920003"
    '--------------------------
    ' メンバ
    '--------------------------
    Private mKishuID As String

    '--------------------------
    ' プロパティ
    '--------------------------
    ReadOnly Property KishuID() As String
        Get
            Return mKishuID

        End Get
    End Property
    ReadOnly Property KishuIDCSV() As String
        Get
            ' Throws if CalcData has not yet set mKishuID, since Replace is then called on
            ' Nothing.
            Return mKishuID.Replace(" ", "")
        End Get
    End Property
    '--------------------------
    ' コンストラクタ
    '--------------------------
    Public Sub New()
        MyBase.New(16)
    End Sub
    Public Overrides Function MemByteSize() As Integer
        Return 16
    End Function
    Public Overrides Function MemByteAddress() As Integer
        Return MEM_ADDRESS_KishuID
    End Function
    Public Sub CalcData()

        Try
            mKishuID = GetByteDisp(MEM_ADDRESS_KishuID, MEM_SIZE_KishuID)
        Catch ex As Exception

        End Try
    End Sub
    Function IsKishuIDEquals() As Boolean
        Try
            ' Six bytes give 12 uppercase hex digits once the spaces are removed; if KishuID is
            ' unset, the exception is caught and False is returned.
            Return KishuID.Replace(" ", "").Equals(KISHU_ID)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
