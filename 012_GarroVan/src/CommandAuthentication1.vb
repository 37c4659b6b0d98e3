''' <summary>
''' Assembles a 40-byte frame in order, using one running index. It holds a six-byte header, a slice
''' of a received reply, three eight-byte constant blocks, a marker byte and a closing 00.
''' </summary>
Public Class CommandAuthentication1
    Public Function SendByteDt(ByVal bytRead() As Byte)
        Dim intIndex As Integer
        Dim aryByteDt(39) As Byte
        Dim aryByteA() As Byte = {&HAA, &HAA, &HAA, &HAA, &HAA, &HAA, &HAA, &HAA} '共通鍵（暗号）
        Dim aryByteB() As Byte = {&HBB, &HBB, &HBB, &HBB, &HBB, &HBB, &HBB, &HBB} '共通鍵（認証）
        Dim aryByteC() As Byte = {&HCC, &HCC, &HCC, &HCC, &HCC, &HCC, &HCC, &HCC} '共通鍵（暗号）
        Dim int0, int1, int2, int3 As Integer

        ' The index starts just past the six header bytes, and every copy loop advances it, so
        ' each block lands directly after the previous one.
        intIndex = 6
        aryByteDt(0) = &H0 'STR
        aryByteDt(1) = &H0 'CD1
        aryByteDt(2) = &HFF 'CD2
        aryByteDt(3) = &H21 'Command
        aryByteDt(4) = &HDF 'TXLen
        aryByteDt(5) = &H70 'Flg
        '別のコマンドをそのまま貼り付ける（３）を参照するコマンド
        For int0 = 12 To bytRead.Length - 3
            aryByteDt(intIndex) = bytRead(int0)
            intIndex = intIndex + 1
        Next

        '共通鍵Ａ（暗号）
        For int1 = 0 To aryByteA.Length - 1
            aryByteDt(intIndex) = aryByteA(int1)
            intIndex = intIndex + 1
        Next
        '共通鍵Ｂ（認証）
        For int2 = 0 To aryByteB.Length - 1
            aryByteDt(intIndex) = aryByteB(int2)
            intIndex = intIndex + 1
        Next
        '共通鍵Ｃ（流出）
        For int3 = 0 To aryByteC.Length - 1
            aryByteDt(intIndex) = aryByteC(int3)
            intIndex = intIndex + 1
        Next
        ' The marker lands at index 30 plus the number of reply bytes copied.
        aryByteDt(intIndex) = &H88
        intIndex = intIndex + 1
        aryByteDt(intIndex) = &H0

        Return aryByteDt
    End Function
End Class
