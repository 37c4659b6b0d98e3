' Builds a multi-page printable report as a list of WPF canvases, one per page, from a list of
' report records. SetPrm stores the master record and the data, creates and loads the lookup
' objects that each row needs, then calls MakeReportPage. MakeReportPage walks the records and
' opens a new A4 landscape page every 24 rows with SetHeader. It stacks one row canvas per record
' below that header, then closes each page with vertical column lines and a footer. The layout
' fields (header end, row width, last row bottom) are shared state, so SetHeader must run before
' rows are placed, and rows before the column lines.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Drawing
Imports System.Drawing.Printing
Imports LogLib
Imports PrintMng.Common
Imports PrintMng.Common.Print
Imports LogLib.LogWriter


Partial Public Class R001Report
    Implements IDisposable


    '/*******************************************************************************
    '*
    ' <summary>
    '   R001Report: R001 SS¿ "
    ' </summary>
    ' <remarks> R001 SS"</remarks>
    '
    '*******************************************************************************/


#Region "2.2 Öpü[Ïè"


    '½½ÉxpÇLXg		'½½ÉxpÇLXg
    Private Const CLASS_NAME As String = "R001Report"

    ''' <summary>
    ''' Rows per page; MakeReportPage and GetTotalPage both split on this value, so changing it
    ''' changes both where pages break and the total page count printed in each header.
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 24

    ''' <summary>
    ''' Page size in WPF device-independent units (1/96 inch); 1123 x 794 is an A4 sheet in
    ''' landscape.
    ''' </summary>
    Private Const A4_WIDTH As Integer = 1123
    Private Const A4_HEIGHT As Integer = 794
    ''' <summary>
    ''' MARGIN_LEFT is the x where the headers, every row and the first column line start (through
    ''' RowLeft); MARGIN_TOP is the y of the report header.
    ''' </summary>
    Private Const MARGIN_LEFT As Integer = 35
    Private Const MARGIN_TOP As Integer = 7
    Private Const MARGIN_RIGHT As Integer = 15
    Private Const HEADER_MARGIN As Integer = 2
    ''' <summary>
    ''' These footer values are passed straight to SetPageFooter each time a page is closed.
    ''' </summary>
    Private Const FOOTER_HEIGHT As Integer = 80
    Private Const FOOTER_FONTSIZE As Integer = 12
    Private Const FOOTER_MARGIN_TOP As Integer = 12

    ''' <summary>
    ''' Column widths in left-to-right order; SetLine adds them one by one to place the vertical
    ''' borders, so they must match the column layout of the row and column-title controls. They
    ''' total 1050, so starting from x 35 the last border falls at 1085.
    ''' </summary>
    Private Const NO_WIDTH As Integer = 35
    Private Const SERIALNO_WIDTH As Integer = 120
    Private Const PATIENTID_WIDTH As Integer = 120
    Private Const PATIENTNAME_WIDTH As Integer = 150
    Private Const MEASDAY_WIDTH As Integer = 130
    Private Const TIMEZONE_WIDTH As Integer = 70
    Private Const GLUOCSE_WIDTH As Integer = 50
    Private Const HOSTSENDFLG_WIDTH As Integer = 80
    Private Const HLFLG_WIDTH As Integer = 50
    Private Const MARK_WIDTH As Integer = 60
    Private Const CAUSEFLG_WIDTH As Integer = 185

#End Region

#Region "2.4 "

#Region "NX[Ïè³é"

    ''' <summary>
    ''' p
    ''' </summary>
    Private HeaderWidth As Double

    ''' <summary>
    ''' f[^½pwb_I_
    ''' </summary>
    Private HeaderEnd As Double

    ''' <summary>
    ''' wb_CÌ³
    ''' </summary>
    Private HeaderHeight As Double

    ''' <summary>
    ''' f[^½wb_[CÌ³
    ''' </summary>
    Private DataHeaderHeight As Double

    ''' <summary>
    ''' ½½s
    ''' </summary>
    Private RowWidth As Double

    ''' <summary>
    ''' s
    ''' </summary>
    Private RowLeft As Double

    ''' <summary>
    ''' s
    ''' </summary>
    Private RowEnd As Double


    ''' <summary>
    ''' ½ÌÈC		'½Ìevw
    ''' </summary>
    Private ReportList As List(Of Canvas)

    ''' <summary>
    ''' }X^î		'}X^î
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster

    ''' <summary>
    ''' SÀÑÉOChi©ÌAýóÌæð[
    ''' </summary>
    Private ReportData As List(Of DataPoctRpt001Dao.DataPoctRpt001)

    ''' <summary>
    ''' a@ e[u
    ''' </summary>
    Private mclsPatientDao As DataPatientDao

    ''' <summary>
    ''' §¥Ò}X^ eui
    ''' </summary>
    Private mclsMeasUserDao As DataMeasUserDao

    ''' <summary>
    ''' CÓM[h}X^ e[u
    ''' </summary>
    Private mclsInfCauseDao As DataInfCauseDao

    ''' <summary>
    ''' `÷îñe[u
    ''' </summary>
    Private mclsInfPoctByotoDao As InfPoctByotoDao

    ''' <summary>
    ''' CROOm[gî
    ''' </summary>
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record

    ''' <summary>
    ''' úîñe		'úîñe
    ''' </summary>
    Private mclsHinkaiDao As DataHinkaiDao

#End Region

#Region "og[Ïè³é"

    ''' <summary>
    ''' y[Wo[Ïè
    ''' </summary>
    Private TotalPage As Integer

#End Region

#End Region

#Region "2.5 R\tB"


    '/*******************************************************************************
    '*
    ' <summary>
    '    NX					: R001Report
    '*******************************************************************************/

#Region "NX"

    ''' <summary>
    ''' RXgN^			'RXgN^
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Áú			'Áú
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

    ''' <summary>
    ''' Ïð_ÉZbg	'Ïð_ÉZbg
    ''' </summary>
    ''' <param name="prmMasterRec">IuWFNgÝèîñÌÏ</param>
    ''' <param name="mReportData">[</param>
    ''' <remarks>IuWFNgÝèîñÌÏð_ÉZbg</remarks>
    Public Sub SetPrm(ByVal prmMasterRec As DataMasterDao.DataMaster, ByVal mReportData As List(Of DataPoctRpt001Dao.DataPoctRpt001))
        ' Any failure below is only logged; if it happens before MakeReportPage runs, ReportList
        ' is never built and GetCanvas returns Nothing.
        Try

            'Ïð_ÉZbg
            MasterRec = prmMasterRec

            ' One instance of each lookup object is handed to every row that GetRowCanvas builds,
            ' so anything loaded here is loaded once per report rather than once per row.
            mclsPatientDao = New DataPatientDao()
            mclsHinkaiDao = New DataHinkaiDao()
            mclsMeasUserDao = New DataMeasUserDao()
            mclsInfCauseDao = New DataInfCauseDao()
            mclsInfPoctByotoDao = New InfPoctByotoDao()

            'CÓM[h}X^
            mclsInfCauseDao.Load()

            'CROOm[gî
            Using InfPOCTMasterDao = New Common.DataInfPOCTMasterDao
                InfPOCTMasterDao.load()

                ' Only the first record is kept; it stays referenced by the field after the DAO is
                ' disposed at End Using, and every row receives it.
                mclsInfPOCTMasterRec = InfPOCTMasterDao.GetRecord(0)
            End Using

            '[hbgðð
            ReportData = mReportData
            '[o
            MakeReportPage()

        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

#End Region

#Region "Ïè³ép[gÌåï"


    '/*******************************************************************************
    '*
    ' <summary>
    '   y[hðì¬éB					'y[hðì¬éB
    '   App.config©ÎÛf[^Ìo^
    '*******************************************************************************/
#Region "y[hðì¬éB"

    ''' <summary>
    ''' Rebuilds ReportList from ReportData, with every PAGE_MAXROW consecutive records sharing one
    ''' page canvas. A page is added to the list only when it is closed, either because it is full
    ''' or because it holds the last record. With no records the loop never runs and the list stays
    ''' empty. For example, 50 records give pages of 24, 24 and 2 rows.
    ''' </summary>
    Public Sub MakeReportPage()

        Try

            '½Ìevw
            ReportList = New List(Of Canvas)

            Dim IsHeader As Boolean = False
            Dim IsFooter As Boolean = False
            Dim IsLine As Boolean = False

            Dim SetCount As Integer = 0

            '^CAEgLX
            Dim ReportCanvas As Canvas = New Canvas

            ' Index of the last record; it is -1 for an empty list, which skips the loop.
            Dim Datacount As Integer = ReportData.Count - 1

            '[qwb_
            Dim DataHead As Boolean = False

            '^CAEgLX
            TotalPage = GetTotalPage()

            '½½Ny[
            Dim PageCount As Integer = 0

            ' TotalPage is computed before the loop because SetHeader prints it on every page.
            For i As Integer = 0 To Datacount

                Dim IsRowLine As Boolean = False

                ' A new page starts on the first record (SetCount 0) and on the record after a
                ' full page, because closing a page leaves SetCount at 24, which is >=
                ' PAGE_MAXROW.
                If SetCount = 0 _
                    Or SetCount >= PAGE_MAXROW Then
                    'P^[ÚàÌêA[qwb_^
                    IsHeader = True
                Else
                    IsHeader = False
                End If

                If IsHeader Then

                    ' 1-based page number shown in this page's header.
                    PageCount += 1

                    '½½_CAEg UÌÈ
                    RowLeft = MARGIN_LEFT

                    '½Ìi[
                    ReportCanvas = New Canvas()
                    ' Each page canvas is a full A4 landscape sheet.
                    ReportCanvas.Width = A4_WIDTH
                    ReportCanvas.Height = A4_HEIGHT

                    ' Besides drawing, SetHeader sets HeaderEnd, RowWidth and HeaderWidth, which
                    ' this page's rows, column lines and footer then read.
                    SetHeader(ReportCanvas, PageCount)

                    ' Reset so that the first row of the new page is placed directly at HeaderEnd.
                    SetCount = 0

                    IsRowLine = False
                    IsFooter = False
                    IsLine = False

                    DataHead = False
                End If

                ' SetCount is now the 1-based position of this record within the current page.
                SetCount += 1

                Dim RowCanvas As Canvas
                ' i is the index over the whole report, so row numbers continue across pages; a
                ' Nothing result leaves an empty slot on the page and leaves RowEnd unchanged.
                RowCanvas = GetRowCanvas(SetCount, ReportData(i), i)
                If RowCanvas IsNot Nothing Then
                    ReportCanvas.Children.Add(RowCanvas)
                End If

                ' Page full: close it now; the next record then opens a new page through the check
                ' at the top of the loop.
                If SetCount = PAGE_MAXROW Then
                    IsRowLine = True
                    IsFooter = True
                End If

                ' The last record closes its page even when that page holds fewer than 24 rows.
                If i = Datacount Then
                    IsRowLine = True
                    IsFooter = True
                    IsLine = True
                End If

                's
                If IsRowLine Then
                    '1píu[Ìù
                    SetLine(ReportCanvas)
                End If

                ' The footer spans HeaderWidth from this page's report header and shows the clinic
                ' name from the master record. Because pages are added only here, every canvas in
                ' ReportList is a finished page.
                If IsFooter _
                    Or IsLine Then
                    SetPageFooter(ReportCanvas, HeaderWidth, FOOTER_HEIGHT, FOOTER_FONTSIZE, MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)
                    ReportList.Add(ReportCanvas)
                End If

            Next

        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' eypL[A
    ''' </summary>
    ''' <param name="prmCanvas">pL[Î</param>
    Private Sub SetLine(ByRef prmCanvas As Canvas)

        ' Draws the 12 vertical column borders of the current page, from the top of the column
        ' titles (HeaderEnd - DataHeaderHeight) down to RowEnd, the bottom of the last row placed.
        ' X starts at RowLeft and advances by each column width in turn: 35, 70, 190, 310, 460,
        ' 590, 660, 710, 790, 840, 900, 1085.
        Try
            Dim LineTmp As Double

            LineTmp = RowLeft

            Dim Line As Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += NO_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += SERIALNO_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += PATIENTID_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += PATIENTNAME_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += MEASDAY_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += TIMEZONE_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += GLUOCSE_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += HOSTSENDFLG_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += HLFLG_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += MARK_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            LineTmp += CAUSEFLG_WIDTH
            Line = GetLine()
            Line.X1 = LineTmp
            Line.X2 = LineTmp
            Line.Y1 = HeaderEnd - DataHeaderHeight
            Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)
        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' sCX^X
    ''' </summary>
    ''' <param name="prmData">[ðÝèP[</param>
    ''' <param name="prmDataCount">±½Ì[Ìs</param>
    ''' <returns>sCX^X</returns>
    Private Function GetRowCanvas(ByVal SetCount As Integer, ByVal prmData As DataPoctRpt001Dao.DataPoctRpt001, ByVal prmDataCount As Integer) As Canvas

        ' Builds one R001Row from a record and returns its canvas already positioned on the page,
        ' or Nothing if anything fails.
        Try
            Dim RowCanvas As R001Row = New R001Row(mclsPatientDao, mclsMeasUserDao, mclsInfCauseDao, mclsInfPoctByotoDao, mclsInfPOCTMasterRec, mclsHinkaiDao, MasterRec)

            ' The displayed row number is prmDataCount + 1, which makes it 1-based over the whole
            ' report.
            RowCanvas.SetPrm(prmDataCount + 1, prmData, MasterRec.BarCordId)

            'sLÌÆ¾ðÎÛÉÁ·éB
            Dim PageCanvas As Canvas = RowCanvas.getcanvas()

            'CAEgÑÌJnÊu
            Dim RowTop As Double
            ' Rows stack below the column titles with no gap; with row height h, the third row on
            ' a page (SetCount 3) starts at HeaderEnd + 2h.
            RowTop = HeaderEnd + ((SetCount - 1) * PageCanvas.Height)

            ' The underline is added in the row canvas's own coordinates, so it moves with the
            ' row.
            SetUnderLine(PageCanvas)

            ' RowEnd tracks the bottom of the latest row so that SetLine can end the column
            ' borders there.
            RowEnd = RowTop + PageCanvas.Height
            Canvas.SetTop(PageCanvas, RowTop)
            Canvas.SetLeft(PageCanvas, RowLeft)
            Return PageCanvas

        Catch ex As Exception

            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' ºüÌãïû«ð`æ(`æ­ªãÜÅ£Ä)
    ''' </summary>
    '''<param name="prmCanvas">CANVAS</param>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        ' Draws a row's bottom border from x 0 to RowWidth at y equal to the canvas height, in the
        ' row's own coordinates; RowWidth must already have been set by SetHeader.
        Try
            Dim Line As Line = GetLine()
            Line.X1 = 0
            Line.X2 = RowWidth
            Line.Y1 = prmCanvas.Height
            Line.Y2 = prmCanvas.Height

            prmCanvas.Children.Add(Line)

        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' f[^wb_æè
    ''' </summary>
    ''' <param name="prmCanvas">t^</param>
    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Try

            Dim HeaderTop As Double
            HeaderTop = MARGIN_TOP + HeaderHeight
            Dim DateHead As R001Header

            '½½_CAEg UÌÈ
            DateHead = New R001Header(MasterRec.BarCordId)
            Canvas.SetLeft(DateHead, RowLeft)
            Canvas.SetTop(DateHead, HeaderTop)
            prmCanvas.Children.Add(DateHead)

            HeaderEnd = HeaderTop + DateHead.Height

            '½½¶ ã¼üðC
            Dim Line As Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = HeaderTop
            Line.Y2 = HeaderTop
            prmCanvas.Children.Add(Line)

            '½½¶ Sðû
            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = HeaderTop + DataHeaderHeight
            Line.Y2 = HeaderTop + DataHeaderHeight
            prmCanvas.Children.Add(Line)

        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' wb_ð`æ
    ''' </summary>
    ''' <param name="prmCanvas">t^</param>
    ''' <param name="prmPageIdx">ûügep</param>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, _
                          ByVal prmPageIdx As Integer, Optional ByVal IsDataHeaderOnly As Boolean = False)

        ' Places the report header at MARGIN_TOP and the column titles directly under it, draws a
        ' line above and below the titles, and records the heights and widths that the rest of the
        ' page layout depends on.
        Dim ReportMasterHeader As R001ReportHeader = New R001ReportHeader()

        Dim PageCanvas As R001Header
        Dim Line As Line
        Dim DataTop As Double = MARGIN_TOP

        Try
            '½½_CAEg UÌÈ

            ReportMasterHeader.SetPrm(prmPageIdx, TotalPage)

            Canvas.SetLeft(ReportMasterHeader, RowLeft)
            Canvas.SetTop(ReportMasterHeader, DataTop)
            ' Height is read after SetPrm, which fixes the header control at 80 high, so the
            ' column titles start at 7 + 80 = 87.
            HeaderHeight = ReportMasterHeader.Height

            DataTop += HeaderHeight
            If IsDataHeaderOnly = False Then
                prmCanvas.Children.Add(ReportMasterHeader)
            End If

            'f[^æêæ­ð`æ
            PageCanvas = New R001Header(MasterRec.BarCordId)
            Canvas.SetLeft(PageCanvas, RowLeft)
            Canvas.SetTop(PageCanvas, DataTop)

            DataHeaderHeight = PageCanvas.Height

            ' RowWidth is taken from the column-title control, so the header lines and every row
            ' underline match its width.
            RowWidth = PageCanvas.Width
            prmCanvas.Children.Add(PageCanvas)

            '½½ã¼üðC
            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = DataTop
            Line.Y2 = DataTop
            prmCanvas.Children.Add(Line)

            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = DataTop + DataHeaderHeight
            Line.Y2 = DataTop + DataHeaderHeight
            prmCanvas.Children.Add(Line)

            ' HeaderEnd is where the first row goes; HeaderWidth (1053 after SetPrm) is used as
            ' the footer width when the page is closed.
            HeaderEnd = DataTop + DataHeaderHeight
            HeaderWidth = ReportMasterHeader.Width
        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every border and underline uses this same thin black stroke; the function returns Nothing
    ''' only if creating the line fails.
    ''' </summary>
    Private Function GetLine() As Line
        Try
            Dim Line As Line = New Line()
            Line.Stroke = System.Windows.Media.Brushes.Black
            Line.StrokeThickness = 0.5

            Return Line
        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' ^CAEgæ¾
    ''' </summary>
    Private Function GetTotalPage() As Integer
        ' Fewer than 24 records, including none, count as one page; otherwise the result is the
        ' ceiling of count / 24. For example, 24 records give 1 and 50 give 3, which matches where
        ' MakeReportPage breaks pages. The function returns 0 on error.
        Try
            Dim PageCount As Integer = 0

            Dim PageMaxRow As Integer = PAGE_MAXROW

            If ReportData.Count < PageMaxRow Then
                PageCount = 1
            Else
                PageCount = CInt(Math.Ceiling(ReportData.Count / PageMaxRow))
            End If
            Return PageCount

        Catch ex As Exception

            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' ãS
    ''' </summary>
    Public Function GetCanvas() As List(Of Canvas)
        ' Returns the list built by the most recent MakeReportPage call, or Nothing if it was
        ' never built.
        Try

            Return ReportList
        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

#End Region
#End Region


End Class
