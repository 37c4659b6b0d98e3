' Wraps one HID device for talking to the meter. The constructor sizes a read report buffer and a
' write report buffer. Send and SendBinary build reports and write them, and Read turns the next
' report into a string. GetHeaderStr uses them in an [ENQ] handshake, and SetPowerOff sends [EOT].
' Shared fields hold the connection flag and the progress counts, so every instance sees one value
' of each. Log text goes out by storing two strings and raising AddComent for derived classes to
' handle.
Imports SVHIDCS

Public Class BaseProcess

    Private mSVHID As SVHID                     ' HIDデバイスインスタンス
    Public mWriteBuffer As Byte()
    Public mReadBuffer As Byte()
    ''' <summary>
    ''' Shared by all instances; worker error handlers read it to choose what to report.
    ''' </summary>
    Private Shared _hidConnFlg As Boolean = False

    Public _Process As Threading.Thread
    ''' <summary>
    ''' These are integers behind the Boolean ExecFlg and ErrFlg properties, so setting True stores
    ''' -1 and any nonzero value reads back as True.
    ''' </summary>
    Public _ExecFlg As Integer
    Public _ErrFlg As Integer
    Public _frm As frmMain

    ''' <summary>
    ''' Progress shared across instances: _pCount is the steps done and _allCount the total, written
    ''' by a worker thread.
    ''' </summary>
    Private Shared _pCount As Integer = 0
    Private Shared _allCount As Integer = 0

    ''' <summary>
    ''' Values for _ExecFlg and _ErrFlg: Complete (not running) and Success read back as False,
    ''' Error_Cable_OffLine as True.
    ''' </summary>
    Public Enum StatusCode As Integer
        Complete = 0
        Success = 0
        Error_Cable_OffLine = -1
    End Enum


#Region "処理制御フラグ"
    ''' <summary>
    ''' 実行中制御フラグ
    ''' </summary>
    Public Property ExecFlg() As Boolean
        Get
            Return _ExecFlg
        End Get
        Set(ByVal value As Boolean)
            _ExecFlg = value
        End Set
    End Property

    ''' <summary>
    ''' エラー制御フラグ
    ''' </summary>
    Public Property ErrFlg() As Boolean
        Get
            Return _ErrFlg
        End Get
        Set(ByVal value As Boolean)
            _ErrFlg = value
        End Set
    End Property
#End Region

    Public Shared Function GetHidConnFlg() As Boolean
        Return _hidConnFlg
    End Function

    Public Shared Sub SetHidConnFlg(ByVal bFlg As Boolean)
        _hidConnFlg = bFlg
    End Sub

    Public Shared Function GetProcessCount() As Integer
        Return _pCount
    End Function

    Public Shared Function GetAllProcessCount() As Integer
        Return _allCount
    End Function

    Public Shared Sub SetAllProcessCount(ByVal AllCount As Integer)
        _allCount = AllCount
    End Sub

    Public Shared Sub SetProcessCount(ByVal nCount As Integer)
        _pCount = nCount
    End Sub

    ''' <summary>
    ''' Registers REPORT_SIZE for REPORT_ID on the given device and allocates both buffers with
    ''' exactly REPORT_SIZE bytes.
    ''' </summary>
    Public Sub New(ByRef clSVHID As SVHID)
        IsNonTargetMeter = False
        mSVHID = clSVHID
        mSVHID.SetReportSize(SVHIDConstants.REPORT_ID, SVHIDConstants.REPORT_SIZE)
        ReDim mReadBuffer(SVHIDConstants.REPORT_SIZE - 1)
        ReDim mWriteBuffer(SVHIDConstants.REPORT_SIZE - 1)
    End Sub

    Public Sub ClearReadBuffer()
        For i As Integer = 0 To SVHIDConstants.REPORT_SIZE - 1
            mReadBuffer(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' Any exception turns into an empty string, which GetHeaderStr and the workers treat as no
    ''' reply.
    ''' </summary>
    Public Function Read(Optional ByRef bBuffer As Byte() = Nothing) As String

        Try
            ClearReadBuffer()

            mSVHID.Read(SVHIDConstants.REPORT_ID, mReadBuffer)
            Return SVHIDCommon.GetByteToString(mReadBuffer)

        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Replaces mWriteBuffer with the report built from the command and payload; an exception
    ''' returns False instead of propagating.
    ''' </summary>
    Public Function Send(ByVal strCmd As String, Optional ByVal bData As Byte() = Nothing) As Boolean
        Try
            mWriteBuffer = SVHIDCommon.GetWriteBuffer(strCmd, bData)
            Return mSVHID.Write(SVHIDConstants.REPORT_ID, mWriteBuffer)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the data in chunks of REPORT_SIZE - 2 bytes, one report each. With REPORT_SIZE 64, 130
    ''' bytes give 3 chunks of 62, 62 and 6, and 124 bytes give 2 chunks. Empty data gives zero
    ''' chunks and returns True.
    ''' </summary>
    Public Function SendBinary(ByVal bBinData As Byte()) As Boolean
        Try
            Dim bRet As Boolean = True
            Dim dataSize = bBinData.Length \ (SVHIDConstants.REPORT_SIZE - 2) + 1
            ' An exact multiple would otherwise add one empty final report.
            If bBinData.Length Mod (SVHIDConstants.REPORT_SIZE - 2) = 0 Then
                dataSize -= 1
            End If

            For i As Integer = 0 To dataSize - 1
                Dim bSendByte As Integer = SVHIDConstants.REPORT_SIZE - 2
                If i = dataSize - 1 AndAlso bBinData.Length Mod (SVHIDConstants.REPORT_SIZE - 2) <> 0 Then
                    bSendByte = bBinData.Length Mod (SVHIDConstants.REPORT_SIZE - 2)
                End If

                Dim bBinData2 As Byte() = New Byte(bSendByte - 1) {}
                For j As Integer = 0 To bSendByte - 1
                    bBinData2(j) = bBinData(i * (SVHIDConstants.REPORT_SIZE - 2) + j)
                Next

                ' A failed write makes the result False, but the remaining chunks are still sent.
                mWriteBuffer = SVHIDCommon.GetWriteBuffer("", bBinData2)
                If (Not mSVHID.Write(SVHIDConstants.REPORT_ID, mWriteBuffer)) Then
                    bRet = False
                End If
            Next
            Return bRet
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Property IsNonTargetMeter As Boolean

    ''' <summary>
    ''' Tries [ENQ] up to twice, 400 ms apart, and accepts a reply whose first '|' is past index 0.
    ''' It returns the text through that '|', so 'ABC|DEF|' gives 'ABC|'. Failure or an exception
    ''' returns "".
    ''' </summary>
    Public Function GetHeaderStr() As String
        Dim strReturn As String = ""
        Dim bBuffer As Byte() = Nothing
        Dim headerStr As String = ""

        Try
            AddLogInfo("受信処理開始", strReturn)
            Dim IsRevice As Boolean = False
            Dim IsReviceCount As Integer = 0
            While (Not IsRevice)
                IsReviceCount = IsReviceCount + 1
                Send("[ENQ]")
                strReturn = Read(bBuffer)

                AddLogInfo(IsReviceCount.ToString() + "回目の受信処理結果：", strReturn)

                If strReturn.IndexOf("|") > 0 Then
                    IsRevice = True
                Else
                    strReturn = ""
                    Threading.Thread.Sleep(400)
                    If IsReviceCount >= 2 Then
                        Return headerStr
                    End If
                End If
            End While

            AddLogInfo("ヘッダー受信結果", strReturn)
            Dim headerEndPoint As Integer = strReturn.IndexOf("|")
            headerStr = strReturn.Substring(0, headerEndPoint + 1)
            AddLogInfo("ヘッダーの結果", headerStr)
            Return headerStr
        Catch ex As Exception
            Return headerStr
        End Try
    End Function

    Public Sub SetPowerOff()
        Try
            Send("[EOT]")
        Catch ex As Exception
            AddLogInfo("電源OFF", "結果" + ex.Message)
        End Try

    End Sub

    Public Property LogMessage1 As String
    Public Property LogMessage2 As String
    Public Event AddComent(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Being private, this version is not replaced by a derived AddLogInfo; its text reaches
    ''' derived classes only through AddComent.
    ''' </summary>
    Private Sub AddLogInfo(prmeter1 As String, prmeter2 As String)
        LogMessage1 = prmeter1
        LogMessage2 = prmeter2
        RaiseEvent AddComent(Me, New EventArgs())
    End Sub

End Class
