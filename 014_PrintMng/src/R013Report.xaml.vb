' Builds the pages of a QC summary report as WPF Canvas objects. Each row covers one meter serial
' number and shows the count, average, SD and CV for the L, N and H reagent levels. SetPrm is the
' entry point: it stores the filter record and derives the filter values and header texts. It then
' calls UpdateReportData, which queries and aggregates the QC readings into ReportData, and
' MakeReportPage, which lays those rows out up to 23 per page into ReportList. Layout methods
' share positions through fields: SetHeader sets HeaderEnd, DataHeaderHeight, RowWidth and
' HeaderWidth, GetRowCanvas updates RowEnd, and SetLine reads both. So on each page the header
' must come before the rows and the column rules after the last row.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports LogLib
Imports PrintMng.Common


''' <summary>
''' R013Report.xaml の相互作用ロジック
''' </summary>
Public Class R013Report
    Implements IDisposable

    Const CLASS_NAME As String = "R013Report"

    Const PAGE_MAXROW As Integer = 23  '1ページの行数
    ''' <summary>
    ''' 1123 x 794 is A4 landscape at WPF's 96 device-independent units per inch; every page Canvas
    ''' gets this size.
    ''' </summary>
    Const A4_WIDTH As Integer = 1123
    Const A4_HEIGHT As Integer = 794
    Const MARGIN_LEFT As Integer = 35
    Const MARGIN_TOP As Integer = 7
    Const MARGIN_RIGHT As Integer = 15
    Const HEADER_MARGIN As Integer = 2
    ''' <summary>
    ''' Footer height, top margin and font size go unchanged to Print.SetPageFooter when
    ''' MakeReportPage closes a page.
    ''' </summary>
    Const FOOTER_HEIGHT As Integer = 80
    Const FOOTER_FONTSIZE As Integer = 12       '[ADD]2015-12-09 [フッターのフォントを変える]
    Const FOOTER_MARGIN_TOP As Integer = 12

    ''' <summary>
    ''' Column widths left to right, starting at MARGIN_LEFT: 35+120+120+258+258+259 = 1050, so the
    ''' table spans x 35 to 1085. SetLine walks these same widths to place its vertical rules.
    ''' </summary>
    Const NO_WIDTH As Integer = 35
    Const SERIALNO_WIDTH As Integer = 120
    Const MACHINE_NAME_WIDTH As Integer = 120
    Const REAGENT_L_WIDTH As Integer = 258
    Const REAGENT_N_WIDTH As Integer = 258
    Const REAGENT_H_WIDTH As Integer = 259
    ''' <summary>
    ''' Sub-columns inside each reagent block: 64+64+65+65 = 258, equal to the L and N block widths.
    ''' After the CV step SetLine therefore lands exactly on the next block's left edge. The H block
    ''' is 259, one unit wider than its sub-columns.
    ''' </summary>
    Const REAGENT_COUNT_WIDTH As Integer = 64
    Const REAGENT_AVG_WIDTH As Integer = 64
    Const REAGENT_SD_WIDTH As Integer = 65
    Const REAGENT_CV_WIDTH As Integer = 65

    ''' <summary>
    ''' Layout state shared by the page-building methods. SetHeader writes HeaderWidth, HeaderEnd,
    ''' HeaderHeight, DataHeaderHeight and RowWidth for each new page, and GetRowCanvas and SetLine
    ''' read them.
    ''' </summary>
    Private HeaderWidth As Double
    Private HeaderEnd As Double
    Private HeaderHeight As Double

    Private DataHeaderHeight As Double

    ''' <summary>
    ''' RowLeft is reset to MARGIN_LEFT at each page start. RowEnd is the bottom y of the most
    ''' recently placed row and is where SetLine stops its vertical rules.
    ''' </summary>
    Private RowWidth As Double
    Private RowLeft As Double
    Private RowEnd As Double

    ''' <summary>
    ''' Holds one Canvas per finished page, in order; MakeReportPage rebuilds it from empty on every
    ''' call.
    ''' </summary>
    Private ReportList As List(Of Canvas)                    'レポート1ページ目Canvas
    Private MasterRec As DataMasterDao.DataMaster

    ''' <summary>
    ''' Filter records passed to SetPrm; only element 0 is read, for meter, ward and date range.
    ''' </summary>
    Private QcRpt003Data As List(Of DataQcRpt003Dao.Record)

    ''' <summary>
    ''' One entry per printed row, in ward-id then serial-number order. UpdateReportData builds it;
    ''' MakeReportPage and GetTotalPage consume it.
    ''' </summary>
    Private ReportData As List(Of ReportDataList)

    Private mclsInfPoctByotoDao As InfPoctByotoDao
    ''' <summary>
    ''' Record 0 of the POCT master table. Its ByotoUseKbn decides between ward names and fixed ward
    ''' texts, and the record is handed to every R013Row.
    ''' </summary>
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record
    Private mclsDataQcDao As DataQcDao
    Private mclsInfPoctMeterLocationDao As InfPoctMeterLocationDao

    ''' <summary>
    ''' Page total for the page header, computed once per MakeReportPage before any page is drawn.
    ''' </summary>
    Private TotalPage As Integer

    ''' <summary>
    ''' Query filter value, left empty when the filter record's SetMeter is "ALL".
    ''' </summary>
    Private SerialNo As String = String.Empty
    ''' <summary>
    ''' Header display texts built in SetPrm. GetByotoID also compares SetByotoId against fixed
    ''' texts to choose the query's ward id, so its exact wording matters.
    ''' </summary>
    Private SetByotoId As String
    Private SetTerm As String
    Private SetMeter As String
    Private SetMeterCount As Integer
    Private ByotoId As String
    Private clsdgQcAggList As List(Of dgQcAggList)
    ''' <summary>
    ''' Accumulator for one run of consecutive query rows sharing a serial number. The descriptive
    ''' fields end up holding the run's last row, and each reagent level keeps its count and raw
    ''' measured values for the statistics step.
    ''' </summary>
    Private Class dgQcAggList
        Public Key As String
        Public ByotoName As String
        Public Serial_No As String
        Public Machine_Name As String
        Public Reagent_L_Count As Integer
        Public Reagent_L_Value As List(Of Double)
        Public Reagent_N_Count As Integer
        Public Reagent_N_Value As List(Of Double)
        Public Reagent_H_Count As Integer
        Public Reagent_H_Value As List(Of Double)
        ''' <summary>
        ''' Receives CInt of the record's ward id converted back to text, or "0" when that
        ''' conversion throws. The sort in UpdateReportData parses it with CInt again.
        ''' </summary>
        Public ByotoId As String
        Public Sub New()
            Reagent_L_Value = New List(Of Double)
            Reagent_N_Value = New List(Of Double)
            Reagent_H_Value = New List(Of Double)
        End Sub
    End Class
    ''' <summary>
    ''' One printed table row: for each level, a count plus an average, SD and CV already passed
    ''' through rounding or unit conversion for display.
    ''' </summary>
    Public Class ReportDataList
        Public Key As String
        Public ByotoName As String
        Public Serial_No As String
        Public Machine_Name As String
        Public Reagent_L_Count As Integer
        Public Reagent_L_Avg As Double
        Public Reagent_L_SD As Double
        Public Reagent_L_CV As Double
        Public Reagent_N_Count As Integer
        Public Reagent_N_Avg As Double
        Public Reagent_N_SD As Double
        Public Reagent_N_CV As Double
        Public Reagent_H_Count As Integer
        Public Reagent_H_Avg As Double
        Public Reagent_H_SD As Double
        Public Reagent_H_CV As Double
        Public Sub New()

        End Sub
    End Class
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
    ''' <summary>
    ''' Must be called before GetCanvas, and the order of its steps matters. The DAOs and the POCT
    ''' master record must exist before GetSetByotoId and GetSetMeter use them. SetByotoId, SerialNo
    ''' and ByotoId must be set before UpdateReportData reads them through GetByotoID. Any exception
    ''' is logged, leaving whatever was built so far.
    ''' </summary>
    Public Sub SetPrm(ByVal prmMasterRec As DataMasterDao.DataMaster,
                      ByVal mReportData As List(Of DataQcRpt003Dao.Record))
        Try
            MasterRec = prmMasterRec

            mclsInfPoctByotoDao = New InfPoctByotoDao
            Using clsDao = New DataInfPOCTMasterDao()
                clsDao.load()
                ' Only the first master record is used; it stays in a field after the DAO is
                ' disposed at End Using.
                mclsInfPOCTMasterRec = clsDao.GetRecord(0)
            End Using

            mclsDataQcDao = New DataQcDao
            mclsInfPoctMeterLocationDao = New InfPoctMeterLocationDao

            QcRpt003Data = mReportData
            ' With an empty list, SerialNo keeps its empty default and ByotoId and the three
            ' header texts are not assigned here.
            If QcRpt003Data.Count > 0 Then
                ' "ALL" clears SerialNo, so UpdateReportData passes an empty serial to
                ' GetQCDataList instead of the record's serial.
                Select Case QcRpt003Data(0).SetMeter
                    Case "ALL"
                        SerialNo = ""
                    Case Else
                        SerialNo = QcRpt003Data(0).SerialNo
                End Select

                Select Case QcRpt003Data(0).SetByotoId
                    Case "ALL"
                        ByotoId = ""
                    Case Else
                        ByotoId = QcRpt003Data(0).ByotoId
                End Select
                ' Takes the filter value rather than the record's ward id, so "ALL" becomes "All"
                ' and "UN" becomes "Ward is not set"; GetByotoID matches these texts later.
                SetByotoId = GetSetByotoId(QcRpt003Data(0).SetByotoId)
                ' Start and end dates are eight-digit values turned by GetDateByDigit8 into
                ' display dates before GetDispTerm joins them.
                SetTerm = GetDispTerm(GetDateByDigit8(QcRpt003Data(0).StartDate),
                                      GetDateByDigit8(QcRpt003Data(0).EndDate))
                ' TermId goes in as the machine-name fallback; GetSetMeter replaces it when a
                ' meter location record exists for the serial.
                SetMeter = GetSetMeter(QcRpt003Data(0).SetMeter, QcRpt003Data(0).ByotoId, QcRpt003Data(0).SerialNo, QcRpt003Data(0).TermId)
            End If

            ' Aggregation must finish before paging, since MakeReportPage and GetTotalPage both
            ' count ReportData.
            UpdateReportData()
            MakeReportPage()
        Catch ex As Exception

            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lays ReportData out into pages of at most PAGE_MAXROW rows. A page is closed when it reaches
    ''' 23 rows or at the last data row: column rules, footer, then added to ReportList. Example: 50
    ''' rows give pages of 23, 23 and 4 rows, with TotalPage 3. An empty ReportData produces no
    ''' pages.
    ''' </summary>
    Public Sub MakeReportPage()
        Try
            Dim clsCheckPageBreak As Boolean
            Dim clsPageBreak As Boolean
            Dim clsLastCheckPageBreak As Boolean
            Dim clsLastPageBreak As Boolean
            Dim clsLastDataBreak As Boolean
            Dim clsRowCount As Integer

            Dim clsCanvas As Canvas

            Dim DataCount As Integer

            Dim PageCount As Integer
            ReportList = New List(Of Canvas)

            clsPageBreak = False
            clsLastCheckPageBreak = False
            clsLastPageBreak = False

            clsRowCount = 0
            clsCanvas = New Canvas

            ' DataCount is the last index, -1 when there is no data, so the loop body then never
            ' runs.
            DataCount = ReportData.Count - 1
            clsLastDataBreak = False
            ' TotalPage must be known before the first SetHeader call, which passes it to the page
            ' header.
            TotalPage = GetTotalPage()
            PageCount = 0

            For i As Integer = 0 To DataCount

                clsCheckPageBreak = False

                ' Row count is 0 only for the first item, and is 23 right after a full page was
                ' closed, so either case starts a fresh canvas.
                If clsRowCount = 0 Or clsRowCount >= PAGE_MAXROW Then
                    clsPageBreak = True
                Else
                    clsPageBreak = False
                End If

                If clsPageBreak Then
                    PageCount += 1
                    ' Header, rows and rules all read RowLeft, so it is set before SetHeader.
                    RowLeft = MARGIN_LEFT
                    clsCanvas = New Canvas
                    clsCanvas.Width = A4_WIDTH
                    clsCanvas.Height = A4_HEIGHT
                    'ヘッダー
                    SetHeader(clsCanvas, PageCount)
                    clsRowCount = 0
                    clsCheckPageBreak = False
                    clsLastCheckPageBreak = False
                    clsLastPageBreak = False
                    clsLastDataBreak = False
                End If
                ' Incremented before building the row, so the first row on a page gets SetCount 1
                ' and sits directly under the column header. The data index i is passed
                ' separately, so the printed row number continues across pages.
                clsRowCount += 1
                Dim clsCanvasRow As Canvas = GetRowCanvas(clsRowCount, ReportData(i), i)
                ' A failed row build returns Nothing and is skipped; the slot stays empty because
                ' the row count has already advanced.
                If clsCanvasRow IsNot Nothing Then
                    clsCanvas.Children.Add(clsCanvasRow)
                End If

                ' Both triggers can fire on the same row (23 rows of data: row 23 fills the page
                ' and is the last), and the page is still closed only once.
                If clsRowCount = PAGE_MAXROW Then
                    clsCheckPageBreak = True
                    clsLastCheckPageBreak = True
                End If

                If i = DataCount Then
                    clsCheckPageBreak = True
                    clsLastCheckPageBreak = True
                    clsLastPageBreak = True
                End If


                ' Rules are drawn only after the page's last row, because their bottom end is
                ' RowEnd from the latest GetRowCanvas call.
                If clsCheckPageBreak Then
                    SetLine(clsCanvas)
                End If

                ' The footer takes HeaderWidth from this page's SetHeader; a page joins ReportList
                ' only here, once it is closed.
                If clsLastCheckPageBreak Or clsLastPageBreak Then
                    'フッター
                    PrintMng.Common.Print.SetPageFooter(clsCanvas, HeaderWidth, FOOTER_HEIGHT, FOOTER_MARGIN_TOP, MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)
                    ReportList.Add(clsCanvas)

                End If

            Next
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the table's vertical rules from the top of the column header down to RowEnd.
    ''' Full-height rules mark the left edge and the right edges of No, serial, machine and the L, N
    ''' and H blocks. Shorter rules, starting halfway down the column header, split each reagent
    ''' block into count, average, SD and CV. With RowLeft 35, full rules fall at x 35, 70, 190,
    ''' 310, 568, 826 and 1085, and split rules at 374, 438, 503, 632, 696, 761, 890, 954 and 1019.
    ''' </summary>
    Private Sub SetLine(ByRef prmCanvas As Canvas)

        Try
            Dim clsLeft As Double
            Dim clsTemp As Double
            Dim clsLine As Line
            clsLeft = RowLeft
            clsTemp = RowLeft

            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += NO_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += SERIALNO_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += MACHINE_NAME_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            ' Remembers the L block's left edge; after the three full block rules, the split rules
            ' restart from here.
            clsTemp = clsLeft

            clsLeft += REAGENT_L_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_N_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_H_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft = clsTemp + REAGENT_COUNT_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)


            clsLeft += REAGENT_AVG_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_SD_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            ' The CV right edge coincides with the next block boundary, already drawn as a full
            ' rule, so the position is only advanced here.
            clsLeft += REAGENT_CV_WIDTH

            clsLeft += REAGENT_COUNT_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)


            clsLeft += REAGENT_AVG_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_SD_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_CV_WIDTH

            clsLeft += REAGENT_COUNT_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)


            clsLeft += REAGENT_AVG_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_SD_WIDTH
            clsLine = GetLine()
            clsLine.X1 = clsLeft
            clsLine.X2 = clsLeft
            clsLine.Y1 = HeaderEnd - DataHeaderHeight / 2
            clsLine.Y2 = RowEnd
            prmCanvas.Children.Add(clsLine)

            clsLeft += REAGENT_CV_WIDTH

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row control and positions it on the page. SetCount is the 1-based slot on the
    ''' current page and drives the y offset; prmDataCount + 1 is the running row number given to
    ''' the row control. Example with assumed values: HeaderEnd 150 and a 25-unit row, SetCount 3
    ''' gives top 150 + 2*25 = 200 and RowEnd 225.
    ''' </summary>
    Private Function GetRowCanvas(ByVal SetCount As Integer, ByVal prmData As ReportDataList, ByVal prmDataCount As Integer) As Canvas
        Try
            Dim clsR013Row As R013Row = New R013Row(mclsInfPOCTMasterRec, MasterRec)
            clsR013Row.SetPrm(prmDataCount + 1, prmData)

            Dim clsCanvas As Canvas = clsR013Row.getcanvas()
            Dim clsTop As Double

            clsTop = HeaderEnd + (SetCount - 1) * clsCanvas.Height
            ' The underline goes into the row canvas in its local coordinates, before the row is
            ' positioned on the page.
            SetUnderLine(clsCanvas)
            ' RowEnd is overwritten for every row, so after a page's last row it holds that row's
            ' bottom edge for SetLine.
            RowEnd = clsTop + clsCanvas.Height
            Canvas.SetTop(clsCanvas, clsTop)
            Canvas.SetLeft(clsCanvas, RowLeft)
            Return clsCanvas
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Horizontal rule along a row's bottom edge, from x 0 to RowWidth in the row's own
    ''' coordinates; SetHeader must have set RowWidth first.
    ''' </summary>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        Try
            Dim clsLine As Line
            clsLine = GetLine()
            clsLine.X1 = 0
            clsLine.X2 = RowWidth
            clsLine.Y1 = prmCanvas.Height
            clsLine.Y2 = prmCanvas.Height
            prmCanvas.Children.Add(clsLine)
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub


    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Try
            Dim clsTop As Double
            Dim clsR013Header As R013Header
            Dim clsLine As Line

            clsTop = MARGIN_TOP + HeaderHeight

            clsR013Header = New R013Header

            Canvas.SetLeft(clsR013Header, RowLeft)
            Canvas.SetTop(clsR013Header, clsTop)
            prmCanvas.Children.Add(clsR013Header)

            HeaderEnd = clsTop + clsR013Header.Height
            clsLine = GetLine()
            clsLine.X1 = RowLeft
            clsLine.X2 = RowLeft + RowWidth
            clsLine.Y1 = clsTop
            clsLine.Y2 = clsTop
            prmCanvas.Children.Add(clsLine)

            clsLine = GetLine()
            clsLine.X1 = RowLeft
            clsLine.X2 = RowLeft + RowWidth
            clsLine.Y1 = clsTop + DataHeaderHeight
            clsLine.Y2 = clsTop + DataHeaderHeight
            prmCanvas.Children.Add(clsLine)
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Places the report header at MARGIN_TOP and the column header directly beneath it, with rules
    ''' along the column header's top and bottom. It records the sizes and positions that the row,
    ''' line and footer steps of the same page rely on. With IsDataHeaderOnly the report header is
    ''' still built and measured, so the column header sits at the same height, but it is not added.
    ''' </summary>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, Optional ByVal IsDataHeaderOnly As Boolean = False)
        Dim clsReportHeader As R013ReportHeader = New R013ReportHeader
        Dim clsTop As Double = MARGIN_TOP

        Try
            ' Gets the page index, TotalPage, and the ward, term and meter texts prepared in
            ' SetPrm.
            clsReportHeader.SetPrm(prmPageIdx, TotalPage, SetByotoId, SetTerm, SetMeter)
            Canvas.SetLeft(clsReportHeader, RowLeft)
            Canvas.SetTop(clsReportHeader, clsTop)
            HeaderHeight = clsReportHeader.Height
            clsTop += HeaderHeight
            If Not IsDataHeaderOnly Then
                prmCanvas.Children.Add(clsReportHeader)
            End If

            Dim clsDataHeader As R013Header = New R013Header
            Canvas.SetLeft(clsDataHeader, RowLeft)
            Canvas.SetTop(clsDataHeader, clsTop)
            DataHeaderHeight = clsDataHeader.Height
            RowWidth = clsDataHeader.Width
            prmCanvas.Children.Add(clsDataHeader)

            Dim clsLine As Line
            clsLine = GetLine()
            clsLine.X1 = RowLeft
            clsLine.X2 = RowLeft + RowWidth
            clsLine.Y1 = clsTop
            clsLine.Y2 = clsTop
            prmCanvas.Children.Add(clsLine)

            clsLine = GetLine()
            clsLine.X1 = RowLeft
            clsLine.X2 = RowLeft + RowWidth
            clsLine.Y1 = clsTop + DataHeaderHeight
            clsLine.Y2 = clsTop + DataHeaderHeight
            prmCanvas.Children.Add(clsLine)
            ' HeaderEnd is the y where the first data row starts; SetLine subtracts
            ' DataHeaderHeight from it to start rules at the column header's top.
            HeaderEnd = clsTop + DataHeaderHeight
            ' The footer drawn in MakeReportPage takes this width.
            HeaderWidth = clsReportHeader.Width
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every rule in the report uses this black 0.5-unit stroke; callers set the coordinates.
    ''' </summary>
    Private Function GetLine() As Line
        Try
            Dim clsLine As Line = New Line
            clsLine.Stroke = Brushes.Black
            clsLine.StrokeThickness = 0.5

            Return clsLine
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Pages needed for ReportData at PAGE_MAXROW rows each. Fewer than 23 rows, including none,
    ''' count as 1 page; otherwise the result is Math.Ceiling(count / 23). For example, 23 rows give
    ''' 1 and 47 rows give ceil(2.04) = 3.
    ''' </summary>
    Private Function GetTotalPage() As Integer
        Try
            Dim lnTotalPage As Integer = 0

            Dim PageMaxRow As Integer = PAGE_MAXROW
            If ReportData.Count < PageMaxRow Then
                lnTotalPage = 1
            Else
                lnTotalPage = Math.Ceiling(ReportData.Count / PageMaxRow)
            End If
            Return lnTotalPage
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the pages from the last MakeReportPage call, or Nothing if it has not run.
    ''' </summary>
    Public Function GetCanvas() As List(Of Canvas)
        Try
            Return ReportList
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Turns a ward filter value into header text, interpreting the value only when ByotoUseKbn is
    ''' "1". Then "ALL" and "UN" map to fixed texts and anything else is looked up as a ward id.
    ''' GetByotoID compares against "All" and "Ward is not set", so these texts must stay identical
    ''' in both places.
    ''' </summary>
    Private Function GetSetByotoId(SetByotoId As String) As String
        If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
            Select Case SetByotoId
                Case "ALL"
                    Return "All"
                Case "UN"
                    Return "Ward is not set"
                Case Else
                    Return mclsInfPoctByotoDao.GetByotoNamebyByotoId(SetByotoId)
            End Select
        Else
            Return "Ward settings are OFF"
        End If
    End Function

    ''' <summary>
    ''' 集計期間の表示 (yyyy/MM/dd ～ yyyy/MM/dd), as the QC summary screen shows it.
    ''' </summary>
    Private Function GetDispTerm(StartDate As String, EndDate As String) As String
        Return StartDate & " ～ " & EndDate
    End Function

    ''' <summary>
    ''' Header text for the meter filter. For a single meter it first builds "serial (ward,
    ''' machine)" from the caller's values. If a location record exists for the serial, it rebuilds
    ''' the text from the first location record's ward id and machine name instead.
    ''' </summary>
    Private Function GetSetMeter(SetMeter As String, SetByotoId As String, SerialNo As String, MachineName As String) As String
        Select Case SetMeter
            Case "ALL"
                Return "Show all"
            Case Else
                Dim tmpStr As String = SerialNo & " (" & GetSetByotoId(SetByotoId) & ", " & MachineName & ")"
                ' The lines below read RecordCount and Records(0) after this load.
                mclsInfPoctMeterLocationDao.Loadbyp(SerialNo)
                If mclsInfPoctMeterLocationDao.RecordCount > 0 Then
                    tmpStr = SerialNo & " (" & mclsInfPoctByotoDao.GetByotoNamebyByotoId(mclsInfPoctMeterLocationDao.Records(0).ByotoId) & ", " & mclsInfPoctMeterLocationDao.Records(0).MachineName & ")"
                End If
                Return tmpStr
        End Select
    End Function

    ''' <summary>
    ''' Queries QC readings for the chosen meter, ward and date range, and groups them per serial
    ''' number. For each reagent level it computes count, average, SD and CV, filling ReportData in
    ''' ward-then-serial order. Problems are shown in a message box; a query result of 2 leaves
    ''' ReportData empty.
    ''' </summary>
    Private Sub UpdateReportData()
        Try
            Dim clsdgQcAggDesc As IOrderedEnumerable(Of dgQcAggList)

            Dim clsByotoId As String
            Dim clsDgQcAggItem As dgQcAggList

            Dim dt As New DataSet
            Dim Ret As Integer
            Dim rec As DataQcDao.Record
            Dim nextId As String
            Dim nextrec As DataQcDao.Record

            Dim clsReportData As ReportDataList
            Dim avg As Double
            Dim cv As Double
            Dim sd As Double
            Dim CntReg As Integer
            ReportData = New List(Of ReportDataList)
            ReportData.Clear()

            clsByotoId = GetByotoID()

            Ret = mclsDataQcDao.GetQCDataList(SerialNo,
                                                clsByotoId,
                                                QcRpt003Data(0).StartDate,
                                                QcRpt003Data(0).EndDate,
                                                dt,
                                                5)

            ' 2 is the only result treated as an error here; any other result continues to
            ' aggregation.
            If Ret = 2 Then
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.EDIT_ERROR, CLASS_NAME, EventLogEntryType.Error, mclsDataQcDao.Message)
                MessageBox.Show("GetQCDataList Error:" & mclsDataQcDao.Message)
                Return
            End If

            clsDgQcAggItem = New dgQcAggList

            clsdgQcAggList = New List(Of dgQcAggList)
            ' Groups consecutive runs: a group closes when the next row has a different serial or
            ' this is the last row. Rows A, A, B give: i=0 no close, i=1 close A with 2 readings,
            ' i=2 close B. If the same serial appears in two separate runs, it yields two rows.
            For i As Integer = 0 To dt.Tables(0).Rows.Count - 1
                rec = New DataQcDao.Record
                mclsDataQcDao.SetRecord(dt.Tables(0).Rows(i), rec)
                nextId = String.Empty
                If (i + 1) < dt.Tables(0).Rows.Count Then
                    nextrec = New DataQcDao.Record
                    mclsDataQcDao.SetRecord(dt.Tables(0).Rows(i + 1), nextrec)
                    nextId = nextrec.SerialNo
                End If

                ' Each row of the run overwrites the descriptive fields, so the group keeps its
                ' last row's values.
                clsDgQcAggItem.Key = rec.Key
                clsDgQcAggItem.ByotoName = rec.ByotoName
                Try
                    ' CInt throws for a non-numeric ward id; that case is recorded as 0 and so
                    ' sorts first.
                    clsDgQcAggItem.ByotoId = CInt(rec.ByotoId)
                Catch ex As Exception
                    clsDgQcAggItem.ByotoId = 0
                End Try
                clsDgQcAggItem.Serial_No = rec.SerialNo
                clsDgQcAggItem.Machine_Name = rec.MachineName
                ' NONE readings are ignored. Every other type adds to its level's count and value
                ' list together, so each count equals its list length.
                Select Case rec.ReagentType
                    Case DataQcDao.ReagentType.NONE
                    Case DataQcDao.ReagentType.LOW
                        clsDgQcAggItem.Reagent_L_Count += 1
                        clsDgQcAggItem.Reagent_L_Value.Add(rec.MeasValue)
                    Case DataQcDao.ReagentType.NORMAL
                        clsDgQcAggItem.Reagent_N_Count += 1
                        clsDgQcAggItem.Reagent_N_Value.Add(rec.MeasValue)
                    Case DataQcDao.ReagentType.HIGH
                        clsDgQcAggItem.Reagent_H_Count += 1
                        clsDgQcAggItem.Reagent_H_Value.Add(rec.MeasValue)
                End Select

                If nextId <> rec.SerialNo OrElse (i = dt.Tables(0).Rows.Count - 1) Then
                    clsdgQcAggList.Add(clsDgQcAggItem)
                    clsDgQcAggItem = New dgQcAggList
                End If
            Next


            'Ward順、シリアルNo順
            clsdgQcAggDesc =
                From sl In clsdgQcAggList
                            Order By CInt(sl.ByotoId),
                                    sl.Serial_No

            ' Each group becomes one ReportDataList row. Statistics use the raw value lists, so
            ' rounding or unit conversion applies only to the finished figures.
            For i As Integer = 0 To clsdgQcAggDesc.Count - 1

                clsReportData = New ReportDataList
                With clsReportData
                    .Key = clsdgQcAggDesc(i).Key
                    .Serial_No = clsdgQcAggDesc(i).Serial_No

                    ' The ward label follows the same rules as GetSetByotoId: fixed text when
                    ' ByotoUseKbn is not "1", and fixed text for an empty ward name.
                    If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                        If clsdgQcAggDesc(i).ByotoName = String.Empty Then
                            .ByotoName = "Ward is not set"
                        Else
                            .ByotoName = clsdgQcAggDesc(i).ByotoName
                        End If
                    Else
                        .ByotoName = "Ward settings are OFF"
                    End If
                    .Machine_Name = clsdgQcAggDesc(i).Machine_Name
                    '-------------------------------------------------------------------------
                    '試薬：L
                    '-------------------------------------------------------------------------
                    CntReg = clsdgQcAggDesc(i).Reagent_L_Count
                    ' CV is derived from the SD and average just computed, so these three calls
                    ' must stay in this order; the same holds for N and H below.
                    avg = GetAvgValue(clsdgQcAggDesc(i).Reagent_L_Value)
                    sd = GetSDValue(CntReg, clsdgQcAggDesc(i).Reagent_L_Value)
                    cv = GetCVValue(sd, avg)
                    .Reagent_L_Count = CntReg
                    ' UnitFlg "1" passes the figures through ToHalfAdjust with 1 as the second
                    ' argument. Any other value sends them through GetTransValuemmol and back to
                    ' Double. The N and H levels below repeat this rule.
                    If MasterRec.UnitFlg = "1" Then

                        .Reagent_L_Avg = ToHalfAdjust(avg, 1)
                        .Reagent_L_SD = ToHalfAdjust(sd, 1)
                        .Reagent_L_CV = ToHalfAdjust(cv, 1)

                    Else

                        .Reagent_L_Avg = Convert.ToDouble(GetTransValuemmol(avg))
                        .Reagent_L_SD = Convert.ToDouble(GetTransValuemmol(sd))
                        .Reagent_L_CV = Convert.ToDouble(GetTransValuemmol(cv))

                    End If

                    '-------------------------------------------------------------------------
                    '試薬：N
                    '-------------------------------------------------------------------------
                    CntReg = clsdgQcAggDesc(i).Reagent_N_Count
                    avg = GetAvgValue(clsdgQcAggDesc(i).Reagent_N_Value)
                    sd = GetSDValue(CntReg, clsdgQcAggDesc(i).Reagent_N_Value)
                    cv = GetCVValue(sd, avg)
                    .Reagent_N_Count = CntReg
                    If MasterRec.UnitFlg = "1" Then

                        .Reagent_N_Avg = ToHalfAdjust(avg, 1)
                        .Reagent_N_SD = ToHalfAdjust(sd, 1)
                        .Reagent_N_CV = ToHalfAdjust(cv, 1)

                    Else

                        .Reagent_N_Avg = Convert.ToDouble(GetTransValuemmol(avg))
                        .Reagent_N_SD = Convert.ToDouble(GetTransValuemmol(sd))
                        .Reagent_N_CV = Convert.ToDouble(GetTransValuemmol(cv))

                    End If

                    '-------------------------------------------------------------------------
                    '試薬：H
                    '-------------------------------------------------------------------------
                    CntReg = clsdgQcAggDesc(i).Reagent_H_Count
                    avg = GetAvgValue(clsdgQcAggDesc(i).Reagent_H_Value)
                    sd = GetSDValue(CntReg, clsdgQcAggDesc(i).Reagent_H_Value)
                    cv = GetCVValue(sd, avg)
                    .Reagent_H_Count = CntReg
                    If MasterRec.UnitFlg = "1" Then

                        .Reagent_H_Avg = ToHalfAdjust(avg, 1)
                        .Reagent_H_SD = ToHalfAdjust(sd, 1)
                        .Reagent_H_CV = ToHalfAdjust(cv, 1)

                    Else

                        .Reagent_H_Avg = Convert.ToDouble(GetTransValuemmol(avg))
                        .Reagent_H_SD = Convert.ToDouble(GetTransValuemmol(sd))
                        .Reagent_H_CV = Convert.ToDouble(GetTransValuemmol(cv))

                    End If

                End With

                ReportData.Add(clsReportData)
            Next

        Catch ex As Exception
            MessageBox.Show("UpdateReportData error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the ward id passed to GetQCDataList by comparing the header text in SetByotoId. Ward
    ''' settings off gives "-9", "Ward is not set" gives "-1" and "All" gives "-2"; any other text
    ''' uses the ByotoId stored in SetPrm. An exception also falls back to "-9".
    ''' </summary>
    Private Function GetByotoID() As String

        Try
            Dim strByotoId As String = ""
            Dim strTmpWardSelect As String = ""

            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                strTmpWardSelect = SetByotoId

                If strTmpWardSelect.Equals("Ward is not set") = False And strTmpWardSelect.Equals("All") = False Then
                    strByotoId = ByotoId
                Else
                    If strTmpWardSelect.Equals("Ward is not set") Then
                        strByotoId = "-1"
                    Else
                        strByotoId = "-2"
                    End If
                End If

            Else
                strByotoId = "-9"
            End If

            Return strByotoId
        Catch ex As Exception
            Return "-9"
        End Try

    End Function

End Class
