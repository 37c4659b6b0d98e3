' Reads rows of the INF_ENVIRONMENT table through the DBCommon passed to the constructor and keeps
' them as DataEnvironment records in the public DataEnvironments list. Load fetches every row and
' LoadByTermId fetches only the rows for one term id. Both pass the resulting DataTable to
' SetDataTable, which builds a fresh list and fills empty settings with defaults. Callers then
' read the list with GetRecordCount and GetRecord, or replace it with SetRecord. The list stays
' Nothing until Load, LoadByTermId or the list overload of SetRecord has run, so the count, lookup
' and single-record SetRecord need one of those first.
Imports System.Data
Imports CALRITIX.Common.Common

Namespace Common
''' <summary>
''' [インフォ]環境クラス用DAOクラス
''' </summary>
Public Class DataEnvironmentDao
    Inherits BaseDao

#Region "プロパティ"
    ''' <summary>データプロパティ</summary>
    Public DataEnvironments As List(Of DataEnvironment)
#End Region

    Private Const INIT_AUTO_SOFTKEYBOAD As String = "0"

#Region "コンストラクタ"
    ''' <summary>
    ''' Stores the connection in the base class DB member, and every query below runs on it.
    ''' </summary>
    Public Sub New(ByVal prmDb As DBCommon)
        MyBase.DB = prmDb
    End Sub
#End Region

    ''' <summary>
    ''' レコード件数を返す
    ''' </summary>
    ''' <returns>件数</returns>
    Public Function GetRecordCount() As Integer
        ' Counts the list currently held. If nothing has been loaded or set yet, reading Count on
        ' Nothing raises a NullReferenceException.
        Return DataEnvironments.Count
    End Function

    Public Sub SetRecord(ByVal prmDataEnvironments As List(Of DataEnvironment))
        ' Keeps the caller's list reference itself, not a copy, so later changes made through
        ' either reference are seen by both until a load replaces the list.
        Me.DataEnvironments = prmDataEnvironments
    End Sub
    Public Sub SetRecord(ByVal EnvRec As DataEnvironment)
        ' Empties the existing list in place, so a list passed in earlier through the other
        ' overload is emptied for its owner too. The list must already exist.
        Me.DataEnvironments.Clear()
        Me.DataEnvironments.Add(EnvRec)
    End Sub
    ''' <summary>
    ''' 指定したインデックスのレコードを返す
    ''' </summary>
    Public Function GetRecord(ByVal prmIdx As Integer) As DataEnvironment
        ' The index is zero based against the held list, and an index outside 0 to count minus one
        ' raises an ArgumentOutOfRangeException.
        Return Me.DataEnvironments.Item(prmIdx)
    End Function

    '******************************************************************************
    ' 処理概要  すべてのレコードをロード
    ' 引き数    無し
    ' 戻り値    無し
    ' 機能説明  データプロパティに結果をセットする
    ' 備考      無し 
    '******************************************************************************
    Public Sub Load()
        Dim sql As String = ""

        ' Without a WHERE clause the list ends up with one record per table row, and it is empty
        ' when the table has no rows.
        sql = "SELECT * FROM INF_ENVIRONMENT "
        DB.GetDataTable(sql)

        Me.SetDataTable(DB.GetDataTable(sql))
    End Sub

    Public Sub LoadByTermId(ByVal prmTermId As String)
        Dim sql As String = ""

        ' Single quotes in the term id are doubled so the value stays inside the quoted SQL
        ' literal; for example, an id of A'1 becomes WHERE TERM_ID='A''1'.
        sql = "SELECT * FROM INF_ENVIRONMENT " & _
              " WHERE TERM_ID='" & Replace(prmTermId, "'", "''") & "'"
        DB.GetDataTable(sql)

        Me.SetDataTable(DB.GetDataTable(sql))
    End Sub

    ''' <summary>
    ''' Reports whether any INF_ENVIRONMENT row has the given term id, using the same quoting as
    ''' LoadByTermId. The fetched rows are only counted and are not stored in DataEnvironments.
    ''' </summary>
    Private Function IsExist(ByVal prmTermId As String) As Boolean
        Dim sql As String = ""
        IsExist = False

        sql = "SELECT * FROM INF_ENVIRONMENT " & _
                " WHERE TERM_ID='" & Replace(prmTermId, "'", "''") & "'"

        If DB.GetDataTable(sql).Rows.Count > 0 Then
            IsExist = True
        End If

    End Function

    ''' <summary>
    ''' データテーブルのデータをデータプロパティにセットする
    ''' </summary>
    ''' <param name="DbData">データテーブル</param>
    Private Sub SetDataTable(ByVal DbData As DataTable)
        Dim rec As DataEnvironment

        ' A new list is made on every call, so records from a previous load are dropped, while a
        ' list given through SetRecord is left untouched.
        Me.DataEnvironments = New List(Of DataEnvironment)

        For i As Integer = 0 To DbData.Rows.Count - 1
            rec = New DataEnvironment
            ' TERM_ID is assigned as read, without NullConvert, unlike every other column here, so
            ' rows are expected to carry a term id.
            rec.TermId = DbData.Rows(i).Item("TERM_ID")
            ' The remaining columns pass through NullConvert into string fields. Columns are
            ' looked up by name, so a renamed or missing column raises an error for the whole
            ' load.
            rec.MailAddr = NullConvert(DbData.Rows(i).Item("MAIL_ADDR"))
            rec.PrintName = NullConvert(DbData.Rows(i).Item("PRINTER_NAME"))
            rec.PrintCount = NullConvert(DbData.Rows(i).Item("PRINT_COUNT"))
            rec.PrintPreview = NullConvert(DbData.Rows(i).Item("PRINT_PREVIEW"))
            rec.StartLock = NullConvert(DbData.Rows(i).Item("START_LOCK"))
            rec.MailSend = NullConvert(DbData.Rows(i).Item("MAIL_SEND"))
            rec.AutoSave = NullConvert(DbData.Rows(i).Item("AUTO_SAVE")) ' 20180523
            rec.AutoDisp = NullConvert(DbData.Rows(i).Item("AUTO_DISP"))
            rec.JikanGraphLine = NullConvert(DbData.Rows(i).Item("JIKAN_GRAPH_LINE"))
            rec.Password = NullConvert(DbData.Rows(i).Item("PASSWORD"))
            rec.ReturnPrint = NullConvert(DbData.Rows(i).Item("RETURN_PRINT"))
            rec.MailAttach = NullConvert(DbData.Rows(i).Item("MAIL_ATTACH"))
            rec.Hl7SavePath = NullConvert(DbData.Rows(i).Item("HL7_SAVE_PATH"))
            rec.SmbgGridMode = NullConvert(DbData.Rows(i).Item("SMBG_GRID_MODE"))
            rec.ReplicaSavePath = NullConvert(DbData.Rows(i).Item("REPLICA_SAVE_PATH"))
            rec.SelectPatientDisp = NullConvert(DbData.Rows(i).Item("SELECT_PATIENT_DISP"))
            rec.FormCenteringDisp = NullConvert(DbData.Rows(i).Item("FORM_CENTERING_DISP"))
            rec.OldDataDelete = NullConvert(DbData.Rows(i).Item("OLDDATA_DELETE"))
            rec.EndDbBackUp = NullConvert(DbData.Rows(i).Item("END_DB_BACKUP"))
            rec.JikanGraphSd = NullConvert(DbData.Rows(i).Item("JIKAN_GRAPH_SD"))
            rec.EndOldDataDelete = NullConvert(DbData.Rows(i).Item("END_OLDDATA_DELETE"))
            rec.CommentSave = NullConvert(DbData.Rows(i).Item("COMMENT_SAVE")) 'Mod 2012/06/13
            rec.AutoPdf = NullConvert(DbData.Rows(i).Item("AUTO_PDF"))
            rec.AutoJpeg = NullConvert(DbData.Rows(i).Item("AUTO_JPEG")) 'Add 2014/06/14
            rec.AutoSyncClock = NullConvert(DbData.Rows(i).Item("AUTO_SYNC_CLOCK")) 'Add 2014/06/16
            rec.Sp2SortCol = NullConvert(DbData.Rows(i).Item("SP2_SORT_COL")) 'Add 2014/02/07
            rec.Sp2SortOrder = NullConvert(DbData.Rows(i).Item("SP2_SORT_ORDER")) 'Add 2014/02/07
            rec.Sp2SortHidden = NullConvert(DbData.Rows(i).Item("SP2_COL_HIDDEN")) 'Add 2014/02/07
            rec.ReturanPrint2 = NullConvert(DbData.Rows(i).Item("RETURN_PRINT2")) 'Add  2014/12/01
            rec.MailAttach2 = NullConvert(DbData.Rows(i).Item("MAIL_ATTACH2")) 'Add  2014/12/01
            rec.AutoPdf2 = NullConvert(DbData.Rows(i).Item("AUTO_PDF2")) 'Add  2014/12/01
            rec.AutoJpeg2 = NullConvert(DbData.Rows(i).Item("AUTO_JPEG2")) 'Add 2016/06/13
            rec.DailyGraphHikakuStyle = NullConvert(DbData.Rows(i).Item("DAILYGRAPH_HIKAKU_STYLE")) 'Add 2016/04/19
            rec.AllDownload = NullConvert(DbData.Rows(i).Item("ALL_DOWNLOAD")) 'Add 2016/05/01
            rec.AutoDtRevision = NullConvert(DbData.Rows(i).Item("AUTO_DT_REVISION")) 'Add 2016/12/15
            rec.AutoMeterTbSync = NullConvert(DbData.Rows(i).Item("AUTO_METER_TB_SYNC")) 'Add 2017/6/8
            rec.AutoMeterMtSync = NullConvert(DbData.Rows(i).Item("AUTO_METER_MT_SYNC")) 'Add 2017/6/8
            rec.AutoMeterHlSync = NullConvert(DbData.Rows(i).Item("AUTO_METER_HL_SYNC")) 'Add 2017/6/8
            rec.ContentsPath = NullConvert(DbData.Rows(i).Item("CONTENTS_PATH")) 'Add 2016/09/08
            rec.CsvSavePath = NullConvert(DbData.Rows(i).Item("CSV_SAVE_PATH")) 'Add 2016/05/01
            rec.CsvSavePath2 = NullConvert(DbData.Rows(i).Item("CSV_SAVE_PATH2")) 'Add 2016/05/01
            rec.LockStatus = NullConvert(DbData.Rows(i).Item("LOCK_STATUS")) 'Add 2020/09/28
            rec.AutoSoftKeyBoad = NullConvert(DbData.Rows(i).Item("AUTO_SOFTKEYBOAD")) 'Add 2020/11/20
            rec.AutoSave2 = NullConvert(DbData.Rows(i).Item("AUTO_SAVE2")) '2021/02/16
            rec.AllDownLoad2 = NullConvert(DbData.Rows(i).Item("ALL_DOWNLOAD2")) '2021/02/16
            rec.TrendGraphHikakuStyle = NullConvert(DbData.Rows(i).Item("TREND_GRAPH_HIKAKU_STYLE")) '2022/11/08
            'エラー時の対応
            If rec.PrintCount = "" Then rec.PrintCount = "1"
            ' Together with the PrintCount line above, settings that came back as an empty string
            ' get fallback values: PrintCount becomes "1", ContentsPath becomes C:\Contents\, and
            ' each flag tested here becomes "0"; for example, a row with an empty PRINT_PREVIEW
            ' yields PrintPreview "0". Fields not tested, such as MailAddr or Password, keep
            ' whatever NullConvert returned.
            If rec.PrintPreview = "" Then rec.PrintPreview = "0"
            If rec.DailyGraphHikakuStyle = "" Then rec.DailyGraphHikakuStyle = "0" 'Add 2016/04/19
            If rec.AllDownload = "" Then rec.AllDownload = "0" 'Add 2016/05/01
            If rec.AutoDtRevision = "" Then rec.AutoDtRevision = "0" 'Add 2016/12/15
            If rec.AutoMeterTbSync = "" Then rec.AutoMeterTbSync = "0" 'Add 2017/6/8
            If rec.AutoMeterMtSync = "" Then rec.AutoMeterMtSync = "0" 'Add 2017/6/8
            If rec.AutoMeterHlSync = "" Then rec.AutoMeterHlSync = "0" 'Add 2017/6/8
            If rec.ContentsPath = "" Then rec.ContentsPath = "C:\Contents\" 'Add 2016/09/08
            If rec.StartLock = "" Then rec.StartLock = "0"
            If rec.LockStatus = "" Then rec.LockStatus = "0" 'Add 2020/09/28
            If rec.AutoSave2 = "" Then rec.AutoSave2 = "0" '2021/02/16
            If rec.AllDownLoad2 = "" Then rec.AllDownLoad2 = "0" '2021/02/16
            If rec.AutoSoftKeyBoad = "" Then rec.AutoSoftKeyBoad = "0" 'Add 2020/12/01
            If rec.TrendGraphHikakuStyle = "" Then rec.TrendGraphHikakuStyle = "0" '2022/11/08
            ' Records are added in the row order of the DataTable, so GetRecord(0) is the first
            ' row the query returned.
            Me.DataEnvironments.Add(rec)
        Next
    End Sub

    ''' <summary>
    '''  レコードを格納するクラス
    ''' </summary>
    Public Class DataEnvironment
        ''' <summary>
        ''' Every setting is held as a String, including counts and on/off flags, so code reading
        ''' them compares or converts text such as "0" and "1".
        ''' </summary>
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
        Public ReturnPrint As String '追加2014/02/07
        Public MailAttach As String
        Public Hl7SavePath As String
        Public SmbgGridMode As String
        Public ReplicaSavePath As String
        Public SelectPatientDisp As String
        Public FormCenteringDisp As String
        Public OldDataDelete As String
        Public EndDbBackUp As String
        ''' <summary>
        ''' SetDataTable reads no column into this field, so records built by a load leave it
        ''' Nothing.
        ''' </summary>
        Public EndDbCompact As String
        Public JikanGraphSd As String
        Public EndOldDataDelete As String
        Public CommentSave As String 'Add 2012/06/13
        Public AutoPdf As String
        Public AutoJpeg As String 'Add 2014/06/14
        Public AutoSyncClock As String 'Add 2014/06/16
        Public Sp2SortCol As String 'Add 2014/02/07
        Public Sp2SortOrder As String 'Add 2014/02/07
        Public Sp2SortHidden As String 'Add 2014/10/31
        Public ReturanPrint2 As String  'Add 2014/12/01
        Public MailAttach2 As String  'Add 2014/12/01
        Public AutoPdf2 As String  'Add 2014/12/01
        Public AutoJpeg2 As String
        Public DailyGraphHikakuStyle As String 'Add 2016/04/19
        Public CsvSavePath As String 'Add 2016/05/01
        Public CsvSavePath2 As String 'Add 2016/05/01
        Public AllDownload As String 'Add 2016/05/01
        Public AutoDtRevision As String 'Add 2016/10/19
        Public AutoMeterTbSync As String 'Add 2017/6/8
        Public AutoMeterMtSync As String 'Add 2017/6/8
        Public AutoMeterHlSync As String 'Add 2017/6/8
        Public ContentsPath As String 'Add 2016/09/08
        Public LockStatus As String 'Add 2020/09/28
        Public AutoSoftKeyBoad As String 'Add 2020/11/20
        Public AutoSave2 As String '2021/02/16
        Public AllDownLoad2 As String '2021/02/16
        Public TrendGraphHikakuStyle As String '2022/11/08

        Public Sub New()
        End Sub

        Public Function Clone() As DataEnvironment
            ' MemberwiseClone copies each field one by one. Every field is a String, so assigning
            ' a field on the copy leaves the original unchanged.
            Return DirectCast(MemberwiseClone(), DataEnvironment)
        End Function

    End Class

End Class
End Namespace
