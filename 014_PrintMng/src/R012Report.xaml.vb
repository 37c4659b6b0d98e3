' Builds the pages of a QC chart report as WPF canvases, using chart image files found on disk.
' SetPrm stores the master record and report data and collects image paths from a folder under the
' application base directory. It then builds the ward, period and meter header texts from the
' first data record and calls MakeReportPage. MakeReportPage walks the image list, opens a new
' A4-landscape canvas with a header every six images, and adds one bordered, positioned image per
' item through a layout builder chosen by the total image count. It closes each page with a
' footer, and GetCanvas hands back the finished pages. Most methods log errors and return
' normally, but SetQCChartImagefiles rethrows.
Imports LogLib
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
''' <summary> 
''' R012Report.xaml の相互作用ロジック 
''' </summary> 
Public Class R012Report
    Implements IDisposable

    ''' <summary>
    ''' Class name written with every error log entry so log lines can be traced to this report.
    ''' </summary>
    Private Const CLASS_NAME As String = "R012Report"

    ''' <summary>
    ''' Subfolder name that SetPrm appends to the application base directory; the trailing backslash
    ''' lets it be concatenated directly.
    ''' </summary>
    Private Const QCChartImage As String = "QCChartImage\"

    ''' <summary>
    ''' Full search root for chart images, set in SetPrm before SetQCChartImagefiles reads it.
    ''' </summary>
    Private QCChartImageDir As String
    'ページ最大件数
    Private Const PAGE_MAXROW As Integer = 6
    'A4横サイズ(WIDTH)
    Private Const A4_WIDTH As Integer = 1123
    'A4横サイズ(HEIGHT)
    Private Const A4_HEIGHT As Integer = 794
    '出力用マージン(左)()
    Private Const MARGIN_LEFT As Integer = 35
    '出力用マージン(上)()
    Private Const MARGIN_TOP As Integer = 7
    '出力用マージン(右)
    Private Const MARGIN_RIGHT As Integer = 15
    'ヘッダー部マージン
    Private Const HEADER_MARGIN As Integer = 2
    'フッダー部高さ
    Private Const FOOTER_HEIGHT As Integer = 80
    ''' <summary>
    ''' Font size handed to Common.Print.SetPageFooter together with the footer height and top
    ''' margin.
    ''' </summary>
    Private Const FOOTER_FONTSIZE As Integer = 12
    'フッター上マージン
    Private Const FOOTER_MARGIN_TOP As Integer = 12

    'データヘッダー高さ
    Private DataHeaderHeight As Double
    'ヘッダー幅
    Private HeaderWidth As Double
    'ヘッダー終了位置
    Private HeaderEnd As Double
    'ヘッダー高さ
    Private HeaderHeight As Double
    'データ行幅
    Private RowWidth As Double
    'データ行開始位置
    Private RowLeft As Double
    'データ行終了位置
    Private RowEnd As Double
    '帳票作成結果保持用リスト
    Private ReportList As List(Of Canvas)
    '帳票マスタレコード
    Private MasterRec As Common.DataMasterDao.DataMaster
    '帳票データリスト
    Private ReportData As List(Of Common.DataQcRpt002Dao.Record)
    'データクラス
    Private mclsPatientDao As Common.DataPatientDao
    ''' <summary>
    ''' Resolves ward codes to ward names for the header and meter texts.
    ''' </summary>
    Private mclsInfPoctByotoDao As Common.InfPoctByotoDao
    ''' <summary>
    ''' First record of the POCT master; its ByotoUseKbn decides in GetSetByotoId whether ward names
    ''' are shown at all.
    ''' </summary>
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record
    ''' <summary>
    ''' Looks up a meter's ward and machine name by serial number in GetSetMeter.
    ''' </summary>
    Private mclsInfPoctMeterLocationDao As Common.InfPoctMeterLocationDao
    ''' <summary>
    ''' Supplies the serial number lists that SetPrm uses for the meter count and the meter header
    ''' text.
    ''' </summary>
    Private mclsDataQcDao As Common.DataQcDao

    '総ページ数()
    Private TotalPage As Integer
    'セットメータ数
    Private SetMeterCount As Integer
    'QC管理グラフ(POCT)数
    Private QCChartImageCount As Integer
    ''' <summary>
    ''' Paths of every chart image to print, in the order Directory.GetFiles returned them; one list
    ''' entry becomes one placed image.
    ''' </summary>
    Private QCChartImageFiles As New ArrayList

    ''' <summary>
    ''' Header texts computed once in SetPrm and passed to each page header by SetHeader.
    ''' </summary>
    Private SetByotoId As String
    Private SetTerm As String
    Private SetMeter As String

    ''' <summary>
    ''' Stretch mode kept as a field; the image builders below leave each Image at its default
    ''' stretch.
    ''' </summary>
    Private myStretch As System.Windows.Media.Stretch = Media.Stretch.Fill
    ''' <summary> 
    ''' リソースの解放
    ''' </summary> 
    ''' <remarks></remarks> 
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' 帳票クラスにパラメータを設定
    ''' </summary>
    ''' <param name="prmMasterRec"></param>
    ''' <param name="mReportData"></param>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmMasterRec As Common.DataMasterDao.DataMaster, _
                         ByVal mReportData As List(Of Common.DataQcRpt002Dao.Record))
        ' Steps run in a fixed order: the directory must be set before images are gathered, the
        ' POCT master must be loaded before GetSetByotoId, and SetMeterCount must exist before
        ' GetSetMeter formats the "ALL" label.
        Try
            MasterRec = prmMasterRec
            mclsPatientDao = New Common.DataPatientDao
            mclsInfPoctByotoDao = New Common.InfPoctByotoDao
            mclsInfPoctMeterLocationDao = New Common.InfPoctMeterLocationDao
            Using mcls As New Common.DataInfPOCTMasterDao
                mcls.load()
                ' Only record 0 of the POCT master is kept; the ward-use flag is read from it
                ' later.
                mclsInfPOCTMasterRec = mcls.GetRecord(0)
            End Using
            mclsDataQcDao = New Common.DataQcDao

            ReportData = mReportData

            ' Example: with a base directory of C:\App\ the images are searched under
            ' C:\App\QCChartImage\ and every subfolder.
            QCChartImageDir = System.AppDomain.CurrentDomain.BaseDirectory & QCChartImage
            'まとめて代入出来る項目は先に代入する()
            If ReportData.Count > 0 Then

                'セットメータ数取得()
                Select Case ReportData(0).SetMeter
                    ' For all meters, the meter count is the number of serial numbers the DAO
                    ' returns for the ward; on failure the error is logged and whatever the list
                    ' holds (possibly nothing) is counted.
                    Case "ALL"
                        Dim arrSerialNo As ArrayList = New Collections.ArrayList
                        ' A Fail result does not stop the report; the image list is still gathered
                        ' and the count may simply be zero.
                        Select Case mclsDataQcDao.GetSerialNoOnlyList(ReportData(0).ByotoId, arrSerialNo)
                            Case Common.DataQcDao.ReturnCode.Fail
                                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, mclsDataQcDao.Message)
                        End Select
                        ' Image files are gathered in both branches. If the folder cannot be read,
                        ' the rethrown exception lands in this method's Catch and MakeReportPage
                        ' is never reached.
                        SetQCChartImagefiles()
                        SetMeterCount = arrSerialNo.Count
                    Case Else
                        SetQCChartImagefiles()
                        ' A single selected meter always counts as one, whatever the DAO holds.
                        SetMeterCount = 1
                End Select
                ' Captured after gathering; this count drives paging, the layout choice and the
                ' page total.
                QCChartImageCount = QCChartImageFiles.Count

                'データがある場合は病棟をテーブルから取得()
                SetByotoId = GetSetByotoId(ReportData(0).SetByotoId)
                '期間取得()
                SetTerm = Common.Text.GetDateByDigit8(ReportData(0).StartDate) & "～" & Common.Text.GetDateByDigit8(ReportData(0).EndDate)

                '条件設定メータ機器取得()
                If ReportData(0).SetMeter = "ALL" Then
                    ' Only the "ALL" case goes through GetSetMeter, which turns the meter count
                    ' into the "show all (n)" label.
                    SetMeter = GetSetMeter(ReportData(0).SetMeter, ReportData(0).ByotoId, ReportData(0).SerialNo, ReportData(0).TermId)
                Else
                    Dim arrSerialNo As ArrayList = New Collections.ArrayList
                    ' Each list entry is a serial number followed by a parenthesised part; the
                    ' whole entry becomes the header text when its serial matches.
                    Select Case mclsDataQcDao.GetSerialNoList(ReportData(0).ByotoId, arrSerialNo)
                        Case Common.DataQcDao.ReturnCode.Fail
                            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                 EventLogEntryType.Error, mclsDataQcDao.Message)
                    End Select
                    For I As Integer = 0 To arrSerialNo.Count - 1
                        ' Text before the first "(" is trimmed and compared. For example, an entry
                        ' "A100 (…)" yields "A100". If nothing matches, SetMeter keeps its
                        ' previous value.
                        If ReportData(0).SerialNo = Trim(Split(arrSerialNo(I), "(")(0)) Then
                            SetMeter = arrSerialNo.Item(I)
                            Exit For
                        End If
                    Next
                End If
            End If

            ' Runs even when ReportData is empty, in which case the image count is still zero and
            ' no page is produced.
            MakeReportPage()

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each call starts a fresh ReportList, so pages from an earlier run are dropped. With no
    ''' images the loop does not run and the list stays empty.
    ''' </summary>
    Public Sub MakeReportPage()
        Try
            ReportList = New List(Of Canvas)
            Dim blnDataFullEnd As Boolean = False
            Dim blnPageFullEnd As Boolean = False
            Dim blnPageDataEnd As Boolean = False
            Dim PageRow As Integer = 0
            Dim ReportCanvas As New Canvas
            ' Loop bound is the last image index; one iteration places one image.
            Dim rowCnt As Integer = QCChartImageCount - 1
            Dim IsBreak As Boolean = False
            ' Computed before the loop so every page header can show "page n of TotalPage".
            TotalPage = GetTotalPage()
            Dim rowPageCnt As Integer = 0
            For idx As Integer = 0 To rowCnt
                ''総レコード数分データ行を作成()
                Dim blnPageEnd As Boolean = False
                ' A page opens on the first image (PageRow 0) and after six images. Example with 8
                ' images: indexes 0–5 fill page 1, index 6 opens page 2, and index 7 closes it.
                If PageRow = 0 Or PageRow >= PAGE_MAXROW Then
                    blnPageFullEnd = True
                Else
                    blnPageFullEnd = False
                End If
                If blnPageFullEnd = True Then
                    ''ページ最大件数分のデータ作成完了ならば、フッターをセットしページを追加()
                    rowPageCnt = rowPageCnt + 1
                    ' Every page resets the left edge to the left margin, which the header and row
                    ' builders both read.
                    RowLeft = MARGIN_LEFT
                    ReportCanvas = New Canvas
                    ReportCanvas.Width = A4_WIDTH
                    ReportCanvas.Height = A4_HEIGHT
                    'ヘッダー設定()
                    SetHeader(ReportCanvas, rowPageCnt)
                    PageRow = 0
                    blnPageEnd = False
                    blnPageDataEnd = False
                    blnDataFullEnd = False
                    IsBreak = False
                End If

                PageRow = PageRow + 1
                Dim ResultCanvas As Canvas
                ' Layout is chosen from the total image count, not from the images left on the
                ' page. 1 image is shown full size, 2 side by side, and 3 or more in a
                ' three-by-two grid on every page.
                If QCChartImageCount = 1 Then
                    ResultCanvas = GetRowCanvas(PageRow, QCChartImageFiles(idx), idx)
                ElseIf QCChartImageCount = 2 Then
                    ResultCanvas = GetRowCanvas2(PageRow, QCChartImageFiles(idx), idx)
                Else
                    ResultCanvas = GetRowCanvas6(PageRow, QCChartImageFiles(idx), idx)
                    ' Horizontal rule at y 285, midway between the grid's top row (ends at 270)
                    ' and bottom row (starts at 300); it spans 0 to 1045, the right edge of the
                    ' third column (700 + 345).
                    SetLineinRowCanvas(ResultCanvas, 0, 1045, 285, 285)
                End If

                ' If a row builder returned Nothing, that chart is left out and the later charts
                ' are still placed.
                If ResultCanvas IsNot Nothing Then
                    ReportCanvas.Children.Add(ResultCanvas)
                End If

                ''行データが規定行数に達したか()
                If PageRow = PAGE_MAXROW Then
                    blnPageEnd = True
                    blnPageDataEnd = True
                End If
                ' The last image closes its page even when it holds fewer than six images, so a
                ' partial final page is still stored.
                If idx = rowCnt Then
                    blnPageEnd = True
                    blnPageDataEnd = True
                    blnDataFullEnd = True
                End If
                If blnPageDataEnd = True Or blnDataFullEnd = True Then
                    ''フッター部をセット()
                    Common.Print.SetPageFooter(ReportCanvas, HeaderWidth, _
                                           FOOTER_HEIGHT, FOOTER_MARGIN_TOP, MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)
                    ''帳票配列にキャンパスを追加()
                    ReportList.Add(ReportCanvas)
                End If
            Next

        Catch ex As Exception
            'エラーログ書き込み()
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                               EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' RowCanvas is updated only through its Children collection; the line comes from GetLine with
    ''' its endpoints set here.
    ''' </summary>
    Private Sub SetLineinRowCanvas(ByRef RowCanvas As Canvas, _
                                   ByVal prmX1 As Double, ByVal prmX2 As Double, _
                                   ByVal prmY1 As Double, ByVal prmY2 As Double)
        Try
            Dim NewLine As System.Windows.Shapes.Line = GetLine()
            NewLine.X1 = prmX1
            NewLine.X2 = prmX2
            NewLine.Y1 = prmY1
            NewLine.Y2 = prmY2
            RowCanvas.Children.Add(NewLine)
        Catch ex As Exception
            'エラーログ書き込み()
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                               EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>() 
    ''' 行キャンバス取得 
    ''' </summary>() 
    ''' <param name="SetCount"></param>() 
    ''' <returns></returns>() 
    ''' <remarks></remarks> 
    Private Function GetRowCanvas(ByVal SetCount As Integer, ByVal prmData As String, ByVal prmDataCount As Integer) As Canvas
        Try
            Dim r As New Canvas
            Dim im As New Image
            r.Width = 1050
            r.Height = 520
            With r
                Dim RowTop As Double = HeaderEnd + (SetCount - 1) * .Height + 15
                RowEnd = RowTop + .Height
                ' Top is fixed at 140 rather than derived from RowTop, so the position does not
                ' depend on the row number.
                Canvas.SetTop(r, 140)
                Canvas.SetLeft(r, RowLeft)

                ' The file path becomes a relative-or-absolute URI; a file that cannot be loaded
                ' surfaces as an exception, which is logged, and Nothing is returned.
                im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))

                Dim b As New Border()
                With b
                    .BorderThickness = New Windows.Thickness(1)
                    .BorderBrush = Brushes.Black
                    .Height = r.Height
                    .Width = r.Width
                    .Child = im
                    .SetValue(Canvas.LeftProperty, CDbl(0))
                    .SetValue(Canvas.TopProperty, CDbl(0))
                End With
                .Children.Add(b)
                GetRowCanvas = r
            End With
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetRowCanvas = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the two-image layout. Index parity picks the slot: even goes at left 0, odd at left
    ''' 530. Each bordered image is 525 wide by 540 high, leaving a 5-unit gap between the two.
    ''' </summary>
    Private Function GetRowCanvas2(ByVal SetCount As Integer, ByVal prmData As String, ByVal prmDataCount As Integer) As Canvas
        Try
            Dim r As New Canvas
            Dim ImgHeight As Double = 525
            Dim BorderHeight As Double = 540
            Dim ImageMargin As Double = 530
            Dim Cols As Integer = 2

            ' Example: index 0 gives 0 Mod 2 = 0, so the left slot is used; index 1 gives 1, so
            ' the right slot at 530 is used.
            If prmDataCount Mod Cols = 0 Then
                Dim im As New Image
                im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                Dim b As New Border()
                With b
                    .BorderThickness = New Windows.Thickness(1)
                    .BorderBrush = Brushes.Black
                    .Height = BorderHeight
                    .Width = ImgHeight
                    .Child = im
                    .SetValue(Canvas.LeftProperty, CDbl(0))
                    .SetValue(Canvas.TopProperty, CDbl(0))
                End With
                r.Children.Add(b)
            End If
            With r
                Dim RowTop As Double = HeaderEnd + (SetCount - 1) * .Height + 65
                RowEnd = RowTop + .Height
                ' Every call places its canvas at the same origin, so the two single-image
                ' canvases overlap and their borders land side by side.
                Canvas.SetTop(r, 140)
                Canvas.SetLeft(r, RowLeft)
                If prmDataCount Mod Cols = 1 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = BorderHeight
                        .Width = ImgHeight
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(ImageMargin))
                        .SetValue(Canvas.TopProperty, CDbl(0))
                    End With
                    r.Children.Add(b)
                End If
            End With
            GetRowCanvas2 = r
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetRowCanvas2 = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the grid layout: index Mod 6 picks one of six 345 by 270 cells. Columns start at 0,
    ''' 350 and 700, and rows start at 0 and 300, so cells are 5 apart across and 30 apart down.
    ''' </summary>
    Private Function GetRowCanvas6(ByVal SetCount As Integer, ByVal prmData As String, ByVal prmDataCount As Integer) As Canvas
        Try
            Dim r As New Canvas
            Dim ImgWidth As Double = 345
            Dim ImgHeight As Double = 270
            Dim ImgDown As Double = 300
            Dim ImgAcross As Double = 350
            Dim ImgMargin As Double = 700
            Dim Cols As Integer = 6

            ' Because MakeReportPage breaks pages every six images starting at index 0, index Mod
            ' 6 matches the slot on the current page. Example: index 7 gives 1, the middle cell of
            ' page 2's top row.
            If prmDataCount Mod Cols = 0 Then
                Dim im As New Image
                im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                Dim b As New Border()
                With b
                    .BorderThickness = New Windows.Thickness(1)
                    .BorderBrush = Brushes.Black
                    .Height = ImgHeight
                    .Width = ImgWidth
                    .Child = im
                    .SetValue(Canvas.LeftProperty, CDbl(0))
                    .SetValue(Canvas.TopProperty, CDbl(0))
                End With
                r.Children.Add(b)
            End If

            With r
                Dim RowTop As Double = HeaderEnd + (SetCount - 1) * .Height + 170
                RowEnd = RowTop + .Height
                ' Grid pages sit at top 120, higher than the other two layouts' 140, to fit two
                ' rows of cells.
                Canvas.SetTop(r, 120)
                Canvas.SetLeft(r, RowLeft)
                If prmDataCount Mod Cols = 1 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = ImgHeight
                        .Width = ImgWidth
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(ImgAcross))
                        .SetValue(Canvas.TopProperty, CDbl(0))
                    End With
                    r.Children.Add(b)
                End If
                If prmDataCount Mod Cols = 2 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = ImgHeight
                        .Width = ImgWidth
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(ImgMargin))
                        .SetValue(Canvas.TopProperty, CDbl(0))
                    End With
                    r.Children.Add(b)
                End If
                If prmDataCount Mod Cols = 3 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = ImgHeight
                        .Width = ImgWidth
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(0))
                        .SetValue(Canvas.TopProperty, CDbl(ImgDown))
                    End With
                    r.Children.Add(b)
                End If
                ' Index Mod 6 = 4 is the middle cell of the bottom row: left 350, top 300.
                If prmDataCount Mod Cols = 4 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = ImgHeight
                        .Width = ImgWidth
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(ImgAcross))
                        .SetValue(Canvas.TopProperty, CDbl(ImgDown))
                    End With
                    r.Children.Add(b)
                End If
                ' Index Mod 6 = 5 is the last cell: left 700, top 300, bottom edge at 570 within
                ' the row canvas.
                If prmDataCount Mod Cols = 5 Then
                    Dim im As New Image
                    im.Source = New Windows.Media.Imaging.BitmapImage(New Uri(prmData, UriKind.RelativeOrAbsolute))
                    Dim b As New Border()
                    With b
                        .BorderThickness = New Windows.Thickness(1)
                        .BorderBrush = Brushes.Black
                        .Height = ImgHeight
                        .Width = ImgWidth
                        .Child = im
                        .SetValue(Canvas.LeftProperty, CDbl(ImgMargin))
                        .SetValue(Canvas.TopProperty, CDbl(ImgDown))
                    End With
                    r.Children.Add(b)
                End If
            End With

            ' Returns the canvas even if no slot matched; only an exception yields Nothing.
            GetRowCanvas6 = r
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetRowCanvas6 = Nothing
        End Try
    End Function
    ''' <summary>() 
    ''' 下線設定 
    ''' </summary>() 
    ''' <param name="prmCanvas"></param>() 
    ''' <remarks></remarks> 
    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)
        Try

            Dim l As Line = GetLine()
            l.X1 = 0
            l.X2 = RowWidth
            l.Y1 = prmCanvas.Height
            l.Y2 = prmCanvas.Height
            prmCanvas.Children.Add(l)
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>() 
    ''' ヘッダー部設定 
    ''' </summary>() 
    ''' <param name="prmCanvas"></param>() 
    ''' <remarks></remarks> 
    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer)
        Dim NewHeader As New R012ReportHeader
        Dim nowTop As Double = 7
        Try
            NewHeader.SetPrm(prmPageIdx, TotalPage, SetByotoId, SetTerm, SetMeter)
            Canvas.SetLeft(NewHeader, RowLeft)
            Canvas.SetTop(NewHeader, nowTop)
            HeaderHeight = NewHeader.Height
            nowTop = nowTop + HeaderHeight
            prmCanvas.Children.Add(NewHeader)
            ' HeaderEnd is the header bottom plus the data-header height; the row builders use it
            ' to compute RowTop.
            HeaderEnd = nowTop + DataHeaderHeight
            HeaderWidth = NewHeader.Width
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>() 
    ''' 線取得 
    ''' </summary>() 
    ''' <returns></returns>() 
    ''' <remarks></remarks> 
    Private Function GetLine() As System.Windows.Shapes.Line
        Try
            Dim l As New System.Windows.Shapes.Line
            l.Stroke = Brushes.Black
            l.StrokeThickness = 0.5
            GetLine = l
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetLine = Nothing
        End Try
    End Function

    ''' <summary> 
    ''' 総ページ数を取得 
    ''' </summary> 
    ''' <returns></returns> 
    ''' <remarks></remarks> 
    Private Function GetTotalPage() As Integer
        Try
            Dim TotalCount As Integer = 0
            Dim PageMax As Integer = 0

            PageMax = 6
            If QCChartImageCount < PageMax Then
                TotalCount = 1
            Else
                TotalCount = CInt(Math.Ceiling(QCChartImageCount / PageMax))
            End If
            GetTotalPage = TotalCount
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetTotalPage = 0
        End Try
    End Function

    ''' <summary> 
    ''' キャンバス取得 
    ''' </summary> 
    ''' <returns></returns> 
    ''' <remarks></remarks>
    Public Function GetCanvas() As List(Of Canvas)
        Try
            GetCanvas = ReportList
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            GetCanvas = ReportList
        End Try
    End Function

    ''' <summary>
    ''' Searches the chart folder and its subfolders for files whose name contains an underscore and
    ''' has an extension, then appends the paths to QCChartImageFiles without clearing it first.
    ''' </summary>
    Private Sub SetQCChartImagefiles()
        Try
            Dim ImageFiles() As String = Directory.GetFiles(QCChartImageDir, "*" & "_" & "*" & ".*", SearchOption.AllDirectories)
            For Each strFileName As String In ImageFiles
                QCChartImageFiles.Add(strFileName)
            Next
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Point1, CLASS_NAME, _
                                     EventLogEntryType.Error, ex.Message)
            ' The exception is logged here and raised again, so the caller's handler also sees the
            ' failure.
            Throw ex
        End Try
    End Sub
    ''' <summary> 
    ''' 病棟名称取得 
    ''' </summary> 
    ''' <param name="SetByotoId"></param> 
    ''' <returns></returns> 
    ''' <remarks></remarks> 
    Private Function GetSetByotoId(ByVal SetByotoId As String) As String
        '病棟を使用しない場合 マスタに登録がある場合はSELECTして名称を出力（コード順）()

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
    ''' 機種名称取得 
    ''' </summary> 
    ''' <param name="SetMeter"></param> 
    ''' <returns></returns> 
    ''' <remarks></remarks> 
    Private Function GetSetMeter(ByVal SetMeter As String, ByVal SetByotoId As String, _
                                 ByVal SerialNo As String, ByVal MachineName As String) As String
        Select Case SetMeter
            Case "ALL"
                Return "全て表示 (" & SetMeterCount & ")"
            Case Else
                ' Fallback text built from the passed ward code and machine name, used when the
                ' serial number has no location record.
                Dim rtnsetmeter As String = SerialNo & " (" & GetSetByotoId(SetByotoId) & ", " & MachineName & ")"

                mclsInfPoctMeterLocationDao.Loadbyp(SerialNo)
                ' When the serial number has a location record, that record's ward and machine
                ' name replace the passed values; only the first record is used.
                If mclsInfPoctMeterLocationDao.RecordCount > 0 Then
                    rtnsetmeter = SerialNo & " (" & mclsInfPoctByotoDao.GetByotoNamebyByotoId(mclsInfPoctMeterLocationDao.Records(0).ByotoId) & ", " & mclsInfPoctMeterLocationDao.Records(0).MachineName & ")"
                End If

                Return rtnsetmeter
        End Select
    End Function
End Class
