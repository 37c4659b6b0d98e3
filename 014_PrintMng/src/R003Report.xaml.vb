' Builds a multi-page landscape report of QC result rows as a list of WPF Canvas pages. SetPrm
' stores the master record and rows, creates the lookup DAOs, resolves the ward, term and meter
' header texts from the first row, tallies pass and NG counts, then calls MakeReportPage.
' MakeReportPage opens a new canvas every PAGE_MAXROW rows through SetHeader, places each row from
' GetRowCanvas below HeaderEnd, and finishes each page with the column lines from SetLine and a
' footer before adding it to ReportList, which GetCanvas returns. The layout fields HeaderEnd,
' RowWidth and RowEnd are written by SetHeader and GetRowCanvas and read by SetLine, so a page's
' header must come before its rows, and its rows before its lines. Most methods log exceptions and
' carry on rather than rethrow.
Imports PrintMng.Common
Imports System.Windows.Controls
Imports System.Windows.Shapes

Partial Public Class R003Report
    Implements IDisposable

    Private Const CLASS_NAME As String = "R003Report"

#Region "21.H 1page max row"
    ''' <summary>
    ''' Rows per page. A page is closed when its row counter reaches 21, and GetTotalPage divides by
    ''' this same value.
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 21
#End Region

#Region "21.3 A4 WIDTH A4 HEIGHT"
    ''' <summary>
    ''' Page canvas size in WPF device-independent units (1/96 inch), which is A4 in landscape: the
    ''' width is the long side.
    ''' </summary>
    Private Const A4_WIDTH As Integer = 1123

    Private Const A4_HEIGHT As Integer = 794
#End Region

#Region "21.4 MARGIN LEFT"
    ''' <summary>
    ''' Copied into RowLeft at the start of every page, so it is the x origin for both headers,
    ''' every row and every column line.
    ''' </summary>
    Private Const MARGIN_LEFT As Integer = 35
#End Region

#Region "21.5 MARGIN TOP"
    ''' <summary>
    ''' Y position of the report header. SetHeader places the column header at this value plus the
    ''' report header's height.
    ''' </summary>
    Private Const MARGIN_TOP As Integer = 7
#End Region

#Region "21.6 MARGIN RIGHT"
    Private Const MARGIN_RIGHT As Integer = 15
#End Region

#Region "21.7 HEADER_MARGIN"
    Private Const HEADER_MARGIN As Integer = 2
#End Region

#Region "21.8 FOOTER_HEIGHT"
    Private Const FOOTER_HEIGHT As Integer = 80
#End Region

#Region "21.9 FOOTER_FONTSIZE"
    Private Const FOOTER_FONTSIZE As Integer = 12
#End Region

#Region "21.10 FOOTER MARGIN TOP"
    Private Const FOOTER_MARGIN_TOP As Integer = 12
#End Region

#Region "21.11 NO WIDTH"
    ''' <summary>
    ''' The column widths run in the order No, SerialNo, MachineName, MeasUser, MeasDay,
    ''' MarkDivTmpErr2, SensorLot, SensorExpryDate, ReagentType, UpperLimit, MeasValue, Graph.
    ''' SetLine steps its x by these same amounts in this order: the total is
    ''' 35+100+90+100+100+60+100+100+60+90+60+155 = 1050, so the table ends at x = 35 + 1050 = 1085,
    ''' inside the 1123 page width.
    ''' </summary>
    Private Const NO_WIDTH As Integer = 35
#End Region

#Region "21.12 SERIALNO WIDTH"
    Private Const SERIALNO_WIDTH As Integer = 100
#End Region

#Region "21.13 MACHINENAME WIDTH"
    Private Const MACHINENAME_WIDTH As Integer = 90
#End Region

#Region "21.14 MEASUSERID WIDTH"
    Private Const MEASUSERID_WIDTH As Integer = 100
#End Region

#Region "21.15 MEASDAY WIDTH"
    Private Const MEASDAY_WIDTH As Integer = 100
#End Region

#Region "21.16 MARKDIVTMPERR2 WIDTH"
    Private Const MARKDIVTMPERR2_WIDTH As Integer = 60
#End Region

#Region "21.17 SENSORLOTNO WIDTH"
    Private Const SENSORLOTNO_WIDTH As Integer = 100
#End Region

#Region "21.18 SENSOREXPRYDATE WIDTH"
    Private Const SENSOREXPRYDATE_WIDTH As Integer = 100
#End Region

#Region "21.19 REAGENTTYPE WIDTH"
    Private Const REAGENTTYPE_WIDTH As Integer = 60
#End Region

#Region "21.20 UPPERLIMIT WIDTH"
    Private Const UPPERLIMIT_WIDTH As Integer = 90
#End Region

#Region "21.21 MEASVALUE WIDTH"
    Private Const MEASVALUE_WIDTH As Integer = 60
#End Region

#Region "21.22 GRAPH WIDTH"
    Private Const GRAPH_WIDTH As Integer = 155

#End Region

#Region "8.1 HEADER_WIDTH"
    ''' <summary>
    ''' Width of the report header control, set in SetHeader and passed to SetPageFooter as the
    ''' footer width.
    ''' </summary>
    Private HeaderWidth As Double

#End Region

#Region "8.2 HEADER_END"
    ''' <summary>
    ''' Y where the first data row starts, equal to MARGIN_TOP plus the report header height plus
    ''' the column header height. GetRowCanvas stacks rows from here.
    ''' </summary>
    Private HeaderEnd As Double

#End Region

#Region "8.2 HEADER_END"
    ''' <summary>
    ''' Height of the report header, taken from the control in SetHeader and used to offset the
    ''' column header below it.
    ''' </summary>
    Private HeaderHeight As Double

#End Region

#Region "data header height"
    ''' <summary>
    ''' Height of the column header. SetLine starts its vertical lines at HeaderEnd minus this
    ''' value, so they also divide the column header cells.
    ''' </summary>
    Private DataHeaderHeight As Double
#End Region

#Region "lineWidth"
    ''' <summary>
    ''' Width of the column header control. It is the length of the horizontal header lines and of
    ''' every row underline.
    ''' </summary>
    Private RowWidth As Double
#End Region

#Region "rowleft"
    Private RowLeft As Double
#End Region

#Region "rowEnd"
    ''' <summary>
    ''' Bottom edge of the most recently placed row. SetLine draws down to this value, so on a short
    ''' last page the column lines stop at its last row.
    ''' </summary>
    Private RowEnd As Double
#End Region

#Region "21.31 将来使用する Canvas のリスト"
    ' レポートリスト
    Private ReportList As List(Of Canvas)
#End Region

#Region "22 マスタレコード"
    ''' <summary>
    ''' Source of ClinicName for every page footer. It is also handed to each R003Row.
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster
#End Region

#Region "21.32 奇数・行データリスト"
    ''' <summary>
    ''' Rows in print order. The first row also supplies the ward, term and meter texts for the
    ''' header.
    ''' </summary>
    Private ReportData As List(Of DataQcRpt001Dao.DataQcRpt001)

#End Region

#Region "22 Deviceデータ"
    Dim mclsPatientDao As DataPatientDao
    Dim mclsMeasUserDao As DataMeasUserDao
    Dim mclsInfCauseDao As DataInfCauseDao
    ''' <summary>
    ''' These lookups are shared by reference with every R003Row built for the report.
    ''' </summary>
    Dim mclsInfPoctByotoDao As InfPoctByotoDao
    Dim mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record
    Dim mclsDataQcDao As DataQcDao
    Dim mclsInfPoctMeterLocationDao As InfPoctMeterLocationDao

    ''' <summary>
    ''' Computed before the first page is built, so that each page header can show its page number
    ''' against the total.
    ''' </summary>
    Private TotalPage As Integer
#End Region

#Region "整理番号・共通・モノ"
    ''' <summary>
    ''' Header texts resolved once from the first data row and passed to every page header. They
    ''' stay Nothing when there are no rows.
    ''' </summary>
    Private SetByotoId As String
    Private SetTerm As String
    Private SetMeter As String
#End Region

#Region "結果の集計をかける、機能としてテスト取得"
    ''' <summary>
    ''' Incremented only inside SetPrm and never reset, so a second SetPrm call on the same instance
    ''' adds to the earlier totals.
    ''' </summary>
    Private PassCount As Integer
    Private NGCount As Integer
#End Region

    ''' <summary>
    ''' The body is empty, so Dispose releases nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

#Region "23.2 共通処理"
    ''' <summary>
    ''' Entry point. If mReportData is Nothing, the Count access throws, the exception is logged,
    ''' MakeReportPage is skipped and GetCanvas then returns Nothing.
    ''' </summary>
    Public Sub SetPrm(prmMasterRec As DataMasterDao.DataMaster, mReportData As System.Collections.Generic.List(Of DataQcRpt001Dao.DataQcRpt001))
        Try
            '★共通処理

            MasterRec = prmMasterRec

            mclsPatientDao = New DataPatientDao
            mclsMeasUserDao = New DataMeasUserDao
            mclsInfCauseDao = New DataInfCauseDao
            mclsInfPoctByotoDao = New InfPoctByotoDao

            mclsInfCauseDao.Load()


            'INSERT 2013.05.27 Get ByotoUseKbn
            mclsInfPoctMeterLocationDao = New InfPoctMeterLocationDao()
            ' The Using block disposes the master DAO after its first record is read. That
            ' record's ByotoUseKbn decides how GetSetByotoId renders ward names.
            Using mclsInfPOCTMasterDao As New DataInfPOCTMasterDao()
                mclsInfPOCTMasterDao.load()
                mclsInfPOCTMasterRec = mclsInfPOCTMasterDao.GetRecord(0)
            End Using


            mclsDataQcDao = New DataQcDao

            ReportData = mReportData

            ' With zero rows, the header texts stay unset and the counts stay zero. MakeReportPage
            ' still runs, but its loop bound is -1, so ReportList ends up empty.
            If ReportData.Count > 0 Then
                ''Byoto
                SetByotoId = GetSetByotoId(ReportData(0).SetByotoId)

                ''対象期間　開始日～終了日
                SetTerm = GetSetTerm(ReportData(0).SetTerm, ReportData(0).StartDate, ReportData(0).EndDate)

                ''メーター
                SetMeter = GetSetMeter(ReportData(0).SetMeter, ReportData(0).ByotoId, ReportData(0).SerialNo, ReportData(0).TermId)

                ''カウントする
                For i As Integer = 0 To ReportData.Count - 1 Step 1
                    ' QcPass 0 counts as a pass and 1 counts as NG. Any other value is counted in
                    ' neither tally.
                    Select Case ReportData(i).QcPass
                        Case 0
                            PassCount += 1
                        Case 1
                            NGCount += 1

                    End Select
                Next
            End If

            ' Must run last, because page headers read TotalPage-independent texts and counts set
            ' above, and rows read ReportData.
            MakeReportPage()

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
#End Region

#Region "2.12 Byoto"
    ''' <summary>
    ''' When ByotoUseKbn is "1", "ALL" maps to "All", "UN" maps to "Ward is not set", and any other
    ''' id is looked up by name. Any other flag value gives "Ward settings are OFF", whatever the
    ''' id. GetSetMeter reuses this for its fallback text.
    ''' </summary>
    Private Function GetSetByotoId(SetByotoId As String) As String

        If (mclsInfPOCTMasterRec.ByotoUseKbn = "1") Then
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

#End Region

#Region "2.12 Meter "
    ''' <summary>
    ''' "ALL" gives "Show all". Otherwise the caller passes the row's TermId as MachineName. For
    ''' example, with serial "A1", ward "UN", TermId "T" and the flag "1", the fallback is "A1 (Ward
    ''' is not set, T)". If a meter location record exists for the serial, its first record's ward
    ''' name and machine name replace the fallback, and that ward lookup ignores ByotoUseKbn.
    ''' </summary>
    Private Function GetSetMeter(SetMeter As String, SetByotoId As String, SerialNo As String, MachineName As String) As String


        Select Case SetMeter
            Case "ALL"
                Return "Show all"
            Case Else
                Dim meteText As String = SerialNo & " (" & GetSetByotoId(SetByotoId) & ", " & MachineName & ")"
                mclsInfPoctMeterLocationDao.Loadbyp(SerialNo)
                If mclsInfPoctMeterLocationDao.RecordCount > 0 Then
                    meteText = SerialNo & " (" & mclsInfPoctByotoDao.GetByotoNamebyByotoId(mclsInfPoctMeterLocationDao.Records(0).ByotoId) & ", " & mclsInfPoctMeterLocationDao.Records(0).MachineName & ")"
                End If

                Return meteText
        End Select


    End Function
#End Region

#Region "2.13 期間設定"
    ''' <summary>
    ''' 2.13 期間設定
    ''' </summary>
    ''' <param name="SetTerm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSetTerm(SetTerm As String, StartDate As String, EndDate As String) As String

        ' Both dates are formatted through GetDateByDigit8 before the period label is chosen. For
        ' example, SetTerm "3" yields "3 months( start ～ end )", while any value other than "1",
        ' "3" or "6" yields just "start ～ end".
        Dim startEnd As String = Common.Text.GetDateByDigit8(StartDate) & " ～ " & Common.Text.GetDateByDigit8(EndDate)
        Select Case SetTerm
            Case "1"
                Return "1 month( " + startEnd + " )"
            Case "3"
                Return "3 months( " + startEnd + " )"
            Case "6"
                Return "6 months( " + startEnd + " )"
            Case Else
                Return startEnd

        End Select
    End Function
#End Region

#Region "23.3 ユーザーコントロールの作成"

    ''' <summary>
    ''' Rebuilds ReportList from scratch on every call. For example, with 45 rows, TotalPage is 3
    ''' and the pages hold rows 1–21, 22–42 and 43–45. Row 21 fills page one, and on the next
    ''' iteration the counter at 21 triggers a new page.
    ''' </summary>
    Public Sub MakeReportPage()
        Try


            ' レポートリストの作成
            ReportList = New List(Of Canvas)

            Dim isHeaderWrite As Boolean = False
            Dim isFooterWrite As Boolean = False
            Dim isLastRow As Boolean = False
            Dim nowRowCount As Integer = 0
            ' This placeholder is replaced on the first iteration, because the row counter starts
            ' at 0 and forces a header.
            Dim canvas As New Canvas

            ' データサイズの取得
            Dim maxRowCount As Integer = ReportData.Count - 1
            Dim isLineWrite As Boolean = False

            ''Page　Count_ヘッダーに記載する
            TotalPage = GetTotalPage()

            Dim nowPageCount As Integer = 0
            'データ行繰り返し
            For RowCount As Integer = 0 To maxRowCount
                isLineWrite = False
                ' 行数が0行または最大行数ならheaderを作る
                If nowRowCount = 0 Or nowRowCount >= PAGE_MAXROW Then
                    isHeaderWrite = True
                Else
                    isHeaderWrite = False
                End If

                'ヘッダー行と最初の行処理
                If isHeaderWrite Then
                    ''idxを作る　印刷用
                    nowPageCount += 1
                    ' 初期座標
                    RowLeft = MARGIN_LEFT
                    ' Each page gets its own canvas, and rows are added only to the current one
                    ' until the next header replaces it.
                    canvas = New Canvas
                    canvas.Width = A4_WIDTH
                    canvas.Height = A4_HEIGHT
                    'データヘッダー
                    SetHeader(canvas, nowPageCount)
                    ' 行数
                    nowRowCount = 0
                    isLineWrite = False
                    isFooterWrite = False
                    isLastRow = False
                    isHeaderWrite = False
                End If

                'データ行数の取得
                nowRowCount += 1
                'データ行の取得
                Dim row As Canvas = GetRowCanvas(nowRowCount, ReportData(RowCount), RowCount)
                'データ行の追加
                If row IsNot Nothing Then
                    canvas.Children.Add(row)
                End If

                ' 21行目ならフッターを描く
                If nowRowCount = PAGE_MAXROW Then
                    isLineWrite = True
                    isFooterWrite = True
                End If

                ' データの最終行の位置(通過)
                If RowCount = maxRowCount Then
                    isLineWrite = True
                    isFooterWrite = True
                    isLastRow = True
                End If

                ' セルの検査線
                If isLineWrite Then
                    'セルの検査1
                    SetLine(canvas)
                End If

                'フッターヘッダー
                If isFooterWrite Or isLastRow Then
                    'フッターの追加
                    PrintMng.Common.Print.SetPageFooter(canvas, HeaderWidth, 80, 12, 35, MasterRec.ClinicName, 12)
                    ' リストへの追加
                    ReportList.Add(canvas)

                End If

            Next
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

#End Region

#Region "23.4 検査線のセット"
    ''' <summary>
    ''' Draws 13 vertical lines at the column boundaries, from the top of the column header
    ''' (HeaderEnd - DataHeaderHeight) down to RowEnd. With RowLeft 35, they run from x 35 to x
    ''' 1085.
    ''' </summary>
    Private Sub SetLine(ByRef prmCanvas As Canvas)
        Try

            Dim col As Double = RowLeft
            Dim worklne As Line

            ' No
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)


            col += 35

            ' SerialNo
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)


            col += 100

            ' MachineName
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)


            col += 90

            ' MeasUserName
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 100

            ' MeasDay
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 100

            ' MarkDivTmpErr2
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 60

            ' SensorLot
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 100

            ' SensorExpryDate
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 100

            ' The remaining boundaries, after SensorExpryDate, follow the ReagentType, UpperLimit,
            ' MeasValue and Graph widths in that order.
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 60

            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 90

            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 60

            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)

            col += 155

            ' The right edge of the Graph column, and so of the whole table.
            worklne = GetLine()
            worklne.X1 = col
            worklne.X2 = col
            worklne.Y1 = (HeaderEnd - DataHeaderHeight)
            worklne.Y2 = RowEnd
            prmCanvas.Children.Add(worklne)


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

#End Region

#Region "23.5 データ行の取得"
    ''' <summary>
    ''' R003Row receives the 1-based display number prmDataCount + 1. The row's top is HeaderEnd +
    ''' (SetCount - 1) × row height; for example, HeaderEnd 100, height 25 and SetCount 3 give a top
    ''' of 150 and a RowEnd of 175. On failure it returns Nothing and leaves RowEnd unchanged.
    ''' </summary>
    Private Function GetRowCanvas(SetCount As Integer, prmData As DataQcRpt001Dao.DataQcRpt001, prmDataCount As Integer) As Canvas
        Try

            Dim newRow As New R003Row(mclsMeasUserDao, mclsInfPoctByotoDao, mclsInfPOCTMasterRec, mclsInfPoctMeterLocationDao, MasterRec)
            newRow.SetPrm(prmDataCount + 1, prmData)

            Dim rowCanvas As Canvas = newRow.getcanvas()
            Dim rowTop As Double = HeaderEnd + (SetCount - 1) * rowCanvas.Height

            ' 下線
            SetUnderLine(rowCanvas)

            ' The top uses this row's own height for all earlier slots, so placement is exact only
            ' while every row has the same height.
            RowEnd = rowTop + rowCanvas.Height

            Canvas.SetTop(rowCanvas, rowTop)
            Canvas.SetLeft(rowCanvas, RowLeft)

            Return rowCanvas

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Public Function GetCanvas() As List(Of Canvas)"

    ''' <summary>
    ''' 作成したページの Canvas リストを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCanvas() As List(Of Canvas)
        ' Returns Nothing before MakeReportPage has run. After a run it holds one canvas per
        ' finished page.
        Try
            Return ReportList
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Works in the row canvas's own coordinates: the underline runs from x 0 to RowWidth along the
    ''' row's bottom edge.
    ''' </summary>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)

        Try

            Dim worklne As Line

            ' 下線
            worklne = GetLine()
            worklne.X1 = 0
            worklne.X2 = RowWidth
            worklne.Y1 = prmCanvas.Height
            worklne.Y2 = prmCanvas.Height

            prmCanvas.Children.Add(worklne)


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Try

            Dim LeftMargin As Double = MARGIN_TOP + HeaderHeight

            Dim newheader As R003Header

            newheader = New R003Header

            Canvas.SetLeft(newheader, RowLeft)
            Canvas.SetTop(newheader, LeftMargin)
            prmCanvas.Children.Add(newheader)


            HeaderEnd = LeftMargin + newheader.Height

            Dim workLine As Line

            workLine = GetLine()
            workLine.X1 = RowLeft
            workLine.X2 = RowLeft + RowWidth
            workLine.Y1 = LeftMargin
            workLine.Y2 = LeftMargin

            prmCanvas.Children.Add(workLine)
            workLine = GetLine()
            workLine.X1 = RowLeft
            workLine.X2 = RowLeft + RowWidth
            workLine.Y1 = LeftMargin + DataHeaderHeight
            workLine.Y2 = LeftMargin + DataHeaderHeight

            prmCanvas.Children.Add(workLine)


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Places the report header at MARGIN_TOP and the column header directly below it, draws lines
    ''' above and below the column header, and records HeaderEnd. For example, a header height of 60
    ''' and a column header height of 30 give a column header at y 67 and a HeaderEnd of 97. With
    ''' IsDataHeaderOnly True, the report header is not added, but its height still shifts
    ''' everything down.
    ''' </summary>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, prmPageIdx As Integer, Optional IsDataHeaderOnly As Boolean = False)

        Dim newheader As R003ReportHeader
        newheader = New R003ReportHeader

        Dim LeftMargin As Double = MARGIN_TOP

        'データの定義

        Try

            ' Parameters are applied before the header's Height is read, and that height decides
            ' where the column header goes.
            newheader.SetPrm(prmPageIdx, TotalPage, SetByotoId, SetTerm, SetMeter, PassCount, NGCount)


            Canvas.SetLeft(newheader, RowLeft)
            Canvas.SetTop(newheader, LeftMargin)
            ' 高さの設定2回目
            HeaderHeight = newheader.Height
            LeftMargin = LeftMargin + HeaderHeight

            If Not IsDataHeaderOnly Then
                prmCanvas.Children.Add(newheader)
            End If

            Dim newDataheader As R003Header
            newDataheader = New R003Header

            Canvas.SetLeft(newDataheader, RowLeft)
            Canvas.SetTop(newDataheader, LeftMargin)
            DataHeaderHeight = newDataheader.Height
            RowWidth = newDataheader.Width
            prmCanvas.Children.Add(newDataheader)

            ' 1行目(ヘッダー)の上部水平線
            Dim line As Line
            line = GetLine()
            line.X1 = RowLeft
            line.X2 = RowLeft + RowWidth
            line.Y1 = LeftMargin
            line.Y2 = LeftMargin
            prmCanvas.Children.Add(line)

            ' 1行目(ヘッダー)の下部水平線
            line = GetLine()
            line.X1 = RowLeft
            line.X2 = RowLeft + RowWidth
            line.Y1 = LeftMargin + DataHeaderHeight
            line.Y2 = LeftMargin + DataHeaderHeight
            prmCanvas.Children.Add(line)

            ' ヘッダーサイズの保持
            HeaderEnd = LeftMargin + DataHeaderHeight
            ' The footer width comes from the report header, not from the column header's
            ' RowWidth.
            HeaderWidth = newheader.Width


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A fresh line per call is needed because a WPF element can have only one parent. All grid
    ''' lines share this black 0.5 stroke.
    ''' </summary>
    Private Function GetLine() As Line
        Try

            Dim dLine As Line = New Line()

            dLine.Stroke = Windows.Media.Brushes.Black
            dLine.StrokeThickness = 0.5

            Return dLine

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

#Region "データ数ではページ数が決まらない、"
    ''' <summary>
    ''' 総ページ数を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTotalPage() As Integer
        ' Fewer than 21 rows gives 1 page, including zero rows, even though no page is then built.
        ' Otherwise the result is the ceiling of Count / 21, so 21 rows give 1 page, 22 give 2 and
        ' 45 give 3.
        Try
            Dim TotalRowCount As Integer
            Dim iTotalPage As Integer = 0
            ''これ可変
            TotalRowCount = PAGE_MAXROW
            If ReportData.Count < TotalRowCount Then
                iTotalPage = 1
            Else

                ' In VB, "/" on two Integers yields a Double, so Ceiling rounds up a real fraction
                ' rather than a truncated quotient.
                iTotalPage = CInt(Math.Ceiling((ReportData.Count) / TotalRowCount)) ''1というかプラスしない

            End If


            Return iTotalPage

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.BEFORE_MAIN_METHOD, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return 0
        End Try
    End Function
#End Region


End Class
