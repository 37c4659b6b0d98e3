' Renders quality-control charts either for the one given serial number or for every serial number
' that GetSerialNoList returns for _byotoID. Each chart is drawn twice: once into a composite
' bitmap laid out as a grid of up to three columns and shown in PicGraph, and once into a bitmap
' of its own that is saved as a PNG in the application's base directory. For each machine the code
' fetches that serial's rows for the form's date range, draws the day axis and the banded scale,
' plots reagent types 1, 2 and 3 as connected symbol series with limit ticks, and adds a count
' legend and a serial label. _aryMachineInfo and _arySerialNo are reset at the start of every
' call, and _graphNum and _sGraphPosList are set once the machine count is known; the composite
' replaces the PicGraph image only after the last machine is drawn. Errors are logged and shown in
' a message box; every error except a failed serial-list lookup also closes the form.
Option Strict Off
Imports System.IO
Imports QC.Common

Partial Public Class FrmQCGraph
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the whole picture from local state on each call: it resets the lists, deletes the
    ''' earlier chart images, works out the grid, then draws one machine per loop pass. Most drawing
    ''' calls come in pairs, one on pictureGraphics in composite grid coordinates and one on
    ''' picGraphics at fixed single-chart coordinates, so a visual change usually has to be made to
    ''' both calls to keep the screen and the saved PNG alike.
    ''' </summary>
    Private Sub UpdateGraphExp()
        ' Any exception that no inner Try catches lands in the handler at the end, which logs it,
        ' shows it and closes the form. Examples are a date that Date.Parse rejects, a machine
        ' entry without the separators the code cuts on, or a measured value that CDbl cannot
        ' convert.
        Try
            ' The same DataSet is passed to GetQCDataList for every machine, and all three reagent
            ' passes of that machine then read its Tables(0).
            Dim dsDataList As New DataSet
            ' One DataView is pointed at Tables(0) again and given a new RowFilter and Sort for
            ' each reagent type of each machine, so it only ever shows one type's rows at a time.
            Dim qcdv As New DataView
            ' qcd supplies the serial list, the data rows for each serial, and SetQCDataInfo,
            ' which copies one DataRow into a QCDB.QCDataInfo.
            Dim qcd As New QCDB

            'Start and end date
            Dim startDate As Date = Date.Parse(QCCommon.DateConvert(Me._startDate, True))
            ' Both bounds pass through QCCommon.DateConvert and then Date.Parse. startDate is day
            ' zero: every day column and every measurement's day offset is counted from it, and
            ' together with endDate it gives the inclusive day count nDays.
            Dim endDate As Date = Date.Parse(QCCommon.DateConvert(Me._endDate, True))

            'Number of data and errors
            Dim nLowAlarmNum As Integer = 0
            ' Per-machine counters, reset at the top of the machine loop. Each ...AlarmNum counts
            ' the rows of one reagent type that were plotted and also serves as the flag that a
            ' previous point exists. Each ...Total...AlertNum counts those rows whose QCPass is 1,
            ' and nTotalNGAlertNum sums all three. The legend prints NG and, for each type,
            ' plotted minus NG, so 10 Low rows with 2 NG show as "Low (8)".
            Dim nNormalAlarmNum As Integer = 0
            Dim nHighAlarmNum As Integer = 0
            Dim nTotalLowAlertNum As Integer = 0
            Dim nTotalNormalAlertNum As Integer = 0
            Dim nTotalHighAlertNum As Integer = 0
            Dim nTotalNGAlertNum As Integer = 0

            ' nMachineNum sets the layout: 1 gives one full-size chart, 2 gives two charts side by
            ' side, and more than 2 gives a three-column grid with smaller margins, fonts, symbols
            ' and abbreviated legend text.
            Dim nMachineNum As Integer = 0

            'Number of printed columns
            Dim nPrintNumJ As Integer = 1

            'Number of printed rows
            Dim nPrintNumI As Integer = 1

            ' k receives the return code of each QCDB call and is only ever compared with
            ' QCDB.DB_RET_ERR.
            Dim k As Integer

            'Hide graph effective
            PicGraphDisp.Visible = False

            'Show graph field
            PnlGraph.Visible = True

            'Disable scroll bar
            PnlGraph.AutoScroll = False

            'Initialize "Machine information data array list"
            Me._aryMachineInfo = New ArrayList

            'Initialize "Serial No list array list"
            Me._arySerialNo = New ArrayList

            'Delete a temporary file of QC chart 
            DeleteQCGraphImage()

            'When Specified the serial No
            If Me._serialNo.Length > 0 Then

                ' With a serial number given, one chart is drawn and _aryMachineInfo stays empty.
                ' That empty list is what later makes the chart label and the file-name serial
                ' come from TxtSerialNo.
                nMachineNum = 1

                'Add the serial No list
                Me._arySerialNo.Add(_serialNo2)

            Else

                'Get the serial No list in the same byoto ID
                k = qcd.GetSerialNoList(CStr(Me._byotoID), Me._aryMachineInfo)

                ' A failed lookup leaves before any layout or drawing and keeps the form open. By
                ' this point the graph panel is already shown, PicGraphDisp is hidden and the
                ' earlier chart images have been deleted.
                If k = QCDB.DB_RET_ERR Then
                    'Output the log of an error
                    LogLib.LogWriter.WriteActionLog(CommonConst.OP_ERROR_DB, _
                                                    CLASS_NAME, _
                                                    System.Diagnostics.EventLogEntryType.Error, _
                                                    QCDB.Message)
                    'Output the operation log
                    QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Error occurred when obtaining serial No list." & QCDB.Message)
                    'Error message
                    QC.Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining serial No list." & QCDB.Message, Nothing)
                    Exit Sub
                End If

                ' Each entry of _aryMachineInfo becomes one chart, in list order. The machine
                ' loop's n indexes both this list and _arySerialNo, so the two must keep the same
                ' length and order.
                nMachineNum = Me._aryMachineInfo.Count

                For i As Integer = 0 To Me._aryMachineInfo.Count - 1 Step 1
                    ' The serial number is the text before the first space of each entry, so an
                    ' entry such as "S01 (x)" gives "S01". An entry with no space makes IndexOf
                    ' return -1 and Substring throw, which ends the drawing through the outer
                    ' handler. The label code cuts each entry again at its first "(", so entries
                    ' need both a space and a "(".
                    Me._arySerialNo.Add(Me._aryMachineInfo(i).Substring(0, Me._aryMachineInfo(i).IndexOf(" ")))
                Next i

                If TxtSerialNo.Text.IndexOf("(") = -1 Then
                    ' Appends the machine count once, so a text "A" with 4 machines becomes "A
                    ' (4)". The "(" test stops repeated calls from adding a second count.
                    TxtSerialNo.Text = TxtSerialNo.Text & " (" & CStr(nMachineNum) & ")"
                End If

            End If

            'Set global variable for graph number.
            Me._graphNum = nMachineNum

            'Initialize array of position data in _sGraphPosList's graph.
            ReDim Me._sGraphPosList(nMachineNum - 1, 3)

            'Initialize printNumJ
            If nMachineNum = 2 Then
                ' Columns per grid row: 1 for one machine, 2 for two, 3 for three or more.
                nPrintNumJ = 2
            ElseIf nMachineNum > 2 Then
                nPrintNumJ = 3
            End If

            'When machine number is over 2
            If nMachineNum > 2 Then
                ' Row count is ceil(machines / 3). Example: 3 machines give 1 row, 4 to 6 give 2
                ' rows, and 7 machines give 3 rows.
                nPrintNumI = CInt(Math.Ceiling(nMachineNum / nPrintNumJ))
            End If

            ' With more than two machines each grid row is half the panel height, so two rows
            ' exactly fill the panel. Three or more rows, which means seven or more machines,
            ' overflow the panel and need the scroll bar.
            If nPrintNumI >= 3 Then
                'Enable scroll bar
                PnlGraph.AutoScroll = True
            End If


            ' sf is a default StringFormat used only for measuring. sizeVal is overwritten by
            ' every MeasureString, so each later use of sizeVal.Width or sizeVal.Height refers to
            ' the most recent measurement.
            Dim sf As New StringFormat
            Dim sizeVal As New SizeF


            ' Inclusive day count. A range from the 1st to the 7th gives a DateDiff of 6, plus 1,
            ' so 7 day columns; equal start and end dates give 1. nDays divides the plot width
            ' into day columns and also picks the axis labelling style in the day loop.
            Dim nDays As Integer = CInt(DateDiff(DateInterval.Day, startDate, endDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1)

            ' Single-chart spacing in pixels. nLeftMargin and nTopMargin come before each plot
            ' inside its grid cell, and nSpaceholdX and nSpaceholdY come after it, so a cell is
            ' margin plus plot plus gap in each direction.
            Dim nTopMargin As Single = 50
            Dim nLeftMargin As Single = 60
            Dim nSpaceholdX As Single = 20
            Dim nSpaceholdY As Single = 40

            'When machine number is over 1
            If nMachineNum >= 2 Then
                ' Shrinks the spacing by column count. With two columns the top stays 50/(2*0.5) =
                ' 50, the left margin becomes 60/1.4 ≈ 42.9 and the gaps ≈ 14.3 and ≈ 28.6. With
                ' three columns the top is 50/1.5 ≈ 33.3, the left margin 60/2.1 ≈ 28.6 and the
                ' gaps ≈ 9.5 and ≈ 19.0.
                nTopMargin = CSng(nTopMargin / (nPrintNumJ * 0.5))
                nLeftMargin = CSng(nLeftMargin / (nPrintNumJ * 0.7))
                nSpaceholdX = CSng(nSpaceholdX / (nPrintNumJ * 0.7))
                nSpaceholdY = CSng(nSpaceholdY / (nPrintNumJ * 0.7))
            End If

            Dim nLineNum As Integer = 6

            ' The single face used by all five fonts created below.
            Dim sFontName As String = "Meiryo"


            'Scale and offset of each control level (mg/dL)
            Dim nHighRangeMax As Double = 750
            Dim nHighRangeMin As Double = 0
            Dim nHighRangeStep As Double = 125
            Dim nHighOffsetY As Double = 300

            Dim nNormalRangeMax As Double = 240
            Dim nNormalRangeMin As Double = 0
            Dim nNormalRangeStep As Double = 40
            Dim nNormalOffsetY As Double = 0

            Dim nLowRangeMax As Double = 120
            Dim nLowRangeMin As Double = 0
            Dim nLowRangeStep As Double = 20
            Dim nLowOffsetY As Double = -25

            ' Any _UnitFlg other than "1" selects the mmol/L axis. The three maxima pass through
            ' MathCalc.GetTransValuemmol here. Each plotted value, limit and reference label
            ' passes through MathCalc.GetTransValuemmolDisp later, after its offset has been added
            ' in mg/dL.
            If Not _UnitFlg = "1" Then
                nHighRangeMax = MathCalc.GetTransValuemmol(750)
                nHighRangeMin = 0
                nHighRangeStep = MathCalc.GetTransValuemmol(125)

                nNormalRangeMax = MathCalc.GetTransValuemmol(240)
                nNormalRangeMin = 0
                nNormalRangeStep = MathCalc.GetTransValuemmol(40)

                nLowRangeMax = MathCalc.GetTransValuemmol(120)
                nLowRangeMin = 0
                nLowRangeStep = MathCalc.GetTransValuemmol(20)
            End If

            'Symbol size
            Dim nSymbolSize As Single = 10
            ' Symbol diameter: 10 for one chart, 9 for two, and 8 for more (the ElseIf only ever
            ' sees counts above 2). Ranges over 93 days lower it again inside the day loop, before
            ' any point of that machine is plotted.
            If nMachineNum = 2 Then
                nSymbolSize = 9
            ElseIf nMachineNum >= 2 Then
                nSymbolSize = 8
            End If



            'Set PictureBox size
            PicGraph.Width = PnlGraph.Width
            ' PicGraph starts at the panel's size. For more than two machines its height becomes
            ' half the panel per grid row, so a 600-pixel panel with 3 rows gives a 900-pixel
            ' picture for AutoScroll to scroll through.
            PicGraph.Height = PnlGraph.Height
            Dim nPicWidth As Integer = PicGraph.Width
            ' nPicWidth2 keeps the full panel width, while nPicWidth is reduced by the vertical
            ' scroll bar's width when scrolling is on. The composite graphs use the narrower width
            ' and the saved PNGs the full one, so their day columns can differ slightly.
            Dim nPicWidth2 As Integer = PicGraph.Width
            Dim nPicHeight As Integer = PicGraph.Height


            'Conflict when outputting a vertical scroll bar
            If nMachineNum >= 2 AndAlso PnlGraph.AutoScroll = True Then
                'Change the width
                PicGraph.Width = PicGraph.Width - SystemInformation.VerticalScrollBarWidth
                'Hold the width value
                nPicWidth = PicGraph.Width
            End If

            'Change height depending on the number of machines
            If nMachineNum = 2 Then
                'Change the height
                PicGraph.Height = PnlGraph.Height
                'Hold the height value
                nPicHeight = PicGraph.Height
            ElseIf nMachineNum > 2 Then
                'Change the height
                PicGraph.Height = CInt((PnlGraph.Height / 2) * nPrintNumI)
                'Hold the height value
                nPicHeight = PicGraph.Height
            End If


            'Horizontal size of graph(1 graph)
            Dim nGraphWidth As Single = CSng((nPicWidth / nPrintNumJ) - (nLeftMargin + nSpaceholdX))
            ' Width of one plot: the picture width divided among the columns, less that column's
            ' margin and gap. A 900-pixel picture with 3 columns, margin 28.6 and gap 9.5 gives
            ' 300 - 38.1 ≈ 261.9. nGraphWidth2 applies the same formula to the full width, for the
            ' PNG.
            Dim nGraphWidth2 As Single = CSng((nPicWidth2 / nPrintNumJ) - (nLeftMargin + nSpaceholdX))

            'Vertical size of graph(1 graph)
            Dim nGraphHeight As Single = CSng((nPicHeight / nPrintNumI) - (nTopMargin + nSpaceholdY))
            'If machine number is 2
            If nMachineNum = 2 Then
                ' Two machines share a single row, so the plot height is the whole picture height
                ' less the top margin and the gap. In general the formula makes each row cell
                ' exactly nPicHeight / nPrintNumI tall.
                nGraphHeight = CSng(nPicHeight - (nTopMargin + nSpaceholdY))
            End If


            '*************************************************************
            '*** Font sizes and text positions ***
            '*************************************************************
            Dim nFontSize As Integer = 9
            ' Text sizes and offsets. More than two machines get 8- and 7-point fonts and tighter
            ' day-label gaps. nLimitValueInfoX moves the unit text right by 10 pixels for two
            ' machines and by 15 for more.
            Dim nSmallFontSize As Integer = 8
            Dim nDayTextSpaceHoldY As Integer = 5
            Dim nLimitValueInfoX As Integer = 0
            Dim nDayTextSpaceHoldX As Integer = 5
            If nMachineNum = 2 Then
                nLimitValueInfoX = 10
            End If
            If nMachineNum > 2 Then
                nFontSize = 8
                nSmallFontSize = 7
                nDayTextSpaceHoldY = 2
                nLimitValueInfoX = 15
                nDayTextSpaceHoldX = 2
            End If


            '*************************************************************
            '*** Initialization of pen ***
            '*************************************************************

            'Pen
            Dim penBlack As New Pen(Color.Black) 'Black pen
            ' Dashed grid pens. penBaseLineProduct marks day boundaries that carry a date label,
            ' and also the reference lines. penBaseLineDate marks unlabelled day boundaries and
            ' the eighth-of-a-day lines.
            Dim penBaseLineProduct As New Pen(ColorTranslator.FromHtml("#999999"))
            Dim penBaseLineDate As New Pen(ColorTranslator.FromHtml("#D9D9D9"))
            Dim penHorizontalLine As New Pen(ColorTranslator.FromHtml("#000000")) 'Pen of dark horizontal line
            Dim penLimit As New Pen(Color.Black)
            Dim penLow As New Pen(Color.Orange)
            Dim penNormal As New Pen(Color.MediumPurple)
            Dim penHigh As New Pen(Color.CornflowerBlue)
            ' penSeparate is drawn with alpha 64. Its width is later set to the whole plot width
            ' and it is drawn as one vertical line through the plot's centre, so it lays a
            ' translucent wash over the entire plot area instead of a thin line.
            Dim penSeparate As New Pen(Color.FromArgb(64, ColorTranslator.FromHtml("#E4E4E4")))

            'Brush
            Dim sbBrushLow As New SolidBrush(Color.Orange)
            Dim sbBrushNormal As New SolidBrush(Color.MediumPurple)
            Dim sbBrushHigh As New SolidBrush(Color.CornflowerBlue)
            ' The red brush fills every point whose QCPass is not 0 and the NG legend dot. The
            ' Sunday and Saturday brushes colour date labels only when the range is 19 days or
            ' fewer.
            Dim sbBrushAlarm As New SolidBrush(Color.Red)
            Dim sbBrushSunday As New SolidBrush(ColorTranslator.FromHtml("#FF3300"))
            Dim sbBrushSaturday As New SolidBrush(ColorTranslator.FromHtml("#0066FF"))

            'Font
            Dim fontTotalScale As New Font(sFontName, CSng(nFontSize))
            Dim fontLimitScale As New Font(sFontName, CSng(nSmallFontSize))
            Dim fontUnit As New Font(sFontName, CSng(nFontSize))
            Dim fontKikiNo As New Font(sFontName, CSng(nSmallFontSize))
            Dim fontMaxMin As New Font(sFontName, CSng(nFontSize))

            ' The composite bitmap is created only after PicGraph's final size is known, so it
            ' covers the whole scrollable grid. It is handed to ReplaceImage only after every
            ' machine is drawn.
            Dim picBoxBitmap As New Bitmap(PicGraph.Width, PicGraph.Height)
            Dim pictureGraphics As Graphics = Graphics.FromImage(picBoxBitmap)
            pictureGraphics.Clear(Color.White)
            pictureGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default


            '*************************************************************
            '*** Rectangle drawing ***
            '*************************************************************

            'Rectangle of whole graph
            pictureGraphics.DrawLine(penBlack, 0, 0, PicGraph.Width, 0)
            pictureGraphics.DrawLine(penBlack, 0, 0, 0, PicGraph.Height)
            ' The right and bottom border lines use Width - 1 and Height - 1, because pixel column
            ' Width and pixel row Height lie outside the bitmap.
            pictureGraphics.DrawLine(penBlack, PicGraph.Width - 1, 0, PicGraph.Width - 1, PicGraph.Height)
            pictureGraphics.DrawLine(penBlack, 0, PicGraph.Height - 1, PicGraph.Width - 1, PicGraph.Height - 1)

            'Vertical breaking line for department
            If nMachineNum = 2 Then
                ' Two machines need only one divider, at half the picture width.
                pictureGraphics.DrawLine(penBlack, CSng(PicGraph.Width / nPrintNumJ), 0, CSng(PicGraph.Width / nPrintNumJ), CSng(PicGraph.Height))
            ElseIf nMachineNum > 2 Then

                For j As Integer = 1 To nPrintNumJ - 1 Step 1
                    ' Column dividers at each multiple of Width / 3, for example at 300 and 600 in
                    ' a 900-pixel picture.
                    pictureGraphics.DrawLine(penBlack, CSng(PicGraph.Width / nPrintNumJ) * j, 0, CSng(PicGraph.Width / nPrintNumJ) * j, CSng(PicGraph.Height))
                Next j

                'Horizontal breaking line for department
                For i As Integer = 1 To nPrintNumI - 1 Step 1
                    ' nGraphHeight + nTopMargin + nSpaceholdY equals nPicHeight / nPrintNumI, so
                    ' these row dividers fall exactly on each multiple of the row height.
                    pictureGraphics.DrawLine(penBlack, 0, (nGraphHeight + nTopMargin + nSpaceholdY) * i, CSng(PicGraph.Width), (nGraphHeight + nTopMargin + nSpaceholdY) * i)
                Next i

            End If


            '*************************************************************
            '*** Loop start ***
            '*************************************************************

            'Position of graph in the image of each machine
            Dim fLeftTop_ForPic_XPosition As Single = nLeftMargin
            ' The per-machine PNG always puts its plot at one fixed spot, one margin in from its
            ' top-left corner, whichever grid cell that machine takes in the composite.
            ' fRightTop_ForPic_YPosition holds the plot's bottom edge, nTopMargin + nGraphHeight,
            ' and fRightTop_ForPic_XPosition holds its right edge, based on the full-width
            ' nGraphWidth2.
            Dim fLeftTop_ForPic_YPosition As Single = nTopMargin
            Dim fRightTop_ForPic_YPosition As Single = nTopMargin + nGraphHeight
            Dim fRightTop_ForPic_XPosition As Single = nLeftMargin + nGraphWidth2

            '////////Drawing process of each machine(loop) (start)
            For n As Integer = 0 To nMachineNum - 1 Step 1

                'Initialization NG
                nTotalNGAlertNum = 0

                'Initialization Low
                nLowAlarmNum = 0
                nTotalLowAlertNum = 0

                'Initialization Normal
                nNormalAlarmNum = 0
                nTotalNormalAlertNum = 0

                'Initialization High
                nHighAlarmNum = 0
                nTotalHighAlertNum = 0

                ' Puts the composite's smoothing back to Default, because the previous machine's
                ' plotting left it on AntiAlias.
                pictureGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default

                ' One cell-sized bitmap per machine: nGraphWidth2 + nLeftMargin + nSpaceholdX wide
                ' and nGraphHeight + nTopMargin + nSpaceholdY tall. It holds the plot with its
                ' margin, labels and gap, and it is saved and disposed at the end of the same loop
                ' pass.
                Dim picBitmap As New Bitmap(CInt(nGraphWidth2 + nLeftMargin + nSpaceholdX), CInt(nGraphHeight + nTopMargin + nSpaceholdY), System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                Dim picGraphics As Graphics = Graphics.FromImage(picBitmap)
                picGraphics.Clear(Color.White)
                picGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default


                '*************************************************************
                '*** Get data ***
                '*************************************************************

                k = qcd.GetQCDataList(CStr(Me._arySerialNo.Item(n)), _
                                    Me._startDate, _
                                    Me._endDate, _
                                    dsDataList)
                'when error occurs
                If k = QCDB.DB_RET_ERR Then
                    'Output the log of an error
                    LogLib.LogWriter.WriteActionLog(CommonConst.OP_ERROR_DB, _
                                                    CLASS_NAME, _
                                                    System.Diagnostics.EventLogEntryType.Error, _
                                                    QCDB.Message)
                    'Output the operation log
                    QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." & QCDB.Message)
                    'Error message
                    QC.Common.MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." & QCDB.Message, Nothing)
                    ' A data error closes the form as well as leaving the method, while a
                    ' serial-list error only returns. PNGs already saved for earlier machines stay
                    ' on disk, and the composite is never shown.
                    Me.Close()
                    Exit Sub
                End If


                '*************************************************************
                '*** Figures output ***
                '*************************************************************

                'Width of one day
                Dim nTextSpaceHoldX As Single = CSng(nGraphWidth / nDays)
                ' Width of one day column: the composite uses nGraphWidth and the PNG uses
                ' nGraphWidth2, so nTextSpaceHoldY is a horizontal width too. A 261.9-pixel plot
                ' over 7 days gives about 37.4 pixels per day.
                Dim nTextSpaceHoldY As Single = CSng(nGraphWidth2 / nDays)
                Dim dDate As Date
                Dim sDate As String
                Dim nPrintMonth As Integer
                Dim nPXTemp As Single
                Dim nPYTemp As Single
                Dim nPX As Integer
                Dim nPY As Integer

                'Position of graph
                Dim fLeftTop_XPosition As Single = nLeftMargin
                Dim fLeftTop_YPosition As Single = nTopMargin
                Dim fRightTop_YPosition As Single = nTopMargin + nGraphHeight
                ' For a single machine these are final: the plot's left and top edges are the
                ' margins, fRightTop_XPosition is its right edge and fRightTop_YPosition is its
                ' bottom edge.
                Dim fRightTop_XPosition As Single = nLeftMargin + nGraphWidth
                'When machine number is 2 and higher
                If nMachineNum >= 2 Then
                    ' Grid cell of machine n, counting from 0: with 3 columns, machine 4 gets row
                    ' Floor(4/3) = 1 and column 4 Mod 3 = 1, the middle cell of the second row.
                    nPY = CInt(Math.Floor(n / nPrintNumJ))
                    nPX = n Mod nPrintNumJ
                    ' Every cell is nLeftMargin + nGraphWidth + nSpaceholdX wide, so the plot
                    ' starts one margin into its cell. With 28.6, 261.9 and 9.5 each cell is 300
                    ' wide, and machine 4 starts at 2*28.6 + 261.9 + 9.5 ≈ 328.6 = 300 + 28.6. The
                    ' Y formula does the same with rows.
                    fLeftTop_XPosition = (fLeftTop_XPosition * (nPX + 1)) + (nGraphWidth * nPX) + (nSpaceholdX * nPX)
                    fLeftTop_YPosition = (fLeftTop_YPosition * (nPY + 1)) + (nSpaceholdY * nPY) + (nGraphHeight * nPY)
                    fRightTop_YPosition = fLeftTop_YPosition + nGraphHeight
                    fRightTop_XPosition = fLeftTop_XPosition + nGraphWidth
                End If

                'Graph frame
                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                ' Plot frame on the composite, at this machine's grid position.
                pictureGraphics.DrawLine(penBlack, fLeftTop_XPosition, fLeftTop_YPosition, fRightTop_XPosition, fLeftTop_YPosition)
                pictureGraphics.DrawLine(penBlack, fLeftTop_XPosition, fLeftTop_YPosition, fLeftTop_XPosition, fRightTop_YPosition)
                pictureGraphics.DrawLine(penBlack, fRightTop_XPosition, fLeftTop_YPosition, fRightTop_XPosition, fRightTop_YPosition)
                pictureGraphics.DrawLine(penBlack, fLeftTop_XPosition, fRightTop_YPosition, fRightTop_XPosition, fRightTop_YPosition)

                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                ' The same frame on the PNG, always at the fixed single-chart position.
                picGraphics.DrawLine(penBlack, fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition, fRightTop_ForPic_XPosition, fLeftTop_ForPic_YPosition)
                picGraphics.DrawLine(penBlack, fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition, fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition)
                picGraphics.DrawLine(penBlack, fRightTop_ForPic_XPosition, fLeftTop_ForPic_YPosition, fRightTop_ForPic_XPosition, fRightTop_ForPic_YPosition)
                picGraphics.DrawLine(penBlack, fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition, fRightTop_ForPic_XPosition, fRightTop_ForPic_YPosition)

                penSeparate.Width = nGraphWidth
                ' The translucent wash over the plot area, centred so the pen's full width covers
                ' it from left edge to right edge.
                pictureGraphics.DrawLine(penSeparate, fLeftTop_XPosition + (nGraphWidth / 2), fLeftTop_YPosition, fLeftTop_XPosition + (nGraphWidth / 2), fRightTop_YPosition)
                picGraphics.DrawLine(penSeparate, fLeftTop_ForPic_XPosition + (nGraphWidth2 / 2), fLeftTop_ForPic_YPosition, fLeftTop_ForPic_XPosition + (nGraphWidth2 / 2), fRightTop_ForPic_YPosition)

                ' Add the area of the QC chart to sGraphPosList.
                Me._sGraphPosList(n, 0) = fLeftTop_XPosition - nLeftMargin
                ' Stores machine n's grid cell in composite coordinates as left, top, right and
                ' bottom: the plot edges widened by the margin before and the gap after. For
                ' machine 4 above the cell runs from 300 to 600 across.
                Me._sGraphPosList(n, 1) = fLeftTop_YPosition - nTopMargin
                Me._sGraphPosList(n, 2) = fRightTop_XPosition + nSpaceholdX
                Me._sGraphPosList(n, 3) = fRightTop_YPosition + nSpaceholdY

                'Vertical lines and dates of each day
                penBaseLineProduct.DashStyle = Drawing2D.DashStyle.Dash
                ' Both pens are dashed for the day lines. The style is set again on each machine
                ' pass, before the day loop.
                penBaseLineDate.DashStyle = Drawing2D.DashStyle.Dash
                ' One pass per day column. The branch chosen by nDays decides which days get a
                ' label and which pen marks each day boundary. The boundary at Y = 0 is always
                ' skipped, because the frame's left edge already lies there.
                For Y As Integer = 0 To nDays - 1 Step 1
                    dDate = DateAdd(DateInterval.Day, Y, startDate)
                    sDate = dDate.ToString("M/d")
                    sizeVal = pictureGraphics.MeasureString(sDate, fontUnit, CInt(nGraphWidth), sf)
                    ' Offset that centres a label inside its day column: a 37.4-pixel day and a
                    ' 25-pixel label give (37.4 - 25)/2 = 6.2. nPYTemp does the same with the
                    ' PNG's day width, and both use the width measured on the composite graphics.
                    nPXTemp = (nTextSpaceHoldX - sizeVal.Width) / 2
                    nPYTemp = (nTextSpaceHoldY - sizeVal.Width) / 2
                    'Day of a week
                    Dim nWeekday As Integer = Weekday(dDate, vbSunday)
                    ' Create youbi string 
                    Dim sYoubi As String = QCCommon.GetYoubiString(dDate)

                    'Day of the month
                    nPrintMonth = CInt(dDate.ToString("M/d").Split("/"c)(1))

                    'Red Sunday,Blue Saturday
                    If nDays <= 2 Then
                        ' Ranges of one or two days label every day in its weekday colour and add
                        ' seven lines that split each day into eighths, one every 86400/8 = 10800
                        ' seconds, that is three hours.
                        If nWeekday = vbSunday Then 'Sunday
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSunday, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSunday, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                        ElseIf nWeekday = vbSaturday Then 'Saturday
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSaturday, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSaturday, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                        Else
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)

                        End If
                        If Y > 0 Then
                            pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition)
                            'Pic 
                            picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition)
                        End If

                        'Graph background lines (8 parts of a day)
                        For nCnt As Integer = 1 To 7 Step 1
                            pictureGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldX * Y) + fLeftTop_XPosition + ((nTextSpaceHoldX / 8) * nCnt), fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition + ((nTextSpaceHoldX / 8) * nCnt), fRightTop_YPosition)
                            'Pic
                            picGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition + ((nTextSpaceHoldY / 8) * nCnt), fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition + ((nTextSpaceHoldY / 8) * nCnt), fRightTop_ForPic_YPosition)
                        Next nCnt

                    ElseIf nDays > 2 AndAlso nDays <= 19 Then

                        ' Ranges of 3 to 19 days also label every day in its weekday colour and
                        ' mark every boundary with penBaseLineProduct, but draw no eighth-of-a-day
                        ' lines.
                        If nWeekday = vbSunday Then 'Sunday
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSunday, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSunday, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                        ElseIf nWeekday = vbSaturday Then 'Saturday
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSaturday, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, sbBrushSaturday, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                        Else
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) + nPXTemp, fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) + nPYTemp, fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                        End If
                        If Y > 0 Then
                            pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition)
                            'Pic 
                            picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition)
                        End If

                    ElseIf nDays > 19 AndAlso nDays <= 31 Then
                        ' Ranges of 20 to 31 days label days 1, 6, 11, 16, 21 and 26: day Mod 5 =
                        ' 1, with 31 excluded even though 31 Mod 5 is 1. These labels are centred
                        ' on the day's left boundary, not inside its column. Labelled boundaries
                        ' use penBaseLineProduct and the others penBaseLineDate.
                        If nPrintMonth <> 31 And nPrintMonth Mod 5 = 1 Then
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) - (sizeVal.Width / 2), fRightTop_YPosition + nDayTextSpaceHoldY)
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) - (sizeVal.Width / 2), fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)

                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        Else
                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        End If

                    ElseIf nDays > 31 AndAlso nDays <= 62 Then
                        ' Ranges of 32 to 62 days label only days 1, 11 and 21: day Mod 10 = 1
                        ' with 31 excluded. The pens follow the same rule as the shorter range.
                        If nPrintMonth <> 31 And nPrintMonth Mod 10 = 1 Then
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) - (sizeVal.Width / 2), fRightTop_YPosition + nDayTextSpaceHoldY)
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) - (sizeVal.Width / 2), fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)

                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        Else
                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineDate, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        End If

                    ElseIf nDays > 62 AndAlso nDays <= 93 Then
                        ' Ranges of 63 to 93 days label and mark only the 1st and 16th of each
                        ' month. Other days draw nothing at all, not even a boundary line.
                        If nPrintMonth = 1 Or nPrintMonth = 16 Then
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) - (sizeVal.Width / 2), fRightTop_YPosition + nDayTextSpaceHoldY)
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) - (sizeVal.Width / 2), fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        End If

                    Else
                        ' Ranges over 93 days label only the 1st of each month and shrink the
                        ' symbol to 8 for one machine and 6 for more. The new size stays in force
                        ' for this machine's points and legend and for every later machine.
                        nSymbolSize = 8
                        If nMachineNum = 2 Then
                            nSymbolSize = 6
                        ElseIf nMachineNum >= 2 Then
                            nSymbolSize = 6
                        End If
                        If nPrintMonth = 1 Then
                            pictureGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_XPosition + (nTextSpaceHoldX * Y) - (sizeVal.Width / 2), fRightTop_YPosition + nDayTextSpaceHoldY)
                            'Pic
                            picGraphics.DrawString(dDate.ToString("M/d"), fontUnit, Brushes.Black, fLeftTop_ForPic_XPosition + (nTextSpaceHoldY * Y) - (sizeVal.Width / 2), fRightTop_ForPic_YPosition + nDayTextSpaceHoldY)
                            If Y > 0 Then
                                pictureGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fLeftTop_YPosition + 1, (nTextSpaceHoldX * Y) + fLeftTop_XPosition, fRightTop_YPosition - 1)
                                'Pic 
                                picGraphics.DrawLine(penBaseLineProduct, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fLeftTop_ForPic_YPosition + 1, (nTextSpaceHoldY * Y) + fLeftTop_ForPic_XPosition, fRightTop_ForPic_YPosition - 1)
                            End If
                        End If

                    End If

                Next Y

                '*************************************************************
                '*** Horizontal drawing ***
                '*************************************************************

                penBaseLineProduct.DashStyle = Drawing2D.DashStyle.Dash
                ' penHorizontalLine draws the solid even band lines; penBaseLineProduct stays
                ' dashed for the reference lines.
                penHorizontalLine.DashStyle = Drawing2D.DashStyle.Solid

                Dim sValue As String
                Dim sLabel As String

                ' i runs over band edges 0 to 6. i = 0 only places the unit text, and no line is
                ' drawn at 0 or 6 because the frame already forms those edges.
                For i As Integer = 0 To nLineNum Step 1
                    'Unit text
                    If i = 0 Then
                        ' "1" gives mg/dL and any other flag gives mmol/L, the same test that
                        ' chose the scale maxima.
                        If _UnitFlg = "1" Then
                            sValue = "mg/dL"
                        Else
                            sValue = "mmol/L"
                        End If
                        'Range for writing
                        sizeVal = pictureGraphics.MeasureString(sValue, fontLimitScale, CInt(nGraphWidth), sf)
                        ' The unit text is right-aligned to the plot's left edge and sits just
                        ' above the plot's top, moved right by nLimitValueInfoX.
                        pictureGraphics.DrawString(sValue, fontLimitScale, Brushes.Black, fLeftTop_XPosition - sizeVal.Width + nLimitValueInfoX, fLeftTop_YPosition - sizeVal.Height)
                        'pic
                        picGraphics.DrawString(sValue, fontLimitScale, Brushes.Black, fLeftTop_ForPic_XPosition - sizeVal.Width + nLimitValueInfoX, fLeftTop_ForPic_YPosition - sizeVal.Height)
                    End If
                    If Not (i = 0 Or i = nLineNum) Then
                        If i Mod 2 = 0 Then
                            pictureGraphics.DrawLine(penHorizontalLine, fLeftTop_XPosition + 1, fLeftTop_YPosition + (i * (nGraphHeight / nLineNum)), fRightTop_XPosition - 1, fLeftTop_YPosition + (i * (nGraphHeight / nLineNum)))
                            'Pic 
                            picGraphics.DrawLine(penHorizontalLine, fLeftTop_ForPic_XPosition + 1, fLeftTop_ForPic_YPosition + (i * (nGraphHeight / nLineNum)), fRightTop_ForPic_XPosition - 1, fLeftTop_ForPic_YPosition + (i * (nGraphHeight / nLineNum)))
                        Else
                            sValue = ""
                            sLabel = ""
                            If i = 1 Then
                                sValue = "325"
                                sLabel = "[H]"
                            ElseIf i = 3 Then
                                sValue = "120"
                                sLabel = "[N]"
                            ElseIf i = 5 Then
                                sValue = "45"
                                sLabel = "[L]"
                            End If
                            ' Convert unit to mmol
                            If Not _UnitFlg = "1" Then
                                ' In mmol mode the label text itself is converted, so the printed
                                ' figure follows the axis unit.
                                sValue = MathCalc.GetTransValuemmolDisp(sValue)
                            End If
                            If sValue.Length > 0 Then
                                sizeVal = pictureGraphics.MeasureString(sValue, fontTotalScale, CInt(nGraphWidth), sf)
                                ' The value is centred vertically on its line and right-aligned
                                ' against the plot's left edge, less nDayTextSpaceHoldX.
                                pictureGraphics.DrawString(sValue, fontTotalScale, Brushes.Black, fLeftTop_XPosition - sizeVal.Width - nDayTextSpaceHoldX, fLeftTop_YPosition - (sizeVal.Height / 2) + (i * (nGraphHeight / nLineNum)))
                                'Pic
                                picGraphics.DrawString(sValue, fontTotalScale, Brushes.Black, fLeftTop_ForPic_XPosition - sizeVal.Width - nDayTextSpaceHoldX, fLeftTop_ForPic_YPosition - (sizeVal.Height / 2) + (i * (nGraphHeight / nLineNum)))

                                sizeVal = pictureGraphics.MeasureString(sLabel, fontTotalScale, CInt(nGraphWidth), sf)
                                ' The bracketed letter is placed at the top of the band above the
                                ' line, (i - 1) band heights down, so it sits above its value.
                                pictureGraphics.DrawString(sLabel, fontTotalScale, Brushes.Black, fLeftTop_XPosition - sizeVal.Width - nDayTextSpaceHoldX, fLeftTop_YPosition + ((i - 1) * (nGraphHeight / nLineNum)))
                                'Pic
                                picGraphics.DrawString(sLabel, fontTotalScale, Brushes.Black, fLeftTop_ForPic_XPosition - sizeVal.Width - nDayTextSpaceHoldX, fLeftTop_ForPic_YPosition + ((i - 1) * (nGraphHeight / nLineNum)))
                            End If
                            ' The dashed reference line spans the plot, inset one pixel from each
                            ' side of the frame.
                            pictureGraphics.DrawLine(penBaseLineProduct, fLeftTop_XPosition + 1, fLeftTop_YPosition + (i * (nGraphHeight / nLineNum)), fRightTop_XPosition - 1, fLeftTop_YPosition + (i * (nGraphHeight / nLineNum)))
                            'Pic 
                            picGraphics.DrawLine(penBaseLineProduct, fLeftTop_ForPic_XPosition + 1, fLeftTop_ForPic_YPosition + (i * (nGraphHeight / nLineNum)), fRightTop_ForPic_XPosition - 1, fLeftTop_ForPic_YPosition + (i * (nGraphHeight / nLineNum)))
                        End If
                    End If
                Next i


                '***********************************************************
                'Plot data
                '***********************************************************

                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                ' Points and connecting lines are antialiased. Each limit tick is drawn with
                ' smoothing switched back to Default, then AntiAlias is restored.
                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                'Measured data
                Dim sLower As String
                Dim sUpper As String
                Dim sTime As String
                Dim nQCPass As Integer
                Dim nOldQCPass As Integer
                Dim nDateNum As Integer

                'Coordinates of current point
                Dim fPlotX As Single
                Dim fPlotY As Single
                Dim fPlotXPic As Single
                Dim fPlotYPic As Single

                'Coordinates of previous point
                Dim fPrevX As Single
                Dim fPrevY As Single
                Dim fPrevXPic As Single
                Dim fPrevYPic As Single

                'Coordinates of lower limit
                Dim fLowerX As Single
                Dim fLowerY As Single
                Dim fLowerXPic As Single
                Dim fLowerYPic As Single

                'Coordinates of upper limit
                Dim fUpperX As Single
                Dim fUpperY As Single
                Dim fUpperXPic As Single
                Dim fUpperYPic As Single

                'Coordinates of previous lower limit
                Dim fPrevLowerX As Single
                Dim fPrevLowerY As Single
                Dim fPrevLowerXPic As Single
                Dim fPrevLowerYPic As Single

                'Coordinates of previous upper limit
                Dim fPrevUpperX As Single
                Dim fPrevUpperY As Single
                Dim fPrevUpperXPic As Single
                Dim fPrevUpperYPic As Single


                ''''''''''''''''''''''''''''''
                '*** DataType1 START***
                ''''''''''''''''''''''''''''''
                qcdv.Table = dsDataList.Tables(0)
                ' Type 1 is the Low control. It is drawn with the orange pen and brush on the
                ' Low scale.
                qcdv.RowFilter = "REAGENT_TYPE = " & 1
                'Fix the order of data measured at the same time
                qcdv.Sort = "MEAS_DAY, MEAS_TIME"
                'When data exists
                If qcdv.Count > 0 Then

                    ' Rows come in MEAS_DAY, MEAS_TIME order, so each connecting segment runs from
                    ' an earlier measurement to the next one.
                    For i As Integer = 0 To qcdv.Count - 1 Step 1
                        'Acquisition of data 
                        Dim dataLow As New QCDB.QCDataInfo
                        ' A fresh QCDataInfo for each row, filled by SetQCDataInfo from the view
                        ' row's underlying DataRow.
                        qcd.SetQCDataInfo(qcdv(i).Row, dataLow)

                        sValue = CStr(dataLow.MeasValue)
                        sLower = dataLow.LowerLimit
                        sUpper = dataLow.UpperLimit
                        sDate = dataLow.MeasDay
                        sTime = dataLow.MeasTime
                        ' QCPass 0 draws the point in the control's colour, and any other value
                        ' draws it red; only QCPass = 1 is counted as NG.
                        nQCPass = dataLow.QCPass
                        ' These conversions sit outside the per-row Try, so a value that CDbl
                        ' cannot parse ends the whole drawing through the outer handler instead
                        ' of skipping the row. A limit that cannot be parsed is left as it is, and
                        ' its tick is skipped below. The offset is added in mg/dL, before any
                        ' mmol conversion.
                        sValue = CStr(CDbl(sValue) + nLowOffsetY)
                        ' With the Low offset, a value of 45 becomes 20 before scaling, and a
                        ' numeric limit is shifted the same way.
                        If IsNumeric(sLower) Then sLower = CStr(CDbl(sLower) + nLowOffsetY)
                        If IsNumeric(sUpper) Then sUpper = CStr(CDbl(sUpper) + nLowOffsetY)

                        ' The per-row Try covers unit conversion, date parsing, GetSecond and
                        ' drawing. A row that fails here is skipped silently: it is not counted
                        ' and does not become the previous point, so the next good row connects to
                        ' the last good one.
                        Try
                            If Not _UnitFlg = "1" Then
                                sValue = MathCalc.GetTransValuemmolDisp(sValue)
                                sLower = MathCalc.GetTransValuemmolDisp(sLower)
                                sUpper = MathCalc.GetTransValuemmolDisp(sUpper)
                            End If

                            'Number of days from start date
                            dDate = DateTime.Parse(dataLow.MeasDayConv)
                            ' Whole-day offset of the measurement from startDate; the first day
                            ' column is 0.
                            nDateNum = CInt(DateDiff(DateInterval.Day, startDate, dDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1))

                            'Coordinate in x-range
                            fPlotX = fLeftTop_XPosition + nTextSpaceHoldX * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldX / 86400
                            'Pic
                            fPlotXPic = fLeftTop_ForPic_XPosition + nTextSpaceHoldY * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldY / 86400
                            'Coordinate in y-range
                            fPlotY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nLowRangeMax)
                            'Pic
                            fPlotYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nLowRangeMax)

                            'Data line
                            If nLowAlarmNum > 0 Then
                                ' A segment is drawn only from the second Low row on, because
                                ' nLowAlarmNum is 0 until one row has been plotted.
                                pictureGraphics.DrawLine(penLow, fPrevX, fPrevY, fPlotX, fPlotY)
                                'pic
                                picGraphics.DrawLine(penLow, fPrevXPic, fPrevYPic, fPlotXPic, fPlotYPic)
                            End If

                            ' The symbol is drawn after the segment, so it covers the segment's
                            ' end. Its box starts at x - Ceiling(size/2): a size of 9 gives 5, so
                            ' the box spans x - 5 to x + 4.
                            If nQCPass = 0 Then
                                ' This data is OK(Quality Control passed)
                                pictureGraphics.FillEllipse(sbBrushLow, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic 
                                picGraphics.FillEllipse(sbBrushLow, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            Else
                                ' This data is NG(Quality Control error)
                                pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic
                                picGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            End If

                            ' The limit ticks are drawn without antialiasing.
                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            'Display the lower limit
                            Try
                                ' The tick spans x - size/2 to x + size/2 at the limit's height. A
                                ' non-numeric sLower makes CDbl throw, and the catch stores -1 as
                                ' the marker that this row has no lower tick.
                                fLowerX = fPlotX - nSymbolSize / 2
                                fLowerY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nLowRangeMax)
                                fLowerXPic = fPlotXPic - nSymbolSize / 2
                                fLowerYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nLowRangeMax)
                                pictureGraphics.DrawLine(penLimit, fLowerX, fLowerY, fLowerX + nSymbolSize, fLowerY)
                                'Pic
                                picGraphics.DrawLine(penLimit, fLowerXPic, fLowerYPic, fLowerXPic + nSymbolSize, fLowerYPic)
                            Catch ex As Exception
                                fLowerY = -1
                                fLowerYPic = -1
                            End Try

                            'Display the upper limit
                            Try
                                ' Same handling for the upper limit, with -1 in fUpperY marking a
                                ' missing tick.
                                fUpperX = fPlotX - nSymbolSize / 2
                                fUpperY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nLowRangeMax)
                                fUpperXPic = fPlotXPic - nSymbolSize / 2
                                fUpperYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nLowRangeMax)
                                pictureGraphics.DrawLine(penLimit, fUpperX, fUpperY, fUpperX + nSymbolSize, fUpperY)
                                'Pic
                                picGraphics.DrawLine(penLimit, fUpperXPic, fUpperYPic, fUpperXPic + nSymbolSize, fUpperYPic)
                            Catch ex As Exception
                                fUpperY = -1
                                fUpperYPic = -1
                            End Try

                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            ' The previous symbol and its ticks are drawn again, because the
                            ' segment just drawn starts at that symbol's centre and would
                            ' otherwise lie on top of it.
                            If nLowAlarmNum > 0 Then
                                'Draw the previous symbol again over the line
                                If nOldQCPass = 0 Then
                                    ' This data is OK(Quality Control passed)
                                    pictureGraphics.FillEllipse(sbBrushLow, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic
                                    picGraphics.FillEllipse(sbBrushLow, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                Else
                                    ' This data is NG(Quality Control error)
                                    pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic
                                    picGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                End If

                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                'Previous lower limit
                                Try
                                    ' Only the composite Y is tested, since a failed tick sets
                                    ' both the composite and PNG values to -1 together.
                                    If fPrevLowerY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevLowerX, fPrevLowerY, fPrevLowerX + nSymbolSize, fPrevLowerY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevLowerXPic, fPrevLowerYPic, fPrevLowerXPic + nSymbolSize, fPrevLowerYPic)
                                    End If
                                Catch ex As Exception

                                End Try

                                'Previous upper limit
                                Try
                                    If fPrevUpperY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevUpperX, fPrevUpperY, fPrevUpperX + nSymbolSize, fPrevUpperY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevUpperXPic, fPrevUpperYPic, fPrevUpperXPic + nSymbolSize, fPrevUpperYPic)
                                    End If
                                Catch ex As Exception

                                End Try
                                'Initialization
                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            End If

                            'Hold as previous data
                            nOldQCPass = nQCPass
                            ' Carries this row's point, ticks and pass flag forward for the next
                            ' row's segment and redraw.
                            fPrevX = fPlotX
                            fPrevY = fPlotY
                            fPrevLowerX = fLowerX
                            fPrevLowerY = fLowerY
                            fPrevUpperX = fUpperX
                            fPrevUpperY = fUpperY
                            fPrevXPic = fPlotXPic
                            fPrevYPic = fPlotYPic
                            fPrevLowerXPic = fLowerXPic
                            fPrevLowerYPic = fLowerYPic
                            fPrevUpperXPic = fUpperXPic
                            fPrevUpperYPic = fUpperYPic

                            'Number of data
                            nLowAlarmNum = nLowAlarmNum + 1

                            'NG
                            If nQCPass = 1 Then
                                ' QCPass 1 adds to both the Low NG count and the machine's total
                                ' NG count.
                                nTotalLowAlertNum = nTotalLowAlertNum + 1
                                nTotalNGAlertNum = nTotalNGAlertNum + 1
                            End If

                        Catch ex As Exception

                        End Try

                    Next i

                End If
                ''''''''''''''''''''''''''''
                '*** DataType1 END ***
                ''''''''''''''''''''''''''''

                ''''''''''''''''''''''''''''
                '*** DataType2 BEGIN ***
                ''''''''''''''''''''''''''''
                qcdv.Table = dsDataList.Tables(0)
                ' Type 2 is the Normal control. It is drawn with the purple pen and brush on the
                ' Normal scale.
                qcdv.RowFilter = "REAGENT_TYPE = " & 2
                'Fix the order of data measured at the same time
                qcdv.Sort = "MEAS_DAY, MEAS_TIME"
                'When data exists
                If qcdv.Count > 0 Then
                    ' The previous-point variables are shared with the Low pass, but
                    ' nNormalAlarmNum starts at 0, so the first Normal row draws no segment from
                    ' the last Low point. nOldQCPass is only read after a Normal row has set it.
                    For i As Integer = 0 To qcdv.Count - 1 Step 1
                        'Acquisition of data
                        Dim dataNormal As New QCDB.QCDataInfo
                        qcd.SetQCDataInfo(qcdv(i).Row, dataNormal)

                        sValue = CStr(dataNormal.MeasValue)
                        sLower = dataNormal.LowerLimit
                        sUpper = dataNormal.UpperLimit
                        sDate = dataNormal.MeasDay
                        sTime = dataNormal.MeasTime
                        nQCPass = dataNormal.QCPass
                        ' Conversions outside the per-row Try: a non-numeric value here ends the
                        ' whole drawing through the outer handler; a limit that cannot be parsed
                        ' only loses its tick.
                        sValue = CStr(CDbl(sValue) + nNormalOffsetY)
                        If IsNumeric(sLower) Then sLower = CStr(CDbl(sLower) + nNormalOffsetY)
                        If IsNumeric(sUpper) Then sUpper = CStr(CDbl(sUpper) + nNormalOffsetY)

                        ' As in the Low pass, a row that fails inside this Try is skipped without
                        ' counting and without becoming the previous point.
                        Try
                            If Not _UnitFlg = "1" Then
                                sValue = MathCalc.GetTransValuemmolDisp(sValue)
                                sLower = MathCalc.GetTransValuemmolDisp(sLower)
                                sUpper = MathCalc.GetTransValuemmolDisp(sUpper)
                            End If

                            'Number of days from start date
                            dDate = DateTime.Parse(dataNormal.MeasDayConv)
                            ' Day offset from startDate; together with GetSecond it places the
                            ' point within its day column.
                            nDateNum = CInt(DateDiff(DateInterval.Day, startDate, dDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1))

                            'Coordinate in x-range
                            fPlotX = fLeftTop_XPosition + nTextSpaceHoldX * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldX / 86400
                            'Pic
                            fPlotXPic = fLeftTop_ForPic_XPosition + nTextSpaceHoldY * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldY / 86400
                            'Coordinate in y-range
                            fPlotY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nNormalRangeMax)
                            'Pic
                            fPlotYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nNormalRangeMax)

                            'Data line
                            If nNormalAlarmNum > 0 Then
                                ' Segments join only consecutive Normal rows, in the purple pen.
                                pictureGraphics.DrawLine(penNormal, fPrevX, fPrevY, fPlotX, fPlotY)
                                'Pic 
                                picGraphics.DrawLine(penNormal, fPrevXPic, fPrevYPic, fPlotXPic, fPlotYPic)
                            End If

                            ' QCPass 0 uses the Normal brush, and any other value the red alarm
                            ' brush.
                            If nQCPass = 0 Then
                                ' This data is OK(Quality Control passed)
                                pictureGraphics.FillEllipse(sbBrushNormal, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic
                                picGraphics.FillEllipse(sbBrushNormal, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            Else
                                ' This data is NG(Quality Control error)
                                pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic
                                picGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            End If

                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            'Display the lower limit
                            Try
                                fLowerX = fPlotX - nSymbolSize / 2
                                ' A non-numeric or missing Normal limit lands in the catch and
                                ' leaves fLowerY at -1, so the redraw below skips its tick.
                                fLowerY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nNormalRangeMax)
                                fLowerXPic = fPlotXPic - nSymbolSize / 2
                                fLowerYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nNormalRangeMax)
                                pictureGraphics.DrawLine(penLimit, fLowerX, fLowerY, fLowerX + nSymbolSize, fLowerY)
                                'Pic
                                picGraphics.DrawLine(penLimit, fLowerXPic, fLowerYPic, fLowerXPic + nSymbolSize, fLowerYPic)
                            Catch ex As Exception
                                fLowerY = -1
                                fLowerYPic = -1
                            End Try
                            'Display the upper limit
                            Try
                                fUpperX = fPlotX - nSymbolSize / 2
                                fUpperY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nNormalRangeMax)
                                fUpperXPic = fPlotXPic - nSymbolSize / 2
                                fUpperYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nNormalRangeMax)
                                pictureGraphics.DrawLine(penLimit, fUpperX, fUpperY, fUpperX + nSymbolSize, fUpperY)
                                'Pic
                                picGraphics.DrawLine(penLimit, fUpperXPic, fUpperYPic, fUpperXPic + nSymbolSize, fUpperYPic)
                            Catch ex As Exception
                                fUpperY = -1
                                fUpperYPic = -1
                            End Try
                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                            ' Same redraw as for Low: the previous Normal symbol and its ticks are
                            ' drawn over the new segment's start.
                            If nNormalAlarmNum > 0 Then
                                'Draw the previous symbol again over the line
                                If nOldQCPass = 0 Then
                                    ' This data is OK(Quality Control passed)
                                    pictureGraphics.FillEllipse(sbBrushNormal, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic
                                    picGraphics.FillEllipse(sbBrushNormal, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                Else
                                    ' This data is NG(Quality Control error)
                                    pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic
                                    picGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                End If

                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                'Previous lower limit
                                Try
                                    If fPrevLowerY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevLowerX, fPrevLowerY, fPrevLowerX + nSymbolSize, fPrevLowerY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevLowerXPic, fPrevLowerYPic, fPrevLowerXPic + nSymbolSize, fPrevLowerYPic)
                                    End If
                                Catch ex As Exception

                                End Try

                                'Previous upper limit
                                Try
                                    If fPrevUpperY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevUpperX, fPrevUpperY, fPrevUpperX + nSymbolSize, fPrevUpperY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevUpperXPic, fPrevUpperYPic, fPrevUpperXPic + nSymbolSize, fPrevUpperYPic)
                                    End If
                                Catch ex As Exception

                                End Try
                                'Initialization
                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            End If

                            'Hold as previous data
                            nOldQCPass = nQCPass
                            fPrevX = fPlotX
                            fPrevY = fPlotY
                            fPrevLowerX = fLowerX
                            fPrevLowerY = fLowerY
                            fPrevUpperX = fUpperX
                            fPrevUpperY = fUpperY
                            fPrevXPic = fPlotXPic
                            fPrevYPic = fPlotYPic
                            fPrevLowerXPic = fLowerXPic
                            fPrevLowerYPic = fLowerYPic
                            fPrevUpperXPic = fUpperXPic
                            fPrevUpperYPic = fUpperYPic

                            'Number of data
                            nNormalAlarmNum = nNormalAlarmNum + 1

                            'NG
                            If nQCPass = 1 Then
                                ' Only QCPass = 1 adds to the Normal NG count and to the machine
                                ' total.
                                nTotalNormalAlertNum = nTotalNormalAlertNum + 1
                                nTotalNGAlertNum = nTotalNGAlertNum + 1
                            End If

                        Catch ex As Exception

                        End Try

                    Next i

                End If
                ''''''''''''''''''''''''''''
                '*** DataType2 END ***
                ''''''''''''''''''''''''''''

                ''''''''''''''''''''''''''
                '*** DataType3 BEGIN*** 
                ''''''''''''''''''''''''''
                qcdv.Table = dsDataList.Tables(0)
                ' Type 3 is the High control. It is drawn with the cornflower-blue pen and brush
                ' on the High scale.
                qcdv.RowFilter = "REAGENT_TYPE = " & 3
                'Fix the order of data measured at the same time
                qcdv.Sort = "MEAS_DAY, MEAS_TIME"
                'When data exists
                If qcdv.Count > 0 Then
                    ' As with Normal, nHighAlarmNum starting at 0 keeps the first High point from
                    ' joining the last point of the earlier passes.
                    For i As Integer = 0 To qcdv.Count - 1 Step 1

                        'Acquisition of data
                        Dim dataHigh As New QCDB.QCDataInfo
                        qcd.SetQCDataInfo(qcdv(i).Row, dataHigh)

                        sValue = CStr(dataHigh.MeasValue)
                        sLower = dataHigh.LowerLimit
                        sUpper = dataHigh.UpperLimit
                        sDate = dataHigh.MeasDay
                        sTime = dataHigh.MeasTime
                        nQCPass = dataHigh.QCPass
                        ' The High offset is added in mg/dL, before any mmol conversion.
                        sValue = CStr(CDbl(sValue) + nHighOffsetY)
                        If IsNumeric(sLower) Then sLower = CStr(CDbl(sLower) + nHighOffsetY)
                        If IsNumeric(sUpper) Then sUpper = CStr(CDbl(sUpper) + nHighOffsetY)

                        ' A row failing inside this Try is skipped without counting or becoming
                        ' the previous point, as in the other passes.
                        Try
                            If Not _UnitFlg = "1" Then
                                sValue = MathCalc.GetTransValuemmolDisp(sValue)
                                sLower = MathCalc.GetTransValuemmolDisp(sLower)
                                sUpper = MathCalc.GetTransValuemmolDisp(sUpper)
                            End If

                            'Number of days from start date
                            dDate = DateTime.Parse(dataHigh.MeasDayConv)
                            ' Same day offset as in the other passes, so all three types share one
                            ' time axis.
                            nDateNum = CInt(DateDiff(DateInterval.Day, startDate, dDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1))

                            'Coordinate in x-range (drawing pixel position) 
                            fPlotX = fLeftTop_XPosition + nTextSpaceHoldX * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldX / 86400
                            'Coordinate in pic x-range (drawing pixel position) 
                            fPlotXPic = fLeftTop_ForPic_XPosition + nTextSpaceHoldY * nDateNum + QCCommon.GetSecond(sTime) * nTextSpaceHoldY / 86400
                            'Coordinate in y-range (drawing pixel position) 
                            fPlotY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nHighRangeMax)
                            'Pic Coordinate in y-range
                            fPlotYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sValue) / nHighRangeMax)

                            'Data line
                            If nHighAlarmNum > 0 Then
                                ' Segments join only consecutive High rows, in the cornflower-blue
                                ' pen.
                                pictureGraphics.DrawLine(penHigh, fPrevX, fPrevY, fPlotX, fPlotY)
                                'Pic 
                                picGraphics.DrawLine(penHigh, fPrevXPic, fPrevYPic, fPlotXPic, fPlotYPic)
                            End If

                            ' QCPass 0 uses the High brush, and any other value the red alarm
                            ' brush.
                            If nQCPass = 0 Then
                                ' This data is OK(Quality Control passed)
                                pictureGraphics.FillEllipse(sbBrushHigh, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic 
                                picGraphics.FillEllipse(sbBrushHigh, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            Else
                                ' This data is NG(Quality Control error)
                                pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotX - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                'Pic 
                                picGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPlotYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                            End If

                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                            'Display lower limit
                            Try
                                fLowerX = fPlotX - nSymbolSize / 2
                                ' A non-numeric High limit sends CDbl into the catch, which sets
                                ' -1 so that the tick is skipped in the next row's redraw.
                                fLowerY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nHighRangeMax)
                                fLowerXPic = fPlotXPic - nSymbolSize / 2
                                fLowerYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sLower) / nHighRangeMax)
                                pictureGraphics.DrawLine(penLimit, fLowerX, fLowerY, fLowerX + nSymbolSize, fLowerY)
                                'Pic 
                                picGraphics.DrawLine(penLimit, fLowerXPic, fLowerYPic, fLowerXPic + nSymbolSize, fLowerYPic)
                            Catch ex As Exception
                                fLowerY = -1
                                fLowerYPic = -1
                            End Try
                            'Display upper limit
                            Try
                                fUpperX = fPlotX - nSymbolSize / 2
                                fUpperY = fLeftTop_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nHighRangeMax)
                                fUpperXPic = fPlotXPic - nSymbolSize / 2
                                fUpperYPic = fLeftTop_ForPic_YPosition + nGraphHeight - CSng(nGraphHeight * CDbl(sUpper) / nHighRangeMax)
                                pictureGraphics.DrawLine(penLimit, fUpperX, fUpperY, fUpperX + nSymbolSize, fUpperY)
                                'Pic 
                                picGraphics.DrawLine(penLimit, fUpperXPic, fUpperYPic, fUpperXPic + nSymbolSize, fUpperYPic)
                            Catch ex As Exception
                                fUpperY = -1
                                fUpperYPic = -1
                            End Try


                            pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                            ' Same redraw as in the other passes: the previous High symbol and its
                            ' ticks go over the new segment.
                            If nHighAlarmNum > 0 Then
                                'Draw the previous symbol again over the line
                                If nOldQCPass = 0 Then
                                    ' This data is OK(Quality Control passed)
                                    pictureGraphics.FillEllipse(sbBrushHigh, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic 
                                    picGraphics.FillEllipse(sbBrushHigh, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                Else
                                    ' This data is NG(Quality Control error)
                                    pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevX - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevY - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                    'Pic
                                    picGraphics.FillEllipse(sbBrushAlarm, CSng(fPrevXPic - Math.Ceiling(nSymbolSize / 2)), CSng(fPrevYPic - Math.Ceiling(nSymbolSize / 2)), nSymbolSize, nSymbolSize)
                                End If

                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.Default
                                'Previous lower limit
                                Try
                                    If fPrevLowerY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevLowerX, fPrevLowerY, fPrevLowerX + nSymbolSize, fPrevLowerY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevLowerXPic, fPrevLowerYPic, fPrevLowerXPic + nSymbolSize, fPrevLowerYPic)
                                    End If
                                Catch ex As Exception

                                End Try

                                'Previous upper limit
                                Try
                                    If fPrevUpperY >= 0 Then
                                        pictureGraphics.DrawLine(penLimit, fPrevUpperX, fPrevUpperY, fPrevUpperX + nSymbolSize, fPrevUpperY)
                                        'Pic
                                        picGraphics.DrawLine(penLimit, fPrevUpperXPic, fPrevUpperYPic, fPrevUpperXPic + nSymbolSize, fPrevUpperYPic)
                                    End If
                                Catch ex As Exception

                                End Try
                                'Initialization
                                pictureGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                                picGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                            End If

                            'Hold as previous data
                            nOldQCPass = nQCPass
                            fPrevX = fPlotX
                            fPrevY = fPlotY
                            fPrevLowerX = fLowerX
                            fPrevLowerY = fLowerY
                            fPrevUpperX = fUpperX
                            fPrevUpperY = fUpperY
                            fPrevXPic = fPlotXPic
                            fPrevYPic = fPlotYPic
                            fPrevLowerXPic = fLowerXPic
                            fPrevLowerYPic = fLowerYPic
                            fPrevUpperXPic = fUpperXPic
                            fPrevUpperYPic = fUpperYPic

                            'Number of data
                            nHighAlarmNum = nHighAlarmNum + 1

                            'NG
                            If nQCPass = 1 Then
                                ' Only QCPass = 1 adds to the High NG count and to the machine
                                ' total.
                                nTotalHighAlertNum = nTotalHighAlertNum + 1
                                nTotalNGAlertNum = nTotalNGAlertNum + 1
                            End If

                        Catch ex As Exception

                        End Try

                    Next i
                End If
                ''''''''''''''''''''''''''
                '*** DataType3 END ***
                ''''''''''''''''''''''''''

                '*************************************************************
                '*** Legend: number of NG, low, normal and high ***
                '*************************************************************

                'Legend text
                Dim sTextLow As String = "Low"
                ' Legend labels; more than two machines switch them to single letters to fit the
                ' narrower cells.
                Dim sTextNormal As String = "Normal"
                Dim sTextHigh As String = "High"

                'Abbreviated legend when displayed number of machines is over 2.
                If nMachineNum > 2 Then
                    sTextLow = "L"
                    sTextNormal = "N"
                    sTextHigh = "H"
                End If
                ' Legend offsets in pixels. Dots sit nWriteBSPrintY above the plot top and text
                ' nWriteBSPrintY_2 above it. nWriteBSPrintY_4 is the gap between items, and
                ' nSymbolSize divided by nWriteBSPrintY_3 (rounded up) nudges each dot left.
                Dim nWriteBSPrintY As Integer = 18
                Dim nWriteBSPrintY_2 As Integer = 20
                Dim nWriteBSPrintY_3 As Integer = 2
                Dim nWriteBSPrintY_4 As Integer = 20
                If nMachineNum > 2 Then
                    nWriteBSPrintY = 11
                    nWriteBSPrintY_2 = 13
                    nWriteBSPrintY_4 = 10
                    nWriteBSPrintY_3 = 4
                End If
                ' nPrintMaxText counts the items from the current one to the end of the legend: 4
                ' for NG, then 3, 2 and 1 for Low, Normal and High.
                Dim nPrintMaxText As Integer = 4

                ' NG - with Space
                sizeVal = pictureGraphics.MeasureString("NG (" & nTotalNGAlertNum & ")" & sTextLow & " (" & (nLowAlarmNum - nTotalLowAlertNum) & ")" & sTextNormal & " (" & (nNormalAlarmNum - nTotalNormalAlertNum) & ")" & sTextHigh & " (" & (nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, CInt(nGraphWidth), sf)
                ' The legend is right-aligned to the plot's right edge. Each item measures its own
                ' text run together with every later item's text, then adds one symbol width per
                ' remaining dot, a gap between each pair and one more symbol width per later item.
                ' For High (k = 1) with text width 40 and size 10, the dot goes at right - 50 and
                ' the text at right - 40, ending at the edge.
                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))

                ' The NG dot uses the alarm brush, the same colour as the failed points it counts.
                pictureGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotX - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)
                'Pic
                picGraphics.FillEllipse(sbBrushAlarm, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_ForPic_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)

                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                'Pic
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                ' Text starts one symbol width right of where the dot's formula starts; for k = 2
                ' with gap 20 and size 10 the dot is at right - (W + 50) and the text at right -
                ' (W + 40).
                pictureGraphics.DrawString("NG (" & nTotalNGAlertNum & ")", fontKikiNo, Brushes.Black, fPlotX, fLeftTop_YPosition - nWriteBSPrintY_2)
                'pic
                picGraphics.DrawString("NG (" & nTotalNGAlertNum & ")", fontKikiNo, Brushes.Black, fPlotXPic, fLeftTop_ForPic_YPosition - nWriteBSPrintY_2)
                ' Decremented after each item, so the next measurement covers one item fewer.
                nPrintMaxText = 3


                ' Low - with Space
                sizeVal = pictureGraphics.MeasureString(sTextLow & " (" & (nLowAlarmNum - nTotalLowAlertNum) & ")" & sTextNormal & " (" & (nNormalAlarmNum - nTotalNormalAlertNum) & ")" & sTextHigh & " (" & (nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, CInt(nGraphWidth), sf)
                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))

                pictureGraphics.FillEllipse(sbBrushLow, CSng(fPlotX - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)
                'Pic
                picGraphics.FillEllipse(sbBrushLow, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_ForPic_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)

                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                ' Low shows plotted minus NG, i.e. the passed Low rows of this machine.
                pictureGraphics.DrawString(sTextLow & " (" & (nLowAlarmNum - nTotalLowAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotX, fLeftTop_YPosition - nWriteBSPrintY_2)
                'Pic
                picGraphics.DrawString(sTextLow & " (" & (nLowAlarmNum - nTotalLowAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotXPic, fLeftTop_ForPic_YPosition - nWriteBSPrintY_2)
                nPrintMaxText = 2

                ' Normal - with Space
                sizeVal = pictureGraphics.MeasureString(sTextNormal & " (" & (nNormalAlarmNum - nTotalNormalAlertNum) & ")" & sTextHigh & " (" & (nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, CInt(nGraphWidth), sf)
                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))

                pictureGraphics.FillEllipse(sbBrushNormal, CSng(fPlotX - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)
                'Pic
                picGraphics.FillEllipse(sbBrushNormal, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_ForPic_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)

                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                ' Normal shows plotted minus NG for the Normal rows.
                pictureGraphics.DrawString(sTextNormal & " (" & (nNormalAlarmNum - nTotalNormalAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotX, fLeftTop_YPosition - nWriteBSPrintY_2)
                'Pic
                picGraphics.DrawString(sTextNormal & " (" & (nNormalAlarmNum - nTotalNormalAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotXPic, fLeftTop_ForPic_YPosition - nWriteBSPrintY_2)
                nPrintMaxText = 1

                'High - with Space
                sizeVal = pictureGraphics.MeasureString(sTextHigh & " (" & CStr(nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, CInt(nGraphWidth), sf)

                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * nPrintMaxText) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))

                pictureGraphics.FillEllipse(sbBrushHigh, CSng(fPlotX - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)
                'Pic
                picGraphics.FillEllipse(sbBrushHigh, CSng(fPlotXPic - Math.Ceiling(nSymbolSize / nWriteBSPrintY_3)), fLeftTop_ForPic_YPosition - nWriteBSPrintY, nSymbolSize, nSymbolSize)

                fPlotX = fRightTop_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))
                fPlotXPic = fRightTop_ForPic_XPosition - (sizeVal.Width + (nSymbolSize * (nPrintMaxText - 1)) + (nWriteBSPrintY_4 * (nPrintMaxText - 1)) + (nSymbolSize * (nPrintMaxText - 1)))

                ' High is the last item, so its text ends exactly at the plot's right edge.
                pictureGraphics.DrawString(sTextHigh & " (" & (nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotX, fLeftTop_YPosition - nWriteBSPrintY_2)
                'Pic
                picGraphics.DrawString(sTextHigh & " (" & (nHighAlarmNum - nTotalHighAlertNum) & ")", fontKikiNo, Brushes.Black, fPlotXPic, fLeftTop_ForPic_YPosition - nWriteBSPrintY_2)

                '*************************************************************
                '*** Serial No plotting ***
                '*************************************************************
                Dim nSerialNo As String = ""

                'The layout intervals of serial number
                Dim nLeftTop_Y_Interval As Integer = 10
                ' Inset of the serial label from the cell's top-left corner: 10 pixels for one
                ' machine, 5 for two, 2 for more.
                If nMachineNum = 2 Then
                    nLeftTop_Y_Interval = 5
                ElseIf nMachineNum > 2 Then
                    nLeftTop_Y_Interval = 2
                End If

                If Me._aryMachineInfo.Count = 0 Then
                    ' With no machine list, the label is TxtSerialNo's text. Cutting it at its
                    ' first "(" requires that text to contain one; otherwise Substring throws and
                    ' the outer handler closes the form.
                    pictureGraphics.DrawString(TxtSerialNo.Text, fontMaxMin, Brushes.Black, fLeftTop_XPosition - nLeftMargin + nLeftTop_Y_Interval, fLeftTop_YPosition - nTopMargin + nLeftTop_Y_Interval)
                    'Pic
                    picGraphics.DrawString(TxtSerialNo.Text, fontMaxMin, Brushes.Black, fLeftTop_ForPic_XPosition - nLeftMargin + nLeftTop_Y_Interval, fLeftTop_ForPic_YPosition - nTopMargin + nLeftTop_Y_Interval)
                    nSerialNo = Trim(_TxtSerialNo.Text.Substring(0, TxtSerialNo.Text.IndexOf("(")))
                Else
                    pictureGraphics.DrawString(CStr(Me._aryMachineInfo(n)), fontMaxMin, Brushes.Black, fLeftTop_XPosition - nLeftMargin + nLeftTop_Y_Interval, fLeftTop_YPosition - nTopMargin + nLeftTop_Y_Interval)
                    'Pic
                    picGraphics.DrawString(CStr(Me._aryMachineInfo(n)), fontMaxMin, Brushes.Black, fLeftTop_ForPic_XPosition - nLeftMargin + nLeftTop_Y_Interval, fLeftTop_ForPic_YPosition - nTopMargin + nLeftTop_Y_Interval)
                    ' The list entry is cut at its first "(" and trimmed, so "S01 (x)" gives
                    ' "S01". That serial forms the PNG name: base directory + QCChartImage + (n +
                    ' 1) + "_" + serial + ".png", so the first machine's file name ends with
                    ' "1_S01.png".
                    nSerialNo = Trim(CStr(Me._aryMachineInfo(n)).Substring(0, CStr(Me._aryMachineInfo(n)).IndexOf("(")))
                End If

                ' Get the output file name of the chart image
                Dim graphPicFileName As String = System.AppDomain.CurrentDomain.BaseDirectory & QCChartImage & (n + 1) & "_" & nSerialNo & ".png"
                ' Chart image output
                picBitmap.Save(graphPicFileName, System.Drawing.Imaging.ImageFormat.Png)
                'Close bitmap
                picBitmap.Dispose()
                'Close graphics
                picGraphics.Dispose()

            Next n
            '////////Drawing process of each machine(loop) (end)

            pictureGraphics.Dispose()
            ' The pens, brushes and fonts are shared by every machine pass, so they are released
            ' only once, after the loop.
            DisposeAll(penBlack, penBaseLineProduct, penBaseLineDate, penHorizontalLine, penLimit, penLow, penNormal, penHigh, penSeparate, _
                       sbBrushLow, sbBrushNormal, sbBrushHigh, sbBrushAlarm, sbBrushSunday, sbBrushSaturday, _
                       fontTotalScale, fontLimitScale, fontUnit, fontKikiNo, fontMaxMin)
            ' The composite becomes visible only here, after every machine has been drawn and
            ' saved.
            ReplaceImage(PicGraph, picBoxBitmap)

        Catch ex As Exception
            'Output log of an error
            LogLib.LogWriter.WriteActionLog(CommonConst.OP_ERROR_DB, _
                                            CLASS_NAME, _
                                            System.Diagnostics.EventLogEntryType.Error, _
                                            ex.Message)
            'Output operation log 
            QCCommon.OutputLog(CLASS_NAME, "UpdateGraph", ErrorLevel.ErrorLevel1, "Graph drawing process error" & ex.Message)
            'Error message
            QC.Common.MSGB.ShowErrorMSGBox("Graph drawing process error" & ex.Message, Nothing)
            ' Any unexpected error during drawing closes the form after it has been logged and
            ' shown.
            Me.Close()
        End Try

    End Sub

End Class
