' Shows a quality-control summary grid in which each row aggregates one meter's measurements over
' a chosen period, with count, average, SD and CV for each of three reagent levels. The same rows
' can be exported to CSV or handed to an external print program. A caller passes the starting
' ward, serial, period and unit flag through SetGraphData before the form loads. Load then sizes
' the window, builds the grid columns and fills the ward, serial and period combo boxes, and
' setting the period combo last triggers the first UpdateGridData. While loading, a flag stops the
' ward and serial combo handlers from refreshing the grid; the header row is drawn in two halves
' by CellPainting and Paint so each four-column reagent group gets one shared title.
Imports QC.Common
Imports LogLib
Imports System.IO

Public Class FrmQCAggregateData

    ''' <summary>
    ''' Source name passed to every action-log and local-log call in this form.
    ''' </summary>
    Private Const CLASS_NAME As String = "FrmQCAggregateData"

#Region "定数宣言"
    ' QC集計一覧上部のタイトル
    Private Const TITLE0_QC_AGG_LIST_REAGENT As String = "Conc."      ' 試薬上部タイトル

    ' QC集計一覧のタイトル(見出し行)
    Private Const TITLE_QC_AGG_LIST_KEY As String = "KEY"
    ''' <summary>
    ''' Header texts for the grid columns. The N, Average, SD and CV texts are reused for all three
    ''' reagent groups, whose shared group titles are drawn separately in GridQCAggData_Paint.
    ''' </summary>
    Private Const TITLE_QC_AGG_LIST_BYOTO_NAME As String = "Ward"
    Private Const TITLE_QC_AGG_LIST_SERIAL_NO As String = "Serial number"
    Private Const TITLE_QC_AGG_LIST_MACHINE_NAME As String = "Meter ID"
    Private Const TITLE_QC_AGG_LIST_REAGENT_COUNT As String = "N"   ' 試薬タイプ名(出力分はタイトル)
    Private Const TITLE_QC_AGG_LIST_REAGENT_AVE As String = "Average"
    Private Const TITLE_QC_AGG_LIST_REAGENT_SD As String = "SD"
    Private Const TITLE_QC_AGG_LIST_REAGENT_CV As String = "CV"

    'CSV用の見出し
    Private Const TITLE_CSV_REAGENT_L As String = "(Conc.L)"
    ''' <summary>
    ''' Suffixes appended to the N, Average, SD and CV headers in the CSV, so that for example
    ''' Average plus (Conc.N) gives Average(Conc.N). The CSV has a single header line, so these
    ''' suffixes are what carry the group name there.
    ''' </summary>
    Private Const TITLE_CSV_REAGENT_N As String = "(Conc.N)"
    Private Const TITLE_CSV_REAGENT_H As String = "(Conc.H)"

    ''' <summary>
    ''' Title of the hidden trailing column 16.
    ''' </summary>
    Private Const TITLE_QC_AGG_LIST_DUMMY As String = "" ' ダミー

    ' QC集計一覧各行    
    Private Const COL_IDX_QC_AGG_LIST_KEY As Integer = 0
    ''' <summary>
    ''' Column indexes. They must stay equal to the order in which SetGridQCAggData adds the
    ''' columns, because cells and columns are later addressed by these numbers. Each reagent group
    ''' occupies four consecutive columns starting at 4, 8 and 12, which the Paint handler relies on
    ''' when it steps by REAGENT_TYPE_COUNT.
    ''' </summary>
    Private Const COL_IDX_QC_AGG_LIST_BYOTO_NAME As Integer = 1
    Private Const COL_IDX_QC_AGG_LIST_SERIAL_NO As Integer = 2
    Private Const COL_IDX_QC_AGG_LIST_MACHINE_NAME As Integer = 3
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT As Integer = 4
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_L_AVE As Integer = 5
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_L_SD As Integer = 6
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_L_CV As Integer = 7
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_N_COUNT As Integer = 8
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_N_AVE As Integer = 9
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_N_SD As Integer = 10
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_N_CV As Integer = 11
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_H_COUNT As Integer = 12
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_H_AVE As Integer = 13
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_H_SD As Integer = 14
    Private Const COL_IDX_QC_AGG_LIST_REAGENT_H_CV As Integer = 15
    Private Const COL_IDX_QC_AGG_LIST_DUMMY As Integer = 16
#End Region

#Region "内部変数定義"
    ''' <summary>
    ''' Numeric ward id. GetByotoID resets and recomputes it on each call, and Printout writes it
    ''' into the print record.
    ''' </summary>
    Private _byotoID As Integer
    Private _byotoName As String
    Private _serialNo As String
    ''' <summary>
    ''' Serial number text before its first space. It is set by SetGraphData and by GetSerialNo and
    ''' stored as SerialNo in the print record.
    ''' </summary>
    Private _serialNo2 As String
    ''' <summary>
    ''' Period bounds as yyyyMMdd strings when set by the period combo. They are used for the data
    ''' query, the period label and the print record.
    ''' </summary>
    Private _startDate As String
    Private _endDate As String
    Private _dataUpdateFlg As Boolean
    ''' <summary>
    ''' Ward settings from GetByotoInfo. With UseKbn "1", wards are listed from ByotoList; otherwise
    ''' the ward combo shows a single OFF entry. GetByotoID reads this object, so UpdateByotoList
    ''' must have run first.
    ''' </summary>
    Private _byotoInfo As QCDB.ByotoInfo
    ''' <summary>
    ''' Period combo index passed in by SetGraphData and applied last in QCInit.
    ''' </summary>
    Private _strDispKikanSelectedIndex As String
    ''' <summary>
    ''' A value of "1" sends the statistics to ToHalfAdjust with a second argument of 1; any other
    ''' value sends them to GetTransValuemmolDisp.
    ''' </summary>
    Private _UnitFlg As String
    ''' <summary>
    ''' Loaded once in Load. UpdateGridData reads ByotoUseKbn of its first record to pick the sort
    ''' order and the ward column text.
    ''' </summary>
    Private _DataInfPOCTMasterDao As DataInfPOCTMasterDao
#End Region

#Region "クラス変数定義変数定義"
    ''' <summary>
    ''' Per-serial aggregates built by UpdateGridData and replaced on each refresh.
    ''' </summary>
    Private clsdgQcAggList As List(Of dgQcAggList)
#End Region

#Region "外部から参照可能"

#Region "プロパティ"

#End Region

#Region "関数"
    ''' <summary>
    ''' Stores the initial selection handed over by the caller. It must run before the form loads,
    ''' because QCInit reads the ward name, serial text and period index stored here. A non-numeric
    ''' ward id falls back to BYOTO_ID_ALL, and exceptions are logged and not rethrown.
    ''' </summary>
    Public Sub SetGraphData(ByVal strByotoID As String, _
                            ByVal strByotoName As String, _
                            ByVal strSerialNo As String, _
                            ByVal strStrDate As String, _
                            ByVal strEndDate As String, _
                            ByVal prmDispKikanSelectedIndex As String, _
                            ByVal prmUnitFlg As String)
        Try
            Dim message As String

            ' 画像から取得した初期値の設定
            Try
                _byotoID = CInt(strByotoID)
            Catch ex As Exception
                _byotoID = CInt(QCConstants.BYOTO_ID_ALL)
            End Try

            _byotoName = strByotoName
            _serialNo = strSerialNo
            _startDate = strStrDate
            _endDate = strEndDate
            _strDispKikanSelectedIndex = prmDispKikanSelectedIndex
            _UnitFlg = prmUnitFlg

            Dim db As New QCDB
            Dim nRtn As Integer

            ' 病棟設定情報の取得
            _byotoInfo = New QCDB.ByotoInfo
            ' Ward settings are loaded here and loaded again by UpdateByotoList during Load. On a
            ' database error the method stops before _serialNo2 is set.
            nRtn = db.GetByotoInfo(_byotoInfo)
            If nRtn = QCSystem.DBResult.ERROR_DB Then
                ' ログ出力：エラー  
                message = "Error occurred when obtaining ward information." & QCDB.Message
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, message)
                QCCommon.OutputLog(CLASS_NAME, "UpdateByotoList", QCSystem.ErrorLevel.ERROR, message)
                QC.Common.MSGB.ShowErrorMSGBox(message, Nothing)
                Exit Sub
            End If


            Try
                ' Keeps the text before the first space, so "1234 X" gives "1234". With no space,
                ' IndexOf returns -1 and Substring throws, which leaves an empty string.
                _serialNo2 = _serialNo.Substring(0, _serialNo.IndexOf(" "))
            Catch ex As Exception
                _serialNo2 = ""
            End Try

        Catch ex As Exception
            ' ログ出力：エラー  
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "SetGraphData", QCSystem.ErrorLevel.ERROR, ex.Message)

        End Try
    End Sub

#End Region

#Region "画面イベント"

#End Region


#End Region

#Region "内部処理"

#Region "内部変数定義"
    ''' <summary>
    ''' True while Load runs DisplayInit and QCInit. The ward and serial combo handlers check it so
    ''' that filling the combo boxes does not rebuild the grid; the period combo handler uses it
    ''' only to skip the date dialog.
    ''' </summary>
    Private IsFrmQCAggregateData_Load As Boolean = False
#End Region

#Region "定数定義"
    ''' <summary>
    ''' Number of grid columns per reagent group (N, Average, SD, CV), not the number of groups.
    ''' Paint steps by it across columns 4, 8 and 12 and multiplies one column width by it to span a
    ''' group.
    ''' </summary>
    Private REAGENT_TYPE_COUNT As Integer = 4
#End Region

#Region "画面イベント"

#Region "フォームロード時"
    ' フォームロード時に描画を実施 
    Private Sub FrmQCAggregateData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set before initialization and cleared only after QCInit finishes, so every combo
        ' SelectedIndex change made during setup sees it as True.
        IsFrmQCAggregateData_Load = True
        Dim message As String
        Try
            ' ***** ByottoDBのDAO作成 *****
            _DataInfPOCTMasterDao = New DataInfPOCTMasterDao
            ' The DAO is loaded before the grid is first filled, since UpdateGridData reads
            ' GetRecord(0) from it.
            _DataInfPOCTMasterDao.load()

            ' 画面の表示サイズ・表示項目の初期化
            DisplayInit()

            ' 画面の初期化
            QCInit()

            IsFrmQCAggregateData_Load = False
        Catch ex As Exception
            ' ログ出力：エラー
            message = "Data summary screen display error" & ex.Message
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "FrmQCAggregateData_Load", QCSystem.ErrorLevel.ERROR, message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox(message, Nothing)
        End Try
    End Sub
#End Region

#Region "描画系"

    ''' <summary>
    ''' Sizes the form, positions the grid and buttons from the resulting width and height, and
    ''' builds the grid columns. The header panel and grid are hidden during the changes and shown
    ''' again afterwards. Errors are logged and shown in a dialog.
    ''' </summary>
    Private Sub DisplayInit()
        Try
            ' 描画の開始
            PnlHeader.Visible = False
            GridQCAggData.Visible = False

            ' DBへのアクセス
            Dim db As New QCDB
            ' 表示モードの取得
            Dim dispMode As Integer = db.GetDisplayMode

            ' 表示モードに応じた表示サイズの設定
            If dispMode = QCSystem.DisplayMode.MODE_4_3 Then
                ' In 4:3 mode the form gets a fixed 1280 by 720 size; otherwise it is maximized.
                Me.Width = 1280
                Me.Height = 720
            Else
                Me.WindowState = FormWindowState.Maximized
            End If

            ' 罫線部の表示開始座標の補正
            GridQCAggData.Width = Me.Width - 42
            ' The grid fills the form minus fixed margins, so a 1280 by 720 form gives a grid 1238
            ' wide and 582 high.
            GridQCAggData.Height = Me.Height - 115 - 23

            ' ボタンの開始座標の補正
            lblBtnCSV.Left = Me.Width - 425
            ' Buttons are placed from the right edge. With width 1280, CSV sits at 855, Print at
            ' 993 and Close at 1127.
            lblBtnClose.Left = Me.Width - 153
            lblBtnPrint.Left = Me.Width - 287

            ' 描画の開始
            PnlHeader.Visible = True
            ' SetGridQCAggData adds all 17 columns each time it runs, which is why DisplayInit is
            ' called only from Load.
            GridQCAggData.Visible = True

            ' QC集計一覧の設定
            SetGridQCAggData()
        Catch ex As Exception
            ' エラーログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, _
                                     "Screen size initialization error:" & ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "DisplayInit", QCSystem.ErrorLevel.ERROR, _
                               "Screen size initialization error:" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("Screen size initialization error:" & ex.Message, Nothing)
        End Try
    End Sub

    ' QC集計一覧の設定
    Private Sub SetGridQCAggData()
        ' Adds the 17 grid columns in the order of the COL_IDX constants and sizes them. It also
        ' doubles the header height so each header can hold a group title above a column title.
        ' Errors are logged only.
        Try
            ' ダブルバッファ処理
            EnableDoubleBuffering(GridQCAggData)

            With GridQCAggData
                ' スクロールバーの追加
                .ScrollBars = ScrollBars.Both

                ' 列の追加 ※引数の型がnumber型であるが、Object型として処理される点に注意！
                .Columns.Add(COL_IDX_QC_AGG_LIST_KEY, TITLE_QC_AGG_LIST_KEY)
                ' Columns.Add(name, header) takes two strings, so each index constant also becomes
                ' the column's name ("0", "1", ...). Later lookups by Integer use the column
                ' position, which matches the constants only because the columns are added in
                ' index order.
                .Columns.Add(COL_IDX_QC_AGG_LIST_BYOTO_NAME, TITLE_QC_AGG_LIST_BYOTO_NAME)
                .Columns.Add(COL_IDX_QC_AGG_LIST_SERIAL_NO, TITLE_QC_AGG_LIST_SERIAL_NO)
                .Columns.Add(COL_IDX_QC_AGG_LIST_MACHINE_NAME, TITLE_QC_AGG_LIST_MACHINE_NAME)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT, TITLE_QC_AGG_LIST_REAGENT_COUNT)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_L_AVE, TITLE_QC_AGG_LIST_REAGENT_AVE)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_L_SD, TITLE_QC_AGG_LIST_REAGENT_SD)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_L_CV, TITLE_QC_AGG_LIST_REAGENT_CV)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_N_COUNT, TITLE_QC_AGG_LIST_REAGENT_COUNT)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_N_AVE, TITLE_QC_AGG_LIST_REAGENT_AVE)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_N_SD, TITLE_QC_AGG_LIST_REAGENT_SD)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_N_CV, TITLE_QC_AGG_LIST_REAGENT_CV)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_H_COUNT, TITLE_QC_AGG_LIST_REAGENT_COUNT)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_H_AVE, TITLE_QC_AGG_LIST_REAGENT_AVE)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_H_SD, TITLE_QC_AGG_LIST_REAGENT_SD)
                .Columns.Add(COL_IDX_QC_AGG_LIST_REAGENT_H_CV, TITLE_QC_AGG_LIST_REAGENT_CV)
                .Columns.Add(COL_IDX_QC_AGG_LIST_DUMMY, TITLE_QC_AGG_LIST_DUMMY)

                ' それぞれのカラム幅設定
                .Columns(COL_IDX_QC_AGG_LIST_KEY).Visible = False        ' 通常非表示
                ' The key and ward columns hold row data but are not shown.
                .Columns(COL_IDX_QC_AGG_LIST_BYOTO_NAME).Visible = False        ' 通常非表示
                .Columns(COL_IDX_QC_AGG_LIST_KEY).Width = 20         ' 通常非表示
                .Columns(COL_IDX_QC_AGG_LIST_BYOTO_NAME).Width = 20    ' 通常非表示
                .Columns(COL_IDX_QC_AGG_LIST_SERIAL_NO).Width = 60
                .Columns(COL_IDX_QC_AGG_LIST_MACHINE_NAME).Width = 60

                ' Columns 4 to 16 get width 35 and right alignment, and the dummy column is then
                ' overridden below. The Paint handler assumes the four columns of each group share
                ' this width.
                For i As Integer = 4 To (.Columns.Count - 1)
                    .Columns(i).Width = 35
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' ダミー
                .Columns(COL_IDX_QC_AGG_LIST_DUMMY).Width = 0
                .Columns(COL_IDX_QC_AGG_LIST_DUMMY).Visible = False        ' 通常非表示

                ' Automatic header sizing is turned off first so that the doubled height set next
                ' is kept.
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                ' Doubling gives two bands: the upper one for the group titles drawn in Paint, the
                ' lower one for the column titles drawn by CellPainting. For example, a height of
                ' 23 becomes 46.
                .ColumnHeadersHeight = 2 * (.ColumnHeadersHeight)
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

            End With
        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "SetGridQCAggData", QCSystem.ErrorLevel.ERROR, "SetGridQCAggData error:" & ex.Message)

        End Try
    End Sub

    'QC集計一覧の描画
    ' セルの境界線の枠外も描くために、ここで描画し、上記でそのセルをペイントしない。
    Private Sub GridQCAggData_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GridQCAggData.Paint
        ' Runs after the grid has painted its cells, so what it draws lies on top. For each
        ' reagent group it blanks the upper half of the group's four header cells, including the
        ' borders between them, and writes the group title across that area. It then draws a
        ' one-pixel line under the title. Errors are logged only.
        Try
            With GridQCAggData

                ' 試薬タイプ名初期化
                Dim reagentList() As String = New String() {"Conc. Low", "Conc. Normal", "Conc. High"}

                '-----------------------------------------
                '  試薬タイプ下部の罫線をクリア
                '-----------------------------------------
                Dim r As Rectangle = .GetCellDisplayRectangle(COL_IDX_QC_AGG_LIST_KEY, -1, True)
                r.X += 1
                r.Y += 1
                r.Width = (r.Width * REAGENT_TYPE_COUNT) - 3
                r.Height = CInt(r.Height / 2 - 1)
                Dim drowFormat As System.Drawing.StringFormat
                drowFormat = New System.Drawing.StringFormat()
                drowFormat.Alignment = System.Drawing.StringAlignment.Center
                drowFormat.LineAlignment = System.Drawing.StringAlignment.Center
                ' i takes 4, 8 and 12, the first column of the L, N and H groups.
                For i As Integer = COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT To COL_IDX_QC_AGG_LIST_REAGENT_H_CV Step REAGENT_TYPE_COUNT
                    r = .GetCellDisplayRectangle(i, -1, True)
                    r.X += 1
                    r.Y += 1
                    ' The span is built from the first column of the group: four widths of 35 give
                    ' 140, and subtracting 3 leaves the group's outer borders visible, so 137
                    ' pixels are covered. The height is half the header minus 1.
                    r.Width = (r.Width * REAGENT_TYPE_COUNT) - 3
                    r.Height = CInt(r.Height / 2 - 1)
                    ' The Snow fill hides the vertical borders the grid drew between the group's
                    ' columns in the upper band.
                    Using snowBrush As New SolidBrush(Color.Snow)
                        e.Graphics.FillRectangle(snowBrush, r)
                    End Using

                    drowFormat.Dispose()
                    drowFormat = New System.Drawing.StringFormat()
                    drowFormat.Alignment = System.Drawing.StringAlignment.Center
                    drowFormat.LineAlignment = System.Drawing.StringAlignment.Center
                    Using textBrush As New SolidBrush(.ColumnHeadersDefaultCellStyle.ForeColor)
                        ' i / REAGENT_TYPE_COUNT - 1 maps 4, 8 and 12 to 0, 1 and 2, picking Conc.
                        ' Low, Conc. Normal and Conc. High. The division yields a Double that is
                        ' converted to the array index.
                        e.Graphics.DrawString(reagentList(i / REAGENT_TYPE_COUNT - 1), .ColumnHeadersDefaultCellStyle.Font, textBrush, r, drowFormat)
                    End Using
                Next
                drowFormat.Dispose()

                '-----------------------------------------
                '  試薬タイプ名より下の罫線を書く
                '-----------------------------------------
                Dim CellRect As Rectangle = .GetCellDisplayRectangle(COL_IDX_QC_AGG_LIST_KEY, -1, True)
                For i As Integer = COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT To COL_IDX_QC_AGG_LIST_REAGENT_H_CV Step REAGENT_TYPE_COUNT
                    CellRect = .GetCellDisplayRectangle(i, -1, True)
                    CellRect.X += 1
                    ' The line sits 2 pixels above the middle of the header, so with a height of
                    ' 46 it is 21 pixels below the top, just above the column titles in the lower
                    ' band.
                    CellRect.Y = CellRect.Y + ((CellRect.Height / 2) - 2)
                    CellRect.Width = (CellRect.Width * REAGENT_TYPE_COUNT) - 3
                    CellRect.Height = 1
                    Using lineBrush As New SolidBrush(Color.LightGray)
                        e.Graphics.FillRectangle(lineBrush, CellRect)
                    End Using
                Next

            End With
        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "GridQCAggData_Paint", QCSystem.ErrorLevel.ERROR, "GridQCAggData_Paint error:" & ex.Message)
        End Try
    End Sub

    'QC集計一覧の描画
    ' 見出しのセルを分割する
    Private Sub GridQCAggData_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles GridQCAggData.CellPainting

        ' Handles header cells from column 2 on. It paints their background and borders, then
        ' draws the header text only in the lower half of the cell, and sets Handled so the
        ' default centered text is not drawn. Columns 0 and 1 and the top-left corner cell (column
        ' -1) are left to the default painter. For example, a 46-pixel header gets its text in the
        ' band from 23 to 46.
        Dim r As Rectangle
        Try
            ' 通常非表示の2カラムをヘッダーから消すため
            If e.RowIndex = -1 And e.ColumnIndex >= 2 Then
                ' セルの背景を描画し、セルの境界線を描画する
                e.PaintBackground(e.ClipBounds, False)

                ' 下半分に見出しを表示する
                r = e.CellBounds
                r.Y = CInt(e.CellBounds.Height / 2)
                r.Height = CInt(e.CellBounds.Height / 2)
                e.PaintContent(r)
                e.Handled = True
            End If

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "GridQCAggData_CellPainting", QCSystem.ErrorLevel.ERROR, _
            "GridQCAggData_CellPainting error" & ex.Message)
        End Try
    End Sub

    ' 画面表示位置の取得
    Public Function GetWindowsLocationX() As Single
        ' Public accessors for the form's screen position, returned as Single.
        Return Location.X
    End Function

    Public Function GetWindowsLocationY() As Single
        Return Location.Y
    End Function

#End Region

#Region "画面初期化"
    ''' <summary>
    ''' Fills the ward and serial combos, adds the four period entries and applies the caller's
    ''' ward, serial and period. The ward combo is filled before the serial list, since
    ''' UpdateSerialNoList asks GetByotoID for the selected ward. The period index is set last
    ''' because its change handler computes the dates and performs the first UpdateGridData, even
    ''' while the load flag is set.
    ''' </summary>
    Private Sub QCInit()
        Try
            ' 病棟リストの設定
            UpdateByotoList()

            ' シリアル番号リストの設定
            UpdateSerialNoList()

            ' These entries must line up with GetDispMonth: indexes 0, 1 and 2 give 1, 3 and 6
            ' months, and index 3 opens the date dialog once Load has finished.
            CmbDispKikan.Items.Clear()
            CmbDispKikan.Items.Add("1 month")
            CmbDispKikan.Items.Add("3 months")
            CmbDispKikan.Items.Add("6 month")
            CmbDispKikan.Items.Add("User settings")

            ' The caller's ward and serial texts are applied before the period index so that the
            ' first grid query uses them.
            CmbByoto.Text = _byotoName
            CmbSerialNo.Text = _serialNo

            ' A String is assigned to an Integer property here and converted implicitly. A value
            ' that does not convert throws and ends in the error dialog below.
            CmbDispKikan.SelectedIndex = _strDispKikanSelectedIndex
        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, _
                                     "Data summary screen initialization error" & ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "QCInit", QCSystem.ErrorLevel.ERROR, "Data summary screen initialization error" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("Data summary screen initialization error" & ex.Message, Nothing)
        End Try

    End Sub
#End Region

#Region "病棟リスト更新"
    ' 病棟リストの初期設定
    Private Sub UpdateByotoList()
        ' Rebuilds the ward combo from the ward settings. With UseKbn "1" and three wards, items 0
        ' to 2 are the ward names, 3 is "Ward is not set" and 4 is "All". The ward whose name
        ' equals ByotoName is selected, and an empty ByotoName selects index Count + 1, that is
        ' "All". With no wards only "Ward is not set" is offered, and with any other UseKbn only
        ' "Ward setting OFF"; each selection change runs CmbByoto_SelectedIndexChanged.
        Try
            ' 病棟名をコンボボックスから取得
            Dim nRtn As Integer
            Dim message As String
            Dim db As New QCDB

            ' 病棟設定情報の取得
            _byotoInfo = New QCDB.ByotoInfo
            ' Reloads _byotoInfo, which GetByotoID later reads for name-to-id lookups.
            nRtn = db.GetByotoInfo(_byotoInfo)
            If nRtn = QCSystem.DBResult.ERROR_DB Then
                ' ログ出力：エラー  
                message = "Error occurred when obtaining meter ward information." & QCDB.Message
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, message)
                QCCommon.OutputLog(CLASS_NAME, "UpdateByotoList", QCSystem.ErrorLevel.ERROR, message)
                QC.Common.MSGB.ShowErrorMSGBox(message, Nothing)
                Exit Sub
            End If

            CmbByoto.Items.Clear()
            ' 選択モード"1"の場合、設定から取得する
            If _byotoInfo.UseKbn = "1" Then
                ' 病棟名をコンボボックスに追加
                If _byotoInfo.ByotoList.Count > 0 Then
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        CmbByoto.Items.Add(CType(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoName)
                        ' 選択中の病棟を選択済みにする
                        If _byotoInfo.UseKbn = "1" Then
                            If _byotoInfo.ByotoName.Equals(CType(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoName) Then
                                CmbByoto.SelectedIndex = i
                            End If
                        End If
                    Next
                    ' These two texts must match the literals checked in GetByotoID and
                    ' GetSetByotoId.
                    CmbByoto.Items.Add("Ward is not set")
                    CmbByoto.Items.Add("All")
                    If _byotoInfo.ByotoName.Equals("") Then
                        CmbByoto.SelectedIndex = (_byotoInfo.ByotoList.Count + 1)
                    End If
                Else
                    CmbByoto.Items.Add("Ward is not set")
                    CmbByoto.SelectedIndex = 0
                End If
            Else
                ' 設定がない場合、全てを表示として追加
                CmbByoto.Items.Add("Ward setting OFF")
                CmbByoto.SelectedIndex = 0
            End If

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "UpdateByotoList", QCSystem.ErrorLevel.ERROR, ex.Message)
        End Try

    End Sub
#End Region

#Region "シリアル番号更新"
    'シリアル番号リストの更新
    Private Sub UpdateSerialNoList()
        ' Reloads the serial combo for the ward now selected: "Show all" at index 0, then every
        ' entry from GetSerialNoList. After Clear the index is -1, so selecting index 0 is a
        ' change that runs CmbSerialNo_SelectedIndexChanged and, once Load has finished, rebuilds
        ' the grid.
        Try
            ' シリアル番号リストをコンボから取得する
            Dim serialList As New ArrayList
            Dim db As QCDB = New QCDB

            Dim byotoID As String = QCConstants.BYOTO_ID_ALL

            ' The BYOTO_ID_ALL default is replaced by GetByotoID, which returns BYOTO_ID_OFF if
            ' the ward lookup fails.
            byotoID = GetByotoID()

            Dim nRtn As Integer = db.GetSerialNoList(byotoID, serialList)
            If nRtn = QCSystem.DBResult.ERROR_DB Then
                ' ログ出力：エラー  
                Dim message As String = "Error occurred when obtaining serial No list." & QCDB.Message
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, message)
                QCCommon.OutputLog(CLASS_NAME, "UpdateSerialNoList", QCSystem.ErrorLevel.ERROR, message)
                QC.Common.MSGB.ShowErrorMSGBox(message, Nothing)
                Exit Sub
            End If

            ' シリアル番号をコンボボックスのリストに格納
            CmbSerialNo.Items.Clear()
            CmbSerialNo.Items.Add("Show all")

            ' 取得したシリアル番号の数だけ、コンボボックスに追加
            If serialList.Count > 0 Then
                For i As Integer = 0 To serialList.Count - 1
                    CmbSerialNo.Items.Add(serialList(i))
                Next
            End If

            CmbSerialNo.SelectedIndex = 0

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, _
                                     "Serial No list update error" & ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "UpdateSerialNoList", QCSystem.ErrorLevel.ERROR, "Serial No list update error" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("Serial No list update error" & ex.Message, Nothing)
        End Try
    End Sub
#End Region

#Region "グリッド更新"
    ' QC集計一覧の更新
    Private Sub UpdateGridData()
        ' Rebuilds the grid from the database. It fetches the period's rows for the selected
        ' serial and ward and folds consecutive rows with the same serial number into one
        ' dgQcAggList. The results are then ordered, and one grid row per meter is written with
        ' count, average, SD and CV for each reagent level. On a database error the grid is left
        ' empty.
        Try
            Dim pocdb As QCDB
            Dim nRtn As Integer
            Dim dtQCData As DataSet
            Dim lNext As Integer
            Dim cnt As Integer
            Dim index As Integer

            Dim strByotoID As String
            Dim strSerialNo As String
            Dim QcDataByoto As dgQcAggList

            Dim strNextSerialNo As String
            Dim recQCData As QCDB.QCDataInfo
            Dim recQCDataNext As QCDB.QCDataInfo

            Dim query As Object

            ' シリアル番号毎の平均値などを保持しておく場所。
            Dim QcDataList As List(Of dgQcAggList)
            Dim mem As dgQcAggList

            dtQCData = New DataSet

            ' DBへのアクセス
            pocdb = New QCDB

            ' 初期化
            cnt = 0
            lNext = 0
            strByotoID = ""
            Dim TransTimeFlg As Boolean = False

            ' シリアル番号を取得
            If CmbSerialNo.SelectedIndex > 0 Then
                strSerialNo = GetSerialNo()
            Else
                strSerialNo = ""
            End If

            ' グリッドの表示データをクリア
            GridQCAggData.Rows.Clear()

            ' GetByotoID also refreshes _byotoID, which the print record uses.
            strByotoID = GetByotoID()

            ' QC集計関連の情報の読み込み処理
            nRtn = pocdb.GetQCDataList(strSerialNo, strByotoID, _startDate, _endDate, dtQCData, QCSystem.CalculationType.SELECT_MODE_AGGR)

            If nRtn = QCSystem.DBResult.ERROR_DB Then
                ' ログ出力：エラー  
                Dim message As String = "Error occurred when obtaining data summary." & QCDB.Message
                LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, message)
                QCCommon.OutputLog(CLASS_NAME, "UpdateGridData", QCSystem.ErrorLevel.ERROR, message)
                QC.Common.MSGB.ShowErrorMSGBox(message, Nothing)
                Exit Sub
            End If

            mem = New dgQcAggList
            clsdgQcAggList = New List(Of dgQcAggList)

            ' Grouping compares each row only with the next one, so it relies on the query
            ' returning all rows of one serial number together. Rows for the same serial separated
            ' by another serial would yield two aggregates. For example, serials A, A, B give one
            ' A entry holding two values and one B entry.
            For i As Integer = 0 To dtQCData.Tables(0).Rows.Count - 1
                recQCData = New QCDB.QCDataInfo
                pocdb.SetQCDataInfo(dtQCData.Tables(0).Rows(i), recQCData)

                strNextSerialNo = String.Empty
                If (i + 1) < dtQCData.Tables(0).Rows.Count Then
                    recQCDataNext = New QCDB.QCDataInfo
                    pocdb.SetQCDataInfo(dtQCData.Tables(0).Rows(i + 1), recQCDataNext)
                    strNextSerialNo = recQCDataNext.SerialNo
                End If

                ' Key, ward and meter fields are overwritten on every row, so each aggregate keeps
                ' the values of its group's last row.
                mem.Key = recQCData.Key
                mem.ByotoId = recQCData.ByotoId
                mem.ByotoName = recQCData.ByotoName
                mem.Serial_No = recQCData.SerialNo
                mem.Machine_Name = recQCData.MachineName
                ' Reagent type 0 adds nothing, while types 1, 2 and 3 feed the L, N and H lists.
                ' Each count is raised together with its list, so count and list length stay
                ' equal.
                Select Case recQCData.ReagentType
                    Case 0
                    Case 1
                        mem.Reagent_L_Count += 1
                        mem.Reagent_L_Value.Add(CDbl(recQCData.MeasValue))
                    Case 2
                        mem.Reagent_N_Count += 1
                        mem.Reagent_N_Value.Add(CDbl(recQCData.MeasValue))
                    Case 3
                        mem.Reagent_H_Count += 1
                        mem.Reagent_H_Value.Add(CDbl(recQCData.MeasValue))
                End Select

                ' An aggregate is closed when the next row has another serial or the current row
                ' is the last one, so a single-row result closes at once. With no rows the loop
                ' does not run and the grid stays empty.
                If Not strNextSerialNo = recQCData.SerialNo OrElse i = dtQCData.Tables(0).Rows.Count - 1 Then
                    clsdgQcAggList.Add(mem)
                    mem = New dgQcAggList
                End If

            Next

            QcDataList = New List(Of dgQcAggList)

            ' With ward use "1", rows are ordered by numeric ward id, then serial; otherwise by
            ' serial only. CInt needs ByotoId to be numeric, otherwise the exception goes to the
            ' catch block of this method.
            If _DataInfPOCTMasterDao.GetRecord(0).ByotoUseKbn = "1" Then
                query = From sl As dgQcAggList In clsdgQcAggList Order By CInt(sl.ByotoId), sl.Serial_No Select sl
            Else
                query = From sl As dgQcAggList In clsdgQcAggList Order By sl.Serial_No Select sl
            End If

            ' Every field is copied across, but the value lists are assigned by reference.
            ' QcDataList and clsdgQcAggList therefore share the same List instances.
            For Each aggItem In query

                QcDataByoto = New dgQcAggList
                With aggItem
                    QcDataByoto.Key = .Key
                    QcDataByoto.ByotoName = .ByotoName
                    QcDataByoto.Serial_No = .Serial_No
                    QcDataByoto.Machine_Name = .Machine_Name
                    QcDataByoto.Reagent_L_Count = .Reagent_L_Count
                    QcDataByoto.Reagent_L_Value = .Reagent_L_Value
                    QcDataByoto.Reagent_N_Count = .Reagent_N_Count
                    QcDataByoto.Reagent_N_Value = .Reagent_N_Value
                    QcDataByoto.Reagent_H_Count = .Reagent_H_Count
                    QcDataByoto.Reagent_H_Value = .Reagent_H_Value
                    QcDataByoto.ByotoId = .ByotoId
                End With
                QcDataList.Add(QcDataByoto)
            Next

            Dim row As DataGridViewRow

            Dim value As Double
            Dim sd As Double
            Dim cv As Double
            Dim cnt2 As Integer

            ' Each row is created from the grid's column template so its cells line up with the
            ' COL_IDX constants.
            For index = 0 To QcDataList.Count - 1
                row = New DataGridViewRow
                row.CreateCells(GridQCAggData)

                With row
                    .Cells(COL_IDX_QC_AGG_LIST_KEY).Value = QcDataList(index).Key
                    .Cells(COL_IDX_QC_AGG_LIST_SERIAL_NO).Value = QcDataList(index).Serial_No

                    ' The hidden ward cell is still filled. It gets the ward name, "Ward is not
                    ' set" for an empty name, or "Ward settings are OFF" when wards are not used.
                    If _DataInfPOCTMasterDao.GetRecord(0).ByotoUseKbn = "1" Then
                        If QcDataList(index).ByotoName = String.Empty Then
                            .Cells(COL_IDX_QC_AGG_LIST_BYOTO_NAME).Value = "Ward is not set"
                        Else
                            .Cells(COL_IDX_QC_AGG_LIST_BYOTO_NAME).Value = QcDataList(index).ByotoName
                        End If
                    Else
                        .Cells(COL_IDX_QC_AGG_LIST_BYOTO_NAME).Value = "Ward settings are OFF"
                    End If

                    .Cells(COL_IDX_QC_AGG_LIST_MACHINE_NAME).Value = QcDataList(index).Machine_Name

                    ' For each level the count is the raw number of values, while average, SD and
                    ' CV come from MathCalc. CV is computed from the SD and average just
                    ' calculated, and the same three steps repeat for N and H.
                    cnt2 = QcDataList(index).Reagent_L_Count
                    value = MathCalc.GetAvgValue(QcDataList(index).Reagent_L_Value)
                    sd = MathCalc.GetSDValue(cnt2, QcDataList(index).Reagent_L_Value)
                    cv = MathCalc.GetCVValue(sd, value)

                    .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT).Value = cnt2
                    ' The cell holds the value returned by the chosen formatter, and the CSV later
                    ' writes it exactly as displayed.
                    If _UnitFlg = "1" Then
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_AVE).Value = MathCalc.ToHalfAdjust(value, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_SD).Value = MathCalc.ToHalfAdjust(sd, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_CV).Value = MathCalc.ToHalfAdjust(cv, 1)
                    Else
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_AVE).Value = MathCalc.GetTransValuemmolDisp(value)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_SD).Value = MathCalc.GetTransValuemmolDisp(sd)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_CV).Value = MathCalc.GetTransValuemmolDisp(cv)
                    End If
                    cnt2 = QcDataList(index).Reagent_N_Count
                    value = MathCalc.GetAvgValue(QcDataList(index).Reagent_N_Value)
                    sd = MathCalc.GetSDValue(cnt2, QcDataList(index).Reagent_N_Value)
                    cv = MathCalc.GetCVValue(sd, value)

                    .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_COUNT).Value = cnt2
                    If _UnitFlg = "1" Then
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_AVE).Value = MathCalc.ToHalfAdjust(value, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_SD).Value = MathCalc.ToHalfAdjust(sd, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_CV).Value = MathCalc.ToHalfAdjust(cv, 1)
                    Else
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_AVE).Value = MathCalc.GetTransValuemmolDisp(value)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_SD).Value = MathCalc.GetTransValuemmolDisp(sd)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_CV).Value = MathCalc.GetTransValuemmolDisp(cv)
                    End If
                    cnt2 = QcDataList(index).Reagent_H_Count
                    value = MathCalc.GetAvgValue(QcDataList(index).Reagent_H_Value)
                    sd = MathCalc.GetSDValue(cnt2, QcDataList(index).Reagent_H_Value)
                    cv = MathCalc.GetCVValue(sd, value)

                    .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_COUNT).Value = cnt2
                    If _UnitFlg = "1" Then
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_AVE).Value = MathCalc.ToHalfAdjust(value, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_SD).Value = MathCalc.ToHalfAdjust(sd, 1)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_CV).Value = MathCalc.ToHalfAdjust(cv, 1)
                    Else
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_AVE).Value = MathCalc.GetTransValuemmolDisp(value)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_SD).Value = MathCalc.GetTransValuemmolDisp(sd)
                        .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_CV).Value = MathCalc.GetTransValuemmolDisp(cv)
                    End If
                End With

                GridQCAggData.Rows.Add(row)
            Next

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "UpdateGridData", QCSystem.ErrorLevel.ERROR, "UpdateGridData error" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("Data summary display error" & ex.Message, Nothing)
        End Try
    End Sub
#End Region

#Region "コンボイベント"
    ''' <summary>
    ''' A ward change first reloads the serial list, which after Load already rebuilds the grid
    ''' through the serial handler, and then rebuilds it here as well.
    ''' </summary>
    Private Sub CmbByoto_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbByoto.SelectedIndexChanged
        'シリアル番号リストの更新
        UpdateSerialNoList()
        ' 一覧の表示
        If IsFrmQCAggregateData_Load = False Then
            UpdateGridData()
        End If
    End Sub

    ''' <summary>
    ''' Skipped during Load. Afterwards every serial selection, including the reset to "Show all"
    ''' made by UpdateSerialNoList, rebuilds the grid.
    ''' </summary>
    Private Sub CmbSerialNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbSerialNo.SelectedIndexChanged
        ' 一覧の表示
        If IsFrmQCAggregateData_Load = False Then
            UpdateGridData()
        End If
    End Sub

    ''' <summary>
    ''' Turns the period selection into start and end dates, updates the period label and rebuilds
    ''' the grid. Unlike the other combo handlers it rebuilds even during Load, which is how the
    ''' first grid fill happens.
    ''' </summary>
    Private Sub CmbDispKikan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbDispKikan.SelectedIndexChanged
        Try
            ' 表示期間の取得
            Dim month As Integer = GetDispMonth()

            ' During Load, User settings skip the dialog and keep the dates given by SetGraphData.
            ' After Load they open FrmQCDateSelect with the current range and continue only when
            ' that form reports a change. Otherwise the method returns and leaves the grid and
            ' label unchanged.
            If month = QCSystem.CalcMonth.MONTH_SELF_SETTING Then
                If IsFrmQCAggregateData_Load = False Then
                    ' 画面から抜け上がった時にデータを更新するかのフラグ
                    _dataUpdateFlg = False
                    Using dateSelect As New FrmQCDateSelect
                    With dateSelect
                        ' 表示中の期間を渡す
                        .SetDate(_startDate, _endDate)
                        .ShowDialog()

                        ' 期間が変更された場合は画面を更新
                        If ._dataUpdateFlg = True Then
                            _startDate = ._startDate
                            _endDate = ._endDate
                        Else
                            Exit Sub
                        End If
                    End With
                    End Using
                End If

            Else
                ' 指定のヶ月分を期間に設定する
                _startDate = DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Month, -1 * month, Now)).ToString("yyyyMMdd")
                ' Fixed periods end today and start one day after the date lying that many months
                ' back. For one month, the range runs from the day after the same day last month
                ' up to today, with both bounds as yyyyMMdd strings.
                _endDate = Now.ToString("yyyyMMdd")
            End If

            ' 表示期間の文字列組み立て
            TxtDispKikan.Text = "( " & QCCommon.DateConvert(_startDate, True) & " ～ " & QCCommon.DateConvert(_endDate, True) & " )"

            ' 一覧の表示
            UpdateGridData()

        Catch ex As Exception
            ' ログ出力：エラー  
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "CmbDispKikan_SelectedIndexChanged", QCSystem.ErrorLevel.ERROR, ex.Message)
        End Try
    End Sub

#End Region

#Region "共通制御メソッド"

    ' 表示期間の取得
    Private Function GetDispMonth() As Integer
        ' Maps the period index to a month count: 0 gives 1, 1 gives 3 and 2 gives 6. Index 3 and
        ' no selection (-1) both give -1.
        Dim month As Integer
        Select Case CmbDispKikan.SelectedIndex
            Case 0 : month = 1
            Case 1 : month = 3
            Case 2 : month = 6
            Case Else : month = (-1)
        End Select
        Return month
    End Function

    'コンボから選択中の病棟IDを取得して返す
    Private Function GetSetByotoId() As String
        ' Returns the ward setting for the print record: "ALL" for the All entry and "UN" for
        ' "Ward is not set". Any other entry gets the id from GetByotoID, which yields
        ' BYOTO_ID_OFF when wards are turned off.
        Dim selectByotoID As String = CmbByoto.Text

        If selectByotoID = "All" Then
            ' 「全て」の場合は"ALL"が設定値
            Return "ALL"
        ElseIf selectByotoID = "Ward is not set" Then
            ' 未設定の「全て」の場合は"UN"が設定値
            Return "UN"
        End If

        Return GetByotoID()
    End Function


    'コンボから選択中のメーターを取得して返す
    Private Function GetSetMeter() As String
        ' Returns "ALL" when "Show all" is selected and the serial prefix from GetSerialNo for any
        ' later entry. It returns an empty string when nothing is selected.
        Dim selectMeterName As Object = CmbSerialNo.SelectedItem

        If selectMeterName = "Show all" Then
            ' 「全てを表示」の場合は"ALL"が設定値
            Return "ALL"
        ElseIf CmbSerialNo.SelectedIndex > 0 Then
            ' 個別に選択した場合
            Return GetSerialNo()
        End If

        ' それ以外の場合、空文字を返す。
        Return ""
    End Function

#End Region


#Region "キーイベント"
    ' キー入力イベント
    Private Sub FrmQCAggregateData_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' F5 reloads the serial list, which resets the choice to "Show all" and, after Load,
        ' rebuilds the grid.
        Select Case e.KeyCode
            ' F5キーが押された時、シリアル番号リストを更新する
            Case Keys.F5
                UpdateSerialNoList()
        End Select
    End Sub
#End Region

#Region "ヘッダー部ボタンイベント"

    'マウスダウン
    Private Sub lblBtnCSV_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCSV.MouseDown
        ' 描画処理
        lblBtnCSV.Image = My.Resources.btnPress
    End Sub

    'マウスエンター
    Private Sub lblBtnCSV_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnCSV.MouseEnter
        ' 描画処理
        lblBtnCSV.Image = My.Resources.btnOn
    End Sub

    'マウスリーブ
    Private Sub lblBtnCSV_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnCSV.MouseLeave
        ' 描画処理
        lblBtnCSV.Image = My.Resources.btnNormal
    End Sub

    'マウスアップ
    Private Sub lblBtnCSV_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCSV.MouseUp
        ' 描画処理
        lblBtnCSV.Image = My.Resources.btnNormal
        ' The image is reset first either way. The action runs only if the button is released
        ' while the cursor is still over it, so pressing and dragging away cancels.
        If Not lblBtnCSV.ClientRectangle.Contains(lblBtnCSV.PointToClient(Cursor.Position)) Then Exit Sub

        Me.OpenOutputCsvDialog()
    End Sub

    'マウスダウン
    Private Sub lblBtnPrint_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnPrint.MouseDown
        ' 描画処理
        lblBtnPrint.Image = My.Resources.btnPress

    End Sub

    'マウスエンター
    Private Sub lblBtnPrint_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnPrint.MouseEnter
        ' 描画処理
        lblBtnPrint.Image = My.Resources.btnOn
    End Sub

    'マウスリーブ
    Private Sub lblBtnPrint_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnPrint.MouseLeave
        ' 描画処理
        lblBtnPrint.Image = My.Resources.btnNormal
    End Sub

    'マウスアップ
    Private Sub lblBtnPrint_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnPrint.MouseUp
        ' 描画処理
        lblBtnPrint.Image = My.Resources.btnNormal
        ' The same release-inside check as the CSV button applies before printing.
        If Not lblBtnPrint.ClientRectangle.Contains(lblBtnPrint.PointToClient(Cursor.Position)) Then Exit Sub

        Me.Printout()
    End Sub

    'マウスダウン
    Private Sub lblBtnClose_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseDown
        ' 描画処理
        lblBtnClose.Image = My.Resources.btnPress
    End Sub

    'マウスエンター
    Private Sub lblBtnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnClose.MouseEnter
        ' 描画処理
        lblBtnClose.Image = My.Resources.btnOn
    End Sub

    'マウスリーブ
    Private Sub lblBtnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnClose.MouseLeave
        ' 描画処理
        lblBtnClose.Image = My.Resources.btnNormal
    End Sub

    '閉じる
    Private Sub lblBtnClose_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseUp
        ' 描画処理
        lblBtnClose.Image = My.Resources.btnNormal
        ' The same release-inside check applies before the form closes.
        If Not lblBtnClose.ClientRectangle.Contains(lblBtnClose.PointToClient(Cursor.Position)) Then Exit Sub

        Me.Close()
    End Sub

#End Region


    ' シリアル番号の取得
    Private Function GetSerialNo() As String
        ' Returns the selected serial entry cut at its first space and stores the same prefix in
        ' _serialNo2. With no space, or with no selection (index -1), an exception is logged and
        ' an empty string returned, and _serialNo2 keeps its old value.
        Try
            ' シリアル番号をコンボから取得
            Dim serialNoTmp As String

            serialNoTmp = CmbSerialNo.Items(CmbSerialNo.SelectedIndex).ToString
            ' 空白以降の文字列を削除
            _serialNo2 = serialNoTmp.Substring(0, serialNoTmp.IndexOf(" "))

            GetSerialNo = serialNoTmp.Substring(0, serialNoTmp.IndexOf(" "))
        Catch ex As Exception
            ' 例外が発生した時の処理
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "GetSerialNo", QCSystem.ErrorLevel.ERROR, ex.Message)
            GetSerialNo = ""
        End Try
    End Function

    ' 病棟IDの取得
    Private Function GetByotoID() As String

        ' Translates the selected ward entry into an id string and mirrors it into _byotoID. With
        ' UseKbn "1", a ward name is looked up in ByotoList, "Ward is not set" gives
        ' BYOTO_ID_UNSET and "All" gives BYOTO_ID_ALL; with wards off the result is BYOTO_ID_OFF.
        ' Any exception, such as no selection, returns BYOTO_ID_OFF and leaves _byotoID at
        ' BYOTO_ID_ALL from the reset at the start.
        Try
            Dim byotoID As String = ""
            Dim byotoName As String = ""

            ' 各変数の初期化
            _byotoID = CInt(QCConstants.BYOTO_ID_ALL)

            ' 選択モード"1"の場合、設定から取得する
            If _byotoInfo.UseKbn = "1" Then
                byotoName = CmbByoto.Items(CmbByoto.SelectedIndex).ToString & ""

                ' 「全て」以外が選択されている場合
                If Not byotoName.Equals("Ward is not set") And Not byotoName.Equals("All") Then
                    ' 病棟IDを取得
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1
                        ' A name that is not in ByotoList leaves byotoID empty. CInt below then
                        ' throws, and the catch returns BYOTO_ID_OFF.
                        If byotoName.Equals(CType(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoName) Then
                            byotoID = CType(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoID
                            Exit For
                        End If
                    Next
                Else
                    ' 病棟名称によって分岐
                    ' 「未設定のもの」すなわちNullが選択された場合
                    If byotoName.Equals("Ward is not set") Then
                        ' 病棟ID："-1"
                        byotoID = QCConstants.BYOTO_ID_UNSET
                        ' 「全て」が選択された場合
                    Else
                        ' 病棟ID："-2"
                        byotoID = QCConstants.BYOTO_ID_ALL
                    End If
                End If
            Else
                ' 選択モード"0"の場合、病棟は「全て」
                byotoID = QCConstants.BYOTO_ID_OFF
            End If

            _byotoID = CInt(byotoID)
            GetByotoID = byotoID

        Catch ex As Exception
            ' ログ出力：エラー  
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "GetByotoID", QCSystem.ErrorLevel.ERROR, ex.Message)
            ' 「全て」を返す
            GetByotoID = QCConstants.BYOTO_ID_OFF
        End Try

    End Function

#Region "印刷・CSV出力"

    ''' <summary>
    ''' Window state saved by Printout before minimizing and restored by p_Exited when the print
    ''' program ends.
    ''' </summary>
    Dim MyFormWindowState As FormWindowState

    '----------------------------------------------------------------------------
    ''' <summary>
    ''' 印刷データを登録し、印刷モジュールを起動して印刷する
    ''' </summary>
    ''' <remarks></remarks>
    '----------------------------------------------------------------------------
    Private Sub Printout()

        ' Writes one print request record, then starts PrintMng.exe from the application folder
        ' with the arguments "P", the group sequence and R013. This form is minimized and its
        ' owner hidden until the program exits. Nothing happens when the grid is empty.
        Try

            If GridQCAggData.Rows.Count = 0 Then
                Common.MSGB.ShowInfoMSGBox("Print material does not exist.")
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            Dim dao As New DataQcRpt003Dao
            ' The same number is stored as GroupSeq and passed on the command line, which links
            ' the inserted record to this print run.
            Dim maxGroupSeq As Integer = dao.GetMaxGroupSeqby
            Dim dataSeq As Integer = 0
            Dim rec As New DataQcRpt003Dao.Record
            ' GetSetByotoId runs before _byotoID is read two lines below. For entries other than
            ' All and "Ward is not set", it refreshes _byotoID through GetByotoID.
            rec.TermId = Environment.MachineName
            rec.GroupSeq = maxGroupSeq
            rec.DataSeq = dataSeq
            rec.SetByotoId = Me.GetSetByotoId
            rec.StartDate = _startDate
            rec.EndDate = _endDate
            rec.SetMeter = Me.GetSetMeter
            rec.ByotoId = _byotoID
            rec.SerialNo = _serialNo2
            dataSeq += 1

            dao.Insert(rec)
            dao.Disconnect()

            ' Blocks the UI thread for two seconds after the insert, before the program is looked
            ' up and launched.
            System.Threading.Thread.Sleep(2000)

            Me.Cursor = Cursors.Default

            Dim prtModuleName As String = "PrintMng.exe"

            ' ローカルファイル存在チェック
            If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & prtModuleName) Then

                ' ローカルLOG出力
                QCCommon.OutputLog(CLASS_NAME, "Printout", QCSystem.ErrorLevel.ERROR, AppDomain.CurrentDomain.BaseDirectory & prtModuleName & " does not exist.")
                ' This check comes after the record is inserted but before the window is
                ' minimized, so on this path the form keeps its state.
                QC.Common.MSGB.ShowWarningMSGBox(AppDomain.CurrentDomain.BaseDirectory & prtModuleName & " does not exist.", Nothing)
                Exit Sub
            End If
            MyFormWindowState = WindowState
            WindowState = FormWindowState.Minimized
            ' The owner stays hidden and this form minimized until p_Exited restores them.
            Me.Owner.Visible = False

            Dim p As New Process()
            p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & prtModuleName
            p.StartInfo.UseShellExecute = True
            p.StartInfo.Arguments = "P " & maxGroupSeq & " R013"
            ' SynchronizingObject makes Exited run on this form's thread, so p_Exited can touch
            ' the form. EnableRaisingEvents is needed for Exited to fire at all, and the handler
            ' is attached before Start.
            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf Me.p_Exited
            p.EnableRaisingEvents = True
            p.Start()

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, "Print error" & ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "Printout", QCSystem.ErrorLevel.ERROR, "Print error" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("Print error" & ex.Message, Nothing)
        Finally
            ' The cursor is reset on every path, including the early exits inside Try.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Restores the window state saved by Printout and shows the owner again.
    ''' </summary>
    Private Sub p_Exited(ByVal sender As Object, ByVal e As EventArgs)

        Try
            WindowState = MyFormWindowState
            Me.Owner.Visible = True

        Catch ex As Exception
            ' ログ出力：エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "p_Exited", QCSystem.ErrorLevel.ERROR, ex.Message)
        End Try

    End Sub
    'CSV出力の処理
    Private Sub OpenOutputCsvDialog()

        ' Asks for a file name, proposed as QC_TOTAL_DATA_ plus a yyyyMMddHHmmss timestamp, and
        ' writes the grid to it. Exceptions from OutputCsv are caught and shown here, and
        ' cancelling the dialog writes nothing.
        Try

            'CSV未出力判定
            If GridQCAggData.Rows.Count = 0 Then
                'CSV出力対象はありません
                Common.MSGB.ShowInfoMSGBox("CSV output does not exist.")
                Exit Sub
            End If

            Dim objDialog As New SaveFileDialog

            'ダイアログボックスimsg_CsvFilter、imsg_CsvTitle
            With objDialog
                .Filter = "CSV Files(*.CSV)|*.CSV"  'imsg_CsvFilter
                .Title = "Save with a name."          'imsg_CsvTitle
                .FileName = "QC_TOTAL_DATA_" & Now.ToString("yyyyMMddHHmmss") & ".csv"
                '[保存]ダイアログボックスを表示
                If (.ShowDialog() = DialogResult.OK) Then
                    If Me.OutputCsv(.FileName) = True Then
                        Common.MSGB.ShowInfoMSGBox("CSV output is completed.")
                    End If
                End If
            End With

        Catch ex As Exception

            ' ログ出力:エラー
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, "CSV output error" & ex.Message)

            ' ローカルLOG出力
            QCCommon.OutputLog(CLASS_NAME, "OpenOutputCsvDialog", QCSystem.ErrorLevel.ERROR, "CSV output error" & ex.Message)

            ' ダイアログにエラー表示
            QC.Common.MSGB.ShowErrorMSGBox("CSV output error" & ex.Message, Nothing)

        End Try

    End Sub

    'CSV出力
    Private Function OutputCsv(ByVal FileName As String) As Boolean
        ' Writes a 14-column CSV: serial number, meter ID, then N, Average, SD and CV for each of
        ' L, N and H in turn, with the level suffix such as Average(Conc.L). The hidden key and
        ' ward columns are not exported. Each field is wrapped in Common.Csv.TextQuot, and an
        ' existing file is overwritten because append is False. Exceptions are not caught here;
        ' the caller reports them.
        OutputCsv = False

        'ファイルをオープン
        Dim SW As New StreamWriter(FileName, False, Common.Csv.GetEncoding)

        'カラム心出力
        Dim strCsvData As String = String.Empty
        strCsvData += Common.Csv.TextQuot & TITLE_QC_AGG_LIST_SERIAL_NO & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_MACHINE_NAME & Common.Csv.TextQuot

        strCsvData += "," & Common.Csv.TextQuot & "N" & TITLE_CSV_REAGENT_L & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_AVE & TITLE_CSV_REAGENT_L & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_SD & TITLE_CSV_REAGENT_L & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_CV & TITLE_CSV_REAGENT_L & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & "N" & TITLE_CSV_REAGENT_N & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_AVE & TITLE_CSV_REAGENT_N & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_SD & TITLE_CSV_REAGENT_N & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_CV & TITLE_CSV_REAGENT_N & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & "N" & TITLE_CSV_REAGENT_H & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_AVE & TITLE_CSV_REAGENT_H & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_SD & TITLE_CSV_REAGENT_H & Common.Csv.TextQuot
        strCsvData += "," & Common.Csv.TextQuot & TITLE_QC_AGG_LIST_REAGENT_CV & TITLE_CSV_REAGENT_H & Common.Csv.TextQuot
        SW.WriteLine(strCsvData)

        'グリッドのデータ出力
        For i As Integer = 0 To GridQCAggData.RowCount - 1
            strCsvData = String.Empty
            With GridQCAggData.Rows(i)
                ' Values are read back from the grid cells, so the file holds the figures as
                ' formatted for display, not the raw measurements.
                strCsvData += "" & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_SERIAL_NO).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_MACHINE_NAME).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_COUNT).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_AVE).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_SD).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_L_CV).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_COUNT).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_AVE).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_SD).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_N_CV).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_COUNT).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_AVE).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_SD).Value & Common.Csv.TextQuot
                strCsvData += "," & Common.Csv.TextQuot & .Cells(COL_IDX_QC_AGG_LIST_REAGENT_H_CV).Value & Common.Csv.TextQuot
            End With
            SW.WriteLine(strCsvData)
        Next

        'ファイルクローズ
        SW.Close()
        OutputCsv = True
    End Function

#End Region

#End Region

#End Region

#Region "Class"
    ''' <summary>
    ''' Accumulator for one meter's rows: identity fields from its last row plus, for each reagent
    ''' level, a count and the measured values. The lists are created with each instance so
    ''' UpdateGridData can add to them at once.
    ''' </summary>
    Private Class dgQcAggList
        Public Key As String
        Public ByotoName As String
        Public Serial_No As String
        Public Machine_Name As String
        ''' <summary>
        ''' Incremented with each Add to the matching value list, and passed as the count to
        ''' GetSDValue.
        ''' </summary>
        Public Reagent_L_Count As Integer
        Public Reagent_L_Value As New List(Of Double)
        Public Reagent_N_Count As Integer
        Public Reagent_N_Value As New List(Of Double)
        Public Reagent_H_Count As Integer
        Public Reagent_H_Value As New List(Of Double)
        Public ByotoId As String
    End Class
#End Region

    'ダブルバッファ処理のための関数
    Public Shared Sub EnableDoubleBuffering(ByVal control As Control)
        ' DoubleBuffered is a protected property of Control, so it is set through reflection with
        ' NonPublic, Instance and SetProperty. With buffering on, each repaint of the grid,
        ' including the custom header drawing, is composed off screen and shown at once.
        Dim t As Type = control.[GetType]()
        t.InvokeMember("DoubleBuffered", Reflection.BindingFlags.NonPublic Or _
                                         Reflection.BindingFlags.Instance Or _
                                         Reflection.BindingFlags.SetProperty, Nothing, _
                                         control, New Object() {True})
    End Sub


End Class
