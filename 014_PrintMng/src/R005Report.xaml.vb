' Builds a printable report as a list of WPF canvases, one per page, from a list of meter records.
' SetPrm is the entry point. It loads the lookup data-access objects and totals per-serial error
' and measurement counts across all records through SetReportHeaderValue. MakeReportPage then lays
' out pages of at most 30 rows each. Each page gets its headers from SetHeader, rows from
' GetRowCanvas, then vertical grid lines from SetLine and a footer, in that order, because each
' step reads layout fields (HeaderEnd, DataHeaderHeight, RowWidth, RowEnd) written by an earlier
' one.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports PrintMng.Common
Imports PrintMng.Common.Text
Imports PrintMng.Common.Print

Partial Public Class R005Report
    Implements IDisposable
#Region "Constant"
    Private Const CLASS_NAME As String = "R005Report"
    ''' <summary>
    ''' Maximum data rows per page. The page break in MakeReportPage and the page total in
    ''' GetTotalPage both read this value, which keeps the header's total consistent with the pages
    ''' actually built.
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 30

#Region "Common Constant"


    ''' <summary>
    ''' Page canvas size: the width of 1123 exceeds the height of 794, so each page canvas is wider
    ''' than it is tall.
    ''' </summary>
    Const A4_WIDTH As Integer = 1123        '画面サイズ横(縦向き)
    Const A4_HEIGHT As Integer = 794        '画面サイズ(縦向き)

    Const MARGIN_LEFT As Integer = 35     '左マージン
    Const MARGIN_TOP As Integer = 7        '上マージン
    Const MARGIN_RIGHT As Integer = 15     '右マージン

    Const HEADER_MARGIN As Integer = 2     'ヘッダー


    Const FOOTER_HEIGHT As Integer = 80    'フッター高さ
    Const FOOTER_FONTSIZE As Integer = 12  'フッターフォントサイズ
    Const FOOTER_MARGIN_TOP As Integer = 12 'フッター上マージン

#End Region

#Region "Item Constant"

    ''' <summary>
    ''' Column widths from left to right, read only by SetLine to place vertical grid lines.
    ''' Starting at MARGIN_LEFT 35, the line x positions are 35, 70, 190, 314, 434, then steps of 93
    ''' up to 1085. The table is therefore 1050 wide and ends inside the 1123-wide page. Changing a
    ''' value here moves only the grid lines, not anything inside the row or header controls.
    ''' </summary>
    Const NO_WIDTH As Integer = 35
    Const BYOTO_WIDTH As Integer = 120
    Const MACHINENAME_WIDTH As Integer = 124
    Const SERIALNO_WIDTH As Integer = 120
    Const ERRORCOUNT1_WIDTH As Integer = 93
    Const COUNT1_WIDTH As Integer = 93
    Const COUNT2_WIDTH As Integer = 93
    Const COUNT3_WIDTH As Integer = 93
    Const COUNT4_WIDTH As Integer = 93
    Const COUNT5_WIDTH As Integer = 93
    Const COUNT6_WIDTH As Integer = 93


#End Region

#End Region

#Region "Property"
    ''' <summary>
    ''' Layout state shared between steps of a page. HeaderEnd is the y of the column header's
    ''' bottom, where row slot 1 starts. RowEnd is the bottom of the most recently placed row, and
    ''' SetLine uses it as the lower end of the grid lines.
    ''' </summary>
    Private HeaderWidth As Double
    Private HeaderEnd As Double
    Private HeaderHeight As Double
    Private DataHeaderHeight As Double

    Private RowWidth As Double
    Private RowLeft As Double
    Private RowEnd As Double

    ''' <summary>
    ''' Finished pages, replaced with a new list on each MakeReportPage call and returned by
    ''' GetCanvas.
    ''' </summary>
    Private ReportList As List(Of Canvas)

    Private MasterRec As DataMasterDao.DataMaster
    Private ReportData As List(Of DataMeterRpt001Dao.DataMeterRpt001)
    Private mclsPatientDao As DataPatientDao
    Private mclsMeasUserDao As DataMeasUserDao
    Private mclsInfCauseDao As DataInfCauseDao
    Private mclsInfPoctByotoDao As InfPoctByotoDao
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record
    Private mclsMstPoctErrorDao As MstPoctErrorDao '機種別／エラーマスタ
    Private mclsInfPoctMeterLocationDao As InfPoctMeterLocationDao
    Private mclsInfPoctErrorLogDao As InfPoctErrorLogDao
    Private mclsDataHinkaiDao As DataHinkaiDao
    ''' <summary>
    ''' Report-wide values passed to every page header. SetCount holds six sums (indexes 0 to 5) and
    ''' SetCountTitle holds five month labels. SetErrorCount and SetCount are only ever increased
    ''' with += in this class.
    ''' </summary>
    Private TotalPage As Integer
    Private SetByotoId As String
    Private SetMeter As String
    Private SetErrorCount As Integer
    Private SetCount(5) As Integer
    Private SetCountTitle(4) As String
#End Region


    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub

    ''' <summary>
    ''' The DAOs and the POCT settings record (row 0 of its table) must exist before
    ''' SetReportHeaderValue uses them for the ward name lookup and counting. They must also exist
    ''' before MakeReportPage hands them to every row. Any exception is logged and not rethrown, so
    ''' GetCanvas may then return Nothing or a partial page list.
    ''' </summary>
    Public Sub SetPrm(ByVal prmMasterRec As DataMasterDao.DataMaster, ByVal mReportData As List(Of DataMeterRpt001Dao.DataMeterRpt001))
        Try
            MasterRec = prmMasterRec
            mclsPatientDao = New DataPatientDao
            mclsMeasUserDao = New DataMeasUserDao
            mclsInfCauseDao = New DataInfCauseDao
            mclsInfPoctByotoDao = New InfPoctByotoDao
            mclsInfCauseDao.Load()
            mclsInfPoctMeterLocationDao = New InfPoctMeterLocationDao
            mclsInfPoctErrorLogDao = New InfPoctErrorLogDao
            mclsDataHinkaiDao = New DataHinkaiDao
            Using md As New DataInfPOCTMasterDao
                md.load()
                mclsInfPOCTMasterRec = md.GetRecord(0)
            End Using
            mclsMstPoctErrorDao = New MstPoctErrorDao
            mclsMstPoctErrorDao.Load()
            mclsMstPoctErrorDao.GetTable()

            ReportData = mReportData
            SetReportHeaderValue()
            MakeReportPage()

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Takes the ward label and meter text from the first record only. It then loops over every
    ''' record, calling GetErrorDataCount and GetDataCount by serial number and adding the values
    ''' left in the locals into the report totals. With an empty list nothing is set, and those
    ''' fields keep their previous values. Exceptions are rethrown to SetPrm's handler.
    ''' </summary>
    Private Sub SetReportHeaderValue()
        Try
            Dim c As Integer
            Dim bc As Integer
            Dim wc As Integer
            Dim sg As Integer
            Dim xg As Integer
            Dim gmlg As Integer
            Dim ggglg As Integer
            If ReportData.Count > 0 Then


                SetByotoId = GetSetByotoId(ReportData(0).SetByotoId)
                SetMeter = ReportData(0).SetTerm

                c = 0
                bc = 0
                wc = 0
                sg = 0
                xg = 0
                gmlg = 0
                ggglg = 0
                For i As Integer = 0 To ReportData.Count - 1
                    GetErrorDataCount(mclsInfPoctErrorLogDao, ReportData(i).SerialNo, c)
                    GetDataCount(mclsDataHinkaiDao, ReportData(i).SerialNo, bc, wc, sg, xg, gmlg, ggglg)
                    SetErrorCount += c
                    SetCount(0) += bc
                    SetCount(1) += wc
                    SetCount(2) += sg
                    SetCount(3) += xg
                    SetCount(4) += gmlg
                    SetCount(5) += ggglg

                    ' Rebuilt with the same values on every iteration. Index 0 is the current
                    ' month, and each following index is one month earlier.
                    SetCountTitle(0) = Now.ToString("yyyy/MM") & vbNewLine & "No. of meas."
                    SetCountTitle(1) = Now.AddMonths(-1).ToString("yyyy/MM") & vbNewLine & "No. of meas."
                    SetCountTitle(2) = Now.AddMonths(-2).ToString("yyyy/MM") & vbNewLine & "No. of meas."
                    SetCountTitle(3) = Now.AddMonths(-3).ToString("yyyy/MM") & vbNewLine & "No. of meas."
                    SetCountTitle(4) = Now.AddMonths(-4).ToString("yyyy/MM") & vbNewLine & "No. of meas."
                Next
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Walks ReportData once, opening a new page canvas whenever the on-page counter is 0 or has
    ''' reached PAGE_MAXROW. A page is closed (grid lines, footer, added to ReportList) when it
    ''' holds 30 rows or the last record is placed. For example, 65 records give pages of 30, 30 and
    ''' 5 rows, matching TotalPage = 3. With no records the loop never runs and ReportList stays
    ''' empty.
    ''' </summary>
    Public Sub MakeReportPage()
        Try

            ReportList = New List(Of Canvas)

            Dim Header As Boolean = False
            Dim DataNext As Boolean = False
            Dim PageEnd As Boolean = False
            Dim DataCount As Integer = 0
            Dim c As New Canvas
            Dim Maxcnt As Integer = ReportData.Count - 1
            Dim IsEnd As Boolean = False

            TotalPage = GetTotalPage()
            Dim lPageCount As Integer = 0

            For i As Integer = 0 To Maxcnt
                Dim PageNext As Boolean = False
                ' DataCount reaches PAGE_MAXROW only on the record after a page was closed. The
                ' header branch then resets it, so this record becomes slot 1 of the new page.
                If DataCount = 0 Or DataCount >= PAGE_MAXROW Then
                    Header = True
                Else
                    Header = False

                End If


                ' *************************************************
                ' Body　部作成
                ' *************************************************

                If Header Then
                    ' RowLeft must be set before SetHeader, which positions both headers at it.
                    ' The rows and grid lines placed afterward use the same left edge.
                    lPageCount += 1
                    RowLeft = MARGIN_LEFT
                    c = New Canvas
                    c.Width = A4_WIDTH
                    c.Height = A4_HEIGHT

                    SetHeader(c, lPageCount)

                    DataCount = 0
                    PageNext = False
                    DataNext = False
                    PageEnd = False
                    IsEnd = False

                End If
                DataCount += 1


                ' DataCount is the 1-based slot on the current page and fixes the vertical
                ' position. i is the index into the whole list, and i + 1 goes to the row, so that
                ' value keeps counting across pages.
                Dim lRowCanvas As Canvas = GetRowCanvas(DataCount, ReportData(i), i)
                If lRowCanvas IsNot Nothing Then
                    ' GetRowCanvas returns Nothing when building the row failed. The slot is still
                    ' counted, leaving a blank gap.
                    c.Children.Add(lRowCanvas)
                End If

                If DataCount = PAGE_MAXROW Then
                    PageNext = True
                    DataNext = True

                End If
                If i = Maxcnt Then
                    PageNext = True
                    DataNext = True
                    PageEnd = True

                End If

                ' Must run after the page's last row is added, since SetLine reads RowEnd from the
                ' latest GetRowCanvas call to decide how far down the lines go.
                If PageNext = True Then

                    SetLine(c)

                End If
                ' PageEnd is only ever set together with DataNext, so this is true exactly when
                ' PageNext is. The footer width comes from HeaderWidth, which SetHeader recorded
                ' for this page.
                If DataNext Or PageEnd = True Then

                    SetPageFooter(c, HeaderWidth, FOOTER_HEIGHT, FOOTER_FONTSIZE, MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)

                    ReportList.Add(c)

                End If


            Next


        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws twelve vertical lines: one at the left edge and one after each column width. Each runs
    ''' from the top of the column header (HeaderEnd - DataHeaderHeight) down to RowEnd, the bottom
    ''' of the last row on the page.
    ''' </summary>
    Private Sub SetLine(ByRef prmCanvas As Canvas)
        Try
            Dim ln As Line

            Dim sx As Double = RowLeft


            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += NO_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += BYOTO_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += MACHINENAME_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += SERIALNO_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += ERRORCOUNT1_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT1_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT2_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT3_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT4_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT5_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

            sx += COUNT6_WIDTH
            ln = GetLine()
            ln.X1 = sx
            ln.X2 = sx

            ln.Y1 = HeaderEnd - DataHeaderHeight
            ln.Y2 = RowEnd
            prmCanvas.Children.Add(ln)

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try



    End Sub

    ''' <summary>
    ''' Builds one row through R005Row and places it at HeaderEnd + (slot - 1) * row height. For
    ''' example, HeaderEnd 100, a row 20 high and slot 3 give a top of 140 and a RowEnd of 160. The
    ''' SetCount parameter is the page slot and hides the SetCount field inside this function. On
    ''' failure it returns Nothing.
    ''' </summary>
    Private Function GetRowCanvas(ByVal SetCount As Integer, ByVal prmData As DataMeterRpt001Dao.DataMeterRpt001, ByVal prmDataCount As Integer) As Canvas
        Try
            Dim lRow As New R005Row(mclsDataHinkaiDao, mclsInfPoctErrorLogDao, mclsInfPoctByotoDao, mclsInfPOCTMasterRec, mclsInfPoctMeterLocationDao)
            lRow.SetPrm(prmDataCount + 1, prmData)
            Dim c As Canvas = lRow.getcanvas()
            Dim RowTop As Double = HeaderEnd + (SetCount - 1) * c.Height
            SetUnderLine(c)
            RowEnd = RowTop + c.Height
            Canvas.SetTop(c, RowTop)
            Canvas.SetLeft(c, RowLeft)

            Return c

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            GetRowCanvas = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Draws in the row's own coordinates, across RowWidth (the column header width from SetHeader)
    ''' at the row's bottom edge. Rows stacked at their own height therefore share these lines as
    ''' borders.
    ''' </summary>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        Try
            Dim Line As Line
            Line = GetLine()
            Line.X1 = 0
            Line.X2 = RowWidth
            Line.Y1 = prmCanvas.Height - 0
            Line.Y2 = prmCanvas.Height - 0
            prmCanvas.Children.Add(Line)

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Places a column header directly below the report header at MARGIN_TOP + HeaderHeight and
    ''' sets HeaderEnd from its height. The second border line uses the DataHeaderHeight field
    ''' rather than hd.Height, so SetHeader must already have run for it to sit at the header's
    ''' bottom.
    ''' </summary>
    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Try
            Dim sy As Double
            Dim hd As R005Header
            Dim Line As Line
            sy = MARGIN_TOP + HeaderHeight
            hd = New R005Header(SetCountTitle)
            Canvas.SetLeft(hd, RowLeft)
            Canvas.SetTop(hd, sy)
            prmCanvas.Children.Add(hd)
            HeaderEnd = sy + hd.Height

            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = sy
            Line.Y2 = sy
            prmCanvas.Children.Add(Line)
            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = sy + DataHeaderHeight
            Line.Y2 = sy + DataHeaderHeight
            prmCanvas.Children.Add(Line)
        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Ward names are shown only when the settings record's ByotoUseKbn is "1". In that case "ALL"
    ''' and "UN" map to fixed labels, and any other id is looked up by name.
    ''' </summary>
    Private Function GetSetByotoId(ByVal SetByotoId As String) As String
        If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
            Select Case SetByotoId
                Case "ALL"
                    Return "All"
                Case "UN"
                    Return "Ward is not set"
                Case Else
                    Return mclsInfPoctByotoDao.GetByotoNamebyByotoId(SetByotoId)
            End Select
        End If
        Return "Ward settings are OFF"
    End Function
    ''' <summary>
    ''' Adds the report header at (RowLeft, MARGIN_TOP) with the column header right below it, plus
    ''' border lines at the column header's top and bottom. It records HeaderHeight,
    ''' DataHeaderHeight, RowWidth, HeaderEnd and HeaderWidth for the rest of the page. With
    ''' IsDataHeaderOnly the report header is measured but not added, so the column header starts at
    ''' the same y. MakeReportPage always uses the default False.
    ''' </summary>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, Optional ByVal IsDataHeaderOnly As Boolean = False)

        Dim ReportHeader As New R005ReportHeader

        Dim HeadY As Double = MARGIN_TOP


        Try

            ReportHeader.SetPrm(prmPageIdx, TotalPage, SetByotoId, SetMeter, SetErrorCount, SetCount)

            Canvas.SetLeft(ReportHeader, RowLeft)
            Canvas.SetTop(ReportHeader, HeadY)
            HeaderHeight = ReportHeader.Height

            HeadY = HeadY + HeaderHeight
            If IsDataHeaderOnly = False Then

                prmCanvas.Children.Add(ReportHeader)
            End If


            Dim DataHeader As New R005Header(SetCountTitle)
            Canvas.SetLeft(DataHeader, RowLeft)
            Canvas.SetTop(DataHeader, HeadY)
            DataHeaderHeight = DataHeader.Height
            RowWidth = DataHeader.Width

            prmCanvas.Children.Add(DataHeader)
            Dim Line As Line
            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = HeadY
            Line.Y2 = HeadY
            prmCanvas.Children.Add(Line)
            Line = GetLine()
            Line.X1 = RowLeft
            Line.X2 = RowLeft + RowWidth
            Line.Y1 = HeadY + DataHeaderHeight
            Line.Y2 = HeadY + DataHeaderHeight
            prmCanvas.Children.Add(Line)
            HeaderEnd = HeadY + DataHeaderHeight
            HeaderWidth = ReportHeader.Width
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Common style for every table line: black and 0.5 thick. Returns Nothing only if constructing
    ''' the line throws.
    ''' </summary>
    Private Function GetLine() As Line
        Try
            Dim line As New Line()


            line.Stroke = Brushes.Black

            ' えんぴつの太さを設定
            line.StrokeThickness = 0.5

            Return line

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fewer than 30 records, including none, gives 1. Otherwise the result is the ceiling of Count
    ''' / 30, so 30 gives 1, 31 gives 2 and 65 gives 3. Returns 0 if an error is logged.
    ''' </summary>
    Private Function GetTotalPage() As Integer
        Try
            Dim iPage As Integer = 0
            Dim maxRow As Integer
            maxRow = PAGE_MAXROW
            If ReportData.Count < maxRow Then
                iPage = 1
            Else
                iPage = CInt(Math.Ceiling(ReportData.Count / maxRow))
            End If
            Return iPage
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Returns the list built by the last MakeReportPage call itself, or Nothing if no page list
    ''' has been built yet.
    ''' </summary>
    Public Function GetCanvas() As List(Of Canvas)
        Try


            Return ReportList
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Valiable_Check_Occurerd, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try

    End Function
End Class
