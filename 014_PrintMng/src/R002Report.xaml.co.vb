' Lays out a landscape report as a list of WPF Canvas pages, holding at most 32 records each,
' which a caller reads back through GetCanvas. SetPrm stores the master record and the data,
' creates the DAOs that are handed to the row and header controls, reads the first POCT master
' record, and then runs MakeReportPage. For each page, SetHeader places the page header and the
' column heading and saves their sizes in the layout fields. GetRowCanvas then stacks rows below
' HeaderEnd and moves RowEnd down with each one; when a page fills or the data ends, SetLine draws
' the column rules and the footer is added. Most methods log and swallow their exceptions, so a
' failure leaves a partial or empty page list rather than raising an error to the caller.
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Shapes


Public Class R002Report
    Implements IDisposable

#Region "定数定義"
    ''' <summary>クラス名</summary>
    Private Const CLASS_NAME As String = "R002Report"
    ''' <summary>印刷データ1ページの最大行数定数</summary>
    Private Const PAGE_MAXROW As Integer = 32
    ''' <summary>
    ''' A4 landscape in WPF device-independent units of 1/96 inch: 297 mm is about 1123 and 210 mm
    ''' is about 794.
    ''' </summary>
    Private Const A4_WIDTH As Integer = 1123
    Private Const A4_HEIGHT As Integer = 794
    ''' <summary>
    ''' Left edge shared by the page header, the column heading and every row; SetLine draws its
    ''' first vertical rule here.
    ''' </summary>
    Private Const MARGIN_LEFT As Integer = 35
    ''' <summary>
    ''' Top of the page header; the column heading is placed directly under it, at MARGIN_TOP plus
    ''' the header's height.
    ''' </summary>
    Private Const MARGIN_TOP As Integer = 7
    Private Const MARGIN_RIGHT As Integer = 15
    Private Const HEADER_MARGIN As Integer = 2

    ''' <summary>
    ''' Passed unchanged to Common.Print.SetPageFooter when each page is closed.
    ''' </summary>
    Private Const FOOTER_HEIGHT As Integer = 80
    Private Const FOOTER_FONTSIZE As Integer = 12
    Private Const FOOTER_MARGIN_TOP As Integer = 12

    ''' <summary>
    ''' SetLine adds these widths in this order, starting at RowLeft, to place each vertical rule;
    ''' they total 1050, so the last rule lands at 35 + 1050 = 1085. Changing one width shifts every
    ''' rule after it.
    ''' </summary>
    Private Const NO_WIDTH As Integer = 35
    Private Const PATIENTID_WIDTH As Integer = 110
    Private Const PATIENTNAME_WIDTH As Integer = 130
    Private Const MEASDATE_WIDTH As Integer = 70
    Private Const MEASDAY_WIDTH As Integer = 50
    Private Const TIMEZONE_WIDTH As Integer = 70
    Private Const GLUOCSE_WIDTH As Integer = 50
    Private Const HOSTSENDFLG_WIDTH As Integer = 40
    Private Const HLFLG_WIDTH As Integer = 45
    Private Const MEASUSERID_WIDTH As Integer = 110
    Private Const MEASUSERNAME_WIDTH As Integer = 130
    Private Const MEMO_WIDTH As Integer = 210

#End Region '定数定義

#Region "プロパティ"
    ''' <summary>ヘッダー幅</summary>
    ''' <remarks></remarks>
    Private HeaderWidth As Double
    ''' <summary>ヘッダー最終Y</summary>
    ''' <remarks></remarks>
    Private HeaderEnd As Double
    ''' <summary>
    ''' Layout state: SetHeader rewrites the header and heading fields for every page, and
    ''' GetRowCanvas rewrites RowEnd for every row. SetLine and SetUnderLine read these values, so
    ''' SetHeader must run before the first row of each page.
    ''' </summary>
    Private HeaderHeight As Double
    Private DataHeaderHeight As Double
    ''' <summary>
    ''' Taken from the column heading's width and used as the length of every horizontal rule and
    ''' row underline.
    ''' </summary>
    Private RowWidth As Double
    ''' <summary>
    ''' Reset to MARGIN_LEFT whenever a new page starts.
    ''' </summary>
    Private RowLeft As Double
    ''' <summary>
    ''' Bottom Y of the most recently placed row, which is where SetLine's vertical rules end.
    ''' </summary>
    Private RowEnd As Double
    ''' <summary>レポートリスト</summary>
    ''' <remarks></remarks>
    Private ReportList As List(Of Canvas)
    ''' <summary>Master情報</summary>
    ''' <remarks></remarks>
    Private MasterRec As Common.DataMasterDao.DataMaster
    ''' <summary>印刷データ</summary>
    ''' <remarks></remarks>
    Private ReportData As List(Of Common.DataPoctRpt001Dao.DataPoctRpt001)

    ''' <summary>
    ''' Created once in SetPrm and shared by every row or header control built afterwards, rather
    ''' than created per row.
    ''' </summary>
    Private mclsPatientDao As Common.DataPatientDao
    Private mclsMeasUserDao As Common.DataMeasUserDao
    Private mclsInfCauseDao As Common.DataInfCauseDao
    Private mclsInfPoctByotoDao As Common.InfPoctByotoDao
    ''' <summary>
    ''' First record of the POCT master; each page header reads its ward-use flag.
    ''' </summary>
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record
    ''' <summary>
    ''' Computed once before the page loop, so every page header shows the same total.
    ''' </summary>
    Private TotalPage As Integer

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>初期処理</summary>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmMasterRec As Common.DataMasterDao.DataMaster, _
                      ByVal mReportData As List(Of Common.DataPoctRpt001Dao.DataPoctRpt001))
        Try
            MasterRec = prmMasterRec

            '管理していないデータをメンバークラスに配置
            mclsPatientDao = New Common.DataPatientDao()
            mclsMeasUserDao = New Common.DataMeasUserDao()
            mclsInfCauseDao = New Common.DataInfCauseDao()
            mclsInfPoctByotoDao = New Common.InfPoctByotoDao()

            ' load is called before GetRecord(0), and only the returned record is kept; the DAO
            ' itself is disposed when the Using block ends.
            Using mclsInfPOCTMaster As New Common.DataInfPOCTMasterDao()
                mclsInfPOCTMaster.load()
                mclsInfPOCTMasterRec = mclsInfPOCTMaster.GetRecord(0) '先頭行を使用
            End Using

            '印刷データセット
            ReportData = mReportData
            'レポート作成処理呼び出し
            MakeReportPage()

        Catch ex As Exception
            ' If this is reached before MakeReportPage runs, ReportList keeps whatever it held
            ' before, which is Nothing on a first call.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub

    ''' <summary>レポート作成</summary>
    ''' <remarks></remarks>
    Public Sub MakeReportPage()
        Try
            '印刷データセット
            ReportList = New List(Of Canvas)
            '初期化
            Dim NewPageFlag As Boolean = False
            Dim FooterFlag As Boolean = False
            Dim LastPage As Boolean = False
            Dim RowSetCount As Integer = 0

            ' Placeholder only; the first record always replaces it, because RowSetCount starts at
            ' 0.
            Dim ReportCanvas As New Canvas()

            ' Index of the last record; with no records it is -1, the loop never runs, and
            ' ReportList stays empty.
            Dim lclRecordCount As Integer = ReportData.Count - 1
            Dim LastLineFlag As Boolean = False

            '総ページ数を求める()
            TotalPage = GetTotalPage()
            Dim PageCount As Integer = 0
            For i = 0 To lclRecordCount
                Dim LineSetFlag As Boolean = False
                ' A page starts at the first record (count 0) and after each full page (count 32).
                ' For example, 70 records start pages at i = 0, 32 and 64, and the last page holds
                ' 6 rows.
                If RowSetCount = 0 Or RowSetCount >= PAGE_MAXROW Then
                    NewPageFlag = True
                Else
                    NewPageFlag = False
                End If

                If NewPageFlag Then
                    PageCount = PageCount + 1
                    RowLeft = MARGIN_LEFT
                    ReportCanvas = New Canvas()
                    ReportCanvas.Width = A4_WIDTH
                    ReportCanvas.Height = A4_HEIGHT
                    ' The header receives ReportData(i), the first record on this page, so any
                    ' per-record header fields come from that record.
                    SetHeader(ReportCanvas, PageCount, ReportData(i))
                    '罫線の横移送位置
                    RowSetCount = 0
                    LineSetFlag = False
                    FooterFlag = False
                    LastPage = False
                    LastLineFlag = False
                End If

                ' RowSetCount is the row's 1-based position on the page, and GetRowCanvas uses it
                ' to compute the row's Y position.
                RowSetCount = RowSetCount + 1

                Dim ReportChild As Canvas = GetRowCanvas(RowSetCount, ReportData(i), i)
                ' When the row fails to build, nothing is added, but RowSetCount has already
                ' advanced, so that slot on the page stays blank.
                If ReportChild IsNot Nothing Then
                    ReportCanvas.Children.Add(ReportChild)
                End If

                '32行目の場合
                If RowSetCount = PAGE_MAXROW Then
                    LineSetFlag = True
                    FooterFlag = True
                End If
                '最終行の場合
                If i = lclRecordCount Then
                    ' When the last record is also the 32nd row, both blocks set the same flags,
                    ' so the page is still closed only once.
                    LineSetFlag = True
                    FooterFlag = True
                    LastPage = True
                End If

                '罫線の対象行設定
                If LineSetFlag Then
                    ' Rules are drawn once per page, after all of its rows, because they stretch
                    ' from the heading top down to RowEnd of the last row.
                    SetLine(ReportCanvas)
                End If

                If FooterFlag = True Or LastPage = True Then
                    ' A page is added to ReportList only here, once its footer is on it; the flags
                    ' are reset at the next page, so each canvas is added only once.
                    Common.Print.SetPageFooter(ReportCanvas, HeaderWidth, FOOTER_HEIGHT, FOOTER_MARGIN_TOP, _
                                   MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)
                    'ページ追加
                    ReportList.Add(ReportCanvas)
                End If
            Next

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub

    ''' <summary>罫線設定処理</summary>
    ''' <param name="prmCanvas">印刷データ在</param>
    ''' <remarks></remarks>
    Private Sub SetLine(ByRef prmCanvas As Canvas)
        Try
            Dim lclLine As Line
            ' Thirteen vertical rules are drawn: the left border, then one at the right edge of
            ' each of the twelve columns.
            Dim lcl_X As Double = RowLeft

            '各項目の終端で罫線を引く
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            ' HeaderEnd minus DataHeaderHeight is the top of the column heading, so each rule runs
            ' from the heading top to the bottom of the last row.
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + NO_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + PATIENTID_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + PATIENTNAME_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + MEASDATE_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + MEASDAY_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + TIMEZONE_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + GLUOCSE_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + HOSTSENDFLG_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + HLFLG_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + MEASUSERID_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + MEASUSERNAME_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)
            lcl_X = lcl_X + MEMO_WIDTH
            lclLine = GetLine()
            lclLine.X1 = lcl_X
            lclLine.X2 = lcl_X
            lclLine.Y1 = HeaderEnd - DataHeaderHeight
            lclLine.Y2 = RowEnd
            prmCanvas.Children.Add(lclLine)

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub
    ''' <summary>レポート行作成</summary>
    ''' <returns>レポート行</returns>
    ''' <remarks></remarks>
    Private Function GetRowCanvas(ByVal SetCount As Integer, prmData As Common.DataPoctRpt001Dao.DataPoctRpt001, ByVal prmDataCount As Integer) As Canvas
        Try
            ' A new row control is built for each record, and the shared DAOs and master record
            ' are handed to it.
            Dim ReportRow As New R002Row(mclsPatientDao, mclsMeasUserDao, MasterRec)
            ' Passes i + 1, the record's 1-based position in the whole report, not its position on
            ' the page.
            ReportRow.SetPrm(prmDataCount + 1, prmData)
            Dim RowCanvas As Canvas = ReportRow.getcanvas()

            '表示位置決定
            Dim ShowTop As Double = HeaderEnd + (SetCount - 1) * RowCanvas.Height

            '下線設定
            SetUnderLine(RowCanvas)

            '行の下Y座標を求める
            RowEnd = ShowTop + RowCanvas.Height
            '表示位置決定
            Canvas.SetTop(RowCanvas, ShowTop)
            Canvas.SetLeft(RowCanvas, RowLeft)

            Return RowCanvas

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
            ' MakeReportPage checks for Nothing and skips adding the row.
            Return Nothing
        End Try
    End Function
    ''' <summary>下線他</summary>
    ''' <param name="prmCanvas"></param>
    ''' <remarks></remarks>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        Try
            Dim lclLine As Line

            '項目下に線を挿入
            lclLine = GetLine()
            ' X starts at 0 because the line belongs to the row canvas, whose own left edge is
            ' already at RowLeft.
            lclLine.X1 = 0
            lclLine.X2 = RowWidth
            ' Drawn at the row canvas's Height, which is its bottom edge.
            lclLine.Y1 = prmCanvas.Height
            lclLine.Y2 = prmCanvas.Height

            prmCanvas.Children.Add(lclLine)

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Places a column heading at 7 + HeaderHeight, with rules above and below it, and resets
    ''' HeaderEnd; it relies on HeaderHeight, RowLeft, RowWidth and DataHeaderHeight already being
    ''' set by SetHeader.
    ''' </summary>
    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Try
            Dim lclLine As Line
            Const lcl_MARGIN_TOP As Double = 7
            Dim lcl_Top = lcl_MARGIN_TOP + HeaderHeight

            'データラベル追加

            Dim Header = New R002Header()
            Canvas.SetLeft(Header, RowLeft)
            Canvas.SetTop(Header, lcl_Top)
            prmCanvas.Children.Add(Header)

            '終端設定
            HeaderEnd = lcl_Top + Header.Height

            '項目上に線を挿入
            lclLine = GetLine()
            lclLine.X1 = RowLeft
            lclLine.X2 = RowLeft + RowWidth
            lclLine.Y1 = lcl_Top
            lclLine.Y2 = lcl_Top

            prmCanvas.Children.Add(lclLine)

            '項目下に線を挿入
            lclLine = GetLine()
            lclLine.X1 = RowLeft
            lclLine.X2 = RowLeft + RowWidth
            lclLine.Y1 = lcl_Top + DataHeaderHeight
            lclLine.Y2 = lcl_Top + DataHeaderHeight

            prmCanvas.Children.Add(lclLine)

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub
    ''' <summary>ヘッダー設定処理</summary>
    ''' <param name="prmCanvas">印刷データ</param>
    ''' <remarks></remarks>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, _
                          ByVal prmData As Common.DataPoctRpt001Dao.DataPoctRpt001)
        ' Built outside the Try, so an exception thrown here is handled by MakeReportPage's Catch
        ' rather than by this method's.
        Dim ReportHeader As New R002ReportHeader(mclsInfPoctByotoDao, mclsInfPOCTMasterRec)
        Dim lcl_Top As Double = MARGIN_TOP

        Try
            '帳票情報設定
            ReportHeader.SetPrm(prmPageIdx, TotalPage, prmData)

            '表示位置設定
            Canvas.SetLeft(ReportHeader, RowLeft)
            Canvas.SetTop(ReportHeader, lcl_Top)

            ' Read after SetPrm, which fixes it at 100, so the column heading top becomes 7 + 100
            ' = 107.
            HeaderHeight = ReportHeader.Height
            '項目上線設定
            lcl_Top = lcl_Top + HeaderHeight
            'ヘッダー設定
            prmCanvas.Children.Add(ReportHeader)

            '項目名設定
            Dim DataHeader = New R002Header()
            Canvas.SetLeft(DataHeader, RowLeft)
            Canvas.SetTop(DataHeader, lcl_Top)
            '項目高さ設定
            DataHeaderHeight = DataHeader.Height
            '全体の幅を求める
            RowWidth = DataHeader.Width
            prmCanvas.Children.Add(DataHeader)

            '項目上に線を挿入
            Dim lclLine As Line
            lclLine = GetLine()
            lclLine.X1 = RowLeft
            lclLine.X2 = RowLeft + RowWidth
            lclLine.Y1 = lcl_Top
            lclLine.Y2 = lcl_Top
            prmCanvas.Children.Add(lclLine)

            '項目下に線を挿入
            lclLine = GetLine()
            lclLine.X1 = RowLeft
            lclLine.X2 = RowLeft + RowWidth
            lclLine.Y1 = lcl_Top + DataHeaderHeight
            lclLine.Y2 = lcl_Top + DataHeaderHeight
            prmCanvas.Children.Add(lclLine)

            'ヘッダー下枠描画位置
            HeaderEnd = lcl_Top + DataHeaderHeight
            ' The header's fixed width of 1053 is later passed as the footer width.
            HeaderWidth = ReportHeader.Width

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub

    ''' <summary>罫線設定</summary>
    ''' <returns>罫線</returns>
    ''' <remarks></remarks>
    Private Function GetLine() As Line
        Try
            ' A new Line is made on each call, because a WPF element can belong to only one parent
            ' panel at a time.
            Dim lcl_Line As New Line
            lcl_Line.Stroke = Brushes.Black
            '罫線の太さ
            lcl_Line.StrokeThickness = 0.5
            Return lcl_Line

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>総ページ数を算出します。</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTotalPage() As Integer
        Try
            Dim Cnt As Integer = 0
            Dim MaxRow As Integer = PAGE_MAXROW
            '32行未満の場合は1Pageのみ
            If ReportData.Count < MaxRow Then
                Cnt = 1
            Else
                ' For example, 32 records give Ceiling(1.0) = 1 page, 33 give 2 pages, and 65 give
                ' 3 pages.
                Cnt = Math.Ceiling(ReportData.Count / MaxRow)
            End If
            Return Cnt
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
            ' Returns 0 after an error, so page headers would then show a total of 0.
            Return 0
        End Try
    End Function
    ''' <summary>レポート情報リスト返却処理</summary>
    ''' <returns>レポート情報</returns>
    ''' <remarks></remarks>
    Public Function GetCanvas() As List(Of Canvas)
        Try

            ' This is Nothing until MakeReportPage has run, and each call to MakeReportPage
            ' replaces it with a new list.
            Return ReportList

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
            Return ReportList
        End Try
    End Function

End Class
