Imports System.IO
Imports QC.Common

''' <summary>
''' グラフ画面: 呼出し元からの条件設定、画面表示、グラフ種類の切替、グラフ画像の削除、従来グラフの拡大
''' </summary>
Partial Public Class FrmQCGraph
    Inherits System.Windows.Forms.Form

#Region "private member"
    ' 単位フラグ("1":mg/dL それ以外:mmol/L)
    Private _UnitFlg As String

    ' 機器情報一覧("シリアルNo (病棟名, 機器名)")
    Private _aryMachineInfo As ArrayList

    ' グラフを描くシリアルNo一覧
    Private _arySerialNo As ArrayList

    ' メーター選択(メイン画面のメーター表示そのまま、全て表示は空文字)
    Private _serialNo As String
#End Region

    ''' <summary>
    ''' グラフの表示条件を設定する(画面表示の前に呼ぶ)
    ''' </summary>
    ''' <param name="strByotoID">病棟ID</param>
    ''' <param name="strByotoName">病棟名</param>
    ''' <param name="strSerialNo">メーター("シリアルNo (病棟名, 機器名)"、全て表示は空文字)</param>
    ''' <param name="strStrDate">開始日(yyyyMMdd)</param>
    ''' <param name="strEndDate">終了日(yyyyMMdd)</param>
    Public Sub SetGraphData(ByVal strByotoID As String, _
                            ByVal strByotoName As String, _
                            ByVal strSerialNo As String, _
                            ByVal strStrDate As String, _
                            ByVal strEndDate As String)
        ' Outer handler only logs failures; any field not reached before an exception keeps its
        ' previous value, and the form's Load later draws from these fields.
        Try
            Try
                ' A ward ID that CInt cannot convert falls back to the all-wards constant instead
                ' of failing the call.
                _byotoID = CInt(strByotoID)
            Catch ex As Exception
                _byotoID = CInt(QCConstants.BYOTO_ID_ALL)
            End Try

            _serialNo = strSerialNo
            _startDate = strStrDate
            _endDate = strEndDate

            TxtByotoName.Text = strByotoName
            ' An empty meter selection means all meters, so the box shows the all-data label
            ' instead of a blank.
            If _serialNo.Length > 0 Then
                TxtSerialNo.Text = _serialNo
            Else
                TxtSerialNo.Text = QCConstants.ALL_DATA_SET_SERIAL_STRING
            End If

            ' シリアルNoは先頭の空白まで
            Try
                ' Takes the text before the first space, e.g. "12345 (Ward A, Meter 1)" has
                ' IndexOf(" ") = 6, giving "12345"; for an empty string or one without a space
                ' IndexOf returns -1, Substring(0, -1) throws, and the catch sets "".
                _serialNo2 = _serialNo.Substring(0, _serialNo.IndexOf(" "))
            Catch ex As Exception
                _serialNo2 = ""
            End Try

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ScreenMove, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "SetGraphData", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub

    Private Sub FrmQCGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' 単位フラグ
            Try
                ' The connection is closed only on success; if GetUnitFlg throws, the flag becomes
                ' "", which takes the non-"1" (mmol/L) path.
                Dim dao As New DataMasterDao()
                _UnitFlg = dao.GetUnitFlg()
                dao.Disconnect()
            Catch ex As Exception
                _UnitFlg = ""
            End Try

            Dim db As New QCDB

            ' 病棟設定情報(印刷時の病棟ID)
            _byotoInfo = New QCDB.ByotoInfo
            ' A ward-info DB error is logged and shown, but loading continues with whatever
            ' _byotoInfo holds.
            If db.GetByotoInfo(_byotoInfo) = QCSystem.DBResult.ERROR_DB Then
                LogLib.LogWriter.WriteActionLog(CommonConst.OP_ERROR_DB, CLASS_NAME, EventLogEntryType.Error, QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "FrmQCGraph_Load", ErrorLevel.ErrorLevel1, "Error occurred when obtaining ward information." & QCDB.Message())
                MSGB.ShowErrorMSGBox("Error occurred when obtaining ward information." & QCDB.Message(), Nothing)
            End If

            ' 表示モードに応じた表示サイズ
            If db.GetDisplayMode() = QCSystem.DisplayMode.MODE_4_3 Then
                ' In 4:3 mode the window is fixed at 1280x720; otherwise it is maximized and the
                ' layout below follows the resulting size.
                Me.Width = 1280
                Me.Height = 720
            Else
                Me.WindowState = FormWindowState.Maximized
            End If
            ' Layout is derived from the form size, e.g. at 1280x720 the panel becomes 1238x582
            ' (720 - 115 - 23).
            PnlGraph.Width = Me.Width - 42
            PnlGraph.Height = Me.Height - 115 - 23
            ' The display picture is matched to the panel so ShowGraphFull scales a graph to
            ' exactly this area.
            PicGraphDisp.Size = PnlGraph.Size
            ' Buttons are anchored from the right edge: at width 1280 print sits at x 993 and
            ' close at x 1127.
            lblBtnPrint.Left = Me.Width - 287
            lblBtnClose.Left = Me.Width - 153

            ' 従来グラフで表示
            UpdateGraph()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ScreenOperation, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "FrmQCGraph_Load", ErrorLevel.ErrorLevel1, "Graph screen display error" & ex.Message)
            MSGB.ShowErrorMSGBox("Graph screen display error" & ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 従来グラフ／拡張グラフの切替
    ''' </summary>
    Private Sub ChkGraphExp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkGraphExp.CheckedChanged
        ' Print is re-enabled on every switch, whichever graph type is drawn next.
        Me.lblBtnPrint.Visible = True
        If ChkGraphExp.Checked = False Then
            UpdateGraph()
        Else
            UpdateGraphExp()
        End If
    End Sub

    ''' <summary>
    ''' グラフ画像(QCChartImage\)の削除。フォルダが無ければ作る
    ''' </summary>
    Private Sub DeleteQCGraphImage()
        ' The image folder is rebuilt from the application base directory each call, so the path
        ' does not depend on the current working directory.
        QCChartImageDir = AppDomain.CurrentDomain.BaseDirectory & QCChartImage
        If Directory.Exists(QCChartImageDir) = False Then
            Directory.CreateDirectory(QCChartImageDir)
        End If
        ' Only names matching "*_*.*" (containing an underscore) are removed; other files stay,
        ' and a File.Delete failure is not caught here and reaches the caller.
        For Each strFile As String In Directory.GetFiles(QCChartImageDir, "*_*.*")
            File.Delete(strFile)
        Next
    End Sub

    ''' <summary>
    ''' 従来グラフの1機器を拡大表示する
    ''' </summary>
    ''' <param name="nGraphNo">グラフNo</param>
    Private Sub ShowGraphFull(ByVal nGraphNo As Integer)
        ' _sGraphPosList rows hold left, top, right, bottom of one graph in the list image; e.g.
        ' (100, 50, 400, 250) gives a source rectangle at 100,50 sized 300x200, stretched onto the
        ' whole display bitmap. A bad nGraphNo or missing image lands in the catch.
        Try
            ' 一覧の画像からそのグラフの範囲を切り出して、表示領域いっぱいに描く
            Dim rectGraph As New RectangleF(_sGraphPosList(nGraphNo, 0), _
                                            _sGraphPosList(nGraphNo, 1), _
                                            _sGraphPosList(nGraphNo, 2) - _sGraphPosList(nGraphNo, 0), _
                                            _sGraphPosList(nGraphNo, 3) - _sGraphPosList(nGraphNo, 1))
            ' The target bitmap uses the display picture's current size, so the enlarged graph
            ' fills the area set in Load.
            Dim bm As New Bitmap(PicGraphDisp.Width, PicGraphDisp.Height)
            Using g As Graphics = Graphics.FromImage(bm)
                g.Clear(Color.White)
                ' Bicubic interpolation smooths the enlargement of the cut-out region.
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(PicGraph.Image, New RectangleF(0, 0, bm.Width, bm.Height), rectGraph, GraphicsUnit.Pixel)
            End Using
            ReplaceImage(PicGraphDisp, bm)

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.QUANTITATION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "ShowGraphFull", ErrorLevel.ErrorLevel1, "Graph drawing process error" & ex.Message)
            MSGB.ShowErrorMSGBox("Graph drawing process error" & ex.Message, Nothing)
        End Try
    End Sub

End Class
