''' <summary>
''' タカヤリーダーへ送るコマンド１件分
''' 送信フレーム：STX, アドレス, コマンド, データ長, データ, ETX, SUM, CR
''' SUMはSTXからETXまでの合計の下位１バイト
''' </summary>
''' <remarks>応答も同じ形で、コマンドの位置に '0'(OK) / '1'(NG) が入る</remarks>
Public Class BaseCmd

    ''' <summary>アドレス</summary>
    Public Property Address As Integer
    ''' <summary>コマンド</summary>
    Public Property Command As Integer
    ''' <summary>データ長</summary>
    Public Property DataLength As Integer
    ''' <summary>データ</summary>
    Public Property Data As Byte()

    ''' <summary>
    ''' 送信データ
    ''' </summary>
    Public ReadOnly Property SendDt() As Byte()
        Get
            Dim dt(DataLength + 6) As Byte
            Dim sum As Integer = 0

            dt(0) = ComFunc.STX
            dt(1) = CByte(Address)
            dt(2) = CByte(Command)
            dt(3) = CByte(DataLength)
            If DataLength > 0 Then
                Array.Copy(Data, 0, dt, 4, DataLength)
            End If
            dt(DataLength + 4) = ComFunc.ETX

            'SUM
            For i As Integer = 0 To DataLength + 4
                sum += dt(i)
            Next
            dt(DataLength + 5) = ComFunc.LowerValue(sum)
            dt(DataLength + 6) = ComFunc.CR

            Return dt
        End Get
    End Property

End Class
