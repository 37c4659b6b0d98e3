' Builds the WRITE_SINGLE_BLOCK frame: header, block number low byte first, four data bytes, then
' the CRC. The CRC is computed over the unescaped bytes. Only afterwards are 0x10 values among the
' four data bytes doubled, so the returned array can be up to four bytes longer than the buffer
' the CRC covered.
Imports System.Collections.Generic

''' <summary>
''' WriteSingleBloc
''' </summary>
''' <remarks></remarks>
Public Class CommandWriteSingleBlock
    Inherits CommandCardAccess
    Private mBlockNo As Integer
    Private mWriteData(3) As Byte
    Sub New()
        mFlg = &HA
        mCardCommand = ComDefGL.CMD_WRITE_SINGLE_BLOCK
        mTxLen = 8
    End Sub

    Public WriteOnly Property BlockNo() As Integer
        Set(ByVal value As Integer)
            mBlockNo = value
        End Set
    End Property

    Public WriteOnly Property WriteData() As Byte()
        Set(ByVal value As Byte())
            ' Copies exactly the first four bytes; a shorter array makes Array.Copy throw out of
            ' the setter.
            Array.Copy(value, 0, mWriteData, 0, mWriteData.Length)
        End Set
    End Property

    Function SendByteDt() As Byte()
        Try

            SetSendByteDt()

            mSendByteDt(8) = CByte(mBlockNo And &HFF)
            mSendByteDt(9) = CByte((mBlockNo >> 8) And &HFF)
            mSendByteDt(10) = mWriteData(0)
            mSendByteDt(11) = mWriteData(1)
            mSendByteDt(12) = mWriteData(2)
            mSendByteDt(13) = mWriteData(3)

            CalculateCRC()

            'バイトデータに0x10が含まれる場合は、二重にする
            If (mSendByteDt(10) = &H10) OrElse (mSendByteDt(11) = &H10) OrElse (mSendByteDt(12) = &H10) OrElse (mSendByteDt(13) = &H10) Then
                Dim w_Dlist As New System.Collections.Generic.List(Of Byte)
                Dim w_Dt As Byte()
                w_Dlist.Clear()
                For w_Count As Integer = 0 To mSendByteDt.Length - 1
                    w_Dlist.Add(mSendByteDt(w_Count))
                Next

                ' Walking from 13 down keeps the unvisited indexes fixed while inserting; e.g.
                ' data 10 20 10 30 becomes 10 10 20 10 10 30.
                For w_Count As Integer = 13 To 10 Step -1
                    If w_Dlist(w_Count) = &H10 Then
                        w_Dlist.Insert(w_Count, &H10)
                    End If
                Next

                w_Dt = w_Dlist.ToArray()

                Return w_Dt
            End If
            Return mSendByteDt

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
