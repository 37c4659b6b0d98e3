' Builds one printable report for the current terminal and then either prints it directly or hands
' it to a preview window. When the window closes, it deletes the report's staged rows. The
' constructor loads the first master record and this machine's environment record, and the Loaded
' event then runs PrintExecute. PrintExecute checks that a printer is available, picks a report
' builder by My.Application.ReportId, and turns the loaded rows into a list of page canvases.
' My.Application.PreviewMode then chooses between sending a FixedDocument straight to the printer
' and showing the shared PrintViewer. Rows are loaded with the machine name and
' My.Application.ReportGroupSeq, and the Closed handler passes the same two keys to the matching
' DAO's delete.
Imports PrintMng.Common
Imports LogLib
Imports LogLib.LogWriter
Imports System.Windows.Documents
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Printing
Imports System.Management

Public Class MainWindow

    ''' <summary>
    ''' Source name written into every exception log entry from this window.
    ''' </summary>
    Private Const CLASS_NAME As String = "MainWindow"

    Private EnvDao As DataEnvironmentDao

    ''' <summary>
    ''' Environment record for this terminal. Its printer name and copy count feed the preview, and
    ''' direct printing receives the whole record.
    ''' </summary>
    Private EnvRec As DataEnvironmentDao.DataEnvironment

    ''' <summary>
    ''' First master record from the constructor, handed to every report builder's SetPrm.
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster

    ''' <summary>
    ''' The DAOs are created once in the constructor. The same instance loads rows in the GetRxxx
    ''' functions and deletes them in the Closed handler, and this one serves both R001 and R002.
    ''' </summary>
    Private mDataPoctRpt001Dao As DataPoctRpt001Dao         'Timeアプリケーションテーブル
    Private mDataQcRpt001Dao As DataQcRpt001Dao             'Qcアプリケーションテーブル
    Private mDataMeterRpt001Dao As DataMeterRpt001Dao       '設備機器管理帳票テーブル
    Private mDataMeterRpt002Dao As DataMeterRpt002Dao       '設備機器管理帳票テーブル
    Private mDataUnregistRpt001Dao As DataUnregistRpt001Dao '登録されていない患者一覧
    Private mDataOrderRpt001Dao As DataOrderRpt001Dao       'オーダー受信一覧
    Private mDataQcRpt002Dao As DataQcRpt002Dao             'QC結果一覧
    Private mDataQcRpt003Dao As DataQcRpt003Dao             'QCレートグラフ

    ''' <summary>
    ''' Page canvases from the selected report builder. The list is empty when ReportId matches no
    ''' case, and Nothing when the builder's function caught an exception.
    ''' </summary>
    Private PrintCanvas As List(Of Canvas)                      '印刷要素キャンバス
    Private Const MARGIN_BOTTOM As Integer = 17
    Private Const TITLE_FONTSIZE As Integer = 25
    Private Const HEADER_HEIGHT2_FONT_SIZE As Integer = 16
    Private Const HEADER_CALC_MARGIN_TOP As Integer = 10
    ''' <summary>
    ''' Reset to False before every build and passed to CreateFixedDocumentFromFixedPages; nothing
    ''' in this class sets it to True.
    ''' </summary>
    Private IsChangePrtDirec As Boolean                         '印刷方向の切り替え通知
    ''' <summary>
    ''' MakeCanvasForPrint sets Landscape for every report id it handles.
    ''' </summary>
    Private PrtDirec As PageOrientation                         '印刷方向
    Private ReportTitle As String                               '帳票タイトル
    ''' <summary>
    ''' Created on the first preview and reused afterwards; ClosePrintView clears it.
    ''' </summary>
    Private PrintViewForm As PrintViewer                        'PrintViewer
    Private Messager As New KeyMessage

    ''' <summary>
    ''' プリントビューオープン処理
    ''' </summary>
    ''' <param name="prmDocument">List(Of Canvas)</param>
    ''' <param name="prmOrient">System.Printing.PageOrientation</param>
    ''' <param name="prmPrefix">String</param>
    ''' <param name="prmReportTitle">String</param>
    Public Sub OpenPrintview(prmDocument As List(Of Canvas), prmOrient As PageOrientation, prmPrefix As String, prmReportTitle As String)
        Try
            '一つのフォームのみ使用する
            If IsNothing(PrintViewForm) Then
                ' The viewer receives the environment record read in the constructor.
                PrintViewForm = New PrintViewer(EnvRec)
            End If

            ' Every call reinitializes the viewer with the new canvases, orientation, prefix and
            ' title, even when an existing viewer is reused.
            With PrintViewForm
                .Owner = Me
                ' The window is hidden, not closed. Closing would run the Closed handler that
                ' deletes the staged rows, and as Owner it would also close the viewer.
                Me.Visibility = System.Windows.Visibility.Hidden
                '最前面に出す
                .Topmost = True

                '印刷プレビュー初期化
                .SetPrintPrm(prmDocument, EnvRec.PrintCount, EnvRec.PrintName, prmOrient, prmPrefix, prmReportTitle)
                'Showメソッドでは最前面に表示されないため対応
                .ShowActivated = True
                .Show()
            End With

        Catch ex As Exception
            ' The failure is only logged. If it happens after the Visibility change, this window
            ' stays hidden.
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' プリントビュークローズ処理
    ''' </summary>
    Public Sub ClosePrintView()
        ' With no viewer open nothing happens, so the staged rows are kept.
        Try
            '　オブジェクト未生成の場合、終了。
            If IsNothing(PrintViewForm) Then
                Return
            Else
                ' The reference is cleared before Close, and Close raises MainWindow_Closed, which
                ' deletes the rows for the current ReportId.
                PrintViewForm = Nothing
                '自分を閉じる
                Me.Close()
            End If
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' プリントに関わる全設定を行う
    ''' </summary>
    Public Sub New()

        ' Any failure here is logged and construction goes on with later fields unset. For
        ' example, if the master load throws, the environment record is never read.
        Try

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            Call InitializeComponent()

            ' One DAO per report table, so each report id loads and deletes through its own
            ' object.
            mDataPoctRpt001Dao = New DataPoctRpt001Dao
            mDataQcRpt001Dao = New DataQcRpt001Dao
            mDataMeterRpt001Dao = New DataMeterRpt001Dao
            mDataMeterRpt002Dao = New DataMeterRpt002Dao
            mDataUnregistRpt001Dao = New DataUnregistRpt001Dao
            mDataOrderRpt001Dao = New DataOrderRpt001Dao
            mDataQcRpt002Dao = New DataQcRpt002Dao
            mDataQcRpt003Dao = New DataQcRpt003Dao

            '帳票用のマスタを取得する。
            Using MasterDao As New DataMasterDao
                Call MasterDao.Load()
                ' Only the first master record is used.
                MasterRec = MasterDao.DataMasters(0)
            End Using

            EnvDao = New DataEnvironmentDao
            '該当コンピュータの環境設定を取得する。
            Call EnvDao.LoadByTermId(Environment.MachineName)
            ' The environment record is looked up by this computer's name and the first match is
            ' taken.
            EnvRec = EnvDao.GetRecord(0)
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            ' The whole print flow starts as soon as the window loads, with no user action.
            Call PrintExecute()
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 画面に表示する印刷書類の作成
    ''' </summary>
    Public Sub PrintExecute()

        Try
            ' Nothing is built or shown when no printer can be used, the cursor is never
            ' changed, and the window is closed.
            If Not CheckPrintInfo() Then
                Call Me.Close()
                Exit Sub
            End If
            '処理を外にださないように
            '砂時計は表示する

            Mouse.OverrideCursor = Cursors.Wait

            ' Cleared on each run so a value from an earlier run cannot reach
            ' CreateFixedDocumentFromFixedPages.
            Me.IsChangePrtDirec = False

            'ガーベージコレクション
            GC.Collect()

            '印刷対象のキャンバスを取得
            Call Me.MakeCanvasForPrint()

            'プレビューのモードを決定 D:ダイレクト印刷 P:プレビュー
            Select Case My.Application.PreviewMode
                ' In direct mode the pages are printed with the report's orientation and the
                ' environment record, and the window is then closed, which deletes the rows. A
                ' PreviewMode other than D or P builds the canvases but neither prints nor
                ' previews them.
                Case "D"
                    'ダイレクト出力

                    Dim FixedDocument As FixedDocument = Common.Print.CreateFixedDocumentFromFixedPages(Me.PrintCanvas, Me.IsChangePrtDirec) '印刷用のドキュメント

                    Call Common.Print.PrintOut(FixedDocument, Me.PrtDirec, Me.EnvRec)
                    Call Me.Close()
                ' In preview mode the window stays open but hidden, and the rows are deleted only
                ' once ClosePrintView closes it.
                Case "P"
                    'プレビュー出力
                    Call Me.OpenPrintview(Me.PrintCanvas, PrtDirec, "", Me.ReportTitle)
            End Select

            'カーソルを元に戻す
            Mouse.OverrideCursor = Nothing
        Catch ex As Exception
            ' The cursor is reset here as well, so an exception does not leave the wait cursor
            ' showing.
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            'カーソルを元に戻す
            Mouse.OverrideCursor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' 印刷に必要な情報を確認する
    ''' </summary>
    ''' <returns>True:使用可能/False:使用不可能</returns>
    Private Function CheckPrintInfo() As Boolean

        Try
            ' The function's default result is False; the success path returns True explicitly.
            CheckPrintInfo = False
            'プリンターの取得が出来ていない場合
            If EnvRec.PrintName = "" Then
                If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                    ' The message is shown before returning False, so the caller just closes
                    ' the window without any further notice.
                    Messager.ShowAc(Me, "E013", "Printer")
                    Return CheckPrintInfo
                End If
            End If

            Return True

        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Any exception counts as no usable printer: the same E013 message is shown and False
            ' makes the caller close the window.
            Messager.ShowAc(Me, "E013", "Printer")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 印刷するオブジェクトを作成する
    ''' </summary>
    ''' <remarks>
    ''' 帳票ID毎にキャンバスオブジェクトを作成する。
    ''' </remarks>
    Private Sub MakeCanvasForPrint()

        Try
            ' Starting with an empty list means an unmatched ReportId leaves PrintCanvas empty
            ' instead of holding the previous report's pages.
            Me.PrintCanvas = New List(Of Canvas)

            ' Each case sets orientation, builder and the resource key "Title" plus the id. For
            ' example, "R012" gives Landscape, GetR012ReportCanvas and resource "TitleR012".
            Select Case My.Application.ReportId
                Case "R001"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR001ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR001")
                Case "R002"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR002ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR002")
                Case "R003"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR003ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR003")
                Case "R004"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR004ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR004")
                Case "R005"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR005ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR005")
                Case "R010"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR010ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR010")
                Case "R011"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR011ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR011")
                Case "R012"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR012ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR012")
                Case "R013"
                    Me.PrtDirec = PageOrientation.Landscape
                    Me.PrintCanvas = Me.GetR013ReportCanvas
                    Me.ReportTitle = My.Application.Resources("TitleR013")
            End Select
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' R001(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR001ReportCanvas() As List(Of Canvas)

        ' Stays Nothing if loading or building throws, and that Nothing becomes PrintCanvas.
        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R001Report

        Try
            ' Rows are selected by this machine's name and the current report group sequence, the
            ' same keys the Closed handler deletes by.
            Call mDataPoctRpt001Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataPoctRpt001Dao.DataPoctRpt001s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            ' Close runs even after a failure. The canvas list is taken before Close and returned
            ' after it, so callers use it once the report object is closed.
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R002(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR002ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R002Report

        Try
            ' R002 reads through the R001 DAO with its own loader, LoadR002byp, and its rows are
            ' deleted by the same helper as R001's.
            Call mDataPoctRpt001Dao.LoadR002byp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataPoctRpt001Dao.DataPoctRpt001s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R003(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR003ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R003Report

        Try
            ' R003 loads from the QC table DAO and reads its DataQcRpt001s list.
            Call mDataQcRpt001Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataQcRpt001Dao.DataQcRpt001s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R004(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR004ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R004Report

        Try
            ' R004 uses the second meter DAO, while R005 below uses the first one.
            Call mDataMeterRpt002Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)

            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataMeterRpt002Dao.DataMeterRpt002s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R005(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR005ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R005Report

        Try
            ' R005 loads through mDataMeterRpt001Dao, and MainWindow_Closed deletes through the
            ' same object.
            Call mDataMeterRpt001Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataMeterRpt001Dao.DataMeterRpt001s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R010(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR010ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R010Report

        Try
            ' R010 loads the unregistered-patient rows for this terminal and group.
            Call mDataUnregistRpt001Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataUnregistRpt001Dao.DataUnregistRpt001s)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R011(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR011ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R011Report

        Try
            ' From here on, rows are passed to SetPrm through each DAO's Records property.
            Call mDataOrderRpt001Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataOrderRpt001Dao.Records)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R012(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR012ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R012Report

        Try
            ' R012 reads QC result rows through mDataQcRpt002Dao.
            Call mDataQcRpt002Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataQcRpt002Dao.Records)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    ''' <summary>
    ''' R013(ReportId)用のキャンバスリストを取得する。
    ''' </summary>
    ''' <returns>Canvasリスト</returns>
    Private Function GetR013ReportCanvas() As List(Of Canvas)

        Dim rtReports As List(Of Canvas) = Nothing

        Dim ReportObj As New R013Report

        Try
            ' R013 reads through mDataQcRpt003Dao, the last of the nine report ids.
            Call mDataQcRpt003Dao.Loadbyp(Environment.MachineName, My.Application.ReportGroupSeq)
            '検索後、帳票要素セットおよび描画
            Call ReportObj.SetPrm(MasterRec, mDataQcRpt003Dao.Records)

            rtReports = ReportObj.GetCanvas
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally
            Call ReportObj.Close()
        End Try

        Return rtReports

    End Function

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Deletion is chosen by the same ReportId as the build, with the same machine name and
        ' group sequence. An id that matches no case deletes nothing.
        Select Case My.Application.ReportId
            Case "R001"
                ' R001 and R002 share one table, so both go through the helper, which logs a
                ' failed delete. Its return value is not used here.
                Call DeleteDataPoctRpt001Data(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R002"
                Call DeleteDataPoctRpt001Data(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R003"
                Call mDataQcRpt001Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R004"
                Call mDataMeterRpt002Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R005"
                Call mDataMeterRpt001Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R010"
                Call mDataUnregistRpt001Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R011"
                Call mDataOrderRpt001Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R012"
                Call mDataQcRpt002Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)
            Case "R013"
                Call mDataQcRpt003Dao.deletebyp(Environment.MachineName, My.Application.ReportGroupSeq)

        End Select
    End Sub

    ''' <summary>
    ''' データ削除処理
    ''' </summary>
    ''' <param name="prmTermId">対象端末ID</param>
    ''' <param name="prmGroupSeq">グループSEQ</param>
    ''' <returns>True 処理成功:処理残ってない False 処理失敗:処理残った</returns>
    Private Function DeleteDataPoctRpt001Data(ByVal prmTermId As String, ByVal prmGroupSeq As String) As Boolean
        ' Default result; it is what the function returns when the delete throws.
        DeleteDataPoctRpt001Data = False

        Try
            Call mDataPoctRpt001Dao.deletebyp(prmTermId, prmGroupSeq)

            ' True means the delete call returned without an exception.
            Return True
        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(OccuerdPointID.ExceptionError, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Function

End Class
