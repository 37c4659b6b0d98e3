' Reads and writes the auto-print flag for the computer the program runs on, matching its
' INF_POCT_ENVIRONMENT row by a TERM_ID equal to the machine name. GetAutoPrintInfo loads the row
' through InfPoctEnvironmentDao and defaults the flag to "0". UpdateAutoPrintInfo writes the flag
' with a single UPDATE inside a transaction. Both return 0 or -1 and, on failure, log the error
' and set Message.
Option Explicit On

Imports CALRITIX.Common


Public Class MyAutoPrintSetting
    '------------------------------------------------------------------------------
    '機能：ハス衬クラス
    '引数：なし
    '戻値：なし
    '備考：
    '------------------------------------------------------------------------------
    Const CLASS_NAME As String = "MyAutoPrintSetting"                        'NQq@nbVGAtwbcN

#Region "vcf[^錾"
    Private mMessage As String
    Public Property Message() As String
        Get
            Return CStr(mMessage)
        End Get
        Set(ByVal Value As String)
            mMessage = Value
        End Set
    End Property

#End Region

#Region "This region is auto print info method."
    ''' <summary>
    ''' Holds the flag as text, exactly as stored; this class itself only ever sets "0", and other
    ''' values come from the table or the caller.
    ''' </summary>
    Public Structure AutoPrintInfo                                      ' Z[ŃCAEg̃o[XXV̎̃N饹

        Public AutoPrintFlg As String                                   ' Z[ŃCAEg̃o[XXVfAt
    End Structure


    '------------------------------------------------------------------------------
    '@\FZ[ŃCAEg̃o[XXV擾
    '@Rbp@GetAutoPrintInfo
    '@
    '@Ԓl@ 0F @1Fs
    '@οF
    Public Function GetAutoPrintInfo(ByRef tAutoPrintInfo As AutoPrintInfo) As Integer

        Dim objDB As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dt As DataTable = New DataTable

        Try
            ' o[LbV
            InitAutoPrintInfo(tAutoPrintInfo)

            objDB.Connect()                                                         'DBڑ

            ' Using disposes the DAO before the connection is closed on the success path.
            Using objInfPoctEnvironmentDao As InfPoctEnvironmentDao = New InfPoctEnvironmentDao(objDB)
                objInfPoctEnvironmentDao.Loadbyp(Environment.MachineName)

                ' A machine with no row reads as "0"; otherwise only the first loaded record is
                ' used.
                If objInfPoctEnvironmentDao.RecordCount = 0 Then
                    tAutoPrintInfo.AutoPrintFlg = "0"                               ' 擾Ώۃf[^0
                Else
                    Dim tDataInfPoctEnv As InfPoctEnvironmentDao.DataInfPoctEnv = New InfPoctEnvironmentDao.DataInfPoctEnv()

                    tDataInfPoctEnv = objInfPoctEnvironmentDao.DataInfPoctEnvs(0)

                    tAutoPrintInfo.AutoPrintFlg = tDataInfPoctEnv.AutoPrintFlg                    ' Z[ŃCAEg̃o[XXVfAt
                End If
            End Using

            objDB.Disconnect()                                                      'DB ؒf

            GetAutoPrintInfo = 0
        Catch ex As Exception
            Try
                'ؒf
                objDB.Disconnect()                                                  'DB ؒf
            Catch ex1 As Exception
            End Try

            OutputLog(CLASS_NAME, "GetAutoPrintInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."

            GetAutoPrintInfo = -1
        End Try

    End Function

    '------------------------------------------------------------------------------
    '@\FZ[ŃCAEg̃o[XXV
    '@Rbp@UpdateAutoPrintInfo
    '@^F Z[ŃCAEg̃o[XXVfAt
    '@Ԓl@ 0F @1Fs
    '@οF
    Public Function UpdateAutoPrintInfo(ByRef tAutoPrintInfo As AutoPrintInfo) As Integer

        Dim objDB As CALRITIX.Common.DBCommon = New CALRITIX.Common.DBCommon
        Dim dt As DataTable = New DataTable
        Dim strMess As String

        Try
            objDB.Connect()                                                         'DBڑ

            objDB.BeginTransaction()

            ' XV
            strMess = "UPDATE INF_POCT_ENVIRONMENT SET "
            ' The flag is quoted with single quotes doubled, and the WHERE clause matches this
            ' machine's row only. The number of changed rows is not checked, so a machine without
            ' a row still gets 0.
            strMess = strMess & " AUTO_PRINT_FLG = '" & Replace(tAutoPrintInfo.AutoPrintFlg, "'", "''") & "' "
            strMess = strMess & " WHERE TERM_ID = '" & Environment.MachineName & "'"

            objDB.ExecuteSQL(strMess)

            ' ƏI
            objDB.CommitTransaction()

            objDB.Disconnect()                                                      'DB ؒf

            UpdateAutoPrintInfo = 0
        Catch ex As Exception
            ' Errors from the rollback and disconnect are swallowed, so the original exception is
            ' the one logged before -1 is returned.
            Try
                ' Q
                objDB.RollbackTransaction()

                'ؒf
                objDB.Disconnect()                                                  'DB ؒf
            Catch ex1 As Exception
            End Try

            OutputLog(CLASS_NAME, "UpdateAutoPrintInfo", 1, ex.Message)
            Message = "Unable to connect database. Check database and network."

            UpdateAutoPrintInfo = -1
        End Try

    End Function

    '------------------------------------------------------------------------------
    '@\FZ[ŃCAEg̃o[XXV
    '@Rbp@InitAutoPrintInfo
    '@^F
    '@οF
    Private Sub InitAutoPrintInfo(ByRef tAutoPrintInfo As AutoPrintInfo)

        ' The same "0" default that GetAutoPrintInfo uses for a missing row.
        tAutoPrintInfo.AutoPrintFlg = "0"                                           ' Z[ŃCAEg̃o[XXVfAt

    End Sub

#End Region
End Class
