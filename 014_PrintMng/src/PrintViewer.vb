' Shows a print preview window that holds a fixed document in a document viewer and prints it
' through a WPF print dialog. A caller first calls SetPrintPrm, which stores the copy count,
' printer name and orientation in fields and loads the viewer. The print command then reads those
' fields, takes a queue from GetPrintQueue and, once the user confirms the dialog, CommandPrinting
' sends the viewer's document to PrintOutNormal. The IsPrinting flag and the saved default printer
' name are shared with the Closed handler, which passes that name to SetDefaultPrinter and then
' notifies the owner window.
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Printing
Imports System.Drawing.Printing
Imports LogLib
Imports PrintMng.Common.Print
Imports PrintMng.Common.XML

Public Class PrintViewer
    '-------------------------------------------------------
    '   定数定義
    '-------------------------------------------------------
    ''' <summary>クラス名</summary>
    Private Const CLASS_NAME As String = "PrintViewer"
    '-------------------------------------------------------
    '   変数定義
    '-------------------------------------------------------
    Private SetCount As Integer
    ''' <summary>
    ''' Printer name from SetPrintPrm. It is read only in GetPrintQueue's fallback search, which
    ''' matches a local queue by name when the network lookup finds nothing.
    ''' </summary>
    Private SetPrinter As String
    ''' <summary>
    ''' Orientation from SetPrintPrm. It is applied to the dialog ticket in CommandBinding_Executed
    ''' and again to both tickets in PrintOutNormal.
    ''' </summary>
    Private SetDirection As Printing.PageOrientation
    ''' <summary>環境マスター</summary>
    Private EnvRec As Common.DataEnvironmentDao.DataEnvironment
    Private PrintDocument As FixedDocument
    Private _preFix As String
    Private _Title As String

    ''' <summary>
    ''' 印刷途中フラグ
    ''' </summary>
    Private IsPrinting As Boolean = False
    ''' <summary>
    ''' デフォルトプリンタ
    ''' </summary>
    Private defaultPrinterName As String = ""

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal mEnvRec As Common.DataEnvironmentDao.DataEnvironment)
        Try
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()
            ' InitializeComponent() 呼び出しの後で初期化を追加します。

            Me.WindowState = Windows.WindowState.Maximized
            Me.ResizeMode = Windows.ResizeMode.NoResize
            Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner

            ' GetPrintQueue later reads the printer name from this record, so it must be set
            ' before the print command runs.
            Me.EnvRec = mEnvRec

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' ツールバーのオーバーフローコントロールを非表示にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Toolbar_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Dim targetToolBar As ToolBar = TryCast(sender, ToolBar)
            ' If the toolbar template has no part named "OverflowGrid", TryCast yields Nothing and
            ' nothing is hidden; a sender that is not a ToolBar throws here, and the exception is
            ' logged.
            Dim overflowGrid As FrameworkElement = TryCast(targetToolBar.Template.FindName("OverflowGrid", targetToolBar), FrameworkElement)
            If Not (IsNothing(overflowGrid)) Then
                overflowGrid.Visibility = Windows.Visibility.Collapsed
            End If

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 印刷パラメータセット
    ''' </summary>
    ''' <param name="prmDoc"></param>
    ''' <param name="prmCount"></param>
    ''' <param name="prmPrinter"></param>
    ''' <param name="prmDirection"></param>
    Public Sub SetPrintPrm(ByVal prmDoc As List(Of Canvas), ByVal prmCount As Integer, ByVal prmPrinter As String, ByVal prmDirection As Printing.PageOrientation, ByVal prmPrefix As String, ByVal prmPrintTitle As String)
        Try
            _preFix = prmPrefix
            _Title = prmPrintTitle
            Me.PrintDocument = CreateFixedDocumentFromFixedPages(prmDoc, False)
            With Me.documentViewer1
                ' The viewer is cleared first so that it drops its previous document before taking
                ' the new one.
                .Document = Nothing
                .Document = Me.PrintDocument
                Me.SetCount = prmCount
                Me.SetPrinter = prmPrinter
                Me.SetDirection = prmDirection
                ' Zooms the viewer so that as many whole pages as possible fit across its width.
                .FitToMaxPagesAcross()
            End With
        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 印刷パラメータセット
    ''' </summary>
    ''' <param name="prmDoc"></param>
    ''' <param name="prmCount"></param>
    ''' <param name="prmPrinter"></param>
    ''' <param name="prmDirection"></param>
    Public Sub SetPrintPrm(ByVal prmDoc As FixedDocument, ByVal prmCount As Integer, ByVal prmPrinter As String, ByVal prmDirection As Printing.PageOrientation)

        Try
            ' This overload takes a finished FixedDocument, so no conversion runs and _preFix and
            ' _Title keep their previous values.
            Me.PrintDocument = prmDoc
            With Me.documentViewer1
                .Document = Nothing
                .Document = Me.PrintDocument
                Me.SetCount = prmCount
                Me.SetPrinter = prmPrinter
                Me.SetDirection = prmDirection
                .FitToMaxPagesAcross()
            End With

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CommandBinding_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            ' Marking the command handled stops it routing further, so only this print path runs.
            e.Handled = True
            Dim viewer As DocumentViewer = DirectCast(sender, DocumentViewer)
            Dim doc As FixedDocument = DirectCast(viewer.Document, FixedDocument)

            Dim dlg As New PrintDialog()
            ' Clearing Topmost lets the print dialog come up in front of the maximized preview.
            Me.Topmost = False
            dlg.PrintTicket.PageOrientation = SetDirection

            With dlg
                .PrintTicket.CopyCount = Me.SetCount
                .PageRangeSelection = PageRangeSelection.AllPages
                ' When GetPrintQueue returns Nothing, the next line throws on .PrintQueue, the
                ' exception is logged below, and no dialog is shown.
                .PrintQueue = GetPrintQueue()
                ' Copies the queue's own colour setting so the dialog starts with the printer's
                ' colour mode.
                .PrintTicket.OutputColor = .PrintQueue.UserPrintTicket.OutputColor
            End With

            doc.PrintTicket = DirectCast(dlg.PrintTicket, PrintTicket)
            ' ShowDialog returns a nullable Boolean; only an explicit True prints, and False or no
            ' value leaves the preview open.
            Dim docCopies As Nullable(Of Boolean) = dlg.ShowDialog()
            If docCopies.HasValue AndAlso docCopies.Value Then
                Call CommandPrinting(dlg)
                ' If CommandPrinting throws, the exception is logged below and this Close is
                ' skipped.
                Me.Close()
            End If

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="dlg"></param>
    Private Sub CommandPrinting(ByVal dlg As System.Windows.Controls.PrintDialog)

        Try
            ' 現在のカーソルを砂時計にする
            '   （システムメニューファイル印刷でWPF側カーソルは制御が効かない。その為ここでセットする）
            Dim doc As FixedDocument
            Dim d As New System.Drawing.Printing.PrintDocument()
            ' Records the system default printer before printing so that the Finally block and the
            ' Closed handler can pass this name to SetDefaultPrinter.
            defaultPrinterName = d.PrinterSettings.PrinterName
            System.Windows.Input.Mouse.OverrideCursor = Input.Cursors.Wait
            '印刷中
            IsPrinting = True
            doc = DirectCast(Me.documentViewer1.Document, FixedDocument)

            Dim prmMode As String = GetValueBySettingConfig("print", "PrintMode")

            Call PrintOutNormal(doc, dlg)

            ' Close raises the Closed event while IsPrinting is still True, so PrintViewer_Closed
            ' also calls SetDefaultPrinter before the Finally block runs.
            Me.Close()

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Rethrows after logging, so CommandBinding_Executed logs the same exception again.
            Throw
        Finally
            ' Finally runs on both success and failure, so the cursor and the printing flag are
            ' reset in every case.
            Call SetDefaultPrinter(defaultPrinterName)
            ' 砂時計カーソルを元に戻す
            System.Windows.Input.Mouse.OverrideCursor = Nothing
            '印刷中解除
            IsPrinting = False
        End Try

    End Sub

    ''' <summary>
    ''' 印刷プレビュー画面クローズ時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub PrintViewer_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' IsPrinting is True here when the window closes from inside CommandPrinting, before its
        ' Finally block has run.
        Try
            '印刷中・デフォルトプリンタが取得出来ていれば
            If IsPrinting AndAlso defaultPrinterName <> "" Then
                '元のデフォルトプリンタに戻す
                Call SetDefaultPrinter(defaultPrinterName)
                ' 砂時計カーソルを元に戻す
                System.Windows.Input.Mouse.OverrideCursor = Nothing
            End If

            ' Owner is cast to MainWindow; any other owner makes the cast throw, and the exception
            ' is logged.
            DirectCast(Me.Owner, MainWindow).ClosePrintView()
        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 通常印刷
    ''' </summary>
    ''' <param name="prmDoc"></param>
    ''' <param name="dlg"></param>
    Private Sub PrintOutNormal(ByVal prmDoc As FixedDocument, ByVal dlg As System.Windows.Controls.PrintDialog)
        Try
            ' The orientation is set on both the dialog ticket and the document ticket.
            dlg.PrintTicket.PageOrientation = SetDirection
            'Canvasをページに変換するとPageOrientationが反映されない為、以下を追加（.Net3.5SP1の既知のバグ？）
            prmDoc.PrintTicket.PageOrientation = SetDirection

            ' The assembly name is passed as the print job description.
            dlg.PrintDocument(prmDoc.DocumentPaginator, My.Application.Info.AssemblyName)

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Shows the error to the user, then rethrows so that CommandPrinting's Finally block
            ' still resets state.
            MessageBox.Show(Me, ex.Message, Me.Title, MessageBoxButton.OK, MessageBoxImage.Error)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' プリントキューの取得
    ''' </summary>
    Private Function GetPrintQueue() As System.Printing.PrintQueue
        Try
            ' The queue is chosen from the environment record's printer name, not from SetPrinter.
            Dim prmPrinterName As String = EnvRec.PrintName
            Dim queue As PrintQueue = Nothing
            'ネットワークプリンタの場合
            If (prmPrinterName.Length > 1) AndAlso (Strings.Left(prmPrinterName, 2) = "\\") Then
                'ネットワークプリンタの場合
                For Each PrinterName1 As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                    If prmPrinterName = PrinterName1 Then
                        ' Errors for a matched printer are swallowed, the loop goes on, and queue
                        ' stays Nothing for the fallback below.
                        Try
                            ' Example: for "\\srv\prn", IndexOf finds position 5, Mid(…,1,5) gives
                            ' "\\srv", and Right with length 9-5-1=3 gives "prn".
                            Dim FindNo As String = PrinterName1.IndexOf("\", 2)
                            Dim ComputerName As String = CType(Strings.Mid(PrinterName1, 1, FindNo), String)
                            Dim PrinterName2 As String = Strings.Right(PrinterName1, PrinterName1.Length - FindNo - 1)

                            ' Connects to the remote print server named by the "\\server" prefix
                            ' and asks it for the queue by its short name.
                            Dim ps As New PrintServer(ComputerName)
                            Return ps.GetPrintQueue(PrinterName2)
                        Catch ex As Exception
                        End Try
                    End If
                Next PrinterName1
            Else
                ' Create a local print server object.
                Dim localServer As New LocalPrintServer()
                ' Names without a leading "\\" are looked up on the local server and returned
                ' directly, so the fallback below is never reached for them.
                Return localServer.GetPrintQueue(prmPrinterName)
            End If

            ' This is reached only for network names when no installed printer matched or the
            ' remote lookup failed.
            If queue Is Nothing Then
                '内部プリンタから探す
                Dim localServer As New LocalPrintServer()
                ' Retrieving collection of local printer on user machine
                Dim LocalPrinterCollection As PrintQueueCollection = localServer.GetPrintQueues()
                For intCnt As Integer = 0 To LocalPrinterCollection.Count - 1
                    ' Local queues are matched by exact name against SetPrinter.
                    If SetPrinter = LocalPrinterCollection(intCnt).Name Then
                        queue = LocalPrinterCollection(intCnt)
                        Exit For
                    End If
                Next
            End If
            ' Returns Nothing when no local queue name matched.
            Return queue
        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Law, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Any exception is logged and yields Nothing, which the caller then uses as the
            ' dialog's queue.
            Return Nothing
        End Try
    End Function

End Class
