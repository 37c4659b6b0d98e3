' Renders the enlarged quality-control chart for one machine into an off-screen bitmap and passes
' it to ReplaceImage with PicGraphDisp. ShowGraphExpFull loads the machine's records for the
' _startDate to _endDate range through QCDB. It draws a day grid whose labelling gets sparser as
' the span grows. It stacks the three reagent series (LOW, NORMAL, HIGH) in separate bands of one
' shared Y scale by adding a fixed offset to each value before scaling. Each series is drawn as
' dots joined by lines, with pass/NG colouring and short ticks at each record's limits, and the
' running counts feed a right-aligned legend.
Imports LogLib
Imports QC.Common
Imports QC.QCCommon

Partial Public Class FrmQCGraph
    Inherits Form

#Region "Enhanced graph print process"

    ''' <summary>
    ''' Display graph with one machine (Normal)
    ''' </summary>
    ''' <param name="nGraphNo">Graph No</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub ShowGraphExpFull(ByVal nGraphNo As Integer)

        ' Declared outside the Try so the Catch can dispose whatever was created before a failure;
        ' both stay Nothing until the GDI setup step.
        Dim oBitmap As System.Drawing.Bitmap = Nothing
        Dim oGraph As Graphics = Nothing
        Try

            ' dsGraph is filled by GetQCDataList below, and dvGraph is reused for all three series
            ' by changing only its RowFilter.
            Dim dsGraph As New DataSet
            Dim dvGraph As New DataView
            Dim oQCDB As New QCDB
            ' Return code of GetQCDataList; only QCDB.DB_RET_ERR is treated as a failure, and any
            ' other value goes on to drawing.
            Dim ngRetGetDayData As Integer
            ' Date of the current plot
            Dim dtmpDate As DateTime

            ' Inclusive number of days shown, which is also the number of equal-width day columns
            ' on the X axis; the first to the seventh of a month gives 6 + 1 = 7.
            Dim daySpan As Integer

            ' Start date
            Dim StartDate As DateTime = DateTime.Parse(DateConvert(_startDate, True))
            ' End date
            Dim EndDate As DateTime = DateTime.Parse(DateConvert(_endDate, True))

            ' Judgement of the current dot (0: pass, 1: NG)
            Dim oldDotValue As Integer
            ' Judgement of the previous dot
            Dim oldDotVal1 As Integer

            'Plot count(LOW counting)
            Dim nPlot_L As Integer = 0

            'Plot count(NORMAL counting)
            Dim nPlot_N As Integer = 0

            'Plot count(HIGH counting)
            Dim nPlot_H As Integer = 0

            'Plot count(NG Count of LOW)
            Dim nPlot_NG_L As Integer = 0

            'Plot count(NG Count of NORMAL)
            Dim nPlot_NG_N As Integer = 0

            'Plot count(NG Count of HIGH)
            Dim nPlot_NG_H As Integer = 0

            'Plot count(NG Count Of Combination)
            Dim nPlot_NG_Ct As Integer = 0

            'Day index of the measured day
            Dim nDayCount As Integer

            'StringFormat
            Dim sf As New StringFormat

            'Text dimensions
            Dim szStr As New SizeF

            ' Working strings reused across the axis, series and legend sections; strActText holds
            ' axis captions first, then each record's shifted measurement value.
            Dim strActText As String
            Dim strYoubi As String
            Dim strElemDate As String
            Dim strElemTime As String
            Dim sLowerLimit As String
            Dim sUpperLimit As String
            Dim strNameL As String
            Dim strNameN As String
            Dim strNameH As String

            'Calculate the difference of day from the starting date and the ending date
            daySpan = DateDiff(DateInterval.Day, StartDate _
             , EndDate) + 1

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '配置
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim dMarginY As Single
            ' The plot rectangle sits 60 px from the left, 20 px from the right, 50 px from the
            ' top and 40 px from the bottom of the picture box; the top margin holds the unit
            ' caption and legend, the bottom one the date labels.
            Dim dGraphMarginX As Single
            Dim dGraphMarginRL As Single
            Dim dGraphMarginY As Single
            ' Font family shared by every Font created below.
            Dim sGraphFont As String

            'Range Y
            Dim nRangeY_Regular As Integer

            'Margin : TOP
            dMarginY = 50           'TOP

            'Margin : LEFT
            dGraphMarginX = 60      'LEFT

            'Margin : RIGHT
            dGraphMarginRL = 20     'RIGHT

            'Margin : BOTTOM
            dGraphMarginY = 40      'BOTTOM

            'Number of divisions of Y
            nRangeY_Regular = 6

            'Font
            sGraphFont = "Meiryo"

            'Range of HIGH
            Dim nRangeMax_H As Integer = 750
            Dim nRangeMin_H As Integer = 0
            Dim nRangeStep_H As Integer = 125
            ' Each series is shifted by its offset and then divided by its own maximum, so every
            ' series uses the full plot height but lands in its own band; HIGH values from 200 to
            ' 450 fill the top third, e.g. 325 + 300 = 625 and 625 / 750 = 5/6 of the height, the
            ' first grid line.
            Dim nOffsetY_H As Integer = 300

            'Range of NORMAL
            Dim nRangeMax_N As Integer = 240
            Dim nRangeMin_N As Integer = 0
            Dim nRangeStep_N As Integer = 40
            ' NORMAL is not shifted and uses a maximum of 240, so values from 80 to 160 fill the
            ' middle third and 120 sits exactly on the half-height line.
            Dim nOffsetY_N As Integer = 0

            'Range of LOW
            Dim nRangeMax_L As Integer = 120
            Dim nRangeMin_L As Integer = 0
            Dim nRangeStep_L As Integer = 20
            ' LOW is shifted down by 25 against a maximum of 120, so values from 25 to 65 fill the
            ' bottom third; 45 becomes 20, which is 1/6 of the height, the lowest labelled line.
            Dim nOffsetY_L As Integer = -25

            'Size of dot
            Dim SizeofDot As Single = 10

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Arrange common variable
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Painting region of Width and Height
            Dim dPaintAreaW As Single = PicGraphDisp.Width - (dGraphMarginX + dGraphMarginRL)
            ' Size of the plot rectangle inside the margins; e.g. a 780 x 400 picture box gives
            ' 780 - 80 = 700 by 400 - 90 = 310.
            Dim dPaintAreaH As Single = PicGraphDisp.Height - (dMarginY + dGraphMarginY)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '変数配置
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Text display size
            Dim nGraphAxisTextSize As Integer = 9
            ' Size 9 is used for axis numbers, dates and the machine text; size 8 is used for the
            ' unit caption and the legend.
            Dim nGraphYaxisTextSize_1_2 As Integer = 8

            'Offset of the date labels
            Dim nXaxisLabelOffset As Integer = 5

            'Offset of X direction of the unit
            Dim drawUnitOffset As Integer = 0

            'Margin of the numerical labels of Y-axis
            Dim nMargNumYaxisLabel As Integer = 5

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Set up Graph object
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim penBorder As New Pen(Color.Black)
            ' penGridFine marks labelled day boundaries and odd Y divisions, and penDaylne marks
            ' unlabelled boundaries and sub-day lines; both get their dash style set before the
            ' grid loops.
            Dim penGridFine As New Pen(ColorTranslator.FromHtml("#999999"))
            Dim penDaylne As New Pen(ColorTranslator.FromHtml("#D9D9D9"))
            Dim penAxis As New Pen(ColorTranslator.FromHtml("#000000"))
            ' penAxis draws the solid band separators, and penGridCenter draws the lower and upper
            ' limit ticks of each record.
            Dim penGridCenter As New Pen(Color.Black)

            'Paint of Low data
            Dim penLow As New Pen(Color.Orange)

            'Paint of Norm data
            Dim penNORMAL As New Pen(Color.MediumPurple)

            'Paint of High data
            Dim penHigh As New Pen(Color.CornflowerBlue)

            ' Light grey at alpha 64, later drawn as a single vertical line as wide as the plot
            ' area so that it tints the whole plot background in one stroke.
            Dim penAreaTint As New Pen(Color.FromArgb(64, ColorTranslator.FromHtml("#E4E4E4")))

            Dim brushLowData As New SolidBrush(Color.Orange)
            Dim brushNORMALData As New SolidBrush(Color.MediumPurple)
            Dim brushHighData As New SolidBrush(Color.CornflowerBlue)
            ' Red fill used for any record whose pass flag is not 0, in every series, and for the
            ' legend's NG icon.
            Dim brushNG As New SolidBrush(Color.Red)
            ' The weekend colours are only used when the span is 19 days or less, where every day
            ' gets its own label.
            Dim brushSunday As New SolidBrush(ColorTranslator.FromHtml("#FF3300"))
            Dim brushSaturday As New SolidBrush(ColorTranslator.FromHtml("#0066FF"))

            'Numerical labels (Y-axis)
            Dim fntYaxisLabel As New Font(sGraphFont, nGraphAxisTextSize)

            'Unit (Y-axis)
            Dim fntYaxis As New Font(sGraphFont, nGraphYaxisTextSize_1_2)

            'Daily (X-axis)
            Dim fntXaxisLabel As New Font(sGraphFont, nGraphAxisTextSize)

            'Comment of legend
            Dim fntLegend As New Font(sGraphFont, nGraphYaxisTextSize_1_2)

            'Data of each machine
            Dim fntFacility As New Font(sGraphFont, nGraphAxisTextSize)

            'Setup GDI
            oBitmap = New System.Drawing.Bitmap(PicGraphDisp.Width, PicGraphDisp.Height)
            ' Everything is drawn onto this bitmap, which is handed on to the picture box only at
            ' the very end, so a failure part way never passes a half-drawn image on.
            oGraph = Graphics.FromImage(oBitmap)
            oGraph.Clear(Color.White)
            ' ClearType text with default smoothing for the frame and grid; smoothing is switched
            ' to antialias later for the series.
            oGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default
            'Outer border
            oGraph.DrawLine(penBorder, 0, 0, PicGraphDisp.Width, 0)
            ' The frame follows the bitmap edges; the right and bottom lines use Width - 1 and
            ' Height - 1 because the last visible pixel index is one less than the size.
            oGraph.DrawLine(penBorder, 0, 0, 0, PicGraphDisp.Height)
            oGraph.DrawLine(penBorder, PicGraphDisp.Width - 1, 0, PicGraphDisp.Width - 1, PicGraphDisp.Height)
            oGraph.DrawLine(penBorder, 0, PicGraphDisp.Height - 1, PicGraphDisp.Width - 1, PicGraphDisp.Height - 1)

            '==============================================
            ' 10-sensitivity graph
            '==============================================
            nPlot_NG_Ct = 0
            ' Per-series record counts and NG counts accumulated during the three passes and read
            ' back by the legend; nPlot_NG_Ct is the NG total over all series.
            nPlot_L = 0
            nPlot_NG_L = 0
            nPlot_N = 0
            nPlot_NG_N = 0
            nPlot_H = 0
            nPlot_NG_H = 0

            oGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default
            ' Loads every record of this graph's serial number for the date range into dsGraph;
            ' only Tables(0) is read afterwards, and it must carry REAGENT_TYPE, MEAS_DAY and
            ' MEAS_TIME for the filters and sort below.
            ngRetGetDayData = oQCDB.GetQCDataList(CStr(_arySerialNo(nGraphNo)) _
             , _startDate _
             , _endDate _
             , dsGraph)
            '''''''''''''''''''''''''''''''決定''''''''''''''''''''''''''''''''''''''''
            'Fatal error print
            If ngRetGetDayData = QCDB.DB_RET_ERR Then
                ' On a database error the message goes to both logs and to a message box, the
                ' graphics and bitmap are disposed, and the form closes instead of showing an
                ' empty chart.
                LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.QUANTITATION, CLASS_NAME, _
               EventLogEntryType.Error, QCDB.Message())
                OutputLog(CLASS_NAME, "ShowGraphExpFull", _
                ErrorLevel.ErrorLevel1, "Error occurred when obtaining quality control data." & _
                QCDB.Message())
                Call MSGB.ShowErrorMSGBox("Error occurred when obtaining quality control data." & _
                QCDB.Message(), Nothing)
                DisposeAll(oGraph, oBitmap)
                Close()
                Exit Sub
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Reference of common variable
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'X-method each (X-method/day-span)
            Dim perPlotW As Single = dPaintAreaW / daySpan

            '#0.2 Set up point of View 
            Dim pvX1 As Single = dGraphMarginX

            'Graph area is divided by total hour
            Dim pvY1 As Single = dMarginY
            ' Plot rectangle corners: (pvX1, pvY1) is the top-left and (pvX2, pvY2) the
            ' bottom-right, and every grid, dot and legend position below is measured from these.
            Dim pvY2 As Single = dMarginY + dPaintAreaH
            Dim pvX2 As Single = dGraphMarginX + dPaintAreaW

            'Day of the date label
            Dim nStartMonth As Integer

            'Flag
            Dim YTitle As String

            'Position of the current dot and the previous dot
            Dim dPlotX As Single
            Dim dPlotY As Single
            Dim oldPlotX As Single
            ' Previous record's dot centre, used for the connecting line and for redrawing that
            ' dot; these values carry over from one series pass into the next.
            Dim oldPlotY As Single

            'Position of the lower / upper limit marks
            Dim DotX As Single
            Dim DotY As Single
            Dim DotX2 As Single
            Dim DotY2 As Single
            Dim oldDotX As Single
            Dim oldDotY As Single
            Dim oldDotX2 As Single
            ' DotY and DotY2 hold the Y of the current record's lower and upper limit ticks, or -1
            ' when a limit could not be converted; the old copies keep them for the redraw of the
            ' previous record.
            Dim oldDotY2 As Single

            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default
            ' Frame of the plot rectangle itself, inside the margins.
            oGraph.DrawLine(penBorder, pvX1, pvY1, pvX2, pvY1)
            oGraph.DrawLine(penBorder, pvX1, pvY1, pvX1, pvY2)
            oGraph.DrawLine(penBorder, pvX2, pvY1, pvX2, pvY2)
            oGraph.DrawLine(penBorder, pvX1, pvY2, pvX2, pvY2)
            ' A pen as wide as the plot area, drawn down the vertical centre line, covers the
            ' rectangle from pvX1 to pvX2 with the tint.
            penAreaTint.Width = dPaintAreaW
            oGraph.DrawLine(penAreaTint, pvX1 + dPaintAreaW / 2, pvY1 _
             , pvX1 + dPaintAreaW / 2, pvY2)

            '#1.1.1  Display of X-axis
            penGridFine.DashStyle = Drawing2D.DashStyle.Dash
            penDaylne.DashStyle = Drawing2D.DashStyle.Dash

            ' One pass per day column; the branch on daySpan decides how densely days get labels
            ' and lines, so the labels thin out as the columns narrow.
            For plotCount As Integer = 0 To daySpan - 1
                ' Date of this column: StartDate plus plotCount days.
                dtmpDate = DateAdd(DateInterval.Day, plotCount, StartDate)
                Dim nDW As Integer
                Dim sngOffsetX As Single
                strElemDate = dtmpDate.ToString("M/d")
                ' The label width is measured here and used for centring: inside the column for
                ' spans up to 19 days, or on the column's left boundary for longer spans.
                szStr = oGraph.MeasureString(strElemDate, fntXaxisLabel, CInt(dPaintAreaW), sf)
                ' Centring offset within the day column; e.g. a 100 px column (700 px over 7 days)
                ' and a 30 px label give (100 - 30) / 2 = 35 px.
                sngOffsetX = (perPlotW - szStr.Width) / 2
                ' With Sunday as the first day, Weekday returns 1 for Sunday and 7 for Saturday,
                ' which the colour choices below test.
                nDW = Weekday(dtmpDate, FirstDayOfWeek.Sunday)
                strYoubi = GetYoubiString(dtmpDate)

                ' Takes the part after the slash in the M/d text, e.g. 3/16 gives 16, converted
                ' implicitly to an Integer; the long-span branches choose label days from it.
                nStartMonth = dtmpDate.ToString("M/d").Split("/"c)(1)

                '    Write Label
                '    If Less than 3 days.
                If daySpan <= 2 Then
                    ' Spans of one or two days: every day is labelled in its weekday colour and
                    ' gets a dashed boundary line plus seven minor lines.
                    If nDW = 1 Then
                        'Sunday
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , brushSunday _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    ElseIf nDW = 7 Then
                        'Saturday
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , brushSaturday _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    Else
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    End If

                    '    Vertical line
                    If plotCount > 0 Then
                        'Vertical solid line
                        oGraph.DrawLine(penGridFine _
                            , perPlotW * plotCount + pvX1 _
                            , pvY1 + 1 _
                            , perPlotW * plotCount + pvX1 _
                            , pvY2)
                    End If

                    'The image on the Minor line
                    For sCount As Integer = 1 To 7
                        ' Seven lines at eighths of the day column split each day into three-hour
                        ' parts (24 / 8), matching the time-of-day fraction used to place the
                        ' dots.
                        oGraph.DrawLine(penDaylne _
                            , perPlotW * plotCount + pvX1 + (perPlotW / 8) * sCount _
                            , pvY1 + 1 _
                            , perPlotW * plotCount + pvX1 + (perPlotW / 8) * sCount _
                            , pvY2)
                    Next

                    '3～19 days of graph
                ElseIf daySpan <= 19 Then
                    '    Write Label
                    If nDW = 1 Then
                        'Sunday
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , brushSunday _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    ElseIf nDW = 7 Then
                        'Satureday
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , brushSaturday _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    Else
                        ' Weekdays are labelled in black; at 3 to 19 days every day still gets a
                        ' label and a boundary line, but no minor lines.
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount + sngOffsetX _
                        , pvY2 + nXaxisLabelOffset)
                    End If
                    '    Vertical line
                    If plotCount > 0 Then
                        'Vertical solid line
                        oGraph.DrawLine(penGridFine _
                         , perPlotW * plotCount + pvX1 _
                         , pvY1 + 1 _
                         , perPlotW * plotCount + pvX1 _
                         , pvY2)
                    End If
                    '20～31 days of graph
                ElseIf daySpan <= 31 Then
                    ' Labels and solid lines fall on days 1, 6, 11, 16, 21 and 26; day 31 also
                    ' gives Mod 5 = 1 and is excluded, leaving it one day before the next label on
                    ' day 1. All other days get only a light dashed boundary.
                    If nStartMonth <> 31 And nStartMonth Mod 5 = 1 Then
                        ' From this branch on, the label is centred on the column's left boundary
                        ' by subtracting half its width, rather than centred within the column.
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount - szStr.Width / 2 _
                        , pvY2 + nXaxisLabelOffset)
                        'Vertical solid line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penGridFine _
                            , perPlotW * plotCount + pvX1 _
                            , pvY1 + 1 _
                            , perPlotW * plotCount + pvX1 _
                            , pvY2 - 1)
                        End If
                    Else
                        'Vertical line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penDaylne _
                             , perPlotW * plotCount + pvX1 _
                             , pvY1 + 1 _
                             , perPlotW * plotCount + pvX1 _
                             , pvY2 - 1)
                        End If
                    End If
                    '32～62 days of graph
                ElseIf daySpan <= 62 Then
                    ' Labels on days 1, 11 and 21 only; day 31 again satisfies the test and is
                    ' excluded.
                    If nStartMonth <> 31 And nStartMonth Mod 10 = 1 Then
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount - szStr.Width / 2 _
                        , pvY2 + nXaxisLabelOffset)
                        'Vertical solid line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penGridFine _
                            , perPlotW * plotCount + pvX1 _
                            , pvY1 + 1 _
                            , perPlotW * plotCount + pvX1 _
                            , pvY2 - 1)
                        End If
                    Else
                        'Vertical line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penDaylne _
                             , perPlotW * plotCount + pvX1 _
                             , pvY1 + 1 _
                             , perPlotW * plotCount + pvX1 _
                             , pvY2 - 1)
                        End If
                    End If
                    '63～93 days of graph
                ElseIf daySpan <= 93 Then
                    ' Labels on days 1 and 16 only; in this branch and the next, unlabelled days
                    ' get no vertical line at all.
                    If nStartMonth = 1 Or nStartMonth = 16 Then
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount - szStr.Width / 2 _
                        , pvY2 + nXaxisLabelOffset)
                        'Vertical solid line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penGridFine _
                            , perPlotW * plotCount + pvX1 _
                            , pvY1 + 1 _
                            , perPlotW * plotCount + pvX1 _
                            , pvY2 - 1)
                        End If
                    End If
                Else
                    ' Dots shrink to 8 px for spans over 93 days; the new size is used for all
                    ' plotting and for the legend, where the half-dot offset becomes 4.
                    SizeofDot = 8
                    ' Only the first day of each month is labelled.
                    If nStartMonth = 1 Then
                        oGraph.DrawString(dtmpDate.ToString("M/d") _
                        , fntXaxisLabel _
                        , Brushes.Black _
                        , pvX1 + perPlotW * plotCount - szStr.Width / 2 _
                        , pvY2 + nXaxisLabelOffset)
                        'Vertical solid line
                        If plotCount > 0 Then
                            oGraph.DrawLine(penGridFine _
                             , perPlotW * plotCount + pvX1 _
                             , pvY1 + 1 _
                             , perPlotW * plotCount + pvX1 _
                             , pvY2 - 1)
                        End If
                    End If
                End If
            Next

            penGridFine.DashStyle = Drawing2D.DashStyle.Dash
            ' Y grid at sevenths positions 0 to 6, each a sixth of the plot height apart; position
            ' 0 also carries the unit caption, and positions 0 and 6 lie on the frame and get no
            ' line.
            For sCount As Integer = 0 To nRangeY_Regular
                If sCount = 0 Then
                    ' A _UnitFlg of "1" selects mg/dL and any other value shows mmol/L; only the
                    ' caption changes, the scale numbers stay the same.
                    If _UnitFlg = "1" Then
                        'Y-axle unit
                        strActText = "mg/dL"
                    Else
                        'Y-axle unit
                        strActText = "mmol/L"
                    End If
                    szStr = oGraph.MeasureString(strActText, fntYaxis, CInt(dPaintAreaW), sf)
                    ' The unit caption is placed above and to the left of the plot's top-left
                    ' corner, with its right edge on pvX1.
                    oGraph.DrawString(strActText, fntYaxis, Brushes.Black, pvX1 - szStr.Width + drawUnitOffset, pvY1 - szStr.Height)
                End If

                'Out Of Range
                If Not (sCount = 0 Or sCount = nRangeY_Regular) Then
                    ' Even positions 2 and 4 are solid separators between the three bands; e.g.
                    ' HIGH 200 (500 / 750 = 2/3) and NORMAL 160 (160 / 240 = 2/3) both meet the
                    ' line at position 2.
                    If sCount Mod 2 = 0 Then
                        oGraph.DrawLine(penAxis _
                         , pvX1 + 1 _
                         , pvY1 + sCount * (dPaintAreaH / nRangeY_Regular) _
                         , pvX2 - 1 _
                         , pvY1 + sCount * (dPaintAreaH / nRangeY_Regular))
                    Else
                        ' Odd positions 1, 3 and 5 are the band centres, each labelled with the
                        ' raw value that maps there after its series offset: 325 for HIGH, 120 for
                        ' NORMAL and 45 for LOW.
                        strActText = ""
                        YTitle = ""
                        If sCount = 1 Then
                            strActText = "325"
                            YTitle = "[H]"
                        ElseIf sCount = 3 Then
                            strActText = "120"
                            YTitle = "[N]"
                        ElseIf sCount = 5 Then
                            strActText = "45"
                            YTitle = "[L]"
                        End If

                        ' Numerical labeling
                        If strActText.Length > 0 Then
                            ' The number is right-aligned 5 px left of the axis and vertically
                            ' centred on its grid line.
                            szStr = oGraph.MeasureString(strActText, fntYaxisLabel, CInt(dPaintAreaW), sf)
                            oGraph.DrawString(strActText _
                             , fntYaxisLabel _
                             , Brushes.Black _
                             , pvX1 - szStr.Width - nMargNumYaxisLabel _
                             , pvY1 - szStr.Height / 2 + (sCount * (dPaintAreaH / nRangeY_Regular)))
                            ' The band tag is drawn one division higher, so it sits at the top
                            ' edge of its band.
                            szStr = oGraph.MeasureString(YTitle, fntYaxisLabel, CInt(dPaintAreaW), sf)
                            oGraph.DrawString(YTitle _
                             , fntYaxisLabel _
                             , Brushes.Black _
                             , pvX1 - szStr.Width - nMargNumYaxisLabel _
                             , pvY1 + ((sCount - 1) * (dPaintAreaH / nRangeY_Regular)))
                        End If
                        'Draw fine count line
                        oGraph.DrawLine(penGridFine _
                         , pvX1 + 1 _
                         , pvY1 + sCount * (dPaintAreaH / nRangeY_Regular) _
                         , pvX2 - 1 _
                         , pvY1 + sCount * (dPaintAreaH / nRangeY_Regular))
                    End If
                End If
            Next

            ' Series lines and dots are antialiased; the limit ticks switch back to Default while
            ' they are drawn and then restore this.
            oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            '======================================================================
            ' 10-Sensitivity graph
            '======================================================================
            '1.0[LOW]
            dvGraph.Table = dsGraph.Tables(0)
            ' REAGENT_TYPE 1, 2 and 3 select LOW, NORMAL and HIGH. The previous-dot variables are
            ' shared by all three passes, and the plot count checks stop the first drawn record of a series
            ' from joining the last point of the series before.
            dvGraph.RowFilter = "REAGENT_TYPE = " & 1
            ' Sorting by day and then time makes each connecting line run to the next record in
            ' time order, left to right.
            dvGraph.Sort = "MEAS_DAY, MEAS_TIME"
            If dvGraph.Count > 0 Then
                For i As Integer = 0 To dvGraph.Count - 1
                    ' A fresh QCDataInfo for each row, filled from the DataRow by SetQCDataInfo.
                    Dim QCDataInfo As New QCDB.QCDataInfo()
                    'Get data of quality control
                    oQCDB.SetQCDataInfo(dvGraph.Item(i).Row, QCDataInfo)

                    'Fetch data
                    strActText = QCDataInfo.MeasValue
                    sLowerLimit = QCDataInfo.LowerLimit
                    sUpperLimit = QCDataInfo.UpperLimit
                    strElemDate = QCDataInfo.MeasDay
                    strElemTime = QCDataInfo.MeasTime
                    ' A QCPass of 0 means pass; any other value is drawn red, but only a value of
                    ' exactly 1 is counted as NG.
                    oldDotValue = QCDataInfo.QCPass
                    ''Side by Side display
                    strActText = CStr(CDbl(strActText) + nOffsetY_L)

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Find out coordinates on current element and previous element
                    Try
                        ' Any failure from here on in this record skips only this record and
                        ' leaves the counters and previous-point values untouched, so the next
                        ' record joins to the last one drawn.
                        dtmpDate = DateTime.Parse(QCDataInfo.MeasDayConv)
                        ' Whole days since the start date give the column index; e.g. with 100 px
                        ' columns, a record on the third day whose time gives 43200 seconds lands
                        ' at pvX1 + 200 + 50.
                        nDayCount = DateDiff(DateInterval.Day, StartDate, dtmpDate)

                        'X-addendum: g-crate per plot (one day) + (second /(24*60*60))*(per plot X length)
                        dPlotX = pvX1 + perPlotW * nDayCount _
                         + (GetSecond(strElemTime) * perPlotW / 86400.0!)
                        'Y- subtraction : start for upside, and take off maxY by using rerative y position
                        dPlotY = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                         * CDbl(strActText) / nRangeMax_L), Single)
                        'Draw the joint line
                        If nPlot_L > 0 Then
                            'Draw the joint line of the previous dot
                            oGraph.DrawLine(penLow, oldPlotX, oldPlotY, dPlotX, dPlotY)
                        End If

                        ' Judgement of passing and the drawing.
                        If oldDotValue = 0 Then
                            ' The dot is centred on the point by shifting it half its size,
                            ' rounded up: 5 px for the default 10 px dot, 4 px for the 8 px dot.
                            oGraph.FillEllipse(brushLowData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        Else
                            oGraph.FillEllipse(brushNG, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        End If

                        'V line display of lower / upper limit of DotX, DotY
                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' X-axis left edge position (dot position - size of dot)
                        Try
                            ' The tick starts half a dot left of the point and is one dot wide, so
                            ' it crosses the dot's column at the limit's height; the limit gets
                            ' the same offset and scale as the value.
                            DotX = dPlotX - SizeofDot / 2
                            ' Lower limit draw the line to the left by way width + cross
                            sLowerLimit = CStr(CDbl(sLowerLimit) + nOffsetY_L)
                            ' Same mapping as the dot: the bottom of the plot minus the shifted
                            ' limit's share of the LOW maximum; e.g. a lower limit of 35 becomes
                            ' 10 and sits 1/12 of the height above the bottom.
                            DotY = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                             * CDbl(sLowerLimit) / nRangeMax_L), Single)
                            oGraph.DrawLine(penGridCenter, DotX, DotY, DotX + SizeofDot, DotY)
                        Catch ex As Exception
                            ' -1 marks a missing or non-numeric limit, so that when this record is
                            ' redrawn as the previous one its tick is skipped.
                            DotY = -1
                        End Try

                        'X-axis left edge position (dot position - size of dot)
                        Try
                            DotX2 = dPlotX - SizeofDot / 2
                            ' Upper limit draw the line to the left by way width + cross
                            sUpperLimit = CStr(CDbl(sUpperLimit) + nOffsetY_L)
                            ' The upper tick uses the same formula; e.g. an upper limit of 55
                            ' becomes 30, a quarter of the height above the bottom.
                            DotY2 = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                             * CDbl(sUpperLimit) / nRangeMax_L), Single)
                            oGraph.DrawLine(penGridCenter, DotX2, DotY2, DotX2 + SizeofDot, DotY2)
                        Catch ex As Exception

                            ' Same -1 marker for an upper limit that could not be converted.
                            DotY2 = -1
                        End Try

                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                        '2 times or more
                        If nPlot_L > 0 Then
                            ' The previous dot and its ticks are painted again so they sit on top
                            ' of the connecting line just drawn into them; without this, the line
                            ' would cross over the previous dot.
                            If oldDotVal1 = 0 Then
                                oGraph.FillEllipse(brushLowData, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            Else
                                oGraph.FillEllipse(brushNG, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            End If

                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default
                            Try
                                ' Lower limit draw the line to the left by way width + cross
                                If oldDotY >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX, oldDotY, oldDotX + SizeofDot, oldDotY)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                ' Upper limit draw the line to the left by way width + cross
                                If oldDotY2 >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX2, oldDotY2, oldDotX2 + SizeofDot, oldDotY2)
                                End If
                            Catch ex As Exception

                            End Try
                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        End If
                        ' State handed on to the next record: its pass flag, dot centre and tick
                        ' positions.
                        oldDotVal1 = oldDotValue
                        oldPlotX = dPlotX
                        oldPlotY = dPlotY

                        oldDotX = DotX
                        oldDotY = DotY
                        oldDotX2 = DotX2
                        oldDotY2 = DotY2

                        ' Counted only once the record has got this far; the legend shows nPlot_L
                        ' minus nPlot_NG_L as the Low pass count.
                        nPlot_L = nPlot_L + 1
                        'Number of trouble count
                        If oldDotValue = 1 Then
                            nPlot_NG_L = nPlot_NG_L + 1
                            nPlot_NG_Ct = nPlot_NG_Ct + 1
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If

            'NORMAL
            dvGraph.Table = dsGraph.Tables(0)
            ' Same steps as the LOW pass with NORMAL's offset 0, maximum 240 and the purple pen
            ' and brush; e.g. a value of 120 maps to half the plot height.
            dvGraph.RowFilter = "REAGENT_TYPE = " & 2
            dvGraph.Sort = "MEAS_DAY, MEAS_TIME"
            If dvGraph.Count > 0 Then
                For i As Integer = 0 To dvGraph.Count - 1
                    Dim QCDataInfo As New QCDB.QCDataInfo()
                    'Get data of quality control
                    oQCDB.SetQCDataInfo(dvGraph.Item(i).Row, QCDataInfo)

                    'Fetch data
                    strActText = QCDataInfo.MeasValue
                    sLowerLimit = QCDataInfo.LowerLimit
                    sUpperLimit = QCDataInfo.UpperLimit
                    strElemDate = QCDataInfo.MeasDay
                    strElemTime = QCDataInfo.MeasTime
                    oldDotValue = QCDataInfo.QCPass

                    ''Side by Side display
                    strActText = CStr(CDbl(strActText) + nOffsetY_N)

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Find out coordinates on current element and previous element
                    Try
                        ' As in the LOW pass, a failure in this block skips only this record
                        ' without touching the counters or previous-point state.
                        dtmpDate = DateTime.Parse(QCDataInfo.MeasDayConv)
                        nDayCount = DateDiff(DateInterval.Day, StartDate, dtmpDate)

                        'X-addendum: g-crate per plot (one day) + (second /(24*60*60))*(per plot X length)
                        dPlotX = pvX1 + perPlotW * nDayCount _
                         + (GetSecond(strElemTime) * perPlotW / 86400.0!)
                        'Y- subtraction : start for upside, and take off maxY by using rerative y position
                        dPlotY = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                         * CDbl(strActText) / nRangeMax_N), Single)
                        'Draw the joint line
                        If nPlot_N > 0 Then
                            'Draw the joint line of the previous dot
                            oGraph.DrawLine(penNORMAL, oldPlotX, oldPlotY, dPlotX, dPlotY)
                        End If

                        ' Judgement of passing and the drawing.
                        If oldDotValue = 0 Then
                            ' Pass dots in purple, and any other pass flag in red.
                            oGraph.FillEllipse(brushNORMALData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        Else
                            oGraph.FillEllipse(brushNG, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        End If

                        'V line display of lower / upper limit of DotX, DotY
                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        'X-axis left edge position (dot position - size of dot)
                        Try
                            DotX = dPlotX - SizeofDot / 2
                            ' Lower limit draw the line to the left by way width + cross
                            sLowerLimit = CStr(CDbl(sLowerLimit) + nOffsetY_N)
                            ' NORMAL limits are plotted unshifted; e.g. limits of 100 and 140 give
                            ' ticks at 100/240 and 140/240 of the height above the bottom.
                            DotY = pvY1 + dPaintAreaH _
                             - CType((dPaintAreaH * CDbl(sLowerLimit) / nRangeMax_N), Single)
                            oGraph.DrawLine(penGridCenter, DotX, DotY, DotX + SizeofDot, DotY)
                        Catch ex As Exception
                            DotY = -1
                        End Try

                        'X-axis left edge position (dot position - size of dot)
                        Try
                            DotX2 = dPlotX - SizeofDot / 2
                            ' Upper limit draw the line to the left by way width + cross
                            sUpperLimit = CStr(CDbl(sUpperLimit) + nOffsetY_N)
                            DotY2 = pvY1 + dPaintAreaH _
                             - CType((dPaintAreaH * CDbl(sUpperLimit) / nRangeMax_N), Single)
                            oGraph.DrawLine(penGridCenter, DotX2, DotY2, DotX2 + SizeofDot, DotY2)
                        Catch ex As Exception

                            ' -1 again stops the upper tick from being redrawn with the previous
                            ' dot.
                            DotY2 = -1
                        End Try

                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                        '2 times or more
                        If nPlot_N > 0 Then
                            If oldDotVal1 = 0 Then
                                ' The previous NORMAL dot is redrawn over the joining line, as in
                                ' the LOW pass.
                                oGraph.FillEllipse(brushNORMALData, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            Else
                                oGraph.FillEllipse(brushNG, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            End If

                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default

                            Try
                                ' Lower limit draw the line to the left by way width + cross
                                If oldDotY >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX, oldDotY, oldDotX + SizeofDot, oldDotY)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                ' Upper limit draw the line to the left by way width + cross
                                If oldDotY2 >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX2, oldDotY2, oldDotX2 + SizeofDot, oldDotY2)
                                End If
                            Catch ex As Exception

                            End Try
                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        End If
                        oldDotVal1 = oldDotValue
                        oldPlotX = dPlotX
                        oldPlotY = dPlotY

                        oldDotX = DotX
                        oldDotY = DotY
                        oldDotX2 = DotX2
                        oldDotY2 = DotY2

                        ' The Normal pass count in the legend is nPlot_N minus nPlot_NG_N.
                        nPlot_N = nPlot_N + 1
                        'Number of trouble count
                        If oldDotValue = 1 Then
                            nPlot_NG_N = nPlot_NG_N + 1
                            nPlot_NG_Ct = nPlot_NG_Ct + 1
                        End If

                    Catch ex As Exception
                    End Try
                Next
            End If


            '3.0[HIGH]
            dvGraph.Table = dsGraph.Tables(0)
            ' The HIGH pass uses offset 300, maximum 750 and the blue colours; e.g. a value of 200
            ' becomes 500 and sits two thirds up the plot, on the upper band separator.
            dvGraph.RowFilter = "REAGENT_TYPE = " & 3
            dvGraph.Sort = "MEAS_DAY, MEAS_TIME"
            If dvGraph.Count > 0 Then
                For i As Integer = 0 To dvGraph.Count - 1
                    Dim QCDataInfo As New QCDB.QCDataInfo()
                    'Get data of quality control
                    oQCDB.SetQCDataInfo(dvGraph.Item(i).Row, QCDataInfo)

                    'Fetch data
                    strActText = QCDataInfo.MeasValue
                    sLowerLimit = QCDataInfo.LowerLimit
                    sUpperLimit = QCDataInfo.UpperLimit
                    strElemDate = QCDataInfo.MeasDay
                    strElemTime = QCDataInfo.MeasTime
                    oldDotValue = QCDataInfo.QCPass

                    ''Side by Side display
                    strActText = CStr(CDbl(strActText) + nOffsetY_H)

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Find out coordinates on current element and previous element
                    Try
                        ' As in the other passes, a failure in this block skips only this record.
                        dtmpDate = DateTime.Parse(QCDataInfo.MeasDayConv)
                        nDayCount = DateDiff(DateInterval.Day, StartDate, dtmpDate)

                        'X-addendum: g-crate per plot (one day) + (second /(24*60*60))*(per plot X length)
                        dPlotX = pvX1 + perPlotW * nDayCount _
                         + (GetSecond(strElemTime) * perPlotW / 86400.0!)
                        'Y- subtraction : start for upside, and take off maxY by using rerative y position
                        dPlotY = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                         * CDbl(strActText) / nRangeMax_H), Single)
                        If nPlot_H > 0 Then
                            'Draw the joint line of the previous dot
                            oGraph.DrawLine(penHigh, oldPlotX, oldPlotY, dPlotX, dPlotY)
                        End If

                        ' Judgement of passing and the drawing.
                        If oldDotValue = 0 Then
                            oGraph.FillEllipse(brushHighData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        Else
                            oGraph.FillEllipse(brushNG, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                             , CSng(dPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                        End If

                        'V line display of lower / upper limit of DotX, DotY
                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        'X-axis left edge position (dot position - size of dot)
                        Try
                            DotX = dPlotX - SizeofDot / 2
                            ' Lower limit draw the line to the left by way width + cross
                            sLowerLimit = CStr(CDbl(sLowerLimit) + nOffsetY_H)
                            ' HIGH limits get the same +300 shift; a limit of 450 becomes 750 and
                            ' lands on the top edge of the plot.
                            DotY = pvY1 + dPaintAreaH - CType((dPaintAreaH _
                             * CDbl(sLowerLimit) / nRangeMax_H), Single)
                            oGraph.DrawLine(penGridCenter, DotX, DotY, DotX + SizeofDot, DotY)
                        Catch ex As Exception
                            DotY = -1
                        End Try

                        'X-axis left edge position (dot position - size of dot)
                        Try
                            DotX2 = dPlotX - SizeofDot / 2
                            ' Upper limit draw the line to the left by way width + cross
                            sUpperLimit = CStr(CDbl(sUpperLimit) + nOffsetY_H)
                            DotY2 = pvY1 + dPaintAreaH _
                             - CType((dPaintAreaH * CDbl(sUpperLimit) / nRangeMax_H), Single)
                            oGraph.DrawLine(penGridCenter, DotX2, DotY2, DotX2 + SizeofDot, DotY2)
                        Catch ex As Exception

                            DotY2 = -1
                        End Try

                        oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                        '2 times or more
                        If nPlot_H > 0 Then
                            If oldDotVal1 = 0 Then
                                ' The previous HIGH dot is redrawn over the joining line, as in
                                ' the LOW pass.
                                oGraph.FillEllipse(brushHighData, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            Else
                                oGraph.FillEllipse(brushNG, CSng(oldPlotX - Math.Ceiling(CDbl(SizeofDot / 2))) _
                                 , CSng(oldPlotY - Math.Ceiling(CDbl(SizeofDot / 2))), SizeofDot, SizeofDot)
                            End If

                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.Default

                            Try
                                ' Lower limit draw the line to the left by way width + cross
                                If oldDotY >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX, oldDotY, oldDotX + SizeofDot, oldDotY)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                ' Upper limit draw the line to the left by way width + cross
                                If oldDotY2 >= 0 Then
                                    oGraph.DrawLine(penGridCenter, oldDotX2, oldDotY2, oldDotX2 + SizeofDot, oldDotY2)
                                End If
                            Catch ex As Exception

                            End Try
                            oGraph.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        End If
                        oldDotVal1 = oldDotValue
                        oldPlotX = dPlotX
                        oldPlotY = dPlotY

                        oldDotX = DotX
                        oldDotY = DotY
                        oldDotX2 = DotX2
                        oldDotY2 = DotY2

                        ' The High pass count in the legend is nPlot_H minus nPlot_NG_H.
                        nPlot_H = nPlot_H + 1
                        'Number of trouble count
                        If oldDotValue = 1 Then
                            nPlot_NG_H = nPlot_NG_H + 1
                            nPlot_NG_Ct = nPlot_NG_Ct + 1
                        End If

                    Catch ex As Exception
                    End Try
                Next
            End If

            '1.1 Low count
            strNameL = "Low"

            ' 2.2 Normal count
            strNameN = "Normal"

            'High count
            strNameH = "High"

            ' The legend sits in the top margin, right-aligned to pvX2, as four dot-and-text
            ' entries: NG, Low, Normal and High. Dots go at pvY1 - 18 and text at pvY1 - 20.
            Dim nLastMargin As Integer = 18
            Dim nMargin As Integer = 20
            Dim nMargPlus As Integer = 2
            ' nMargSquare is the gap between entries, and nMargPlus divides the dot size for the
            ' half-dot centring offset.
            Dim nMargSquare As Integer = 20

            ' nRow counts the entries from this one to the right edge (4 for NG down to 1 for
            ' High). Each entry's left position comes from measuring its own text joined to all
            ' texts to its right, plus the dot widths and gaps of those entries.
            Dim nRow As Integer = 4

            '3.0 NG Count
            ' 3.1 Size of the text of NG count
            szStr = oGraph.MeasureString("NG (" & nPlot_NG_Ct & ")" _
             & strNameL & " (" & nPlot_L - nPlot_NG_L _
             & ")" & strNameN & " (" & nPlot_N - nPlot_NG_N _
             & ")" & strNameH & " (" & nPlot_H - nPlot_NG_H _
             & ")", fntLegend, CInt(dPaintAreaW), sf)

            ' 3.2 NG icon
            dPlotX = pvX2 - (szStr.Width + SizeofDot * nRow + nMargSquare * (nRow - 1) + SizeofDot * (nRow - 1))

            ' 3.3 Icon of NG
            oGraph.FillEllipse(brushNG, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / nMargPlus))) _
             , pvY1 - nLastMargin, SizeofDot, SizeofDot)

            ' 3.4 NG Text of the position to be drawn
            dPlotX = pvX2 - (szStr.Width + SizeofDot * (nRow - 1) + nMargSquare * (nRow - 1) _
             + SizeofDot * (nRow - 1))
            ' NG shows the total over all three series, while the other entries show passes only.
            oGraph.DrawString("NG (" & nPlot_NG_Ct & ")" _
             , fntLegend, Brushes.Black, dPlotX, pvY1 - nMargin)

            ' Low entry: the measured string now covers Low, Normal and High, and nRow 3 adds the
            ' dots and gaps of those three entries.
            nRow = 3
            ' 4.0 Lower Count
            ' 4.1 Size of text
            szStr = oGraph.MeasureString(strNameL & " (" & nPlot_L - nPlot_NG_L _
             & ")" & strNameN & " (" & nPlot_N - nPlot_NG_N _
             & ")" & strNameH & " (" & nPlot_H - nPlot_NG_H _
             & ")", fntLegend, CInt(dPaintAreaW), sf)

            ' 4.2 Lower icon
            dPlotX = pvX2 - (szStr.Width + SizeofDot * nRow + nMargSquare * (nRow - 1) + SizeofDot * (nRow - 1))

            ' 4.3 Icon of Low
            oGraph.FillEllipse(brushLowData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / nMargPlus))) _
             , pvY1 - nLastMargin, SizeofDot, SizeofDot)

            ' 4.4 Lower text of the position to be drawn
            dPlotX = pvX2 - (szStr.Width + SizeofDot * (nRow - 1) + nMargSquare * (nRow - 1) _
             + SizeofDot * (nRow - 1))
            ' Low shows passes only; e.g. 12 records with 2 NG show Low (10).
            oGraph.DrawString(strNameL & " (" & nPlot_L - nPlot_NG_L & ")" _
             , fntLegend, Brushes.Black, dPlotX, pvY1 - nMargin)

            ' Normal entry, two entries from the right edge.
            nRow = 2
            ' 5.0 Normal Count
            ' 5.1 Text size
            szStr = oGraph.MeasureString(strNameN & " (" & nPlot_N - nPlot_NG_N _
             & ")" & strNameH & " (" & nPlot_H - nPlot_NG_H _
             & ")", fntLegend, CInt(dPaintAreaW), sf)

            ' 5.2 Location of Normal of icon width
            dPlotX = pvX2 - (szStr.Width + SizeofDot * nRow + nMargSquare * (nRow - 1) + SizeofDot * (nRow - 1))

            ' 5.3 Normal Icon
            oGraph.FillEllipse(brushNORMALData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / nMargPlus))) _
             , pvY1 - nLastMargin, SizeofDot, SizeofDot)

            ' 5.4 Normal Text of the position to be drawn
            dPlotX = pvX2 - (szStr.Width + SizeofDot * (nRow - 1) + nMargSquare * (nRow - 1) _
             + SizeofDot * (nRow - 1))
            ' Normal shows nPlot_N minus nPlot_NG_N.
            oGraph.DrawString(strNameN & " (" & nPlot_N - nPlot_NG_N & ")" _
             , fntLegend, Brushes.Black, dPlotX, pvY1 - nMargin)

            ' With nRow = 1 the gaps drop out: the dot's position is pvX2 - (w + SizeofDot) and
            ' the text starts at pvX2 - w, so the High text ends at the plot's right edge with its
            ' dot just left of it.
            nRow = 1
            ' 6.0 High icon
            ' 6.1 High text size
            szStr = oGraph.MeasureString(strNameH & " (" & nPlot_H - nPlot_NG_H & ")" _
             , fntLegend, CInt(dPaintAreaW), sf)

            ' 6.2 High icon of width locations
            dPlotX = pvX2 - (szStr.Width + SizeofDot * nRow + nMargSquare * (nRow - 1) + SizeofDot * (nRow - 1))

            ' 6.3 High icon
            oGraph.FillEllipse(brushHighData, CSng(dPlotX - Math.Ceiling(CDbl(SizeofDot / nMargPlus))) _
             , pvY1 - nLastMargin, SizeofDot, SizeofDot)

            ' 6.4 High text of the position to be drawn
            dPlotX = pvX2 - (szStr.Width + SizeofDot * (nRow - 1) + nMargSquare * (nRow - 1) _
             + SizeofDot * (nRow - 1))
            ' High shows nPlot_H minus nPlot_NG_H.
            oGraph.DrawString(strNameH & " (" & nPlot_H - nPlot_NG_H & ")" _
             , fntLegend, Brushes.Black, dPlotX, pvY1 - nMargin)

            ' 6.5 Draw the machine information
            Dim nActLeftMargin As Integer = 10

            ' The machine description for this graph number goes in the top-left corner of the
            ' bitmap, 10 px in from both edges, because pvX1 - dGraphMarginX and pvY1 - dMarginY
            ' are both 0.
            oGraph.DrawString(CStr(_aryMachineInfo(nGraphNo)) _
             , fntFacility _
             , Brushes.Black _
             , pvX1 - dGraphMarginX + nActLeftMargin _
             , pvY1 - dMarginY + nActLeftMargin _
             )
            ' All pens, brushes and fonts are released here, since nothing is drawn after this
            ' point.
            DisposeAll(penBorder, penGridFine, penDaylne, penAxis, penGridCenter, penLow, penNORMAL, penHigh, penAreaTint, _
             brushLowData, brushNORMALData, brushHighData, brushNG, brushSunday, brushSaturday, _
             fntYaxisLabel, fntYaxis, fntXaxisLabel, fntLegend, fntFacility)
            ' Only the Graphics is disposed; the bitmap itself is kept and passed to ReplaceImage
            ' together with PicGraphDisp.
            oGraph.Dispose()
            ReplaceImage(PicGraphDisp, oBitmap)

        Catch ex As Exception
            ' Any error outside the per-record Try blocks ends here: ReplaceImage is not reached,
            ' and the error is logged and shown, but unlike the database-error path the form stays
            ' open.
            DisposeAll(oGraph, oBitmap)
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.QUANTITATION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            OutputLog(CLASS_NAME, "ShowGraphExpFull", ErrorLevel.ErrorLevel1 _
             , "Enhanced graph drawing process error" & ex.Message)
            MSGB.ShowErrorMSGBox("Enhanced graph drawing process error" & ex.Message, Nothing)
        End Try

    End Sub

#End Region

End Class
