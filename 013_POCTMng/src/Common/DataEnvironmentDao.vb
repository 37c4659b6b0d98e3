' Loads the settings row of a terminal from INF_ENVIRONMENT into the public DataEnvironments list
' and fills defaults into the columns that come back empty. LoadByTermId runs the query and hands
' the result to SetDataTable, which builds a new list. SetRecord replaces the list, or its
' contents, with values supplied by the caller, and GetRecord and GetRecordCount read it. IsExist
' asks the database directly whether a row exists for a terminal and does not look at the list. No
' method shown here writes to the table.
Imports POCTMng.Common
Namespace Common

''' <summary>
''' テーブル名  : INF_ENVIRONMENT
''' </summary>
''' <remarks></remarks>
Public Class DataEnvironmentDao
    Inherits BaseDao
    ''' <summary>
    ''' One settings row of INF_ENVIRONMENT, with every setting held as a string, including flags
    ''' and counts.
    ''' </summary>
    Class DataEnvironment
        Public TermId As String
        Public MailAddr As String
        Public PrintName As String
        Public PrintCount As String
        Public PrintPreview As String
        Public StartLock As String
        Public MailSend As String
        Public AutoSave As String
        Public AutoDisp As String
        Public JikanGraphLine As String
        Public Password As String
        Public ReturnPrint As String
        Public MailAttach As String
        Public Hl7SavePath As String
        Public SmbgGridMode As String
        Public ReplicaSavePath As String
        Public SelectPatientDisp As String
        Public FormCenteringDisp As String
        Public OldDataDelete As String
        Public EndDbBackUp As String
        Public EndDbCompact As String
        Public JikanGraphSd As String
        Public EndOldDataDelete As String
        Public CommentSave As String
        Public AutoPdf As String
        Public AutoJpeg As String
        Public AutoSyncClock As String
        Public Sp2SortCol As String
        Public Sp2SortOrder As String
        Public Sp2SortHidden As String
        Public ReturanPrint2 As String
        Public MailAttach2 As String
        Public AutoPdf2 As String
        Public AutoJpeg2 As String
        Public DailyGraphHikakuStyle As String
        Public CsvSavePath As String
        Public CsvSavePath2 As String
        Public AllDownload As String
        Public AutoDtRevision As String
        Public AutoMeterTbSync As String
        Public AutoMeterMtSync As String
        Public AutoMeterHlSync As String
        Public ContentsPath As String
        Public LockStatus As String
        Public AutoSoftKeyBoad As String
        Public AutoSave2 As String
        Public AllDownLoad2 As String
        Public TrendGraphHikakuStyle As String
        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. Every field is a String, and strings are
        ''' immutable, so changing a field on the copy leaves the original unchanged.
        ''' </summary>
        Public Function Clone() As DataEnvironment
            Return MemberwiseClone()
        End Function
    End Class

    Public DataEnvironments As List(Of DataEnvironment)
    Private Const INIT_AUTO_SOFTKEYBOAD As String = "0"
    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     件数取得処理 </summary>
    ''' <returns>データ件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Function GetRecordCount() As Integer
        ' Returns the number of rows in the list, which is 0 when LoadByTermId found no row for
        ' the terminal. It throws if neither a load nor SetRecord(List) has set the list.
        Return DataEnvironments.Count
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     データ設定処理処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub SetRecord(ByVal prmDataEnvironments As List(Of DataEnvironment))
        ' Holds the caller's list object itself, so later changes made through either reference
        ' are shared.
        DataEnvironments = prmDataEnvironments
    End Sub

    ''' <summary>
    ''' Leaves exactly one record in the list. The list must already exist, and if it came from
    ''' SetRecord(List), the caller's own list is cleared too.
    ''' </summary>
    Public Sub SetRecord(ByVal EnvRec As DataEnvironment)
        DataEnvironments.Clear()
        DataEnvironments.Add(EnvRec)
    End Sub

    Public Function GetRecord(ByVal prmIdx As Integer) As DataEnvironment
        ' prmIdx must lie from 0 to GetRecordCount() - 1, otherwise List.Item throws.
        Return DataEnvironments.Item(prmIdx)
    End Function


    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     Load処理 </summary>
    ''' <param name="prmTermId">条件       :  TERMNAL ID</param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub LoadByTermId(ByVal prmTermId As String)
        Dim SQL As String = ""

        ' Single quotes in the id are doubled so the value stays inside the SQL literal.
        SQL = "SELECT * FROM INF_ENVIRONMENT " & " WHERE TERM_ID='" & Replace(prmTermId, "'", "''") & "'"
        My.Application.DB.GetDataTable(SQL)
        ' SetDataTable replaces DataEnvironments with a new list built only from the rows of this
        ' terminal.
        SetDataTable(My.Application.DB.GetDataTable(SQL))

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     存在チェック処理 </summary>
    ''' <param name="prmTermId"></param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Private Function IsExist(ByVal prmTermId As String) As Boolean
        Dim SQL As String = ""
        Dim Dt As DataTable

        ' The function name serves as its return variable, so False is returned unless the query
        ' finds at least one row.
        IsExist = False
        SQL = "SELECT * FROM INF_ENVIRONMENT " &
               " WHERE TERM_ID='" & Replace(prmTermId, "'", "''") & "'"

        Dt = My.Application.DB.GetDataTable(SQL)
        ' Any number of matching rows above zero counts as existing.
        If Dt.Rows.Count > 0 Then
            IsExist = True
        End If
    End Function

    Private Sub SetDataTable(ByVal DbData As DataTable)
        DataEnvironments = New List(Of DataEnvironment)

        For i = 0 To DbData.Rows.Count - 1
            Dim row As New DataEnvironment
            ' TERM_ID is read without Text.NullConvert, while every other column goes through it.
            row.TermId = DbData.Rows(i)("TERM_ID")
            row.MailAddr = Text.NullConvert(DbData.Rows(i)("MAIL_ADDR"))
            row.PrintName = Text.NullConvert(DbData.Rows(i)("PRINTER_NAME"))
            row.PrintCount = Text.NullConvert(DbData.Rows(i)("PRINT_COUNT"))
            row.PrintPreview = Text.NullConvert(DbData.Rows(i)("PRINT_PREVIEW"))
            row.StartLock = Text.NullConvert(DbData.Rows(i)("START_LOCK"))
            row.MailSend = Text.NullConvert(DbData.Rows(i)("MAIL_SEND"))
            row.AutoSave = Text.NullConvert(DbData.Rows(i)("AUTO_SAVE"))
            row.AutoDisp = Text.NullConvert(DbData.Rows(i)("AUTO_DISP"))
            row.JikanGraphLine = Text.NullConvert(DbData.Rows(i)("JIKAN_GRAPH_LINE"))
            row.Password = Text.NullConvert(DbData.Rows(i)("PASSWORD"))
            row.ReturnPrint = Text.NullConvert(DbData.Rows(i)("RETURN_PRINT"))
            row.MailAttach = Text.NullConvert(DbData.Rows(i)("MAIL_ATTACH"))
            row.Hl7SavePath = Text.NullConvert(DbData.Rows(i)("HL7_SAVE_PATH"))
            row.SmbgGridMode = Text.NullConvert(DbData.Rows(i)("SMBG_GRID_MODE"))
            row.ReplicaSavePath = Text.NullConvert(DbData.Rows(i)("REPLICA_SAVE_PATH"))
            row.SelectPatientDisp = Text.NullConvert(DbData.Rows(i)("SELECT_PATIENT_DISP"))
            row.FormCenteringDisp = Text.NullConvert(DbData.Rows(i)("FORM_CENTERING_DISP"))
            row.OldDataDelete = Text.NullConvert(DbData.Rows(i)("OLDDATA_DELETE"))
            row.EndDbBackUp = Text.NullConvert(DbData.Rows(i)("END_DB_BACKUP"))
            row.JikanGraphSd = Text.NullConvert(DbData.Rows(i)("JIKAN_GRAPH_SD"))
            row.EndOldDataDelete = Text.NullConvert(DbData.Rows(i)("END_OLDDATA_DELETE"))
            row.CommentSave = Text.NullConvert(DbData.Rows(i)("COMMENT_SAVE"))
            row.AutoPdf = Text.NullConvert(DbData.Rows(i)("AUTO_PDF"))
            row.AutoJpeg = Text.NullConvert(DbData.Rows(i)("AUTO_JPEG"))
            row.AutoSyncClock = Text.NullConvert(DbData.Rows(i)("AUTO_SYNC_CLOCK"))
            row.Sp2SortCol = Text.NullConvert(DbData.Rows(i)("SP2_SORT_COL"))
            row.Sp2SortOrder = Text.NullConvert(DbData.Rows(i)("SP2_SORT_ORDER"))
            row.Sp2SortHidden = Text.NullConvert(DbData.Rows(i)("SP2_COL_HIDDEN"))
            row.ReturanPrint2 = Text.NullConvert(DbData.Rows(i)("RETURN_PRINT2"))
            row.MailAttach2 = Text.NullConvert(DbData.Rows(i)("MAIL_ATTACH2"))
            row.AutoPdf2 = Text.NullConvert(DbData.Rows(i)("AUTO_PDF2"))
            row.AutoJpeg2 = Text.NullConvert(DbData.Rows(i)("AUTO_JPEG2"))
            row.DailyGraphHikakuStyle = Text.NullConvert(DbData.Rows(i)("DAILYGRAPH_HIKAKU_STYLE"))
            row.AllDownload = Text.NullConvert(DbData.Rows(i)("ALL_DOWNLOAD"))
            row.AutoDtRevision = Text.NullConvert(DbData.Rows(i)("AUTO_DT_REVISION"))
            row.AutoMeterTbSync = Text.NullConvert(DbData.Rows(i)("AUTO_METER_TB_SYNC"))
            row.AutoMeterMtSync = Text.NullConvert(DbData.Rows(i)("AUTO_METER_MT_SYNC"))
            row.AutoMeterHlSync = Text.NullConvert(DbData.Rows(i)("AUTO_METER_HL_SYNC"))
            row.ContentsPath = Text.NullConvert(DbData.Rows(i)("CONTENTS_PATH"))
            row.CsvSavePath = Text.NullConvert(DbData.Rows(i)("CSV_SAVE_PATH"))
            row.CsvSavePath2 = Text.NullConvert(DbData.Rows(i)("CSV_SAVE_PATH2"))
            row.LockStatus = Text.NullConvert(DbData.Rows(i)("LOCK_STATUS"))
            row.AutoSoftKeyBoad = Text.NullConvert(DbData.Rows(i)("AUTO_SOFTKEYBOAD"))
            row.AutoSave2 = Text.NullConvert(DbData.Rows(i)("AUTO_SAVE2"))
            row.AllDownLoad2 = Text.NullConvert(DbData.Rows(i)("ALL_DOWNLOAD2"))
            row.TrendGraphHikakuStyle = Text.NullConvert(DbData.Rows(i)("TREND_GRAPH_HIKAKU_STYLE"))

            ' A blank column gets its default here, so for these fields callers can expect a value
            ' and not an empty string. For example, an empty PRINT_COUNT becomes "1", and an empty
            ' START_LOCK becomes "0". Columns not listed here, such as MAIL_ADDR or PASSWORD, stay
            ' empty.
            If row.PrintCount = "" Then
                row.PrintCount = "1"
            End If
            If row.PrintPreview = "" Then
                row.PrintPreview = "0"
            End If
            If row.PrintName = "" Then
                ' The default printer name comes from Common.Print.GetInitPrinterName.
                row.PrintName = Common.Print.GetInitPrinterName()
            End If
            If row.DailyGraphHikakuStyle = "" Then
                row.DailyGraphHikakuStyle = "0"
            End If
            If row.AllDownload = "" Then
                row.AllDownload = "0"
            End If
            If row.AutoDtRevision = "" Then
                row.AutoDtRevision = "0"
            End If
            If row.AutoMeterTbSync = "" Then
                row.AutoMeterTbSync = "0"
            End If
            If row.AutoMeterMtSync = "" Then
                row.AutoMeterMtSync = "0"
            End If
            If row.AutoMeterHlSync = "" Then
                row.AutoMeterHlSync = "0"
            End If
            If row.ContentsPath = "" Then
                ' The default contents folder is a Contents subfolder under the application base
                ' directory, and BaseDirectory already ends in a separator. For example, a base
                ' directory of C:\App\ gives C:\App\Contents\.
                row.ContentsPath = AppDomain.CurrentDomain.BaseDirectory() & "Contents\"
            End If
            If row.StartLock = "" Then
                row.StartLock = "0"
            End If
            If row.LockStatus = "" Then
                row.LockStatus = "0"
            End If
            If row.AutoSave2 = "" Then
                row.AutoSave2 = "0"
            End If
            If row.AllDownLoad2 = "" Then
                row.AllDownLoad2 = "0"
            End If
            If row.AutoSoftKeyBoad = "" Then
                row.AutoSoftKeyBoad = "0"
            End If
            If row.TrendGraphHikakuStyle = "" Then
                row.TrendGraphHikakuStyle = "0"
            End If
            ' Rows are added in the order the query returns them, and the query has no ORDER BY.
            DataEnvironments.Add(row)
        Next

    End Sub

End Class
End Namespace
