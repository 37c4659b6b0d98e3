' Lays out a 24-rows-per-page table as a list of A4 landscape WPF canvases, one canvas per page.
' SetPrm stores the master record and the row data, creates the lookup DAOs that every row shares,
' and then calls MakeReportPage. MakeReportPage walks the rows in order. It opens each page with
' SetHeader, places each row with GetRowCanvas, and closes the page with SetLine and the footer
' before adding it to ReportList, which GetCanvas hands out. The layout fields carry positions
' from one call to the next, so the header, then the rows, then the vertical lines must be drawn
' in that order.
Imports System.Windows.Shapes
Imports System.Windows.Controls
Imports PrintMng.Common
Imports LogLib

Partial Public Class R010Report
    Implements IDisposable

    '==============================================================================
    '       Const
    '==============================================================================
    Private Const CLASS_NAME As String = "R010Report"

    ''' <summary>
    ''' Rows per page, used both by MakeReportPage's page break and by GetTotalPage. For example, 50
    ''' rows give pages of 24, 24 and 2.
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 24               '1ページ最大行数

    'A4横の幅(96dpi)
    Private Const A4_WIDTH As Integer = 1123                 'A4横の幅(96dpi)
    Private Const A4_HEIGHT As Integer = 794                 'A4横の高さ(96dpi)

    'キャンバス左上を起点とする
    Private Const MARGIN_LEFT As Integer = 35                '左マージン
    ''' <summary>
    ''' SetHeader places the page header at this y and the data header just below it, at 7 + 80 = 87
    ''' for the 80-high page header. MARGIN_LEFT (35) becomes RowLeft at each page start.
    ''' </summary>
    Private Const MARGIN_TOP As Integer = 7                  '上マージン
    Private Const MARGIN_RIGHT As Integer = 15               '右マージン
    Private Const HEADER_MARGIN As Integer = 2

    'フッター部
    Private Const FOOTER_HEIGHT As Integer = 80              'フッター高 
    Private Const FOOTER_FONTSIZE As Integer = 12            'フォントサイズ
    Private Const FOOTER_MARGIN_TOP As Integer = 12          'フッター上部マージン

    '各項目の幅
    Private Const NO_WIDTH As Integer = 35                  'No
    ''' <summary>
    ''' SetLine draws the column separators by adding these widths from left to right, so they only
    ''' line up with the row and header cells if those cells use the same widths. The eleven widths
    ''' total 1050, putting the right edge at 35 + 1050 = 1085 within the 1123 page.
    ''' </summary>
    Private Const ORDERNO_WIDTH As Integer = 120            '依頼No
    Private Const SERIALNO_WIDTH As Integer = 120           '機器シリアル
    Private Const PATIENTID_WIDTH As Integer = 120          '患者ID
    Private Const PATIENTNAME_WIDTH As Integer = 150        '患者氏名
    Private Const MEASDAY_WIDTH As Integer = 130            '測定日時
    Private Const TIMEZONE_WIDTH As Integer = 70            '時間帯
    Private Const GLUOCSE_WIDTH As Integer = 50             '血糖値
    Private Const HOSTSENDFLG_WIDTH As Integer = 80         '送信有無
    Private Const HLFLG_WIDTH As Integer = 50               'H/L Flg
    Private Const CAUSEFLG_WIDTH As Integer = 125           '要因チェック


    '==============================================================================
    '       Member
    '==============================================================================
    Private HeaderWidth As Double

    ''' <summary>
    ''' Y where the first data row starts, just below the data header. SetHeader sets it
    ''' (SetDataHeader can too), and GetRowCanvas and SetLine read it.
    ''' </summary>
    Private HeaderEnd As Double
    ''' <summary>
    ''' Height of the page header, set by SetHeader and read by SetDataHeader to place the data
    ''' header below it.
    ''' </summary>
    Private HeaderHeight As Double
    ''' <summary>
    ''' SetLine subtracts this from HeaderEnd so that the vertical lines start at the top edge of
    ''' the data header.
    ''' </summary>
    Private DataHeaderHeight As Double
    ''' <summary>
    ''' Taken from the data header's Width. It is the length of the header borders and of every row
    ''' underline.
    ''' </summary>
    Private RowWidth As Double
    ''' <summary>
    ''' Reset to MARGIN_LEFT each time MakeReportPage opens a page.
    ''' </summary>
    Private RowLeft As Double
    ''' <summary>
    ''' Bottom of the most recently placed row. GetRowCanvas updates it for each row, so when
    ''' SetLine runs at the end of a page it extends the lines down to that page's last row.
    ''' </summary>
    Private RowEnd As Double
    ''' <summary>
    ''' One canvas per finished page, rebuilt from scratch by each MakeReportPage call.
    ''' </summary>
    Private ReportList As List(Of Canvas)
    Private MasterRec As DataMasterDao.DataMaster
    Private ReportData As List(Of DataUnregistRpt001Dao.DataUnregistRpt001)

    ''' <summary>
    ''' Created once in SetPrm and passed to every R010Row, so all rows of one report share these
    ''' instances.
    ''' </summary>
    Private mclsPatientDao As DataPatientDao
    Private mclsMeasUserDao As DataMeasUserDao
    Private mclsInfCauseDao As DataInfCauseDao
    Private mclsInfPoctByotoDao As InfPoctByotoDao

    ''' <summary>
    ''' First record of the POCT master, read once in SetPrm and handed to each row.
    ''' </summary>
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record

    Private DataOrderDao As DataOrderDao

    ''' <summary>
    ''' Computed before the first page is drawn, because every page header prints it.
    ''' </summary>
    Private TotalPage As Integer


    '==============================================================================
    '       Constructor
    '==============================================================================
    Public Sub New()

        ' この呼び出しは、デザイナによって必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub

    ''' <summary>
    ''' レポート印刷用データ設定関数
    ''' </summary> 
    ''' <param name = "prmMasterRec">装置マスタ</param>
    ''' <param name = "mReportData">グリッドデータ</param>
    ''' <remarks></remarks>
    Public Sub SetPrm(prmMasterRec As DataMasterDao.DataMaster, mReportData As List(Of DataUnregistRpt001Dao.DataUnregistRpt001))

        ' Exceptions here are logged and swallowed. If one occurs before MakeReportPage runs,
        ' ReportList keeps its previous value, which is Nothing on a fresh instance.
        Try
            'パラメータの設定
            MasterRec = prmMasterRec

            '各部アイテムの初期化
            mclsPatientDao = New DataPatientDao
            mclsMeasUserDao = New DataMeasUserDao
            mclsInfCauseDao = New DataInfCauseDao
            mclsInfPoctByotoDao = New InfPoctByotoDao
            ' Of the four DAOs, only the cause DAO is loaded here; the other three are handed to
            ' rows just as constructed.
            mclsInfCauseDao.Load()
            Using tPOCTMasterDao As New DataInfPOCTMasterDao
                tPOCTMasterDao.load()
                ' Keeps the first record. The DAO itself is disposed at End Using, but this
                ' reference to its record stays in the field.
                mclsInfPOCTMasterRec = tPOCTMasterDao.GetRecord(0)
            End Using
            DataOrderDao = New DataOrderDao
            ' ReportData must be set before MakeReportPage runs, because GetTotalPage and the row
            ' loop both read it.
            ReportData = mReportData

            '印刷
            MakeReportPage()

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' レポート用ページ作成関数
    ''' </summary> 
    ''' <remarks></remarks>
    Public Sub MakeReportPage()

        ' With an empty ReportData, ilen is -1, the loop never runs and ReportList stays empty. A
        ' Nothing ReportData throws at Count, and the exception is logged, which also leaves the
        ' list empty.
        Try
            'Canvasリストの生成
            ReportList = New List(Of Canvas)

            'ページ切り替えフラグ設定
            Dim ChangePageFlg As Boolean = False
            'フッターライン出力フラグ
            Dim FooterLineOutFlg As Boolean
            '最終行出力フラグ
            Dim FinalLineOutFlg As Boolean = False
            ' Rows placed on the current page. Starting at 0 forces the first iteration to open
            ' page 1.
            Dim tRowCnt As Integer = 0

            Dim ilen As Integer = ReportData.Count - 1

            ' Placeholder only: tRowCnt is 0 on the first pass, so this canvas is replaced before
            ' any row is added.
            Dim tCanvas As New Canvas
            Dim PageBreak As Boolean = False

            ' Must be known before the first SetHeader, which prints "page x of y".
            TotalPage = GetTotalPage()
            '印刷部位の設定
            Dim prmPageIndex As Integer = 0
            '1ページ毎にキャンバスを作成する
            For tRow As Integer = 0 To ilen

                '改ページ処理
                If tRowCnt = 0 Or tRowCnt >= PAGE_MAXROW Then
                    ' tRowCnt reaches 24 only after a page has been closed, so the next record
                    ' opens a new page. With 25 records, index 24 sees tRowCnt 24 and starts page
                    ' 2.
                    ChangePageFlg = True
                Else
                    ChangePageFlg = False
                End If

                'フッターライン出力フラグを初期化する
                FooterLineOutFlg = False
                '改ページ処理
                If ChangePageFlg = True Then

                    '遷移後の印刷ページを+1する
                    prmPageIndex += 1

                    '印刷開始位置の設定
                    RowLeft = MARGIN_LEFT

                    'キャンバス作成(A4)
                    tCanvas = New Canvas
                    ' A fresh canvas for each page; the previous page's canvas is already held in
                    ' ReportList.
                    tCanvas.Width = A4_WIDTH
                    tCanvas.Height = A4_HEIGHT

                    'ヘッダーを作成
                    SetHeader(tCanvas, prmPageIndex)

                    '対象データ行を0にリセット
                    tRowCnt = 0
                    FooterLineOutFlg = False
                    FinalLineOutFlg = False
                    PageBreak = False

                End If

                ' Counted before GetRowCanvas, so the first row of a page gets slot 1 and is
                ' placed exactly at HeaderEnd.
                tRowCnt = tRowCnt + 1 '1ページ毎の行数をカウント

                '各行のキャンバスを作成
                Dim rowCanvas As Canvas = GetRowCanvas(tRowCnt, ReportData(tRow), tRow)
                ' GetRowCanvas returns Nothing after a logged failure. That row is left out, and
                ' later records are still placed.
                If rowCanvas IsNot Nothing Then
                    tCanvas.Children.Add(rowCanvas)
                End If

                '1ページの行数が最大行数に達すると、ページが変わる
                If tRowCnt = PAGE_MAXROW Then
                    ' The 24th row closes the page.
                    FooterLineOutFlg = True
                    PageBreak = True
                End If

                'データ行数が全データ行数に達すると、ページが終わる
                If tRow = ilen Then
                    ' The last record closes a partial page. When it is also the 24th row, both
                    ' blocks set the same flags and the page is still added only once.
                    FooterLineOutFlg = True
                    PageBreak = True
                    FinalLineOutFlg = True
                End If

                '縦線を設定
                If FooterLineOutFlg = True Then
                    ' Must come after the page's rows are placed, because SetLine reads the RowEnd
                    ' left by the last GetRowCanvas call.
                    SetLine(tCanvas)
                End If
                'フッターを作成
                If PageBreak = True Or FinalLineOutFlg = True Then
                    ' The footer width comes from the HeaderWidth set by this page's SetHeader;
                    ' the clinic name comes from MasterRec.
                    Common.Print.SetPageFooter(tCanvas, HeaderWidth, FOOTER_HEIGHT, FOOTER_FONTSIZE, MARGIN_LEFT, MasterRec.ClinicName, CStr(FOOTER_FONTSIZE))
                    ' Pages enter the list only here, so each canvas is added exactly once.
                    ReportList.Add(tCanvas)
                End If

            Next

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 縦線設定関数
    ''' </summary> 
    ''' <param name = "prmCanvas">作成したCanvas</param>
    ''' <remarks></remarks>
    Private Sub SetLine(ByRef prmCanvas As Canvas)

        ' Draws twelve vertical lines: the left edge plus one after each of the eleven columns.
        ' With RowLeft at 35 they fall at x = 35, 70, 190, 310, 430, 580, 710, 780, 830, 910, 960
        ' and 1085, each running from the top of the data header down to RowEnd.
        Try
            Dim Pos As Double = RowLeft
            Dim tLine As Line

            tLine = GetLine()

            '左端の縦線
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            'CANVASに明細ヘッダーを描画
            prmCanvas.Children.Add(tLine)

            'Noの縦線
            Pos = Pos + NO_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)


            '依頼Noの縦線
            Pos = Pos + ORDERNO_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '機器シリアルの縦線
            Pos = Pos + SERIALNO_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '患者IDの縦線
            Pos = Pos + PATIENTID_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '患者氏名の縦線
            Pos = Pos + PATIENTNAME_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '測定日時の縦線
            Pos = Pos + MEASDAY_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '時間帯の縦線
            Pos = Pos + TIMEZONE_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '血糖値の縦線
            Pos = Pos + GLUOCSE_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '送信有無の縦線
            Pos = Pos + HOSTSENDFLG_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            'H/Lの縦線
            Pos = Pos + HLFLG_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

            '要因の縦線
            Pos = Pos + CAUSEFLG_WIDTH
            tLine = GetLine()
            tLine.X1 = Pos
            tLine.X2 = Pos
            tLine.Y1 = HeaderEnd - DataHeaderHeight
            tLine.Y2 = RowEnd
            prmCanvas.Children.Add(tLine)

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Canvas作成関数
    ''' </summary> 
    ''' <param name = "SetCount">行数</param>
    ''' <param name = "prmData">明細行</param>
    ''' <param name = "prmDataCount">データのインデックス(0から)</param>
    ''' <remarks></remarks>
    Private Function GetRowCanvas(ByVal SetCount As Integer, prmData As DataUnregistRpt001Dao.DataUnregistRpt001, prmDataCount As Integer) As Canvas

        ' SetCount is the 1-based slot within the page and fixes the row's y position.
        ' prmDataCount is the 0-based index across all data and is passed as a 1-based number. For
        ' example, record index 29 is numbered 30 and sits in slot 6 of page 2.
        Try
            'CANVASに出力するデータをUserControlにセットする
            Dim oRow As New R010Row(mclsPatientDao, _
                                    mclsMeasUserDao, _
                                    mclsInfCauseDao, _
                                    mclsInfPoctByotoDao, _
                                    mclsInfPOCTMasterRec, _
                                    DataOrderDao, MasterRec)
            oRow.SetPrm(prmDataCount + 1, prmData)

            '出力したUserControlをCanvasに出力する
            Dim prmCanvas As Canvas = oRow.getcanvas()

            ' The offset uses this row's own Height, so the stacking is exact only when all rows
            ' share one height. Slot 3 with height h lands at HeaderEnd + 2h.
            Dim top As Double = HeaderEnd + ((SetCount - 1) * prmCanvas.Height)

            ' The underline is added in the row's local coordinates before the row is positioned,
            ' so it moves together with the row.
            SetUnderLine(prmCanvas)
            ' Recorded for SetLine, which extends the vertical lines down to the bottom of the
            ' last row.
            RowEnd = top + prmCanvas.Height

            '上位置を指定する
            Canvas.SetTop(prmCanvas, top)
            Canvas.SetLeft(prmCanvas, RowLeft)

            Return prmCanvas

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
            ' MakeReportPage skips a Nothing result, so a failed row is logged and left off the
            ' page.
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' 各行の下線追加処理
    ''' </summary> 
    ''' <param name = "prmCanvas">Canvas</param>
    ''' <remarks></remarks>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)

        ' Draws the line from x 0 to RowWidth at y equal to the row's height, which is the bottom
        ' edge of the row canvas. RowWidth must already have been set by SetHeader.
        Try

            Dim tLine As Line

            tLine = GetLine()
            tLine.X1 = 0
            tLine.X2 = RowWidth
            tLine.Y1 = prmCanvas.Height
            tLine.Y2 = prmCanvas.Height
            prmCanvas.Children.Add(tLine)

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' 固定ヘッダー設定関数
    ''' </summary> 
    ''' <param name = "prmCanvas">作成するCanvas</param>
    ''' <remarks></remarks>
    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        ' Places a data header below the page header, using the HeaderHeight from an earlier
        ' SetHeader, and resets HeaderEnd from this header's own Height. Its lower border uses the
        ' DataHeaderHeight stored by SetHeader.
        Try
            Dim wY As Double = MARGIN_TOP + HeaderHeight
            '固定ヘッダーの設定
            Dim oHead As New R010Header
            'ヘッダーの位置を設定
            Canvas.SetLeft(oHead, RowLeft)
            Canvas.SetTop(oHead, wY)
            prmCanvas.Children.Add(oHead)

            HeaderEnd = wY + oHead.Height

            Dim tLine As Line
            'ヘッダーの上の輪郭横線
            tLine = GetLine()
            tLine.X1 = RowLeft
            tLine.X2 = RowLeft + RowWidth
            tLine.Y1 = wY
            tLine.Y2 = wY
            'CANVASに明細ヘッダーを描画
            prmCanvas.Children.Add(tLine)

            'ヘッダーの下の輪郭横線
            tLine = GetLine()
            tLine.X1 = RowLeft
            tLine.X2 = RowLeft + RowWidth
            'ヘッダーの高さ分下に線を書く
            tLine.Y1 = wY + DataHeaderHeight
            tLine.Y2 = wY + DataHeaderHeight
            'CANVASに明細ヘッダーを描画
            prmCanvas.Children.Add(tLine)

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' ヘッダー設定関数
    ''' </summary> 
    ''' <param name = "prmCanvas">作成するCanvas</param>
    ''' <param name = "prmPageIdx">ページNo</param>
    ''' <remarks></remarks>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, Optional IsDataHeaderOnly As Boolean = False)
        ' Stacks the page header at (RowLeft, MARGIN_TOP) with the data header directly beneath
        ' it. It fills HeaderHeight, DataHeaderHeight, RowWidth, HeaderEnd and HeaderWidth, which
        ' the later row, line and footer calls for this page read.
        Dim tReportHeader As New R010ReportHeader
        Dim pos As Double = MARGIN_TOP

        Try

            ' SetPrm gives the header its height of 80 and width of 1053, so HeaderHeight and
            ' HeaderWidth must be read after this call.
            tReportHeader.SetPrm(CStr(prmPageIdx), CStr(TotalPage))
            Canvas.SetLeft(tReportHeader, RowLeft)
            Canvas.SetTop(tReportHeader, pos)
            HeaderHeight = tReportHeader.Height
            pos += HeaderHeight

            ' In data-header-only mode the page header is not added, but pos has already moved
            ' past it, so the data header keeps the same position.
            If IsDataHeaderOnly = False Then
                prmCanvas.Children.Add(tReportHeader)
            End If

            '明細ヘッダーの設定
            Dim oHead As New R010Header
            Canvas.SetLeft(oHead, RowLeft)
            Canvas.SetTop(oHead, pos)
            DataHeaderHeight = oHead.Height
            ' All horizontal rules and row underlines take their length from the data header's
            ' width.
            RowWidth = oHead.Width

            prmCanvas.Children.Add(oHead)

            Dim tLine As Line
            'ヘッダーの上の輪郭横線
            tLine = GetLine()
            tLine.X1 = RowLeft
            tLine.X2 = RowLeft + RowWidth
            tLine.Y1 = pos
            tLine.Y2 = pos
            'CANVASに明細ヘッダーを描画
            prmCanvas.Children.Add(tLine)

            'ヘッダーの下の輪郭横線
            tLine = GetLine()
            tLine.X1 = RowLeft
            tLine.X2 = RowLeft + RowWidth
            'ヘッダーの高さ分下に線を書く
            tLine.Y1 = pos + DataHeaderHeight
            tLine.Y2 = pos + DataHeaderHeight
            'CANVASに明細ヘッダーを描画
            prmCanvas.Children.Add(tLine)
            ' Top of slot 1: 7 + 80 + DataHeaderHeight.
            HeaderEnd = pos + DataHeaderHeight

            ' Passed on to the footer as its width.
            HeaderWidth = tReportHeader.Width

        Catch ex As Exception
            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected, _
                                     CLASS_NAME, _
                                     EventLogEntryType.Error, _
                                     ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ラインオブジェクト作成
    ''' </summary> 
    ''' <remarks></remarks>
    Private Function GetLine() As Line

        ' Every line in the report comes from here: black, with a thickness of 0.5.
        Try

            Dim tLine As New Line
            tLine.Stroke = System.Windows.Media.Brushes.Black 'ラインカラーの設定
            tLine.StrokeThickness = 0.5                        'ラインの太さ

            Return tLine

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' 総ページ数取得処理
    ''' </summary> 
    ''' <remarks></remarks>
    Private Function GetTotalPage() As Integer

        ' Rounds up. For example, 10 or 24 rows give 1 page, 25 give 2 and 49 give 3. Any count
        ' below 24, including 0, gives 1.
        Try

            Dim tPage As Integer = 0           '総ページ数
            Dim PageMaxRow As Integer = PAGE_MAXROW       '1ページの最大行数

            If ReportData.Count < PageMaxRow Then
                tPage = 1
            Else
                tPage = CInt(Math.Ceiling(ReportData.Count / PageMaxRow))
            End If
            Return tPage

        Catch ex As Exception

            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            Return 0

        End Try
    End Function

    ''' <summary>
    ''' Canvasリストの参照渡し
    ''' </summary> 
    ''' <remarks></remarks>
    Public Function GetCanvas() As List(Of Canvas)

        ' Returns the same list instance that MakeReportPage built, not a copy. It is Nothing if
        ' no page build has run yet.
        Try
            Return ReportList        'ReportListは既に設定されている

        Catch ex As Exception
            'ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Unexpected,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)
            Return Nothing

        End Try
    End Function
End Class
