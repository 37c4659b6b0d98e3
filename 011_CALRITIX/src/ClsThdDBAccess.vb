Option Explicit On

Imports CALRITIX.Common

''' <summary>
''' [Class Name]ClsThdDBAccess
''' [Class Overview]Thread processes DB data all
''' </summary>
''' <remarks></remarks>
Friend Class ClsThdDBAccess

    '------------------------------------------------------------------------------
    ' Class level variable definitions
    '------------------------------------------------------------------------------
    Private Const CLASS_NAME As String = "ClsThdDBAccess"       'Class name data

    'Value is set by the main process  
    Private objMain As MainForm

    '------------------------------------------------------------------------------
    ' Enumeration definitions
    '------------------------------------------------------------------------------
    '''<summary>Request Type</summary>              
    Friend Const ReqDBSyncInfo As Integer = 1
    ''' <summary>
    ''' This constant is also the index into the request array. The measurement routines read
    ''' their ClsDBMeasInfo from param(ReqDBGetMeasInfo), which is param(2), the same slot the
    ''' other routines read by a literal 2. Renumbering it moves that read to another slot.
    ''' </summary>
    Friend Const ReqDBGetMeasInfo As Integer = 2
    Friend Const ReqDBGetSyncRenewInfo As Integer = 3
    Friend Const ReqDBGetHpSectOfMeter As Integer = 4
    Friend Const ReqDBGetListOfSyncPat As Integer = 5
    Friend Const ReqDBWriteMeterPat As Integer = 6
    Friend Const ReqDBGetListOfSyncNurse As Integer = 7
    Friend Const ReqDBWriteMeterNurse As Integer = 8
    Friend Const ReqDBChkMeterLoc As Integer = 9
    Friend Const ReqDBRenewIDRenewInfo As Integer = 10

    '------------------------------------------------------------------------------
    ' Member definitions of structure
    '------------------------------------------------------------------------------

    ''' <summary>
    ''' ClsDBMeasInfo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsDBMeasInfo
        ''' <summary>
        ''' -1 in either sequence field means no number is stored for the meter. blEndFlag is
        ''' set when the request finishes, whatever the outcome.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend lngMeasLastSeqNo As Long
        Friend lngContLastSeqNo As Long
        Friend blAllDataReadSetting As Boolean
    End Class

    ''' <summary>
    ''' ClsIDUpdateInfo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsIDUpdateInfo
        ''' <summary>
        ''' The two update flags say which list is to be sent to the meter. blEndFlag is set
        ''' when blGetDBIDUpdateInfo finishes, on success or failure.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend blDBSyncPatientUpdate As Boolean
        Friend blDBSyncNurseUpdate As Boolean
    End Class

    ''' <summary>
    ''' ClsGetInfoSyncPatient
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsGetInfoSyncPatient
        ''' <summary>
        ''' sDBSyncPatient holds the loaded list after the request. Check its blError before
        ''' reading it.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend sDBSyncPatient As DBSyncPatientInfo
    End Class

    ''' <summary>
    ''' ClsWriteMeterPatInfo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsWriteMeterPatInfo
        Friend blEndFlag As Boolean
    End Class

    ''' <summary>
    ''' ClsGetInfoSyncNurse
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsGetInfoSyncNurse
        ''' <summary>
        ''' sDBSyncNurse holds the loaded list after the request. Check its blError before
        ''' reading it.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend sDBSyncNurse As DBSyncNurseInfo
    End Class

    ''' <summary>
    ''' ClsWriteMeterNurseInfo
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsWriteMeterNurseInfo
        Friend blEndFlag As Boolean
    End Class

    ''' <summary>
    ''' ClsMeterLocKbn
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsMeterLocKbn
        ''' <summary>
        ''' strRetMeterLocation is "1" when the meter's stored ward differs from the server
        ''' ward, and "0" otherwise, including after a failure.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend strRetMeterLocation As String
    End Class

    ''' <summary>
    ''' ClsDataReadMode
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsDataReadMode
        ''' <summary>
        ''' strDataReadMode falls back to "0" when the setting cannot be read.
        ''' </summary>
        Friend blEndFlag As Boolean
        Friend strDataReadMode As String
    End Class

    ''' <summary>
    ''' ClsRenewIDInfoRenew
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsRenewIDInfoRenew
        Friend blEndFlag As Boolean
    End Class

    ''' <summary>
    ''' ClsCheckMeterLocation
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class ClsCheckMeterLocation
        Friend blEndFlag As Boolean
    End Class

    '----------------------------------------
    'DBSyncPatientInfo class
    '----------------------------------------
    Friend Class DBSyncPatientInfo

        '------------------------------------------------------------------------------
        ' Class level variable definitions
        '------------------------------------------------------------------------------
        'DB Is the table name that you manipulate this process
        Private Const strDBName As String = "WORK_POCT_PNAME_SYNC"

        '''<summary>DB operating environment access status</summary>
        Private intDBError As Integer = 0

        '''<summary>Pointer objects work data</summary>
        Private intOutCnt As Object = 0
        Private strMessage As String

        '''<summary>Pointer objects work data</summary>
        Private sSPatientInfo(0) As SPatient

        ''' <summary>
        ''' The constructor reads columns by their position in this array: 0 is the ID, 1 to 11
        ''' are text fields, and 12 and 13 are the integer target limits. Changing the order
        ''' changes which field each column fills.
        ''' </summary>
        Private strColName() As String = New String(13) {"SYNC_ID", "PATIENT_KANA", "PNAME_DISPLAY", "ID_TYPE", _
                                            "MEAS_TIMEBLOCK1", "MEAS_TIMEBLOCK2", "MEAS_TIMEBLOCK3", "MEAS_TIMEBLOCK4", _
                                            "MEAS_TIMEBLOCK5", "MEAS_TIMEBLOCK6", "MEAS_TIMEBLOCK7", "MEAS_TIMEBLOCK8", _
                                            "TARGET_LOWER_LIMIT", "TARGET_UPPER_LIMIT"}


        ''' <summary>
        ''' One patient row. strPatentID is the ID as stored in the database and
        ''' strPatentIDMeter is the same ID converted for the meter. strKey is the name-based
        ''' sort key used by CompForBG.
        ''' </summary>
        Friend Class SPatient
            Friend strKey As String
            Friend strPatentID As String
            Friend strPatentIDMeter As String
            Friend strPNameK As String
            Friend strPNameD As String
            Friend strIDType As String
            Friend strTBLK1 As String
            Friend strTBLK2 As String
            Friend strTBLK3 As String
            Friend strTBLK4 As String
            Friend strTBLK5 As String
            Friend strTBLK6 As String
            Friend strTBLK7 As String
            Friend strTBLK8 As String
            Friend intLowLmt As Integer
            Friend intUpLmt As Integer
        End Class

        '------------------------------------------------------------------------------
        ' Description Initialization process (constructor)
        '------------------------------------------------------------------------------
        Friend Sub New()

            ' Loads the patient list when the object is created. It reads the ID digit
            ' settings, fetches the synchronous patients, converts each ID to its meter form,
            ' sorts by name key and stores the result. Failures do not throw; they set
            ' blError. After a successful connect, the connection is closed on every path.
            Dim dba As DBCommon
            Dim dt As DataTable
            Dim tSsnDt As SPatient
            Dim cLst As List(Of SPatient)

            dba = New DBCommon()
            dt = New DataTable()

            cLst = New List(Of SPatient)

            'Connecting to the database
            Try
                dba.Connect()
            Catch ex As Exception
                'If errors occurred during the connection Processing status Error
                Me.intDBError = 1
                Call OutputLog("DBSyncPatientInfo", "New", 1, "Unexpected error occurred during dba.Connect(). " + ex.Message)
                Exit Sub
            End Try

            Try
                Dim mbyoto As MyByoto
                Dim idConv As IDConvertr
                Dim pDt As DataTable

                ' Ward class instance generation
                mbyoto = New MyByoto()

                ' PatientID conversion class instance generation
                idConv = New IDConvertr

                ' The digit settings are read again on every load, so a change takes effect
                ' the next time a list is built.
                pDt = dba.GetDataTable("SELECT * FROM INF_POCT_MASTER ")

                ' With no INF_POCT_MASTER row, setprm is skipped and the converter runs
                ' without these settings. Only the first row is read.
                If pDt.Rows.Count > 0 Then
                    Call idConv.setprm(pDt.Rows(0).Item("WRITE_PATIENT_ID_DIGIT_USE"), pDt.Rows(0).Item("WRITE_PATIENT_ID_DIGIT"), _
                                       pDt.Rows(0).Item("READ_PATIENT_ID_DIGIT_USE"), pDt.Rows(0).Item("READ_PATIENT_ID_DIGIT"), _
                                       pDt.Rows(0).Item("WRITE_MEAS_ID_DIGIT_USE"), pDt.Rows(0).Item("WRITE_MEAS_ID_DIGIT"), _
                                       pDt.Rows(0).Item("READ_MEAS_ID_DIGIT_USE"), pDt.Rows(0).Item("READ_MEAS_ID_DIGIT"))
                End If

                ' Acquire synchronization data list
                Dim ret As Integer = mbyoto.GetSyncPatientDataTable(dt)

                'Obtain synchronization data list failed
                If ret = -1 Then
                    OutputLog("DBSyncPatientInfo", "New", 1, "Error occurred when obtaining synchronous patient information." & mbyoto.Message)

                    'Processing status Error
                    intDBError = 1

                    'Disconnecting from the database
                    dba.Disconnect()

                    Exit Sub
                End If

                For i As Integer = 1 To dt.Rows.Count
                    'Setting the data read in
                    tSsnDt = New SPatient
                    ' CStr and CInt throw on a DBNull column. One empty column in any row
                    ' therefore sends the whole load to the catch below with blError True.
                    tSsnDt.strPatentID = CStr(dt.Rows(i - 1).Item(Me.strColName(0)))
                    tSsnDt.strPatentIDMeter = idConv.ConvertWritePatientId(CStr(dt.Rows(i - 1).Item(Me.strColName(0))))
                    tSsnDt.strPNameK = CStr(dt.Rows(i - 1).Item(Me.strColName(1)))
                    tSsnDt.strPNameD = CStr(dt.Rows(i - 1).Item(Me.strColName(2)))
                    tSsnDt.strIDType = CStr(dt.Rows(i - 1).Item(Me.strColName(3)))
                    tSsnDt.strTBLK1 = CStr(dt.Rows(i - 1).Item(Me.strColName(4)))
                    tSsnDt.strTBLK2 = CStr(dt.Rows(i - 1).Item(Me.strColName(5)))
                    tSsnDt.strTBLK3 = CStr(dt.Rows(i - 1).Item(Me.strColName(6)))
                    tSsnDt.strTBLK4 = CStr(dt.Rows(i - 1).Item(Me.strColName(7)))
                    tSsnDt.strTBLK5 = CStr(dt.Rows(i - 1).Item(Me.strColName(8)))
                    tSsnDt.strTBLK6 = CStr(dt.Rows(i - 1).Item(Me.strColName(9)))
                    tSsnDt.strTBLK7 = CStr(dt.Rows(i - 1).Item(Me.strColName(10)))

                    tSsnDt.strTBLK8 = CStr(dt.Rows(i - 1).Item(Me.strColName(11)))
                    tSsnDt.intLowLmt = CInt(dt.Rows(i - 1).Item(Me.strColName(12)))
                    tSsnDt.intUpLmt = CInt(dt.Rows(i - 1).Item(Me.strColName(13)))

                    ' Create sort key
                    tSsnDt.strKey = DefineMeterSettings.strMakeSortKey(tSsnDt.strPNameK)

                    ' Set the values in the list
                    cLst.Add(tSsnDt)
                Next

                OutputLog("DBSyncPatientInfo", "New", 3, "Set synchronous patient information to register to BG(" & CStr(dt.Rows.Count) & ")")

                ' Sort list (format sort key name)
                cLst.Sort(AddressOf Me.CompForBG)

                ' Slot 0 stays empty and rows fill slots 1 to Count, so the array has Count +
                ' 1 entries and intMax returns Count. The sorted list is copied back to front.
                ' With three rows, slot 1 gets cLst(2), slot 2 gets cLst(1) and slot 3 gets
                ' cLst(0), so the array ends in descending key order.
                ReDim Me.sSPatientInfo(dt.Rows.Count)
                For i As Integer = 1 To dt.Rows.Count
                    'Setting the data read in

                    ' Sort synchronous patient information in descending order of name and place in array 
                    Me.sSPatientInfo(i) = cLst.Item(dt.Rows.Count - i)

                Next

                'Setting the number of data
                Me.intOutCnt = 1

                'Function return process 
                If dt.Rows.Count = 0 Then
                    'Setting the processing status
                    intDBError = 0

                    'Setting the number of data
                    Me.intOutCnt = 0
                End If

            Catch ex As Exception
                'Setting the processing status Error
                intDBError = 1
                Call OutputLog("DBSyncPatientInfo", "New", 1, "Unexpected error occurred when creating instance." & ex.Message)
            End Try

            dt = Nothing
            'Disconnecting from the database
            Try
                dba.Disconnect()
            Catch ex As Exception
                'Ignored with nothing to process here
            End Try

            dba = Nothing
        End Sub

        '------------------------------------------------------------------------------
        ' Description Get processing state
        '------------------------------------------------------------------------------
        ReadOnly Property blError() As Boolean
            Get
                If Me.intDBError = 0 Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description Get data
        '------------------------------------------------------------------------------
        ReadOnly Property sData() As SPatient
            Get
                ' Sequential reader. Each call returns the next slot, starting at 1, and moves
                ' on. Past intMax, after an error, or when the list was empty it returns
                ' Nothing. There is no reset, so the list can be walked once; sDataByIndex
                ' reads any slot without moving.
                If Me.intDBError <> 0 Then
                    Return Nothing
                End If
                'Index exceeds the number of data, if on the other hand determines unacquired
                If Me.intOutCnt = 0 Or Me.intOutCnt > (Me.sSPatientInfo.Count - 1) Then
                    Return Nothing
                Else
                    'Data retrieval
                    sData = Me.sSPatientInfo(Me.intOutCnt)
                    Me.intOutCnt += 1
                End If
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description Get Data
        ' Argument[IN] nIdx : Serial number of the data to be retrieved
        '------------------------------------------------------------------------------
        Default ReadOnly Property sDataByIndex(ByVal nIdx As Integer) As SPatient
            Get
                ' Valid indexes are 1 to intMax. Index 0 is the unused slot and gives Nothing,
                ' and a larger index throws IndexOutOfRangeException.
                sDataByIndex = Me.sSPatientInfo(nIdx)
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description [Get] Get the maximum number of data
        '------------------------------------------------------------------------------
        ReadOnly Property intMax() As Integer
            Get
                ' Equals the row count, because slot 0 is not used. It stays 0 when the load
                ' failed before the array was sized.
                intMax = Me.sSPatientInfo.Count - 1
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get

                Return strMessage
            End Get
        End Property

        ''' <summary>
        ''' Orders by sort key, then by patient ID, so two patients with the same name key still
        ''' land in a fixed order. A Nothing entry sorts after every real entry, and two Nothing
        ''' entries count as equal.
        ''' </summary>
        Private Function CompForBG(ByVal x As SPatient, ByVal y As SPatient) As Integer

            Dim ret As Integer

            If x Is Nothing Then
                If y Is Nothing Then
                    ret = 0
                Else
                    ret = 1
                End If
            ElseIf y Is Nothing Then
                ret = -1
            Else
                ret = x.strKey.CompareTo(y.strKey)
                If ret = 0 Then
                    ret = x.strPatentID.CompareTo(y.strPatentID)
                End If
            End If

            Return ret
        End Function


    End Class

    '----------------------------------------
    'DBSyncNurseInfo class
    '----------------------------------------
    Friend Class DBSyncNurseInfo

        '------------------------------------------------------------------------------
        ' Class level variable definitions
        '------------------------------------------------------------------------------
        'DB Is the table name that you manipulate this process
        Private Const strDBName As String = "WORK_POCT_UNAME_SYNC"

        '''<summary>DB operating environment access status</summary>
        Private intDBError As Integer = 0

        '''<summary>Pointer objects work data</summary>
        Private sSNurseInfo(0) As SNurse

        '''<summary>Pointer objects work data</summary>
        Private intOutCnt As Object = 0
        Private strMessage As String

        Private strColName() As String = New String(1) {"USER_ID", "USER_KANANAME"}

        ''' <summary>
        ''' A Structure, so it is copied on every read and assignment. An empty one has all
        ''' fields Nothing.
        ''' </summary>
        Friend Structure SNurse
            Public strNurseID As String
            Public strNurseIDMeter As String
            Public strPNameK As String
        End Structure

        '------------------------------------------------------------------------------
        ' Description Initialization process (constructor)
        '------------------------------------------------------------------------------
        Friend Sub New()

            ' Loads all users in the order GetSyncUserDataTable returns them; unlike the
            ' patient list there is no sort. Slots 1 to Count are filled and slot 0 stays an
            ' empty SNurse. Any failure sets blError instead of throwing.
            Dim dba As DBCommon
            Dim dt As DataTable

            dba = New DBCommon()
            dt = New DataTable()

            'Connecting to the database
            Try
                Call dba.Connect()
            Catch ex As Exception
                'If errors occurred during the connection Processing status Error
                Me.intDBError = 1
                Call OutputLog("DBSyncNurseInfo", "New", 1, "Unexpected error occurred during dba.Connect()." & ex.Message)
                Exit Sub
            End Try

            Try

                Dim idConv As IDConvertr
                Dim pDt As DataTable

                ' PatientID conversion class instance generation
                idConv = New IDConvertr

                pDt = dba.GetDataTable("SELECT * FROM INF_POCT_MASTER ")

                ' As for patients, setprm is skipped when INF_POCT_MASTER has no row, and only
                ' its first row is read.
                If pDt.Rows.Count > 0 Then
                    Call idConv.setprm(pDt.Rows(0).Item("WRITE_PATIENT_ID_DIGIT_USE"), pDt.Rows(0).Item("WRITE_PATIENT_ID_DIGIT"), _
                                       pDt.Rows(0).Item("READ_PATIENT_ID_DIGIT_USE"), pDt.Rows(0).Item("READ_PATIENT_ID_DIGIT"), _
                                       pDt.Rows(0).Item("WRITE_MEAS_ID_DIGIT_USE"), pDt.Rows(0).Item("WRITE_MEAS_ID_DIGIT"), _
                                       pDt.Rows(0).Item("READ_MEAS_ID_DIGIT_USE"), pDt.Rows(0).Item("READ_MEAS_ID_DIGIT"))
                End If

                Dim mbyoto As New MyByoto()
                Dim ret As Integer

                ' Acquire synchronization data list
                ret = mbyoto.GetSyncUserDataTable(dt)

                'Obtain synchronization data list failed
                If ret = -1 Then
                    OutputLog("DBSyncNurseInfo", "New", 1, "Error occurred when obtaining synchronous user information." & mbyoto.Message)

                    'Processing status Error
                    intDBError = 1

                    'Disconnecting from the database
                    dba.Disconnect()

                    Exit Sub
                End If

                ReDim Me.sSNurseInfo(dt.Rows.Count)
                For i As Integer = 1 To dt.Rows.Count
                    'Setting the data read in
                    Me.sSNurseInfo(i).strNurseID = CStr(dt.Rows(i - 1).Item(Me.strColName(0)))
                    ' Users go through ConvertWriteMeasId and patients through
                    ' ConvertWritePatientId, each with its own digit settings from
                    ' INF_POCT_MASTER.
                    Me.sSNurseInfo(i).strNurseIDMeter = idConv.ConvertWriteMeasId(CStr(dt.Rows(i - 1).Item(Me.strColName(0))))
                    Me.sSNurseInfo(i).strPNameK = CStr(dt.Rows(i - 1).Item(Me.strColName(1)))
                Next

                OutputLog("DBSyncNurseInfo", "New", 3, "Set synchronous user information registry setting to BG(" & CStr(dt.Rows.Count) & ")")

                'Setting the number of data
                Me.intOutCnt = 1

                'Function return process 
                If dt.Rows.Count = 0 Then
                    'Setting the processing status
                    Me.intDBError = 0

                    'Setting the number of data
                    Me.intOutCnt = 0
                End If

            Catch ex As Exception
                'Setting the processing status Error
                Me.intDBError = 1
                Call OutputLog("DBSyncNurseInfo", "New", 1, "Unexpected error occurred when creating instance." & ex.Message)
            End Try

            dt = Nothing
            'Disconnecting from the database
            Try
                Call dba.Disconnect()
            Catch ex As Exception
                'Ignored with nothing to process here
            End Try

            dba = Nothing
        End Sub

        '------------------------------------------------------------------------------
        ' Description Get processing state
        '------------------------------------------------------------------------------
        ReadOnly Property blError() As Boolean
            Get
                If Me.intDBError = 0 Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description Get data
        '------------------------------------------------------------------------------
        ReadOnly Property sData() As DBSyncNurseInfo.SNurse
            Get
                ' SNurse is a value type, so this returns an empty record instead of Nothing.
                ' The end of the list, or an error, shows as strNurseID being Nothing.
                If Me.intDBError <> 0 Then
                    sData.strNurseID = Nothing
                    sData.strNurseIDMeter = Nothing
                    sData.strPNameK = Nothing
                    Return sData
                End If

                'Index exceeds the number of data, if on the other hand determines unacquired
                If Me.intOutCnt = 0 Or Me.intOutCnt > (Me.sSNurseInfo.Count - 1) Then
                    sData.strNurseID = Nothing
                    sData.strNurseIDMeter = Nothing
                    sData.strPNameK = Nothing
                    Return sData
                Else
                    'Data retrieval
                    sData = Me.sSNurseInfo(Me.intOutCnt)
                    'Increment pointer
                    Me.intOutCnt += 1
                End If
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description Get Data
        ' Argument[IN] nIdx : Serial number of the data to be retrieved
        '------------------------------------------------------------------------------
        Default ReadOnly Property sDataByIndex(ByVal nIdx As Integer) As SNurse
            Get
                ' Valid indexes are 1 to intMax. Index 0 gives the empty SNurse, and a larger
                ' index throws IndexOutOfRangeException.
                sDataByIndex = Me.sSNurseInfo(nIdx)
            End Get
        End Property

        '------------------------------------------------------------------------------
        ' Description [Get] Get the maximum number of data
        '------------------------------------------------------------------------------
        ReadOnly Property intMax() As Integer
            Get
                intMax = Me.sSNurseInfo.Count - 1
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get

                Return strMessage
            End Get
        End Property


    End Class

    '------------------------------------------------------------------------------
    ' Description Structure definitions
    '------------------------------------------------------------------------------
    '''<summary>Pointer function to return data</summary>
    Private Delegate Sub HndlEndDBAccess(ByVal iTblNo As Integer, ByVal blResult As Boolean)

    ''' <summary>
    ''' [Description]Initialization processing (constructor)
    ''' The following initialization processing
    ''' <UL>
    ''' <LI>Member variable initialization
    ''' </UL>
    ''' </summary>
    ''' <param name="objMain"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objMain As MainForm)

        Me.objMain = objMain

    End Sub

    ''' <summary>
    ''' [Function name]ReqDB
    ''' [Function overview]Thread entry of a DB access request from a meter task
    ''' </summary>
    ''' <param name="objParam">Object array: (0) HID table number, (1) request type (ReqDBxxx),
    ''' (2) storage class, (3) serial number, (4) request data</param>
    ''' <remarks>The result goes back to the main form (EndDBAccess) on its own thread. The meter
    ''' location check (ReqDBChkMeterLoc) returns no result.</remarks>
    Friend Sub ReqDB(ByVal objParam As Object)
        Dim param() As Object = CType(objParam, Object())
        Dim iTblNo As Integer = CInt(param(0))
        Dim blRes As Boolean = False

        Try
            Select Case CInt(param(1))
                Case ReqDBGetMeasInfo
                    blRes = blGetDBMeasRelInfo(param)
                Case ReqDBGetSyncRenewInfo
                    blRes = blGetDBIDUpdateInfo(param)
                Case ReqDBGetHpSectOfMeter
                    blRes = blGetMeterLocationKbn(param)
                Case ReqDBGetListOfSyncPat
                    blRes = blGetSyncPatientInfo(param)
                Case ReqDBWriteMeterPat
                    blRes = blDBWriteMeterPatInfo(param)
                Case ReqDBGetListOfSyncNurse
                    blRes = blGetSyncNurseInfo(param)
                Case ReqDBWriteMeterNurse
                    blRes = blDBWriteMeterNurseInfo(param)
                Case ReqDBChkMeterLoc
                    CheckMeterLocation(param)
                    Exit Sub
                Case ReqDBRenewIDRenewInfo
                    blRes = blRenewIDInfoRenew(param)
            End Select
        Catch ex As Exception
            OutputLog(CLASS_NAME, "ReqDB", 1, "DB access request error." & ex.Message)
            blRes = False
        End Try

        Try
            objMain.BeginInvoke(New HndlEndDBAccess(AddressOf objMain.EndDBAccess), New Object() {iTblNo, blRes})
        Catch ex As Exception
            OutputLog(CLASS_NAME, "ReqDB", 1, "DB access end notification error." & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' [Override function name]blGetDBMeasRelInfo
    ''' [Function overview]Information retrieval processing measurement backup
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks>
    '''  The following information is obtained
    ''' <UL>
    ''' <LI>Final measurement skip number
    ''' <LI>Last connection machine number
    ''' <LI>All data reading mode
    ''' </UL></remarks>
    Private Function blGetDBMeasRelInfo(ByVal param() As Object) As Boolean
        ' Runs the two reads in order. The read mode step is skipped when the sequence numbers
        ' cannot be read. blEndFlag is set on every path.
        Dim blRes As Boolean
        Dim objMeasInfo As ClsDBMeasInfo

        'Class data substitution
        objMeasInfo = CType(param(ReqDBGetMeasInfo), ClsDBMeasInfo)

        '-----------------------------------------
        'Final measurement skip number acquisition
        '-----------------------------------------
        blRes = Me.blGetDBLastSeqNo(param)
        If blRes = False Then
            'End flag setting
            objMeasInfo.blEndFlag = True

            Return False
        End If

        '-----------------------------------------------
        'Acquisition of all data reading mode
        '-----------------------------------------------
        blRes = Me.blGetDBReadAllDataSet(param)
        If blRes = False Then
            'End flag setting
            objMeasInfo.blEndFlag = True

            Return False
        End If
        'Set End flag
        objMeasInfo.blEndFlag = True

        Return True
    End Function

    ''' <summary>
    ''' [Override function name]blGetDBLastSeqNo
    ''' [Function overview]Get final measurement skip number
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetDBLastSeqNo(ByVal param() As Object) As Boolean
        ' Reads the last measurement and last QC sequence numbers stored for this meter, whose
        ' serial number comes from param(3). -1 in either field means nothing is stored: no
        ' device row, an empty column, or a read error. Only the first row is used if several
        ' match. On a connection failure, False is returned and both fields keep their
        ' previous values.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim objMeasInfo As ClsDBMeasInfo
        Dim strSerialNo As String

        'Fixed value setting - correct value (in the return data is only assigned to Error stop in blRes)-
        blGetDBLastSeqNo = False

        'Class data substitution
        objMeasInfo = CType(param(ReqDBGetMeasInfo), ClsDBMeasInfo)
        strSerialNo = CStr(param(3))

        '-----------------------------
        'Connect to DB
        '-----------------------------
        Try
            Call dba.Connect()
        Catch ex As Exception
            'If Error A flow disconnection process
            objMeasInfo.blEndFlag = True
            Exit Function
        End Try

        '----------------------------------------
        'Process the measurement backup information
        '----------------------------------------
        Try
            '-----------------------
            'Handle final measurement skip
            '-----------------------
            Dim strSql As String = ""

            '   Logic
            '-Check whether relevant information (INF_POCT_DEVICE) has been registered for this simple
            strSql = "SELECT * FROM INF_POCT_DEVICE WHERE SERIAL_NO =  '" + strEscapeSql(Trim(strSerialNo)) + "'"
            dt = dba.GetDataTable(strSql)

            If dt.Rows.Count > 0 Then
                ' ToString of a DBNull column gives "", and in Visual Basic "" compares equal
                ' to Nothing. So an empty column yields -1 here instead of failing in the
                ' CType below.
                If dt.Rows(0).Item("LAST_MEAS_SEQ").ToString = Nothing Then
                    'Call data substitution
                    objMeasInfo.lngMeasLastSeqNo = -1

                Else
                    'Call data substitution
                    objMeasInfo.lngMeasLastSeqNo = CType(dt.Rows(0).Item("LAST_MEAS_SEQ"), Long)
                End If

                If dt.Rows(0).Item("LAST_QC_MEAS_SEQ").ToString = Nothing Then
                    'Call data substitution
                    objMeasInfo.lngContLastSeqNo = -1

                Else
                    'Call data substitution
                    objMeasInfo.lngContLastSeqNo = CType(dt.Rows(0).Item("LAST_QC_MEAS_SEQ"), Long)
                End If
            Else
                'Call data substitution
                objMeasInfo.lngMeasLastSeqNo = -1
                'Call data substitution
                objMeasInfo.lngContLastSeqNo = -1
            End If

            blGetDBLastSeqNo = True

        Catch ex As Exception
            objMeasInfo.lngMeasLastSeqNo = -1
            objMeasInfo.lngContLastSeqNo = -1
        End Try

        Try
            'Disconnect
            Call dba.Disconnect()
        Catch ex As Exception
            'Do nothing here ignored
        End Try

        'End flag setting
        objMeasInfo.blEndFlag = True

    End Function

    ''' <summary>
    ''' [Override function name]blGetDBReadAllDataSet
    ''' [Function overview]Get all data reading mode
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetDBReadAllDataSet(ByVal param() As Object) As Boolean
        ' Sets blAllDataReadSetting from this computer's INF_ENVIRONMENT row, found by
        ' Environment.MachineName. "0" gives False, and any other value, including an empty
        ' column, gives True. With no row for this computer, the field keeps its previous
        ' value and the function still returns True.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim objMeasInfo As ClsDBMeasInfo

        'Class data substitution
        objMeasInfo = CType(param(ReqDBGetMeasInfo), ClsDBMeasInfo)

        '-----------------------------
        'Connect to DB
        '-----------------------------
        'Fixed value setting - correct value (in the return data is only assigned to Error stop in blRes)-
        blGetDBReadAllDataSet = False
        Try
            Call dba.Connect()
        Catch ex As Exception
            Exit Function
        End Try

        '---------------------------------
        'Acquisition of all data reading mode
        '---------------------------------
        Try
            Dim strSql As String = ""
            strSql = "SELECT * FROM INF_ENVIRONMENT WHERE TERM_ID = '" & strEscapeSql(Environment.MachineName) & "'"

            dt = dba.GetDataTable(strSql)

            If dt.Rows.Count > 0 Then
                If dt.Rows(0).Item("ALL_DOWNLOAD2").ToString = "0" Then
                    'Setting the processing status
                    objMeasInfo.blAllDataReadSetting = False
                Else
                    'Setting the processing status
                    objMeasInfo.blAllDataReadSetting = True
                End If
            End If

            blGetDBReadAllDataSet = True
        Catch ex As Exception

        End Try

        Try
            Call dba.Disconnect()
        Catch ex As Exception
            'Do nothing here ignored
        End Try

    End Function

    ''' <summary>
    ''' [Override function name]blGetDBIDUpdateInfo
    ''' [Function overview]ID update information acquisition processing
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetDBIDUpdateInfo(ByVal param() As Object) As Boolean
        ' Decides whether this meter needs a new user list and a new patient list by comparing
        ' the shared change times with the times stored for the meter. Sets
        ' blDBSyncNurseUpdate and blDBSyncPatientUpdate. Returns True when the decision was
        ' made, including when auto update is off and nothing is flagged.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim strNowDateTimeForHCP As String
        Dim strNowDateTimeForPatient As String
        Dim strDBDateTimeForHCP As String
        Dim strDBDateTimeForPatient As String
        Dim ret As Integer

        'Definition of connected table
        Const strTblName As String = "POCT_ID_RENEWAL_INF"
        Dim objIDUpdateInfo As ClsIDUpdateInfo
        Dim strSerialNo As String
        Dim strDeviceName As String

        'Class data substitution
        objIDUpdateInfo = CType(param(2), ClsIDUpdateInfo)

        strSerialNo = CStr(param(3))
        strDeviceName = CStr(param(4))

        'Fixed value setting - correct value (in the return data is only assigned to Error stop in blRes)-
        blGetDBIDUpdateInfo = False
        'Rental password ID-related final renewal date setting initialization
        objIDUpdateInfo.blDBSyncPatientUpdate = False
        objIDUpdateInfo.blDBSyncNurseUpdate = False

        '-----------------------------
        'Connect to DB
        '-----------------------------
        Try
            ' If the connection fails, the function ends with False and both update flags stay
            ' False.
            Call dba.Connect()
        Catch ex As Exception
            '-------------------------
            'If Error It will flow disconnected process
            '-------------------------
            'Call data substitution
            objIDUpdateInfo.blEndFlag = True
            Exit Function
        End Try

        Try
            '-----------------------------
            'Meter auto update setting check
            '-----------------------------
            Dim bret As Boolean
            Dim objMyOtherSetting As New MyOtherSetting
            bret = False

            ret = objMyOtherSetting.GetAutoMeterWriteFlg(Environment.MachineName, bret)
            ' A failure to read the auto update setting ends with False before any list is
            ' compared.
            If ret = -1 Then
                OutputLog(CLASS_NAME, "blGetDBIDUpdateInfo", 1, "Error occurred during Meter auto update setting check process. " & objMyOtherSetting.Message)
                Call dba.Disconnect()
                objIDUpdateInfo.blEndFlag = True
                Exit Function
            End If
            ' With auto update off the function still returns True with both flags False, so
            ' the caller sees success and nothing to send.
            If bret = False Then
                OutputLog(CLASS_NAME, "blGetDBIDUpdateInfo", 3, "Auto update setting for Meter(" & Environment.MachineName & ") is invalid. No update…")
                blGetDBIDUpdateInfo = True
                Call dba.Disconnect()
                objIDUpdateInfo.blEndFlag = True
                Exit Function
            End If

            '-----------------------------
            'New release check (screening)
            '-----------------------------
            Dim strSql As String = ""

            ' The row whose SERIAL_NO is twenty hyphens is a shared record with the latest
            ' list change times for all meters. Each meter's own row holds the times of the
            ' lists it last received. When the shared row is missing, the function ends with
            ' False and neither list is flagged.
            strSql = "SELECT * FROM " & strTblName & " WHERE SERIAL_NO = '" & strRepeat("-", 20) & "'"
            dt = dba.GetDataTable(strSql)
            ' Only the first matching shared row is read.
            If dt.Rows.Count >= 1 Then
                '-Whether new post (user) is present
                strNowDateTimeForHCP = dt.Rows(0).Item("USER_UP_DATE").ToString
                '-Whether new post (Patient) is present
                strNowDateTimeForPatient = dt.Rows(0).Item("PATIENT_UP_DATE").ToString

            Else
                'Data does not exist (it will be created only at stage initialization)-
                Try
                    Call dba.Disconnect()
                Catch exA As Exception
                    'Do nothing here ignored
                End Try
                'Processing flag setting (end)
                objIDUpdateInfo.blEndFlag = True
                Exit Function

            End If

            'ID update information acquisition (update timing and comparison of DB)
            '   Logic
            ' -Get the latest value USER_UP_DATE、PATIENT_UP_DATE
            '      USER_UP_DATE  : HCP update date Data(User) used for HCP update judgment
            '      PATIENT_UP_DATE : Patient update date Data(User) used for Patient update judgment
            '
            '   Main process
            strSql = "SELECT * FROM " & strTblName & " WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "'"
            dt = dba.GetDataTable(strSql)

            ' Only exactly one row counts as a stored time for this meter. No row, or more
            ' than one, leaves both meter times Nothing, and the step below then marks a list
            ' as changed whenever its shared time exists.
            If dt.Rows.Count = 1 Then
                If strNowDateTimeForHCP <> Nothing Then
                    strDBDateTimeForHCP = dt.Rows(0).Item("USER_UP_DATE").ToString
                Else
                    strDBDateTimeForHCP = Nothing
                End If
                If strNowDateTimeForPatient <> Nothing Then
                    strDBDateTimeForPatient = dt.Rows(0).Item("PATIENT_UP_DATE").ToString
                Else
                    strDBDateTimeForPatient = Nothing
                End If
            Else
                strDBDateTimeForHCP = Nothing
                strDBDateTimeForPatient = Nothing
            End If

            '-----------------------
            'Update information acquisition processing
            '-----------------------
            If strNowDateTimeForHCP <> Nothing Then
                '   Logic
                '-Nurse DB Whether update is comparing USER_UP_DATE with new date
                If strDBDateTimeForHCP <> Nothing Then
                    ' This compares text, not dates, so it follows time order only while both
                    ' values have the same width and put the most significant digits first. As
                    ' text "10" sorts before "9", so a value written in another width gives a
                    ' wrong answer.
                    If strNowDateTimeForHCP > strDBDateTimeForHCP Then
                        objIDUpdateInfo.blDBSyncNurseUpdate = True
                    End If
                Else
                    ' The meter has no stored time for the user list, so any shared time
                    ' counts as newer and the list is flagged for sending.
                    objIDUpdateInfo.blDBSyncNurseUpdate = True
                End If
            End If

            If strNowDateTimeForPatient <> Nothing Then
                '   Logic
                'Whether Patient DB has updated the PATIENT_UP_DATE and compared with the latest date
                If strDBDateTimeForPatient <> Nothing Then
                    If strNowDateTimeForPatient > strDBDateTimeForPatient Then
                        objIDUpdateInfo.blDBSyncPatientUpdate = True
                    End If
                Else
                    objIDUpdateInfo.blDBSyncPatientUpdate = True
                End If
            End If

            ' Before a list is sent, the meter's current contents are checked against the
            ' synchronous table. If they already match, the meter's renewal record is updated
            ' for the user column and the flag is cleared, so nothing is written to the meter.
            If objIDUpdateInfo.blDBSyncNurseUpdate = True Then

                ' When updating HCP
                Dim mobjMyByoto As MyByoto
                mobjMyByoto = New MyByoto

                Dim isHCP As Boolean = False
                Call mobjMyByoto.CheckSycnUserMeterDataCheck(Trim(strSerialNo), isHCP)

                ' isHCP comes back True when the meter already holds the same users as the
                ' synchronous table.
                If isHCP Then
                    ' When updating HCP, make the ID update date and time information for the HCP blank.
                    OutputLog(CLASS_NAME, "blGetDBIDUpdateInfo", 3, "HCP is the same as the one registered in the current meter and not updated.(" & Trim(strSerialNo) & ")")
                    Dim objMyPUSetting As MyPUSetting = New MyPUSetting
                    Call objMyPUSetting.UpdateIDPURenewalInf(Trim(strSerialNo), True, False)
                    objIDUpdateInfo.blDBSyncNurseUpdate = False
                End If
            End If

            ' Same check for the patient list, using the patient column.
            If objIDUpdateInfo.blDBSyncPatientUpdate = True Then

                ' When updating Patient
                Dim mobjMyByoto As MyByoto
                mobjMyByoto = New MyByoto

                Dim isPatient As Boolean = False
                Call mobjMyByoto.CheckSycnPatientMeterDataCheck(Trim(strSerialNo), isPatient)

                If isPatient Then
                    ' If you are updating the patient, set the update date and time information of the ID for the patient to blank.
                    OutputLog(CLASS_NAME, "blGetDBIDUpdateInfo", 3, "Patient is the same as the one in the current meter and not updated.(" & Trim(strSerialNo) & ")")
                    Dim objMyPUSetting As MyPUSetting = New MyPUSetting
                    Call objMyPUSetting.UpdateIDPURenewalInf(Trim(strSerialNo), False, True)
                    objIDUpdateInfo.blDBSyncPatientUpdate = False
                End If
            End If

            blGetDBIDUpdateInfo = True

        Catch ex As Exception
            'Processing with only disconnect cause if Error
            Try
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try
            objIDUpdateInfo.blEndFlag = True
            Exit Function
        End Try

        Try
            'Disconnect
            Call dba.Disconnect()
        Catch ex As Exception
            'Do nothing here ignored
        End Try

        '------------------------- 
        'Resource release of DB connection
        '-------------------------
        'Processing flag setting(end)
        objIDUpdateInfo.blEndFlag = True
        Return True

    End Function
    ''' <summary>
    ''' [Override function name]blGetMeterLocationKbn
    ''' [Function overview]Meter Location Kbn Get processing
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetMeterLocationKbn(ByVal param() As Object) As Boolean
        ' Fills two results. strDataReadMode comes from this computer's setting, or "0" when
        ' it cannot be read. strRetMeterLocation is "1" only when ward use is on and the
        ' meter's stored ward differs from the server ward. Returns False when either ward
        ' read fails, but both results and blEndFlag are still set, with "0" for the location.
        Dim mobjMyByoto As MyByoto
        mobjMyByoto = New MyByoto
        Dim ret As Integer

        Dim objMeterLocKbn As ClsMeterLocKbn
        Dim strSerialNo As String
        Dim objDataReadMode As ClsDataReadMode

        objMeterLocKbn = CType(param(2), ClsMeterLocKbn)
        strSerialNo = CStr(param(3))
        objDataReadMode = CType(param(4), ClsDataReadMode)

        '-----------------------------
        'Acquisition of all data reading mode
        '-----------------------------
        'Fixed value setting - correct value (in the return data is only assigned to Error stop in blRes)-
        blGetMeterLocationKbn = False

        Dim mobjMyOtherSetting As MyOtherSetting
        mobjMyOtherSetting = New MyOtherSetting
        Dim strReaDataReadModestr As String
        strReaDataReadModestr = ""

        ret = mobjMyOtherSetting.GetDataReadMode(Environment.MachineName, strReaDataReadModestr)
        If ret = -1 Then
            OutputLog(CLASS_NAME, "blGetDBIDUpdateInfo", 1, "Error occurred during Meter auto update setting check process." & mobjMyOtherSetting.Message)
            ' A failed read of the read mode does not make the function return False; "0" is
            ' passed on instead.
            strReaDataReadModestr = "0"
        End If

        'Setting the processing status
        objDataReadMode.strDataReadMode = strReaDataReadModestr

        ' SV Ward setting information acquisition
        Dim mudtSVarByotoInfo As New MyByoto.ByotoInfo
        ret = mobjMyByoto.GetByotoInfo(mudtSVarByotoInfo)

        If ret = -1 Then
            OutputLog(CLASS_NAME, "blGetMeterLocationKbn", 1, "Error occurred when obtaining ward settings information." & mobjMyByoto.Message)
            'Setting the processing status
            objMeterLocKbn.strRetMeterLocation = "0"
        Else
            'Compare wards when changing ward setting
            If mudtSVarByotoInfo.UseKbn = "1" Then

                Dim objByotoInfo As MyByoto.ByotoInfo

                'Ward information acquisition
                ret = mobjMyByoto.GetMeterByotoID(Trim(strSerialNo), objByotoInfo)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "blGetMeterLocationKbn", 1, "Error occurred when obtaining meter ward information." & mobjMyByoto.Message)

                    'Setting the processing status
                    objMeterLocKbn.strRetMeterLocation = "0"
                Else
                    ' Ward IDs are compared as text, so "01" and "1" count as different wards.
                    If objByotoInfo.ByotoID <> mudtSVarByotoInfo.ByotoID Then
                        'Setting the processing status
                        objMeterLocKbn.strRetMeterLocation = "1"
                    Else
                        'Setting the processing status
                        objMeterLocKbn.strRetMeterLocation = "0"
                    End If
                    blGetMeterLocationKbn = True
                End If
            Else
                'Setting the processing status
                objMeterLocKbn.strRetMeterLocation = "0"
                blGetMeterLocationKbn = True
            End If
        End If

        'Processing flag setting(end)
        objMeterLocKbn.blEndFlag = True

    End Function

    ''' <summary>
    ''' [Override function name]blGetSyncPatientInfo
    ''' [Function overview]Get POCT patient information processing
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetSyncPatientInfo(ByVal param() As Object) As Boolean
        ' Loads the full patient list, then deletes this meter's METER_POCT_PNAME rows, so the
        ' inserts by blDBWriteMeterPatInfo start from an empty set. When the load fails, the
        ' meter's rows are left untouched and False is returned.
        Dim blRes As Boolean

        Dim objSyncPatientInfo As ClsGetInfoSyncPatient
        objSyncPatientInfo = CType(param(2), ClsGetInfoSyncPatient)
        ' A new DBSyncPatientInfo is built on every request, so each request reads the list
        ' from the database again.
        objSyncPatientInfo.sDBSyncPatient = New DBSyncPatientInfo()

        If objSyncPatientInfo.sDBSyncPatient.blError = False Then

            ' The delete runs only after a load without error. An empty list still clears the
            ' meter's rows.
            blRes = Me.blDeleteDBMeterPatInfo(param)

            'Set End flag
            objSyncPatientInfo.blEndFlag = True
            Return blRes
        End If


        'End flag setting
        objSyncPatientInfo.blEndFlag = True
        Return False
    End Function

    ''' <summary>
    ''' [Override function name]blDeleteDBMeterPatInfo
    ''' [Function overview]METER_POCT_PNAMEAll delete
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks> METER_POCT_PNAMEAll delete</remarks>
    Private Function blDeleteDBMeterPatInfo(ByVal param() As Object) As Boolean
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String = ""
        Dim strSerialNo As String

        strSerialNo = CStr(param(3))
        Try
            'Connect to the database
            Call dba.Connect()

            '   Logic
            ' -Remove all data of this simple
            strSql = "DELETE FROM METER_POCT_PNAME WHERE SERIAL_NO = '" & strEscapeSql(strSerialNo) & "'"
            '   Main process
            Call dba.BeginTransaction()
            Call dba.ExecuteSQL(strSql)
            Call dba.CommitTransaction()
            Call dba.Disconnect()

            blDeleteDBMeterPatInfo = True

        Catch ex As Exception
            Try
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try
            'Setting the processing status Error
            Call OutputLog(CLASS_NAME, "blDeleteDBMeterPatInfo", 1, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' [Override function name]blDBWriteMeterPatInfo
    ''' [Function overview]Write meter information process
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blDBWriteMeterPatInfo(ByVal param() As Object) As Boolean
        ' Inserts one patient, taken from param(4), for the meter in param(3). Each call is
        ' its own transaction, so a failure loses only that patient. The database form of the
        ' ID, strPatentID, is stored, not strPatentIDMeter.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim dtWkPatInfo As DBSyncPatientInfo.SPatient
        Dim strSql As String = ""
        Dim strSerialNo As String

        Dim objSyncPatientInfo As ClsWriteMeterPatInfo
        objSyncPatientInfo = CType(param(2), ClsWriteMeterPatInfo)

        strSerialNo = CStr(param(3))
        dtWkPatInfo = CType(param(4), DBSyncPatientInfo.SPatient)

        Try
            'Connect to the database
            Call dba.Connect()

            Try
                '   Logic
                '-All information transmitted to the Meter
                '-(Because it is not asked to be sent the relevant data can not be duplicated)
                '   Main process
                strSql = "INSERT INTO METER_POCT_PNAME ( " &
                    " SERIAL_NO, " &
                    " SYNC_ID, " &
                    " PATIENT_KANA, " &
                    " PNAME_DISPLAY, " &
                    " ID_TYPE, " &
                    " MEAS_TIMEBLOCK1, " &
                    " MEAS_TIMEBLOCK2, " &
                    " MEAS_TIMEBLOCK3, " &
                    " MEAS_TIMEBLOCK4, " &
                    " MEAS_TIMEBLOCK5, " &
                    " MEAS_TIMEBLOCK6, " &
                    " MEAS_TIMEBLOCK7, " &
                    " MEAS_TIMEBLOCK8, " &
                    " TARGET_LOWER_LIMIT, " &
                    " TARGET_UPPER_LIMIT " &
                    " ) VALUES ( "
                ' Every text value is quoted and passed through strEscapeSql. The order of
                ' values must match the column list above.
                strSql = strSql & "'" & strEscapeSql(strSerialNo) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strPatentID) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strPNameK) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strPNameD) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strIDType) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK1) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK2) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK3) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK4) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK5) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK6) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK7) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkPatInfo.strTBLK8) & "', "
                ' The limits are integers and go in without quotes, so they need no escaping.
                strSql = strSql & "" & dtWkPatInfo.intLowLmt & ", "
                strSql = strSql & "" & dtWkPatInfo.intUpLmt & " "
                strSql = strSql & " )"

                '   Exclusive control - start -
                Call dba.BeginTransaction()

                '   Main process
                Call dba.ExecuteSQL(strSql)

                '   Exclusive control - end -
                Call dba.CommitTransaction()

                blDBWriteMeterPatInfo = True

            Catch ex As Exception

                'Rollback
                Call dba.RollbackTransaction()
                Call OutputLog(CLASS_NAME, "blDBWriteMeterPatInfo", 1, ex.Message)
                blDBWriteMeterPatInfo = False

            End Try

            Call dba.Disconnect()

        Catch ex As Exception
            Try
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try

            'Setting the processing status Error
            Call OutputLog(CLASS_NAME, "blDBWriteMeterPatInfo", 1, ex.Message)
            blDBWriteMeterPatInfo = False
        End Try

        'End flag setting
        objSyncPatientInfo.blEndFlag = True
    End Function

    ''' <summary>
    ''' [Override function name]blGetSyncNurseInfo
    ''' [Function overview]Get POCT user information processing
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blGetSyncNurseInfo(ByVal param() As Object) As Boolean
        Dim blRes As Boolean

        Dim objSyncNurseInfo As ClsGetInfoSyncNurse
        objSyncNurseInfo = CType(param(2), ClsGetInfoSyncNurse)
        objSyncNurseInfo.sDBSyncNurse = New DBSyncNurseInfo()

        ' As for patients, the meter's METER_POCT_UNAME rows are deleted only after the user
        ' list loaded without error. An empty list still clears them.
        If objSyncNurseInfo.sDBSyncNurse.blError = False Then

            blRes = Me.blDeleteDBMeterNurseInfo(param)

            'Set End flag
            objSyncNurseInfo.blEndFlag = True
            Return blRes
        End If

        'End flag setting
        objSyncNurseInfo.blEndFlag = True
        Return False
    End Function

    ''' <summary>
    ''' [Override function name]blDeleteDBMeterNurseInfo
    ''' [Function overview]METER_POCT_UNAMEAll delete
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blDeleteDBMeterNurseInfo(ByVal param() As Object) As Boolean
        ' Same as blDeleteDBMeterPatInfo, for METER_POCT_UNAME. A failure also tries a
        ' rollback before disconnecting.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String = ""
        Dim strSerialNo As String

        strSerialNo = CStr(param(3))


        Try
            'Connect to the database
            Call dba.Connect()

            '   Logic
            ' -Remove all data of this simple
            strSql = "DELETE FROM METER_POCT_UNAME WHERE SERIAL_NO = '" & strEscapeSql(strSerialNo) & "'"

            '   Main process
            Call dba.BeginTransaction()
            Call dba.ExecuteSQL(strSql)
            Call dba.CommitTransaction()
            Call dba.Disconnect()

            blDeleteDBMeterNurseInfo = True

        Catch ex As Exception

            Try
                Call dba.RollbackTransaction()
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try

            'Setting the processing status Error
            Call OutputLog(CLASS_NAME, "blDeleteDBMeterNurseInfo", 1, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' [Override function name]blDBWriteMeterNurseInfo
    ''' [Function overview]Write meter information process
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blDBWriteMeterNurseInfo(ByVal param() As Object) As Boolean
        ' Inserts one user from param(4) for the meter in param(3), each in its own
        ' transaction. The stored USER_ID is the database form strNurseID, not
        ' strNurseIDMeter.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim dtWkNurseInfo As DBSyncNurseInfo.SNurse
        Dim strSql As String = ""
        Dim strSerialNo As String

        Dim objSyncNurseInfo As ClsWriteMeterNurseInfo
        objSyncNurseInfo = CType(param(2), ClsWriteMeterNurseInfo)

        strSerialNo = CStr(param(3))
        ' SNurse is a Structure, so this is a copy of the value in the array.
        dtWkNurseInfo = CType(param(4), DBSyncNurseInfo.SNurse)

        Try
            'Connect to the database
            Call dba.Connect()

            Try
                '   Logic
                '-All information transmitted to the Meter
                '-(Because it is not asked to be sent the relevant data can not be duplicated)
                '   Main process
                strSql = "INSERT INTO METER_POCT_UNAME ( " &
                    " SERIAL_NO, " &
                    " USER_ID, " &
                    " USER_KANANAME " &
                    " ) VALUES ( "
                strSql = strSql & "'" & strEscapeSql(strSerialNo) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkNurseInfo.strNurseID) & "', "
                strSql = strSql & "'" & strEscapeSql(dtWkNurseInfo.strPNameK) & "' "
                strSql = strSql & " )"

                '   Exclusive control - start -
                Call dba.BeginTransaction()

                '   Main process
                Call dba.ExecuteSQL(strSql)

                '   Exclusive control - end -
                Call dba.CommitTransaction()

                blDBWriteMeterNurseInfo = True

            Catch ex As Exception

                'Rollback
                Call dba.RollbackTransaction()
                Call OutputLog(CLASS_NAME, "blDBWriteMeterNurseInfo", 1, ex.Message)
                blDBWriteMeterNurseInfo = False

            End Try

            Call dba.Disconnect()

        Catch ex As Exception
            Try
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try

            Call OutputLog("DBSyncNurseInfo", "UpdatePoctName", 1, ex.Message)
            blDBWriteMeterNurseInfo = False
        End Try

        'End flag setting
        objSyncNurseInfo.blEndFlag = True

    End Function

    ''' <summary>
    ''' [Override function name]blCheckMeterLocation
    ''' [Function overview]Meter Location check process
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blCheckMeterLocation(ByVal param() As Object) As Boolean
        Dim strSerialNo As String
        Dim strDeviceName As String

        strSerialNo = CStr(param(3))
        strDeviceName = CStr(param(4))

        OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Check meter ward...")

        ' The device name is brought up to date before the auto update check, so it stays
        ' current even when auto update is off. Failures inside blDBUpdateDeviceName are
        ' absorbed there and do not stop the ward check.
        Try

            'Obtain the device name
            Call Me.blDBUpdateDeviceName(Trim(strSerialNo), Trim(strDeviceName))

            Dim objMyOtherSetting As New MyOtherSetting
            Dim ret As Integer
            Dim bret As Boolean
            bret = False

            ret = objMyOtherSetting.GetAutoMeterWriteFlg(Environment.MachineName, bret)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during Meter auto update setting check process." & objMyOtherSetting.Message)
                Return False
            End If
            ' Auto update off counts as success here. The ward is then neither compared nor
            ' written.
            If bret = False Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Auto update setting for Meter(" & Environment.MachineName & ")のs invalid. No ward check.")
                Return True
            End If

            ' Get the new ward number of the newly obtained meterupdate
            Dim mobjMyByoto As MyByoto
            mobjMyByoto = New MyByoto
            Dim mudtNewMyByotoInfo As MyByoto.ByotoInfo = Nothing

            ret = mobjMyByoto.GetMeterByotoID(Trim(strSerialNo), mudtNewMyByotoInfo)
            ' GetMeterByotoID returns -1 on error and 1 when the meter has no ward record. The
            ' 1 case is marked with ID -9, which differs from the -1 used below when ward use
            ' is off. So a first connection is never taken for an unchanged meter in that
            ' mode.
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred when obtaining meter ward setting information." & mobjMyByoto.Message)
                Return False
            ElseIf ret = 1 Then
                ' If there is no data in the meter database, cause it as a meter that is not set for the first time.
                mudtNewMyByotoInfo.ByotoID = CStr(-9)
            End If

            Dim mudtSVarByotoInfo As New MyByoto.ByotoInfo
            ret = mobjMyByoto.GetByotoInfo(mudtSVarByotoInfo)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred when obtaining SV ward settings." & mobjMyByoto.Message)
                Return False
            End If

            'If ward use not Therefore ward ID = -1
            If mudtSVarByotoInfo.UseKbn = "0" Then
                ' With ward use off, the server side is compared as -1. That is the same
                ' BYOTO_ID that blDBUpdateDeviceName gives a newly inserted location row.
                mudtSVarByotoInfo.ByotoID = CStr(-1)
            End If

            ' Ward changed?
            If Not mudtNewMyByotoInfo.ByotoID.Equals(mudtSVarByotoInfo.ByotoID) Then

                ' "Unspecified" replaces an empty name only for the log text. The ward IDs
                ' that are compared and written are not changed.
                If mudtNewMyByotoInfo.ByotoName.Equals("") Then
                    mudtNewMyByotoInfo.ByotoName = "Unspecified"
                End If
                If mudtSVarByotoInfo.ByotoName.Equals("") Then
                    mudtSVarByotoInfo.ByotoName = "Unspecified"
                End If

                ' -9 is the value set above when the meter has no stored ward, so this branch
                ' tells a move between wards from a first connection. CDbl needs ByotoID to be
                ' numeric text. Anything else throws, and the catch below returns False.
                If CDbl(mudtNewMyByotoInfo.ByotoID) <> -9 Then
                    ' If a meter of a different ward has been connected and the information of the momentary meter transfer source has acquired a normal value, warning
                    Call OutputLog(CLASS_NAME, "CheckMeterLocation", 2, "Meter with different ward settings is connected. [SERIAL_NO]=" & Trim(strSerialNo) &
                                   "  [old ward]=" & mudtNewMyByotoInfo.ByotoName &
                                   "  [new ward]=" & mudtSVarByotoInfo.ByotoName)
                Else
                    Call OutputLog(CLASS_NAME, "CheckMeterLocation", 2, "Meter is connected for the first time. [SERIAL_NO]=" & Trim(strSerialNo) &
                                   " [new ward]=" & mudtSVarByotoInfo.ByotoName)
                End If
                ' Meter to different ward Or 1 Set to Time.
                ret = mobjMyByoto.UpdateMeterByotoID(Trim(strSerialNo), mudtSVarByotoInfo.ByotoID, strDeviceName)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during meter ward setting process." & mobjMyByoto.Message)
                    Return False
                End If

                ' A meter connected for the first time needs no further clearing
                If CDbl(mudtNewMyByotoInfo.ByotoID) = -9 Then
                    ' For a first connection only the ward is written. Exit Try skips the list
                    ' clearing and goes on to the completion log and True.
                    Exit Try
                End If

                'ward It is different From the start, the value was changed From the start so due to the different wards that This POCT was opened in.
                'It is Not necessary To receive stock information because it has been opened with a different ward.

                'POCT_PNAME_SYNCClear the poct patient name (all)
                If Not MainForm.blUpdateSyncPInfo(Trim(strSerialNo)) Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during patient synchronous table update (WORK_POCT_PNAME_SYNC) process.")
                    Return False
                End If

                ' Register the patient's ID update date information to null
                Dim objMyPUSetting As MyPUSetting = New MyPUSetting
                ' Clearing the meter's patient renewal time leaves that column empty.
                ' blGetDBIDUpdateInfo treats an empty meter time as older than any shared
                ' time, so the patient list is sent again on the next check. The two Boolean
                ' arguments are (user, patient), the same order as in UpdateIDPURenewalInf.
                ret = objMyPUSetting.ClearIDPURenewalInf(Trim(strSerialNo), False, True)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during POCT_ID_RENEWAL_INF patient update date clear process." & objMyPUSetting.Message)
                    Return False
                End If

                'POCT_UNAME_SYNCClear the nurse name (all)
                If Not MainForm.blUpdateSyncNInfoPrecedence(Trim(strSerialNo)) Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during user synchronous table update (WORK_POCT_UNAME_SYNC) process.")
                    Return False
                End If

                ' Register the user's ID update date information to null
                ret = objMyPUSetting.ClearIDPURenewalInf(Trim(strSerialNo), True, False)
                ' The same rule holds for the user column cleared just above: the user list is
                ' sent again on the next check.
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during POCT_ID_RENEWAL_INF user update date clear process." & objMyPUSetting.Message)
                    Return False

                End If

            Else
                Call OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "No changes to meter ward…")
            End If

        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Unexpected error occurred when checking meter ward." & ex.Message)
            Return False
        End Try

        Call OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Meter ward check is completed…")


        Return True
    End Function

    ''' <summary>
    ''' [Override function name]CheckMeterLocation
    ''' [Function overview]Meter Location check process
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Measuring equipment name
    ''' </UL></param>
    ''' <remarks></remarks>
    Private Sub CheckMeterLocation(ByVal param() As Object)
        ' Same steps and order as blCheckMeterLocation, but the caller gets no result. Each
        ' failure ends the Sub after its log line.
        Dim strSerialNo As String
        Dim strDeviceName As String

        strSerialNo = CStr(param(3))
        strDeviceName = CStr(param(4))

        OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Check meter ward.")

        Try

            'Obtain the device name
            Call Me.blDBUpdateDeviceName(Trim(strSerialNo), Trim(strDeviceName))

            Dim objMyOtherSetting As New MyOtherSetting
            Dim ret As Integer
            Dim bret As Boolean
            bret = False

            ret = objMyOtherSetting.GetAutoMeterWriteFlg(Environment.MachineName, bret)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during Meter auto update setting check process." & objMyOtherSetting.Message)
                Exit Sub
            End If
            If bret = False Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Auto update setting for Meter(" & Environment.MachineName & ") is invalid. No ward check…")
                Exit Sub
            End If

            ' Get the new ward number of the newly obtained meterupdate
            Dim mobjMyByoto As MyByoto
            mobjMyByoto = New MyByoto
            Dim mudtNewMyByotoInfo As MyByoto.ByotoInfo = Nothing

            ret = mobjMyByoto.GetMeterByotoID(Trim(strSerialNo), mudtNewMyByotoInfo)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred when obtaining meter ward setting information." & mobjMyByoto.Message)
                Exit Sub
            ElseIf ret = 1 Then
                ' If there is no data in the meter database, cause it as a meter that is not set for the first time.
                mudtNewMyByotoInfo.ByotoID = CStr(-9)
            End If

            Dim mudtSVarByotoInfo As New MyByoto.ByotoInfo
            ret = mobjMyByoto.GetByotoInfo(mudtSVarByotoInfo)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred when obtaining SV ward settings." & mobjMyByoto.Message)
                Exit Sub
            End If

            'If ward use not Therefore ward ID = -1
            If mudtSVarByotoInfo.UseKbn = "0" Then
                mudtSVarByotoInfo.ByotoID = CStr(-1)
            End If

            ' Ward changed?
            If Not mudtNewMyByotoInfo.ByotoID.Equals(mudtSVarByotoInfo.ByotoID) Then

                If mudtNewMyByotoInfo.ByotoName.Equals("") Then
                    mudtNewMyByotoInfo.ByotoName = "Unspecified "
                End If
                If mudtSVarByotoInfo.ByotoName.Equals("") Then
                    mudtSVarByotoInfo.ByotoName = "Unspecified"
                End If

                If CDbl(mudtNewMyByotoInfo.ByotoID) <> -9 Then
                    ' If a meter of a different ward has been connected and the information of the momentary meter transfer source has acquired a normal value, warning
                    Call OutputLog(CLASS_NAME, "CheckMeterLocation", 2, "Meter with different ward settings is connected. [SERIAL_NO]=" & Trim(strSerialNo) &
                                   "  [old ward]=" & mudtNewMyByotoInfo.ByotoName &
                                   " [new ward]=*" & mudtSVarByotoInfo.ByotoName)
                Else
                    Call OutputLog(CLASS_NAME, "CheckMeterLocation", 2, "Meter is connected for the first time. [SERIAL_NO]=" & Trim(strSerialNo) &
                                   " [new ward]=" & mudtSVarByotoInfo.ByotoName)
                End If
                ' Meter to different ward Or 1 Set to Time.
                ret = mobjMyByoto.UpdateMeterByotoID(Trim(strSerialNo), mudtSVarByotoInfo.ByotoID, strDeviceName)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during meter ward setting process." & mobjMyByoto.Message)
                    Exit Sub
                End If

                ' A meter connected for the first time needs no further clearing
                If CDbl(mudtNewMyByotoInfo.ByotoID) = -9 Then
                    ' A first connection stops here after the ward is written, as in
                    ' blCheckMeterLocation.
                    Exit Try
                End If

                'ward It is different From the start, the value was changed From the start so due to the different wards that This POCT was opened in.
                'It is Not necessary To receive stock information because it has been opened with a different ward.

                'POCT_PNAME_SYNCClear the poct patient name (all)
                If Not MainForm.blUpdateSyncPInfo(Trim(strSerialNo)) Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during patient synchronous table update (WORK_POCT_PNAME_SYNC) process.")
                    Exit Sub
                End If

                ' Register the patient's ID update date information to null
                Dim objMyPUSetting As MyPUSetting = New MyPUSetting
                ret = objMyPUSetting.ClearIDPURenewalInf(Trim(strSerialNo), False, True)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during patient synchronous table update (WORK_POCT_PNAME_SYNC) process." & objMyPUSetting.Message)
                    Exit Sub
                End If

                'POCT_UNAME_SYNCClear the nurse name (all)
                If Not MainForm.blUpdateSyncNInfoPrecedence(Trim(strSerialNo)) Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during user synchronous table update (WORK_POCT_UNAME_SYNC) process.")
                    Exit Sub
                End If

                ' Register the user's ID update date information to null
                ret = objMyPUSetting.ClearIDPURenewalInf(Trim(strSerialNo), True, False)
                If ret = -1 Then
                    OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Error occurred during POCT_ID_RENEWAL_INF user update date clear process." & objMyPUSetting.Message)
                    Exit Sub

                End If

            Else
                Call OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "No changes to meter ward…")
            End If

        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "CheckMeterLocation", 1, "Unexpected error occurred when checking meter ward." & ex.Message)
            Exit Sub
        End Try

        Call OutputLog(CLASS_NAME, "CheckMeterLocation", 3, "Meter ward check is completed…")


    End Sub

    ''' <summary>
    ''' [Override function name]blRenewIDInfoRenew
    ''' [Function overview]POCT_ID_RENEWAL_INFID information update processing
    ''' </summary>
    ''' <param name="param">The following values are stored in an array
    ''' <UL>
    ''' <LI>object[0]=Error handling callback function
    ''' <LI>object[1]=Pointer to the return value of the callback function
    ''' <LI>object[2]=Measurement information storage class
    ''' <LI>object[3]=Serial number
    ''' <LI>object[4]=Connection kind(0:POCT(NURSE) 1:BG(PATIENT))
    ''' </UL></param>
    ''' <returns>Processing state</returns>
    ''' <remarks></remarks>
    Private Function blRenewIDInfoRenew(ByVal param() As Object) As Boolean
        ' Writes the current time into this meter's row of POCT_ID_RENEWAL_INF, in the user or
        ' the patient column, after a list has been sent. blGetDBIDUpdateInfo then treats that
        ' list as sent until the shared row gets a later time.
        Dim objIDInfoRenew As ClsRenewIDInfoRenew
        objIDInfoRenew = CType(param(2), ClsRenewIDInfoRenew)

        'work variable
        Dim strNowDateTime As String
        Dim strSerialNo As String
        Dim intCnnctKind As Integer                    ' 0:HCP 1:Patient
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String = ""

        'Definition of connected table
        Const strTblName As String = "POCT_ID_RENEWAL_INF"
        Dim strUpDtColName As String

        strSerialNo = CStr(param(3))
        intCnnctKind = CInt(param(4))

        '------------------------------
        ' Determine connected DB Table
        '------------------------------
        Try
            Call dba.Connect()
        Catch ex As Exception
            'Setting the processing status Error
            blRenewIDInfoRenew = False
            'End flag setting
            objIDInfoRenew.blEndFlag = True
            Exit Function
        End Try

        'Sets the update column name for the sync data
        If intCnnctKind = 0 Then
            ' param(4) = 0 selects the user column. Any other value, not only 1, selects the
            ' patient column.
            strUpDtColName = "USER_UP_DATE"
        Else
            strUpDtColName = "PATIENT_UP_DATE"
        End If

        '------------------------------------------------
        'In connection DB POCT_ID_RENEWAL_INFThe existence of the Check, does not exist, generated
        '------------------------------------------------
        'The existence of the Check, if they do not exist, generates
        Try
            strSql = "SELECT * FROM " & strTblName & " WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "'"
            dt = dba.GetDataTable(strSql)
        Catch ex As Exception
            Try
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try
            'Processing status Error
            blRenewIDInfoRenew = False
            'Processing flag setting (end)
            objIDInfoRenew.blEndFlag = True
            Exit Function
        End Try
        ' A missing meter row is created with only SERIAL_NO, so the UPDATE below has a row to
        ' change. A failed insert ends with False.
        If dt.Rows.Count = 0 Then
            '-----------------------------
            'DBCommon double registration error information generated by the processing
            '-----------------------------
            Try
                ' POCT_ID_RENEWAL_INF Record addition
                strSql = ""
                strSql = "INSERT INTO " & strTblName & " (SERIAL_NO) VALUES ('" & strEscapeSql(Trim(strSerialNo)) & "')"

                '-----------------------------
                '   Exclusive control - start -
                Call dba.BeginTransaction()
                '-----------------------------
                'Reflect in the DB
                Call dba.ExecuteSQL(strSql)
                '-----------------------------
                '   Exclusive control - end -
                Call dba.CommitTransaction()

            Catch ex As Exception

                Try
                    'Rollback
                    Call dba.RollbackTransaction()
                    Call dba.Disconnect()
                Catch exA As Exception
                    'Do nothing here ignored
                End Try

                'Processing status Error
                blRenewIDInfoRenew = False

                'Processing flag setting (end)
                objIDInfoRenew.blEndFlag = True

                Exit Function
            End Try
        End If

        '------------------------------
        'Acquisition of current date and time
        '------------------------------
        strNowDateTime = strTranse14DateTime(Now)

        '-----------------------------
        ' POCT_ID_RENEWAL_INF Update
        '-----------------------------
        Try
            strSql = ""

            '   Exclusive control - start -
            Call dba.BeginTransaction()

            ' The time is written as text, and blGetDBIDUpdateInfo compares it as text with
            ' the shared row's value. Both must therefore be written in the same fixed format.
            strSql = "UPDATE " & strTblName & " SET " & strUpDtColName & " = '" & strNowDateTime & "' WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "'"
            Call OutputLog(CLASS_NAME, "blUpDateDBIDUpdateInfo", 3, "Update date for POCT_ID_RENEWAL_INF(" & strUpDtColName & ") " & strSerialNo & "'->" & strNowDateTime)
            'Reflect in the DB
            Call dba.ExecuteSQL(strSql)

            '   Exclusive control - end -
            Call dba.CommitTransaction()

        Catch ex As Exception
            Try
                Call dba.RollbackTransaction()
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try
            'Processing status Error
            blRenewIDInfoRenew = False

            'Processing flag setting (end)
            objIDInfoRenew.blEndFlag = True

            Exit Function
        End Try

        'Processing status setting
        blRenewIDInfoRenew = True

        'Disconnect
        Try
            Call dba.Disconnect()
        Catch ex As Exception
            'Do nothing here ignored
        End Try

        'Processing flag setting (end)
        objIDInfoRenew.blEndFlag = True

    End Function

    ''' <summary>
    ''' [Override function name]blDBUpdateDeviceName
    ''' [Function overview]POCT_gets the device name
    ''' </summary>
    ''' <param name="strSerialNo">POCTSerial number</param>
    ''' <param name="strMeterName">Instrument name</param>
    ''' <remarks>Nothing</remarks>
    Private Sub blDBUpdateDeviceName(ByVal strSerialNo As String, ByVal strMeterName As String)

        ' Keeps the meter's name current in INF_POCT_DEVICE and INF_POCT_METER_LOCATION. Names
        ' are compared after trimming, so a change in surrounding spaces alone causes no
        ' write. Errors are absorbed and not passed to the caller.
        Dim dba As New DBCommon
        Dim dt As New DataTable
        Dim strSql As String = ""

        ' Connect
        Try
            Call dba.Connect()
        Catch ex As Exception
            Exit Sub
        End Try

        ' Get meter information
        Try

            ' POCT_Update the device name
            strSql = "SELECT * FROM INF_POCT_DEVICE WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "'"
            dt = dba.GetDataTable(strSql)
            ' Only a single matching row is updated. No row or several rows leave
            ' INF_POCT_DEVICE as it is, and no device row is created here.
            If dt.Rows.Count = 1 Then
                Dim strPoctDeviceName As String
                ' & "" turns a DBNull column into "" before CStr, which would throw on DBNull.
                strPoctDeviceName = CStr(dt.Rows(0).Item("DEVICE_NAME") & "")

                If Not Trim(strPoctDeviceName).Equals(Trim(strMeterName)) Then
                    strSql = "UPDATE INF_POCT_DEVICE "
                    strSql = strSql & " SET DEVICE_NAME = '" & strEscapeSql(Trim(strMeterName)) & "' "
                    strSql = strSql & " WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "' "

                    '   Exclusive control - start -
                    Call dba.BeginTransaction()
                    '   Main process
                    Call dba.ExecuteSQL(strSql)
                    '   Exclusive control - end -
                    Call dba.CommitTransaction()

                    Call OutputLog(CLASS_NAME, "blDBUpdateDeviceName", 3, "INF_POCT_DEVICE Meter Update. Serial No=" & strSerialNo & ",Meter=" & strMeterName & "(old=" & Trim(strPoctDeviceName) & ")")
                End If
            End If

        Catch ex As Exception
            'Rollback
            Try
                Call dba.RollbackTransaction()
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try

        End Try


        ' POCT_META_Update the device name
        Try
            '   Logic
            ' -Simple installation information acquisition
            '   Main process
            strSql = "SELECT * FROM INF_POCT_METER_LOCATION WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "'"
            dt = dba.GetDataTable(strSql)
            ' In the location table a missing row is inserted below. With several rows nothing
            ' is written.
            If dt.Rows.Count = 1 Then
                Dim strMachineName As String
                strMachineName = CStr(dt.Rows(0).Item("MACHINE_NAME") & "")

                ' Names that match after trimming need no write. Exit Try goes straight on to
                ' the disconnect.
                If Trim(strMachineName).Equals(Trim(strMeterName)) Then
                    Exit Try
                End If

                strSql = "UPDATE INF_POCT_METER_LOCATION "
                strSql = strSql & " SET MACHINE_NAME = '" & strEscapeSql(Trim(strMeterName)) & "' "
                strSql = strSql & " WHERE SERIAL_NO = '" & strEscapeSql(Trim(strSerialNo)) & "' "

                '   Exclusive control - start -
                Call dba.BeginTransaction()
                '   Main process
                Call dba.ExecuteSQL(strSql)
                '   Exclusive control - end -
                Call dba.CommitTransaction()

                Call OutputLog(CLASS_NAME, "blDBUpdateDeviceName", 3, "INF_POCT_METER_LOCATION Meter Update. Serial No=" & strSerialNo & ",Meter=" & strMeterName & "(old=" & Trim(strMachineName) & ")")

                Exit Try

            ElseIf dt.Rows.Count = 0 Then
                'Registration
                strSql = "INSERT INTO INF_POCT_METER_LOCATION ( "
                strSql = strSql & " SERIAL_NO, "
                strSql = strSql & " BYOTO_ID, "
                strSql = strSql & " MACHINE_NAME, "
                strSql = strSql & " ENTRY_DATE "
                strSql = strSql & " ) VALUES ( "
                strSql = strSql & "'" & strEscapeSql(Trim(strSerialNo)) & "', "
                ' A new location row gets BYOTO_ID -1, the same ID the ward check uses when
                ' ward use is off.
                strSql = strSql & "'-1', "
                strSql = strSql & "'" & strEscapeSql(Trim(strMeterName)) & "', "
                ' ENTRY_DATE is written as 14 digits, year first, in local time.
                strSql = strSql & "'" & Now.ToString("yyyyMMddHHmmss") & "' "
                strSql = strSql & " )"

                '   Exclusive control - start -
                Call dba.BeginTransaction()
                '   Main process
                Call dba.ExecuteSQL(strSql)
                '   Exclusive control - end -
                Call dba.CommitTransaction()

                Call OutputLog(CLASS_NAME, "blDBUpdateDeviceName", 3, "INF_POCT_METER_LOCATION Meter Insert. Serial No=" & strSerialNo & ",Meter=" & strMeterName)

            End If

        Catch ex As Exception
            'Rollback
            Try
                Call dba.RollbackTransaction()
                Call dba.Disconnect()
            Catch exA As Exception
                'Do nothing here ignored
            End Try

        End Try

        ' Disconnect
        Try
            Call dba.Disconnect()
        Catch ex As Exception
            'Do nothing here ignored
        End Try

    End Sub

    ''' <summary>
    ''' Doubles single quotes so that a value can be placed inside a SQL string literal
    ''' </summary>
    ''' <param name="strValue">Value to be placed in the SQL statement</param>
    ''' <returns>Escaped value</returns>
    ''' <remarks></remarks>
    Private Shared Function strEscapeSql(ByVal strValue As String) As String
        ' Example: abc'd becomes abc''d, which the database reads back as abc'd inside single
        ' quotes. Only the quote character is changed, so this fits text placed between single
        ' quotes, not numbers or column names.
        Return Replace(strValue, "'", "''")
    End Function

End Class
