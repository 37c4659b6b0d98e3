' Lays out the error-list report as a series of landscape A4 WPF canvases, one per page, for
' printing. SetPrm stores the master record and the rows, loads the lookup data, takes the ward,
' meter and count for every page header from the first row, and then calls MakeReportPage.
' MakeReportPage walks the rows and starts a page with SetHeader every 32 rows. It places each row
' with GetRowCanvas, then closes the page with column rules from SetLine and a footer before
' adding it to the list that GetCanvas returns. The layout fields are shared state: SetHeader sets
' header positions and row width, GetRowCanvas updates RowEnd, and SetLine reads both, so they
' must run in that order on each page.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Xps.Packaging
Imports LogLib
Imports PrintMng.Common


''' <summary>
''' R004Report.xamlの相互作用ロジック
''' </summary>
Partial Public Class R004Report
    Inherits Window
    Implements IDisposable


    ''' <summary>
    ''' クラス名
    ''' </summary>
    Private Const CLASS_NAME As String = "R004Report"

    ''' <summary>
    ''' ページ最大行数
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 32

    ''' <summary>
    ''' A4サイズ(横)
    ''' </summary>
    Private Const A4_WIDTH As Integer = 1123

    ''' <summary>
    ''' A4サイズ(縦)
    ''' </summary>
    Private Const A4_HEIGHT As Integer = 794

    ''' <summary>
    ''' 左Margin
    ''' </summary>
    Private Const MARGIN_LEFT As Integer = 35

    ''' <summary>
    ''' 上Margin
    ''' </summary>
    Private Const MARGIN_TOP As Integer = 7

    ''' <summary>
    ''' 右Margin
    ''' </summary>
    Private Const MARGIN_RIGHT As Integer = 15

    ''' <summary>
    ''' ヘッダマージン
    ''' </summary>
    Private Const HEADER_MARGIN As Integer = 2

    ''' <summary>
    ''' フッタ高さ
    ''' </summary>
    Private Const FOOTER_HEIGHT As Integer = 80

    ''' <summary>
    ''' フッタフォントサイズ
    ''' </summary>
    Private Const FOOTER_FONTSIZE As Integer = 12

    ''' <summary>
    ''' フッタ上Margin
    ''' </summary>
    Private Const FOOTER_MARGIN_TOP As Integer = 12

    ''' <summary>
    ''' Column widths from left to right; they add up to 750 (35+120+80+80+335+100), the width
    ''' R004Header sets for the data header, so the last rule from SetLine meets its right edge.
    ''' </summary>
    Private Const NO_WIDTH As Integer = 35          'No幅
    Private Const ERROR_DATE_WIDTH As Integer = 120 '計測日時幅
    Private Const ERROR_NO_WIDTH As Integer = 80    'エラーNo幅
    Private Const ERROR_ID_WIDTH As Integer = 80    'エラーID幅
    Private Const ERROR_EXPLANATION_WIDTH As Integer = 335  'エラー内容
    Private Const ERROR_INFO_WIDTH As Integer = 100  'エラー対応

    ''' <summary>
    ''' Layout state shared between methods: SetHeader writes the header sizes, HeaderEnd and
    ''' RowWidth for each new page, GetRowCanvas writes RowEnd for each row, and SetLine reads them
    ''' to draw the column rules.
    ''' </summary>
    Private HeaderWidth As Double   'ヘッダー幅
    Private HeaderEnd As Double     'ヘッダー終了位置
    Private HeaderHeight As Double  'ヘッダーの高さ
    Private DataHeaderHeight As Double 'データヘッダーの高さ
    Private RowWidth As Double      '行幅
    Private RowLeft As Double       '行開始位置
    Private RowEnd As Double        '行終了位置

    ''' <summary>
    ''' Finished pages in print order; recreated by each MakeReportPage call and handed out by
    ''' GetCanvas.
    ''' </summary>
    Private ReportList As List(Of Canvas)

    'マスター情報
    Private MasterRec As DataMasterDao.DataMaster

    'レポートデータ
    Private ReportData As List(Of DataMeterRpt002Dao.DataMeterRpt002)

    ''' <summary>
    ''' Lookup data loaded in SetPrm; the ward and location lookups feed the header texts, and the
    ''' error master is passed to every R004Row.
    ''' </summary>
    Private mclsPatientDao As PrintMng.Common.DataPatientDao
    Private mclsMeasUserDao As PrintMng.Common.DataMeasUserDao
    Private mclsInfCauseDao As PrintMng.Common.DataInfCauseDao
    Private mclsInfPoctByotoDao As PrintMng.Common.InfPoctByotoDao
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record

    Private mclsMstPoctErrorDao As PrintMng.Common.MstPoctErrorDao
    Private mclsIInfPoctMeterLocationDao As PrintMng.Common.InfPoctMeterLocationDao

    ''' <summary>
    ''' Header values computed once and repeated on every page; TotalPage is set by MakeReportPage
    ''' before the first header is built.
    ''' </summary>
    Private TotalPage As Integer
    Private SetByotoId As String
    Private SetMeter As String
    Private SetCount As Integer


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>破棄</summary>
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub

    ''' <summary>
    ''' パラメータをセット
    ''' </summary>
    ''' <param name="prmMasterRec">マスター情報</param>
    ''' <param name="mReportData">レポート(R-004)データ</param>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmMasterRec As DataMasterDao.DataMaster, ByVal mReportData As List(Of DataMeterRpt002Dao.DataMeterRpt002))

        ' A failure anywhere here is only logged, so ReportList may stay Nothing and GetCanvas
        ' then returns Nothing.
        Try

            'マスター情報
            MasterRec = prmMasterRec

            mclsPatientDao = New PrintMng.Common.DataPatientDao
            mclsMeasUserDao = New PrintMng.Common.DataMeasUserDao
            mclsInfCauseDao = New PrintMng.Common.DataInfCauseDao
            mclsInfPoctByotoDao = New PrintMng.Common.InfPoctByotoDao

            mclsInfCauseDao.Load()
            mclsIInfPoctMeterLocationDao = New PrintMng.Common.InfPoctMeterLocationDao

            ' Only the first POCT master record is kept; its ByotoUseKbn decides the ward text in
            ' GetSetByotoId, and the Using block disposes the loader once that record is taken.
            Using mclsInfPOCTMasterDao = New PrintMng.Common.DataInfPOCTMasterDao
                mclsInfPOCTMasterDao.load()
                mclsInfPOCTMasterRec = mclsInfPOCTMasterDao.GetRecord(0)
            End Using

            ' Loaded before any row is built because each R004Row receives this object.
            mclsMstPoctErrorDao = New PrintMng.Common.MstPoctErrorDao
            mclsMstPoctErrorDao.Load()
            mclsMstPoctErrorDao.GetTable()

            'レポートデータ
            ReportData = mReportData
            ' The header texts come from the first row only; with no rows they stay Nothing and 0,
            ' and MakeReportPage then produces no pages.
            If ReportData.Count > 0 Then
                'セットされた病棟
                SetByotoId = GetSetByotoId(ReportData(0).SetByotoId)
                '機器
                SetMeter = GetSetMeter(ReportData(0).SetByotoId, ReportData(0).SerialNo, ReportData(0).TermId)
                'データ数
                SetCount = ReportData.Count
            End If
            ' Pages are built here, so GetCanvas has its result as soon as SetPrm returns.
            MakeReportPage()

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
                                     CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ページを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MakeReportPage()
        Try
            ' A fresh list on each call, so calling this again rebuilds all pages from ReportData
            ' instead of appending to the old ones.
            ReportList = New List(Of Canvas)

            Dim PrintCanvas As Canvas       'プリントする1ページ
            Dim PrintRowCanvas As Canvas    'プリントする1行
            Dim NewPage As Boolean = False 'ページ切り替え
            Dim EndPage As Boolean = False '最終ページ
            Dim LineFlg As Boolean = False


            Dim RowCount As Integer = 0    '行数
            Dim DataCount As Integer
            Dim LastRecordFlg As Boolean = False
            Dim PageCount As Integer = 0

            Dim i As Integer

            RowCount = 0
            PrintCanvas = New Canvas
            ' Index of the last row; -1 for an empty list, so the loop does not run and no page is
            ' produced.
            DataCount = ReportData.Count - 1
            LastRecordFlg = False

            ' Needed before the first SetHeader call, which passes it to every page header.
            TotalPage = GetTotalPage()
            PageCount = 0

            For i = 0 To DataCount

                LineFlg = False

                'ページ作成チェック
                If RowCount = 0 Or RowCount >= PAGE_MAXROW Then
                    ' A page starts on the first row and after every full page, because RowCount
                    ' is still 32 from the row that filled the previous page. With 70 rows the
                    ' pages hold rows 1-32, 33-64 and 65-70.
                    NewPage = True
                Else
                    NewPage = False
                End If
                If NewPage Then
                    'ページ作成
                    PageCount = PageCount + 1

                    'データ開始位置
                    RowLeft = MARGIN_LEFT

                    ' 1123 by 794 matches A4 landscape at 96 device-independent units per inch.
                    PrintCanvas = New Canvas
                    PrintCanvas.Width = A4_WIDTH
                    PrintCanvas.Height = A4_HEIGHT

                    'ヘッダー作成
                    SetHeader(PrintCanvas, PageCount)

                    ' Reset so that the increment below numbers the first row of the page as 1;
                    ' GetRowCanvas uses this per-page number to compute the row's top.
                    RowCount = 0
                    LineFlg = False
                    EndPage = False

                    LastRecordFlg = False
                End If
                RowCount = RowCount + 1

                '1行作成
                PrintRowCanvas = GetRowCanvas(RowCount, ReportData(i), i)
                ' A row that failed to build is skipped, but RowCount has already advanced, so a
                ' blank slot is left where it would have been.
                If PrintRowCanvas IsNot Nothing Then
                    PrintCanvas.Children.Add(PrintRowCanvas)
                End If

                '1ページの行数がMAXならページを作成
                If RowCount = PAGE_MAXROW Then
                    ' A full page is closed here; the next row then opens a new page through the
                    ' RowCount >= PAGE_MAXROW check.
                    LineFlg = True
                    EndPage = True
                End If
                '最終レコードならページを作成
                If i = DataCount Then
                    ' The last row closes a partly filled page, such as the third page holding 6
                    ' rows when there are 70.
                    LineFlg = True
                    EndPage = True
                    LastRecordFlg = True
                End If
                '罫線
                If LineFlg Then
                    ' Drawn after the page's last row so that RowEnd, set by that row's
                    ' GetRowCanvas call, gives the bottom end of the rules.
                    SetLine(PrintCanvas)
                End If

                'フッター作成
                If EndPage Or LastRecordFlg Then
                    ' The footer spans HeaderWidth, the page header's width stored by SetHeader,
                    ' and shows the clinic name from the master record.
                    PrintMng.Common.Print.SetPageFooter(PrintCanvas, _
                                                           HeaderWidth, _
                                                           FOOTER_HEIGHT, _
                                                           FOOTER_FONTSIZE, _
                                                           MARGIN_LEFT, _
                                                           MasterRec.ClinicName, _
                                                           FOOTER_FONTSIZE)
                    ' A page enters the list only once it is closed, so ReportList holds only
                    ' complete pages.
                    ReportList.Add(PrintCanvas)

                End If

            Next

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
    CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 罫線を作成する
    ''' </summary>
    ''' <param name="prmCanvas"></param>
    ''' <remarks></remarks>
    Private Sub SetLine(ByRef prmCanvas As Canvas)
        Dim Line As Line
        Dim Pos As Double

        Try

            ' Seven vertical rules, one at RowLeft and one after each column. With RowLeft at 35
            ' they fall at x = 35, 70, 190, 270, 350, 685 and 785, the last at the right end of
            ' the 750-wide rows.
            Pos = RowLeft
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            ' Each rule runs from the top of the data header (HeaderEnd minus its height) down to
            ' RowEnd, the bottom of the last row placed on this page.
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + NO_WIDTH                                'No
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + ERROR_DATE_WIDTH                        '計測日時
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + ERROR_NO_WIDTH                          'エラーNo
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + ERROR_ID_WIDTH                     'エラーID
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + ERROR_EXPLANATION_WIDTH                      'エラー内容
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

            Pos = Pos + ERROR_INFO_WIDTH                        'エラー対応
            Line = GetLine()
            Line.X1 = Pos : Line.X2 = Pos
            Line.Y1 = HeaderEnd - DataHeaderHeight : Line.Y2 = RowEnd
            prmCanvas.Children.Add(Line)

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
    CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' データ行を作成する
    ''' </summary>
    ''' <param name="SetCount">データ行数</param>
    ''' <param name="prmData">データ</param>
    ''' <param name="prmDataCount">データ番号</param>
    ''' <remarks></remarks>
    Private Function GetRowCanvas(ByVal SetCount As Integer, _
                                  ByVal prmData As DataMeterRpt002Dao.DataMeterRpt002, _
                                  ByVal prmDataCount As Integer) As Canvas
        Try

            Dim ClsRow As R004Row
            Dim ReportRowCanvas As Canvas
            Dim SetTop As Double

            ' SetPrm receives the record's 1-based position in the whole list, so numbering
            ' continues across pages; record index 40 shows as 41.
            ClsRow = New R004Row(mclsMstPoctErrorDao)
            'データをセット
            ClsRow.SetPrm(prmDataCount + 1, prmData)
            'Canvasを取得
            ReportRowCanvas = ClsRow.getcanvas

            '行の配置位置
            SetTop = HeaderEnd + ((SetCount - 1) * (ReportRowCanvas.Height))
            '罫線
            SetUnderLine(ReportRowCanvas)

            ' RowEnd is left at this row's bottom edge for SetLine. The top above is HeaderEnd
            ' plus (page row number - 1) row heights, where SetCount is the parameter, not the
            ' field, so row 3 starts two row heights below the data header.
            RowEnd = SetTop + ReportRowCanvas.Height

            ' Positions are relative to the page canvas, while the row's own underline uses
            ' coordinates inside the row canvas.
            Canvas.SetTop(ReportRowCanvas, SetTop)
            Canvas.SetLeft(ReportRowCanvas, RowLeft)

            Return ReportRowCanvas

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
                                     CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Nothing tells MakeReportPage not to add this row.
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' 行の罫線を作成
    ''' </summary>
    ''' <param name="prmCanvas"></param>
    ''' <remarks></remarks>
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        Dim Line As Line

        Try
            Line = GetLine()
            ' Drawn along the row canvas's bottom edge across RowWidth, the data header width
            ' stored by SetHeader. Each row draws only its lower rule; above the first row sits
            ' the data header's bottom rule.
            Line.X1 = 0 : Line.X2 = RowWidth
            Line.Y1 = prmCanvas.Height : Line.Y2 = prmCanvas.Height
            prmCanvas.Children.Add(Line)

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
                                     CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' データヘッダーを作成する
    ''' </summary>
    ''' <param name="prmCanvas"></param>
    ''' <remarks></remarks>
    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)
        Dim Top As Double
        Dim Header As R004Header
        Dim Line As Line

        Try

            'データヘッダー
            Top = MARGIN_TOP + HeaderHeight

            ' Places a data header below the page header using the HeaderHeight, RowLeft, RowWidth
            ' and DataHeaderHeight already stored by SetHeader, and moves HeaderEnd to the new
            ' header's bottom.
            Header = New R004Header()
            Canvas.SetLeft(Header, RowLeft)
            Canvas.SetTop(Header, Top)
            prmCanvas.Children.Add(Header)

            'ヘッダーサイズ
            HeaderEnd = Top + Header.Height

            'データヘッダー頭の罫線
            Line = GetLine()
            ' Full-width rules at the top and bottom of this data header, drawn the same way as in
            ' SetHeader.
            Line.X1 = RowLeft : Line.X2 = RowLeft + RowWidth
            Line.Y1 = Top : Line.Y2 = Top
            prmCanvas.Children.Add(Line)

            'データヘッダーⅠ頭の罫線
            Line = GetLine()
            Line.X1 = RowLeft : Line.X2 = RowLeft + RowWidth
            Line.Y1 = Top + DataHeaderHeight : Line.Y2 = Top + DataHeaderHeight
            prmCanvas.Children.Add(Line)

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
    CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    Private Function GetSetByotoId(ByVal SetByotoId As String) As String
        ' When ByotoUseKbn of the first POCT master record is "1", the codes "ALL" and "UN" get
        ' fixed English texts and any other id is looked up as a ward name; otherwise the same
        ' fixed text is returned for every id.
        If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
            '病棟使用区分=ON
            Select Case SetByotoId
                Case "ALL"
                    Return "All"
                Case "UN"
                    Return "Ward is not set"
                Case Else
                    Return mclsInfPoctByotoDao.GetByotoNamebyByotoId(SetByotoId)
            End Select
        Else
            '病棟使用区分=off
            Return "Ward settings are OFF"
        End If

    End Function

    ''' <summary>
    ''' Builds "serial (ward, terminal)" from the report row; serial S, ward W and terminal T give
    ''' "S (W, T)".
    ''' </summary>
    Private Function GetSetMeter(ByVal SetByotoId As String, ByVal SerialNo As String, ByVal MachineName As String) As String
        'デフォルト
        Dim strMeter As String = SerialNo & " (" & GetSetByotoId(SetByotoId) & ", " & MachineName & ")"
        'ロケーションマスタ
        mclsIInfPoctMeterLocationDao.Loadbyp(SerialNo)
        ' When the location master has a record for this serial, the first such record's ward and
        ' machine name replace the row's values; the ward is then a looked-up name without the
        ' "ALL" and "UN" handling of GetSetByotoId.
        If mclsIInfPoctMeterLocationDao.RecordCount > 0 Then
            strMeter = SerialNo & " (" & mclsInfPoctByotoDao.GetByotoNamebyByotoId(mclsIInfPoctMeterLocationDao.Records(0).ByotoId) & ", " & mclsIInfPoctMeterLocationDao.Records(0).MachineName & ")"
        End If
        Return strMeter
    End Function

    ''' <summary>
    ''' ヘッダーを追加する
    ''' </summary>
    ''' <param name="prmCanvas"></param>
    ''' <remarks></remarks>
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, Optional ByVal IsDataHeaderOnly As Boolean = False)
        Dim Top As Double
        Dim Line As Line

        ' A new page header is created for every page so that each shows its own page number.
        Dim PageHeader As New R004ReportHeader()
        Dim DataHeader As R004Header


        Try

            Top = MARGIN_TOP 'ページ(Y)開始位置

            'ページヘッダー
            PageHeader.SetPrm(prmPageIdx, TotalPage, SetByotoId, SetMeter, SetCount)
            Canvas.SetLeft(PageHeader, RowLeft)
            Canvas.SetTop(PageHeader, Top)

            'ヘッダーの高さ
            HeaderHeight = PageHeader.Height
            ' HeaderHeight is the page header's Height, which R004ReportHeader.SetPrm fixes at
            ' 100, so the data header starts at 7 + 100 = 107.
            Top = Top + HeaderHeight

            ' With IsDataHeaderOnly the page header is still measured but not added, so the data
            ' header and rows keep the same positions as on a full page.
            If Not IsDataHeaderOnly Then
                'ヘッダーのみモードでない場合 ヘッダーは表示する
                prmCanvas.Children.Add(PageHeader)
            End If

            'データヘッダー
            DataHeader = New R004Header()
            Canvas.SetLeft(DataHeader, RowLeft)
            Canvas.SetTop(DataHeader, Top)
            'データヘッダーの高さ
            DataHeaderHeight = DataHeader.Height
            '行幅
            RowWidth = DataHeader.Width

            ' The sizes read above are R004Header's fixed 20 by 750 from its constructor; RowWidth
            ' is reused for every row's underline and for these header rules.
            prmCanvas.Children.Add(DataHeader)

            'データヘッダー頭の罫線
            Line = GetLine()
            ' Rules at the top and bottom of the data header span RowWidth from RowLeft.
            Line.X1 = RowLeft : Line.X2 = RowLeft + RowWidth
            Line.Y1 = Top : Line.Y2 = Top
            prmCanvas.Children.Add(Line)

            'データヘッダーI頭の罫線
            Line = GetLine()
            Line.X1 = RowLeft : Line.X2 = RowLeft + RowWidth
            ' After this, HeaderEnd becomes the data header's bottom, 7 + 100 + 20 = 127, where
            ' the first row starts, and HeaderWidth becomes the page header's width of 1053, which
            ' the footer uses.
            Line.Y1 = Top + DataHeaderHeight : Line.Y2 = Top + DataHeaderHeight
            prmCanvas.Children.Add(Line)

            'ヘッダー終了位置の保持
            'ヘッダー全体の終了位置
            HeaderEnd = Top + DataHeaderHeight

            'ヘッダーの幅を保持
            HeaderWidth = PageHeader.Width

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
                    CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 罫線を作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLine() As Line
        Try
            Dim ClsLine As Line = New Line
            ' Every rule in the report uses this black 0.5-unit stroke; callers only set the end
            ' points.
            ClsLine.Stroke = Brushes.Black
            ClsLine.StrokeThickness = 0.5

            Return ClsLine

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 総ページ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTotalPage() As Integer

        Try
            Dim TotalPage As Integer = 0
            Dim PageLines As Integer
            PageLines = PAGE_MAXROW

            ' Fewer than 32 rows, including none, gives one page; otherwise the count is rounded
            ' up and the Double from Math.Ceiling is converted on assignment, so 32 gives 1, 33
            ' gives 2 and 70 gives 3.
            If ReportData.Count < PageLines Then
                TotalPage = 1
            Else
                TotalPage = Math.Ceiling(ReportData.Count / PageLines)
            End If
            Return TotalPage

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' プリント用データを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCanvas() As List(Of Canvas)
        ' Returns the list built by the last MakeReportPage run: empty when there were no rows,
        ' Nothing if pages were never built.
        Try

            'ページList
            Return ReportList

        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, _
          CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function


End Class
