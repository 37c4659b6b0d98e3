Imports PrintMng.Common.Print
Imports PrintMng.Common.Text


Namespace Common
''' <summary>
''' 1-1データアクセス
''' INF_ENVIRONMENT
''' </summary>
Public Class DataEnvironmentDao
    Inherits BaseDao

#Region "プロパティ"
    '2-1 環境テーブル
    Public DataEnvironments As List(Of DataEnvironment)

#End Region

#Region "定数"
    '画面初期表示
    Private Const INIT_AUTO_SOFTKEYBOAD As String = "0"
#End Region

#Region "データテーブルから1レコードをデータクラスにコピーする"
    ''' <summary>
    ''' データテーブルから1レコードをデータクラスにコピーする
    '''  ※ここで設定する値は呼び出し画面での初期値が設定してない場合のみ使用する
    '''  　テーブルや呼び出し画面で初期値が設定されている場合は、そちらが優先
    ''' </summary>
    ''' <param name="prmIdx">取得するレコード番号(0～)</param>
    ''' <returns>データクラス</returns>
    Public Function GetRecord(prmIdx As Integer) As DataEnvironment
        ' The index is zero-based. LoadByTermId must run first. An index outside the list throws
        ' ArgumentOutOfRangeException.
        Return DataEnvironments(prmIdx)
    End Function
#End Region

#Region "データテーブル設定処理"
    '******************************************************
    '機能:システム共通データをテーブルから読み込む
    '引数:なし
    '戻値:なし
    '******************************************************
    Public Sub LoadByTermId(prmTermId As String)
        ' The query selects every column because SetDataTable reads each one by name. If a column
        ' is renamed or dropped in INF_ENVIRONMENT, DataRow raises an ArgumentException during the
        ' copy, not at query time.
        Dim strSQL As String = ""

        ' A term with no row leaves DataEnvironments empty. Doubling quotes keeps the id inside
        ' the literal.
        strSQL = "SELECT * FROM INF_ENVIRONMENT  WHERE TERM_ID='" + Replace(prmTermId, "'", "''") + "'"
        Dim datatable As DataTable
        datatable = DB.GetDataTable(strSQL)
        'テーブルセット
        SetDataTable(DB.GetDataTable(strSQL))

    End Sub

    'データテーブルセット
    '戻値:なし
    '******************************************************
    Private Sub SetDataTable(DbData As DataTable)
        ' Each load replaces the list, so settings from an earlier terminal are dropped.
        DataEnvironments = New List(Of DataEnvironment)
        ' A New instance is assigned on every pass, so each list entry is a separate object.
        ' Reusing one instance would leave every entry pointing at the last row's values.
        Dim Data As DataEnvironment
        ' With zero rows the range is 0 To -1, so the body never runs and DataEnvironments stays
        ' an empty list rather than Nothing.
        For count As Integer = 0 To DbData.Rows.Count - 1
            'データクラスへセット
            Data = New DataEnvironment()
            ' TERM_ID is read without NullConvert. Rows only match TERM_ID='...', so the column is
            ' never NULL here.
            Data.TermId = DbData.Rows(count)("TERM_ID")
            ' The default block further down tests each converted value against "". A default
            ' therefore applies whenever NullConvert yields an empty string, whether the column
            ' was NULL or held empty text.
            Data.MailAddr = NullConvert(DbData.Rows(count)("MAIL_ADDR"))
            Data.PrintName = NullConvert(DbData.Rows(count)("PRINTER_NAME"))
            ' PRINT_COUNT is kept as text like every other field. A row with an empty PRINT_COUNT
            ' ends up as "1" after the defaults below, so callers compare against or parse
            ' strings.
            Data.PrintCount = NullConvert(DbData.Rows(count)("PRINT_COUNT"))
            Data.PrintPreview = NullConvert(DbData.Rows(count)("PRINT_PREVIEW"))
            Data.StartLock = NullConvert(DbData.Rows(count)("START_LOCK"))
            Data.MailSend = NullConvert(DbData.Rows(count)("MAIL_SEND"))
            Data.AutoSave = NullConvert(DbData.Rows(count)("AUTO_SAVE"))
            Data.AutoDisp = NullConvert(DbData.Rows(count)("AUTO_DISP"))
            Data.JikanGraphLine = NullConvert(DbData.Rows(count)("JIKAN_GRAPH_LINE"))
            Data.Password = NullConvert(DbData.Rows(count)("PASSWORD"))
            Data.ReturnPrint = NullConvert(DbData.Rows(count)("RETURN_PRINT"))
            Data.MailAttach = NullConvert(DbData.Rows(count)("MAIL_ATTACH"))
            Data.Hl7SavePath = NullConvert(DbData.Rows(count)("HL7_SAVE_PATH"))
            Data.SmbgGridMode = NullConvert(DbData.Rows(count)("SMBG_GRID_MODE"))
            Data.ReplicaSavePath = NullConvert(DbData.Rows(count)("REPLICA_SAVE_PATH"))
            Data.SelectPatientDisp = NullConvert(DbData.Rows(count)("SELECT_PATIENT_DISP"))
            Data.FormCenteringDisp = NullConvert(DbData.Rows(count)("FORM_CENTERING_DISP"))
            Data.OldDataDelete = NullConvert(DbData.Rows(count)("OLDDATA_DELETE"))
            Data.EndDbBackUp = NullConvert(DbData.Rows(count)("END_DB_BACKUP"))
            Data.JikanGraphSd = NullConvert(DbData.Rows(count)("JIKAN_GRAPH_SD"))
            Data.EndOldDataDelete = NullConvert(DbData.Rows(count)("END_OLDDATA_DELETE"))
            Data.CommentSave = NullConvert(DbData.Rows(count)("COMMENT_SAVE"))
            Data.AutoPdf = NullConvert(DbData.Rows(count)("AUTO_PDF"))
            Data.AutoJpeg = NullConvert(DbData.Rows(count)("AUTO_JPEG"))
            Data.AutoSyncClock = NullConvert(DbData.Rows(count)("AUTO_SYNC_CLOCK"))
            Data.Sp2SortCol = NullConvert(DbData.Rows(count)("SP2_SORT_COL"))
            Data.Sp2SortOrder = NullConvert(DbData.Rows(count)("SP2_SORT_ORDER"))
            ' The field Sp2SortHidden is filled from the column SP2_COL_HIDDEN. When tracing this
            ' value, search by the column name.
            Data.Sp2SortHidden = NullConvert(DbData.Rows(count)("SP2_COL_HIDDEN"))
            ' The field is spelled ReturanPrint2 but reads RETURN_PRINT2. Code that uses the
            ' column name must use this field name.
            Data.ReturanPrint2 = NullConvert(DbData.Rows(count)("RETURN_PRINT2"))
            Data.MailAttach2 = NullConvert(DbData.Rows(count)("MAIL_ATTACH2"))
            Data.AutoPdf2 = NullConvert(DbData.Rows(count)("AUTO_PDF2"))
            Data.AutoJpeg2 = NullConvert(DbData.Rows(count)("AUTO_JPEG2"))
            Data.DailyGraphHikakuStyle = NullConvert(DbData.Rows(count)("DAILYGRAPH_HIKAKU_STYLE"))
            Data.AllDownload = NullConvert(DbData.Rows(count)("ALL_DOWNLOAD"))
            Data.AutoDtRevision = NullConvert(DbData.Rows(count)("AUTO_DT_REVISION"))
            Data.AutoMeterTbSync = NullConvert(DbData.Rows(count)("AUTO_METER_TB_SYNC"))
            Data.AutoMeterMtSync = NullConvert(DbData.Rows(count)("AUTO_METER_MT_SYNC"))
            Data.AutoMeterHlSync = NullConvert(DbData.Rows(count)("AUTO_METER_HL_SYNC"))
            Data.ContentsPath = NullConvert(DbData.Rows(count)("CONTENTS_PATH"))
            Data.CsvSavePath = NullConvert(DbData.Rows(count)("CSV_SAVE_PATH"))
            ' Neither CSV path gets a default below, so an empty column leaves an empty path for
            ' the caller to handle.
            Data.CsvSavePath2 = NullConvert(DbData.Rows(count)("CSV_SAVE_PATH2"))

            Data.LockStatus = NullConvert(DbData.Rows(count)("LOCK_STATUS"))

            ' AUTO_SOFTKEYBOAD is read like the other flags and is defaulted to "0" further down
            ' when empty.
            Data.AutoSoftKeyBoad = NullConvert(DbData.Rows(count)("AUTO_SOFTKEYBOAD"))

            '2014X12X03 追加
            Data.AutoSave2 = NullConvert(DbData.Rows(count)("AUTO_SAVE2"))
            Data.AllDownLoad2 = NullConvert(DbData.Rows(count)("ALL_DOWNLOAD2"))
            Data.TrendGraphHikakuStyle = NullConvert(DbData.Rows(count)("TREND_GRAPH_HIKAKU_STYLE"))

            '初期設定
            If Data.PrintCount = "" Then
                ' In Visual Basic, comparing a String with "" is also True for Nothing. A Nothing
                ' from NullConvert is therefore defaulted here too.
                Data.PrintCount = "1"
            End If
            If Data.PrintPreview = "" Then
                Data.PrintPreview = "0"
            End If
            If Data.PrintName = "" Then
                ' The printer name from GetInitPrinterName is used only when PRINTER_NAME is
                ' empty. A stored name always wins, even when that printer is absent from the
                ' machine.
                Data.PrintName = GetInitPrinterName()
            End If

            ' Only the fields tested in this block get defaults. MailAddr, AutoSave, Password, the
            ' HL7, replica and CSV paths, the SP2 sort settings and the second PDF/JPEG flags keep
            ' whatever NullConvert returned.
            If Data.DailyGraphHikakuStyle = "" Then
                Data.DailyGraphHikakuStyle = "0"     '項目比較方式
            End If
            If Data.AllDownload = "" Then
                Data.AllDownload = "0"     '項目一括ダウンロード
            End If

            ' The three meter sync flags below default one by one. A row with only
            ' AUTO_METER_TB_SYNC = "1" loads as TB "1", MT "0", HL "0".
            If Data.AutoDtRevision = "" Then
                Data.AutoDtRevision = "0"     '(自動)DT補正
            End If
            If Data.AutoMeterTbSync = "" Then
                Data.AutoMeterTbSync = "0"
            End If
            If Data.AutoMeterMtSync = "" Then
                Data.AutoMeterMtSync = "0"
            End If
            If Data.AutoMeterHlSync = "" Then
                Data.AutoMeterHlSync = "0"
            End If

            ' Only an empty value is replaced. A stored path is used exactly as written, so a
            ' value without a trailing separator stays without one.
            If Data.ContentsPath = "" Then
                ' BaseDirectory ends with a path separator, so appending gives a folder such as
                ' "C:\App\Contents\".
                Data.ContentsPath = System.AppDomain.CurrentDomain.BaseDirectory() + "Contents\"
            End If

            ' StartLock and LockStatus default on their own. A row with START_LOCK "1" and an
            ' empty LOCK_STATUS loads as StartLock "1" and LockStatus "0".
            If Data.StartLock = "" Then
                Data.StartLock = "0"     '立ち上がり時のロックにチェック
            End If
            If Data.LockStatus = "" Then
                Data.LockStatus = "0"     'ロックON/Off
            End If
            ' AutoSave2 gets a "0" default here, while AutoSave above gets none. The two can
            ' therefore differ on a row where both columns are NULL.
            If Data.AutoSave2 = "" Then
                Data.AutoSave2 = "0"     '自動保存2
            End If
            If Data.AllDownLoad2 = "" Then
                Data.AllDownLoad2 = "0"     '全件ダウンロード2
            End If
            ' After this check AutoSoftKeyBoad is never empty, so callers can compare it directly
            ' with "0".
            If Data.AutoSoftKeyBoad = "" Then
                Data.AutoSoftKeyBoad = "0"     '自動起動2
            End If
            ' The trend graph comparison style defaults to "0", the same as DailyGraphHikakuStyle.
            ' The two are stored in separate columns and can hold different values.
            If Data.TrendGraphHikakuStyle = "" Then
                Data.TrendGraphHikakuStyle = "0"     '項目比較方式(トレンドグラフ)
            End If

            ' One entry per matching row. If a terminal has several rows, all are kept in table
            ' order.
            DataEnvironments.Add(Data)

        Next

    End Sub
#End Region

#Region "データクラス"
    '''<summary>
    ''' 1-1データアクセス
    ''' INF_ENVIRONMENT
    ''' </summary>
    Public Class DataEnvironment
        ''' <summary>
        ''' Each field holds one INF_ENVIRONMENT column, named in its trailing comment. Every field
        ''' is a String, so numeric and on/off settings arrive as text such as "0" or "1".
        ''' </summary>
        Public TermId As String         'TERM_ID
        Public MailAddr As String       'MAIL_ADDR
        Public PrintName As String      'PRINTER_NAME
        ''' <summary>
        ''' After SetDataTable this is never empty; it falls back to "1".
        ''' </summary>
        Public PrintCount As String     'PRINT_COUNT
        Public PrintPreview As String   'PRINT_PREVIEW
        Public StartLock As String      'START_LOCK
        Public MailSend As String       'MAIL_SEND
        Public AutoSave As String       'AUTO_SAVE
        Public AutoDisp As String       'AUTO_DISP
        Public JikanGraphLine As String 'JIKAN_GRAPH_LINE
        ''' <summary>
        ''' The password is copied as stored, with no default, so an empty column yields an empty
        ''' string here.
        ''' </summary>
        Public Password As String       'PASSWORD
        Public ReturnPrint As String    'RETURN_PRINT
        Public MailAttach As String     'MAIL_ATTACH
        Public Hl7SavePath As String    'HL7_SAVE_PATH
        Public SmbgGridMode As String   'SMBG_GRID_MODE
        Public ReplicaSavePath As String    'REPLICA_SAVE_PATH
        Public SelectPatientDisp As String  'SELECT_PATIENT_DISP
        Public FormCenteringDisp As String  'FORM_CENTERING_DISP
        Public OldDataDelete As String      'OLDDATA_DELETE 
        Public EndDbBackUp As String        'END_DB_BACKUP
        Public EndDbCompact As String       'END_DB_COMPACT
        Public JikanGraphSd As String       'JIKAN_GRAPH_SD 
        Public EndOldDataDelete As String   'END_OLDDATA_DELETE
        Public CommentSave As String        'COMMENT_SAVE
        Public AutoPdf As String            'AUTO_PDF
        Public AutoJpeg As String           'AUTO_JPEG
        Public AutoSyncClock As String      'AUTO_SYNC_CLOCK
        Public Sp2SortCol As String             'SP2_SORT_COL
        Public Sp2SortOrder As String           'SP2_SORT_ORDER
        Public Sp2SortHidden As String          'SP2_COL_HIDDEN
        ''' <summary>
        ''' ReturanPrint2 holds the RETURN_PRINT2 column, which SetDataTable copies with no default.
        ''' </summary>
        Public ReturanPrint2 As String         'RETURN_PRINT2
        Public MailAttach2 As String           'MAIL_ATTACH2
        Public AutoPdf2 As String               'AUTO_PDF2
        Public AutoJpeg2 As String              'AUTO_JPEG2
        Public DailyGraphHikakuStyle As String  'DAILYGRAPH_HIKAKU_STYLE

        ''' <summary>
        ''' Both CSV paths stay empty when their columns are NULL, unlike ContentsPath, which always
        ''' falls back to the application's Contents folder.
        ''' </summary>
        Public CsvSavePath As String            'CSV_SAVE_PATH
        Public CsvSavePath2 As String           'CSV_SAVE_PATH2
        Public AllDownload As String            'ALL_DOWNLOAD
        Public AutoDtRevision As String         'AUTO_DT_REVISION
        Public AutoMeterTbSync As String        'AUTO_METER_TB_SYNC
        Public AutoMeterMtSync As String        'AUTO_METER_MT_SYNC
        Public AutoMeterHlSync As String        'AUTO_METER_HL_SYNC
        ''' <summary>
        ''' After loading, this is either the stored path or the application base directory plus
        ''' "Contents\".
        ''' </summary>
        Public ContentsPath As String           'CONTENTS_PATH

        ''' <summary>
        ''' LockStatus and StartLock are both "0" by default. SetDataTable never derives one from
        ''' the other.
        ''' </summary>
        Public LockStatus As String            'LOCK_STATUS
        Public AutoSoftKeyBoad As String         'AUTO_SOFTKEYBOAD

        ''' <summary>
        ''' These three fields are read after the rest, and each gets a "0" default when empty.
        ''' </summary>
        Public AutoSave2 As String                  'AUTO_SAVE2
        Public AllDownLoad2 As String               'ALL_DOWNLOAD2
        Public TrendGraphHikakuStyle As String   'TREND_GRAPH_HIKAKU_STYLE

        ''' <summary>
        ''' MemberwiseClone copies field references. Every field is an immutable String, so changing
        ''' a field on the copy leaves the original as is.
        ''' </summary>
        Public Shadows Function Clone() As DataEnvironment
            ' MemberwiseClone returns Object, so DirectCast restores the type. The cast cannot
            ' fail, because MemberwiseClone keeps the runtime type of the instance.
            Return DirectCast(MemberwiseClone(), DataEnvironment)
        End Function
    End Class

#End Region

End Class
End Namespace
