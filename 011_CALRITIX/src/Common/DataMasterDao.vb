' Reads the INF_MASTER settings table into an in-memory list of plain string records and answers
' lookups against it. Load, using the connection given to the constructor, and GetInfDataMaster,
' using a connection it opens and closes itself, both run an unfiltered SELECT and pass the table
' to SetDataTable. SetDataTable rebuilds DataMasters from scratch, turning each column into text
' and filling blank settings with fixed defaults. The record accessors and the time-zone and
' analysis-period helpers all read DataMasters, so Load, GetInfDataMaster or SetRecord must run
' first. The helpers use only the first row.
Namespace Common
''' <summary>
'''DataMaster(INF_MASTER)テーブル用Daoクラス
''' </summary>
''' <remarks>
''' </remarks>
Public Class DataMasterDao
    Inherits BaseDao


    '   グラフ表示レンジ 右上最大値
    Public Const GRAPH_RANGE_MAX As String = "500"

    ''' <summary> データマスタレコードのリスト </summary>
    Public DataMasters As List(Of DataMaster)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDb">Dbオブジェクト</param>
    ''' <remarks>引数のDBＯＢＪをメンバとする</remarks>
    Public Sub New(ByVal prmDb As DBCommon)
        ' Stores the connection that Load queries through; the parameterless constructor does not
        ' assign it. That suits callers that only use GetInfDataMaster, which opens its own
        ' DBCommon.
        DB = prmDb
    End Sub

    ''' <summary>
    ''' レコード件数取得
    ''' </summary>
    ''' <returns>レコード件数</returns>
    ''' <remarks></remarks>
    Public Overloads Function GetRecordCount() As Integer
        ' Counts the list from the last load or SetRecord; before any of those runs DataMasters is
        ' Nothing and this call fails.
        Return DataMasters.Count
    End Function

    ''' <summary>
    ''' レコードセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetRecord(ByVal prmDataMasters As List(Of DataMaster))
        ' Keeps the caller's list by reference, so later changes the caller makes to it show here.
        ' A later Load or GetInfDataMaster swaps in a new list and leaves this one untouched.
        DataMasters = prmDataMasters
    End Sub

    ''' <summary>
    ''' レコード取得
    ''' </summary>
    ''' <param name="prmIdx">インデックス</param>
    ''' <returns>DataMsterオブジェクト</returns>
    ''' <remarks></remarks>
    Public Function GetRecord(ByVal prmIdx As Integer) As DataMaster
        Dim odatamaster As New DataMaster()

        ' Returns the stored element itself, so edits made through the result change the record
        ' held in DataMasters. An index outside 0 to Count-1 makes List.Item throw
        ' ArgumentOutOfRangeException.
        odatamaster = DataMasters.Item(prmIdx)

        Return odatamaster
    End Function


#Region " データ取得処理 "
    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <remarks>データテーブルをメンバ変数にセット</remarks>
    Public Sub Load()

        'INF_MSTERは何もWhere条件もなく取得する

        'SQL文の定義
        Dim strSQL As String = ""  'SQL
        Dim DbData As DataTable    'DB取得データテーブル

        '１．SQLの設定-------------------------------------------------------------------------------
        strSQL = "SELECT * FROM INF_MASTER "
        DbData = DB.GetDataTable(strSQL)


        ' SetDataTable discards any earlier DataMasters list. With no WHERE clause every row of
        ' INF_MASTER is mapped, though the helpers below read only the first.
        Call SetDataTable(DB.GetDataTable(strSQL))

    End Sub

    '----------------------------------------
    ' マッピング
    '----------------------------------------
    Private Sub SetDataTable(ByVal DbData As DataTable)
        ' A new list on every call means rows from earlier loads never pile up. With zero rows the
        ' loop body never runs and the list stays empty, so GetRecordCount returns 0 and the
        ' first-row helpers fail.
        DataMasters = New List(Of DataMaster)

        For i As Integer = 0 To DbData.Rows.Count - 1
            Dim oDataMaster As New DataMaster()
            With oDataMaster
                ' CLINIC_NAME is cast without the null conversion used for every other column. A
                ' value CStr cannot convert, such as DBNull, raises InvalidCastException and stops
                ' the whole mapping.
                .ClinicName = CStr(DbData.Rows(i).Item("CLINIC_NAME"))
                .Password = CStr(Text.NullConvert(DbData.Rows(i).Item("PASSWORD")))
                .MailAddr = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_ADDR")))
                .KeikokuKikan = CStr(Text.NullConvert(DbData.Rows(i).Item("KEIKOKU_KIKAN")))
                ' KaisekiKikan is kept as text here and parsed as a month count only in
                ' GetStartDateByKaisekiKikan, which treats empty or non-numeric text as no period.
                .KaisekiKikan = CStr(Text.NullConvert(DbData.Rows(i).Item("KAISEKI_KIKAN")))
                .ReturanPrint = CStr(Text.NullConvert(DbData.Rows(i).Item("RETURN_PRINT")))
                .MailSend = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_SEND")))

                .MailMethod = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_METHOD")))
                .MailSmpt = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_SMTP_S")))
                .MailAttach = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_ATTACH")))
                .StartLock = CStr(Text.NullConvert(DbData.Rows(i).Item("START_LOCK")))
                .PrintPreview = CStr(Text.NullConvert(DbData.Rows(i).Item("PRINT_PREVIEW")))
                .SmbgGridMode = CStr(Text.NullConvert(DbData.Rows(i).Item("SMBG_GRID_MODE")))
                .ReceiveMode = CStr(Text.NullConvert(DbData.Rows(i).Item("RECEIVE_MODE")))
                .AutoSave = CStr(Text.NullConvert(DbData.Rows(i).Item("AUTO_SAVE")))
                .Hl7SavePath = CStr(Text.NullConvert(DbData.Rows(i).Item("HL7_SAVE_PATH")))
                .AutoDisp = CStr(Text.NullConvert(DbData.Rows(i).Item("AUTO_DISP")))
                ' The Max and Min columns in groups 1, 2 and 3 are the values SelectByTimeZone
                ' picks between. None of them gets a default, so an empty column reaches those
                ' lookups as whatever NullConvert returned.
                .NormalMax1 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MAX1")))
                .NormalMax2 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MAX2")))
                .NormalMin1 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MIN1")))
                .NormalMin2 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MIN2")))
                .ReturnPrint2 = CStr(Text.NullConvert(DbData.Rows(i).Item("RETURN_PRINT_2")))
                .MailAttach2 = CStr(Text.NullConvert(DbData.Rows(i).Item("MAIL_ATTACH_2")))
                .PrintCount = CStr(Text.NullConvert(DbData.Rows(i).Item("PRINT_COUNT")))
                .UnitFlg = CStr(Text.NullConvert(DbData.Rows(i).Item("UNIT_FLG")))
                .TzTime1_0 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME1_0")))
                .TzTime1_1 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME1_1")))
                .TzTime1_2 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME1_2")))
                .TzTime1_3 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME1_3")))
                .TzTime1_4 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME1_4")))
                .TzTime2_0 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME2_0")))
                .TzTime2_1 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME2_1")))
                .TzTime2_2 = CStr(Text.NullConvert(DbData.Rows(i).Item("TZ_TIME2_2")))
                .PrintGraphSave = CStr(Text.NullConvert(DbData.Rows(i).Item("PRINT_GRAPH_SAVE")))
                .GraphTypeSmbg = CStr(Text.NullConvert(DbData.Rows(i).Item("GRAPH_TYPE_SMBG")))
                .GraphtypeHinkai = CStr(Text.NullConvert(DbData.Rows(i).Item("GRAPH_TYPE_HINKAI")))
                ' HL7_OUTPUT_FLG is read again further down with a "0" default, and that later
                ' assignment is the value the record keeps.
                .Hl7OutputFlg = CStr(Text.NullConvert(DbData.Rows(i).Item("HL7_OUTPUT_FLG")))
                .NormalMax3 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MAX3")))
                .NormalMin3 = CStr(Text.NullConvert(DbData.Rows(i).Item("NORMAL_MIN3")))
                .StartTz = CStr(Text.NullConvert(DbData.Rows(i).Item("START_TZ")))
                .RangeTz = CStr(Text.NullConvert(DbData.Rows(i).Item("RANGE_TZ")))
                .JikanGraphTypeSmbg = CStr(Text.NullConvert(DbData.Rows(i).Item("JIKANGRAPH_TYPE_SMBG")))
                .StartTzHikaku = CStr(Text.NullConvert(DbData.Rows(i).Item("START_TZ_HIKAKU")))
                .StartTzSave = CStr(Text.NullConvert(DbData.Rows(i).Item("START_TZ_SAVE")))
                .RangeTzSave = CStr(Text.NullConvert(DbData.Rows(i).Item("RANGE_TZ_SAVE")))
                .DispJikanGraphSave = CStr(Text.NullConvert(DbData.Rows(i).Item("DISP_JIKANGRAPH_SAVE")))
                .StartTzHikakuSave = CStr(Text.NullConvert(DbData.Rows(i).Item("START_TZ_HIKAKU_SAVE")))
                .DispDataMValue = CStr(Text.NullConvert(DbData.Rows(i).Item("DISP_DATA_MVALUE")))

                .VersionNo = CStr(Text.NullConvert(DbData.Rows(i).Item("VERSION_NO")))
                .DisplayMode = CStr(Text.NullConvert(DbData.Rows(i).Item("DISPLAY_MODE")))
                .TempErrUseFlg = CStr(Text.NullConvert(DbData.Rows(i).Item("TEMPERR_USEFLG")))
                .ControlUseFlg = CStr(Text.NullConvert(DbData.Rows(i).Item("CONTROL_USEFLG")))
                .DeleteUseFlg = CStr(Text.NullConvert(DbData.Rows(i).Item("DELETE_USEFLG")))
                .DailyGraphStyle = CStr(Text.NullConvert(DbData.Rows(i).Item("DAILY_GRAPH_STYLE")))
                .DlIntervalHikaku = CStr(Text.NullConvert(DbData.Rows(i).Item("DL_INTERVAL_HIKAKU")))
                .IdMaxLength = CStr(Text.NullConvert(DbData.Rows(i).Item("ID_MAX_LENGTH")))
                .IdZeroPaddingEntry = CStr(Text.NullConvert(DbData.Rows(i).Item("ID_ZERO_PADDING_ENTRY")))
                .IdZeroPaddingFileName = CStr(Text.NullConvert(DbData.Rows(i).Item("ID_ZERO_PADDING_FILENAME")))
                ' An empty ID length or receive mode becomes "0". A value already present, numeric
                ' or not, is left as read.
                If .IdMaxLength = "" Then
                    .IdMaxLength = "0"
                End If
                If .ReceiveMode = "" Then
                    .ReceiveMode = "0"
                End If
                '患者管理連動対応
                .PatientInfoLink = CStr(Text.NullConvert(DbData.Rows(i).Item("PATIENT_INFO_LINK")))
                '送信項目_設定
                .SendSettingKbn = CStr(Text.NullConvert(DbData.Rows(i).Item("SEND_SETTING_KBN")))
                .SendSetId = CStr(Text.NullConvert(DbData.Rows(i).Item("SEND_SET_ID")))
                .SendKbn = CStr(Text.NullConvert(DbData.Rows(i).Item("SEND_KBN")))
                .MessageKbn = CStr(Text.NullConvert(DbData.Rows(i).Item("MESSAGE_KBN")))
                ' Only SendKbn gets a default; the other send-setting columns keep an empty value.
                If .SendKbn = "" Then
                    .SendKbn = "0"
                End If
                'esmbg機能追加
                .Esmbg = Text.NullConvertNothing(DbData.Rows(i).Item("ESMBG"))
                ' From here on the feature columns go through NullConvertNothing and are tested
                ' against "" or with IsNothing. In VB a Nothing string compares equal to "", so
                ' either form sends a missing value to its default.
                .SmartEsmbg = Text.NullConvertNothing(DbData.Rows(i).Item("SMART_ESMBG"))
                'オプション追加 20120527
                .KarteOption = Text.NullConvertNothing(DbData.Rows(i).Item("KARTE_OPTION"))

                '時間帯グラフからM値表示機能 20130520
                .MValueOption = Text.NullConvertNothing(DbData.Rows(i).Item("MVALUE_OPTION"))
                'メタボ残機能 20130801
                .MetaboZan = Text.NullConvertNothing(DbData.Rows(i).Item("METABOZAN"))

                'ライトモード機能 20131113
                .LiteMode = Text.NullConvertNothing(DbData.Rows(i).Item("LITE_MODE"))

                '基本刻みデータ登録機能 20140729
                .BaseStep = Text.NullConvertNothing(DbData.Rows(i).Item("BASE_STEP"))

                '未受診月間隔期間指定機能
                .NonVisitMonthInterval = Text.NullConvertNothing(DbData.Rows(i).Item("NON_VISIT_MONTH_INTERVAL"))


                'e-SMBG 継続者一括更新
                .EsmbgAutoSynk = Text.NullConvertNothing(DbData.Rows(i).Item("ESMBG_AUTO_SYNK"))


                ' Defaults are applied only after every feature column is read, so each check sees
                ' the database value. The esmbg, smart esmbg, karte, M-value, metabo, lite mode
                ' and auto-sync flags fall back to "0", BaseStep to "8000" and
                ' NonVisitMonthInterval to "1".
                If .Esmbg = "" Then
                    .Esmbg = "0"
                End If
                If .SmartEsmbg = "" Then
                    .SmartEsmbg = "0"
                End If
                If .KarteOption = "" Then
                    .KarteOption = "0"
                End If

                If .MValueOption = "" Then
                    .MValueOption = "0"
                End If

                'メタボ残
                If .MetaboZan = "" Then
                    .MetaboZan = "0"
                End If

                'ライトモード機能 20131113
                If .LiteMode = "" Then
                    .LiteMode = "0"
                End If
                '基本刻みデータ登録機能 20140729
                If .BaseStep = "" Then
                    .BaseStep = "8000"
                End If

                '未受診月間隔期間指定機能
                If .NonVisitMonthInterval = "" Then
                    .NonVisitMonthInterval = "1"
                End If

                'e-SMBG 継続者一括更新
                If .EsmbgAutoSynk = "" Then
                    .EsmbgAutoSynk = "0"
                End If

                '日内変動日間グラフ　最大体調イベント・最小体調イベント表示色取得処理
                .DailyGraphUpdownColor = Text.NullConvertNothing(DbData.Rows(i).Item("DAILY_GRAPH_UPDOWN_COLOR"))

                '日内変動日間グラフ　最大体調イベント・最小体調イベント表示開始時刻幅設定
                .DailyGraphUpDeff = Text.NullConvertNothing(DbData.Rows(i).Item("DAILY_GRAPH_UP_DEFF"))
                .DailyGraphDownDeff = Text.NullConvertNothing(DbData.Rows(i).Item("DAILY_GRAPH_DOWN_DEFF"))

                ' Or evaluates both sides, which does not fail here because comparing a Nothing
                ' string with "" is allowed and gives True. The colour falls back to "0" and both
                ' the up and down widths to "75".
                If IsNothing(.DailyGraphUpdownColor) Or .DailyGraphUpdownColor = "" Then
                    .DailyGraphUpdownColor = "0"
                End If

                If IsNothing(.DailyGraphUpDeff) Or .DailyGraphUpDeff = "" Then
                    .DailyGraphUpDeff = "75"
                End If

                If IsNothing(.DailyGraphDownDeff) Or .DailyGraphDownDeff = "" Then
                    .DailyGraphDownDeff = "75"
                End If

                '日内変動日間グラフ　時間帯表示初期設定
                .TzTypeDefault = Text.NullConvertNothing(DbData.Rows(i).Item("TZTYPE_DEFAULT"))
                If IsNothing(.TzTypeDefault) Or .TzTypeDefault = "" Then
                    ' An empty time zone type becomes "1", not "0" as for most flags.
                    .TzTypeDefault = "1"
                End If

                '日内変動日間グラフ　開始時刻初期設定
                .DailyGraphStartTimeDeault = Text.NullConvertNothing(DbData.Rows(i).Item("DAILYGRAPH_START_TIME_DEFAULT"))
                If IsNothing(.DailyGraphStartTimeDeault) Or .DailyGraphStartTimeDeault = "" Then
                    ' The start-time default uses the same four-character form as the time fields
                    ' in TimeZoneUnit.
                    .DailyGraphStartTimeDeault = "0300"
                End If

                'ビューデータＭ値表示アドレス
                .DispDataADRR = Text.NullConvertNothing(DbData.Rows(i).Item("DIPS_DATA_ADRR"))
                If IsNothing(.DispDataADRR) Or .DispDataADRR = "" Then
                    .DispDataADRR = "0"
                End If

                'メモコメント入力
                .MemoInput = Text.NullConvertNothing(DbData.Rows(i).Item("MEMO_INPUT"))
                If IsNothing(.MemoInput) Or .MemoInput = "" Then
                    .MemoInput = "0"
                End If

                .CommentInput = Text.NullConvertNothing(DbData.Rows(i).Item("COMMENT_INPUT"))
                If IsNothing(.CommentInput) Or .CommentInput = "" Then
                    .CommentInput = "0"
                End If
                ' If both memo and comment input end up "0", even when both columns were empty and
                ' defaulted, CommentInput is switched to "1". So the two are never both "0" after
                ' a load. With MemoInput "1", CommentInput may stay "0".
                If .MemoInput = "0" And .CommentInput = "0" Then
                    .CommentInput = "1"
                End If

                '20121102時間帯ブロック表示スタイル追加
                .TimeBlockStripeFill = Text.NullConvertNothing(DbData.Rows(i).Item("TIMEBLOCK_STRIPE_FILL"))
                ' Stripe fill defaults to "1" and target range fill to "2", unlike the "0" default
                ' of the flag columns.
                If .TimeBlockStripeFill = "" Then
                    .TimeBlockStripeFill = "1"
                End If

                '20121102目標範囲表示スタイル追加
                .GraphTargetRengeFill = Text.NullConvertNothing(DbData.Rows(i).Item("GRAPH_TARGET_RENGE_FILL"))
                If .GraphTargetRengeFill = "" Then
                    .GraphTargetRengeFill = "2"
                End If

                'INF_MASTER.BARCORD_ID:0
                'バーコードID読取方法追加
                '0:読取中
                '1:入力式
                '2:読取時制限
                .BarCordId = Text.NullConvertNothing(DbData.Rows(i).Item("BARCORD_ID"))
                If .BarCordId = "" Then
                    ' The "0" default matches the first reading method listed above.
                    .BarCordId = "0"
                End If

                'INF_MASTER.NOREAD_ID_TEXT:-
                .NoReadIdText = Text.NullConvertNothing(DbData.Rows(i).Item("NOREAD_ID_TEXT"))
                If .NoReadIdText = "" Then
                    ' An empty no-read text becomes "-", not "0".
                    .NoReadIdText = "-"
                End If

                'INF_MASTER.CSV_OUTPUT_FLG:0
                'CSV出力
                '0:未使用(初期値)
                '1:使用
                .CsvOutputFlg = Text.NullConvertNothing(DbData.Rows(i).Item("CSV_OUTPUT_FLG"))
                If .CsvOutputFlg = "" Then
                    .CsvOutputFlg = "0"
                End If

                'INF_MASTER.CSV_OUTPUT_FLG2:0
                'CSV出力(2)
                '0:未使用(初期値)
                '1:使用
                .CsvOutputFlg2 = Text.NullConvertNothing(DbData.Rows(i).Item("CSV_OUTPUT_FLG2"))
                If .CsvOutputFlg2 = "" Then
                    .CsvOutputFlg2 = "0"
                End If

                'INF_MASTER.HL7_OUTPUT_FLG:0
                'HL7出力
                '0:未使用(初期値)
                '1:使用
                .Hl7OutputFlg = Text.NullConvertNothing(DbData.Rows(i).Item("HL7_OUTPUT_FLG"))
                ' This overwrites the HL7_OUTPUT_FLG value read earlier in the block, and supplies
                ' a "0" default that the earlier read lacked.
                If .Hl7OutputFlg = "" Then
                    .Hl7OutputFlg = "0"
                End If


                'INF_MASTER.ANALYSIS_USE:0
                '分析機能利用
                '0:利用不可（基本）
                '1:利用可
                .AnalysisUse = Text.NullConvertNothing(DbData.Rows(i).Item("ANALYSIS_USE"))
                If .AnalysisUse = "" Then
                    .AnalysisUse = "0"
                End If

                'オムロンSCシステム連携
                .OmronScSystem = Text.NullConvertNothing(DbData.Rows(i).Item("OMRON_SC_SYSTEM"))
                If .OmronScSystem = "" Then
                    .OmronScSystem = "0"
                End If

                'INF_MASTER.GRAPH_RANGE_STYLE
                .GraphRangeStyle = Text.NullConvertNothing(DbData.Rows(i).Item("GRAPH_RANGE_STYLE"))
                If .GraphRangeStyle = "" Then
                    .GraphRangeStyle = "0"
                End If

                '右上数字
                '未設定の場合は右上最大値（500）とする
                .GraphRangeUpper = Text.NullConvertNothing(DbData.Rows(i).Item("GRAPH_RANGE_UPPER"))
                If .GraphRangeUpper = "" Then
                    ' An unset upper value takes the class constant GRAPH_RANGE_MAX, "500", so
                    ' changing that constant changes the default for every load.
                    .GraphRangeUpper = GRAPH_RANGE_MAX
                End If

                'グラフ設定の詳細設定項目反映
                .SyukeiValueRound = Text.NullConvertNothing(DbData.Rows(i).Item("SYUKEI_VALUE_ROUND"))
                If .SyukeiValueRound = "" Then
                    ' The rounding, ratio, monthly average, simulation, Cv comparison and logbook
                    ' columns that follow all default to "0".
                    .SyukeiValueRound = "0"
                End If

                .RatioRateRound = Text.NullConvertNothing(DbData.Rows(i).Item("RATIO_RATE_ROUND"))
                If .RatioRateRound = "" Then
                    .RatioRateRound = "0"
                End If

                .MonthlyAverageGraph = Text.NullConvertNothing(DbData.Rows(i).Item("MONTHLY_AVERAGE_GRAPH"))
                If .MonthlyAverageGraph = "" Then
                    .MonthlyAverageGraph = "0"
                End If

                .TrendgraphHikakuSimulation = Text.NullConvertNothing(DbData.Rows(i).Item("TRENDGRAPH_HIKAKU_SIMULATION"))
                If .TrendgraphHikakuSimulation = "" Then
                    .TrendgraphHikakuSimulation = "0"
                End If

                'Cv グラフ設定の前回値反映(時間)
                .CvHikakuDisp = Text.NullConvertNothing(DbData.Rows(i).Item("CV_HIKAKU_DISP"))
                If .CvHikakuDisp = "" Then
                    .CvHikakuDisp = "0"
                End If

                'ログブックのコメント出力
                .LogbookCommentOutput = Text.NullConvertNothing(DbData.Rows(i).Item("LOGBOOK_COMMENT_OUTPUT"))
                If .LogbookCommentOutput = "" Then
                    .LogbookCommentOutput = "0"
                End If

                'ログブックの書式_両面印刷
                .LogbookLayoutBothprint = Text.NullConvertNothing(DbData.Rows(i).Item("LOGBOOK_LAYOUT_BOTHPRINT"))
                If .LogbookLayoutBothprint = "" Then
                    .LogbookLayoutBothprint = "0"
                End If

                'Ultra quick 下限値
                .UltraMin1 = CStr(Text.NullConvert(DbData.Rows(i).Item("ULTRA_MIN1")))
                ' The Ultra quick lower limits get no default, so an empty column stays as
                ' NullConvert returned it.
                .UltraMin2 = CStr(Text.NullConvert(DbData.Rows(i).Item("ULTRA_MIN2")))
                .UltraMin3 = CStr(Text.NullConvert(DbData.Rows(i).Item("ULTRA_MIN3")))


            End With
            ' Records are appended in the order the table returned them, so index 0 is the first
            ' row. The query has no ORDER BY, so it does not fix which row that is when the table
            ' holds several.
            DataMasters.Add(oDataMaster)
        Next
    End Sub


#End Region

#Region "独自メソッド"
    ''' <summary>
    ''' 時間帯の高値（マスタの既定）：朝・昼・夕食前（1,3,5）と不明は NORMAL_MAX1、就寝前・深夜（7,8）は NORMAL_MAX2、食後（2,4,6）は NORMAL_MAX3
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Function GetTimeZoneHighValue(ByVal prmTimeZoneId As Integer) As String
        ' Reads only the first record, so DataMasters must hold at least one row. Example: id 4
        ' gives NormalMax3, id 8 gives NormalMax2, and id 3 or an out-of-range 0 gives NormalMax1.
        With DataMasters(0)
            Return SelectByTimeZone(prmTimeZoneId, .NormalMax1, .NormalMax2, .NormalMax3)
        End With
    End Function

    ''' <summary>
    ''' 時間帯の低値（マスタの既定）：組の分け方は GetTimeZoneHighValue と同じ
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Function GetTimeZoneLowValue(ByVal prmTimeZoneId As Integer) As String
        ' Uses the same grouping with the minimum values: id 6 gives NormalMin3, id 7 gives
        ' NormalMin2 and id 1 gives NormalMin1.
        With DataMasters(0)
            Return SelectByTimeZone(prmTimeZoneId, .NormalMin1, .NormalMin2, .NormalMin3)
        End With
    End Function

    ''' <summary>
    ''' 解析期間（KAISEKI_KIKAN：月数）から、終了日までの解析開始日を求める
    ''' </summary>
    ''' <param name="prmEndDate">終了日</param>
    ''' <returns>終了日の解析期間の月数前の翌日。月数でない期間（"9"：前回の測定から等）は終了日。</returns>
    ''' <remarks>With 1 month and an end date of 15 June, the period starts on 16 May.</remarks>
    Public Function GetStartDateByKaisekiKikan(ByVal prmEndDate As Date) As Date
        Dim months As Integer
        ' TryParse fails on empty or non-numeric text, and OrElse stops there, so months is tested
        ' only after a successful parse. The value 9, zero and negatives also return the end date
        ' unchanged.
        If Not Integer.TryParse(DataMasters(0).KaisekiKikan, months) OrElse months = 9 OrElse months <= 0 Then
            Return prmEndDate
        End If
        ' AddMonths clamps to the last day of a shorter month. With 3 months and an end date of 31
        ' May, AddMonths(-3) gives the last day of February and AddDays(1) gives 1 March, in leap
        ' and common years alike.
        Return prmEndDate.AddMonths(-months).AddDays(1)
    End Function

    ''' <summary>
    ''' Shared and without state. Ids 2, 4 and 6 pick the third value, 7 and 8 the second, and every
    ''' other integer, including ones outside 1 to 8, falls through to the first.
    ''' </summary>
    Private Shared Function SelectByTimeZone(ByVal prmTimeZoneId As Integer, ByVal prmValue1 As String, ByVal prmValue2 As String, ByVal prmValue3 As String) As String
        Select Case prmTimeZoneId
            Case 2, 4, 6
                Return prmValue3
            Case 7, 8
                Return prmValue2
        End Select
        Return prmValue1
    End Function

    ''' <summary>
    ''' DBから最新のデータマスタ情報を取得します。
    ''' </summary>
    ''' <returns>DataMaster(INF_MASTER) - データマスタレコード</returns>
    ''' <remarks>
    ''' 取得に失敗した場合はNothingを返します。
    ''' </remarks>
    Public Function GetInfDataMaster() As DataMaster
        ' Builds its own connection instead of using the DB member, so it works on an instance
        ' made with the parameterless constructor. It still replaces DataMasters as a side effect.
        Dim odb As DBCommon = New DBCommon()
        Dim oDt As DataTable = New DataTable()
        Dim sSql As String
        Dim oDataMaster As New DataMaster()
        Try
            Call odb.Connect()
            sSql = " SELECT * FROM INF_MASTER"
            Call SetDataTable(odb.GetDataTable(sSql))
            ' When the table is empty, the blank DataMaster created above is returned rather than
            ' Nothing; every field in it is Nothing and no defaults are applied.
            If DataMasters.Count > 0 Then
                oDataMaster = DataMasters.Item(0)
            End If
            ' On success the connection is closed before returning.
            Call odb.Disconnect()
            Return oDataMaster
        Catch ex As Exception
            ' Any failure, including one in Connect or in the row mapping, ends here. If mapping
            ' failed partway, DataMasters keeps the rows added before the error. A second error
            ' from Disconnect is swallowed, and the caller receives Nothing.
            Try
                Call odb.Disconnect()
            Catch ex2 As Exception
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pairs a start and end time, each held as a four-character string in the HHMM layout the
    ''' field comments describe.
    ''' </summary>
    Public Class TimeZoneUnit
        ''' <summary>開始時刻</summary>
        Public StartTime As String          '開始時刻4文字　XXXX　　この４文字でHHMM　
        ''' <summary>終了時刻</summary>
        Public EndTime As String            '終了時刻4文字　XXXX

    End Class

    ''' <summary>
    ''' Plain record with one String field per INF_MASTER setting; numbers, times and flags are all
    ''' kept as text. SetDataTable assigns the fields and applies the defaults, and this class has
    ''' no logic of its own.
    ''' </summary>
    Public Class DataMaster
        ''' <summary>クリニック名</summary>
        Public ClinicName As String
        ''' <summary>パスワード</summary>
        Public Password As String
        ''' <summary>メールアドレス</summary>
        Public MailAddr As String
        ''' <summary>警告項目(Ｍ値間隔分析)自動表示区間(秒)</summary>
        Public KeikokuKikan As String
        ''' <summary>測定区間(秒)</summary>
        Public KaisekiKikan As String
        ''' <summary>返却パスの設定</summary>
        Public ReturanPrint As String
        ''' <summary>メール送信フラグ設定</summary>
        Public MailSend As String
        ''' <summary>送信方法</summary>
        Public MailMethod As String
        ''' <summary>SMTPサーバ</summary>
        Public MailSmpt As String
        ''' <summary>メール添付データ</summary>
        Public MailAttach As String
        ''' <summary>起動時のパスワード利用フラグ</summary>
        Public StartLock As String
        ''' <summary>印刷プレビュー(ビュー)設定</summary>
        Public PrintPreview As String
        ''' <summary>ＳＭＢＧグリッド設定モード設定</summary>
        Public SmbgGridMode As String
        ''' <summary>M値の受信設定</summary>
        Public ReceiveMode As String
        ''' <summary>自動保存する</summary>
        Public AutoSave As String
        ''' <summary>HL7ファイル出力パス</summary>
        Public Hl7SavePath As String
        ''' <summary>オートディスクモード</summary>
        Public AutoDisp As String
        ''' <summary>正常範囲(mg/dL)-2ヶ月データML上限</summary>
        Public NormalMax1 As String
        ''' <summary>正常範囲(mg/dL)-3ヶ月データML上限</summary>
        Public NormalMax2 As String
        ''' <summary>正常範囲(mg/dL)-ミール間食下限 ★ML上間とML下限間は仕様によると同じ値</summary>
        Public NormalMin1 As String
        ''' <summary>正常範囲(mg/dL)-ミール間食下限</summary>
        Public NormalMin2 As String
        ''' <summary>印刷の向き</summary>
        Public ReturnPrint2 As String
        ''' <summary>単位２</summary>
        Public MailAttach2 As String
        ''' <summary>プリントカウント</summary>
        Public PrintCount As String
        ''' <summary>メニューの単位</summary>
        Public UnitFlg As String
        '時間帯設定用****************************
        '1日目の時間帯設定 マスタに設定されている時間帯が5個なのでそのまま
        ''' <summary>時間帯1 開始時刻</summary>
        Public TzTime1_0 As String
        ''' <summary>時間帯1 終了時刻</summary>
        Public TzTime1_1 As String
        ''' <summary>時間帯2 開始時刻</summary>
        Public TzTime1_2 As String
        ''' <summary>時間帯2 終了時刻</summary>
        Public TzTime1_3 As String
        ''' <summary>時間帯3 開始時刻</summary>
        Public TzTime1_4 As String

        '2日目の時間帯設定、 マスタに設定されている時間帯が3個
        ''' <summary>時間帯4 開始時刻</summary>
        Public TzTime2_0 As String
        ''' <summary>時間帯4 終了時刻</summary>
        Public TzTime2_1 As String
        ''' <summary>時間帯5 開始時刻</summary>
        Public TzTime2_2 As String

        ''' <summary>印刷状態の保存</summary>
        Public PrintGraphSave As String
        ''' <summary>日間グラフ(ビュー)の表示状態</summary>
        Public GraphTypeSmbg As String
        ''' <summary>日内変動グラフ(ビュー)の表示状態</summary>
        Public GraphtypeHinkai As String
        ''' <summary>HL7出力フラグ</summary>
        Public Hl7OutputFlg As String
        ''' <summary>正常範囲(mg/dL)-5日間データML上限</summary>
        Public NormalMax3 As String
        ''' <summary>正常範囲(mg/dL)-5日間データML下限</summary>
        Public NormalMin3 As String
        ''' <summary>時間帯グラフ(開始時刻)</summary>
        Public StartTz As String
        ''' <summary>時間帯グラフ(時間帯表示)</summary>
        Public RangeTz As String
        ''' <summary>時間別グラフの種類</summary>
        Public JikanGraphTypeSmbg As String
        ''' <summary>時間帯グラフの開始時刻の比較フラグ</summary>
        Public StartTzHikaku As String
        ''' <summary>時間帯グラフの保存状態 (開始時刻)</summary>
        Public StartTzSave As String
        ''' <summary>時間帯グラフの保存状態 (時間帯表示)</summary>
        Public RangeTzSave As String
        ''' <summary>時間別グラフの保存状態</summary>
        Public DispJikanGraphSave As String
        ''' <summary>時間帯グラフの保存状態（開始時刻）（比較）</summary>
        Public StartTzHikakuSave As String
        ''' <summary>Mデータ表示</summary>
        Public DispDataMValue As String
        ''' <summary>曜日指定時のグラフ種類 (比較）</summary>
        Public YoubiGrHikaku As String
        'MMB1 Ver1.4 WEB連携対応 20140922 Start
        ''' <summary>バージョン番号</summary>
        Public VersionNo As String
        'MMB1 Ver1.4 WEB連携対応 20140922 End

        'MMB1 Ver1.6 体調及び服薬 20150323 Start
        ''' <summary>表示モード</summary>
        Public DisplayMode As String
        ''' <summary>検体温度エラー使用フラグ</summary>
        Public TempErrUseFlg As String
        ''' <summary>testファイル・コントロールファイル使用フラグ</summary>
        Public ControlUseFlg As String
        ''' <summary>deleteファイル使用フラグ</summary>
        Public DeleteUseFlg As String
        ''' <summary>日内変動日間グラフ　スタイル設定</summary>
        Public DailyGraphStyle As String

        ''' <summary>時間帯設定_日内変動日間グラフ 最大体調イベント・最小体調イベントの表示間隔値（全体）</summary>
        Public DlIntervalHikaku As String
        ''' <summary>ID最大長設定</summary>
        Public IdMaxLength As String
        ''' <summary>IDゼロ埋め設定 入力</summary>
        Public IdZeroPaddingEntry As String
        ''' <summary>IDゼロ埋め設定 ファイル名</summary>
        Public IdZeroPaddingFileName As String
        ''' <summary>基本情報連携フラグ</summary>
        Public PatientInfoLink As String
        ''' <summary>数値・時間測定_送信項目設定・kbn</summary>
        Public SendSettingKbn As String
        ''' <summary>数値・時間測定_送信項目設定・ID</summary>
        Public SendSetId As String
        ''' <summary>数値・時間測定_送信方法</summary>
        Public SendKbn As String
        ''' <summary> 出力単位</summary>
        Public MessageKbn As String
        'esmbg機能追加
        Public Esmbg As String
        'スマート e-SMBG機能追加
        Public SmartEsmbg As String

        'オプション追加 20120802
        Public KarteOption As String

        'M値連動表示 20130520
        Public MValueOption As String
        'メタボ残機能 20130801
        Public MetaboZan As String
        'ライトモード機能 20131113
        Public LiteMode As String

        '基本刻みデータ登録機能 20140729
        Public BaseStep As String
        '未受診月間隔期間指定機能
        Public NonVisitMonthInterval As String

        'MMB1 Ver1.7 e-SMBG継続者一括更新機能追加 20150617
        Public EsmbgAutoSynk As String
        '日内変動日間グラフ　最大体調イベント・最小体調イベント表示色取得処理
        Public DailyGraphUpdownColor As String

        '日内変動日間グラフ　最大体調イベント・最小体調イベント表示開始時刻幅設定
        Public DailyGraphUpDeff As String
        ''' <summary>
        ''' Paired with DailyGraphUpDeff; both become "75" when their column is empty.
        ''' </summary>
        Public DailyGraphDownDeff As String

        '日内変動日間グラフ　時間帯表示初期設定
        Public TzTypeDefault As String

        '日内変動日間グラフ　開始時刻初期設定
        Public DailyGraphStartTimeDeault As String

        ''' <summary>ビューデータＭ値表示アドレス</summary>
        Public DispDataADRR As String

        '2013.02.01　追加　メモコメント入力設定
        ''' <summary>コメント入力設定</summary>
        Public CommentInput As String
        ''' <summary>メモ入力設定</summary>
        Public MemoInput As String

        '２０１２年１０月２４日追加。日内変動日間のグラフの時間帯スタイルを追加
        ''' <summary>時間帯ブロック表示スタイル。</summary>
        Public TimeBlockStripeFill As String
        ''' <summary>目標範囲表示スタイル</summary>
        Public GraphTargetRengeFill As String
        ''' <summary>バーコードID読取方法追加</summary>
        Public BarCordId As String
        ''' <summary>IDに読取方法追加</summary>
        Public NoReadIdText As String
        ''' <summary>CSV出力</summary>
        Public CsvOutputFlg As String
        ''' <summary>CSV出力(2)</summary>
        Public CsvOutputFlg2 As String
        ''' <summary>HL7出力</summary>
        Public Hl7OutputPath As String
        ''' <summary>分析機能利用ファイル設定</summary>
        Public AnalysisUse As String
        ''' <summary>オムロンSCシステム連携</summary>
        Public OmronScSystem As String
        ''' <summary>グラフ表示レンジ</summary>
        Public GraphRangeStyle As String
        ''' <summary>右上値</summary>
        Public GraphRangeUpper As String

        '20150303　追加　測定グラフ設定　集計機能
        ''' <summary>四捨五入の基準</summary>
        Public SyukeiValueRound As String

        ''' <summary>算出欄（スケール比）</summary>
        Public RatioRateRound As String

        ''' <summary>月間の平均を結ぶグラフを表示するかどうか。</summary>
        Public MonthlyAverageGraph As String

        ''' <summary>前回シミュレーションを表示するかどうか。</summary>
        Public TrendgraphHikakuSimulation As String

        ''' <summary>Cvグラフ設定ウィンドウの前回の設定を反映するかどうか。</summary>
        Public CvHikakuDisp As String

        ''' <summary>ログブックのコメント出力</summary>
        Public LogbookCommentOutput As String
        ''' <summary>ログブックの書式_両面印刷</summary>
        Public LogbookLayoutBothprint As String
        ''' <summary>Ultra quick 下限値 1～3</summary>
        Public UltraMin1 As String
        ''' <summary>
        ''' UltraMin2 and UltraMin3 share the summary above and, like UltraMin1, get no default on
        ''' load.
        ''' </summary>
        Public UltraMin2 As String
        Public UltraMin3 As String

    End Class
#End Region

End Class

End Namespace
