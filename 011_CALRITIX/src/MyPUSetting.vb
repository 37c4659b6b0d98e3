Imports CALRITIX.Common

''' <summary>
''' Methods report through an Integer code rather than through exceptions: ExitCodeNormal,
''' ExitCodeAbnormal, 2 from the list searches for an empty or oversized result, and HIT_NONE from
''' GetKarteUserInfo; the reason text is left in Message. An instance keeps only mMessage and the
''' linkage connection of its latest call, so overlapping calls on one instance would overwrite both
''' fields.
''' </summary>
Public Class MyPUSetting

#Region "    Constants"

    '=======================================================================
    '   NAME        :   Constants
    '   DISCRIPTION :   Constants for this class
    '=======================================================================
    Const CLASS_NAME As String = "MyPUSetting"

    ' Return codes of the public methods
    Public Const ExitCodeNormal As Integer = 0
    ''' <summary>
    ''' Returned from the catch blocks of the Integer methods, and by the linkage readers when
    ''' GetInfkarteOptionRec gives Nothing. The list searches use the bare value 2, not this
    ''' constant, for their empty or oversized results.
    ''' </summary>
    Public Const ExitCodeAbnormal As Integer = -1
    ''' <summary>
    ''' Used only by GetKarteUserInfo, when its user query does not give exactly one row, so callers
    ''' must not treat it as the failure code -1.
    ''' </summary>
    Public Const HIT_NONE As Integer = 1

    ' POCT data division (nPUKbn): 0 patient information, 1 user information
    Public Const PU_KBN_PATIENT As Integer = 0

    ' Search division (nSearchKbn)
    Public Const SEARCH_NON As Integer = MyConstants.SEARCH_KEY_NONE
    ''' <summary>
    ''' ID search: with one key the ID column gets a LIKE match, and with several keys it gets an IN
    ''' list of exact values.
    ''' </summary>
    Public Const SEARCH_ID As Integer = MyConstants.SEARCH_KEY_ID
    ''' <summary>
    ''' Name search: with one key the name column gets a LIKE match, and with several keys it gets
    ''' an IN list; the wildcard placement differs between methods.
    ''' </summary>
    Public Const SEARCH_NAME As Integer = MyConstants.SEARCH_KEY_KN
    ''' <summary>
    ''' Honoured only by the patient searches. The user searches have no branch for it, so it leaves
    ''' their WHERE clause empty and the whole user table is counted.
    ''' </summary>
    Public Const SEARCH_BYOTO As Integer = MyConstants.SEARCH_KEY_BY

    ' Log levels of MyCommon.OutputLog
    Public Enum MyLogInfo
        ''' <summary>
        ''' Passed to OutputLog from every catch block in this class, together with the exception's
        ''' own message.
        ''' </summary>
        LOG_ERROR_1 = MyConstants.LOG_LEVEL_ERROR
        ''' <summary>
        ''' Maps to the warning level; used when a lock is released by timeout and when
        ''' POCT_ID_RENEWAL_INF dates are set or cleared.
        ''' </summary>
        LOG_INFO_2 = MyConstants.LOG_LEVEL_WARNING
        ''' <summary>
        ''' Maps to the debug level; used when a patient or HCP update right is obtained or
        ''' released.
        ''' </summary>
        LOG_INFO_3 = MyConstants.LOG_LEVEL_DEBUG
    End Enum

#End Region

#Region "    Member Variables"

    '=======================================================================
    '   NAME        :   Member Variables
    '   DISCRIPTION :   Member Variables for this class
    '=======================================================================
    Private mMessage As String
    ''' <summary>
    ''' Linkage connection used by the Karte readers. Each of these methods replaces it with a new
    ''' DBCommonKarte and disconnects it on its return paths, so the field holds whatever the most
    ''' recent call created.
    ''' </summary>
    Private _dbKarte As DBCommonKarte
#End Region

#Region "    Structures"

    '=======================================================================
    '   NAME        :   Patient infomation
    '   DISCRIPTION :   Patient infomation
    '=======================================================================
    Public Structure PatientInfInfo
        Public PatientID As String 'PATIENT_ID
        ''' <summary>
        ''' IDKbn and DispKbn are written into ID_TYPE and PNAME_DISPLAY by UpdatePoctName as quoted
        ''' text; none of the readers here sets them.
        ''' </summary>
        Public IDKbn As Integer
        Public DispKbn As Integer
        ''' <summary>
        ''' Zone01 to Zone08 come either from INF_MASTER's TZ_TIME columns as defaults or from a
        ''' patient's joined ZONE_01 to ZONE_08 columns, and UpdatePoctName sends them on as
        ''' MEAS_TIMEBLOCK1 to MEAS_TIMEBLOCK8.
        ''' </summary>
        Public Zone01 As String 'TZ_TIME1_0
        Public Zone02 As String 'TZ_TIME2_0
        Public Zone03 As String 'TZ_TIME1_1
        Public Zone04 As String 'TZ_TIME2_1
        Public Zone05 As String 'TZ_TIME1_2
        Public Zone06 As String 'TZ_TIME2_2
        ''' <summary>
        ''' Zone07 and Zone08 read TZ_TIME1_3 and TZ_TIME1_4 from the master row; the master read
        ''' uses no TZ_TIME2 column for these two slots.
        ''' </summary>
        Public Zone07 As String 'TZ_TIME1_3 
        Public Zone08 As String 'TZ_TIME1_4
        ''' <summary>
        ''' NormalMin and NormalMax fall back to 70 and 180 when the source column is DBNull, and
        ''' are written unquoted as TARGET_LOWER_LIMIT and TARGET_UPPER_LIMIT.
        ''' </summary>
        Public NormalMin As Integer
        Public NormalMax As Integer
    End Structure

    '=======================================================================
    '   NAME        :   Patient infomation
    '   DISCRIPTION :   Patient infomation
    '=======================================================================

    Public Structure PatientInfo
        ''' <summary>
        ''' Each patient list reader builds one of these per result row and appends it to the
        ''' caller's ArrayList; UpdatePoctName and UpdateInfPatient cast the list items back to this
        ''' structure.
        ''' </summary>
        Public PatientID As String      'User ID
        Public PatientName As String    'User Name
        ''' <summary>
        ''' Every patient list reader fills PatientKana from the same name column as PatientName
        ''' (PATIENT_NM or KJNM), and UpdatePoctName writes it as PATIENT_KANA.
        ''' </summary>
        Public PatientKana As String    'User Kana
        Public ByotoCode As String      'Nurse room(Byoto Hyoji)
        ''' <summary>
        ''' GetSVPatientList does not set RoomNo, so in its results RoomNo stays Nothing.
        ''' </summary>
        Public RoomNo As String
        ''' <summary>
        ''' After a read this holds yy-MM-dd HH:mm when the source text was 14 characters long, the
        ''' raw text for any other length, and String.Empty for the EASCKJ_EATBKJ layout.
        ''' </summary>
        Public LastUpdDate As String    'Last update date
        'Added begin 2010/02/12
        Public PatientInfInfo As PatientInfInfo 'PATIENT_INF 
        'Added end 2010/02/12
    End Structure

    '=======================================================================
    '   NAME        :   User information
    '   DISCRIPTION :   User information
    '=======================================================================
    Public Structure UserInfo
        ''' <summary>
        ''' Filled by the user list readers and by GetKarteUserInfo; UpdatePoctName and
        ''' UpdateInfMeasUser cast ArrayList items back to this structure.
        ''' </summary>
        Public UserID As String         'User ID
        Public UserName As String       'User Name
        ''' <summary>
        ''' The list readers copy USER_NAME here, the same value as UserName; only GetKarteUserInfo
        ''' reads USER_KANANAME into this field.
        ''' </summary>
        Public UserKana As String       'User Kana
        ''' <summary>
        ''' UserType, UserStartDate, UserEndDate and UpdateDate are set only by GetKarteUserInfo;
        ''' the list readers leave them Nothing.
        ''' </summary>
        Public UserType As String       'User Type
        Public LastUpdDate As String    'Last update date
        Public UserStartDate As String  'Start Date
        Public UserEndDate As String    'End Date
        Public UpdateDate As String     'Update Date
    End Structure

#End Region

#Region "    Prpperties"

    '=======================================================================
    '   NAME        :   Property Message(RW)
    '   DISCRIPTION :   Error detail message
    '=======================================================================
    Public Property Message() As String
        Get
            ' Callers read this after a non-zero return to get the reason. Some methods assign
            ' mMessage and others this property, and both write the same field.
            Return mMessage
        End Get
        Set(ByVal Value As String)
            mMessage = Value
        End Set
    End Property

#End Region

#Region "    Methods"

    ''' <summary>
    '''   Doubling single quotes of a value written into a SQL literal
    ''' </summary>
    ''' <param name="value">Value</param>
    ''' <returns>Escaped value</returns>
    Private Function EscapeSql(ByVal value As String) As String
        ' Nothing passes through unchanged, and once concatenated into SQL text it reads as empty,
        ' because the & operator treats Nothing as an empty string.
        If value Is Nothing Then
            Return value
        End If
        ' Doubling quotes keeps the value inside its literal, so AB'C becomes AB''C. The
        ' characters % and _ are not altered, so inside a LIKE pattern they still act as
        ' wildcards.
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    '''   Checking that a value consists of decimal digits only
    ''' </summary>
    ''' <param name="value">Value</param>
    ''' <returns>True if the value is not empty and has only digits 0-9</returns>
    Private Function IsDigitsOnly(ByVal value As String) As Boolean
        ' Nothing and empty text give False, so SetKartePatientData rejects an empty ID before it
        ' builds its unquoted numeric comparison.
        If String.IsNullOrEmpty(value) Then
            Return False
        End If
        ' Only ASCII 0 to 9 pass the Char range test: 0123 gives True, while 12A, -5 and
        ' full-width digits give False.
        For Each c As Char In value
            If c < "0"c OrElse c > "9"c Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    '''   Obtaining a right renewing the POCT patient information
    ''' </summary>
    ''' <param name="strTermID">Instrument ID</param>
    ''' <param name="rightsF">Update Right  true:present false:absent</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetDBUpdateRights(ByVal strTermID As String, ByRef rightsF As Boolean) As Integer
        ' Works as a try-lock on POCT_LIST_UPDATE: the UPDATE writes this terminal into any row
        ' whose UPDATE_TERM_ID is empty or NULL, and the count that follows tells whether this
        ' terminal now holds the right.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String

        Try
            ' Connect a database
            db.Connect()
            ' Renewal of POCT database update information (time out is forcibly cleared when the time out error occurs)

            sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
            ' If another terminal already holds the row, the WHERE matches nothing and that holder
            ' is kept. If this terminal holds it already, the count still finds it, so a repeated
            ' call returns True.
            sqlWhere &= " UPDATE_TERM_ID   = '" & EscapeSql(strTermID) & "', "
            ' The stamp is written as 14 digits in yyyyMMddHHmmss form, which is the length
            ' CheckDBUpdateTimeout tests for before it parses.
            sqlWhere &= " UPDATE_TIMESTAMP = '" & Now.ToString("yyyyMMddHHmmss") & "' "
            sqlWhere &= " WHERE UPDATE_TERM_ID = '' OR UPDATE_TERM_ID IS NULL "

            ' The claim must run before the count so that the count sees its result. A table with
            ' no rows gives nothing to claim, and rightsF then becomes False.
            db.ExecuteSQL(sqlWhere)
            ' Inquire a right renewing the POCT patient information 
            sqlWhere = "SELECT COUNT(*) AS REC_NUM FROM POCT_LIST_UPDATE "
            sqlWhere &= " WHERE UPDATE_TERM_ID = '" & EscapeSql(strTermID) & "' "
            dt = db.GetDataTable(sqlWhere)
            ' COUNT(*) without GROUP BY returns exactly one row, so Rows(0) is present; a non-zero
            ' count of rows owned by strTermID means the right is held.
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                rightsF = False
            Else
                rightsF = True
                OutputLog(CLASS_NAME, "GetDBUpdateRights", MyLogInfo.LOG_INFO_3, "Synchronous patient information DB update right is obtained!!")
            End If
            ' Dispose a database
            db.Disconnect()
            ' rightsF is assigned only on this path, so after a -1 return it keeps whatever value
            ' the caller passed in.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            ' The exception message goes only to the log. Message gets the same connection text
            ' whether the connect, the UPDATE or the SELECT failed, and the Disconnect error, if
            ' any, is swallowed so that the original error is the one logged.
            OutputLog(CLASS_NAME, "GetDBUpdateRights", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining a right renewing the POCT staff information
    ''' </summary>
    ''' <param name="strTermID">Instrument ID</param>
    ''' <param name="rightsF">Update Right  true:present false:absent</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetDBUpdateRightsUser(ByVal strTermID As String, ByRef rightsF As Boolean) As Integer
        ' Uses the same claim-then-count scheme as GetDBUpdateRights, but on the _USER columns of
        ' POCT_LIST_UPDATE, so the patient right and the HCP right are held independently and one
        ' terminal may hold either or both.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String

        Try
            ' Connect a database
            db.Connect()
            ' Renewal of POCT Staff database update information (time out is forcibly cleared when the time out error occurs)

            sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
            sqlWhere &= " UPDATE_TERM_ID_USER        = '" & EscapeSql(strTermID) & "', "
            sqlWhere &= " UPDATE_TIMESTAMP_USER      = '" & Now.ToString("yyyyMMddHHmmss") & "' "
            ' Only an empty or NULL UPDATE_TERM_ID_USER counts as free; a stale holder stays in
            ' place until CheckDBUpdateTimeoutUser clears it.
            sqlWhere &= " WHERE UPDATE_TERM_ID_USER  = '' OR UPDATE_TERM_ID_USER IS NULL "
            db.ExecuteSQL(sqlWhere)
            ' Inquire a right renewing the POCT staff information 
            sqlWhere = "SELECT COUNT(*) AS REC_NUM FROM POCT_LIST_UPDATE "
            sqlWhere &= " WHERE UPDATE_TERM_ID_USER = '" & EscapeSql(strTermID) & "' "
            ' Counts rows whose _USER holder is strTermID; COUNT returns a single row, so Rows(0)
            ' is safe.
            dt = db.GetDataTable(sqlWhere)
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                rightsF = False
            Else
                rightsF = True
                OutputLog(CLASS_NAME, "GetDBUpdateRightsUser", MyLogInfo.LOG_INFO_3, "Obtain synchronous HCP information DB update right!!")
            End If
            ' Dispose a database
            db.Disconnect()
            ' rightsF stays untouched on the failure path, so callers must check for a 0 return
            ' before reading it.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetDBUpdateRightsUser", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Release of a right renewing the POCT patient information
    ''' </summary>
    ''' <param name="strTermID">Instrument ID</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function InitDBUpdateRights(ByVal strTermID As String) As Integer
        ' Releases only rows held by strTermID, so a release from a terminal that does not hold
        ' the right changes nothing and still returns 0.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String

        Try
            ' Connect a database
            db.Connect()

            ' Renewal of POCT patient database update information
            sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
            ' Writing empty text rather than NULL is enough, because the claim query treats both
            ' as free.
            sqlWhere &= " UPDATE_TERM_ID   = '', "
            sqlWhere &= " UPDATE_TIMESTAMP = '' "
            sqlWhere &= " WHERE UPDATE_TERM_ID = '" & EscapeSql(strTermID) & "' "

            db.ExecuteSQL(sqlWhere)

            ' The line is logged even when no row matched, so it does not prove that a right was
            ' held.
            OutputLog(CLASS_NAME, "InitDBUpdateRights", MyLogInfo.LOG_INFO_3, "Release of synchronous patient information DB update right...")

            ' Dispose a database
            db.Disconnect()

            ' The call succeeds without checking how many rows changed; a failed connect or UPDATE
            ' is the only route to -1.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "InitDBUpdateRights", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Release of a right renewing the POCT staff information
    ''' </summary>
    ''' <param name="strTermID">Instrument ID</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function InitDBUpdateRightsUser(ByVal strTermID As String) As Integer
        ' Releases the HCP right held by strTermID and leaves the patient columns as they are.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String

        Try
            ' Connect a database
            db.Connect()

            ' Renewal of POCT Staff database update information
            sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
            ' Empty text marks the HCP right free for the next GetDBUpdateRightsUser claim.
            sqlWhere &= " UPDATE_TERM_ID_USER       = '', "
            sqlWhere &= " UPDATE_TIMESTAMP_USER     = '' "
            sqlWhere &= " WHERE UPDATE_TERM_ID_USER = '" & EscapeSql(strTermID) & "' "

            db.ExecuteSQL(sqlWhere)

            ' As with the patient release, this is logged whether or not any row was affected.
            OutputLog(CLASS_NAME, "InitDBUpdateRightsUser", MyLogInfo.LOG_INFO_3, "Release of synchronous HCP information DB update right...")

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "InitDBUpdateRightsUser", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking a timeout ob the database update right renewing the POCT patient information 
    ''' </summary>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function CheckDBUpdateTimeout() As Integer
        ' Clears a stale patient-list claim: it reads the held row's timestamp and, when the claim
        ' is more than ten minutes old or its stamp cannot be read, empties both columns so
        ' GetDBUpdateRights can claim again.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String
        Dim dtmUpdDate As Date
        Dim bTimeoutF As Boolean

        bTimeoutF = False

        Try
            ' Connect a database
            db.Connect()


            ' Obtaining a date when database updating was started  
            sqlWhere = "SELECT UPDATE_TIMESTAMP "
            sqlWhere &= " FROM POCT_LIST_UPDATE "
            ' Only held rows are read; when there are none, bTimeoutF stays False and nothing is
            ' written.
            sqlWhere &= " WHERE NOT UPDATE_TERM_ID = '' AND UPDATE_TERM_ID IS NOT NULL "
            dt = db.GetDataTable(sqlWhere)
            If (dt.Rows.Count = 0) Then
                bTimeoutF = False
            Else
                Dim strUpdDt As String
                ' Only the first held row decides the outcome. Appending "" leaves a String even
                ' if the conversion gave Nothing, so the Length test below is safe.
                strUpdDt = Text.NullConvert(dt.Rows(0).Item("UPDATE_TIMESTAMP")) & ""
                ' Inspection of timeout  
                If (strUpdDt.Length = 14) Then
                    Try
                        ' Any failure to parse the text built by MyCommon.GetDateByDigit14 is
                        ' treated as a timeout as well, not as an error of the whole method.
                        dtmUpdDate = Date.Parse(MyCommon.GetDateByDigit14(strUpdDt))
                        ' The claim must be strictly more than 10 minutes old by DateDiff: a claim
                        ' 11 minutes old is cleared, while one 5 minutes old is left to its
                        ' holder.
                        If (DateDiff(DateInterval.Minute, dtmUpdDate, Now) > 10) Then
                            bTimeoutF = True
                        Else
                            bTimeoutF = False
                        End If
                    Catch ex As Exception
                        bTimeoutF = True
                    End Try
                Else
                    bTimeoutF = True
                End If
            End If
            If (bTimeoutF = True) Then
                ' Clearing timeout renewal
                sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
                sqlWhere &= " UPDATE_TERM_ID   = '', "
                sqlWhere &= " UPDATE_TIMESTAMP = '' "
                ' The UPDATE has no WHERE clause, so every row of POCT_LIST_UPDATE loses its
                ' patient claim, not only the row that was examined.
                db.ExecuteSQL(sqlWhere)
                OutputLog(CLASS_NAME, "CheckDBUpdateTimeout", MyLogInfo.LOG_INFO_2, _
                                        "Release of synchronous patient information DB update right (timeout)...")
            End If

            ' Dispose a database
            db.Disconnect()

            ' Returns 0 whether or not a claim was cleared; only the warning-level log records
            ' that a release happened.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "CheckDBUpdateTimeout", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking a timeout ob the database update right renewing the POCT Staff information 
    ''' </summary>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2013/01/25
    ''' </remarks>
    Public Function CheckDBUpdateTimeoutUser() As Integer
        ' The HCP counterpart of CheckDBUpdateTimeout, reading and clearing only the _USER
        ' columns, so a stale HCP claim never disturbs a live patient claim.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String
        Dim dtmUpdDate As Date
        Dim bTimeoutF As Boolean

        bTimeoutF = False

        Try
            ' Connect a database
            db.Connect()


            ' Obtaining a date when database updating was started  
            sqlWhere = "SELECT UPDATE_TIMESTAMP_USER "
            sqlWhere &= " FROM POCT_LIST_UPDATE "
            ' Rows without an HCP holder are skipped; with no held row, nothing is cleared.
            sqlWhere &= " WHERE NOT UPDATE_TERM_ID_USER = '' AND UPDATE_TERM_ID_USER IS NOT NULL "
            dt = db.GetDataTable(sqlWhere)
            If (dt.Rows.Count = 0) Then
                bTimeoutF = False
            Else
                Dim strUpdDt As String
                ' As in the patient check, only the first held row's stamp is tested, and Nothing
                ' is turned into empty text.
                strUpdDt = Text.NullConvert(dt.Rows(0).Item("UPDATE_TIMESTAMP_USER")) & ""
                ' Inspection of timeout
                If (strUpdDt.Length = 14) Then
                    Try
                        dtmUpdDate = Date.Parse(MyCommon.GetDateByDigit14(strUpdDt))
                        ' The same rule applies: more than 10 minutes, an unparseable stamp or a
                        ' length other than 14 leads to the clear below.
                        If (DateDiff(DateInterval.Minute, dtmUpdDate, Now) > 10) Then
                            bTimeoutF = True
                        Else
                            bTimeoutF = False
                        End If
                    Catch ex As Exception
                        bTimeoutF = True
                    End Try
                Else
                    bTimeoutF = True
                End If
            End If
            If (bTimeoutF = True) Then
                ' Clearing timeout renewal
                sqlWhere = "UPDATE POCT_LIST_UPDATE SET "
                sqlWhere &= " UPDATE_TERM_ID_USER   = '', "
                sqlWhere &= " UPDATE_TIMESTAMP_USER = '' "
                ' Clears the _USER columns on every row, because the UPDATE has no WHERE clause.
                db.ExecuteSQL(sqlWhere)
                OutputLog(CLASS_NAME, "CheckDBUpdateTimeoutUser", MyLogInfo.LOG_INFO_2, _
                                        "Release of synchronous HCP information DB update right (timeout) ...")
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "CheckDBUpdateTimeoutUser", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking if optional functions of the medical record linkage are used
    ''' </summary>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2011/07/13
    ''' </remarks>
    Public Function CheckKarteOption(ByRef bCheckFlg As Boolean) As Integer
        ' bCheckFlg becomes True only when INF_MASTER's first row has PATIENT_INFO_LINK equal to 1
        ' and this machine's INF_KARTE_OPTION record has KarteOption equal to 1; an empty
        ' INF_MASTER or a missing option record gives False.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String

        Try
            ' Connect a database
            db.Connect()

            sqlWhere = "SELECT PATIENT_INFO_LINK FROM INF_MASTER "
            dt = db.GetDataTable(sqlWhere)
            ' An INF_MASTER with no rows is not an error; the option is simply treated as off.
            If (dt.Rows.Count = 0) Then
                bCheckFlg = False
            Else
                ' The test is exact text equality with "1"; any other value, including an empty
                ' one, turns the option off.
                If NullConvert(dt.Rows(0).Item("PATIENT_INFO_LINK") & "").Equals("1") Then
                    bCheckFlg = False
                    ' GetInfkarteOptionRec opens its own DBCommon connection while db is still
                    ' open here. When it returns Nothing it also writes Message, even though this
                    ' method then still returns 0.
                    Dim infkarteOptionData As DataInfKarteOptionDao.InfkarteOption = GetInfkarteOptionRec()
                    If Not infkarteOptionData Is Nothing Then
                        If infkarteOptionData.KarteOption = "1" Then
                            bCheckFlg = True
                        End If
                    End If
                Else
                    bCheckFlg = False
                End If
            End If

            ' Dispose a database
            db.Disconnect()

            ' bCheckFlg is set on every normal path, so a 0 return always gives the caller a
            ' defined flag.
            Return ExitCodeNormal

        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "CheckKarteOption", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the patient information list from the patient ID on the medical record linkage
    ''' </summary>
    ''' <param name="nSearchKbn">Search kikkba  1:ID 2:Kana 3:Word۰Byoto۰</param>
    ''' <param name="strKeyList"></param>
    ''' <param name="aryPatientList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetKartePatientList(ByVal nSearchKbn As Integer, ByVal strKeyList() As String, _
                                   ByRef aryPatientList As ArrayList) As Integer

        ' Reads patients from the linkage database: it picks column names by table layout, builds
        ' a WHERE clause from nSearchKbn and strKeyList, counts the matches, rejects more than
        ' 5000 or none with return 2, and then appends one PatientInfo per row to aryPatientList.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String = ""
        Dim sqlSELECT As String
        Dim strEDKey As String = ""
        Dim nCnt As Integer
        Dim strIDName As String = ""
        Dim strKanaName As String = ""
        Dim strByotoName As String = ""
        Dim strKnjDbPath As String = ""
        Dim strKnjTblName As String = ""
        Dim bKanjaPatientFlg As Boolean = False
        Dim infKarteOptionData As DataInfKarteOptionDao.InfkarteOption

        strEDKey = ""
        bKanjaPatientFlg = False
        ' These are the default column names of the linkage patient table; the EASCKJ_EATBKJ
        ' layout swaps in KJID, KJNM and KJBYTCD below.
        strIDName = "PATIENT_ID"
        strKanaName = "PATIENT_NM"
        strByotoName = "BYOTO_CODE"

        infKarteOptionData = GetInfkarteOptionRec()
        ' Without an option record there is nothing to connect with, so -1 is returned before any
        ' query; Message has already been set by GetInfkarteOptionRec.
        If infKarteOptionData Is Nothing Then
            Return ExitCodeAbnormal
        End If
        strKnjDbPath = infKarteOptionData.KnjDbPath
        strKnjTblName = infKarteOptionData.KnjTblName
        ' The layout is chosen by an exact match on the table name. Any other name is read as
        ' having PATIENT_ID, PATIENT_NM, BYOTO_CODE, ROOM_NO and LAST_ACCESS_DATETIME.
        If strKnjTblName = "EASCKJ_EATBKJ" Then
            bKanjaPatientFlg = True
            strIDName = "KJID"
            strKanaName = "KJNM"
            strByotoName = "KJBYTCD"
        End If

        Try

            ' Konkatenieren keys
            If nSearchKbn <> SEARCH_NON Then
                ' Konkatenieren keys
                For nCnt = 0 To strKeyList.Length - 1
                    ' Joins the keys into a quoted, comma-separated list for the IN form, passing
                    ' each key through EscapeSql, so the keys A1 and B'2 give 'A1','B''2'.
                    If strEDKey.Equals("") Then
                        If Not (strKeyList(nCnt).Equals(SEARCH_ID) Or strKeyList(nCnt).Equals(SEARCH_NAME) Or strKeyList(nCnt).Equals(SEARCH_BYOTO)) Then

                            strEDKey = "'" & EscapeSql(strKeyList(nCnt)) & "'"
                        End If
                    Else
                        strEDKey = strEDKey & ",'" & EscapeSql(strKeyList(nCnt)) & "'"
                    End If
                Next nCnt

                ' A search division needs at least one key: a single key uses LIKE, several use
                ' the list above, and an empty array produces an empty IN list that ends in the -1
                ' path.
                If nSearchKbn = SEARCH_ID Then
                    ' Searchkikkba is ID
                    If strKeyList.Length = 1 Then
                        ' A single ID key is a prefix match, so the key 12 finds 12, 120 and 1234.
                        sqlWhere = " WHERE " & strIDName & " LIKE '" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE " & strIDName & " IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_NAME Then
                    ' Searchkikkba is Kana
                    If strKeyList.Length = 1 Then
                        ' A single name key matches anywhere in the name column.
                        sqlWhere = " WHERE " & strKanaName & " LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE " & strKanaName & " IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_BYOTO Then
                    ' Searchkikkba is Byoto
                    If Not bKanjaPatientFlg Then
                        If strKeyList.Length = 1 Then
                            sqlWhere = " WHERE " & strByotoName & " LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                        Else
                            sqlWhere = " WHERE " & strByotoName & " IN (" & strEDKey & ")"
                        End If
                    End If
                End If
            End If

            ' A new connection object is created on each call, so the catch block below
            ' disconnects the one made here, provided the failure came after this line.
            _dbKarte = New DBCommonKarte

            ' Connectable via a database
            _dbKarte.Connect(infKarteOptionData)

            ' Obtaining a total number of the searched patient ID
            sqlSELECT = "SELECT COUNT(" & strIDName & ") AS REC_NUM FROM " & strKnjTblName
            sqlSELECT = sqlSELECT & sqlWhere
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            ' Obtaining the patient's number to search
            Dim dRecNum As Double
            ' Counting first keeps the row read bounded: 5001 matches return 2 with the count in
            ' Message and no rows read, while exactly 5000 are still read.
            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            If dRecNum > 5000 Then
                ' If recordset is 5,000 or beyond, Error processing
                _dbKarte.Disconnect()
                mMessage = ("Test results exceed 5000 (" & dRecNum & ").") & vbCrLf & "Specify the search key again."
                ' The same value 2 is returned for both too many and none, so callers can tell the
                ' two apart only by Message.
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                _dbKarte.Disconnect()
                mMessage = "Patient to search is not registered. "
                Return 2
            End If

            ' Obtaining data of searched PatientiD
            sqlSELECT = "SELECT * FROM " & strKnjTblName
            sqlSELECT = sqlSELECT & sqlWhere
            ' EASCKJ_EATBKJ rows are sorted by their ID converted with CDBL, so 9 comes before 10;
            ' other layouts list the most recently accessed patient first.
            If bKanjaPatientFlg Then
                sqlSELECT = sqlSELECT & " ORDER BY CDBL(" & strIDName & ")"
            Else
                sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            End If
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            Dim sPatInfo As PatientInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sPatInfo = New PatientInfo
                    sPatInfo.PatientID = NullConvert(dt.Rows(nCnt).Item(strIDName)) & ""
                    sPatInfo.PatientKana = NullConvert(dt.Rows(nCnt).Item(strKanaName)) & ""
                    'Added begin 2010/02/12
                    sPatInfo.ByotoCode = NullConvert(dt.Rows(nCnt).Item(strByotoName)) & ""
                    'Added end 2010/02/12
                    If bKanjaPatientFlg Then
                        sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("KJNM")) & ""
                        sPatInfo.LastUpdDate = String.Empty
                        sPatInfo.RoomNo = NullConvert(dt.Rows(nCnt).Item("ROOM")) & ""
                    Else
                        sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                        sPatInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                        sPatInfo.RoomNo = NullConvert(dt.Rows(nCnt).Item("ROOM_NO")) & ""
                        ' Date conversion to update
                        If (sPatInfo.LastUpdDate.Length = 14) Then
                            sPatInfo.LastUpdDate = sPatInfo.LastUpdDate.Substring(2, 2) & "-" & sPatInfo.LastUpdDate.Substring(4, 2) & "-" & _
                                sPatInfo.LastUpdDate.Substring(6, 2) & " " & sPatInfo.LastUpdDate.Substring(8, 2) & ":" & _
                                sPatInfo.LastUpdDate.Substring(10, 2)
                        End If
                    End If
                    ' Rows are appended to what the list already holds, so the caller must pass a
                    ' created list and clear it beforehand if only fresh results are wanted.
                    aryPatientList.Add(sPatInfo)
                Next nCnt

            End If

            ' Dispose a database
            _dbKarte.Disconnect()

            ' The connection is closed before returning, and aryPatientList now holds between 1
            ' and 5000 new entries.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                _dbKarte.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetKartePatientList", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the patient information list from the search keys
    ''' </summary>
    ''' <param name="Byoto">Byoto Code</param>
    ''' <param name="PatientId">Patient ID</param>
    ''' <param name="PatientKana">Patient Kana</param>
    ''' <param name="RoomNo">Room No.</param>
    ''' <param name="isAllPatient">Whether to search all patient or not</param>
    ''' <param name="BelongingByoto">Patient Belonging Byoto Code</param>
    ''' <param name="aryPatientList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' </remarks>
    Public Function GetKartePatientListbySearch(ByVal Byoto As String, _
                           ByVal PatientId As String, _
                           ByVal PatientKana As String, _
                           ByVal RoomNo As String, _
                           ByVal isAllPatient As Boolean, _
                           ByVal BelongingByoto As String, _
                           ByRef aryPatientList As ArrayList) As Integer

        ' Searches the linkage patient table with up to four prefix filters joined by AND. Unless
        ' isAllPatient is True, it also restricts the result to patients of the belonging byoto,
        ' or with -1 to patients of no registered byoto, using keywords read first from the local
        ' INF_POCT_BYOTO.
        Dim db As New DBCommon()
        Dim db2 As New DBCommonKarte()
        Dim dt As New DataTable
        Dim sqlWhere As String
        Dim sqlSELECT As String
        Dim nCnt As Integer
        Dim strIDName As String = ""
        Dim strKanaName As String = ""
        Dim strByotoName As String = ""
        Dim strRoomNoName As String = ""
        Dim strKnjDbPath As String = ""
        Dim strKnjTblName As String = ""
        Dim bKanjaPatientFlg As Boolean = False
        Dim infKarteOptionData As DataInfKarteOptionDao.InfkarteOption

        sqlWhere = ""
        bKanjaPatientFlg = False
        strIDName = "PATIENT_ID"
        strKanaName = "PATIENT_NM"
        strByotoName = "BYOTO_CODE"
        strRoomNoName = "ROOM_NO"

        ' As in GetKartePatientList, a missing option record ends the call with -1 before any
        ' database work.
        infKarteOptionData = GetInfkarteOptionRec()
        If infKarteOptionData Is Nothing Then
            Return ExitCodeAbnormal
        End If
        strKnjDbPath = infKarteOptionData.KnjDbPath
        strKnjTblName = infKarteOptionData.KnjTblName
        ' The EASCKJ_EATBKJ layout also renames the room column to ROOM, so the room filter and
        ' the read below use the right name.
        If strKnjTblName = "EASCKJ_EATBKJ" Then
            bKanjaPatientFlg = True
            strIDName = "KJID"
            strKanaName = "KJNM"
            strByotoName = "KJBYTCD"
            strRoomNoName = "ROOM"
        End If

        ' Stays empty when isAllPatient is True; otherwise it collects the quoted keyword list of
        ' the belonging byoto or byotos.
        Dim strByotoICodes = String.Empty

        ' Added begin
        ' Get keyword of belonging Byoto and set to be condition of patient search
        If (Not isAllPatient) Then
            Try
                Dim aryByotoID As ArrayList = New ArrayList
                Dim aryKeyword1 As ArrayList = New ArrayList
                Dim aryKeyword2 As ArrayList = New ArrayList
                Dim aryKeyword3 As ArrayList = New ArrayList

                ' Connect a database
                db.Connect()
                ' BelongingByoto -1 reads the keywords of every INF_POCT_BYOTO row, which are used
                ' below to exclude patients of any registered byoto; any other value reads only
                ' that byoto's row.
                If BelongingByoto = "-1" Then
                    sqlSELECT = "SELECT KEY_WORD1, KEY_WORD2, KEY_WORD3 FROM INF_POCT_BYOTO "
                Else
                    sqlSELECT = "SELECT KEY_WORD1, KEY_WORD2, KEY_WORD3 FROM INF_POCT_BYOTO WHERE BYOTO_ID = '" & EscapeSql(BelongingByoto) & "'"
                End If

                ' This query runs against the local database, not the linkage one, so the keywords
                ' come from this system's byoto settings.
                dt = db.GetDataTable(sqlSELECT)
                If dt.Rows.Count > 0 Then
                    For nCnt = 0 To dt.Rows.Count - 1
                        aryKeyword1.Add(NullConvert(dt.Rows(nCnt).Item("KEY_WORD1")))
                        aryKeyword2.Add(NullConvert(dt.Rows(nCnt).Item("KEY_WORD2")))
                        aryKeyword3.Add(NullConvert(dt.Rows(nCnt).Item("KEY_WORD3")))
                    Next nCnt
                End If

                ' Dispose a database
                db.Disconnect()

                ' Keywords are gathered column by column and blank ones are skipped: rows (A,
                ' blank, B) and (C, D, blank) give 'A' , 'C' , 'D' , 'B'.
                For nCnt = 0 To aryKeyword1.Count - 1
                    If Trim(aryKeyword1(nCnt)) = String.Empty Then
                        Continue For
                    End If

                    If strByotoICodes = String.Empty Then
                        strByotoICodes &= "'" & aryKeyword1(nCnt) & "'"
                    Else
                        strByotoICodes &= " , " & "'" & aryKeyword1(nCnt) & "'"
                    End If

                Next nCnt

                ' The second keyword column is appended after all first-column values, so the list
                ' order follows the columns rather than the rows.
                For nCnt = 0 To aryKeyword2.Count - 1
                    If Trim(aryKeyword2(nCnt)) = String.Empty Then
                        Continue For
                    End If

                    If strByotoICodes = String.Empty Then
                        strByotoICodes &= "'" & aryKeyword2(nCnt) & "'"
                    Else
                        strByotoICodes &= " , " & "'" & aryKeyword2(nCnt) & "'"
                    End If

                Next nCnt

                ' The third column is appended last; duplicate keywords are kept, which does not
                ' change the result of an IN test.
                For nCnt = 0 To aryKeyword3.Count - 1
                    If Trim(aryKeyword3(nCnt)) = String.Empty Then
                        Continue For
                    End If

                    If strByotoICodes = String.Empty Then
                        strByotoICodes &= "'" & aryKeyword3(nCnt) & "'"
                    Else
                        strByotoICodes &= " , " & "'" & aryKeyword3(nCnt) & "'"
                    End If

                Next nCnt


            Catch ex As Exception
                Try
                    ' Dispose a database
                    db.Disconnect()

                Catch exc As Exception
                End Try
                OutputLog(CLASS_NAME, "GetKartePatientListbySearch", MyLogInfo.LOG_ERROR_1, ex.Message)
                mMessage = "Unable to connect database. Check database and network."
                ' A failure while reading keywords ends the search with -1 before the linkage
                ' database is touched.
                Return ExitCodeAbnormal
            End Try

        End If
        'Add end
        ' Added begin
        Try
            ' Each non-empty key adds a prefix LIKE joined with AND. In Visual Basic, Nothing
            ' compares equal to String.Empty, so a key passed as Nothing adds no condition.
            If PatientId <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " " & strIDName & " LIKE '" & EscapeSql(PatientId) & "%' "
            End If

            If PatientKana <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                ' Unlike GetKartePatientList, the name search here is a prefix match, so the key
                ' Ka finds Kato but not Okada.
                sqlWhere &= " " & strKanaName & " LIKE '" & EscapeSql(PatientKana) & "%' "
            End If

            If Byoto <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " " & strByotoName & " LIKE '" & EscapeSql(Byoto) & "%' "
            End If

            If RoomNo <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " " & strRoomNoName & " LIKE '" & EscapeSql(RoomNo) & "%' "
            End If

            If strByotoICodes = String.Empty Then
                ' NULL keeps the IN ( ... ) list valid when no keyword was found. x IN (NULL) is
                ' never true, so the IN form then matches no patient, and the NOT IN form excludes
                ' no one.
                strByotoICodes = "NULL"
            End If

            If (Not isAllPatient) Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If

                ' -1 keeps patients whose byoto code is not any registered keyword. Patients with
                ' an empty byoto code stay included, because the subquery skips them.
                If BelongingByoto = "-1" Then
                    sqlWhere &= " " & strIDName & " NOT IN ("
                    sqlWhere &= " SELECT"
                    sqlWhere &= "   " & strIDName
                    sqlWhere &= " FROM"
                    sqlWhere &= "   " & strKnjTblName
                    sqlWhere &= " WHERE"
                    sqlWhere &= "   " & strByotoName & " IN ( " & strByotoICodes & " )"
                    sqlWhere &= "   AND " & strByotoName & " <> ''"
                    sqlWhere &= "   )"
                Else
                    ' For a real byoto, only patients whose byoto code is one of that byoto's
                    ' keywords remain.
                    sqlWhere &= " " & strIDName & " IN ("
                    sqlWhere &= " SELECT"
                    sqlWhere &= "   " & strIDName
                    sqlWhere &= " FROM"
                    sqlWhere &= "   " & strKnjTblName
                    sqlWhere &= " WHERE"
                    sqlWhere &= "   " & strByotoName & " IN ( " & strByotoICodes & " )"
                    sqlWhere &= " )"
                End If
            End If

            ' The connection is made only after the whole WHERE clause is built, so a failure
            ' above costs no linkage connection.
            _dbKarte = New DBCommonKarte

            ' Connectable via a database
            _dbKarte.Connect(infKarteOptionData)

            ' Obtaining a total number of the searched patient ID
            sqlSELECT = "SELECT COUNT(" & strIDName & ") AS REC_NUM FROM " & strKnjTblName
            sqlSELECT = sqlSELECT & sqlWhere
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            ' Obtaining the patient's number to search
            Dim dRecNum As Double

            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            ' The same limits apply as in GetKartePatientList: more than 5000 or zero matches
            ' return 2 with Message set and no rows read.
            If dRecNum > 5000 Then
                ' If recordset is 5,000 or beyond, Error processing
                _dbKarte.Disconnect()
                mMessage = "Test results exceed 5000 (" & CStr(dRecNum) & ")" & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                _dbKarte.Disconnect()
                mMessage = "Patient to search is not registered. "
                Return 2
            End If

            ' Obtaining data of searched PatientiD
            sqlSELECT = "SELECT * FROM " & strKnjTblName
            sqlSELECT = sqlSELECT & sqlWhere
            If bKanjaPatientFlg Then
                ' Sort order follows the layout: by numeric ID for EASCKJ_EATBKJ, otherwise by the
                ' most recent access first.
                sqlSELECT = sqlSELECT & " ORDER BY CDBL(" & strIDName & ")"
            Else
                sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            End If
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            Dim sPatInfo As PatientInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sPatInfo = New PatientInfo
                    sPatInfo.PatientID = NullConvert(dt.Rows(nCnt).Item(strIDName)) & ""
                    sPatInfo.PatientKana = NullConvert(dt.Rows(nCnt).Item(strKanaName)) & ""
                    'Added begin 2010/02/12
                    sPatInfo.ByotoCode = NullConvert(dt.Rows(nCnt).Item(strByotoName)) & ""
                    'Added end 2010/02/12
                    sPatInfo.RoomNo = NullConvert(dt.Rows(nCnt).Item(strRoomNoName)) & ""
                    ' RoomNo was read through strRoomNoName just above, so both layouts fill it;
                    ' only the name and date fields still depend on the layout.
                    If bKanjaPatientFlg Then
                        sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("KJNM")) & ""
                        sPatInfo.LastUpdDate = String.Empty
                    Else
                        sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                        sPatInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                        ' Date conversion to update
                        If (sPatInfo.LastUpdDate.Length = 14) Then
                            ' The same 14-character reformat as in GetKartePatientList, so
                            ' 12345678901234 becomes 34-56-78 90:12.
                            sPatInfo.LastUpdDate = sPatInfo.LastUpdDate.Substring(2, 2) & "-" & sPatInfo.LastUpdDate.Substring(4, 2) & "-" & _
                                sPatInfo.LastUpdDate.Substring(6, 2) & " " & sPatInfo.LastUpdDate.Substring(8, 2) & ":" & _
                                sPatInfo.LastUpdDate.Substring(10, 2)
                        End If
                    End If
                    aryPatientList.Add(sPatInfo)
                Next nCnt

            End If

            ' Dispose a database
            _dbKarte.Disconnect()

            ' Results are appended to aryPatientList, so earlier content is kept.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                _dbKarte.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetKartePatientListbySearch", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try

    End Function

    ''' <summary>
    '''   Obtaining the patient information list from the patient ID on the Strage Private Application
    ''' </summary>
    ''' <param name="nSearchKbn">Search kikkba  1:ID 2:Kana 3:Word۰Byoto۰</param>
    ''' <param name="strKeyList"></param>
    ''' <param name="aryPatientList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetSVPatientList(ByVal nSearchKbn As Integer, ByVal strKeyList() As String, _
                                   ByRef aryPatientList As ArrayList) As Integer

        ' Local-database counterpart of GetKartePatientList on INF_PATIENT, with a limit of 1000
        ' instead of 5000 and no switch of table layout.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String = ""
        Dim sqlSELECT As String
        Dim strEDKey As String = ""
        Dim nCnt As Integer

        strEDKey = ""
        Try
            ' Konkatenieren keys
            If nSearchKbn <> SEARCH_NON Then
                ' Konkatenieren keys
                For nCnt = 0 To strKeyList.Length - 1
                    ' Builds the IN list exactly as the linkage version does, with each key quoted
                    ' and escaped.
                    If strEDKey.Equals("") Then
                        If Not (strKeyList(nCnt).Equals(SEARCH_ID) Or strKeyList(nCnt).Equals(SEARCH_NAME) Or strKeyList(nCnt).Equals(SEARCH_BYOTO)) Then

                            strEDKey = "'" & EscapeSql(strKeyList(nCnt)) & "'"
                        End If
                    Else
                        strEDKey = strEDKey & ",'" & EscapeSql(strKeyList(nCnt)) & "'"
                    End If
                Next nCnt

                If nSearchKbn = SEARCH_ID Then
                    ' Searchkikkba is ID
                    If strKeyList.Length = 1 Then
                        ' Here a single ID key matches anywhere in the ID, whereas the linkage
                        ' version matches only a prefix.
                        sqlWhere = " WHERE PATIENT_ID LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE PATIENT_ID IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_NAME Then
                    ' Searchkikkba is Kana
                    If strKeyList.Length = 1 Then
                        sqlWhere = " WHERE PATIENT_NM LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE PATIENT_NM IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_BYOTO Then
                    ' Searchkikkba is Byoto
                    If strKeyList.Length = 1 Then
                        ' A byoto search is always filtered here, since INF_PATIENT has a single
                        ' layout with BYOTO_CODE.
                        sqlWhere = " WHERE BYOTO_CODE LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE BYOTO_CODE IN (" & strEDKey & ")"
                    End If
                End If
            End If

            ' Connect a database
            db.Connect()

            ' Obtaining a total number of the searched patient ID
            sqlSELECT = "SELECT COUNT(PATIENT_ID) AS REC_NUM FROM INF_PATIENT "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = db.GetDataTable(sqlSELECT)
            ' Obtaining the patient's number to search
            If dt.Rows(0).Item("REC_NUM") > 1000 Then
                ' If recordset is 1,000 or beyond, Error processing
                db.Disconnect()
                ' Raised for more than 1000 matches; exactly 1000 are still read. The count is
                ' compared directly, without NullConvertZero.
                mMessage = "Test results exceed 1000 (" & dt.Rows(0).Item("REC_NUM") & ")." & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dt.Rows(0).Item("REC_NUM") = 0 Then
                ' When recordset is zero, error processing
                db.Disconnect()
                mMessage = "Patient to search is not registered. "
                Return 2
            End If

            ' Obtaining data of searched PatientiD
            sqlSELECT = "SELECT * FROM INF_PATIENT "
            sqlSELECT = sqlSELECT & sqlWhere
            ' Newest access first, matching the non-EASCKJ_EATBKJ order of the linkage readers.
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = db.GetDataTable(sqlSELECT)

            Dim sPatInfo As PatientInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sPatInfo = New PatientInfo
                    sPatInfo.PatientID = NullConvert(dt.Rows(nCnt).Item("PATIENT_ID")) & ""
                    sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                    ' PatientKana takes PATIENT_NM, the same value as PatientName, because no
                    ' separate kana column is read.
                    sPatInfo.PatientKana = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                    'Added begin 2010/02/12
                    sPatInfo.ByotoCode = NullConvert(dt.Rows(nCnt).Item("BYOTO_CODE")) & ""
                    'Added end 2010/02/12
                    sPatInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Date conversion to update
                    If (sPatInfo.LastUpdDate.Length = 14) Then
                        ' Converts a 14-character stamp to yy-MM-dd HH:mm; RoomNo is not read in
                        ' this method.
                        sPatInfo.LastUpdDate = sPatInfo.LastUpdDate.Substring(2, 2) & "-" & sPatInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sPatInfo.LastUpdDate.Substring(6, 2) & " " & sPatInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sPatInfo.LastUpdDate.Substring(10, 2)
                    End If
                    aryPatientList.Add(sPatInfo)
                Next nCnt

            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetSVPatientList", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the patient information list from the search keys on the Strage Private Application
    ''' </summary>
    ''' <param name="Byoto">Byoto Code</param>
    ''' <param name="PatientId">Patient ID</param>
    ''' <param name="PatientKana">Patient Kana</param>
    ''' <param name="RoomNo">Room No.</param>
    ''' <param name="isAllPatient">Whether to search all patient or not</param>
    ''' <param name="BelongingByoto">Patient Belonging Byoto Code</param>
    ''' <param name="aryPatientList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' Update       2014/09/26
    ''' </remarks>
    Public Function GetSVPatientListbySearch(ByVal Byoto As String, _
                           ByVal PatientId As String, _
                           ByVal PatientKana As String, _
                           ByVal RoomNo As String, _
                           ByVal isAllPatient As Boolean, _
                           ByVal BelongingByoto As String, _
                           ByRef aryPatientList As ArrayList) As Integer

        ' Local-database counterpart of GetKartePatientListbySearch on INF_PATIENT, with a limit
        ' of 1000. The byoto restriction is written as a SQL subquery instead of being built from
        ' keywords collected in code.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String
        Dim sqlSELECT As String
        Dim nCnt As Integer

        sqlWhere = ""

        Try
            If PatientId <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                ' Each non-empty key adds a prefix LIKE, and the first condition opens the WHERE
                ' clause.
                sqlWhere &= " PATIENT_ID LIKE '" & EscapeSql(PatientId) & "%' "
            End If

            If PatientKana <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " PATIENT_NM LIKE '" & EscapeSql(PatientKana) & "%' "
            End If

            If Byoto <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " BYOTO_CODE LIKE '" & EscapeSql(Byoto) & "%' "
            End If

            If RoomNo <> String.Empty Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If
                sqlWhere &= " ROOM_NO LIKE '" & EscapeSql(RoomNo) & "%' "
            End If

            ' Unless every patient is wanted, one more AND condition restricts the result by byoto
            ' membership through INF_POCT_BYOTO.
            If (Not isAllPatient) Then
                If sqlWhere = String.Empty Then
                    sqlWhere &= " WHERE "
                Else
                    sqlWhere &= " AND "
                End If

                ' With -1, a patient is excluded when its byoto code is non-empty and equals any
                ' keyword of any INF_POCT_BYOTO row, so only patients of no registered byoto
                ' remain.
                If BelongingByoto = "-1" Then
                    sqlWhere &= " PATIENT_ID NOT IN ("
                    sqlWhere &= " SELECT"
                    sqlWhere &= "   PATIENT_ID "
                    sqlWhere &= " FROM"
                    sqlWhere &= "   INF_PATIENT"
                    sqlWhere &= "   , ( "
                    sqlWhere &= "     SELECT"
                    sqlWhere &= "       KEY_WORD1"
                    sqlWhere &= "       , KEY_WORD2"
                    sqlWhere &= "       , KEY_WORD3 "
                    sqlWhere &= "     FROM"
                    sqlWhere &= "       INF_POCT_BYOTO "
                    sqlWhere &= "   ) A "
                    sqlWhere &= " WHERE"
                    sqlWhere &= "   (BYOTO_CODE = A.KEY_WORD1 "
                    sqlWhere &= "   OR BYOTO_CODE = A.KEY_WORD2 "
                    sqlWhere &= "   OR BYOTO_CODE = A.KEY_WORD3)"
                    sqlWhere &= "   AND BYOTO_CODE <> ''"
                    sqlWhere &= "   )"
                Else
                    ' For one byoto, a patient qualifies when its code equals a non-empty
                    ' KEY_WORD1, KEY_WORD2 or KEY_WORD3 of that BYOTO_ID; if that BYOTO_ID has no
                    ' row, A is empty and no patient qualifies.
                    sqlWhere &= " PATIENT_ID IN ("
                    sqlWhere &= " SELECT"
                    sqlWhere &= "   PATIENT_ID "
                    sqlWhere &= " FROM"
                    sqlWhere &= "   INF_PATIENT"
                    sqlWhere &= "   , ( "
                    sqlWhere &= "     SELECT"
                    sqlWhere &= "       KEY_WORD1"
                    sqlWhere &= "       , KEY_WORD2"
                    sqlWhere &= "       , KEY_WORD3 "
                    sqlWhere &= "     FROM"
                    sqlWhere &= "       INF_POCT_BYOTO "
                    sqlWhere &= "     WHERE"
                    ' This is the only caller value inside the subquery; it is escaped like the
                    ' other literals.
                    sqlWhere &= "       BYOTO_ID = '" & EscapeSql(BelongingByoto) & "'"
                    sqlWhere &= "   ) A "
                    sqlWhere &= " WHERE"
                    sqlWhere &= "   (BYOTO_CODE = A.KEY_WORD1 AND A.KEY_WORD1 <> '')"
                    sqlWhere &= "   OR (BYOTO_CODE = A.KEY_WORD2 AND A.KEY_WORD2 <> '')"
                    sqlWhere &= "   OR (BYOTO_CODE = A.KEY_WORD3 AND A.KEY_WORD3 <> '')"
                    sqlWhere &= "   )"
                End If
            End If

            ' Connect a database
            db.Connect()

            ' Obtaining a total number of the searched patient ID
            sqlSELECT = "SELECT COUNT(PATIENT_ID) AS REC_NUM FROM INF_PATIENT "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = db.GetDataTable(sqlSELECT)
            ' Obtaining the patient's number to search

            Dim dRecNum As Double

            ' NullConvertZero guards the count; more than 1000 or zero returns 2 with the reason
            ' in Message.
            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            If dRecNum > 1000 Then
                ' If recordset is 1,000 or beyond, Error processing
                db.Disconnect()
                mMessage = "Test results exceed 1000 (" & CStr(dRecNum) & ")" & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                db.Disconnect()
                mMessage = "Patient to search is not registered. "
                Return 2
            End If

            ' Obtaining data of searched PatientiD
            sqlSELECT = "SELECT * FROM INF_PATIENT "
            sqlSELECT = sqlSELECT & sqlWhere
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = db.GetDataTable(sqlSELECT)

            Dim sPatInfo As PatientInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sPatInfo = New PatientInfo
                    sPatInfo.PatientID = NullConvert(dt.Rows(nCnt).Item("PATIENT_ID")) & ""
                    sPatInfo.PatientName = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                    sPatInfo.PatientKana = NullConvert(dt.Rows(nCnt).Item("PATIENT_NM")) & ""
                    'Added begin 2010/02/12
                    sPatInfo.ByotoCode = NullConvert(dt.Rows(nCnt).Item("BYOTO_CODE")) & ""
                    'Added end 2010/02/12
                    sPatInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Unlike GetSVPatientList, this reader fills RoomNo from ROOM_NO.
                    sPatInfo.RoomNo = NullConvert(dt.Rows(nCnt).Item("ROOM_NO")) & ""
                    ' Date conversion to update
                    If (sPatInfo.LastUpdDate.Length = 14) Then
                        sPatInfo.LastUpdDate = sPatInfo.LastUpdDate.Substring(2, 2) & "-" & sPatInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sPatInfo.LastUpdDate.Substring(6, 2) & " " & sPatInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sPatInfo.LastUpdDate.Substring(10, 2)
                    End If
                    ' Rows are appended after the date reformat, most recent access first.
                    aryPatientList.Add(sPatInfo)
                Next nCnt

            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetSVPatientListbySearch", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."

            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the user information list from the search keys
    ''' </summary>
    ''' <param name="nSearchKbn">Search kikkba  1:ID 2:Kana</param>
    ''' <param name="strKeyList"></param>
    ''' <param name="aryUserList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' </remarks>
    Public Function GetKarteUserList(ByVal nSearchKbn As Integer, ByVal strKeyList() As String, _
                                   ByRef aryUserList As ArrayList) As Integer

        ' Reads HCPs from the linkage INF_MEAS_USER using the search-division keys: it counts the
        ' matches, rejects more than 5000 or none with return 2, and then appends one UserInfo per
        ' row.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String
        Dim sqlWhere As String = ""
        Dim strEDKey As String = ""
        Dim strKnjDbPath As String
        Dim nCnt As Integer
        Dim infKarteOptionData As DataInfKarteOptionDao.InfkarteOption

        strEDKey = ""

        ' Get condition of search
        infKarteOptionData = GetInfkarteOptionRec()
        If infKarteOptionData Is Nothing Then
            Return ExitCodeAbnormal
        End If
        strKnjDbPath = infKarteOptionData.KnjDbPath
        ' For the EASCKJ_EATBKJ layout the method returns 0 at once and adds nothing to
        ' aryUserList, so callers see an empty result rather than an error.
        If infKarteOptionData.KnjTblName = "EASCKJ_EATBKJ" Then
            Return ExitCodeNormal
        End If
        Try

            ' Concatenate keys
            If nSearchKbn <> SEARCH_NON Then
                ' Concatenate keys
                For nCnt = 0 To strKeyList.Length - 1
                    If strEDKey.Equals("") Then
                        ' Builds the quoted, escaped IN list in the same way as the patient
                        ' readers.
                        If Not (strKeyList(nCnt).Equals(SEARCH_ID) Or strKeyList(nCnt).Equals(SEARCH_NAME) Or strKeyList(nCnt).Equals(SEARCH_BYOTO)) Then

                            strEDKey = "'" & EscapeSql(strKeyList(nCnt)) & "'"
                        End If
                    Else
                        strEDKey = strEDKey & ",'" & EscapeSql(strKeyList(nCnt)) & "'"
                    End If
                Next nCnt

                ' Only ID and name divisions add a condition; a byoto division leaves the WHERE
                ' clause empty.
                If nSearchKbn = SEARCH_ID Then
                    ' Searchkikkba is ID
                    If strKeyList.Length = 1 Then
                        ' A single ID key is a prefix match, while a single name key below matches
                        ' anywhere in USER_NAME.
                        sqlWhere = " WHERE USER_ID LIKE '" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE USER_ID IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_NAME Then
                    ' Searchkikkba is Kana
                    If strKeyList.Length = 1 Then
                        sqlWhere = " WHERE USER_NAME LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE USER_NAME IN (" & strEDKey & ")"
                    End If
                End If
            End If

            _dbKarte = New DBCommonKarte

            ' Connectable via a database
            _dbKarte.Connect(infKarteOptionData)

            ' Obtaining a total number of the searched ID
            sqlSELECT = "SELECT COUNT(USER_ID) AS REC_NUM FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            ' Obtaining the user's number to search
            Dim dRecNum As Double
            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            ' More than 5000 or zero matches return 2; the zero case uses its own HCP text.
            If dRecNum > 5000 Then
                ' If recordset is 5,000 or beyond, Error processing
                _dbKarte.Disconnect()
                mMessage = ("Test results exceed 5000 (" & dRecNum & ").") & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' If recordset is zero, Error processing
                _dbKarte.Disconnect()
                mMessage = "HCP to search is not registered."
                Return 2
            End If

            ' Obtaining the data of the searched users
            sqlSELECT = "SELECT * FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            ' The newest access comes first, so the HCP used most recently heads the list.
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            Dim sUserInfo As UserInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sUserInfo = New UserInfo
                    sUserInfo.UserID = NullConvert(dt.Rows(nCnt).Item("USER_ID")) & ""
                    sUserInfo.UserName = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    ' UserKana takes USER_NAME, the same value as UserName.
                    sUserInfo.UserKana = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    sUserInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Date conversion to update
                    If (sUserInfo.LastUpdDate.Length = 14) Then
                        ' The same 14-character reformat to yy-MM-dd HH:mm as in the patient
                        ' readers.
                        sUserInfo.LastUpdDate = sUserInfo.LastUpdDate.Substring(2, 2) & "-" & sUserInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sUserInfo.LastUpdDate.Substring(6, 2) & " " & sUserInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sUserInfo.LastUpdDate.Substring(10, 2)
                    End If
                    aryUserList.Add(sUserInfo)
                Next nCnt

            End If

            ' Dispose a database
            _dbKarte.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                _dbKarte.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetKarteUserList", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the user information list from the search keys
    ''' </summary>
    ''' <param name="UserId">User ID</param>
    ''' <param name="UserKana">User Kana</param>
    ''' <param name="aryUserList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' </remarks>
    Public Function GetKarteUserListbySearch(ByVal UserId As String, _
                           ByVal UserKana As String, _
                           ByRef aryUserList As ArrayList) As Integer

        ' Linkage HCP search by ID and name prefixes; the WHERE clause comes from
        ' GetsqlWhere_User, so the local and linkage searches filter the same way.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String
        Dim sqlWhere As String = ""
        Dim strEDKey As String = ""
        Dim strKnjDbPath As String
        Dim nCnt As Integer
        Dim infKarteOptionData As DataInfKarteOptionDao.InfkarteOption

        strEDKey = ""

        ' Get condition of search
        infKarteOptionData = GetInfkarteOptionRec()
        If infKarteOptionData Is Nothing Then
            Return ExitCodeAbnormal
        End If
        strKnjDbPath = infKarteOptionData.KnjDbPath
        ' As in GetKarteUserList, the EASCKJ_EATBKJ layout returns 0 without searching.
        If infKarteOptionData.KnjTblName = "EASCKJ_EATBKJ" Then
            Return ExitCodeNormal
        End If

        Try
            ' Built inside the Try, though GetsqlWhere_User only concatenates text and does not
            ' touch the database.
            sqlWhere = GetsqlWhere_User(UserId, UserKana)

            _dbKarte = New DBCommonKarte

            ' Connectable via a database
            _dbKarte.Connect(infKarteOptionData)

            sqlSELECT = "SELECT COUNT(USER_ID) AS REC_NUM FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            ' Obtaining the user's number to search
            Dim dRecNum As Double

            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            ' The count gate runs before the row read: more than 5000 or none gives 2.
            If dRecNum > 5000 Then
                ' If recordset is 5,000 or beyond, Error processing
                _dbKarte.Disconnect()
                mMessage = "Test results exceed 5000 (" & dRecNum & ")" & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                _dbKarte.Disconnect()
                mMessage = "HCP to search is not registered."
                Return 2
            End If

            ' Obtaining data of searched users
            sqlSELECT = "SELECT * FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = _dbKarte.GetDataTable(sqlSELECT, False)

            Dim sUserInfo As UserInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sUserInfo = New UserInfo
                    sUserInfo.UserID = NullConvert(dt.Rows(nCnt).Item("USER_ID")) & ""
                    sUserInfo.UserName = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    ' UserKana repeats USER_NAME, as in the other user readers.
                    sUserInfo.UserKana = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    sUserInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Date conversion to update
                    If (sUserInfo.LastUpdDate.Length = 14) Then
                        sUserInfo.LastUpdDate = sUserInfo.LastUpdDate.Substring(2, 2) & "-" & sUserInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sUserInfo.LastUpdDate.Substring(6, 2) & " " & sUserInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sUserInfo.LastUpdDate.Substring(10, 2)
                    End If
                    aryUserList.Add(sUserInfo)
                Next nCnt

            End If

            ' Dispose a database
            _dbKarte.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                _dbKarte.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetKarteUserListbySearch", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function


    ''' <summary>
    ''' Builds the shared WHERE clause for the two user searches: UserId and UserKana, when
    ''' non-empty, each add a prefix LIKE joined by AND, and both empty return empty text so the
    ''' whole INF_MEAS_USER table is searched. For example, UserId U1 with an empty UserKana gives
    ''' WHERE USER_ID LIKE 'U1%'.
    ''' </summary>
    Public Function GetsqlWhere_User(ByVal UserId As String, _
                           ByVal UserKana As String) As String
        Dim sqlWhere As String = ""

        If UserId <> String.Empty Then
            If sqlWhere = String.Empty Then
                sqlWhere &= " WHERE "
            Else
                sqlWhere &= " AND "
            End If
            ' The ID is a prefix match, so U1 also finds U10 and U123.
            sqlWhere &= " USER_ID LIKE '" & EscapeSql(UserId) & "%' "
        End If
        If UserKana <> String.Empty Then
            If sqlWhere = String.Empty Then
                sqlWhere &= " WHERE "
            Else
                sqlWhere &= " AND "
            End If
            ' UserKana is matched against USER_NAME, the column the list readers also copy into
            ' UserKana.
            sqlWhere &= " USER_NAME LIKE '" & EscapeSql(UserKana) & "%' "
        End If
        Return sqlWhere
    End Function

    ''' <summary>
    '''   Obtaining the user information list from the search keys in Strage Private Application
    ''' </summary>
    ''' <param name="nSearchKbn">Search kikkba  1:ID 2:Kana</param>
    ''' <param name="strKeyList"></param>
    ''' <param name="aryUserList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' </remarks>
    Public Function GetSVUserList(ByVal nSearchKbn As Integer, ByVal strKeyList() As String, _
                                   ByRef aryUserList As ArrayList) As Integer

        ' Local-database counterpart of GetKarteUserList on INF_MEAS_USER, with a limit of 1000.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String = ""
        Dim sqlSELECT As String
        Dim strEDKey As String = ""
        Dim nCnt As Integer

        strEDKey = ""
        Try
            ' Konkatenieren keys
            If nSearchKbn <> SEARCH_NON Then
                ' Konkatenieren keys
                For nCnt = 0 To strKeyList.Length - 1
                    If strEDKey.Equals("") Then
                        If Not (strKeyList(nCnt).Equals(SEARCH_ID) Or strKeyList(nCnt).Equals(SEARCH_NAME) Or strKeyList(nCnt).Equals(SEARCH_BYOTO)) Then

                            strEDKey = "'" & EscapeSql(strKeyList(nCnt)) & "'"
                        End If
                    Else
                        strEDKey = strEDKey & ",'" & EscapeSql(strKeyList(nCnt)) & "'"
                    End If
                Next nCnt

                If nSearchKbn = SEARCH_ID Then
                    ' Searchkikkba is ID
                    If strKeyList.Length = 1 Then
                        ' Here a single ID key matches anywhere in USER_ID, unlike the prefix
                        ' match of the linkage version.
                        sqlWhere = " WHERE USER_ID LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE USER_ID IN (" & strEDKey & ")"
                    End If
                ElseIf nSearchKbn = SEARCH_NAME Then
                    ' Searchkikkba is Kana
                    If strKeyList.Length = 1 Then
                        sqlWhere = " WHERE USER_NAME LIKE '%" & EscapeSql(strKeyList(0)) & "%' "
                    Else
                        sqlWhere = " WHERE USER_NAME IN (" & strEDKey & ")"
                    End If
                End If
            End If

            ' Connect a database
            db.Connect()

            '  Obtaining a total number of the searched ID
            sqlSELECT = "SELECT COUNT(USER_ID) AS REC_NUM FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = db.GetDataTable(sqlSELECT)
            ' Obtaining the user's number to search
            Dim dRecNum As Double

            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            ' More than 1000 or zero matches return 2 and no rows are read.
            If dRecNum > 1000 Then
                ' If recordset is 1,000 or beyond, Error processing
                db.Disconnect()
                mMessage = ("Test results exceed 1000 (" & dRecNum & ").") & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                db.Disconnect()
                mMessage = "HCP to search is not registered."
                Return 2
            End If

            ' Obtaining the data of the searched users
            sqlSELECT = "SELECT * FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = db.GetDataTable(sqlSELECT)

            Dim sUserInfo As UserInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sUserInfo = New UserInfo
                    sUserInfo.UserID = NullConvert(dt.Rows(nCnt).Item("USER_ID")) & ""
                    sUserInfo.UserName = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    ' UserKana again repeats USER_NAME.
                    sUserInfo.UserKana = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    sUserInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Date conversion to update
                    If (sUserInfo.LastUpdDate.Length = 14) Then
                        sUserInfo.LastUpdDate = sUserInfo.LastUpdDate.Substring(2, 2) & "-" & sUserInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sUserInfo.LastUpdDate.Substring(6, 2) & " " & sUserInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sUserInfo.LastUpdDate.Substring(10, 2)
                    End If
                    aryUserList.Add(sUserInfo)
                Next nCnt

            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetSVUserList", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the user information list from the search keys in Strage Private Application
    ''' </summary>
    ''' <param name="UserId">User ID</param>
    ''' <param name="UserKana">User Kana</param>
    ''' <param name="aryUserList"></param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2014/09/10
    ''' </remarks>
    Public Function GetSVUserListbySearch(ByVal UserId As String, _
                           ByVal UserKana As String, _
                           ByRef aryUserList As ArrayList) As Integer

        ' Local-database counterpart of GetKarteUserListbySearch, sharing GetsqlWhere_User so both
        ' stores are filtered alike.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlWhere As String = ""
        Dim sqlSELECT As String
        Dim strEDKey As String = ""
        Dim nCnt As Integer

        Try
            sqlWhere = GetsqlWhere_User(UserId, UserKana)
            ' Connect a database
            db.Connect()

            '  Obtaining a total number of the searched ID
            sqlSELECT = "SELECT COUNT(USER_ID) AS REC_NUM FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            dt = db.GetDataTable(sqlSELECT)
            ' Obtaining the user's number to search
            Dim dRecNum As Double

            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))
            ' The local limit is 1000; a count of exactly 1000 is still read.
            If dRecNum > 1000 Then
                ' If recordset is 1,000 or beyond, Error processing
                db.Disconnect()
                mMessage = "Test results exceed 1000 (" & CStr(dRecNum) & ")" & vbCrLf & "Specify the search key again."
                Return 2
            ElseIf dRecNum = 0 Then
                ' When recordset is zero, error processing
                db.Disconnect()
                mMessage = "HCP to search is not registered."
                Return 2
            End If

            ' Obtaining the data of the searched users
            sqlSELECT = "SELECT * FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & sqlWhere
            sqlSELECT = sqlSELECT & " ORDER BY LAST_ACCESS_DATETIME DESC "
            dt = db.GetDataTable(sqlSELECT)

            Dim sUserInfo As UserInfo

            If dt.Rows.Count > 0 Then

                For nCnt = 0 To dt.Rows.Count - 1
                    sUserInfo = New UserInfo
                    sUserInfo.UserID = NullConvert(dt.Rows(nCnt).Item("USER_ID")) & ""
                    sUserInfo.UserName = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    sUserInfo.UserKana = NullConvert(dt.Rows(nCnt).Item("USER_NAME")) & ""
                    sUserInfo.LastUpdDate = NullConvert(dt.Rows(nCnt).Item("LAST_ACCESS_DATETIME")) & ""
                    ' Date conversion to update
                    If (sUserInfo.LastUpdDate.Length = 14) Then
                        sUserInfo.LastUpdDate = sUserInfo.LastUpdDate.Substring(2, 2) & "-" & sUserInfo.LastUpdDate.Substring(4, 2) & "-" & _
                            sUserInfo.LastUpdDate.Substring(6, 2) & " " & sUserInfo.LastUpdDate.Substring(8, 2) & ":" & _
                            sUserInfo.LastUpdDate.Substring(10, 2)
                    End If
                    ' Each match is appended after the date reformat, newest access first.
                    aryUserList.Add(sUserInfo)
                Next nCnt

            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetSVUserListbySearch", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtaining the master record from INF_MASTER
    ''' </summary>
    ''' <param name="tPatientInfInfo">Parent-Infant information</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/02/12
    ''' </remarks>
    Public Function GetPatientInfMaster(ByRef tPatientInfInfo As PatientInfInfo) As Integer
        ' Fills only the time-zone and normal-range fields of tPatientInfInfo from the first
        ' INF_MASTER row; the other fields keep the caller's values because the structure is
        ' passed ByRef.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Obtaining the record from the INF_ master table (Only 1 that is not by-patient)
            sqlSELECT = "SELECT * FROM INF_MASTER "
            ' With no INF_MASTER row, Rows(0) throws and the method returns -1.
            dt = db.GetDataTable(sqlSELECT)

            tPatientInfInfo.Zone01 = NullConvert(dt.Rows(0).Item("TZ_TIME1_0")) & ""
            tPatientInfInfo.Zone02 = NullConvert(dt.Rows(0).Item("TZ_TIME2_0")) & ""
            tPatientInfInfo.Zone03 = NullConvert(dt.Rows(0).Item("TZ_TIME1_1")) & ""
            tPatientInfInfo.Zone04 = NullConvert(dt.Rows(0).Item("TZ_TIME2_1")) & ""
            tPatientInfInfo.Zone05 = NullConvert(dt.Rows(0).Item("TZ_TIME1_2")) & ""
            tPatientInfInfo.Zone06 = NullConvert(dt.Rows(0).Item("TZ_TIME2_2")) & ""
            tPatientInfInfo.Zone07 = NullConvert(dt.Rows(0).Item("TZ_TIME1_3")) & ""
            tPatientInfInfo.Zone08 = NullConvert(dt.Rows(0).Item("TZ_TIME1_4")) & ""

            ' A DBNull limit falls back to 70 or 180; a present value is converted into the
            ' Integer field by late binding.
            If Not IsDBNull(dt.Rows(0).Item("NORMAL_MIN1")) Then
                tPatientInfInfo.NormalMin = dt.Rows(0).Item("NORMAL_MIN1")
            Else
                tPatientInfInfo.NormalMin = 70
            End If

            If Not IsDBNull(dt.Rows(0).Item("NORMAL_MAX1")) Then
                tPatientInfInfo.NormalMax = dt.Rows(0).Item("NORMAL_MAX1")
            Else
                tPatientInfInfo.NormalMax = 180
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetPatientInfMaster", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try

    End Function

    ''' <summary>
    '''   Obtaining the record from INF_TIMEZONE, INF_CONFIG or INF_MASTER
    ''' </summary>
    ''' <param name="strPatientID">Patient ID</param>
    ''' <param name="tPatientInfInfo">Parent-Infant information</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/02/12
    ''' </remarks>
    Public Function GetPatientInfData(ByVal strPatientID As String, ByRef tPatientInfInfo As PatientInfInfo) As Integer
        ' Gives one patient's time zones and limits: from the joined per-patient tables when all
        ' three have a row for the ID, otherwise from the INF_MASTER defaults in the same way as
        ' GetPatientInfMaster.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Checking the record of Patient ID
            sqlSELECT = "SELECT COUNT(a.PATIENT_ID) AS REC_NUM "
            ' The count is an inner join, so it is non-zero only when the patient has rows in
            ' INF_PATIENT, INF_TIMEZONE and INF_CONFIG; a patient missing from any one of them
            ' gets the master defaults.
            sqlSELECT = sqlSELECT & " FROM INF_PATIENT a, INF_TIMEZONE b, INF_CONFIG c "
            sqlSELECT = sqlSELECT & " WHERE a.PATIENT_ID = b.PATIENT_ID AND a.PATIENT_ID = c.PATIENT_ID "
            sqlSELECT = sqlSELECT & "   AND a.PATIENT_ID = '" & EscapeSql(strPatientID) & "'"
            dt = db.GetDataTable(sqlSELECT)

            ' A count of zero selects the defaults, so a patient just added by UpdateInfPatient
            ' without its INF_CONFIG and INF_TIMEZONE rows is read as unconfigured.
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then      'No target
                ' Obtaining the record from the INF_ master table (Only 1 that is not by-patient)
                sqlSELECT = "SELECT * FROM INF_MASTER "
                dt = db.GetDataTable(sqlSELECT)

                tPatientInfInfo.Zone01 = NullConvert(dt.Rows(0).Item("TZ_TIME1_0")) & ""
                tPatientInfInfo.Zone02 = NullConvert(dt.Rows(0).Item("TZ_TIME2_0")) & ""
                tPatientInfInfo.Zone03 = NullConvert(dt.Rows(0).Item("TZ_TIME1_1")) & ""
                tPatientInfInfo.Zone04 = NullConvert(dt.Rows(0).Item("TZ_TIME2_1")) & ""
                tPatientInfInfo.Zone05 = NullConvert(dt.Rows(0).Item("TZ_TIME1_2")) & ""
                tPatientInfInfo.Zone06 = NullConvert(dt.Rows(0).Item("TZ_TIME2_2")) & ""
                tPatientInfInfo.Zone07 = NullConvert(dt.Rows(0).Item("TZ_TIME1_3")) & ""
                tPatientInfInfo.Zone08 = NullConvert(dt.Rows(0).Item("TZ_TIME1_4")) & ""
                ' The defaults follow the same DBNull rule: 70 and 180 unless INF_MASTER holds a
                ' value.
                If Not IsDBNull(dt.Rows(0).Item("NORMAL_MIN1")) Then
                    tPatientInfInfo.NormalMin = dt.Rows(0).Item("NORMAL_MIN1")
                Else
                    tPatientInfInfo.NormalMin = 70
                End If
                If Not IsDBNull(dt.Rows(0).Item("NORMAL_MAX1")) Then
                    tPatientInfInfo.NormalMax = dt.Rows(0).Item("NORMAL_MAX1")
                Else
                    tPatientInfInfo.NormalMax = 180
                End If
            Else        'Yes target
                ' Obtaining the record of the patient
                sqlSELECT = "SELECT a.*, b.*, c.NORMAL_MAX1, c.NORMAL_MIN1 "
                sqlSELECT = sqlSELECT & " FROM INF_PATIENT a, INF_TIMEZONE b, INF_CONFIG c "
                sqlSELECT = sqlSELECT & " WHERE a.PATIENT_ID = b.PATIENT_ID AND a.PATIENT_ID = c.PATIENT_ID "
                sqlSELECT = sqlSELECT & "   AND a.PATIENT_ID = '" & EscapeSql(strPatientID) & "'"
                dt = db.GetDataTable(sqlSELECT)

                ' The per-patient zone columns ZONE_01 to ZONE_08 come from the joined rows, and
                ' only the first join row is used.
                tPatientInfInfo.Zone01 = NullConvert(dt.Rows(0).Item("ZONE_01")) & ""
                tPatientInfInfo.Zone02 = NullConvert(dt.Rows(0).Item("ZONE_02")) & ""
                tPatientInfInfo.Zone03 = NullConvert(dt.Rows(0).Item("ZONE_03")) & ""
                tPatientInfInfo.Zone04 = NullConvert(dt.Rows(0).Item("ZONE_04")) & ""
                tPatientInfInfo.Zone05 = NullConvert(dt.Rows(0).Item("ZONE_05")) & ""
                tPatientInfInfo.Zone06 = NullConvert(dt.Rows(0).Item("ZONE_06")) & ""
                tPatientInfInfo.Zone07 = NullConvert(dt.Rows(0).Item("ZONE_07")) & ""
                tPatientInfInfo.Zone08 = NullConvert(dt.Rows(0).Item("ZONE_08")) & ""
                ' A DBNull limit in INF_CONFIG also falls back to 70 or 180 rather than to the
                ' master values.
                If Not IsDBNull(dt.Rows(0).Item("NORMAL_MIN1")) Then
                    tPatientInfInfo.NormalMin = dt.Rows(0).Item("NORMAL_MIN1")
                Else
                    tPatientInfInfo.NormalMin = 70
                End If
                If Not IsDBNull(dt.Rows(0).Item("NORMAL_MAX1")) Then
                    tPatientInfInfo.NormalMax = dt.Rows(0).Item("NORMAL_MAX1")
                Else
                    tPatientInfInfo.NormalMax = 180
                End If
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetPatientInfData", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Updating the POCT name
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="aryPUList">POCT information list</param>
    ''' <param name="nPUKbn">POCT data division  0:Patient information 1:User information</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       2010/02/12
    ''' </remarks>
    Public Function UpdatePoctName(ByVal strSerialNo As String, ByRef aryPUList As ArrayList, _
                                   ByVal nPUKbn As Integer) As Integer
        ' Replaces a device's stored patient or HCP list inside one transaction: it deletes every
        ' row for the serial number and then inserts one row per aryPUList item.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String
        Dim nCnt As Integer
        Dim tPInfo As PatientInfo
        Dim tUInfo As UserInfo


        Try
            ' Connect a database
            db.Connect()

            '  Start the transaction
            db.BeginTransaction()

            ' Only 0 selects the patient table; any other nPUKbn is handled as user information.
            If (nPUKbn = PU_KBN_PATIENT) Then
                ' Deleting the record from the table of the PATIENT
                sqlSQL = "DELETE FROM METER_POCT_PNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                ' The DELETE runs inside the transaction, so the removal of the old list and the
                ' insertion of the new one are committed together.
                dt = db.GetDataTable(sqlSQL)

                'Adding the record to the table of the PATIENT
                For nCnt = 0 To aryPUList.Count - 1
                    ' A failing item, including one that is not the expected structure, is logged
                    ' and skipped; the loop goes on and the remaining items are still committed.
                    Try
                        'Adding the record to the table of the PATIENT
                        sqlSQL = "INSERT INTO METER_POCT_PNAME ( "
                        sqlSQL &= " SERIAL_NO, "
                        sqlSQL &= " SYNC_ID, "
                        sqlSQL &= " PATIENT_KANA, "
                        sqlSQL &= " PNAME_DISPLAY, "
                        sqlSQL &= " ID_TYPE, "
                        sqlSQL &= " MEAS_TIMEBLOCK1, "
                        sqlSQL &= " MEAS_TIMEBLOCK2, "
                        sqlSQL &= " MEAS_TIMEBLOCK3, "
                        sqlSQL &= " MEAS_TIMEBLOCK4, "
                        sqlSQL &= " MEAS_TIMEBLOCK5, "
                        sqlSQL &= " MEAS_TIMEBLOCK6, "
                        sqlSQL &= " MEAS_TIMEBLOCK7, "
                        sqlSQL &= " MEAS_TIMEBLOCK8, "
                        sqlSQL &= " TARGET_LOWER_LIMIT, "
                        sqlSQL &= " TARGET_UPPER_LIMIT "
                        sqlSQL &= " ) VALUES ( "
                        sqlSQL &= "'" & EscapeSql(strSerialNo) & "', "
                        ' Items must be PatientInfo here; each repeated fetch of the same item
                        ' gives the same values.
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & EscapeSql(tPInfo.PatientID) & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & EscapeSql(tPInfo.PatientKana) & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        ' DispKbn and IDKbn are Integers written as quoted text, and the zone
                        ' strings are quoted as read.
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.DispKbn & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.IDKbn & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone01 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone02 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone03 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone04 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone05 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone06 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone07 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & tPInfo.PatientInfInfo.Zone08 & "', "
                        tPInfo = aryPUList.Item(nCnt)
                        ' NormalMin and NormalMax are written as bare numbers, so 70 and 180 give
                        ' ..., 70, 180 ) at the end of VALUES.
                        sqlSQL &= "" & tPInfo.PatientInfInfo.NormalMin & ", "
                        tPInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "" & tPInfo.PatientInfInfo.NormalMax & " "
                        sqlSQL &= " )"
                        db.ExecuteSQL(sqlSQL)
                    Catch ex As Exception
                        OutputLog(CLASS_NAME, "UpdatePoctName", MyLogInfo.LOG_ERROR_1, ex.Message)
                    End Try
                Next nCnt
            Else
                ' Deleting the record from the table of the USER
                sqlSQL = "DELETE FROM METER_POCT_UNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                dt = db.GetDataTable(sqlSQL)

                ' Adding the record to the table of the USER
                For nCnt = 0 To aryPUList.Count - 1
                    Try
                        'Adding the record to the table of the USER
                        sqlSQL = "INSERT INTO METER_POCT_UNAME ( "
                        sqlSQL &= " SERIAL_NO, "
                        sqlSQL &= " USER_ID, "
                        sqlSQL &= " USER_KANANAME "
                        sqlSQL &= " ) VALUES ( "
                        sqlSQL &= "'" & EscapeSql(strSerialNo) & "', "
                        ' Items must be UserInfo here; USER_KANANAME receives UserName, which the
                        ' readers filled from USER_NAME.
                        tUInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & EscapeSql(tUInfo.UserID) & "', "
                        tUInfo = aryPUList.Item(nCnt)
                        sqlSQL &= "'" & EscapeSql(tUInfo.UserName) & "' "
                        sqlSQL &= " )"
                        db.ExecuteSQL(sqlSQL)
                    Catch ex As Exception
                        OutputLog(CLASS_NAME, "UpdatePoctName", MyLogInfo.LOG_ERROR_1, ex.Message)
                    End Try
                Next nCnt
            End If


            ' FIXED the transaction 
            db.CommitTransaction()

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            ' The rollback also undoes the DELETE when the connection or the DELETE itself fails,
            ' so the old list survives.
            Try
                ' Handle as error when transaction fails 
                db.RollbackTransaction()

                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "UpdatePoctName", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    ''' Updating INF_ PATIENT
    ''' </summary>
    ''' <param name="aryPUList">Obtainingging list provided from POCT</param>
    ''' <param name="nNyuugaiKbn">0:入院、2:外来</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' Update       10/12/01 外来のフラグを入れる時に利用
    ''' </remarks>
    Public Function UpdateInfPatient(ByRef aryPUList As ArrayList, _
                                    Optional ByVal nNyuugaiKbn As Integer = 2) As Integer

        ' For each PatientInfo in aryPUList, makes sure INF_PATIENT holds the patient from the
        ' linkage database: a missing patient is inserted, together with initial INF_CONFIG and
        ' INF_TIMEZONE rows, and an existing one is updated, but only when the linkage option is
        ' on and the patient is found there. Failures are gathered into one text and the loop
        ' continues; the result is -1 with that text in Message if any step failed.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim addData As DataPatientDao
        Dim sqlSQL As String
        Dim nCnt As Integer
        Dim isKarteAcessError As Boolean
        Dim strError As String = ""
        Dim strKarteTblName As String = ""
        Dim bErrCheckF As Boolean
        Dim bErrF As Boolean
        Dim blnKarteExists As Boolean
        Dim strMessage As String = ""
        Dim infkarteOptionData As DataInfKarteOptionDao.InfkarteOption

        Try
            ' A missing option record is not fatal: isKarteAcessError skips the linkage work for
            ' every item, so the loop only checks existence and the call returns 0.
            infkarteOptionData = GetInfkarteOptionRec()
            If infkarteOptionData Is Nothing Then
                isKarteAcessError = True
            End If

            Dim karteOption As Boolean = False

            ' A separate MyPUSetting instance runs CheckKarteOption, and its own Message is the
            ' text shown in the dialog below.
            Dim objMySetting As New MyPUSetting
            Dim karteOptionRtn As Integer = objMySetting.CheckKarteOption(karteOption)

            If karteOptionRtn = ExitCodeAbnormal Then
                ' A modal dialog is raised from this data method; it blocks until the user closes
                ' it, and then -1 is returned without touching any patient.
                MsgBox("Error occurred when obtaining EHR-linked settings information." & vbCrLf & objMySetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                Return ExitCodeAbnormal
            End If

            ' Connect a database
            db.Connect()

            ' Check if the patient ID exists, if there is no patient ID, add an inpatient record
            ' Obtaining the patient's number to search
            For nCnt = 0 To aryPUList.Count - 1
                ' Reset for each item, so an insert failure on one patient does not block the
                ' INF_CONFIG and INF_TIMEZONE step for later ones.
                bErrCheckF = False
                sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM INF_PATIENT  "
                ' Items must be PatientInfo; a different type throws outside the inner Try and
                ' ends the whole call through the outer catch.
                sqlSQL = sqlSQL & " WHERE PATIENT_ID = '" & EscapeSql(CType(aryPUList(nCnt), PatientInfo).PatientID) & "'"
                dt = db.GetDataTable(sqlSQL)
                ' Determine the (Record number = 0) and add the target
                If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then

                    ' Add
                    addData = New DataPatientDao(db)

                    Try
                        If Not isKarteAcessError Then
                            ' The record starts from DataPatientDao.GetLightPatientRec and gets
                            ' placeholder names, the visit flag and a fixed placeholder
                            ' last-access stamp, which the linkage values then replace.
                            Dim tempPatient As DataPatientDao.DataPatient = DataPatientDao.GetLightPatientRec(CType(aryPUList(nCnt), PatientInfo).PatientID)
                            'Set Patient Name (Not registered)
                            ' Added begin 2010/12/02 from 2.2.3
                            tempPatient.PatientNm = "Not registered"
                            tempPatient.NameKana = ""
                            tempPatient.NameKanji = "Not registered"
                            ' nNyuugaiKbn is stored as its decimal text, which is 2 when the
                            ' caller leaves it out.
                            tempPatient.NyugaiFlg = CStr(nNyuugaiKbn)
                            tempPatient.LastAccessDateTime = "19000101000000"


                            ' Without the linkage option, nothing is inserted for a missing
                            ' patient; the record is built and then dropped.
                            If (karteOption) Then
                                strMessage = infkarteOptionData.KnjTblName
                                Dim strKarteError As String = ""
                                ' SetKartePatientData sets blnKarteExists to False when it starts,
                                ' so a lookup that fails before the patient is found leads to no
                                ' insert.
                                If Not SetKartePatientData(strKarteError, blnKarteExists, tempPatient, infkarteOptionData) Then
                                    If String.Empty.Equals(strError) Then
                                        strError = strMessage & "Unable to obtain." & Space(1) & strKarteError
                                    Else
                                        strError = strError & vbNewLine & strMessage & "Unable to obtain." & Space(1) & strKarteError
                                    End If
                                    bErrF = True
                                End If

                                ' The insert happens only when the patient was found in the
                                ' linkage table; a patient unknown there is left out of
                                ' INF_PATIENT without any error.
                                If blnKarteExists Then
                                    If Not addData.Insert(tempPatient) Then
                                        If String.Empty.Equals(strError) Then
                                            strError = "Unable to add INF_PATIENT from " & strMessage & Space(1) & addData.ErrorMsg
                                        Else
                                            strError = "Unable to add INF_PATIENT from " & strError & vbNewLine & strMessage & Space(1) & addData.ErrorMsg
                                        End If
                                        bErrF = True
                                        bErrCheckF = True
                                    End If

                                    Dim bcrData As New BCRDataModel(db)
                                    ' The INF_CONFIG and INF_TIMEZONE initial rows are added only
                                    ' after a successful insert, which is what lets
                                    ' GetPatientInfData's three-table join find the patient.
                                    If Not bErrCheckF Then
                                        If Not bcrData.DataRegistConfigTimeZoneInit(CType(aryPUList(nCnt), PatientInfo).PatientID) Then
                                            If String.Empty.Equals(strError) Then
                                                strError = "Unable to add INF_CONFIG・INF_TIMEZONE. " & Space(1) & bcrData.ErrorMsg
                                            Else
                                                strError = strError & vbNewLine & "Unable to add INF_CONFIG・INF_TIMEZONE. " & Space(1) & bcrData.ErrorMsg
                                            End If
                                            bErrF = True
                                        End If
                                    End If
                                    bcrData = Nothing
                                End If
                            End If
                        End If
                    Finally
                        ' The Finally disposes the DAO whether or not the linkage steps succeeded.
                        If (Not addData Is Nothing) Then
                            addData.Dispose()
                        End If
                    End Try

                Else
                    ' Update
                    Dim semiData As DataPatientDao = New DataPatientDao(db)
                    Try
                        If Not isKarteAcessError Then
                            ' The update record carries only the ID and the visit flag until
                            ' SetKartePatientData fills the rest from the linkage row.
                            Dim tempPatient As DataPatientDao.DataPatient = New DataPatientDao.DataPatient()
                            tempPatient.PatientID = CType(aryPUList(nCnt), PatientInfo).PatientID
                            tempPatient.NyugaiFlg = CStr(nNyuugaiKbn)


                            If (karteOption) Then
                                strMessage = infkarteOptionData.KnjTblName
                                Dim strKarteError As String = ""
                                If Not SetKartePatientData(strKarteError, blnKarteExists, tempPatient, infkarteOptionData) Then
                                    If String.Empty.Equals(strError) Then
                                        strError = strMessage & "Unable to obtain." & Space(1) & strKarteError
                                    Else
                                        strError = strError & vbNewLine & strMessage & "Unable to obtain." & Space(1) & strKarteError
                                    End If
                                    bErrF = True
                                End If

                                ' An existing patient who is absent from the linkage table is left
                                ' unchanged, and no error is recorded.
                                If blnKarteExists Then
                                    If Not semiData.Update(tempPatient) Then
                                        If String.Empty.Equals(strError) Then
                                            strError = "Unable to update INF_PATIENT from " & strMessage & Space(1) & semiData.ErrorMsg
                                        Else
                                            strError = strError & vbNewLine & "Unable to update INF_PATIENT from " & strMessage & Space(1) & semiData.ErrorMsg
                                        End If
                                        bErrF = True
                                        bErrCheckF = True
                                    End If
                                End If
                            End If
                        End If
                    Finally
                        If (Not semiData Is Nothing) Then
                            semiData.Dispose()
                        End If
                    End Try
                End If
            Next nCnt

            ' Dispose a database
            db.Disconnect()
            ' The connection is closed before the result is decided; Message receives every
            ' gathered error line, separated by new lines.
            If Not bErrF Then
                Return ExitCodeNormal

            Else
                mMessage = strError
                Return ExitCodeAbnormal
            End If

        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception

            End Try
            ' Reached only for failures outside the per-item handling, such as the connect or the
            ' existence query.
            OutputLog(CLASS_NAME, "UpdateInfPatient", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Updating INF_ MEAS_USER 
    ''' </summary>
    ''' <param name="aryPUList">Obtainingging list provided from POCT</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function UpdateInfMeasUser(ByRef aryPUList As ArrayList) As Integer

        ' User counterpart of UpdateInfPatient on INF_MEAS_USER. It differs in two ways: a missing
        ' user is inserted with placeholder values even when the linkage option is off, and the
        ' first failing step closes the connection and returns -1 at once instead of continuing.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim addData As DataMeasUserDao
        Dim sqlSQL As String
        Dim nCnt As Integer
        Dim isKarteAcessError As Boolean
        Dim strError As String = ""
        Dim strKarteTblName As String = ""
        Dim bErrCheckF As Boolean
        Dim strMessage As String = ""
        Dim infkarteOptionData As DataInfKarteOptionDao.InfkarteOption

        Try
            infkarteOptionData = GetInfkarteOptionRec()
            If infkarteOptionData Is Nothing Then
                isKarteAcessError = True
            End If

            Dim karteOption As Boolean = False

            Dim objMySetting As New MyPUSetting
            Dim karteOptionRtn As Integer = objMySetting.CheckKarteOption(karteOption)

            If karteOptionRtn = ExitCodeAbnormal Then
                MsgBox("Error occurred when obtaining EHR-linked settings information." & vbCrLf & objMySetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                Return ExitCodeAbnormal
            End If

            ' Connect a database
            db.Connect()

            ' Check if the user ID exists, if there is no user ID, add a user record
            ' Obtaining the user's number to search
            For nCnt = 0 To aryPUList.Count - 1

                sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM INF_MEAS_USER  "
                ' Items must be UserInfo; a different type ends the call through the outer catch.
                sqlSQL = sqlSQL & " WHERE USER_ID = '" & EscapeSql(CType(aryPUList(nCnt), UserInfo).UserID) & "'"
                dt = db.GetDataTable(sqlSQL)

                ' Determine the (Record number = 0) and add the target
                If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then

                    ' Add
                    addData = New DataMeasUserDao(db)

                    Try
                        If Not isKarteAcessError Then
                            ' The new record starts from DataMeasUserDao.GetLightMeasUserRec with
                            ' placeholder names and a fixed placeholder last-access stamp.
                            Dim tempInfMeasUserData As DataMeasUserDao.DataMeasUser = DataMeasUserDao.GetLightMeasUserRec(CType(aryPUList(nCnt), UserInfo).UserID)
                            tempInfMeasUserData.UserKananame = ""
                            tempInfMeasUserData.UserName = "Not registered"
                            ' UpdateDate gets today as yyyyMMdd, which is 8 digits, unlike the
                            ' 14-digit stamps used elsewhere.
                            tempInfMeasUserData.UpdateDate = Now.ToString("yyyyMMdd")
                            tempInfMeasUserData.LastAccessDatetime = "19000101000000"
                            If (karteOption) Then
                                Dim strKarteError As String = ""
                                ' The insert below runs whether or not the linkage lookup found
                                ' the user, so a user unknown there is added with the placeholder
                                ' values.
                                If Not SetInfMeasUserData(strKarteError, bErrCheckF, tempInfMeasUserData, infkarteOptionData) Then
                                    If String.Empty.Equals(strError) Then
                                        strError = "Unable to obtain INF_MEAS_USER." & Space(1) & strKarteError
                                    Else
                                        strError = strError & vbNewLine & "Unable to obtain INF_MEAS_USER." & Space(1) & strKarteError
                                    End If
                                    ' The connection is closed before returning; the Finally still
                                    ' disposes addData.
                                    db.Disconnect()
                                    Return ExitCodeAbnormal
                                End If
                            End If
                            ' An insert failure stops the loop, so items after it are not
                            ' processed.
                            If Not addData.Insert(tempInfMeasUserData) Then
                                If String.Empty.Equals(strError) Then
                                    strError = "Unable to add INF_MEAS_USER." & Space(1) & addData.ErrorMsg
                                Else
                                    strError = strError & vbNewLine & "Unable to add INF_MEAS_USER." & Space(1) & addData.ErrorMsg
                                End If
                                db.Disconnect()
                                Return ExitCodeAbnormal
                            End If
                        End If
                    Finally
                        If (Not addData Is Nothing) Then
                            addData.Dispose()
                        End If
                    End Try

                Else
                    ' Update
                    Dim semiData As DataMeasUserDao = New DataMeasUserDao(db)
                    Try
                        If Not isKarteAcessError Then
                            ' An existing user is updated with only the ID and today's UpdateDate,
                            ' unless the linkage lookup fills in more.
                            Dim tempInfMeasUserData As DataMeasUserDao.DataMeasUser = New DataMeasUserDao.DataMeasUser()
                            tempInfMeasUserData.UserId = CType(aryPUList(nCnt), UserInfo).UserID
                            tempInfMeasUserData.UpdateDate = Now.ToString("yyyyMMdd")
                            If (karteOption) Then
                                Dim strKarteError As String = ""
                                If Not SetInfMeasUserData(strKarteError, bErrCheckF, tempInfMeasUserData, infkarteOptionData) Then
                                    If String.Empty.Equals(strError) Then
                                        strError = "Unable to obtain INF_MEAS_USER." & Space(1) & strKarteError
                                    Else
                                        strError = strError & vbNewLine & "Unable to obtain INF_MEAS_USER." & Space(1) & strKarteError
                                    End If
                                    db.Disconnect()
                                    Return ExitCodeAbnormal
                                End If
                            End If
                            ' An update failure also ends the whole call, leaving later items
                            ' untouched.
                            If Not semiData.Update(tempInfMeasUserData) Then
                                If String.Empty.Equals(strError) Then
                                    strError = "Unable to update INF_MEAS_USER." & Space(1) & semiData.ErrorMsg
                                Else
                                    strError = strError & vbNewLine & "Unable to update INF_MEAS_USER." & Space(1) & semiData.ErrorMsg
                                End If
                                db.Disconnect()
                                Return ExitCodeAbnormal
                            End If
                        End If
                    Finally
                        If (Not semiData Is Nothing) Then
                            semiData.Dispose()
                        End If
                    End Try
                End If
            Next nCnt

            ' Dispose a database
            db.Disconnect()

            ' Reached only when every item was handled without a failing step.
            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception

            End Try
            OutputLog(CLASS_NAME, "UpdateInfMeasUser", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function


    ''' <summary>
    '''   Inquiry Patient information in the medical record linkage database and updating
    ''' </summary>
    ''' <param name="strError">Error Message</param>
    ''' <param name="blnExists">Judgement of Registered PatientID</param>
    ''' <param name="addInfPatientData">Patient Information Dataset</param>
    ''' <returns>True Normal End</returns>
    Public Function SetKartePatientData(ByRef strError As String, _
            ByRef blnExists As Boolean, _
            ByRef addInfPatientData As DataPatientDao.DataPatient, _
            ByVal prmInfkarteOption As DataInfKarteOptionDao.InfkarteOption _
            ) As Boolean
        ' Looks up addInfPatientData.PatientID in the linkage patient table and, when the patient
        ' is found, overwrites the record's name, sex, birthday, admission, byoto, room and access
        ' fields with the linkage values. It returns True with blnExists False when the patient is
        ' absent, and False with strError set when anything throws.
        Dim strSQL As String = String.Empty
        Dim db As DBCommonKarte = Nothing
        Try
            ' Initialization
            blnExists = False

            ' Connect DB
            db = New DBCommonKarte
            ' Connects with the option record passed in by the caller rather than reading it
            ' again.
            db.Connect(prmInfkarteOption)

            ' Select record from DB
            Dim bKanjaPatientFlg As Boolean = False
            Dim strIDName As String = "PATIENT_ID"
            Dim strKanaName As String = "PATIENT_NM"

            ' The same exact table-name test as in the list readers chooses between the KJ columns
            ' and the PATIENT_ columns.
            If prmInfkarteOption.KnjTblName = "EASCKJ_EATBKJ" Then
                bKanjaPatientFlg = True
                strIDName = "KJID"
                strKanaName = "KJNM"
            End If
            strSQL = " SELECT * FROM " & prmInfkarteOption.KnjTblName
            If bKanjaPatientFlg Then
                ' For EASCKJ_EATBKJ the ID is embedded without quotes, so it must be all digits:
                ' 00123 passes, while 12A throws and the method returns False.
                If Not IsDigitsOnly(addInfPatientData.PatientID) Then
                    Throw New ArgumentException("Patient ID is not numeric: " & addInfPatientData.PatientID)
                End If
                strSQL &= " WHERE " & strIDName & " = " & addInfPatientData.PatientID & ""
            Else
                ' Other layouts compare the ID as a quoted, escaped literal.
                strSQL &= " WHERE " & strIDName & " = '" & EscapeSql(addInfPatientData.PatientID) & "'"
            End If

            ' The same query is run again for each field below and row 0 of each result is read,
            ' so all values come from the first matching row.
            If (db.GetDataTable(strSQL, False).Rows.Count > 0) Then
                ' Set value to add the record
                With addInfPatientData
                    .PatientID = .PatientID
                    If bKanjaPatientFlg Then
                        .PatientNm = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJNM"))
                        .NameKana = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJKNM"))
                        .NameKanji = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJNM"))
                        .Seibetu = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJSEX"))
                        .Birthday = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJBIRTH"))
                        ' This layout supplies no admission, discharge or last-access values, so
                        ' those fields are blanked.
                        .NyuinDate = String.Empty
                        .TaiinDate = String.Empty
                        .ByotoCode = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("KJBYTCD"))
                        .RoomNo = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("ROOM"))
                        .LastAccessDateTime = String.Empty
                    Else
                        .PatientNm = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("PATIENT_NM"))
                        .NameKana = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("NAME_KANA"))
                        .NameKanji = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("PATIENT_NM"))
                        .Seibetu = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("SEIBETU"))
                        .Birthday = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("BIRTHDAY"))
                        .NyuinDate = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("NYUIN_DATE"))
                        .TaiinDate = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("TAIIN_DATE"))
                        .ByotoCode = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("BYOTO_CODE"))
                        .RoomNo = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("ROOM_NO"))
                        .LastAccessDateTime = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("LAST_ACCESS_DATETIME"))
                    End If
                End With
                ' Set only after every field has been copied, so blnExists True means the record
                ' now holds linkage values.
                blnExists = True
            End If

            db.Disconnect()
            ' A patient who is not found still gives True, because only failures return False.
            Return True
        Catch ex As Exception
            OutputLog(CLASS_NAME, "SetKartePatientData", MyLogInfo.LOG_ERROR_1, _
                        ex.Message)
            strError = "Unable to connect database. Check database and network."
            Try
                ' Disconnect is guarded here, since db may be Nothing or unconnected when the
                ' failure happened early.
                db.Disconnect()
            Catch exi As Exception
            End Try
            Return False
        End Try
    End Function


    ''' <summary>
    '''   Inquiry User information in the medical record linkage database and updating
    ''' </summary>
    ''' <param name="strError">エラーメッセージ</param>
    ''' <param name="blnExists">PatientID登録済み判定</param>
    ''' <param name="addInfMeasUserData">User情報格納用データセット</param>
    ''' <returns>True Normal End</returns>
    Public Function SetInfMeasUserData(ByRef strError As String, _
            ByRef blnExists As Boolean, _
            ByRef addInfMeasUserData As DataMeasUserDao.DataMeasUser, _
            ByVal prmInfkarteOptionrec As DataInfKarteOptionDao.InfkarteOption _
            ) As Boolean

        ' Looks up addInfMeasUserData.UserId in the linkage INF_MEAS_USER and, when the user is
        ' found, copies the kana name, name, type, use period and last-access fields into the
        ' record. It returns True unless the connection or the copying throws.
        Dim strSQL As String = String.Empty

        Dim db As DBCommonKarte = Nothing

        Try
            ' Initialization
            blnExists = False

            ' Connect DB
            db = New DBCommonKarte
            db.Connect(prmInfkarteOptionrec)

            ' Select record from DB
            strSQL = " SELECT * FROM INF_MEAS_USER "
            ' The user ID is quoted and escaped, because this table has a single layout.
            strSQL &= " WHERE USER_ID = '" & EscapeSql(addInfMeasUserData.UserId) & "'"
            Dim nCount As Integer = 0
            Try
                ' A failed count is logged and treated as zero, so a linkage database without this
                ' table gives True with blnExists False rather than an error.
                nCount = db.GetDataTable(strSQL, False).Rows.Count
            Catch ex As Exception
                OutputLog(CLASS_NAME, "SetInfMeasUserData", MyLogInfo.LOG_ERROR_1, _
                             "For KanjaPatient, no INF_MEAS_USER" & vbNewLine & "KnjDbPath:" & prmInfkarteOptionrec.KnjDbPath)
            End Try
            If nCount > 0 Then
                ' Set value to add the record 
                With addInfMeasUserData
                    ' Each field re-runs the query and reads row 0, as SetKartePatientData does.
                    .UserKananame = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("USER_KANANAME"))
                    .UserName = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("USER_NAME"))
                    .UserType = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("USER_TYPE"))
                    .UseStartDate = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("USE_START_DATE"))
                    .UseEndDate = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("USE_END_DATE"))
                    .LastAccessDatetime = NullConvert(db.GetDataTable(strSQL, False).Rows(0).Item("LAST_ACCESS_DATETIME"))
                End With
                blnExists = True
            End If

            db.Disconnect()
            ' Reached both when the user was found and when the user was not; callers use
            ' blnExists to tell which.
            Return True
        Catch ex As Exception
            OutputLog(CLASS_NAME, "SetInfMeasUserData", MyLogInfo.LOG_ERROR_1, _
                        ex.Message)
            strError = "Unable to connect database. Check database and network."
            Try
                db.Disconnect()
            Catch exi As Exception
            End Try
            Return False
        End Try

    End Function

    ''' <summary>
    '''   delete the POCT name
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="nPUKbn">Division of POCT information 0: Information about Patient 1: Information about User</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function DeletePoctName(ByVal strSerialNo As String, _
                                   ByVal nPUKbn As Integer) As Integer
        ' Removes the device's stored list for one kind of data without a transaction; 0 is
        ' returned even when no row matched.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String

        Try
            ' Connect a database
            db.Connect()

            ' deleting POCT list
            If (nPUKbn = PU_KBN_PATIENT) Then
                ' Deleting the record from the table of the PATIENT
                sqlSQL = "DELETE FROM METER_POCT_PNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                ' Only 0 selects the patient table, and any other value deletes from
                ' METER_POCT_UNAME.
                dt = db.GetDataTable(sqlSQL)
            Else
                ' Deleting the record from the table of the USER
                sqlSQL = "DELETE FROM METER_POCT_UNAME WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                dt = db.GetDataTable(sqlSQL)
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "DeletePoctName", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking an update source of the device provided from POCT 
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="strUID">User ID</param>
    ''' <param name="checkF">Judgment result  true Manifest:false Innominate</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function CheckPoctUName(ByVal strSerialNo As String, _
             ByVal strUID As String, _
             ByRef checkF As Boolean) As Integer

        ' checkF is True when METER_POCT_UNAME holds the pair of serial number and user ID;
        ' INF_MEAS_USER itself is not consulted.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String

        Try
            ' Connect a database
            db.Connect()

            ' checking the USER Renewal 
            sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM METER_POCT_UNAME  "
            ' Both values are escaped, and the two conditions must hold on the same row.
            sqlSQL = sqlSQL & " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "' AND USER_ID = '" & EscapeSql(strUID) & "'"
            dt = db.GetDataTable(sqlSQL)

            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                checkF = False
            Else
                checkF = True
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "CheckPoctUName", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking an update source of the device provided from POCT 
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="strPID">Patient ID</param>
    ''' <param name="checkF">Judgment result  true Manifest:false Innominate</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function CheckPoctPName(ByVal strSerialNo As String, _
             ByVal strPID As String, _
             ByRef checkF As Boolean) As Integer

        ' Works in two stages: the patient must exist in INF_PATIENT, and then the pair of serial
        ' number and SYNC_ID must be in METER_POCT_PNAME, so a patient deleted locally reports
        ' False even if the device list still has it.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String
        Dim recCount As Double

        Try
            ' Connect a database
            db.Connect()

            ' Delete frag to false if data is not in the inf_patient
            sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM INF_PATIENT  "
            sqlSQL = sqlSQL & " WHERE PATIENT_ID = '" & EscapeSql(strPID) & "'"
            dt = db.GetDataTable(sqlSQL)

            recCount = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))

            ' When the patient is missing, the device table is not queried at all.
            If (recCount = 0) Then
                checkF = False
            Else

                ' checking the PATIENT renewal
                sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM METER_POCT_PNAME  "
                ' SYNC_ID holds the patient ID, as UpdatePoctName writes it.
                sqlSQL = sqlSQL & " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "' AND SYNC_ID = '" & EscapeSql(strPID) & "'"
                dt = db.GetDataTable(sqlSQL)
                recCount = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))

                If (recCount = 0) Then
                    checkF = False
                Else
                    checkF = True
                End If
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "CheckPoctPName", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Initializing the POCT information update day and time
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="bUserFlg">User update flg</param>
    ''' <param name="bPatientFlg">Patient update flg</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function ClearIDPURenewalInf(ByVal strSerialNo As String, _
        ByVal bUserFlg As Boolean, ByVal bPatientFlg As Boolean) As Integer
        ' Clears the user date, the patient date or both in the device's POCT_ID_RENEWAL_INF row,
        ' depending on the two flags.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String
        Dim strLogMsg As String

        Try
            ' When both flags are False, 0 is returned without connecting.
            If (bUserFlg = False) And (bPatientFlg = False) Then
                Return ExitCodeNormal
            End If

            ' Connect a database
            db.Connect()

            ' Both flags set clear both columns in one UPDATE; otherwise the single column chosen
            ' by bUserFlg is cleared.
            If (bUserFlg = True) And (bPatientFlg = True) Then
                ' Updating the POCT information update day 
                sqlSQL = "UPDATE POCT_ID_RENEWAL_INF SET "
                sqlSQL &= " USER_UP_DATE    = '', "
                sqlSQL &= " PATIENT_UP_DATE = '' "
                sqlSQL &= " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                strLogMsg = "Update date for POCT_ID_RENEWAL_INF(USER_UP_DATE, PATIENT_UP_DATE) '" & strSerialNo & "'->''"
            Else
                ' Updating the POCT information update day 
                sqlSQL = "UPDATE POCT_ID_RENEWAL_INF SET "
                If (bUserFlg = True) Then
                    sqlSQL &= " USER_UP_DATE    = '' "
                    strLogMsg = "Update date for POCT_ID_RENEWAL_INF(USER_UP_DATE)  '" & strSerialNo & "'->''"
                Else
                    sqlSQL &= " PATIENT_UP_DATE = '' "
                    strLogMsg = "Update date for POCT_ID_RENEWAL_INF(PATIENT_UP_DATE)  '" & strSerialNo & "'->''"
                End If
                sqlSQL &= " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
            End If

            ' If no row exists for the serial number, the UPDATE changes nothing, yet the log line
            ' is still written.
            db.ExecuteSQL(sqlSQL)
            OutputLog(CLASS_NAME, "ClearIDPURenewalInf", MyLogInfo.LOG_INFO_2, strLogMsg)

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "ClearIDPURenewalInf", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''  Updating the POCT information update day and time
    ''' </summary>
    ''' <param name="strSerialNo">Device serial number</param>
    ''' <param name="bUserFlg">User update flg</param>
    ''' <param name="bPatientFlg">Patient update flg</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function UpdateIDPURenewalInf(ByVal strSerialNo As String, _
        ByVal bUserFlg As Boolean, ByVal bPatientFlg As Boolean) As Integer
        ' Sets the chosen renewal dates of a device's POCT_ID_RENEWAL_INF row to the current time,
        ' creating the row first if it is missing.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String
        Dim strLogMsg As String
        Dim strUpdDt As String
        Dim dRecNum As Double

        ' Taken once before the Try, so both columns and the log line carry the same 14-digit
        ' stamp.
        strUpdDt = Now().ToString("yyyyMMddHHmmss")

        Try
            ' When both flags are False, 0 is returned without connecting and without creating a
            ' row.
            If (bUserFlg = False) And (bPatientFlg = False) Then
                Return ExitCodeNormal
            End If

            ' Connect a database
            db.Connect()

            ' Checking data
            sqlSQL = "SELECT COUNT(*) AS REC_NUM FROM POCT_ID_RENEWAL_INF  "
            sqlSQL = sqlSQL & " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
            dt = db.GetDataTable(sqlSQL)

            dRecNum = Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))

            ' The serial's row is inserted first when it is missing, so the UPDATE below has a row
            ' to change.
            If (dRecNum = 0) Then
                sqlSQL = "INSERT INTO POCT_ID_RENEWAL_INF (SERIAL_NO) VALUES ('" & EscapeSql(strSerialNo) & "')"
                db.ExecuteSQL(sqlSQL)
            End If

            ' The choice of columns follows the same flag rules as ClearIDPURenewalInf, with the
            ' stamp in place of empty text.
            If (bUserFlg = True) And (bPatientFlg = True) Then
                ' Updating the POCT information update day 
                sqlSQL = "UPDATE POCT_ID_RENEWAL_INF SET "
                sqlSQL &= " USER_UP_DATE    = '" & strUpdDt & "', "
                sqlSQL &= " PATIENT_UP_DATE = '" & strUpdDt & "' "
                sqlSQL &= " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
                strLogMsg = "Update date for POCT_ID_RENEWAL_INF(USER_UP_DATE, PATIENT_UP_DATE)  '" & strSerialNo & "'->'" & strUpdDt & "'"
            Else
                ' Updating the POCT information update day 
                sqlSQL = "UPDATE POCT_ID_RENEWAL_INF SET "
                If (bUserFlg = True) Then
                    sqlSQL &= " USER_UP_DATE    = '" & strUpdDt & "' "
                    strLogMsg = "Update date for POCT_ID_RENEWAL_INF(USER_UP_DATE)  '" & strSerialNo & "'->'" & strUpdDt & "'"
                Else
                    sqlSQL &= " PATIENT_UP_DATE = '" & strUpdDt & "' "
                    strLogMsg = "Update date for POCT_ID_RENEWAL_INF(PATIENT_UP_DATE)  '" & strSerialNo & "'->'" & strUpdDt & "'"
                End If
                sqlSQL &= " WHERE SERIAL_NO = '" & EscapeSql(strSerialNo) & "'"
            End If

            db.ExecuteSQL(sqlSQL)
            OutputLog(CLASS_NAME, "UpdateIDPURenewalInf", MyLogInfo.LOG_INFO_2, strLogMsg)

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "UpdateIDPURenewalInf", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try

    End Function


    ''' <summary>
    '''   Update a day and time 
    ''' </summary>
    ''' <param name="strUserUpDate">User renewal day and time</param>
    ''' <param name="strPatientUpDate">Patient Renewal date and time</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetMasterRenewInfDate(ByRef strUserUpDate As String, _
                ByRef strPatientUpDate As String) As Integer

        ' Reads the renewal dates from the POCT_ID_RENEWAL_INF row keyed by strRepeat("-", 20)
        ' rather than by a device serial number; with no such row, both outputs are empty.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSQL As String

        Try
            ' Connect a database
            db.Connect()

            ' Obtaining the record from the table of a day by the renewal information 
            sqlSQL = "SELECT USER_UP_DATE, PATIENT_UP_DATE "
            sqlSQL &= " FROM POCT_ID_RENEWAL_INF "
            sqlSQL &= " WHERE SERIAL_NO = '" & strRepeat("-", 20) & "'"
            dt = db.GetDataTable(sqlSQL)

            ' Only the first row is read; no row at all leaves both outputs as empty text rather
            ' than Nothing.
            If (dt.Rows.Count > 0) Then
                strUserUpDate = NullConvert(dt.Rows(0).Item("USER_UP_DATE")) & ""
                strPatientUpDate = NullConvert(dt.Rows(0).Item("PATIENT_UP_DATE")) & ""
            Else
                strUserUpDate = ""
                strPatientUpDate = ""
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetMasterRenewInfDate", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try

    End Function

    ''' <summary>
    '''   Obtaining the recent reference day and time of the HCPs by an HCP from the INF_ MEAS_USER
    ''' </summary>
    ''' <param name="strMaxLastAccessDate">The recent reference day and time of the HCPs</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <remarks>
    ''' Creation     2010/10/08
    ''' </remarks>
    Public Function GetUserMaxLastAccessDate(ByRef strMaxLastAccessDate As String) As Integer
        ' Gives the latest LAST_ACCESS_DATETIME in the local INF_MEAS_USER that is not later than
        ' now, with the values compared as text against now in yyyyMMddHHmmss form.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Obtaining the recent reference day and time of the HCPs by an HCP from the INF_ MEAS_USER
            sqlSELECT = "SELECT MAX(LAST_ACCESS_DATETIME) AS MAX_LAST_ACCESS_DATETIME FROM INF_MEAS_USER WHERE LAST_ACCESS_DATETIME <= '" & Now.ToString("yyyyMMddHHmmss") & "'"
            dt = db.GetDataTable(sqlSELECT)

            ' MAX returns one row even for an empty table, with a NULL value that passes through
            ' NullConvert.
            If (dt.Rows.Count = 1) Then
                strMaxLastAccessDate = NullConvert(dt.Rows(0).Item("MAX_LAST_ACCESS_DATETIME")) & ""
            Else
                strMaxLastAccessDate = ""
            End If

            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetUserMaxLastAccessDate", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    ''' Obtain Staff information
    ''' </summary>
    ''' <param name="strDBPath">HCP access DB path</param>
    ''' <param name="strUserID">User ID</param>
    ''' <param name="tUserInfo">HCP information</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination</returns>
    ''' <returns>1 No data</returns>
    ''' <remarks>
    ''' Creation     2012/02/10
    ''' </remarks>
    Public Function GetKarteUserInfo(ByVal strDBPath As String, ByVal strUserID As String, ByRef tUserInfo As UserInfo) As Integer
        ' Reads one HCP from the linkage INF_MEAS_USER; the connection comes from this machine's
        ' option record.
        Dim dt As New DataTable
        Dim sqlSQL As String
        Dim infkarteOptionData As DataInfKarteOptionDao.InfkarteOption

        ' Get condition of search
        infkarteOptionData = GetInfkarteOptionRec()
        ' Without an option record, -1 is returned before the Try, so nothing is logged.
        If infkarteOptionData Is Nothing Then
            Return ExitCodeAbnormal
        End If


        Try
            ' The option record is read a second time here, and this copy is the one used to
            ' connect.
            Dim optionData As DataInfKarteOptionDao.InfkarteOption = GetInfkarteOptionRec()

            If optionData Is Nothing Then
                Return ExitCodeAbnormal
            End If

            ' Connectable via a database
            _dbKarte = New DBCommonKarte()
            _dbKarte.Connect(optionData)

            ' Obtaining the record of the HCPs
            sqlSQL = "SELECT * FROM INF_MEAS_USER WHERE USER_ID = '" & EscapeSql(strUserID) & "'"
            dt = _dbKarte.GetDataTable(sqlSQL, False)
            ' Exactly one row fills tUserInfo and returns 0; zero rows or several rows clear every
            ' field and return HIT_NONE.
            If dt.Rows.Count = 1 Then
                ' Unlike the list readers, UserKana here comes from USER_KANANAME, and LastUpdDate
                ' keeps its raw 14-character form.
                tUserInfo.UserID = NullConvert(dt.Rows(0).Item("USER_ID")) & ""
                tUserInfo.UserName = NullConvert(dt.Rows(0).Item("USER_NAME")) & ""
                tUserInfo.UserKana = NullConvert(dt.Rows(0).Item("USER_KANANAME")) & ""
                tUserInfo.UserType = NullConvert(dt.Rows(0).Item("USER_TYPE")) & ""
                tUserInfo.LastUpdDate = NullConvert(dt.Rows(0).Item("LAST_ACCESS_DATETIME")) & ""
                tUserInfo.UserStartDate = NullConvert(dt.Rows(0).Item("USE_START_DATE")) & ""
                tUserInfo.UserEndDate = NullConvert(dt.Rows(0).Item("USE_END_DATE")) & ""
                tUserInfo.UpdateDate = NullConvert(dt.Rows(0).Item("UPDATE_DATE")) & ""
                _dbKarte.Disconnect()
                Return ExitCodeNormal
            Else
                ' Every field is set to empty text, so the caller never sees values left from an
                ' earlier user.
                tUserInfo.UserID = ""
                tUserInfo.UserName = ""
                tUserInfo.UserKana = ""
                tUserInfo.UserType = ""
                tUserInfo.LastUpdDate = ""
                tUserInfo.UserStartDate = ""
                tUserInfo.UserEndDate = ""
                tUserInfo.UpdateDate = ""
                ' Dispose a database
                _dbKarte.Disconnect()
                Return HIT_NONE
            End If

        Catch ex As Exception
            Try
                ' Dispose a database
                _dbKarte.Disconnect()

            Catch exc As Exception
            End Try
            OutputLog(CLASS_NAME, "GetKarteUserInfo", MyLogInfo.LOG_ERROR_1, ex.Message)
            Message = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try

    End Function

    ''' <summary>
    '''   Checking if a record is made ready for the HCPs in the INF_ MEAS_USER of the HCP information list provided from POCT
    ''' </summary>
    ''' <param name="strUserID">User ID</param>
    ''' <param name="bExistFlg">Whether the data exists range:0:absent 1:present</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2011/01/20
    ''' </remarks>
    Public Function IsExistSVUser(ByVal strUserID As String, _
                                ByRef bExistFlg As Boolean) As Integer

        ' Reports whether the local INF_MEAS_USER holds the user ID; bExistFlg is written only on
        ' the 0 path.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Executing searching the record
            sqlSELECT = "SELECT COUNT(*) AS REC_NUM FROM INF_MEAS_USER "
            sqlSELECT = sqlSELECT & " WHERE USER_ID = '" & EscapeSql(strUserID) & "' "
            dt = db.GetDataTable(sqlSELECT)
            ' Any non-zero count sets the flag, so a duplicated ID still counts as existing.
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                bExistFlg = False
            Else
                bExistFlg = True
            End If
            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception

            End Try
            OutputLog(CLASS_NAME, "IsExistSVUser", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking if Patient Sync Table is exist
    ''' </summary>
    ''' <param name="strByotoID">Byoto ID</param>
    ''' <param name="bExistFlg">Whether the data exists range:0:absent 1:present</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/18
    ''' </remarks>
    Public Function IsExistPatientSyncTable(ByVal strByotoID As String, _
                                ByRef bExistFlg As Boolean) As Integer

        ' Reports whether WORK_POCT_PNAME_SYNC holds any row for the byoto; if the table itself is
        ' absent, the query fails and the result is -1.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Executing searching the record
            sqlSELECT = "SELECT COUNT(*) AS REC_NUM FROM WORK_POCT_PNAME_SYNC WHERE BYOTO_ID = '" & EscapeSql(strByotoID) & "'"
            dt = db.GetDataTable(sqlSELECT)
            ' Any non-zero count sets bExistFlg to True.
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                bExistFlg = False
            Else
                bExistFlg = True
            End If
            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception

            End Try
            OutputLog(CLASS_NAME, "IsExistPatientSyncTable", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Checking if HCP Sync Table is exist
    ''' </summary>
    ''' <param name="bExistFlg">Whether the data exists range:0:absent 1:present</param>
    ''' <returns>0 Normal</returns>
    ''' <returns>-1 Exceptional termination(Die a database)</returns>
    ''' <remarks>
    ''' Creation     2010/10/18
    ''' </remarks>
    Public Function IsExistUserSyncTable(ByRef bExistFlg As Boolean) As Integer

        ' There is no byoto filter here: any row at all in WORK_POCT_UNAME_SYNC sets bExistFlg.
        Dim db As New DBCommon()
        Dim dt As New DataTable
        Dim sqlSELECT As String

        Try
            ' Connect a database
            db.Connect()

            ' Executing searching the record
            sqlSELECT = "SELECT COUNT(*) AS REC_NUM FROM WORK_POCT_UNAME_SYNC "
            dt = db.GetDataTable(sqlSELECT)
            ' An empty table gives False, and a query failure gives -1 with the flag left unset.
            If (Text.NullConvertZero(dt.Rows(0).Item("REC_NUM"))) = 0 Then
                bExistFlg = False
            Else
                bExistFlg = True
            End If
            ' Dispose a database
            db.Disconnect()

            Return ExitCodeNormal
        Catch ex As Exception
            Try
                ' Dispose a database
                db.Disconnect()

            Catch exc As Exception

            End Try
            OutputLog(CLASS_NAME, "IsExistUserSyncTable", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return ExitCodeAbnormal
        End Try
    End Function

    ''' <summary>
    '''   Obtain record of KarteOption Information 
    ''' </summary>
    ''' <remarks>
    ''' Creation     2011/7/1
    ''' </remarks>
    Public Function GetInfkarteOptionRec() As DataInfKarteOptionDao.InfkarteOption
        ' Loads the INF_KARTE_OPTION record keyed by this computer's name, so each workstation has
        ' its own linkage settings; Nothing means the record is missing or could not be read, with
        ' the reason in Message.
        Dim db As New DBCommon()
        Dim infkarteOptionData As DataInfKarteOptionDao.InfkarteOption

        Try
            ' Connect a database
            db.Connect()

            ' Obtaining the record from the INF_ KARTE_ OPTION table
            Using dao As New DataInfKarteOptionDao(db)
                ' System.Environment.MachineName supplies the key, so renaming the computer
                ' changes which record is loaded.
                dao.LoadByTemId(System.Environment.MachineName)
                infkarteOptionData = dao.GetRecord()
            End Using

            ' A missing record is reported as Nothing with its own message, which differs from the
            ' connection-failure text below.
            If (infkarteOptionData Is Nothing) Then
                ' Dispose a database
                db.Disconnect()
                mMessage = "KartePatient information is not registered to INF_KARTE_OPTION table."
                Return Nothing
            End If

            ' Dispose a database
            db.Disconnect()

            ' The record is returned only after the connection is closed, so callers open their
            ' own linkage connection from it.
            Return infkarteOptionData
        Catch ex As Exception
            db.Disconnect()
            ' Callers treat Nothing as failure; most return -1 at once, while UpdateInfPatient and
            ' UpdateInfMeasUser skip the linkage work instead.
            OutputLog(CLASS_NAME, "GetInfkarteOptionRec", MyLogInfo.LOG_ERROR_1, ex.Message)
            mMessage = "Unable to connect database. Check database and network."
            Return Nothing
        End Try
    End Function
#End Region

End Class
