' Builds printable WPF fixed documents from canvases, prints them, and prints PDF files through
' Adobe Acrobat or Reader. CreatePageContentFromCanvas wraps each canvas in a FixedPage sized as a
' landscape or portrait page, and CreateFixedDocumentFromFixedPages gathers those pages into a
' FixedDocument. PrintOut builds a PrintTicket from an environment record and hands it to
' DirectPrint, which temporarily makes the target printer the Windows default through WMI while
' the document prints. PrintPDF temporarily swaps the default queue's user ticket, launches
' Acrobat hidden, and polls the spooler for the matching job. SetPageFooter and SetFooterInfoSize
' draw a double-rule footer with a right-aligned label onto a page canvas.
Imports System.Runtime.InteropServices
Imports System.Printing
Imports System.Windows.Xps.Packaging
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports LogLib.LogWriter

Namespace Common
Public Class Print

    Private Const CLASS_NAME As String = "Print"

    ''' <summary>
    ''' Landscape A4 page width in WPF layout units; CreatePageContentFromCanvas uses the same 1123
    ''' x 794 pair, swapped for portrait pages.
    ''' </summary>
    Public Const A4_WIDTH As Integer = 1123

    Public Const A4_HEIGHT As Integer = 794

    '計算用の長さをあらかじめ設定
    Public Const CALC_HEIGHT As Integer = 100

    '水平余白（Top）
    Public Const MARGIN_HORIZON_TOP As Integer = 0

    Public Const HEADER_HEIGHT2_MARGIN_TOP As Integer = 10


    '消すな
    '縦余白（Footer）
    Public Const FOOTER_HEIGHT As Integer = 80
    Public Const FOOTER_FONTSIZE As Integer = 12
    Public Const FOOTER_MARGIN_TOP As Integer = 12

    '余白（左）
    Public Const MARGIN_LEFT As Integer = 35

    '余白（右）
    Public Const MARGIN_RIGHT As Integer = 50

    '余白（上）
    Public Const MARGIN_TOP As Integer = 17

    ' ヘッダの高さ
    Public Const HEADER_HEIGHT As Integer = 50

    Private Const TITLE_FONTSIZE As Integer = 23

    Public Const MAKE_DATE_FONTSIZE As Integer = 14
    Public Const MAKE_DATE_MARGIN_BOTTOM As Integer = 5

    Private Const HEADER_HEIGHT2_FONT_SIZE As Double = 13.5

    'Direction of printing
    Enum PrintDirection
        Landscape = 0
        Portrait = 1
    End Enum

#Region "Winspool dll"

    ''' <summary>
    ''' Managed layout of the Win32 PRINTER_INFO_2 record; marshalling is sequential, so field order
    ''' and types must match the native structure exactly.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure PRINTER_INFO_2

        Public pServerName As String
        Public pPrinterName As String
        Public pShareName As String
        Public pPortName As String
        Public pDriverName As String
        Public pComment As String
        Public pLocation As String
        Public pDevMode As IntPtr
        Public pSepFile As String
        Public pPrintProcessor As String
        Public pDatatype As String
        Public pParameters As String
        Public pSecurityDescriptor As IntPtr
        Public Attributes As UInteger
        Public Priority As UInteger
        Public DefaultPriority As UInteger
        Public StartTime As UInteger
        Public UntilTime As UInteger
        Public Status As UInteger
        Public cJobs As UInteger
        Public AveragePPM As UInteger
    End Structure

    ''' <summary>
    ''' The handle returned in hPrinter must be released with ClosePrinter; IntPtr.Zero for pDefault
    ''' requests default access.
    ''' </summary>
    <DllImport("winspool.drv", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, _
    ByRef hPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)> _
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Follows the usual two-call pattern: a call with a null buffer reports the size needed in
    ''' pcbNeeded, then a second call with a buffer of that size fills it; level 2 yields a
    ''' PRINTER_INFO_2.
    ''' </summary>
    <DllImport("winspool.drv", SetLastError:=True)> _
    Private Shared Function GetPrinter(ByVal hPrinter As IntPtr, _
    ByVal dwLevel As Integer, ByVal pPrinter As IntPtr, _
    ByVal cbBuf As Integer, ByRef pcbNeeded As Integer) As Boolean
    End Function

#End Region

    'canvas　ファイル名なし
    ''' <summary>
    ''' キャンパスをFixedPageと関連づけてDocumentにする
    ''' </summary>
    ''' <param name="prmCanvas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreatePageContentFromCanvas(ByVal prmCanvas As Canvas, Optional IsUniform As Boolean = False) As PageContent

        ' The canvas becomes a child of the new FixedPage, so it must not already have a parent.
        ' It is also changed in place: its page position is always set, and in uniform mode its
        ' transform is set too.
        Try


            '① FixedPage を作る
            Dim myPageContent As New PageContent()
            Dim myFixedPage As New FixedPage()
            ' PageContent takes its FixedPage only through IAddChild; the page is attached before
            ' it is sized and filled.
            CType(myPageContent, IAddChild).AddChild(myFixedPage)


            Dim paperWidth As Double = 1123 ' A4横　Landscape
            Dim paperHeight As Double = 794 'A4横

            ' Uniform mode always uses the landscape paper and rotates tall canvases 90 degrees
            ' about their centre to fit it; wide or square canvases are added without an explicit
            ' position.
            If IsUniform Then
                If prmCanvas.Height > prmCanvas.Width Then

                    prmCanvas.RenderTransformOrigin = New Point(0.5, 0.5)
                    prmCanvas.RenderTransform = New RotateTransform(90)


                    ' Rotation about the centre keeps the centre fixed, so these offsets move the
                    ' rotated image into place. For a 794 x 1123 canvas, (794 - 1123) / 2 =
                    ' -164.5, so Top is -164.5 and Left is 164.5 - 17 = 147.5. The rotated image
                    ' then starts at y 0 and at x -17, which is MARGIN_TOP left of the page edge.
                    Dim rotateToLeft As Double = (prmCanvas.Width - prmCanvas.Height) / 2
                    FixedPage.SetTop(prmCanvas, rotateToLeft)
                    FixedPage.SetLeft(prmCanvas, -rotateToLeft - Print.MARGIN_TOP)
                End If

            Else

                ' Non-uniform mode follows the canvas's own shape: wider than tall gets the
                ' landscape page, square or taller gets portrait, and the canvas is pushed down by
                ' MARGIN_TOP.
                If prmCanvas.Height < prmCanvas.Width Then
                    '横向
                    paperWidth = 1123 ' A4横　Landscape
                    paperHeight = 794 'A4横
                Else
                    '縦向き
                    paperWidth = 794  'A4 portlate. 
                    paperHeight = 1123 'A4portlate 
                End If

                FixedPage.SetLeft(prmCanvas, 0)
                FixedPage.SetTop(prmCanvas, Print.MARGIN_TOP)

            End If

            '③ ページサイズを設定する
            myFixedPage.Width = paperWidth
            myFixedPage.Height = paperHeight

            '④ Visualを描画する
            myFixedPage.Children.Add(prmCanvas)

            '⑤ ページレイアウトを行う
            Dim pageSize As New Size(paperWidth, paperHeight)
            ' Measuring and arranging at the paper size forces layout now, so the page is complete
            ' before it is paginated or printed.
            myFixedPage.Measure(pageSize)
            myFixedPage.Arrange(New Rect(New Point(), pageSize))
            myFixedPage.UpdateLayout()

            Return myPageContent


        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Pages are added in list order, and each PageContent carries its canvas's Tag. If a page
    ''' fails, the error is logged and the document comes back with only the pages built before it;
    ''' no exception reaches the caller.
    ''' </summary>
    Public Shared Function CreateFixedDocumentFromFixedPages(ByVal prmCanvasList As List(Of Canvas), Optional IsUniform As Boolean = False) As FixedDocument

        Dim myFixedDocument As New FixedDocument
        Dim myPageContent As PageContent
        Try
            ' FixedPageをDocumentに追加する
            For i As Integer = 0 To prmCanvasList.Count - 1
                myPageContent = CreatePageContentFromCanvas(prmCanvasList(i), IsUniform)
                myPageContent.Tag = prmCanvasList(i).Tag
                myFixedDocument.Pages.Add(myPageContent)
            Next

            Return myFixedDocument

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return myFixedDocument
        End Try

    End Function

    ''' <summary>
    ''' 指定されたプリンタを既定に使われるプリンタにする
    ''' </summary>
    ''' <param name="printerName"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetDefaultPrinter(ByVal printerName As String)
        ' Enumerates every Win32_Printer through WMI and calls SetDefaultPrinter on each one whose
        ' Name equals printerName. A nonzero returnValue raises an exception. When no printer
        ' matches, the default printer is left as it was and no error is raised.
        Try
            Using searcher As New Management.ManagementObjectSearcher("Select * from Win32_Printer")
            Using printers As Management.ManagementObjectCollection = searcher.Get()
            For Each printer As Management.ManagementObject In printers
                If CStr(printer("Name")) = printerName Then
                    Dim args As Management.ManagementBaseObject = printer.InvokeMethod("SetDefaultPrinter", Nothing, Nothing)
                    Dim returnValue As Int64 = Convert.ToInt64(args("returnValue"))
                    If returnValue <> 0 Then
                        Throw New System.Exception("Unable to print.")
                    End If
                End If
            Next
            End Using
            End Using
            Exit Sub

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Blocks the calling thread throughout: a fixed three-second pause, then 500 ms polling. It
    ''' returns False if Acrobat fails to start, if no matching job appears in time, or if the job
    ''' can no longer be read. Otherwise it returns True, either once the job shows one of the
    ''' listed states or when the overall time limit runs out.
    ''' </summary>
    Public Shared Function PrintPDF(ByVal prmFilepath As String, ByVal prmPrintTicket As PrintTicket) As Boolean

        Dim printed As Boolean
        Dim myPrintQueue As PrintQueue = Nothing
        Dim myPrintServer As PrintServer = Nothing
        Dim pi As Process = Nothing

        Dim backupPrintTicket As PrintTicket = Nothing
        Dim bError As Boolean = False

        Try

            '3秒待機
            Thread.Sleep(3000)


            ' No dialog is shown; only its PrintQueue, the queue it selects by default, is used.
            Dim myPrintDialog As PrintDialog = New PrintDialog()
            Try

                ' Committing a changed UserPrintTicket needs the queue reopened with
                ' administrative access. If any step fails, the catch falls back to the dialog's
                ' own queue with its ticket unchanged, and bError stays False so nothing is
                ' restored later.
                myPrintServer = New PrintServer(PrintSystemDesiredAccess.AdministrateServer)


                myPrintQueue = New PrintQueue(myPrintServer, myPrintDialog.PrintQueue.FullName, PrintSystemDesiredAccess.AdministratePrinter)


                ' Kept so the Finally block can put the queue's previous user ticket back once the
                ' replacement has been committed.
                backupPrintTicket = myPrintQueue.UserPrintTicket


                myPrintQueue.UserPrintTicket = prmPrintTicket

                myPrintQueue.Commit()


                bError = True

            Catch ex As Exception
                If Not myPrintQueue Is Nothing Then myPrintQueue.Dispose()
                myPrintQueue = myPrintDialog.PrintQueue
                WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            End Try

            'Acrobatの場所を探す
            Dim acroLacation As String = GetAcrobatLocation()


            'PDFの場所 印刷したいPDFファイル
            Dim strFilePath As String = prmFilepath

            'プロセス
            pi = New Process()

            'プロセス起動に関する設定を行う
            With pi
                .StartInfo.FileName = acroLacation    '実行するファイル
                .StartInfo.Verb = "open"            '動詞
                .StartInfo.UseShellExecute = True
                ' The path is wrapped in quotes so that a path containing spaces reaches Acrobat
                ' as a single argument.
                .StartInfo.Arguments = " /n /s /h /p """ & strFilePath & """"
                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                .StartInfo.CreateNoWindow = True
            End With

            'プロセス起動
            Try
                ' A start failure is shown in a message box and returns False; the Finally block
                ' still restores the ticket and disposes the objects.
                pi.Start()
            Catch ex As Exception
                WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                MessageBox.Show("PDF Printing Error :" & ex.Message)
                Return False
            End Try

            '印刷が終わっているか、どうか
            printed = True


            'jobIdを初期化
            Dim jobId As Integer = -1

            'タイムアウト用の時間
            Dim timeCount As Integer = 0
            ' First phase: refresh the queue and look for a job whose name ends with the PDF's
            ' file name, ignoring case. The 500 ms is added before each check, so the 61st pass
            ' reaches 30500 and gives up after 60 failed checks.
            Dim loopWaitTime As Integer = 500
            While True
                myPrintQueue.Refresh()

                timeCount += loopWaitTime

                'タイムアウト
                If timeCount > 30000 Then

                    printed = False
                    GoTo BREAK_LOOP1

                End If


                'ジョブが発生したか?
                If myPrintQueue.NumberOfJobs > 0 Then
                    Dim printSystemJobInfoList As New List(Of PrintSystemJobInfo)

                    For Each job As PrintSystemJobInfo In myPrintQueue.GetPrintJobInfoCollection()
                        printSystemJobInfoList.Add(job)
                    Next

                    'ジョブIDを取得する
                    For i As Integer = 0 To printSystemJobInfoList.Count - 1

                        ' For a path such as C:\out\report.pdf the target is report.pdf, so any
                        ' job name ending in report.pdf matches, and the first such job in the
                        ' list wins.
                        Dim targetFileName As String = System.IO.Path.GetFileName(strFilePath)
                        If printSystemJobInfoList(i).Name.EndsWith(targetFileName, True, Nothing) Then
                            jobId = printSystemJobInfoList(i).JobIdentifier
                            'ジョブIDを取得したぜ
                            GoTo BREAK_LOOP1
                        End If

                    Next

                End If

                'Sleeeeeeep
                Thread.Sleep(loopWaitTime)
            End While
BREAK_LOOP1:

            ' The second phase runs only when a job was found. timeCount carries over from the
            ' first phase, so the 60000 limit is shared: a job found after 10 s leaves about 50 s
            ' here. Reaching the limit leaves printed True.
            While printed
                'Sleeeeeeep
                Thread.Sleep(loopWaitTime)
                timeCount += loopWaitTime

                'ジョブの状態い
                Dim myJobInfo As PrintSystemJobInfo = Nothing
                Try
                    myPrintQueue.Refresh()
                    ' Any failure reading the job is logged and reported as not printed.
                    myJobInfo = myPrintQueue.GetJob(jobId)
                Catch ex As Exception
                    WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                    printed = False
                    GoTo BREAK_LOOP2
                End Try
                ' Stops as soon as any listed status bit is set; Printing is among them, so the
                ' method can return while the job is still being printed.
                If timeCount > 60000 OrElse (myJobInfo.JobStatus And PrintJobStatus.Completed) = PrintJobStatus.Completed OrElse (myJobInfo.JobStatus And PrintJobStatus.Deleted) = PrintJobStatus.Deleted OrElse (myJobInfo.JobStatus And PrintJobStatus.Deleting) = PrintJobStatus.Deleting OrElse (myJobInfo.JobStatus And PrintJobStatus.Printed) = PrintJobStatus.Printed OrElse (myJobInfo.JobStatus And PrintJobStatus.Printing) = PrintJobStatus.Printing OrElse (myJobInfo.JobStatus And PrintJobStatus.Retained) = PrintJobStatus.Retained Then

                    GoTo BREAK_LOOP2
                End If
                ' Invoking an empty delegate at Background priority lets pending dispatcher work
                ' of higher priority run between polls; Application.Current must exist for this
                ' call.
                Application.Current.Dispatcher.Invoke(New Action(AddressOf dummysub), System.Windows.Threading.DispatcherPriority.Background)
            End While

' Acrobat is ended by force on every path that reaches here, whether or not the job finished.
BREAK_LOOP2:
            'Acrobatを終了させる
            pi.Kill()

            'ステータスを記録
            Return printed


        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        Finally
            ' The original ticket is restored only after a committed replacement. The queue,
            ' server and process are disposed on every exit, including the early return.
            If bError AndAlso Not myPrintQueue Is Nothing AndAlso Not backupPrintTicket Is Nothing Then
                myPrintQueue.UserPrintTicket = backupPrintTicket
                myPrintQueue.Commit()
            End If
            If Not myPrintQueue Is Nothing Then myPrintQueue.Dispose()
            If Not myPrintServer Is Nothing Then myPrintServer.Dispose()
            If Not pi Is Nothing Then pi.Dispose()

        End Try

    End Function

    'ダミーでもこうしないとメモリ上にゴミが残るらしい。
    Public Shared Sub dummysub()
    End Sub

    ''' <summary>
    ''' Reads the default value of the App Paths key under HKLM, trying Acrobat.exe first and
    ''' AcroRd32.exe only when that key is absent. If neither key exists, the GetValue call fails
    ''' and an ApplicationException is raised after logging; a key without a default value yields
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetAcrobatLocation() As String

        '結果を格納
        Dim result As String

        Try

            'クラスキー名は　Acrobat.exe か　AcroRd32.exe
            result = ""
            Dim regPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & "Acrobat.exe"

            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)

            If regKey Is Nothing = True Then
                regPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & "AcroRd32.exe"
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
            End If

            Try
                result = DirectCast(regKey.GetValue(""), String)

            Catch ex As Exception
                WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                result = ""
                Throw New ApplicationException("Acrobat or AdobeReade are not installed and PDF file cannot be printed.")
            Finally
                If regKey Is Nothing = False Then
                    regKey.Close()
                End If
            End Try

            '結果を返す
            Return result

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 印刷用コントロールのページフッターである
    ''' </summary>
    ''' <param name="prmCanvas">キャンバス</param>
    ''' <param name="prmWidth">キャンバスの幅</param>
    ''' <param name="prmHeight">キャンバスの高さ</param>
    ''' <param name="prmSetTop">キャンバスの上端座標(Ex. 10)</param>
    ''' <param name="prmSetLeft">キャンバスの左端座標(Ex. 10)</param>
    ''' <param name="prmClinicName">クライアント名</param>
    ''' <param name="prmFontSize">フォントサイズ</param>
    ''' <remarks></remarks>
    Public Shared Sub SetPageFooter(ByRef prmCanvas As Canvas, ByVal prmWidth As Double, ByVal prmHeight As Double, ByVal prmSetTop As Double, ByVal prmSetLeft As Double, ByVal prmClinicName As String, ByVal prmFontSize As String)

        ' Builds a footer canvas of prmWidth x prmHeight with two DimGray rules and a
        ' right-aligned label, then places it at the bottom of prmCanvas at prmSetLeft. prmCanvas
        ' needs an explicit Height, because the footer's top is that Height minus prmHeight.
        ' prmSetTop positions the label inside the footer, not the footer on the page.
        Try
            Dim ctrlCnvsHead2 As Canvas

            '-----------------------------
            ' キャンバス　フッター
            '-----------------------------
            ctrlCnvsHead2 = New Canvas
            ctrlCnvsHead2.Width = prmWidth
            ctrlCnvsHead2.Height = prmHeight


            '-----------------------------
            ' 線
            '-----------------------------
            ' End of RtlMNTPt line
            Dim line1 As New Line
            line1.Width = ctrlCnvsHead2.Width
            line1.X1 = 0
            line1.X2 = ctrlCnvsHead2.Width
            line1.Y1 = 0
            line1.Y2 = 0
            line1.Stroke = New SolidColorBrush(Colors.DimGray)
            line1.StrokeThickness = 1
            ctrlCnvsHead2.Children.Add(line1)

            ' Doble line under RtlMNTPt Line
            Dim line2 As New Line
            line2.Width = ctrlCnvsHead2.Width
            line2.X1 = 0
            line2.X2 = ctrlCnvsHead2.Width
            ' The second rule sits two stroke thicknesses below the first (1 * 2 = 2), leaving a
            ' one-unit gap between the two 1-unit lines.
            line2.Y1 = line1.StrokeThickness * 2
            line2.Y2 = line1.StrokeThickness * 2
            line2.Stroke = New SolidColorBrush(Colors.DimGray)
            line2.StrokeThickness = 1
            ctrlCnvsHead2.Children.Add(line2)

            '-----------------------------
            ' フッターコントロール（右寄せ情報）
            '-----------------------------
            Dim lblFooterInfo As New Label
            ' The font family is set before SetFooterInfoSize measures the text with it, so the
            ' measured width matches what is drawn.
            lblFooterInfo.FontFamily = New FontFamily("Meiryo")
            With lblFooterInfo
                .Content = prmClinicName

                ' SetFooterInfoSize gives the label an explicit Width, which the right alignment
                ' below relies on; for example, a 1000-wide footer and a 120-wide label give Left
                ' = 880.
                lblFooterInfo = SetFooterInfoSize(lblFooterInfo, prmFontSize)

            End With

            '上
            Canvas.SetTop(lblFooterInfo, prmSetTop)

            '右寄せ
            Canvas.SetLeft(lblFooterInfo, ctrlCnvsHead2.Width - lblFooterInfo.Width)

            'キャンバスの上にのせる
            ctrlCnvsHead2.Children.Add(lblFooterInfo)

            '-----------------------------
            ' キャンバス　フッターをページに置く
            '-----------------------------
            Dim topPlace As Double = 0

            'キャンバス　フッターの上端座標
            topPlace = prmCanvas.Height - ctrlCnvsHead2.Height
            Canvas.SetTop(ctrlCnvsHead2, topPlace)

            'キャンバス　フッターの左端座標
            Canvas.SetLeft(ctrlCnvsHead2, prmSetLeft)

            'キャンバス　フッターをページに置く
            prmCanvas.Children.Add(ctrlCnvsHead2)

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Prints to the record's printer with a ticket built from the orientation and the record's
    ''' PrintCount; CInt makes a non-numeric count throw. Every error is only logged, so the caller
    ''' never sees a failure.
    ''' </summary>
    Public Shared Sub PrintOut(ByVal prmDoc As FixedDocument, ByVal prmOrient As System.Printing.PageOrientation, ByVal prmEnviromentRec As DataEnvironmentDao.DataEnvironment)
        Try

            Dim myPrinterQueue As PrintQueue = GetPrintQueue(prmEnviromentRec.PrintName)

            Dim myPrintTicket As New PrintTicket()
            myPrintTicket.PageOrientation = prmOrient   '印刷の向き
            myPrintTicket.CopyCount = CInt(prmEnviromentRec.PrintCount) '印刷したい数

            Dim PrintMode As String = XML.GetValueBySettingConfig("print", "PrintMode")

            DirectPrint(prmDoc, myPrintTicket, prmEnviromentRec.PrintName)

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Saves the current default printer, makes PrintName the default so that a fresh PrintDialog
    ''' targets it, and prints the paginator as a job named after the assembly. The Finally block
    ''' then restores the previous default, even when printing fails.
    ''' </summary>
    Private Shared Sub DirectPrint(prmDoc As FixedDocument, PrintTicket As PrintTicket, PrintName As String)

        Try
            Dim PrintDoc = New System.Drawing.Printing.PrintDocument
            Dim defaultPrinter As String = PrintDoc.PrinterSettings.PrinterName

            'set default printer
            SetDefaultPrinter(PrintName)

            Try
                Dim prnDialog As New PrintDialog
                With prnDialog
                    .PrintTicket = PrintTicket
                    .PrintDocument(prmDoc.DocumentPaginator, My.Application.Info.AssemblyName)
                End With
            Catch ex As Exception
                WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                Throw ex
            Finally
                'set default printer
                SetDefaultPrinter(defaultPrinter)
            End Try
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' プリンタを返す
    ''' </summary>
    ''' <param name="prmPrinterName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPrintQueue(prmPrinterName As String) As PrintQueue
        ' An empty name falls back to the system default printer. The first local-server queue
        ' whose Name matches exactly is returned, or Nothing if none does, including when no
        ' printers are installed.
        Try
            Dim ResultPQ As PrintQueue = Nothing

            If prmPrinterName = "" Then prmPrinterName = GetInitPrinterName()

            Dim localPrintServer As LocalPrintServer = New LocalPrintServer()
            Dim PrintQueues As PrintQueueCollection = localPrintServer.GetPrintQueues()

            '指定されたプリンタを取得する
            For i As Integer = 0 To PrintQueues.Count() - 1
                If prmPrinterName = PrintQueues(i).Name Then
                    ResultPQ = PrintQueues(i)
                    Exit For
                End If
            Next

            Return ResultPQ

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 初期設定のプリンタを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInitPrinterName() As String
        ' Returns an empty string when no printers are installed; otherwise the PrinterName of a
        ' new PrintDocument's settings, which starts as the system default printer.
        Dim InitPrinterName As String = ""

        Try

            If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then Return InitPrinterName

            Dim PrintDoc = New System.Drawing.Printing.PrintDocument
            InitPrinterName = PrintDoc.PrinterSettings.PrinterName

            Return InitPrinterName

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 選択したのラベルの文字サイスにおじて、ラベルのサイズを設定する。
    ''' </summary>
    ''' <param name="prmLabel">ラベル</param>
    ''' <param name="prmFontSize">文字サイズ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetFooterInfoSize(prmLabel As Label, prmFontSize As String) As Label
        ' Changes and returns the same label: it centres the content vertically, parses the font
        ' size with CDbl, removes padding, and sets Width and Height to the size
        ' Text.MeasureString reports for the Content text in the label's typeface. A non-numeric
        ' font size throws, and the error is logged and rethrown.
        Try
            Dim lblFooterInfo As Label = prmLabel

            ' コントロールの高さの位置
            lblFooterInfo.VerticalContentAlignment = VerticalAlignment.Center

            '文字サイズ
            lblFooterInfo.FontSize = CDbl(prmFontSize)

            'コントロールの余白
            lblFooterInfo.Padding = New Thickness(0)

            'コントロールのサイズ
            Dim typeface As New Typeface(lblFooterInfo.FontFamily, lblFooterInfo.FontStyle, lblFooterInfo.FontWeight, lblFooterInfo.FontStretch)
            Dim sizeDate As Size = Text.MeasureString(CStr(lblFooterInfo.Content), lblFooterInfo.FontSize, typeface)

            lblFooterInfo.Width = sizeDate.Width
            lblFooterInfo.Height = sizeDate.Height

            Return lblFooterInfo

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Window, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Throw ex
        End Try
    End Function

End Class

End Namespace
