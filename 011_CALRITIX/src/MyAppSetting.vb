' Loads and saves per-terminal settings held in INF_POCT_ENVIRONMENT, using AppSetInfo records
' that carry a terminal ID, a ward ID and name, and eight one-character approval flags. GetAppInfo
' reads every terminal row and splits its APPROVAL_SETTING text into the eight flags. It then
' looks up each ward name in a second pass and falls back to ward "9999" when no name is found.
' UpdateAppInfo joins the eight flags back into one string per terminal and writes them all in one
' transaction. Both open and close their own DBCommon connection, return 0 or -1, and on failure
' log the error and set Message.
Option Explicit On

Imports CALRITIX.Common


Public Class MyAppSetting
    '------------------------------------------------------------------------------
    '機能：ハス衬クラス
    '引数：なし
    '戻値：なし
    '備考：
    '------------------------------------------------------------------------------
    Const CLASS_NAME As String = "MyAppSetting"                        'NQq@nbVGAtwbcN

#Region "vcf[^錾"
    Private mMessage As String
    ''' <summary>
    ''' Text to show after a failed call; both methods set it on failure and never clear it on
    ''' success, so it only means something right after a -1 return.
    ''' </summary>
    Public Property Message() As String
        Get
            Return CStr(mMessage)
        End Get
        Set(ByVal Value As String)
            mMessage = Value
        End Set
    End Property


#End Region


#Region "This region is app info method."

    ''' <summary>
    ''' Value type, so reading tAppInfo(i) yields a copy, and changing a field means copying,
    ''' editing and storing back into the list, as the ward pass in GetAppInfo does.
    ''' ApprovalSetting1 to ApprovalSetting8 hold the characters of the stored APPROVAL_SETTING text
    ''' in order.
    ''' </summary>
    Public Structure AppSetInfo     '׸ދN饹

        Private _TermId As String
        Public Property TermId() As String                                                ' [xq@ID
            Get
                Return _TermId
            End Get
            Set(ByVal value As String)
                _TermId = value
            End Set
        End Property

        Public ByotoId As String                                                          ' laxIᎯ
        Public ByotoName As String

        Public ApprovalSetting1 As String                                                 '  Ƒ1
        Public ApprovalSetting2 As String                                                 '  Ƒ2
        Public ApprovalSetting3 As String                                                 '  Ƒ3
        Public ApprovalSetting4 As String                                                 '  Ƒ4
        Public ApprovalSetting5 As String                                                 '  Ƒ5
        Public ApprovalSetting6 As String                                                 '  Ƒ6
        Public ApprovalSetting7 As String                                                 '  Ƒ7
        Public ApprovalSetting8 As String                                                 '  Ƒ8

    End Structure

    '------------------------------------------------------------------------------
    '@\F[U[ݒ擾
    '@Rbp@GetAppInfo
    '@
    '@Ԓl@ 0F @1Fs
    '@οF
    Public Function GetAppInfo(ByRef tAppInfo As List(Of AppSetInfo)) As Integer

        ' ف DB ف
        Dim objDB As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dt As DataTable = New DataTable
        Dim strMess As String                                                               '֐

        Dim i As Integer                                                                    '[vp

        ' Results are appended to tAppInfo, which must already exist. The list is not cleared, and
        ' the ward pass below also runs over any entries already in it. Entries added before a
        ' failure stay in the list after -1 is returned.
        Try
            '҃f[^ރi[
            objDB.Connect()                                                         'DBڑ

            ' [U[̏ݒ
            strMess = "SELECT INF_POCT_ENVIRONMENT.* ,INF_POCT_TERM_LOCATION.BYOTO_ID "
            ' LEFT JOIN keeps terminals that have no location row, so they are still listed.
            strMess = strMess & " FROM INF_POCT_ENVIRONMENT"
            strMess = strMess & " LEFT JOIN INF_POCT_TERM_LOCATION"
            strMess = strMess & " ON INF_POCT_ENVIRONMENT.TERM_ID = INF_POCT_TERM_LOCATION.TERM_ID "
            strMess = strMess & " ORDER BY INF_POCT_ENVIRONMENT.TERM_ID "

            ' e[u
            dt = objDB.GetDataTable(strMess)

            ' With no terminal rows at all, one default record is built for this machine: ward
            ' "9999" with the not-set label and all eight flags "1".
            If dt.Rows.Count = 0 Then
                Dim tRecord As AppSetInfo
                tRecord.TermId = Environment.MachineName
                tRecord.ByotoId = "9999"
                tRecord.ByotoName = "Ward is not set."
                tRecord.ApprovalSetting1 = Mid("11111111", 1, 1)                            '  Ƒ1
                tRecord.ApprovalSetting2 = Mid("11111111", 2, 1)                            '  Ƒ2
                tRecord.ApprovalSetting3 = Mid("11111111", 3, 1)                            '  Ƒ3
                tRecord.ApprovalSetting4 = Mid("11111111", 4, 1)                            '  Ƒ4
                tRecord.ApprovalSetting5 = Mid("11111111", 5, 1)                            '  Ƒ5
                tRecord.ApprovalSetting6 = Mid("11111111", 6, 1)                            '  Ƒ6
                tRecord.ApprovalSetting7 = Mid("11111111", 7, 1)                            '  Ƒ7
                tRecord.ApprovalSetting8 = Mid("11111111", 8, 1)                            '  Ƒ8

                tAppInfo.Add(tRecord)
            Else
                Dim tRecord As AppSetInfo
                For i = 0 To dt.Rows.Count - 1
                    ' [U[̏
                    Dim strApprovalSetting As String = "11111111"
                    strApprovalSetting = CALRITIX.Common.Text.NullConvert(dt.Rows(i)("APPROVAL_SETTING"))

                    ' A fresh record for each row, so ByotoName starts empty and nothing carries
                    ' over from the previous terminal.
                    tRecord = New AppSetInfo()
                    tRecord.TermId = CALRITIX.Common.Text.NullConvert(dt.Rows(i)("TERM_ID"))
                    tRecord.ByotoId = CALRITIX.Common.Text.NullConvert(dt.Rows(i)("BYOTO_ID"))

                    ' Mid returns "" when the start is past the end of the text, so a short value
                    ' leaves later flags empty, and only flags 7 and 8 get a default. Example:
                    ' "101101" gives flags 1 to 6 as 1,0,1,1,0,1 and flags 7 and 8 as "1". An
                    ' empty value leaves flags 1 to 6 empty.
                    tRecord.ApprovalSetting1 = Mid(strApprovalSetting, 1, 1)                        '  Ƒ1
                    tRecord.ApprovalSetting2 = Mid(strApprovalSetting, 2, 1)                        '  Ƒ2
                    tRecord.ApprovalSetting3 = Mid(strApprovalSetting, 3, 1)                        '  Ƒ3
                    tRecord.ApprovalSetting4 = Mid(strApprovalSetting, 4, 1)                        '  Ƒ4
                    tRecord.ApprovalSetting5 = Mid(strApprovalSetting, 5, 1)                        '  Ƒ5
                    tRecord.ApprovalSetting6 = Mid(strApprovalSetting, 6, 1)                        '  Ƒ6
                    ' These length checks give flags 7 and 8 a default of "1" for six-character
                    ' values; saving such a record through UpdateAppInfo then stores all eight
                    ' characters.
                    If Len(strApprovalSetting) >= 7 Then
                        tRecord.ApprovalSetting7 = Mid(strApprovalSetting, 7, 1)                        '  Ƒ7
                    Else
                        tRecord.ApprovalSetting7 = "1"                                                  '  Ƒ7
                    End If
                    If Len(strApprovalSetting) >= 8 Then
                        tRecord.ApprovalSetting8 = Mid(strApprovalSetting, 8, 1)                        '  Ƒ8
                    Else
                        tRecord.ApprovalSetting8 = "1"                                                  '  Ƒ8
                    End If


                    tAppInfo.Add(tRecord)

                Next ' For i = 0 To dt.Rows.Count - 1
            End If

            ' The second pass covers the whole list; IDs that are empty or already "9999" skip the
            ' name lookup.
            For i = 0 To tAppInfo.Count - 1
                If tAppInfo(i).ByotoId <> String.Empty Then
                    If tAppInfo(i).ByotoId <> "9999" Then
                        ' a於擾
                        strMess = "SELECT BYOTO_NAME "
                        strMess = strMess & " FROM INF_POCT_BYOTO"
                        ' Single quotes in the ID are doubled so the value stays inside the SQL
                        ' string literal.
                        strMess = strMess & " WHERE BYOTO_ID = '" & Replace(tAppInfo(i).ByotoId, "'", "''") & "'"

                        ' e[u
                        dt = objDB.GetDataTable(strMess)

                        ' Only the first matching ward row is used; with no match ByotoName stays
                        ' empty and the fallback below applies.
                        If dt.Rows.Count > 0 Then
                            Dim tRecord As AppSetInfo
                            tRecord = New AppSetInfo()
                            tRecord = tAppInfo(i)
                            tRecord.ByotoName = CALRITIX.Common.Text.NullConvert(dt.Rows(0)("BYOTO_NAME"))
                            tAppInfo(i) = tRecord
                        End If
                    End If
                End If
                ' Any record still without a name is reset to ward "9999" with the not-set label.
                ' This covers an empty ID, an ID of "9999", an ID unknown in INF_POCT_BYOTO, or an
                ' empty stored name. After this loop every entry in the list has a non-empty name.
                If tAppInfo(i).ByotoName = String.Empty Then
                    Dim tRecord As AppSetInfo
                    tRecord = New AppSetInfo()
                    tRecord = tAppInfo(i)
                    tRecord.ByotoId = "9999"
                    tRecord.ByotoName = "Ward is not set."
                    tAppInfo(i) = tRecord

                End If
            Next
            objDB.Disconnect()                                                      'DB ؒf

            GetAppInfo = 0
        Catch ex As Exception
            ' The disconnect in the error path has its own Try, so a second failure cannot replace
            ' the original exception, whose message is the one logged.
            Try
                'ؒf
                objDB.Disconnect()                                                  'DB ؒf
            Catch ex1 As Exception
            End Try


            OutputLog(CLASS_NAME, "GetAppInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."

            GetAppInfo = -1
        End Try

    End Function

    '------------------------------------------------------------------------------
    '@\F[U[o^
    '@Rbp@UpdateAppInfo
    '@̐F
    '@Ԓl@ 0F @1Fs
    '@οF
    Public Function UpdateAppInfo(ByRef tAppInfo As List(Of AppSetInfo)) As Integer
        ' ف DB ف
        Dim objDB As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dt As DataTable = New DataTable
        Dim strMess As String                                                           '֐
        Dim i As Integer                                                                '[vp

        Dim strApprovalSetting As String

        ' All updates share one transaction. An exception on any terminal calls
        ' RollbackTransaction for the earlier updates in it and returns -1.
        Try
            objDB.Connect()                                                             'DBڑ

            objDB.BeginTransaction()

            For i = 0 To tAppInfo.Count - 1

                ' Flags are joined in order 1 to 8, mirroring the split in GetAppInfo. An empty or
                ' Nothing flag adds no character, so the stored text gets shorter and later flags
                ' shift left on the next read. Example: flags 1,1,"",1,1,1,1,1 are stored as
                ' "1111111".
                strApprovalSetting = tAppInfo(i).ApprovalSetting1                       '  Ƒ1
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting2  '  Ƒ2
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting3  '  Ƒ3
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting4  '  Ƒ4
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting5  '  Ƒ5
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting6  '  Ƒ6
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting7  '  Ƒ7
                strApprovalSetting = strApprovalSetting & tAppInfo(i).ApprovalSetting8  '  Ƒ8

                strMess = "UPDATE INF_POCT_ENVIRONMENT SET "
                strMess = strMess & " APPROVAL_SETTING = '" & Replace(strApprovalSetting, "'", "''") & "' "
                ' Only existing rows change: a TermId with no INF_POCT_ENVIRONMENT row matches
                ' nothing, and no row is inserted.
                strMess = strMess & " WHERE TERM_ID = '" & Replace(tAppInfo(i).TermId, "'", "''") & "' "

                objDB.ExecuteSQL(strMess)

            Next

            '۱
            objDB.CommitTransaction()

            objDB.Disconnect()                                                      'DB ؒf

            UpdateAppInfo = 0
        Catch ex As Exception
            Try
                ' Q
                objDB.RollbackTransaction()

                'ؒf
                objDB.Disconnect()                                                  'DB ؒf
            Catch ex1 As Exception
            End Try

            OutputLog(CLASS_NAME, "UpdateAppInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."

            UpdateAppInfo = -1
        End Try

    End Function

    '------------------------------------------------------------------------------
    '@\F[U[ݒXV
    '@Rbp@InitAppInfo
    '@^F
    '@οF
    Private Sub InitAppInfo(ByRef tAppInfo As MyAppSetting.AppSetInfo)

        ' Sets the eight flags to "1", the same defaults the empty-table branch of GetAppInfo
        ' uses; the terminal and ward fields are left as they were.
        tAppInfo.ApprovalSetting1 = Mid("11111111", 1, 1)                                    '  Ƒ1
        tAppInfo.ApprovalSetting2 = Mid("11111111", 2, 1)                                    '  Ƒ2
        tAppInfo.ApprovalSetting3 = Mid("11111111", 3, 1)                                    '  Ƒ3
        tAppInfo.ApprovalSetting4 = Mid("11111111", 4, 1)                                    '  Ƒ4
        tAppInfo.ApprovalSetting5 = Mid("11111111", 5, 1)                                    '  Ƒ5
        tAppInfo.ApprovalSetting6 = Mid("11111111", 6, 1)                                    '  Ƒ6
        tAppInfo.ApprovalSetting7 = Mid("11111111", 7, 1)                                    '  Ƒ7
        tAppInfo.ApprovalSetting8 = Mid("11111111", 8, 1)                                    '  Ƒ8

    End Sub

#End Region


End Class
