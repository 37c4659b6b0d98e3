Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports LogLib.LogWriter
Imports QC.Common

Partial Public Class FrmQCGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws every selected analyzer's chart into one combined bitmap for the screen, and saves
    ''' each chart as its own PNG.
    ''' </summary>
    Private Sub UpdateGraph()

        ' g draws on bm, the combined bitmap shown on screen. These and the resources below are
        ' declared before the Try so that the Finally block can release whatever was created, even
        ' after an early Return or an exception.
        Dim g As Graphics = Nothing
        Dim bm As Bitmap = Nothing

        'Drawing font
        Dim QCVFont As Font = Nothing
        ' Fonts are created once per call, after the layout sizes are known. They are shared by
        ' the on-screen chart and every saved image.
        Dim QCVFontUnit As Font = Nothing
        Dim MeasDayFont As Font = Nothing
        Dim LegendFont As Font = Nothing
        Dim SerialNoFont As Font = Nothing

        'Drawing Color
        Dim PenFillLow As Pen = Nothing
        ' PenFillLow, PenFillNormal and PenFillHigh draw the connecting lines of the Low, Normal
        ' and High series. PenFillQC shades each plot's background.
        Dim PenFillNormal As Pen = Nothing
        Dim PenFillHigh As Pen = Nothing
        Dim PenFillQC As Pen = Nothing

        ' PenGraph draws the short limit ticks at each point. PenGraphScale and PenMeasDay are
        ' dashed grid pens. PenGraphGuide draws frames and cell dividers.
        Dim PenGraph As Pen = Nothing
        Dim PenGraphScale As Pen = Nothing
        Dim PenMeasDay As Pen = Nothing
        Dim PenGraphGuide As Pen = Nothing

        ' Marker fills for the three series, red for points whose QCPass is not 0, and the Sunday
        ' and Saturday label colours.
        Dim LowColor As SolidBrush = Nothing
        Dim NormalColor As SolidBrush = Nothing
        Dim HighColor As SolidBrush = Nothing
        Dim ErrorColor As SolidBrush = Nothing
        Dim SundayColor As SolidBrush = Nothing
        Dim SaturdayColor As SolidBrush = Nothing

        ' A fresh bitmap and Graphics are made for each analyzer on every pass, saved as that
        ' analyzer's PNG, then disposed at the end of the pass.
        Dim bmWidthPanel As Bitmap = Nothing
        Dim gWidthPanel As Graphics = Nothing

        ' Any exception that no inner handler catches lands in the outer Catch. It logs and
        ' reports the exception, then closes the form.
        Try
            'Dataset
            Dim m_db As DataSet = New DataSet
            ' m_db receives each analyzer's QC rows. m_dvResult filters them by REAGENT_TYPE for
            ' the Low, Normal and High passes.
            Dim m_dvResult As DataView = New DataView
            'Database
            Dim db As QCDB = New QCDB

            '表示周期のセット
            Dim stDate As Date = Date.Parse(QCCommon.DateConvert(_startDate, True))
            ' stDate and endDate are the first and last days charted. A date text that Date.Parse
            ' cannot read throws to the outer handler, which reports it and closes the form.
            Dim endDate As Date = Date.Parse(QCCommon.DateConvert(_endDate, True))

            ' Per-analyzer counts for the legend. They are reset at the top of each analyzer pass,
            ' so every chart shows only its own rows.
            Dim DO_cnt As Integer = 0       'Low件数
            Dim DC_cnt As Integer = 0       'Normal件数
            Dim UP_cnt As Integer = 0       'High件数
            Dim DO_NG_cnt As Integer = 0    'Low NG件数
            Dim DC_NG_cnt As Integer = 0    'Normal NG件数
            Dim UP_NG_cnt As Integer = 0    'High NG件数
            Dim NG_cnt As Integer = 0       'NG件数

            'QCデータの機器数
            Dim iMaxSerialNo As Integer = 0
            ' Columns and rows of chart cells on the combined bitmap. Both stay 1 for a single
            ' analyzer.
            Dim iImageCnt As Integer = 1      '画像数 / 横列
            Dim iImageRow As Integer = 1      '画像数 / 縦行

            ' Number of day columns on the X axis. It decides both the column width and which
            ' labelling branch is taken in the day loop.
            Dim iColumnNum As Integer     '日付数
            Dim strFontName As String     'フォント名
            Dim fMarkerSize As Single     'マーカーサイズ
            Dim iScaleCount As Integer    'Y軸目盛数

            Dim dBaseMax As Double        'Y軸最大値の初期値
            Dim dBaseMin As Double        'Y軸最小値の初期値
            Dim dBaseScale As Double      'Y軸目盛の値の初期値
            Dim dAxisMax As Double        'Y軸最大値
            Dim dAxisMin As Double        'Y軸最小値
            Dim dScaleValue As Double     'Y軸目盛の値

            'グラフの大きさ
            Dim dGraphWidth As Single
            ' dGraphWidth is the plot width on screen. dUnitWidth is the plot width in each saved
            ' image, and the two can differ.
            Dim dUnitWidth As Single
            Dim dGraphHeight As Single

            'グラフの座標
            Dim dWidthW As Single
            ' Left, top, bottom and right edges of the current analyzer's plot on the combined
            ' bitmap. They are recomputed for each analyzer's cell.
            Dim dGraphFH As Single
            Dim dGraphH As Single
            Dim dGraphDW As Single

            '個別画像のグラフの座標
            Dim dW As Single
            ' The same four edges inside a saved image. They are fixed for every analyzer because
            ' each image holds only one chart at its own origin.
            Dim dGH As Single
            Dim dGD As Single
            Dim dD As Single

            '1日の表示間隔
            Dim stSxLine As Single
            ' Pixel width of one day column, on screen and in the saved image respectively.
            Dim stSxUnitLine As Single

            ' iPicW and iPicH both take the picture width and iSDX takes its height. Only iPicW is
            ' reduced when a vertical scroll bar is present.
            Dim iPicW As Integer
            Dim iPicH As Integer
            Dim iSDX As Integer

            '余白
            Dim intStartSx As Single
            ' Initial margins for a single analyzer: 50, 60, 20 and 40 pixels before scaling.
            Dim intStartSy As Single
            Dim intEndSx As Single
            Dim intEndSy As Single

            ' Font sizes and label offsets. The block further down tightens them as the analyzer
            ' count grows.
            Dim iRgntNameH As Integer       'フォントサイズ
            Dim lblTitleFontSize As Integer 'フォントサイズ(単位、凡例)
            Dim iSpaceV As Integer          '日付ラベルの縦間隔
            Dim iScaleW As Integer          '単位ラベルの横位置
            Dim iSpaceH As Integer          '目盛ラベルの横間隔

            ' iRet holds each QCDB return code. iGetMarkW and iOffSet hold the row and column of
            ' the current analyzer's cell.
            Dim iRet As Integer
            Dim iGetMarkW As Integer
            Dim iOffSet As Integer

            ' Date, label and day-of-week working values. They are reused by the X-axis loop and
            ' again by the data loops.
            Dim stYMD As Date
            Dim stYMDText As String
            Dim stYMDTitleText As String
            Dim stYYOBITitleText As String
            Dim MeasDayPos As Single
            Dim MeasDayPos2 As Single
            Dim iStartDay As Integer
            Dim iDay As Integer
            Dim stDayDiff As Integer

            ' strScaleImage holds Y-axis label text and later the measured value. strLowKind and
            ' strNormalKind hold the lower and upper limit text. iZERoDiff and iPrevQCPass hold
            ' the QCPass of the current and previous point.
            Dim strScaleImage As String
            Dim strLowKind As String
            Dim strNormalKind As String
            Dim iZERoDiff As Integer
            Dim iPrevQCPass As Integer

            '測定値の座標
            Dim ImageX As Single
            ' Names without 2 are on-screen coordinates and names ending in 2 are saved-image
            ' coordinates. The Prev pair is the last point drawn in the current series.
            Dim ImageY As Single
            Dim ImageX2 As Single
            Dim ImageY2 As Single
            Dim ImagePrevX As Single
            Dim ImagePrevY As Single
            Dim ImagePrevX2 As Single
            Dim ImagePrevY2 As Single

            '下限・上限ラインの座標
            Dim LowPosX As Single
            Dim LowPosY As Single
            Dim LowPosX2 As Single
            Dim LowPosY2 As Single
            Dim NormalPosX As Single
            Dim NormalPosY As Single
            Dim NormalPosX2 As Single
            Dim NormalPosY2 As Single
            ' Previous point's limit tick positions. A Y of -1 marks a tick that could not be
            ' computed.
            Dim ImagePrevLowX As Single
            Dim ImagePrevLowY As Single
            Dim ImagePrevLowX2 As Single
            Dim ImagePrevLowY2 As Single
            Dim ImagePrevNormalX As Single
            Dim ImagePrevNormalY As Single
            Dim ImagePrevNormalX2 As Single
            Dim ImagePrevNormalY2 As Single

            '最大値
            Dim dMaxValue As Double

            ' Loop indexes for analyzers, days, legend sub-lines and Y-axis steps.
            Dim i As Integer
            Dim iDayIdx As Integer
            Dim ix As Integer
            Dim iEY As Integer

            '画像のサイズを設定
            PicGraphDisp.Visible = False
            ' AutoScroll is reset here and turned on again only when three or more rows are
            ' needed.
            PnlGraph.Visible = True
            PnlGraph.AutoScroll = False

            '機器毎のYM表示
            _aryMachineInfo = New ArrayList
            ' Both lists are rebuilt on every call, so a redraw starts from the current analyzer
            ' list instead of appending to the previous one.
            _arySerialNo = New ArrayList
            '---------------------------------------------------------------------
            '旧画像の削除
            '---------------------------------------------------------------------
            DeleteQCGraphImage()

            ' With a single serial set, only _serialNo2 is charted and _aryMachineInfo stays
            ' empty. Emptiness of that list is later taken to mean this single-analyzer path.
            If _serialNo.Length > 0 Then
                iMaxSerialNo = 1
                _arySerialNo.Add(_serialNo2)
            Else
                '機器の表示リストを取得
                iRet = db.GetSerialNoList(_byotoID, _aryMachineInfo)
                ' Return value 2 is the error case. Here the form stays open, while later read
                ' errors close it.
                If iRet = QCDB.DB_RET_ERR Then
                    ' Written to the event log and the application log, then shown to the user.
                    ' The Finally block still runs after the Return.
                    WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, QCDB.Message())

                    QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Error occurred when obtaining serial No list." + QCDB.Message())
                    MSGB.ShowErrorMSGBox("Error occurred when obtaining serial No list." + QCDB.Message(), Nothing)

                    ' Leaves before any bitmap exists. The Finally block only disposes resources
                    ' that are not Nothing.
                    Return
                End If

                '機器指定
                iMaxSerialNo = _aryMachineInfo.Count

                'シリアルNoの検索
                For i = 0 To _aryMachineInfo.Count - 1
                    ' Serial number is the text before the first space of each entry. An entry
                    ' with no space makes Substring throw, which the outer handler reports before
                    ' closing the form.
                    _arySerialNo.Add(_aryMachineInfo(i).Substring(0, _aryMachineInfo(i).IndexOf(" ")))
                Next

                ' Appends the analyzer count only once. Text that already contains "(" is left as
                ' is on later redraws.
                If TxtSerialNo.Text.IndexOf("(") = -1 Then
                    ' Shows how many analyzers are charted next to the ward's text, for example "
                    ' (4)".
                    TxtSerialNo.Text = TxtSerialNo.Text & " (" & CStr(iMaxSerialNo) & ")"
                End If

            End If
            ' Number of charts drawn on this pass.
            _graphNum = iMaxSerialNo

            ' One row per analyzer, holding the left, top, right and bottom of its cell including
            ' margins.
            ReDim _sGraphPosList(iMaxSerialNo - 1, 3)

            ' 機器数によるグラフの大きさ
            If iMaxSerialNo = 2 Then
                ' Columns per row: 1 for one analyzer, 2 for two, 3 for three or more.
                iImageCnt = 2
            ElseIf iMaxSerialNo > 2 Then
                iImageCnt = 3
            End If

            ' With one or two analyzers, iImageRow stays 1 and all charts share a single row.
            If iMaxSerialNo > 2 Then
                ' With three cells per row, 3 analyzers give 1 row, 4 to 6 give 2 rows and 7 to 9
                ' give 3 rows.
                iImageRow = Math.Ceiling(iMaxSerialNo / iImageCnt)
            End If

            '3行の場合はスクロール可能
            If iImageRow >= 3 Then
                ' The picture is made taller than the panel further down, so scrolling is needed
                ' to reach the lower rows.
                PnlGraph.AutoScroll = True
            End If

            'String Group
            Dim sf As New StringFormat()
            ' sf is a default StringFormat passed to every MeasureString call. stringSize is
            ' reused for each measured label.
            Dim stringSize As New SizeF()

            ' Both ends are included, so the 1st to the 31st gives 31 columns.
            iColumnNum = DateDiff(DateInterval.Day, stDate, endDate) + 1

            ' Per the note below, 50 serves as the top margin, 60 as the left, 20 as the right and
            ' 40 as the bottom.
            intStartSx = 50.0
            intStartSy = 60.0
            intEndSx = 20.0
            intEndSy = 40.0

            ' Margins shrink with more columns so each smaller cell keeps a larger share of its
            ' width for the plot.
            If iMaxSerialNo >= 2 Then
                ' For 2 analyzers the margins become 50, about 42.9, 14.3 and 28.6. For 3 or more
                ' they become about 33.3, 28.6, 9.5 and 19.0. Note that intStartSy is used as the
                ' left margin and intStartSx as the top margin throughout.
                intStartSx = intStartSx / (iImageCnt * 0.5)
                intStartSy = intStartSy / (iImageCnt * 0.7)
                intEndSx = intEndSx / (iImageCnt * 0.7)
                intEndSy = intEndSy / (iImageCnt * 0.7)
            End If

            ' Six Y-axis intervals give seven labels and five inner gridlines.
            iScaleCount = 6
            strFontName = "Meiryo"

            'グラフを描画する設定
            dBaseMax = 300
            ' The default axis runs from 0 to 300 in steps of 50 mg/dL. In mmol/L mode, the
            ' conversion below gives 16.7 and a step of 2.8, while the minimum stays 0.
            dBaseMin = 0
            dBaseScale = 50

            '旧からの単位の対応
            If _UnitFlg <> "1" Then
                ' When the unit flag is not "1", the axis is built in the converted (mmol/L) unit,
                ' matching the label chosen below.
                dBaseMax = MathCalc.GetTransValuemmol(dBaseMax)
                dBaseScale = MathCalc.GetTransValuemmol(dBaseScale)
            End If
            ' These working values are set once here. Afterwards only a positive maximum from the
            ' data changes them.
            dAxisMax = dBaseMax
            dAxisMin = dBaseMin
            dScaleValue = dBaseScale

            fMarkerSize = 10.0F
            ' Marker size is 10 for one analyzer, 9 for two and 8 for three or more.
            If iMaxSerialNo = 2 Then
                fMarkerSize = 9.0F
            ElseIf iMaxSerialNo >= 2 Then
                fMarkerSize = 8.0F
            End If

            'Set Image
            PicGraph.Width = PnlGraph.Width
            ' The picture first fills the panel. Width and height are then adjusted for the scroll
            ' bar and the row count.
            PicGraph.Height = PnlGraph.Height
            iPicW = PicGraph.Width
            iPicH = PicGraph.Width
            iSDX = PicGraph.Height

            '2列の場合は印字位置調整
            If iMaxSerialNo >= 2 Then
                ' AutoScroll is only on when there are three or more rows, so this deduction never
                ' applies to one row.
                If PnlGraph.AutoScroll = True Then
                    ' The scroll bar takes width from the picture, so cells are laid out in what
                    ' remains.
                    PicGraph.Width = PicGraph.Width - SystemInformation.VerticalScrollBarWidth
                    iPicW = PicGraph.Width
                End If
            End If

            If iMaxSerialNo = 2 Then
                ' Two analyzers share one row that fills the panel height.
                PicGraph.Height = PnlGraph.Height
                iSDX = PicGraph.Height
            ElseIf iMaxSerialNo > 2 Then
                ' Each row gets half the panel height. A 600-high panel gives 600 for two rows and
                ' 900 for three.
                PicGraph.Height = PnlGraph.Height / 2 * iImageRow
                ' iSDX follows the enlarged height, so dGraphHeight below is computed per row.
                iSDX = PicGraph.Height
            End If

            ' Cell width minus the left and right margins gives the plot width.
            dGraphWidth = ((iPicW / iImageCnt) - (intStartSy + intEndSx))
            ' dUnitWidth uses iPicH, which holds the panel width from before any scroll-bar
            ' deduction. The saved image's plot can therefore be slightly wider than the on-screen
            ' cell's dGraphWidth.
            dUnitWidth = ((iPicH / iImageCnt) - (intStartSy + intEndSx))

            ' Cell height minus the top and bottom margins gives the plot height.
            dGraphHeight = (iSDX / iImageRow) - (intStartSx + intEndSy)

            If iMaxSerialNo = 2 Then
                dGraphHeight = iSDX - (intStartSx + intEndSy)
            End If

            ' Defaults for one analyzer. iScaleW shifts the unit label right, and iSpaceV and
            ' iSpaceH separate labels from the plot edges.
            iRgntNameH = 9
            lblTitleFontSize = 8
            iSpaceV = 5
            iScaleW = 0
            iSpaceH = 5

            ' Two analyzers shift the unit label 10 pixels right. Three or more use smaller fonts,
            ' tighter spacing and a 15-pixel shift.
            If iMaxSerialNo = 2 Then
                iScaleW = 10
            End If
            If iMaxSerialNo > 2 Then
                iRgntNameH = 8
                lblTitleFontSize = 7
                iSpaceV = 2
                iScaleW = 15
                iSpaceH = 2
            End If

            ' 枠線と目盛線の色
            PenGraphGuide = New Pen(Color.Black)
            ' Solid black for frames, mid grey for labelled gridlines, light grey for unlabelled
            ' day lines.
            PenGraphScale = New Pen(ColorTranslator.FromHtml("#999999"))
            PenMeasDay = New Pen(ColorTranslator.FromHtml("#D9D9D9"))

            '下限・上限ライン
            PenGraph = New Pen(Color.Black)

            PenFillLow = New Pen(Color.Orange)
            PenFillNormal = New Pen(Color.MediumPurple)
            PenFillHigh = New Pen(Color.CornflowerBlue)
            ' A 64-alpha light grey. It is used as a pen as wide as the plot, so one vertical line
            ' through the middle shades the whole plot area.
            PenFillQC = New Pen(Color.FromArgb(64, ColorTranslator.FromHtml("#E4E4E4")))
            LowColor = New SolidBrush(Color.Orange)
            NormalColor = New SolidBrush(Color.MediumPurple)
            HighColor = New SolidBrush(Color.CornflowerBlue)
            ErrorColor = New SolidBrush(Color.Red)
            SundayColor = New SolidBrush(ColorTranslator.FromHtml("#FF3300"))
            SaturdayColor = New SolidBrush(ColorTranslator.FromHtml("#0066FF"))

            'Y軸の目盛の数字のフォント
            QCVFont = New Font(strFontName, iRgntNameH)
            '単位フォント
            QCVFontUnit = New Font(strFontName, lblTitleFontSize)
            'X軸のフォント
            MeasDayFont = New Font(strFontName, iRgntNameH)
            '凡例のフォント
            LegendFont = New Font(strFontName, lblTitleFontSize)
            '機器名表示フォント
            SerialNoFont = New Font(strFontName, iRgntNameH)

            '画面表示用の画像を設定
            bm = New Bitmap(PicGraph.Width, PicGraph.Height)

            'グラフを設定
            g = Graphics.FromImage(bm)
            '画像の全体を白く塗りつぶす
            g.Clear(Color.White)

            ' Text uses ClearType grid fitting. Frames and grid start without anti-aliasing so
            ' thin lines stay crisp.
            g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
            g.SmoothingMode = Drawing2D.SmoothingMode.Default

            '外枠を描く
            g.DrawLine(PenGraphGuide, 0, 0, PicGraph.Width, 0)
            ' The right and bottom lines sit at Width-1 and Height-1 so they fall inside the
            ' bitmap.
            g.DrawLine(PenGraphGuide, 0, 0, 0, PicGraph.Height)
            g.DrawLine(PenGraphGuide, PicGraph.Width - 1, 0, PicGraph.Width - 1, PicGraph.Height)
            g.DrawLine(PenGraphGuide, 0, PicGraph.Height - 1, PicGraph.Width - 1, PicGraph.Height - 1)

            ' 外枠内の区切り線
            '2列の場合
            If iMaxSerialNo = 2 Then
                ' A single divider at half the width separates the two cells.
                g.DrawLine(PenGraphGuide, CSng(PicGraph.Width / iImageCnt), 0, CSng(PicGraph.Width / iImageCnt), CSng(PicGraph.Height))

            ElseIf iMaxSerialNo > 2 Then
                '3列の場合

                '縦線
                For iCol As Integer = 1 To iImageCnt - 1
                    ' With three columns, dividers fall at one third and two thirds of the width.
                    g.DrawLine(PenGraphGuide, CSng(PicGraph.Width / iImageCnt) * iCol, 0, CSng(PicGraph.Width / iImageCnt) * iCol, PicGraph.Height)
                Next
                '横線
                For iRow As Integer = 1 To iImageRow - 1
                    ' Row dividers sit at whole multiples of the full cell height.
                    g.DrawLine(PenGraphGuide, 0, (dGraphHeight + intStartSx + intEndSy) * iRow, PicGraph.Width, (dGraphHeight + intStartSx + intEndSy) * iRow)
                Next

            End If

            ' 個別画像のグラフの座標
            dW = intStartSy
            ' dGH and dGD are the plot top and bottom in an image, and dW and dD its left and
            ' right.
            dGH = intStartSx
            dGD = intStartSx + dGraphHeight
            dD = intStartSy + dUnitWidth

            '機器数 ループ表示
            Dim iSerialcnt_display As Integer

            ' Each pass queries one analyzer and draws its frame, axes, points and legend on both
            ' surfaces, then saves its PNG.
            For iSerialcnt_display = 0 To iMaxSerialNo - 1

                '変数クリア
                NG_cnt = 0
                ' NG_cnt collects NG rows from all three series. The per-series counters also gate
                ' line drawing, so resetting them stops a chart from joining to the previous
                ' analyzer's points.
                DO_cnt = 0
                DO_NG_cnt = 0
                DC_cnt = 0
                DC_NG_cnt = 0
                UP_cnt = 0
                UP_NG_cnt = 0

                ' The previous analyzer left anti-aliasing on, so the frame and grid start from
                ' Default again.
                g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                g.SmoothingMode = Drawing2D.SmoothingMode.Default

                '機器毎の画像
                ' Sized to one plot plus its margins.
                bmWidthPanel = New Bitmap(CInt(dUnitWidth + intStartSy + intEndSx), CInt(dGraphHeight + intStartSx + intEndSy), System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                ' Every drawing step in this pass is done twice: on g at the cell's position and
                ' on gWidthPanel at the image's fixed position.
                gWidthPanel = Graphics.FromImage(bmWidthPanel)
                gWidthPanel.Clear(Color.White)
                gWidthPanel.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default

                'データ読込
                iRet = db.GetQCDataList(_arySerialNo(iSerialcnt_display), _startDate, _endDate, m_db)
                ' A failed read leaves the combined bitmap undrawn. The Finally block disposes it
                ' because it never became PicGraph's image.
                If iRet = QCDB.DB_RET_ERR Then
                    WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, QCDB.Message())

                    QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." + QCDB.Message())
                    MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." + QCDB.Message(), Nothing)

                    ' A failed read closes the form before the on-screen bitmap is assigned to
                    ' PicGraph.
                    Me.Close()
                    Return
                End If

                'グラフスペースを設定
                stSxLine = dGraphWidth / iColumnNum
                ' With a 620-pixel plot over 31 days, stSxLine is 20 pixels per day.
                stSxUnitLine = dUnitWidth / iColumnNum

                ' These are the single-analyzer positions. With two or more analyzers they are
                ' replaced by the cell's positions below.
                dWidthW = intStartSy
                dGraphFH = intStartSx
                dGraphH = intStartSx + dGraphHeight
                dGraphDW = intStartSy + dGraphWidth

                If iMaxSerialNo >= 2 Then
                    ' Row and column of this analyzer's cell. Index 4 with three per row gives row
                    ' 1, column 1. Each cell to the left adds a full plot width plus both side
                    ' margins.
                    iGetMarkW = Math.Floor(iSerialcnt_display / iImageCnt)
                    ' Column index within the row, 0 to iImageCnt-1.
                    iOffSet = iSerialcnt_display Mod iImageCnt

                    dWidthW = (dWidthW * (iOffSet + 1)) + (dGraphWidth * iOffSet) + (intEndSx * iOffSet)
                    dGraphFH = (dGraphFH * (iGetMarkW + 1)) + (intEndSy * iGetMarkW) + (dGraphHeight * iGetMarkW)
                    dGraphH = (dGraphFH + dGraphHeight)
                    dGraphDW = (dWidthW + dGraphWidth)

                End If

                ' The plot frame is drawn without anti-aliasing. The last analyzer pass may have
                ' left AntiAlias on.
                g.SmoothingMode = Drawing2D.SmoothingMode.Default

                'グラフの枠
                g.DrawLine(PenGraphGuide, dWidthW, dGraphFH, dGraphDW, dGraphFH)
                g.DrawLine(PenGraphGuide, dWidthW, dGraphFH, dWidthW, dGraphH)
                g.DrawLine(PenGraphGuide, dGraphDW, dGraphFH, dGraphDW, dGraphH)
                g.DrawLine(PenGraphGuide, dWidthW, dGraphH, dGraphDW, dGraphH)

                ' 個別画像のグラフの枠
                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default
                ' Frame of the plot inside the saved image, at the image's fixed margins.
                gWidthPanel.DrawLine(PenGraphGuide, dW, dGH, dD, dGH)
                gWidthPanel.DrawLine(PenGraphGuide, dW, dGH, dW, dGD)
                gWidthPanel.DrawLine(PenGraphGuide, dD, dGH, dD, dGD)
                gWidthPanel.DrawLine(PenGraphGuide, dW, dGD, dD, dGD)

                ' グラフの背景
                PenFillQC.Width = dGraphWidth
                ' Centred vertically through the plot, so a pen of plot width covers it edge to
                ' edge.
                g.DrawLine(PenFillQC, dWidthW + dGraphWidth / 2, dGraphFH, dWidthW + dGraphWidth / 2, dGraphH)
                gWidthPanel.DrawLine(PenFillQC, dW + dUnitWidth / 2, dGH, dW + dUnitWidth / 2, dGD)

                ' グラフ枠の座標
                _sGraphPosList(iSerialcnt_display, 0) = dWidthW - intStartSy
                ' Stores the whole cell, adding the margins back to the plot edges, for use by the
                ' form after drawing.
                _sGraphPosList(iSerialcnt_display, 1) = dGraphFH - intStartSx
                _sGraphPosList(iSerialcnt_display, 2) = dGraphDW + intEndSx
                _sGraphPosList(iSerialcnt_display, 3) = dGraphH + intEndSy

                '最大値の取得
                iRet = db.GetMaxValue(_arySerialNo(iSerialcnt_display), _startDate, _endDate, dMaxValue)
                ' dMaxValue is filled by GetMaxValue for the same analyzer and date range as the
                ' data read above.
                If iRet = QCDB.DB_RET_ERR Then
                    WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, QCDB.Message())

                    QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control maximum data." + QCDB.Message())
                    MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control maximum data." + QCDB.Message(), Nothing)

                    Me.Close()
                    Return
                End If

                '値よりY軸数字のリフレッシュ
                If dMaxValue > 0 Then
                    ' Reached only for a positive maximum. Otherwise dAxisMax and dScaleValue keep
                    ' what they held: the base values for the first analyzer, or the values the
                    ' previous analyzer set.
                    If _UnitFlg <> "1" Then
                        ' Converted so it compares in the same unit as dBaseMax.
                        dMaxValue = MathCalc.GetTransValuemmol(dMaxValue)
                    End If

                    ' 上限がキリのいい数になる様調整
                    dAxisMax = Math.Ceiling(dMaxValue / dBaseMax) * dBaseMax
                    ' A maximum of 420 mg/dL gives Ceiling(420/300) = 2, so the axis above becomes
                    ' 600 and the step below 100, labelled 600 to 0. A maximum of 250 keeps 300
                    ' and 50.
                    dAxisMin = dBaseMin
                    ' 目盛線の間隔
                    dScaleValue = Math.Ceiling(dMaxValue / dBaseMax) * dBaseScale

                End If

                '目盛線を設定
                PenGraphScale.DashStyle = Drawing2D.DashStyle.Dash
                ' Both grid pens are dashed before the day loop and keep that style for the Y-axis
                ' gridlines.
                PenMeasDay.DashStyle = Drawing2D.DashStyle.Dash

                ' One pass per day column, from stDate to endDate inclusive. Each pass draws that
                ' day's label and vertical lines on both surfaces.
                For iDayIdx = 0 To iColumnNum - 1

                    'x軸の数字（日付)
                    stYMD = DateAdd(DateInterval.Day, iDayIdx, stDate)
                    ' stYMDText is used only to measure the label width. The drawn labels are
                    ' formatted again from stYMD.
                    stYMDText = stYMD.ToString("M/d")

                    ' The width is measured once per day and reused by every branch below to
                    ' centre or offset the label.
                    stringSize = g.MeasureString(stYMDText, MeasDayFont, CInt(dGraphWidth), sf)
                    ' Centres the label in its day column. The result is negative when the label
                    ' is wider than the column.
                    MeasDayPos = (stSxLine - stringSize.Width) / 2
                    ' MeasDayPos2 is also computed from the on-screen column width stSxLine, so
                    ' image labels use the same offset as the screen.
                    MeasDayPos2 = (stSxLine - stringSize.Width) / 2

                    ' With Sunday as the first day, 1 is Sunday and 7 is Saturday.
                    iStartDay = Weekday(stYMD, FirstDayOfWeek.Sunday)
                    ' The day-of-week text is fetched here, but the branches below only use
                    ' iStartDay for colour.
                    stYYOBITitleText = QCCommon.GetYoubiString(stYMD)

                    ' Day of the month, taken from the "M/d" text.
                    iDay = stYMD.ToString("M/d").Split("/"c)(1)
                    ' Two days or fewer: every date is labelled, with its own colour for Sunday
                    ' and Saturday. Seven dashed sublines split each day into eighths of 3 hours
                    ' each.
                    If iColumnNum <= 2 Then
                        ' Sunday labels are red and Saturday labels blue. Other days are black.
                        If iStartDay = 1 Then
                            '日
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, SundayColor, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, SundayColor, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        ElseIf iStartDay = 7 Then
                            '土
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, SaturdayColor, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, SaturdayColor, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        Else
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        End If

                        ' The first day's left edge is the frame itself, so no divider is drawn
                        ' there.
                        If iDayIdx > 0 Then
                            ' The line starts one pixel below the frame top so the solid frame
                            ' stays unbroken.
                            g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH)
                            gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD)
                        End If

                        ' ix 1 to 7 places lines at eighths of the day column. With a 300-pixel
                        ' column they fall every 37.5 pixels.
                        For ix = 1 To 7
                            g.DrawLine(PenMeasDay, (stSxLine * iDayIdx) + dWidthW + (stSxLine / 8 * ix), dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW + (stSxLine / 8 * ix), dGraphH)
                            gWidthPanel.DrawLine(PenMeasDay, (stSxUnitLine * iDayIdx) + dW + (stSxUnitLine / 8 * ix), dGH + 1, (stSxUnitLine * iDayIdx) + dW + (stSxUnitLine / 8 * ix), dGD)
                        Next ix

                    ElseIf iColumnNum <= 19 Then

                        ' From 3 to 19 days, every date is labelled in the centre of its column
                        ' with weekend colours, with dashed dividers but no sub-lines.
                        If iStartDay = 1 Then
                            '日
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, SundayColor, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, SundayColor, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        ElseIf iStartDay = 7 Then
                            '土
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, SaturdayColor, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, SaturdayColor, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        Else
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, dWidthW + stSxLine * iDayIdx + MeasDayPos, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, dW + stSxUnitLine * iDayIdx + MeasDayPos2, dGD + iSpaceV)

                        End If

                        ' Each new day's left boundary gets a dashed divider. The first day's
                        ' boundary is the frame.
                        If iDayIdx > 0 Then
                            g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH)
                            gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD)
                        End If

                    ElseIf iColumnNum <= 31 Then

                        ' Up to 31 days: labels fall on days 1, 6, 11, 16, 21 and 26 and are
                        ' centred on the day boundary. The 31st is excluded because 31 Mod 5 = 1.
                        ' Other days get only a light line.
                        If iDay <> 31 And iDay Mod 5 = 1 Then

                            ' Sparse labels are centred on the day boundary rather than in the
                            ' column.
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dWidthW + stSxLine * iDayIdx) - stringSize.Width / 2, dGraphH + iSpaceV)
                            ' Example: the 11th of a month starting the range on the 1st has
                            ' iDayIdx 10, so its label centre sits at dW + 10 × stSxUnitLine.
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dW + stSxUnitLine * iDayIdx) - stringSize.Width / 2, dGD + iSpaceV)

                            ' Divider lines in the sparse branches stop one pixel above the plot
                            ' bottom.
                            If iDayIdx > 0 Then
                                g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                                gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)
                            End If

                        ElseIf iDayIdx > 0 Then

                            ' Unlabelled days still get a light dashed boundary so each day stays
                            ' visible.
                            g.DrawLine(PenMeasDay, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                            gWidthPanel.DrawLine(PenMeasDay, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)

                        End If

                    ElseIf iColumnNum <= 62 Then

                        ' Up to 62 days: labels fall on days 1, 11 and 21. The 31st is excluded
                        ' because 31 Mod 10 = 1.
                        If iDay <> 31 And iDay Mod 10 = 1 Then

                            ' A 45-day range starting on the 1st labels the 1st, 11th and 21st of
                            ' each month, and its 31st is left plain.
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dWidthW + stSxLine * iDayIdx) - stringSize.Width / 2, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dW + stSxUnitLine * iDayIdx) - stringSize.Width / 2, dGD + iSpaceV)

                            If iDayIdx > 0 Then
                                g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                                gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)
                            End If

                        ElseIf iDayIdx > 0 Then

                            g.DrawLine(PenMeasDay, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                            gWidthPanel.DrawLine(PenMeasDay, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)

                        End If

                    ElseIf iColumnNum <= 93 Then

                        ' Up to 93 days: labels on the 1st and 16th only. Other days get no line.
                        If iDay = 1 Or iDay = 16 Then

                            ' Days other than the 1st and 16th get no line in this range.
                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dWidthW + stSxLine * iDayIdx) - stringSize.Width / 2, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dW + stSxUnitLine * iDayIdx) - stringSize.Width / 2, dGD + iSpaceV)

                            If iDayIdx > 0 Then
                                g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                                gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)
                            End If

                        End If

                    Else

                        '数字が見難い処理
                        fMarkerSize = 8.0F
                        ' Beyond 93 days, markers shrink to 8 for one analyzer and 6 for two or
                        ' more. Because this is set inside the loop, the smaller size stays for
                        ' every later analyzer in this call.
                        If iMaxSerialNo = 2 Then
                            fMarkerSize = 6.0F
                        ElseIf iMaxSerialNo >= 2 Then
                            fMarkerSize = 6.0F
                        End If
                        ' Only the first day of each month is labelled, with a divider line.
                        If iDay = 1 Then

                            g.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dWidthW + stSxLine * iDayIdx) - stringSize.Width / 2, dGraphH + iSpaceV)
                            gWidthPanel.DrawString(stYMD.ToString("M/d"), MeasDayFont, Brushes.Black, (dW + stSxUnitLine * iDayIdx) - stringSize.Width / 2, dGD + iSpaceV)

                            If iDayIdx > 0 Then
                                g.DrawLine(PenGraphScale, (stSxLine * iDayIdx) + dWidthW, dGraphFH + 1, (stSxLine * iDayIdx) + dWidthW, dGraphH - 1)
                                gWidthPanel.DrawLine(PenGraphScale, (stSxUnitLine * iDayIdx) + dW, dGH + 1, (stSxUnitLine * iDayIdx) + dW, dGD - 1)
                            End If

                        End If

                    End If
                Next iDayIdx

                'y軸設定
                PenGraphScale.DashStyle = Drawing2D.DashStyle.Dash

                'y軸の数字
                For iEY = 0 To iScaleCount
                    ' iScaleCount = 6 intervals gives seven labels, (6 - iEY) * step + min. With a
                    ' step of 50 they read 300, 250, ..., 0 from the top.
                    If iEY = 0 Then
                        ' The unit label sits above the plot's top-left corner, right-aligned to
                        ' the plot edge plus iScaleW.
                        If _UnitFlg = "1" Then
                            strScaleImage = "mg/dL"
                        Else
                            strScaleImage = "mmol/L"
                        End If
                        stringSize = g.MeasureString(strScaleImage, QCVFontUnit, CInt(dGraphWidth), sf)

                        '単位の表示
                        g.DrawString(strScaleImage, QCVFontUnit, Brushes.Black, dWidthW - stringSize.Width + iScaleW, dGraphFH - stringSize.Height)
                        gWidthPanel.DrawString(strScaleImage, QCVFontUnit, Brushes.Black, dW - stringSize.Width + iScaleW, dGH - stringSize.Height)

                        ' With the default step of 50 the top label is (6 - 0) × 50 + 0 = 300. It
                        ' is drawn with its top at the plot top, not centred on the line.
                        strScaleImage = CStr((iScaleCount - iEY) * dScaleValue + dAxisMin)
                        stringSize = g.MeasureString(strScaleImage, QCVFont, CInt(dGraphWidth), sf)

                        '1番上の数
                        g.DrawString(strScaleImage, QCVFont, Brushes.Black, dWidthW - stringSize.Width - iSpaceH, dGraphFH)
                        gWidthPanel.DrawString(strScaleImage, QCVFont, Brushes.Black, dW - stringSize.Width - iSpaceH, dGH)
                    ElseIf iEY = iScaleCount Then
                        ' The bottom label is raised by two thirds of its height so it stays above
                        ' the plot's bottom edge.
                        strScaleImage = CStr((iScaleCount - iEY) * dScaleValue + dAxisMin)
                        stringSize = g.MeasureString(strScaleImage, QCVFont, CInt(dGraphWidth), sf)

                        '1番下の数
                        g.DrawString(strScaleImage, QCVFont, Brushes.Black, dWidthW - stringSize.Width - iSpaceH, dGraphFH - stringSize.Height / 1.5 + iEY * (dGraphHeight / iScaleCount))
                        gWidthPanel.DrawString(strScaleImage, QCVFont, Brushes.Black, dW - stringSize.Width - iSpaceH, dGH - stringSize.Height / 1.5 + iEY * (dGraphHeight / iScaleCount))
                    Else
                        'その他の数
                        strScaleImage = CStr((iScaleCount - iEY) * dScaleValue + dAxisMin)
                        ' Middle labels are centred on their gridline by moving up half the text
                        ' height.
                        stringSize = g.MeasureString(strScaleImage, QCVFont, CInt(dGraphWidth), sf)
                        ' Gridlines are spaced evenly by dGraphHeight / 6 whatever the values.
                        ' With a 360-pixel plot, label iEY = 2 sits 120 pixels below the top.
                        g.DrawString(strScaleImage, QCVFont, Brushes.Black, dWidthW - stringSize.Width - iSpaceH, dGraphFH - stringSize.Height / 2 + iEY * (dGraphHeight / iScaleCount))
                        gWidthPanel.DrawString(strScaleImage, QCVFont, Brushes.Black, dW - stringSize.Width - iSpaceH, dGH - stringSize.Height / 2 + iEY * (dGraphHeight / iScaleCount))
                    End If

                    ' Only inner gridlines are drawn; the top and bottom coincide with the frame.
                    If Not (iEY = 0 Or iEY = iScaleCount) Then
                        ' Inner lines are inset by one pixel at both ends so they stop short of
                        ' the frame's side lines.
                        g.DrawLine(PenGraphScale, dWidthW + 1, dGraphFH + iEY * (dGraphHeight / iScaleCount), dGraphDW - 1, dGraphFH + iEY * (dGraphHeight / iScaleCount))
                        gWidthPanel.DrawLine(PenGraphScale, dW + 1, dGH + iEY * (dGraphHeight / iScaleCount), dD - 1, dGH + iEY * (dGraphHeight / iScaleCount))
                    End If

                Next iEY

                ' Data points and lines are drawn with anti-aliasing.
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                'Lowのデータ
                m_dvResult.Table = m_db.Tables(0)
                ' Type 1 is Low. Sorting by day then time keeps the connecting line in time order.
                m_dvResult.RowFilter = "REAGENT_TYPE = " & 1
                ' The same DataView is re-pointed at Tables(0) for each series. Only the RowFilter
                ' changes between passes.
                m_dvResult.Sort = "MEAS_DAY, MEAS_TIME"
                ' A series with no rows draws nothing and leaves its counters at 0, so the legend
                ' shows 0 for it.
                If m_dvResult.Count > 0 Then
                    For iY As Integer = 0 To m_dvResult.Count - 1
                        ' QCData is filled from the row by db.SetQCDataInfo. Its measured value,
                        ' limits, time, QCPass and MeasDayConv feed the steps below.
                        Dim QCData As New QCDB.QCDataInfo
                        db.SetQCDataInfo(m_dvResult(iY).Row, QCData)

                        '測定値
                        strScaleImage = QCData.MeasValue

                        '下限・上限
                        strLowKind = QCData.LowerLimit
                        ' A limit that CDbl cannot read fails only inside its own inner Try
                        ' further down. That leaves its tick undrawn while the point itself is
                        ' still plotted and counted.
                        strNormalKind = QCData.UpperLimit
                        'x軸の日付
                        stYMDText = QCData.MeasDay
                        'X軸の時間
                        stYMDTitleText = QCData.MeasTime

                        ' 判定
                        iZERoDiff = QCData.QCPass

                        ' Any failure converting the value, limits or date skips the whole row. A
                        ' skipped row is not counted and does not replace the stored previous
                        ' point.
                        Try
                            '旧からの単位の対応
                            If _UnitFlg <> "1" Then
                                ' In mmol/L mode each text becomes a one-decimal mmol/L string, so
                                ' 126 becomes "7.0". A non-numeric value becomes "", which fails
                                ' CDbl below and skips the row.
                                strScaleImage = MathCalc.GetTransValuemmolDisp(strScaleImage)
                                strLowKind = MathCalc.GetTransValuemmolDisp(strLowKind)
                                strNormalKind = MathCalc.GetTransValuemmolDisp(strNormalKind)
                            End If

                            ' Parsing MeasDayConv fails for an unreadable date and skips the row.
                            stYMD = Date.Parse(QCData.MeasDayConv)

                            ' Whole days between the range start and the measurement day select
                            ' the column.
                            stDayDiff = DateDiff(DateInterval.Day, stDate, stYMD)

                            '測定値の座標
                            ImageX = dWidthW + stSxLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxLine / 86400
                            ' X is the day's column plus the time of day as a fraction of 86400
                            ' seconds. A measurement at 12:00 sits halfway across its day column.
                            ' Days before stDate give a negative stDayDiff and fall left of the
                            ' plot.
                            ImageX2 = dW + stSxUnitLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxUnitLine / 86400

                            ' Maps 0..dAxisMax onto the bottom..top of the plot. With a height of
                            ' 400 and dAxisMax of 300, a value of 150 sits 200 px above the
                            ' bottom. Values above dAxisMax land above the frame.
                            ImageY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)
                            ' The image uses the same dGraphHeight, so only the top offset differs
                            ' from the screen Y.
                            ImageY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)

                            ' The segment is drawn before the marker so the marker covers its end.
                            If (DO_cnt > 0) Then
                                g.DrawLine(PenFillLow, ImagePrevX, ImagePrevY, ImageX, ImageY)
                                gWidthPanel.DrawLine(PenFillLow, ImagePrevX2, ImagePrevY2, ImageX2, ImageY2)
                            End If

                            ' Any nonzero QCPass gets a red marker, but only a value of 1 is added
                            ' to the NG counters below.
                            If iZERoDiff = 0 Then
                                ' The marker box starts Ceiling(size / 2) left of and above the
                                ' point. For size 9 it starts 5 pixels off, so the circle's centre
                                ' sits half a pixel up and left.
                                g.FillEllipse(LowColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(LowColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            Else
                                g.FillEllipse(ErrorColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(ErrorColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            End If

                            ' Limit ticks are drawn without anti-aliasing, then anti-aliasing is
                            ' restored for points and lines.
                            g.SmoothingMode = Drawing2D.SmoothingMode.Default
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default
                            ' A limit that cannot be converted to a number leaves its Y at -1. The
                            ' redraw of the previous point skips any stored tick whose Y is below
                            ' 0.
                            Try
                                '下限ラインの座標計算
                                LowPosX = ImageX - fMarkerSize / 2
                                ' The tick runs from half a marker left of the point for one
                                ' marker width. At x = 200 with fMarkerSize 10, it spans 195 to
                                ' 205.
                                LowPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)
                                LowPosX2 = ImageX2 - fMarkerSize / 2
                                LowPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)

                                g.DrawLine(PenGraph, LowPosX, LowPosY, LowPosX + fMarkerSize, LowPosY)
                                gWidthPanel.DrawLine(PenGraph, LowPosX2, LowPosY2, LowPosX2 + fMarkerSize, LowPosY2)

                            Catch ex4 As Exception
                                LowPosY = -1
                                LowPosY2 = -1
                            End Try

                            Try
                                '上限ラインの座標計算
                                NormalPosX = ImageX - fMarkerSize / 2
                                NormalPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)
                                NormalPosX2 = ImageX2 - fMarkerSize / 2
                                NormalPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)

                                g.DrawLine(PenGraph, NormalPosX, NormalPosY, NormalPosX + fMarkerSize, NormalPosY)
                                gWidthPanel.DrawLine(PenGraph, NormalPosX2, NormalPosY2, NormalPosX2 + fMarkerSize, NormalPosY2)

                            Catch ex5 As Exception
                                NormalPosY = -1
                                NormalPosY2 = -1
                            End Try

                            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            ' Redraws the previous point's marker and limit ticks over the segment
                            ' just drawn, so each connecting line passes under both of its end
                            ' markers rather than across the earlier one.
                            If (DO_cnt > 0) Then
                                '前のデータを上に再描画
                                If iPrevQCPass = 0 Then
                                    g.FillEllipse(LowColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(LowColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                Else
                                    g.FillEllipse(ErrorColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(ErrorColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                End If

                                g.SmoothingMode = Drawing2D.SmoothingMode.Default
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default

                                Try
                                    ' Only the screen Y is tested. The screen and image ticks are
                                    ' set in the same Try, so they succeed or fail together.
                                    If ImagePrevLowY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevLowX, ImagePrevLowY, ImagePrevLowX + fMarkerSize, ImagePrevLowY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevLowX2, ImagePrevLowY2, ImagePrevLowX2 + fMarkerSize, ImagePrevLowY2)
                                    End If
                                Catch ex6 As Exception
                                End Try
                                Try
                                    If ImagePrevNormalY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevNormalX, ImagePrevNormalY, ImagePrevNormalX + fMarkerSize, ImagePrevNormalY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevNormalX2, ImagePrevNormalY2, ImagePrevNormalX2 + fMarkerSize, ImagePrevNormalY2)
                                    End If
                                Catch ex7 As Exception
                                End Try

                                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            End If

                            '保留するデータを一つ前へ
                            iPrevQCPass = iZERoDiff
                            ' These values carry over into the next series and the next analyzer.
                            ' The series counters start from 0 there, so the first row of a series
                            ' never joins to them.
                            ImagePrevX = ImageX
                            ImagePrevY = ImageY
                            ImagePrevLowX = LowPosX
                            ImagePrevLowY = LowPosY
                            ImagePrevNormalX = NormalPosX
                            ImagePrevNormalY = NormalPosY
                            ImagePrevX2 = ImageX2
                            ImagePrevY2 = ImageY2
                            ImagePrevLowX2 = LowPosX2
                            ImagePrevLowY2 = LowPosY2
                            ImagePrevNormalX2 = NormalPosX2
                            ImagePrevNormalY2 = NormalPosY2

                            ' DO_cnt counts every drawn Low row. The legend shows DO_cnt -
                            ' DO_NG_cnt as passes. NG_cnt is the total over all three levels.
                            DO_cnt = DO_cnt + 1
                            ' A QCPass of 1 counts as NG. Other nonzero values are drawn red but
                            ' still counted as passes in the legend.
                            If iZERoDiff = 1 Then
                                DO_NG_cnt = DO_NG_cnt + 1
                                NG_cnt = NG_cnt + 1
                            End If

                        Catch ex As Exception
                        End Try

                    Next iY
                End If

                'Normalのデータ
                m_dvResult.Table = m_db.Tables(0)
                ' Type 2 is Normal. The steps match the Low block, with Normal colours and the DC
                ' counters.
                m_dvResult.RowFilter = "REAGENT_TYPE = " & 2
                ' Sorting again is needed because the earlier Sort is kept and the new filter only
                ' selects a different subset.
                m_dvResult.Sort = "MEAS_DAY, MEAS_TIME"
                If m_dvResult.Count > 0 Then

                    For iY As Integer = 0 To m_dvResult.Count - 1
                        Dim NormalData As New QCDB.QCDataInfo
                        db.SetQCDataInfo(m_dvResult(iY).Row, NormalData)

                        '測定値
                        strScaleImage = NormalData.MeasValue

                        '下限・上限
                        strLowKind = NormalData.LowerLimit
                        strNormalKind = NormalData.UpperLimit
                        'x軸の日付
                        stYMDText = NormalData.MeasDay
                        'X軸の時間
                        stYMDTitleText = NormalData.MeasTime

                        ' 判定
                        iZERoDiff = NormalData.QCPass

                        Try
                            '旧からの単位の対応
                            If _UnitFlg <> "1" Then
                                strScaleImage = MathCalc.GetTransValuemmolDisp(strScaleImage)
                                strLowKind = MathCalc.GetTransValuemmolDisp(strLowKind)
                                strNormalKind = MathCalc.GetTransValuemmolDisp(strNormalKind)
                            End If

                            stYMD = Date.Parse(NormalData.MeasDayConv)

                            stDayDiff = DateDiff(DateInterval.Day, stDate, stYMD)

                            '測定値の座標
                            ImageX = dWidthW + stSxLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxLine / 86400
                            ImageX2 = dW + stSxUnitLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxUnitLine / 86400

                            ImageY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)
                            ImageY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)

                            ' DC_cnt starts at 0, so the first Normal point is not joined to the
                            ' last Low point still held in ImagePrevX and ImagePrevY.
                            If (DC_cnt > 0) Then
                                g.DrawLine(PenFillNormal, ImagePrevX, ImagePrevY, ImageX, ImageY)
                                gWidthPanel.DrawLine(PenFillNormal, ImagePrevX2, ImagePrevY2, ImageX2, ImageY2)
                            End If

                            If iZERoDiff = 0 Then
                                g.FillEllipse(NormalColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(NormalColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            Else
                                g.FillEllipse(ErrorColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(ErrorColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            End If

                            g.SmoothingMode = Drawing2D.SmoothingMode.Default
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default
                            Try
                                '下限ラインの座標計算
                                LowPosX = ImageX - fMarkerSize / 2
                                LowPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)
                                LowPosX2 = ImageX2 - fMarkerSize / 2
                                LowPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)

                                g.DrawLine(PenGraph, LowPosX, LowPosY, LowPosX + fMarkerSize, LowPosY)
                                gWidthPanel.DrawLine(PenGraph, LowPosX2, LowPosY2, LowPosX2 + fMarkerSize, LowPosY2)

                            Catch ex8 As Exception
                                LowPosY = -1
                                LowPosY2 = -1
                            End Try

                            Try
                                '上限ラインの座標計算
                                NormalPosX = ImageX - fMarkerSize / 2
                                NormalPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)
                                NormalPosX2 = ImageX2 - fMarkerSize / 2
                                NormalPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)

                                g.DrawLine(PenGraph, NormalPosX, NormalPosY, NormalPosX + fMarkerSize, NormalPosY)
                                gWidthPanel.DrawLine(PenGraph, NormalPosX2, NormalPosY2, NormalPosX2 + fMarkerSize, NormalPosY2)

                            Catch ex9 As Exception
                                NormalPosY = -1
                                NormalPosY2 = -1
                            End Try

                            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            ' The previous Normal marker is redrawn in Normal colour or red from
                            ' iPrevQCPass. That value was last set by an earlier Normal row once
                            ' DC_cnt is above 0.
                            If (DC_cnt > 0) Then
                                '前のデータを上に再描画
                                If iPrevQCPass = 0 Then
                                    g.FillEllipse(NormalColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(NormalColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                Else
                                    g.FillEllipse(ErrorColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(ErrorColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                End If

                                g.SmoothingMode = Drawing2D.SmoothingMode.Default
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default

                                Try
                                    If ImagePrevLowY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevLowX, ImagePrevLowY, ImagePrevLowX + fMarkerSize, ImagePrevLowY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevLowX2, ImagePrevLowY2, ImagePrevLowX2 + fMarkerSize, ImagePrevLowY2)
                                    End If
                                Catch ex10 As Exception
                                End Try
                                Try
                                    If ImagePrevNormalY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevNormalX, ImagePrevNormalY, ImagePrevNormalX + fMarkerSize, ImagePrevNormalY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevNormalX2, ImagePrevNormalY2, ImagePrevNormalX2 + fMarkerSize, ImagePrevNormalY2)
                                    End If
                                Catch ex11 As Exception
                                End Try

                                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            End If

                            '保留するデータを一つ前へ
                            iPrevQCPass = iZERoDiff
                            ImagePrevX = ImageX
                            ImagePrevY = ImageY
                            ImagePrevLowX = LowPosX
                            ImagePrevLowY = LowPosY
                            ImagePrevNormalX = NormalPosX
                            ImagePrevNormalY = NormalPosY
                            ImagePrevX2 = ImageX2
                            ImagePrevY2 = ImageY2
                            ImagePrevLowX2 = LowPosX2
                            ImagePrevLowY2 = LowPosY2
                            ImagePrevNormalX2 = NormalPosX2
                            ImagePrevNormalY2 = NormalPosY2

                            DC_cnt = DC_cnt + 1
                            If iZERoDiff = 1 Then
                                DC_NG_cnt = DC_NG_cnt + 1
                                NG_cnt = NG_cnt + 1
                            End If

                        Catch ex As Exception
                        End Try

                    Next iY
                End If

                'Highのデータ
                m_dvResult.Table = m_db.Tables(0)
                ' Type 3 is High. The steps match the Low block, with High colours and the UP
                ' counters.
                m_dvResult.RowFilter = "REAGENT_TYPE = " & 3
                ' High rows use type 3. Like the other series, they are drawn in day and time
                ' order.
                m_dvResult.Sort = "MEAS_DAY, MEAS_TIME"
                If m_dvResult.Count > 0 Then
                    For iY As Integer = 0 To m_dvResult.Count - 1
                        Dim ReagentData As New QCDB.QCDataInfo
                        db.SetQCDataInfo(m_dvResult(iY).Row, ReagentData)

                        '測定値
                        strScaleImage = ReagentData.MeasValue

                        '下限・上限
                        strLowKind = ReagentData.LowerLimit
                        strNormalKind = ReagentData.UpperLimit
                        'x軸の日付
                        stYMDText = ReagentData.MeasDay
                        'X軸の時間
                        stYMDTitleText = ReagentData.MeasTime

                        ' 判定
                        iZERoDiff = ReagentData.QCPass

                        Try
                            '旧からの単位の対応
                            If _UnitFlg <> "1" Then
                                strScaleImage = MathCalc.GetTransValuemmolDisp(strScaleImage)
                                strLowKind = MathCalc.GetTransValuemmolDisp(strLowKind)
                                strNormalKind = MathCalc.GetTransValuemmolDisp(strNormalKind)
                            End If

                            stYMD = Date.Parse(ReagentData.MeasDayConv)

                            stDayDiff = DateDiff(DateInterval.Day, stDate, stYMD)

                            '測定値の座標
                            ImageX = dWidthW + stSxLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxLine / 86400
                            ImageX2 = dW + stSxUnitLine * stDayDiff + QCCommon.GetSecond(stYMDTitleText) * stSxUnitLine / 86400

                            ImageY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)
                            ImageY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strScaleImage) / dAxisMax)

                            ' UP_cnt gates the connecting line, so High points join only to
                            ' earlier High points of this analyzer.
                            If (UP_cnt > 0) Then
                                g.DrawLine(PenFillHigh, ImagePrevX, ImagePrevY, ImageX, ImageY)
                                gWidthPanel.DrawLine(PenFillHigh, ImagePrevX2, ImagePrevY2, ImageX2, ImageY2)
                            End If

                            If iZERoDiff = 0 Then
                                g.FillEllipse(HighColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(HighColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            Else
                                g.FillEllipse(ErrorColor, CSng(ImageX - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                gWidthPanel.FillEllipse(ErrorColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImageY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                            End If

                            g.SmoothingMode = Drawing2D.SmoothingMode.Default
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default
                            Try
                                '下限ラインの座標計算
                                LowPosX = ImageX - fMarkerSize / 2
                                LowPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)
                                LowPosX2 = ImageX2 - fMarkerSize / 2
                                LowPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strLowKind) / dAxisMax)

                                g.DrawLine(PenGraph, LowPosX, LowPosY, LowPosX + fMarkerSize, LowPosY)
                                gWidthPanel.DrawLine(PenGraph, LowPosX2, LowPosY2, LowPosX2 + fMarkerSize, LowPosY2)

                            Catch ex12 As Exception
                                LowPosY = -1
                                LowPosY2 = -1
                            End Try

                            Try
                                '上限ラインの座標計算
                                NormalPosX = ImageX - fMarkerSize / 2
                                NormalPosY = dGraphFH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)
                                NormalPosX2 = ImageX2 - fMarkerSize / 2
                                NormalPosY2 = dGH + dGraphHeight - CSng(dGraphHeight * CDbl(strNormalKind) / dAxisMax)

                                g.DrawLine(PenGraph, NormalPosX, NormalPosY, NormalPosX + fMarkerSize, NormalPosY)
                                gWidthPanel.DrawLine(PenGraph, NormalPosX2, NormalPosY2, NormalPosX2 + fMarkerSize, NormalPosY2)

                            Catch ex13 As Exception
                                NormalPosY = -1
                                NormalPosY2 = -1
                            End Try

                            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            If (UP_cnt > 0) Then
                                '前のデータを上に再描画
                                If iPrevQCPass = 0 Then
                                    g.FillEllipse(HighColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(HighColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                Else
                                    g.FillEllipse(ErrorColor, CSng(ImagePrevX - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                    gWidthPanel.FillEllipse(ErrorColor, CSng(ImagePrevX2 - Math.Ceiling(fMarkerSize / 2)), CSng(ImagePrevY2 - Math.Ceiling(fMarkerSize / 2)), fMarkerSize, fMarkerSize)
                                End If

                                g.SmoothingMode = Drawing2D.SmoothingMode.Default
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.Default

                                Try
                                    If ImagePrevLowY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevLowX, ImagePrevLowY, ImagePrevLowX + fMarkerSize, ImagePrevLowY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevLowX2, ImagePrevLowY2, ImagePrevLowX2 + fMarkerSize, ImagePrevLowY2)
                                    End If
                                Catch ex14 As Exception
                                End Try
                                Try
                                    If ImagePrevNormalY >= 0 Then
                                        g.DrawLine(PenGraph, ImagePrevNormalX, ImagePrevNormalY, ImagePrevNormalX + fMarkerSize, ImagePrevNormalY)
                                        gWidthPanel.DrawLine(PenGraph, ImagePrevNormalX2, ImagePrevNormalY2, ImagePrevNormalX2 + fMarkerSize, ImagePrevNormalY2)
                                    End If
                                Catch ex15 As Exception
                                End Try

                                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                                gWidthPanel.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                            End If

                            '保留するデータを一つ前へ
                            iPrevQCPass = iZERoDiff
                            ImagePrevX = ImageX
                            ImagePrevY = ImageY
                            ImagePrevLowX = LowPosX
                            ImagePrevLowY = LowPosY
                            ImagePrevNormalX = NormalPosX
                            ImagePrevNormalY = NormalPosY
                            ImagePrevX2 = ImageX2
                            ImagePrevY2 = ImageY2
                            ImagePrevLowX2 = LowPosX2
                            ImagePrevLowY2 = LowPosY2
                            ImagePrevNormalX2 = NormalPosX2
                            ImagePrevNormalY2 = NormalPosY2

                            UP_cnt = UP_cnt + 1
                            If iZERoDiff = 1 Then
                                UP_NG_cnt = UP_NG_cnt + 1
                                NG_cnt = NG_cnt + 1
                            End If

                        Catch ex As Exception
                        End Try

                    Next iY

                End If

                '凡例の表示
                Dim DO_text As String = "Low"
                ' With one or two analyzers the legend uses full names. Three or more switch to
                ' single letters below.
                Dim DC_text As String = "Normal"
                Dim UP_text As String = "High"

                ' Short names keep the legend within the narrower three-column cells.
                If iMaxSerialNo > 2 Then
                    DO_text = "L"
                    DC_text = "N"
                    UP_text = "H"
                End If

                ' Legend markers and text sit above the plot's top edge.
                Dim iLegendMarkH As Integer = 18      '凡例マーカーの上位置
                Dim iRgntNameMarginH As Integer = 20  '凡例の文字の上位置
                Dim iMark2W As Integer = 2
                Dim iBetweenH As Integer = 20         '凡例の横間隔

                If iMaxSerialNo > 2 Then
                    ' Tighter legend spacing for the smaller three-column cells. iMark2W 4 moves
                    ' each marker left by a quarter of its size instead of half.
                    iLegendMarkH = 11
                    iRgntNameMarginH = 13
                    iBetweenH = 10
                    iMark2W = 4
                End If

                ' iLineNo counts the legend entries from the current one to the end: 4 for NG, 3
                ' for Low, 2 for Normal, 1 for High.
                Dim iLineNo As Integer = 4

                ' Measures the remaining entries joined with no spaces. This width is what
                ' positions the NG entry.
                stringSize = g.MeasureString("NG (" & CStr(NG_cnt) & ")" & DO_text & " (" & CStr(DO_cnt - DO_NG_cnt) & ")" & DC_text & " (" & CStr(DC_cnt - DC_NG_cnt) & ")" & UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, CInt(dGraphWidth), sf)
                ' Legend entries are right-aligned to the plot's right edge. Each entry's offset
                ' covers the measured width of it and all entries after it, plus one marker and
                ' one gap per entry. Its text starts one marker width to the right of its marker.
                ' With fMarkerSize 10 and a last entry 60 wide, the High marker goes at right-70 and
                ' its text at right-60.
                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ' The image legend uses the same measured widths, anchored to the image plot's
                ' right edge dD.
                ImageX2 = dD - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))

                ' iMark2W shifts the marker left by half of its size for one or two analyzers, and
                ' by a quarter for three or more.
                g.FillEllipse(ErrorColor, CSng(ImageX - Math.Ceiling(fMarkerSize / iMark2W)), dGraphFH - iLegendMarkH, fMarkerSize, fMarkerSize)
                gWidthPanel.FillEllipse(ErrorColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / iMark2W)), dGH - iLegendMarkH, fMarkerSize, fMarkerSize)

                ' The text offset drops one marker width compared with the marker, so each label
                ' starts one fMarkerSize to the right of its marker.
                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                g.DrawString("NG (" & CStr(NG_cnt) & ")", LegendFont, Brushes.Black, ImageX, dGraphFH - iRgntNameMarginH)
                gWidthPanel.DrawString("NG (" & CStr(NG_cnt) & ")", LegendFont, Brushes.Black, ImageX2, dGH - iRgntNameMarginH)

                ' The width is measured again from Low onwards, so the Low entry's position leaves
                ' room for itself and the entries after it.
                iLineNo = 3
                stringSize = g.MeasureString(DO_text & " (" & CStr(DO_cnt - DO_NG_cnt) & ")" & DC_text & " (" & CStr(DC_cnt - DC_NG_cnt) & ")" & UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, CInt(dGraphWidth), sf)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))

                g.FillEllipse(LowColor, CSng(ImageX - Math.Ceiling(fMarkerSize / iMark2W)), dGraphFH - iLegendMarkH, fMarkerSize, fMarkerSize)
                gWidthPanel.FillEllipse(LowColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / iMark2W)), dGH - iLegendMarkH, fMarkerSize, fMarkerSize)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                g.DrawString(DO_text & " (" & CStr(DO_cnt - DO_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX, dGraphFH - iRgntNameMarginH)
                gWidthPanel.DrawString(DO_text & " (" & CStr(DO_cnt - DO_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX2, dGH - iRgntNameMarginH)

                ' The Normal entry is placed from the combined width of the Normal and High texts.
                iLineNo = 2
                stringSize = g.MeasureString(DC_text & " (" & CStr(DC_cnt - DC_NG_cnt) & ")" & UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, CInt(dGraphWidth), sf)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))

                g.FillEllipse(NormalColor, CSng(ImageX - Math.Ceiling(fMarkerSize / iMark2W)), dGraphFH - iLegendMarkH, fMarkerSize, fMarkerSize)
                gWidthPanel.FillEllipse(NormalColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / iMark2W)), dGH - iLegendMarkH, fMarkerSize, fMarkerSize)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                g.DrawString(DC_text & " (" & CStr(DC_cnt - DC_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX, dGraphFH - iRgntNameMarginH)
                gWidthPanel.DrawString(DC_text & " (" & CStr(DC_cnt - DC_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX2, dGH - iRgntNameMarginH)

                ' The High entry is rightmost. Its offset is its own width plus one marker, so its
                ' label ends at the plot's right edge.
                iLineNo = 1
                stringSize = g.MeasureString(UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, CInt(dGraphWidth), sf)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * iLineNo + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                g.FillEllipse(HighColor, CSng(ImageX - Math.Ceiling(fMarkerSize / iMark2W)), dGraphFH - iLegendMarkH, fMarkerSize, fMarkerSize)
                gWidthPanel.FillEllipse(HighColor, CSng(ImageX2 - Math.Ceiling(fMarkerSize / iMark2W)), dGH - iLegendMarkH, fMarkerSize, fMarkerSize)

                ImageX = dGraphDW - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                ImageX2 = dD - (stringSize.Width + fMarkerSize * (iLineNo - 1) + iBetweenH * (iLineNo - 1) + fMarkerSize * (iLineNo - 1))
                g.DrawString(UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX, dGraphFH - iRgntNameMarginH)
                gWidthPanel.DrawString(UP_text & " (" & CStr(UP_cnt - UP_NG_cnt) & ")", LegendFont, Brushes.Black, ImageX2, dGH - iRgntNameMarginH)

                '機器名の表示
                Dim strMachineN As String = ""
                ' Inset of the analyzer name from the cell's top-left corner.
                Dim iMachineW As Integer = 10
                Dim strImageName As String

                ' The name is inset 10 pixels for one analyzer, 5 for two and 2 for three or more,
                ' from the cell's top-left corner.
                If iMaxSerialNo = 2 Then
                    iMachineW = 5
                ElseIf iMaxSerialNo > 2 Then
                    iMachineW = 2
                End If

                ' Empty list means the single-analyzer path. The name comes from TxtSerialNo text
                ' before "(", which must be present or Substring throws.
                If (_aryMachineInfo.Count = 0) Then
                    ' The whole TxtSerialNo text is drawn, including any count suffix.
                    g.DrawString(TxtSerialNo.Text, SerialNoFont, Brushes.Black, dWidthW - intStartSy + iMachineW, dGraphFH - intStartSx + iMachineW)
                    gWidthPanel.DrawString(TxtSerialNo.Text, SerialNoFont, Brushes.Black, dW - intStartSy + iMachineW, dGH - intStartSx + iMachineW)
                    strMachineN = Trim(TxtSerialNo.Text.Substring(0, TxtSerialNo.Text.IndexOf("(")))
                Else
                    ' The full list entry is drawn as the chart title. Only its part before "(" is
                    ' used in the file name.
                    g.DrawString(_aryMachineInfo(iSerialcnt_display), SerialNoFont, Brushes.Black, dWidthW - intStartSy + iMachineW, dGraphFH - intStartSx + iMachineW)
                    gWidthPanel.DrawString(_aryMachineInfo(iSerialcnt_display), SerialNoFont, Brushes.Black, dW - intStartSy + iMachineW, dGH - intStartSx + iMachineW)
                    ' File name part is the entry text before "(". Entries without "(" throw here.
                    strMachineN = Trim(CStr(_aryMachineInfo(iSerialcnt_display)).Substring(0, CStr(_aryMachineInfo(iSerialcnt_display)).IndexOf("(")))
                End If

                ' Files are numbered from 1 in display order; index 0 with name ABC gives
                ' "...1_ABC.png". A file of the same name is overwritten.
                strImageName = AppDomain.CurrentDomain.BaseDirectory & QCChartImage & CStr(iSerialcnt_display + 1) & "_" & strMachineN & ".png"

                ' グラフを出力
                bmWidthPanel.Save(strImageName, ImageFormat.Png)

                'Dispose
                bmWidthPanel.Dispose()
                ' Disposed each pass so the next analyzer gets a fresh bitmap. The Finally block
                ' also passes these variables to DisposeAll.
                gWidthPanel.Dispose()

            Next

            'Dispose
            g.Dispose()
            ' All drawing on g is finished and g is released before bm is handed to the picture
            ' box.
            ReplaceImage(PicGraph, bm)

        Catch ex As Exception
            ' Covers failures anywhere in the drawing, including date parsing, serial-number
            ' parsing and file saving.
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Graph drawing process error" + ex.Message)
            MSGB.ShowErrorMSGBox("Graph drawing process error" + ex.Message, Nothing)

            ' The form is closed on any drawing error. The Finally block still releases the pens,
            ' brushes, fonts and bitmaps.
            Me.Close()
        Finally
            ' Every resource is passed whether or not it was created. DisposeAll skips those still
            ' Nothing after an early exit.
            DisposeAll(PenGraphGuide, PenGraphScale, PenMeasDay, PenGraph, PenFillLow, PenFillNormal, PenFillHigh, PenFillQC, _
                       LowColor, NormalColor, HighColor, ErrorColor, SundayColor, SaturdayColor, _
                       QCVFont, QCVFontUnit, MeasDayFont, LegendFont, SerialNoFont, gWidthPanel, bmWidthPanel, g)
            ' bm is kept only once ReplaceImage has made it the box's image. After an early Return
            ' or an exception it is disposed here.
            If bm IsNot Nothing AndAlso bm IsNot PicGraph.Image Then
                bm.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Takes any number of items and skips Nothing, so one call can release everything a partly
    ''' finished draw created.
    ''' </summary>
    Private Shared Sub DisposeAll(ByVal ParamArray items() As IDisposable)
        For Each item As IDisposable In items
            ' Unassigned variables arrive as Nothing and are passed over.
            If item IsNot Nothing Then
                item.Dispose()
            End If
        Next
    End Sub

    ''' <summary>Shows a new image in the box and releases the one it replaces.</summary>
    Private Shared Sub ReplaceImage(ByVal box As PictureBox, ByVal newImage As Image)
        ' The old image is captured first. It is released only after the box holds the new one, so
        ' the box never refers to a disposed image.
        Dim oldImage As Image = box.Image
        box.Image = newImage
        ' When the box had no image before, oldImage is Nothing and DisposeAll does nothing.
        DisposeAll(oldImage)
    End Sub
End Class
