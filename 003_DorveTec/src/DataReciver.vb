' Reads stored results from a meter on a worker thread and writes them to a data file.
' SetParameter copies the form's options in, and DataReadStart starts DataReciveProcess. That
' method gets the header, enters command mode and can set the meter clock. It then reads the
' record count and each record by index, powers off and passes the records to FileCreater. For a
' difference read, it keeps records until one is not newer than the last stored date and time for
' the serial number. All meter exchanges share the reciveStr, bBuffer and result fields.
Imports System.Text
Imports System.Reflection
Imports SVHIDCS

Public Class DataReciver
    Inherits BaseProcess
    Private commMode As Mode
    Private _isPatientSelected As Boolean = False
    Private _IsCorrectionClock As Boolean = False
    Private _IsDiffrence As Boolean = False
    Private _lastDateTime As String = ""
    Private _IsNeedBugLogic As Boolean = False

    Private Enum Mode
        Serial
        Patient
    End Enum

    Private Enum RevisionDiv
        RevisionEventLock
        RevisionDateTime
        RevisionClock
        RevisionDateTimeAndClock
    End Enum

    Private Enum ConnectMode
        Normal
        Revision
    End Enum

    Private HeaderStr As String            'ヘッダ-文字列
    Private TimeBlockStr As String          'Timeのブロック文字列
    Private TargetUpperStr As String        '上下限ヘンコウ時の上限
    Private TargetLowerStr As String        '上下限ヘンコウ時の下限
    Private DataCount As Integer           'データ件数
    Private ReciveDataList As New List(Of String)
    Private mMeasSeq As String              '測定シーケンス№
    Private _normalEnd As Boolean 'これで完了画面を出す
    Private _IsNextRevisionRead As Boolean = False '結果データの取得時に状態変更が起きた場合の継続取得制御
    Private nCount As Integer = 0
    Private _ConnectMode As ConnectMode = ConnectMode.Normal
    Private _IsDiffIn10Minut As Boolean = False

    Public Property IsPatientSelected() As Boolean
        Get
            Return _isPatientSelected
        End Get
        Set(ByVal value As Boolean)
            _isPatientSelected = value
        End Set
    End Property

    Public Property IsDiffrence() As Boolean
        Get
            Return _IsDiffrence
        End Get
        Set(ByVal value As Boolean)
            _IsDiffrence = value
        End Set
    End Property

    Public Property NormalEnd() As Boolean
        Get
            Return _normalEnd
        End Get
        Set(ByVal value As Boolean)
            _normalEnd = value
        End Set
    End Property

    ''' <summary>
    ''' 保持データ取得用フラグ
    ''' </summary>
    ''' <returns></returns>
    Public Property IsNextRevisionRead() As Boolean
        Get
            Return _IsNextRevisionRead
        End Get
        Set(ByVal value As Boolean)
            _IsNextRevisionRead = value
        End Set
    End Property

    Public Sub New(frm As frmMain, ByRef clSVHID As SVHID)
        MyBase.New(clSVHID)
        AddHandler AddComent, AddressOf WriteBaseFromLog
        _frm = frm
        _Process = New Threading.Thread(New Threading.ThreadStart(AddressOf Me.DataReciveProcess))
    End Sub

    Private _IsPatientMode As Boolean
    Private _IsDtRevisionRead As Boolean
    Private _PatientId As String

    Private _reciveSerialNo As String
    Private _IsWriteNameImage As Boolean

    Public Property IsPatientMode() As Boolean
        Get
            Return _IsPatientMode
        End Get
        Set(ByVal value As Boolean)
            _IsPatientMode = value
        End Set
    End Property

    Public Property IsDtRevisionRead() As Boolean
        Get
            Return _IsDtRevisionRead
        End Get
        Set(ByVal value As Boolean)
            _IsDtRevisionRead = value
        End Set
    End Property

    ''' <summary>
    ''' An empty or Nothing patient ID leaves _PatientId as "", since VB treats Nothing as equal to
    ''' "".
    ''' </summary>
    Public Sub SetParameter(isAutoSyncClock As Boolean, isDtRevision As Boolean, isDiffrence As Boolean, isPatientMode As Boolean, isPatientSelected As Boolean, isWriteName As Boolean, prmPatientId As String, reciveSerialNo As String)
        _IsCorrectionClock = isAutoSyncClock
        _IsPatientMode = isPatientMode
        _IsDtRevisionRead = isDtRevision
        _IsDiffrence = isDiffrence
        _PatientId = ""
        If prmPatientId <> "" Then
            _PatientId = prmPatientId
        End If

        _isPatientSelected = isPatientSelected
        _IsWriteNameImage = isWriteName
        _reciveSerialNo = reciveSerialNo
    End Sub

    Public Sub DataReadStart()

        Try
            ' A second start of the same thread throws; the handler aborts the thread and shows
            ' the error on the desktop.
            _Process.Start()
        Catch ex As Exception
            _Process.Abort()
            MessageBox.Show("DataReadStart：" & ex.Message, "Error ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End Try
    End Sub

    Dim reciveStr As String '受信結果
    Dim bBuffer As Byte() = Nothing '受信バッファ
    Dim result As Boolean '送信結果

    Private Const REP_DATACOUNT As Integer = 30
    Private _SetDateForBug As String
    Private _SetTimeForBug As String

    ''' <summary>
    ''' Neither the send result nor the reply is checked, so a refused COMMAND does not stop the
    ''' read.
    ''' </summary>
    Private Sub setMode()
        InitBuffer()
        result = Send("COMMAND")
        reciveStr = Read(bBuffer)

    End Sub


    ''' <summary>
    ''' データ受信処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataReciveProcess()
        Try
            Dim bCreateDatFile As Boolean = True
            Dim bIsZeroData As Boolean = False

            If _IsPatientMode Then
                commMode = Mode.Patient
            Else
                commMode = Mode.Serial
            End If

            'Formから設定されたパラメータのログを残す
            AddLogInfo("時計合わせ　　　パラメータ", "結果：" & _IsCorrectionClock)
            AddLogInfo("患者ID　　　　　パラメータ", "結果：" & _PatientId)
            AddLogInfo("患者ID：Selectedパラメータ", "結果：" & _isPatientSelected)

            HeaderStr = GetHeaderStr()

            If HeaderStr = "" Then
                'ヘッダー取得出来ないので終了
                _ExecFlg = 0
                _ErrFlg = -1
                Exit Sub
            End If

            ' Fixed positions: 7 characters of product code, then 20 of serial number. A header
            ' shorter than 27 characters throws here and ends in the error branch.
            _productCode = HeaderStr.Substring(0, 7)
            _serialNo = HeaderStr.Substring(7, 20)

            setMode()

            If _IsCorrectionClock Then
                SyncClock()
            End If


            ' In patient mode, a difference read becomes a full read when the serial recorded for
            ' the patient differs from the connected meter's serial.
            If commMode = Mode.Patient AndAlso _IsDiffrence AndAlso _PatientId <> "" Then
                If _frm.GetSerialNo(_PatientId) <> _serialNo Then
                    'ヘッダーに刺さっているシリアルNoと比較対象のシリアルNoが違う場合は差分データ読込なのに画面で押された読込ボタンを無視して全部読み込みに化ける
                    _IsDiffrence = False
                End If
            End If


            ' _lastDateTime stays "" otherwise, and "" makes the loop keep every record.
            If _IsDiffrence Then
                _lastDateTime = _frm.GetLastDateTime(_serialNo)
            End If


            ' Parses the text before the first '|' of the R100| reply; a missing '|' or
            ' non-numeric text throws into the error branch.
            DataCount = GetReciveDataCount()
            If DataCount = 0 Then
                bIsZeroData = True
            End If

            CalcDataCount = DataCount

            BaseProgress(DataCount)

            Dim bCanGoNextStep As Boolean = True

            'データ0件の時は読み込まない
            If DataCount = 0 Then
                bCanGoNextStep = False
            End If

            If bCanGoNextStep Then
                Dim nDataCount As Integer = DataCount
                Dim IsMatchDate As Boolean = False
                Dim reciveCount As Integer = 0

                ' The loop stops at the first record that is not newer than _lastDateTime, so
                ' records at later indexes are never requested.
                For i As Integer = 0 To nDataCount - 1
                    Dim LogDataStr As String = GetResult(i)
                    ' An empty string (a NAK reply) or "error" (a failed send or read) aborts the
                    ' whole read through the exception branch.
                    If LogDataStr <> "" And LogDataStr <> "error" Then
                        If _lastDateTime <> "" Then
                            ' Characters 4 to 13 of the record, prefixed with "20", form a key
                            ' compared as text with _lastDateTime; an equal or later _lastDateTime
                            ' ends the loop without keeping that record.
                            Dim dtKey = "20" & LogDataStr.Substring(4, 10)
                            If _lastDateTime >= dtKey Then
                                IsMatchDate = True
                                Exit For
                            Else
                                ReciveDataList.Add(LogDataStr)
                            End If
                        Else
                            ReciveDataList.Add(LogDataStr)
                        End If
                    Else
                        Throw New Exception() With {.Source = "Data Recive Error"}
                    End If
                    ' Only kept records advance the count, so progress stays below DataCount when
                    ' the loop stops early.
                    reciveCount = reciveCount + 1
                    PromoteProgress(reciveCount)
                Next

                ' A difference read that stopped at the very first record kept nothing, so it
                ' counts as zero data.
                If IsMatchDate Then
                    If ReciveDataList.Count = 0 Then
                        bIsZeroData = True
                    End If
                End If

            End If

            SetPowerOff()

            ' No file is written in patient mode when there is no data or no patient is selected.
            ' In any mode, none is written when there is no data and the form already has a
            ' patient for this serial.
            If commMode = Mode.Patient And bIsZeroData Then
                bCreateDatFile = False
            End If

            If commMode = Mode.Patient And _isPatientSelected = False Then
                bCreateDatFile = False
            End If

            If bIsZeroData AndAlso _frm.isExistPatient(_serialNo) Then
                bCreateDatFile = False
            End If


            If bCreateDatFile Then
                ' 結果ファイル作成
                Using fc As New FileCreater()
                    ' DataCount is the meter's total, not the number of records kept in
                    ' ReciveDataList.
                    fc.MakeDatFile(_productCode, HeaderStr, TimeBlockStr, TargetUpperStr, TargetLowerStr, DataCount, mMeasSeq, ReciveDataList, _frm)
                End Using
            End If

            _ErrFlg = 0
            _ExecFlg = 0
            _normalEnd = True

            ' Exposes the possibly downgraded difference flag and the zero-data flag for the form
            ' to read after the thread ends.
            Me.IsDiffrence = _IsDiffrence
            Me.IsZeroData = bIsZeroData

        Catch ex As Exception
            ' The message box appears only while the connection flag is set; otherwise the failure
            ' shows only in the flags.
            If BaseProcess.GetHidConnFlg() Then
                MessageBox.Show(MethodBase.GetCurrentMethod().Name + " Error " + vbCrLf + ex.Message)
            End If
            _ErrFlg = -1
            _ExecFlg = 0
        End Try
    End Sub


    ''' <summary>
    ''' Requests record prmIdx with a three-digit index (7 gives R102007|; 1000 stays four digits).
    ''' Returns "error" when the send fails or the reply is empty, and "" when it contains NAK.
    ''' Otherwise it returns the reply through its first '|', or "" when there is no '|', since
    ''' Substring(0, 0) is empty.
    ''' </summary>
    Private Function GetResult(ByVal prmIdx As Integer) As String

        InitBuffer()
        Dim LogData = prmIdx.ToString().PadLeft(3, "0"c)

        result = Send("R102" & LogData & "|")
        If result = False Then
            Return "error"
        End If
        reciveStr = Read(bBuffer)
        If reciveStr = "" Then
            Return "error"
        ElseIf reciveStr.IndexOf("NAK") <> -1 Then
            Return ""
        Else
            Dim resultEndPoint As Integer = reciveStr.IndexOf("|")
            Return reciveStr.Substring(0, resultEndPoint + 1)
        End If
    End Function


    Public Property IsZeroData As Boolean
    Public Property CalcDataCount As Integer

    ''' <summary>
    ''' Takes the fifth '|' field and returns the text between its first '^' and its first '\', so
    ''' 'A^B12\C' gives 'B12'. With no '^' the text starts at 0; a missing '\' or field throws,
    ''' shows a message and returns "".
    ''' </summary>
    Private Function GetMeterVersionFromHeader(ByVal prmHedader As String) As String
        Try

            Dim hdrAry() As String = prmHedader.Split("|"c)
            Dim modelverInfo As String = hdrAry(4)
            Dim indexPosOfHat As Integer = modelverInfo.IndexOf("^") + 1
            Dim indexPosOfYen As Integer = modelverInfo.IndexOf("\")

            Return modelverInfo.Substring(indexPosOfHat, indexPosOfYen - indexPosOfHat)

        Catch ex As Exception
            MessageBox.Show("GetMeterVersionFromHeader Error：" & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Sends W001 with the PC time as yyMMddHHmm and seconds fixed at 00; the reply is read but not
    ''' checked.
    ''' </summary>
    Private Sub SyncClock()
        Dim pcNow As DateTime = Now()
        Dim dateFromPc As String = pcNow.ToString("yyMMddHHmm")
        reciveStr = ""
        bBuffer = Nothing
        result = Send("W001" & dateFromPc & "00|")
        reciveStr = Read(bBuffer)
        ' The meter's earlier clock is not read here, so the AutoClockSync log gets the new value only.
        OutputLog.OutPutAutoSyncLog(pcNow.ToString("yyyyMMdd"), pcNow.ToString("HHmm"), _serialNo, _frm.GetPatientID(_serialNo), "", "")
    End Sub


    Private Sub BaseProgress(ByVal Allcount As Integer)
        '全件数をプレグレーバーに設定
        BaseProcess.SetAllProcessCount(Allcount)
    End Sub

    Private Sub PromoteProgress(ByVal ncount As Integer)
        BaseProcess.SetProcessCount(ncount)

    End Sub

    ''' <summary>
    ''' Joins prmData with '|' and replaces field 1 with prmItemCnt padded to three digits, so
    ''' {"A","9","C"} with 12 gives A|012|C.
    ''' </summary>
    Private Function ConvertDataCountStr(ByVal prmData As String(), ByVal prmItemCnt As Integer) As String
        Dim result As String = ""
        For idx As Integer = 0 To prmData.Length - 1
            If idx > 0 Then
                result = result & "|"
            End If

            Dim addData As String
            If idx = 1 Then
                addData = prmItemCnt.ToString().PadLeft(3, "0"c)
            Else
                addData = prmData(idx)
            End If
            result = result & addData
        Next
        Return result
    End Function
    Private Sub InitBuffer()
        reciveStr = ""
        bBuffer = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the F| reply up to, but not including, [ACK]; a reply without [ACK] throws at
    ''' Substring.
    ''' </summary>
    Private Sub GetTimeBlockStr()
        InitBuffer()
        result = Send("R|")
        reciveStr = Read(bBuffer)
        result = Send("F|")
        reciveStr = Read(bBuffer)

        Dim endPos As Integer = reciveStr.IndexOf("[ACK]")
        TimeBlockStr = reciveStr.Substring(0, endPos)
    End Sub
    'データ数を取得
    Private Function GetReciveDataCount() As Integer
        InitBuffer()
        Dim result As Boolean '送信結果
        result = Send("R100|")
        reciveStr = Read(bBuffer)
        Dim endPos As Integer = reciveStr.IndexOf("|")
        Return Integer.Parse(reciveStr.Substring(0, endPos))
    End Function

    ''' <summary>
    ''' Returns "20" plus the second '|' field of the D| reply; a reply with no '|' throws.
    ''' </summary>
    Private Function GetMeterDate() As String
        Send("R|")
        reciveStr = Read(bBuffer)

        Send("D|")
        reciveStr = Read(bBuffer)

        Dim readList As String() = reciveStr.Split("|"c)
        Dim meterDate As String = "20" & readList(1)
        Return meterDate
    End Function

    Private Function GetMeterTime() As String
        Send("R|")
        reciveStr = Read(bBuffer)

        Send("T|")
        reciveStr = Read(bBuffer)
        Dim readList As String() = reciveStr.Split("|"c)
        Dim meterTime As String = readList(1)
        Return meterTime
    End Function

    ''' <summary>
    ''' Writes the date and then the time, each by W|, the D| or T| selector, and the value (yyMMdd|
    ''' or HHmm|) sent with its UTF-8 bytes as payload. With prmIsOutputLog, the meter's previous
    ''' values are read first and logged beside the new ones.
    ''' </summary>
    Private Sub WriteSettingDatetime(ByVal prmDateTime As DateTime, Optional ByVal prmIsOutputLog As Boolean = False)

        Dim writeDate As String
        Dim writeTime As String

        Dim OnceDate As String = ""
        Dim OnceTime As String = ""

        If prmIsOutputLog Then
            OnceDate = GetMeterDate()
            OnceTime = GetMeterTime()
        End If

        result = Send("W|")
        reciveStr = Read(bBuffer)

        result = Send("D|")
        reciveStr = Read(bBuffer)
        writeDate = prmDateTime.ToString("yyMMdd") & "|"
        Dim reciveData As Byte() = Encoding.UTF8.GetBytes(writeDate) 'UTF-8に文字コードを指定
        result = Send(writeDate, reciveData)
        reciveStr = Read(bBuffer)
        AddLogInfo("日付補正(バグ対策用)日付書き換え", "結果" & reciveStr)

        result = Send("W|")
        reciveStr = Read(bBuffer)

        result = Send("T|")
        reciveStr = Read(bBuffer)
        writeTime = prmDateTime.ToString("HHmm") & "|"
        reciveData = Encoding.UTF8.GetBytes(writeTime) 'UTF-8に文字コードを指定
        result = Send(writeTime, reciveData)
        reciveStr = Read(bBuffer)

        If prmIsOutputLog Then
            OutputLog.OutPutAutoSyncLog(prmDateTime.ToString("yyyyMMdd"), prmDateTime.ToString("HHmm"), _serialNo, _frm.GetPatientID(_serialNo), OnceDate, OnceTime)
        End If
    End Sub


    ''' <summary>
    ''' Reads the meter clock, stores it in _SetDateForBug and _SetTimeForBug, and writes back a
    ''' time 10 minutes later (10 earlier if the reading is exactly 2041/12/31 23:59). It then sends
    ''' U| with "3" plus the original yyMMddHHmm.
    ''' </summary>
    Private Sub SetDateTimeCorrectionBugFixes()
        InitBuffer()

        _SetDateForBug = GetMeterDate()
        _SetTimeForBug = GetMeterTime()
        Dim myNow As DateTime = MyCommon.getConvertDateTime(_SetDateForBug, _SetTimeForBug)

        Dim PastDate As DateTime

        If myNow.ToString("yyyy/MM/dd HH:mm") = "2041/12/31 23:59" Then
            PastDate = myNow.AddMinutes(-10)
        Else
            PastDate = myNow.AddMinutes(10)
        End If

        WriteSettingDatetime(PastDate)

        AddLogInfo("日付補正(バグ対策用)時間書き換え", "結果" & reciveStr)

        result = Send("W|")
        reciveStr = Read(bBuffer)


        result = Send("U|")
        reciveStr = Read(bBuffer)
        Dim dateFromPc As String = myNow.ToString("yyMMddHHmm")

        Dim senddata = "3" & dateFromPc & "|"
        Dim reciveData As Byte() = Encoding.UTF8.GetBytes(senddata) 'UTF-8に文字コードを指定
        result = Send(senddata, reciveData)
        reciveStr = Read(bBuffer)
        AddLogInfo("日付補正(バグ対策用)", "結果" & reciveStr)
    End Sub

    Private Sub SetDateTimeCorrectionNormal()
        InitBuffer()

        Dim meterDate As String = GetMeterDate()
        Dim meterTime As String = GetMeterTime()

        Dim revDiv As RevisionDiv = RevisionDiv.RevisionDateTime

        Dim myNow As DateTime = MyCommon.getConvertDateTime(meterDate, meterTime)

        result = Send("W|")
        reciveStr = Read(bBuffer)

        result = Send("U|")
        reciveStr = Read(bBuffer)
        ' The & operator turns the enum into its number, so RevisionDateTime puts a leading 1
        ' before yyMMddHHmm.
        Dim dateFromPc As String = revDiv & myNow.ToString("yyMMddHHmm") & "|"

        Dim reciveData As Byte() = Encoding.UTF8.GetBytes(dateFromPc) 'UTF-8に文字コードを指定
        result = Send(dateFromPc, reciveData)
        reciveStr = Read(bBuffer)

        ' The previous values logged come from _SetDateForBug and _SetTimeForBug, which only
        ' SetDateTimeCorrectionBugFixes sets.
        OutputLog.OutPutAutoSyncLog(myNow.ToString("yyyyMMdd"), myNow.ToString("HHmm"), _serialNo, _frm.GetPatientID(_serialNo), _SetDateForBug, _SetTimeForBug)

        AddLogInfo("日付補正", "結果" & reciveStr)

    End Sub

    Private _serialNo As String
    Private _productCode As String

    Private Sub SetDateTimeCorrectonLock()
        InitBuffer()

        ' RevisionEventLock is 0, so the payload is 0, then the PC time as yyMMddHHmm, then '|'.
        Dim revDiv As RevisionDiv = RevisionDiv.RevisionEventLock 'イベントロック

        Dim pcNow As DateTime = Now()

        result = Send("W|")
        reciveStr = Read(bBuffer)


        result = Send("U|")
        reciveStr = Read(bBuffer)
        Dim dateFromPc As String = revDiv & pcNow.ToString("yyMMddHHmm") & "|"
        Dim reciveData As Byte() = Encoding.UTF8.GetBytes(dateFromPc) 'UTF-8に文字コードを指定
        result = Send(dateFromPc, reciveData)
        reciveStr = Read(bBuffer)

    End Sub

    Private Sub SetDateTimeCorrectonRevisionMode()
        InitBuffer()

        ' RevisionClock is 2, so the payload starts with 2 followed by the PC time, not the meter
        ' time.
        Dim revDiv As RevisionDiv = RevisionDiv.RevisionClock '区分

        'PC時刻を取得
        Dim pcNow As DateTime = Now()

        result = Send("W|")
        reciveStr = Read(bBuffer)


        result = Send("U|")
        reciveStr = Read(bBuffer)

        Dim dateFromPc As String = revDiv & pcNow.ToString("yyMMddHHmm") & "|"
        Dim reciveData As Byte() = Encoding.UTF8.GetBytes(dateFromPc) 'UTF-8に文字コードを指定
        result = Send(dateFromPc, reciveData)
        reciveStr = Read(bBuffer)

        OutputLog.OutPutAutoSyncLog(pcNow.ToString("yyyyMMdd"), pcNow.ToString("HHmm"), _serialNo, _frm.GetPatientID(_serialNo), _SetDateForBug, _SetTimeForBug)

        AddLogInfo("日付補正", "結果" & reciveStr)

    End Sub


    ''' <summary>
    ''' Queues addLog on the form's UI thread without waiting, because the reads run on the worker
    ''' thread.
    ''' </summary>
    Public Sub AddLogInfo(ByVal p1 As String, ByVal p2 As String)

        _frm.BeginInvoke(New AddLog(AddressOf _frm.addLog), p1, p2)

    End Sub

    Delegate Sub AddLog(ByVal p1 As String, ByVal p2 As String)

    ''' <summary>
    ''' Forwards the strings the base class stored before raising AddComent.
    ''' </summary>
    Private Sub WriteBaseFromLog(sender As Object, e As EventArgs)
        AddLogInfo(LogMessage1, LogMessage2)
    End Sub

End Class
