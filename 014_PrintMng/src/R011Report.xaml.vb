' Builds a multi-page landscape report as a list of WPF Canvas pages, each holding up to 32 detail
' rows, which the caller fetches with GetCanvas. SetPrm stores the master record and the record
' list and at once runs MakeReportPage. MakeReportPage walks the records in order and starts a new
' canvas through SetHeader whenever a page is empty or full. It stacks one R011Row canvas per
' record under the column header, then draws the column rules with SetLine and the clinic footer
' before keeping the page. Layout is shared through fields: SetHeader sets HeaderEnd,
' HeaderHeight, DataHeaderHeight, RowWidth and HeaderWidth, GetRowCanvas advances RowEnd, and
' SetLine reads both, so a page's header must be built before its rows and its rules after them.
' Most failures are written to the action log and swallowed, not raised to the caller.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Public Class R011Report
    Implements IDisposable

    '******************************************************************************
    '* クラス(R011Report)
    '*
    '* <M>R011Report</M>クラス
    '*
    '* REMARKS: -
    '******************************************************************************
    Private Const CLASS_NAME As String = "R011Report"                                               '<COMMENT id="Member" >クラス名</COMMENT>
    ''' <summary>
    ''' Row slots per page: MakeReportPage breaks a page after this many slots and GetTotalPage
    ''' divides the record count by it, so 70 records give pages of 32, 32 and 6 rows.
    ''' </summary>
    Private Const PAGE_MAXROW As Integer = 32                                                       '<COMMENT id="Member" >明細最大行数</COMMENT>

    ''' <summary>
    ''' Width 1123 exceeds height 794, so every page canvas is landscape; 1123 × 794 is A4 at 96
    ''' units per inch turned sideways.
    ''' </summary>
    Private Const A4_WIDTH As Integer = 1123                                                        '<COMMENT id="Member" >用紙の幅ﾞ</COMMENT>
    Private Const A4_HEIGHT As Integer = 794                                                        '<COMMENT id="Member" >用紙の高ﾞ</COMMENT>


    ''' <summary>
    ''' Left edge shared by the page header, the column header, every row and the first vertical
    ''' rule; MakeReportPage copies it into RowLeft at each new page.
    ''' </summary>
    Private Const MARGIN_LEFT As Integer = 35                                                       '<COMMENT id="Member" >左の余白</COMMENT>
    ''' <summary>
    ''' Top of the page header; the column header starts at this plus HeaderHeight, which is 7 + 80
    ''' = 87 once R011ReportHeader.SetPrm has fixed its height at 80.
    ''' </summary>
    Private Const MARGIN_TOP As Integer = 7                                                         '<COMMENT id="Member" >上の余白</COMMENT>
    Private Const MARGIN_RIGHT As Integer = 15                                                      '<COMMENT id="Member" >右の余白</COMMENT>
    Private Const HEADER_MARGIN As Integer = 2                                                      '<COMMENT id="Member" >ヘッダーの間隔</COMMENT>
    Private Const FOOTER_HEIGHT As Integer = 80                                                     '<COMMENT id="Member" >フッダーの高さ</COMMENT>

    Private Const FOOTER_FONTSIZE As Integer = 12                                                   '<COMMENT id="Member" >フッダーのフォントサイズ</COMMENT>
    Private Const FOOTER_MARGIN_TOP As Integer = 12                                                 '<COMMENT id="Member" >フッダーの余白</COMMENT>


    ''' <summary>
    ''' SetLine adds the eleven column widths below in this order to place the vertical rules,
    ''' 35+120+75+110+130+70+70+70+150+70+150 = 1050 in all, so changing one width moves every rule
    ''' to its right.
    ''' </summary>
    Private Const NO_WIDTH As Integer = 35                                                          '<COMMENT id="Member" >NO欄の幅</COMMENT>
    Private Const ORDER_NO_WIDTH As Integer = 120                                                   '<COMMENT id="Member" >オーダ№欄の幅</COMMENT>
    Private Const ORDER_DATE_WIDTH As Integer = 75                                                  '<COMMENT id="Member" >オーダー発生日欄の幅</COMMENT>
    Private Const PATIENT_ID_WIDTH As Integer = 110                                                 '<COMMENT id="Member" >患者ID欄の幅</COMMENT>
    Private Const PATIENTNAME_WIDTH As Integer = 130                                                '<COMMENT id="Member" >氏名欄の幅</COMMENT>
    Private Const ORDER_STATUS_WIDTH As Integer = 70                                                '<COMMENT id="Member" >オーダー状態欄の幅</COMMENT>
    Private Const ORDER_TZ_WIDTH As Integer = 70                                                    '<COMMENT id="Member" >時点欄の幅</COMMENT>
    Private Const REGIST_KBN_WIDTH As Integer = 70                                                  '<COMMENT id="Member" >区分欄の幅</COMMENT>
    Private Const LAST_ACCESS_DATETIME_WIDTH As Integer = 150                                       '<COMMENT id="Member" >最終受付日時欄の幅</COMMENT>
    Private Const COMPLETE_STATUS_WIDTH As Integer = 70                                             '<COMMENT id="Member" >完了状態欄の幅</COMMENT>
    Private Const COMPLETE_DATETIME_WIDTH As Integer = 150                                          '<COMMENT id="Member" >完了日欄の幅</COMMENT>
    '****************************************
    Private HeaderWidth As Double                                                                   '<COMMENT id="Member" >ヘッダー幅</COMMENT>
    ''' <summary>
    ''' Y of the bottom edge of the column header: row slot 1 is placed here, and SetLine starts its
    ''' rules DataHeaderHeight above it.
    ''' </summary>
    Private HeaderEnd As Double                                                                     '<COMMENT id="Member" >ヘッダー終了位置</COMMENT>
    ''' <summary>
    ''' Height of the page header band as set by R011ReportHeader.SetPrm; SetDataHeader adds it to
    ''' MARGIN_TOP to find where the column header goes.
    ''' </summary>
    Private HeaderHeight As Double                                                                  '<COMMENT id="Member" >ヘッダー高さ</COMMENT>

    ''' <summary>
    ''' Taken from R011Header's own height in SetHeader; used to draw the rule under the column
    ''' header and to find the top of the vertical rules.
    ''' </summary>
    Private DataHeaderHeight As Double                                                              '<COMMENT id="Member" >処方＆注射ヘッダーの高さ</COMMENT>
    ''' <summary>
    ''' Taken from R011Header's own width; it is the length of the column header rules and of the
    ''' underline drawn inside each row canvas.
    ''' </summary>
    Private RowWidth As Double                                                                      '<COMMENT id="Member" >行の幅</COMMENT>

    Private RowLeft As Double                                                                       '<COMMENT id="Member" >開始位置</COMMENT>
    ''' <summary>
    ''' Bottom Y of the latest row placed by GetRowCanvas; SetLine runs each vertical rule down to
    ''' this value, so it must be read after the page's rows are added.
    ''' </summary>
    Private RowEnd As Double                                                                        '<COMMENT id="Member" >終了位置</COMMENT>


    ''' <summary>
    ''' Replaced by a new list on each MakeReportPage run and holds Nothing until the first run.
    ''' </summary>
    Private ReportList As List(Of Canvas)                                                           '<COMMENT id="Member" >印刷用ｷｬﾝﾊﾞｽ</COMMENT>
    ''' <summary>
    ''' Only ClinicName is read from it, for the footer text of every page.
    ''' </summary>
    Private MasterRec As Common.DataMasterDao.DataMaster                                            '<COMMENT id="Member" >マスターレコード</COMMENT>
    Private ReportData As List(Of Common.DataOrderRpt001Dao.Record)                                 '<COMMENT id="Member" >帳票データ配列</COMMENT>

    ''' <summary>
    ''' One instance is created in SetPrm and handed to every R011Row built for that run.
    ''' </summary>
    Private mclsPatientDao As Common.DataPatientDao
    ''' <summary>
    ''' Worked out once before the record loop, so every page header prints the same total.
    ''' </summary>
    Private TotalPage As Integer
    '******************************************************************************
    '* メソッド(Dispose)
    '*
    '* <M>Dispose</M> メソッドは、使用中のリソースを解放する処理
    '*
    '* REMARKS: -
    '*
    '* arguments:
    '* <P name="pcls" type="D">なし</P>
    '* returns  : なし
    '***** 変更履歴 *************************************************************
    '******************************************************************************
    '<METHOD id="Dispose" name="使用中のリソースを解放する処理">
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
    '</METHOD>

    '******************************************************************************
    ' * メソッド(SetPrm)
    ' *
    ' * <M>SetPrm</M> メソッドは、パラメータを設定する
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">prmMasterRec : マスターレコード</P>
    ' * <P name="pcls" type="D">mReportData  : 帳票データ配列</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Public Sub SetPrm(ByVal prmMasterRec As Common.DataMasterDao.DataMaster, ByVal mReportData As List(Of Common.DataOrderRpt001Dao.Record))
        ' Storing the inputs and building the pages happen in one call, so a second SetPrm
        ' replaces the data and rebuilds ReportList from scratch; a failure is only logged, and
        ' GetCanvas then returns whatever pages were finished.
        Try
            MasterRec = prmMasterRec
            mclsPatientDao = New Common.DataPatientDao
            ReportData = mReportData
            Call MakeReportPage()
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    '******************************************************************************
    ' * メソッド( MakeReportPage )
    ' *
    ' * <M>MakeReportPage</M> メソッドは、印刷データを設定します()
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">なし</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Public Sub MakeReportPage()
        Try


            ' A fresh list on each run, so pages from an earlier run are dropped, not appended to.
            ReportList = New List(Of Canvas)
            '************************************************
            '* ページングと印字管理処理　　　　　　　　　　　　　　
            '* NEW_PAGEのタイミング
            '* 1.最終行
            '*************************************************
            '1.ページの最終行の判定
            Dim isNewPage As Boolean = False                                                        '<COMMENT id="LocalVariable" >改頁フラグ</COMMENT>
            ' isNewSheet and isLastPage mark that the current page must get its footer and be
            ' kept; both are cleared whenever a new canvas is started.
            Dim isNewSheet As Boolean = False                                                       '<COMMENT id="LocalVariable" >改ページフラグ</COMMENT>
            Dim isLastPage As Boolean = False                                                       '<COMMENT id="LocalVariable" >データの最終行ﾌﾗｸﾞ</COMMENT>
            Dim isSetLine As Boolean                                                                '<COMMENT id="LocalVariable" >罫線フラグ</COMMENT>
            ' Holds the last index, not the count; an empty list gives -1, the loop body never
            ' runs and ReportList stays empty even though GetTotalPage reports 1.
            Dim MaxDataCount As Integer                                                             '<COMMENT id="LocalVariable" >明細数の件数</COMMENT>

            Dim pageCanvas As New Canvas                                                            '<COMMENT id="LocalVariable" > キャンパス</COMMENT>
            Dim IsFirstRow As Boolean                                                               '<COMMENT id="LocalVariable" > ヘッダーの指定</COMMENT>


            '行番号初期化
            Dim dtl_number As Integer = 0

            MaxDataCount = Me.ReportData.Count - 1                                          '最大明細数
            IsFirstRow = False
            ' The total must be known before the first header is drawn, because each page header
            ' prints it beside the page number.
            TotalPage = GetTotalPage()

            ' Becomes 1 on the first record, since it is incremented before each page header is
            ' built.
            Dim intPage As Integer = 0
            'ページ分繰り返し
            For intRecIdx As Integer = 0 To MaxDataCount

                isSetLine = False

                '1.ページの改頁行かの判定
                If dtl_number = 0 Or dtl_number >= PAGE_MAXROW Then       ' ヘッダー印刷 + 明細行印字
                    ' dtl_number is 0 only before the first record and equals PAGE_MAXROW only
                    ' after a full page, so record index 32, the 33rd record, opens page 2.
                    isNewPage = True

                Else
                    isNewPage = False

                End If

                'ヘッダーの印字(改頁時）
                If isNewPage Then
                    ' Page number passed to the header, counted from 1.
                    intPage = intPage + 1
                    RowLeft = MARGIN_LEFT
                    'キャンパス作成＆余白分ずらし
                    pageCanvas = New Canvas

                    ' Each page is its own canvas of the fixed landscape size; the header, rows,
                    ' rules and footer are all positioned on it in absolute units.
                    pageCanvas.Width = A4_WIDTH
                    pageCanvas.Height = A4_HEIGHT
                    '* ヘッダー情報（１ページ目＆改ページ時）
                    Call SetHeader(pageCanvas, intPage, ReportData(intRecIdx))

                    ' Reset so that the increment just below makes the first row on the new page
                    ' slot 1.
                    dtl_number = 0                                    ' 行数セット

                    isSetLine = False
                    isNewSheet = False
                    isLastPage = False
                    IsFirstRow = False
                End If

                'データ数インクリメント
                dtl_number = dtl_number + 1


                'データの印字
                Dim pn As Canvas
                ' dtl_number is the 1-based slot on this page and sets the row's Y; intRecIdx is
                ' the record's 0-based position in the whole list. A row that fails to build still
                ' uses up its slot, so that slot stays blank and the page still breaks after 32
                ' slots.
                pn = GetRowCanvas(dtl_number, ReportData(intRecIdx), intRecIdx)
                ' GetRowCanvas returns Nothing if a row fails to build. That row is left out, and
                ' page building goes on with the next one.
                If pn IsNot Nothing Then
                    pageCanvas.Children.Add(pn)
                End If

                ' A full page gets its rules and footer now; the next record then sees dtl_number
                ' at PAGE_MAXROW and starts a new canvas.
                If dtl_number = PAGE_MAXROW Then                     '最大明細数毎の改ページ
                    isSetLine = True
                    isNewSheet = True
                End If

                ' The last record closes its page whether full or not; with exactly 32 records
                ' both checks hold at index 31, yet the page is added only once below.
                If intRecIdx = MaxDataCount Then
                    isSetLine = True
                    isNewSheet = True
                    isLastPage = True
                End If

                ' もし１ページの最後の明細なら、罫線を表示する。
                If isSetLine Then
                    ' Drawn after the rows, so the rules end at RowEnd, the bottom of the last row
                    ' built on this page.
                    Call SetLine(pageCanvas)
                End If

                ' Both checks above set isNewSheet, so this holds exactly when the page is full or
                ' the record is the last one.
                If isNewSheet Or isLastPage Then     ' 表示データ最大行数 または 最終行の場合

                    'ページのフッダーに文言の設定
                    PrintMng.Common.Print.SetPageFooter(pageCanvas, HeaderWidth, FOOTER_HEIGHT, FOOTER_FONTSIZE, MARGIN_LEFT, MasterRec.ClinicName, FOOTER_FONTSIZE)

                    ' Pages are added in the order they are finished, so list order matches the
                    ' printed page numbers.
                    ReportList.Add(pageCanvas)

                End If


            Next
            '***END***ページ繰り返し処理ｶｯｺﾄｼﾞ***************************************


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    '******************************************************************************
    ' * メソッド（ SetLine ）
    ' *
    ' * <M>SetLine</M> メソッドは、明細行の罫線を設定します
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">prmCanvas : 帳票用キャンバス</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************

    Private Sub SetLine(ByRef prmCanvas As Canvas)

        ' Draws 12 vertical rules, one at RowLeft and one after each column width, from the top of
        ' the column header down to RowEnd. With RowLeft at 35 their X values are 35, 70, 190,
        ' 265, 375, 505, 575, 645, 715, 865, 935 and 1085.
        Try

            Dim intX As Double = RowLeft
            ' Any failure here or at a later step ends the method, so no rule to the right of the
            ' failing one is drawn on that page.
            Dim pn As Line = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            ' HeaderEnd minus DataHeaderHeight is the top edge of the column header, so the rules
            ' pass through the header cells as well as the rows.
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + NO_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + ORDER_NO_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + ORDER_DATE_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + PATIENT_ID_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + PATIENTNAME_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + ORDER_STATUS_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + ORDER_TZ_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + REGIST_KBN_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + LAST_ACCESS_DATETIME_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + COMPLETE_STATUS_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)

            intX = intX + COMPLETE_DATETIME_WIDTH
            pn = GetLine()
            pn.X1 = intX
            pn.X2 = intX
            pn.Y1 = HeaderEnd - DataHeaderHeight
            pn.Y2 = RowEnd
            prmCanvas.Children.Add(pn)


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    '******************************************************************************
    ' * メソッド( GetRowCanvas )
    ' *
    ' * <M>GetRowCanvas</M> メソッドは、明細行の帳票作成処理を行います
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">SetCount     : ページ内の行番号</P>
    ' * <P name="pcls" type="D">prmData      : 明細データ</P>
    ' * <P name="pcls" type="D">prmDataCount : 明細のインデックス</P>
    ' * returns  : 明細行のキャンバス
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Private Function GetRowCanvas(ByVal SetCount As Integer, ByVal prmData As Common.DataOrderRpt001Dao.Record, ByVal prmDataCount As Integer) As Canvas
        Try

            ' A new R011Row is built for each record and shares the patient DAO created in SetPrm.
            Dim obj As New R011Row(mclsPatientDao)                                                          '<COMMENT id="Varibale" >印刷コントロール</COMMENT>
            ' prmDataCount + 1 is the record's 1-based position in the whole list, so the first
            ' row of page 2 is given 33, not 1.
            obj.SetPrm(prmDataCount + 1, prmData)
            Dim rowCanvas As Canvas = obj.getcanvas()

            Dim RowTop As Double
            ' Y is the slot number times this row's own height, so rows line up only when every
            ' R011Row canvas has the same height; with height 20, slot 3 sits at HeaderEnd + 40.
            RowTop = HeaderEnd + (SetCount - 1) * (rowCanvas.Height)

            ' The underline is added in the row's own coordinates before the row is positioned, so
            ' it moves with the row.
            SetUnderLine(rowCanvas)
            ' Updated for each row built, so after the last row of a page it marks the page's
            ' lowest row edge for SetLine.
            RowEnd = RowTop + rowCanvas.Height
            Canvas.SetTop(rowCanvas, RowTop)
            Canvas.SetLeft(rowCanvas, RowLeft)

            Return rowCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ' Nothing tells MakeReportPage to skip adding this row; RowEnd keeps the value from
            ' the previous row.
            Return Nothing
        End Try
    End Function


    '******************************************************************************
    ' * メソッド（ SetUnderLine ）
    ' *
    ' * <M>SetUnderLine</M> メソッドは、明細行の下線を設定します
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">prmCanvas : 帳票用キャンバス</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************

    Private Sub SetUnderLine(ByRef prmCanvas As Canvas)

        Try

            ' Drawn from X 0 to RowWidth along the row canvas's bottom edge in row-local units;
            ' RowWidth must already hold the column header width set by SetHeader.
            Dim pn As Line = GetLine()
            pn.X1 = 0
            pn.X2 = RowWidth
            pn.Y1 = prmCanvas.Height
            pn.Y2 = prmCanvas.Height
            prmCanvas.Children.Add(pn)

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

        End Try
    End Sub

    '******************************************************************************
    ' * メソッド（ SetDataHeader ）
    ' *
    ' * <M>SetDataHeader</M> メソッドは、明細行のHeaderを設定します
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">prmCanvas : 帳票用キャンバス</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************

    Private Sub SetDataHeader(ByRef prmCanvas As Canvas)

        Try

            Dim RowTop As Double

            ' Uses the same position SetHeader gives the column header, MARGIN_TOP plus
            ' HeaderHeight; RowLeft, RowWidth, HeaderHeight and DataHeaderHeight must already hold
            ' values from SetHeader.
            RowTop = MARGIN_TOP + HeaderHeight

            Dim DataHeader As New R011Header()

            Canvas.SetLeft(DataHeader, RowLeft)
            Canvas.SetTop(DataHeader, RowTop)
            prmCanvas.Children.Add(DataHeader)

            ' HeaderEnd is recomputed from this header instance's own height, which moves where
            ' GetRowCanvas places slot 1 and where SetLine starts its rules.
            HeaderEnd = RowTop + DataHeader.Height

            Dim pn As Line = GetLine()
            pn.X1 = RowLeft
            pn.X2 = RowLeft + RowWidth
            pn.Y1 = RowTop
            pn.Y2 = RowTop
            prmCanvas.Children.Add(pn)

            pn = GetLine()
            pn.X1 = RowLeft
            pn.X2 = RowLeft + RowWidth
            pn.Y1 = RowTop + DataHeaderHeight
            pn.Y2 = RowTop + DataHeaderHeight
            prmCanvas.Children.Add(pn)

        Catch ex As Exception

            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

        End Try
    End Sub

    '******************************************************************************
    ' * メソッド( SetHeader )
    ' *
    ' * <M>SetHeader</M> メソッドは、ヘッダー部分の帳票作成を行うメソッド
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">prmCanvas : 帳票用キャンバス</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************

    Private Sub SetHeader(ByRef prmCanvas As Canvas, ByVal prmPageIdx As Integer, ByVal prmData As Common.DataOrderRpt001Dao.Record)

        ' The page header is created before the Try, so an exception from its constructor reaches
        ' MakeReportPage's handler and stops the build of every remaining page.
        Dim Header As New R011ReportHeader
        Dim RowTop As Double = MARGIN_TOP

        Try

            ' The Integer page values are converted to the String parameters implicitly;
            ' R011ReportHeader.SetPrm also fixes its size at 80 × 1053, which is read back below
            ' as HeaderHeight and HeaderWidth.
            Call Header.SetPrm(prmPageIdx, TotalPage)
            Canvas.SetLeft(Header, RowLeft)
            Canvas.SetTop(Header, RowTop)
            HeaderHeight = Header.Height
            ' The column header goes directly under the page header, at 7 + 80 = 87 by default.
            RowTop = RowTop + HeaderHeight
            prmCanvas.Children.Add(Header)
            Dim DataHeader As New R011Header()
            Canvas.SetLeft(DataHeader, RowLeft)
            Canvas.SetTop(DataHeader, RowTop)

            ' Row layout follows the column header's own size, so a change in R011Header's height
            ' or width moves every row, rule and underline.
            DataHeaderHeight = DataHeader.Height
            RowWidth = DataHeader.Width
            prmCanvas.Children.Add(DataHeader)

            ' Rule along the top edge of the column header.
            Dim pn As Line = GetLine()
            pn.X1 = RowLeft
            pn.X2 = RowLeft + RowWidth
            pn.Y1 = RowTop
            pn.Y2 = RowTop
            prmCanvas.Children.Add(pn)

            ' Rule along the bottom edge of the column header; it lies at the Y stored in
            ' HeaderEnd just below.
            pn = GetLine()
            pn.X1 = RowLeft
            pn.X2 = RowLeft + RowWidth
            pn.Y1 = RowTop + (DataHeaderHeight)
            pn.Y2 = RowTop + (DataHeaderHeight)
            prmCanvas.Children.Add(pn)

            ' With the default header this is 87 + DataHeaderHeight, the Y of row slot 1;
            ' Header.Width, read next, sets the footer width for the page.
            HeaderEnd = RowTop + DataHeaderHeight

            'ヘッダーの幅の取得
            HeaderWidth = Header.Width

            '****************************************
        Catch ex As Exception

            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)

        End Try

    End Sub

    '******************************************************************************
    ' * メソッド（ GetLine ）
    ' *
    ' * <M>GetLine</M> メソッドは、罫線を返します
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">なし</P>
    ' * returns  : 罫線
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Private Function GetLine() As Line
        Try
            ' Each call returns a new black line, 0.5 units thick, with no coordinates; callers
            ' set X1, X2, Y1 and Y2 before adding it to a canvas.
            Dim pn As New Line()
            pn.Stroke = Brushes.Black
            pn.StrokeThickness = 0.5

            Return pn
        Catch ex As Exception

            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ' Callers set properties on the result at once, so Nothing here makes them fail and
            ' log as well.
            Return Nothing
        End Try
    End Function

    '******************************************************************************
    ' * メソッド(GetTotalPage)
    ' *
    ' * <M>GetTotalPage</M> メソッドは、総ページ数を返します
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">なし</P>
    ' * returns  : 総ページ数
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Private Function GetTotalPage() As Integer
        Try
            Dim iTotalPage As Integer = 0
            Dim prmRow As Integer = PAGE_MAXROW

            ' Fewer than 32 records, including none, give 1 page; otherwise this is ceiling
            ' division, so 64 records give 2 pages and 65 give 3.
            If ReportData.Count < prmRow Then
                iTotalPage = 1
            Else

                iTotalPage = CInt(Math.Ceiling((CType(ReportData.Count, Double) / CType(prmRow, Double))))

            End If
            Return iTotalPage

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ' A failure gives 0, which every page header then prints as the total.
            Return 0
        End Try

    End Function

    '******************************************************************************
    ' * メソッド(GetCanvas)
    ' *
    ' * <M>GetCanvas</M> メソッドは、ページ単位のキャンバスを取得する処理
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">なし</P>
    ' * returns  : キャンバスの配列
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Public Function GetCanvas() As List(Of Canvas)
        Try
            ' Returns the list built by the latest MakeReportPage, or Nothing if it has never run;
            ' the caller gets the same list instance, not a copy.
            Return ReportList                                                                   'キャンバス配列の返却

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Return ReportList
        End Try
    End Function
End Class
