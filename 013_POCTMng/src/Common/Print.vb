' Builds the WPF pieces of printed reports and reads printer and viewer details from Windows.
' Header, patient, period and glucose-range blocks are labels placed in Canvas or StackPanel
' containers, laid out against a content width of A4_WIDTH minus the left and right margins; most
' labels get their size by measuring their text with Text.MeasureString after content and font
' size are set. GetGlucoseRangeList merges the three configured normal ranges into one to three
' rows, which GetGlucoseRange and GetGlucoseRangeStreach stack through GetGlucoseRangeRow.
' GetPrinterInfo wraps the winspool calls to return a PRINTER_INFO_2 snapshot.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Microsoft.Win32

Namespace Common

''' <summary>
''' 帳票出力雛形
''' </summary>
Public Class Print

    ''' <summary>
    ''' 印刷方向
    ''' </summary>
    Public Enum PrintDirection
        ''' <summary>横向き</summary>
        Landscape
        ''' <summary>縦向き</summary>
        Portrait
    End Enum

    ''' <summary>
    ''' Passed as the source name when GetAcrobatLocation writes a failure to the action log.
    ''' </summary>
    Private Const CLASS_NAME As String = "Print"

    ''' <summary>
    ''' A4の幅、高さを設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Const A4_WIDTH As Integer = 1123
    ''' <summary>
    ''' 1123 by 794 matches A4 (297 by 210 mm) at 96 units per inch, e.g. 297 / 25.4 × 96 ≈ 1122.5;
    ''' the long side is the width, so pages are laid out landscape, and every full-width block here
    ''' is 1123 − 35 − 50 = 1038 wide.
    ''' </summary>
    Public Const A4_HEIGHT As Integer = 794

    Public Const CALC_HEIGHT As Integer = 100

    ''' <summary>A4縦の場合のフッターマージン</summary>
    Public Const MARGIN_HORIZON_TOP As Integer = 0

    '' 基準処理結果ファイルの出力項目におけるヘッダ項目2 には任意の文字列を改行なしで設定可能。
    ''' <summary>ヘッダ項目2のマージン上</summary>
    Public Const HEADER_HEIGHT2_MARGIN_TOP As Integer = 10

    ''' <summary>フッター高さ</summary>
    Public Const FOOTER_HEIGHT As Integer = 80

    ''' <summary>フッターフォントサイズ</summary>
    Public Const FOOTER_FONTSIZE As Integer = 12
    ''' <summary>フッターのマージン上</summary>
    Public Const FOOTER_MARGIN_TOP As Integer = 12

    ''' <summary>マージン左</summary>
    Public Const MARGIN_LEFT As Integer = 35
    ''' <summary>マージン右</summary>
    Public Const MARGIN_RIGHT As Integer = 50
    ''' <summary>マージン上</summary>
    Public Const MARGIN_TOP As Integer = 17
    ''' <summary>ヘッダ上の高さ(タイトル)</summary>
    Public Const HEADER_HEIGHT As Integer = 50
    ''' <summary>ヘッダタイトルフォントサイズ</summary>
    Private Const TITLE_FONTSIZE As Integer = 23

    ''' <summary>作成日時フォントサイズ</summary>
    Public Const MAKE_DATE_FONTSIZE As Integer = 14
    ''' <summary>作成日時マージン下</summary>
    Public Const MAKE_DATE_MARGIN_BOTTOM As Integer = 5
    ''' <summary>ヘッダ下の高さ(各項目)</summary>
    Private Const HEADER_HEIGHT2_FONT_SIZE As Double = 13.5

#Region "Windows API宣言"
    ''' <summary>
    ''' プログラムからプリンターのハード・ハンドルを取得（Windows API宣言）。
    ''' </summary>
    ''' <param name="pPrinterName">プリンター名</param>
    ''' <param name="hPrinter">取得したプリンターのハンドル</param>
    ''' <param name="pDefault">IntPtr.Zeroを設定する</param>
    ''' <returns>TRUE=成功、FALSE=失敗</returns>
    ''' <remarks></remarks>
    <DllImport("winspool.drv", CharSet:=CharSet.Auto, _
    SetLastError:=True)> _
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, _
          ByRef hPrinter As IntPtr, ByVal pDefault As IntPtr) _
          As Boolean

    End Function

    ''' <summary>
    ''' ハード・ハンドルの閉じる（Windows API宣言）。
    ''' </summary>
    ''' <param name="hPrinter">プリンターのハード・ハンドル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DllImport("winspool.drv", SetLastError:=True)> _
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' プリンターの設定をPRINTER_INFO構造体にセット（Windows API宣言）。
    ''' </summary>
    ''' <param name="hPrinter">プリンターのハード・ハンドル</param>
    ''' <param name="dwLevel">セットされる構造体のレベル</param>
    ''' <param name="pPrinter">構造体を受け取るバッファ</param>
    ''' <param name="cbBuf">バッファのバイト数</param>
    ''' <param name="pcbNeeded">必要なバッファのバイト数</param>
    ''' <returns>TRUE=成功、FALSE =失敗</returns>
    ''' <remarks></remarks>
    <DllImport("winspool.drv", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function GetPrinter( _
    ByVal hPrinter As IntPtr, ByVal dwLevel As Integer, _
    ByVal pPrinter As IntPtr, _
    ByVal cbBuf As Integer, ByRef pcbNeeded As Integer) _
    As Boolean
    End Function
#End Region

    ''' <summary>プリンターのステータス</summary>
    <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Auto)> _
    Public Structure PRINTER_INFO_2
        ''' <summary>
        ''' Members must keep the native field order and sizes, because GetPrinterInfo fills this
        ''' structure with Marshal.PtrToStructure from the level-2 buffer in sequence; the String
        ''' members are read through the string pointers in that buffer.
        ''' </summary>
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
        Public Attributes As UInt32
        Public Priority As UInt32 'Int32 default 1 (lowest) to MAX_PRIORITY (99)
        Public DefaultPriority As UInt32 'Int32 default MIN_PRIORITY (1)
        Public StartTime As UInt32 'Int32 minutes from 12 AM GMT
        Public UntilTime As UInt32 'Int32 minutes from 12 AM GMT
        Public Status As UInt32 'Int32
        Public cJobs As UInt32 'Int32
        Public AveragePPM As UInt32 'Int32
    End Structure


    ''' <summary>
    ''' Acrobatのファイルパスを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAcrobatLocation() As String
        Dim rkey As Microsoft.Win32.RegistryKey = Nothing
        Dim acrobatLoc As String = ""
        Dim key As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe"

        ' App Paths stores the executable's full path as the key's default value, which is why the
        ' read below asks for the value named by an empty string.
        rkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key)
        If rkey Is Nothing Then
            '' ##Acrobatがインストールされていない端末はReaderを確認
            key = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe"
            ' Tried only when the Acrobat key is absent; if this key is missing too, rkey stays
            ' Nothing.
            rkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key)
        End If

        Try
            ' With no key at all the call on Nothing throws, and the catch turns that into
            ' action-log and error-log entries and an empty result, so a missing viewer yields an
            ' empty string rather than an exception.
            acrobatLoc = DirectCast(rkey.GetValue(""), String)
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.APPLICATION, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Log.AddErrLog(ex, "")
            acrobatLoc = ""
        Finally
            ' Closing in Finally releases whichever key was opened, including when the read
            ' failed.
            If rkey IsNot Nothing Then
                rkey.Close()
            End If
        End Try

        Return acrobatLoc
    End Function

    ''' <summary>
    ''' 初期プリンタ名称を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInitPrinterName() As String
        Dim printerName As String = ""

        ' With no installed printers the empty string is returned without constructing a
        ' PrintDocument.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            Return printerName
        End If

        ' A new PrintDocument starts with PrinterSettings for the system default printer, so this
        ' is the current default printer's name.
        Dim pd As New System.Drawing.Printing.PrintDocument
        printerName = pd.PrinterSettings.PrinterName()

        Return printerName
    End Function

    ''' <summary>
    ''' レポートフッター項目の大きさを設定
    ''' </summary>
    ''' <param name="prmLabel"></param>
    ''' <param name="prmFontSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetFooterInfoSize(prmLabel As Label, prmFontSize As String) As Label

        ' Sizes the label to its own text: padding is zeroed so the measured text box equals the
        ' label's Width and Height, and the same label is returned for chaining.
        prmLabel.VerticalContentAlignment = System.Windows.VerticalAlignment.Center
        ' The String parameter is converted to a Double here, so it must hold a number such as
        ' "12"; the measurement below uses the converted size.
        prmLabel.FontSize = prmFontSize
        prmLabel.Padding = New System.Windows.Thickness(0)
        Dim tf As New System.Windows.Media.Typeface(prmLabel.FontFamily, prmLabel.FontStyle, prmLabel.FontWeight, prmLabel.FontStretch)
        ' Content must already be set; it is measured with the label's current font family, style,
        ' weight and stretch.
        Dim bf As System.Windows.Size = Text.MeasureString(prmLabel.Content, prmLabel.FontSize, tf)
        prmLabel.Width = bf.Width
        prmLabel.Height = bf.Height
        Return prmLabel
    End Function
#Region "発行日時の取得"
    ''' <summary>
    ''' ヘッダー項目を設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetVerticalPrintHeader(prmtitleName As String) As Canvas

        ' Builds a 1038 × 50 canvas with the title at the left, the preparation date at the right
        ' and a rule along the bottom edge.
        Dim PrintHeader As New Canvas
        PrintHeader.Width = A4_WIDTH - MARGIN_LEFT - MARGIN_RIGHT
        PrintHeader.Height = HEADER_HEIGHT

        Dim l_Title As Label
        Dim l_MakeDate As Label

        l_Title = GetReportTitle(prmtitleName)
        Canvas.SetLeft(l_Title, 0)
        PrintHeader.Children.Add(l_Title)

        l_MakeDate = GetReportMakeDate()
        ' Right-aligns the date: its Width was measured in GetReportMakeDate, so left = 1038 −
        ' measured width puts its right edge on the canvas edge.
        Canvas.SetLeft(l_MakeDate, PrintHeader.Width - l_MakeDate.Width)
        ' GetReportMakeDate gives the label a height of HEADER_HEIGHT, so top = 50 − 50 − 5 = −5:
        ' the label starts 5 above the canvas and its bottom-aligned text ends 5 above the rule.
        Canvas.SetTop(l_MakeDate, PrintHeader.Height - l_MakeDate.Height - MAKE_DATE_MARGIN_BOTTOM)
        PrintHeader.Children.Add(l_MakeDate)

        '' Line
        Dim line As New Line
        line.Width = PrintHeader.Width
        line.X1 = 0
        line.X2 = PrintHeader.Width
        ' Y1 = Y2 = 50 draws the 3-thick DimGray rule along the canvas bottom, where the stroke
        ' straddles the edge by half its thickness on each side.
        line.Y1 = PrintHeader.Height
        line.Y2 = PrintHeader.Height
        line.Stroke = New SolidColorBrush(System.Windows.Media.Colors.DimGray)
        line.StrokeThickness = 3
        PrintHeader.Children.Add(line)

        Return PrintHeader
    End Function

    ''' <summary>
    ''' Its steps and numbers are identical to GetVerticalPrintHeader, so a layout change has to be
    ''' made in both.
    ''' </summary>
    Public Shared Function GetHorizonPrintHeader(prmtitleName As String) As Canvas

        '' 横用
        Dim PrintHeader As New Canvas
        PrintHeader.Width = A4_WIDTH - MARGIN_LEFT - MARGIN_RIGHT
        PrintHeader.Height = HEADER_HEIGHT

        Dim l_Title As Label
        Dim l_MakeDate As Label

        l_Title = GetReportTitle(prmtitleName)
        Canvas.SetLeft(l_Title, 0)
        PrintHeader.Children.Add(l_Title)

        l_MakeDate = GetReportMakeDate()
        Canvas.SetLeft(l_MakeDate, PrintHeader.Width - l_MakeDate.Width)
        Canvas.SetTop(l_MakeDate, PrintHeader.Height - l_MakeDate.Height - MAKE_DATE_MARGIN_BOTTOM)
        PrintHeader.Children.Add(l_MakeDate)

        '' Line
        Dim line As New Line
        line.Width = PrintHeader.Width
        line.X1 = 0
        line.X2 = PrintHeader.Width
        line.Y1 = PrintHeader.Height
        line.Y2 = PrintHeader.Height
        line.Stroke = New SolidColorBrush(System.Windows.Media.Colors.DimGray)
        line.StrokeThickness = 3
        PrintHeader.Children.Add(line)

        Return PrintHeader
    End Function

    ''' <summary>
    ''' 発行日時ラベル取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetReportMakeDate() As Label

        ' Returns a label 50 high whose width is its measured text width, which both header
        ' builders need to right-align it.
        Dim l_Title As New Label
        l_Title.Height = HEADER_HEIGHT
        l_Title.VerticalContentAlignment = System.Windows.VerticalAlignment.Bottom
        ' The timestamp is local time when the label is built; in a custom format "/" and ":" are
        ' the current culture's separators, so the text and its measured width can vary by
        ' culture.
        l_Title.Content = "Preparation date:" & DateAndTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        l_Title.FontSize = MAKE_DATE_FONTSIZE
        l_Title.Padding = New System.Windows.Thickness(0)
        Dim tf1 As New System.Windows.Media.Typeface(l_Title.FontFamily, l_Title.FontStyle, l_Title.FontWeight, l_Title.FontStretch)
        Dim bf1 As System.Windows.Size = Text.MeasureString(l_Title.Content, l_Title.FontSize, tf1)
        ' Only the width comes from the measurement; the height stays at HEADER_HEIGHT so bottom
        ' content alignment puts the text on the label's lower edge.
        l_Title.Width = bf1.Width
        l_Title.Height = l_Title.Height
        l_Title.Foreground = Brushes.Black
        Return l_Title
    End Function

    ''' <summary>
    ''' タイトル設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetReportTitle(prmtitleName As Object) As Label

        ' Content is taken as given, so any object can be a title; it is not measured, keeps
        ' Label's default padding, and with height 50 and bottom alignment sits on the header's
        ' bottom edge.
        Dim l_Title As New Label
        l_Title.Height = HEADER_HEIGHT
        l_Title.VerticalContentAlignment = System.Windows.VerticalAlignment.Bottom
        l_Title.Content = prmtitleName
        l_Title.FontSize = TITLE_FONTSIZE

        l_Title.Foreground = Brushes.Black

        Return l_Title
    End Function

#End Region

    ''' <summary>
    ''' レポート患者情報項目の大きさを設定
    ''' </summary>
    ''' <param name="prmLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetPatientInfoSize(prmLabel As Label) As Label
        ' Shared sizing for patient and period labels: size 13.5, no padding, and Width and Height
        ' from the measured text, so labels in a horizontal StackPanel touch each other unless a
        ' margin is added afterwards.
        prmLabel.VerticalContentAlignment = System.Windows.VerticalAlignment.Center
        prmLabel.FontSize = HEADER_HEIGHT2_FONT_SIZE
        prmLabel.Padding = New System.Windows.Thickness(0)
        Dim tf As New System.Windows.Media.Typeface(prmLabel.FontFamily, prmLabel.FontStyle, prmLabel.FontWeight, prmLabel.FontStretch)
        Dim bf As System.Windows.Size = Text.MeasureString(prmLabel.Content, prmLabel.FontSize, tf)
        prmLabel.Width = bf.Width
        prmLabel.Height = bf.Height
        prmLabel.Foreground = Brushes.Black
        Return prmLabel
    End Function

#Region "データ行表示用 Panel -単一項目"
    ''' <summary>
    ''' レポート患者情報項目を設定
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    ''' <param name="PatinetName">患者氏名</param>
    ''' <param name="PatientSerial">シリアル番号</param>
    ''' <param name="IsModeLight">コンソール版かどうか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPatientInfoPanel(prmPatientId As String, PatinetName As String, PatientSerial As String, IsModeLight As Boolean) As StackPanel

        ' Builds one horizontal row: caption and value for the patient ID, or for the serial
        ' number when IsModeLight is True, then the name caption and name only when IsModeLight is
        ' False.
        Dim PrintHeader As New StackPanel
        PrintHeader.Width = A4_WIDTH - MARGIN_LEFT - MARGIN_RIGHT
        PrintHeader.Orientation = Orientation.Horizontal

        Dim l_info As Label
        l_info = New Label
        If (IsModeLight) Then
            l_info.Content = "Serial No.:"
        Else
            l_info.Content = "Patient ID:"
        End If
        ' The two trailing spaces are appended before sizing, so the gap between caption and value
        ' is part of the measured width rather than a margin.
        l_info.Content = l_info.Content & "  "
        l_info = SetPatientInfoSize(l_info)

        Dim l_pid As Label
        l_pid = New Label
        If (IsModeLight) Then
            l_pid.Content = PatientSerial
        Else
            l_pid.Content = prmPatientId
        End If


        l_pid = SetPatientInfoSize(l_pid)

        Dim l_name1 As Label
        l_name1 = New Label
        l_name1.Content = "Name" & ":" & "  "
        l_name1 = SetPatientInfoSize(l_name1)
        ' Set after sizing, since the sizing helper leaves Margin alone; it puts 60 units between
        ' the ID value and the name caption.
        l_name1.Margin = New Thickness(60, 0, 0, 0)

        Dim l_name As Label
        l_name = New Label
        l_name.Content = PatinetName & " "
        l_name = SetPatientInfoSize(l_name)

        PrintHeader.Children.Add(l_info)
        PrintHeader.Children.Add(l_pid)
        '' 2010/06/04 TR-SLT-TMS-20100331-004 Add Start ***************************
        '' コンソール版の場合は患者氏名を表示しないように変更
        If IsModeLight = False Then
            PrintHeader.Children.Add(l_name1)
        End If

        If IsModeLight = False Then
            PrintHeader.Children.Add(l_name)
        End If
        '' 2010/06/04 TR-SLT-TMS-20100331-004 Add End *****************************

        PrintHeader.Height = l_info.Height
        ' The row's height is copied from the caption label, which shares the 13.5 size of the
        ' other labels.
        Return PrintHeader

    End Function

    ''' <summary>
    ''' Builds the period row left to right: caption, start date, a "～" with 10 units on each side,
    ''' end date, and the term text, each shown unchanged and sized to its text.
    ''' </summary>
    Public Shared Function GetTarmInfoPanel(prmStartDate As String, prmEndDate As String, prmTerm As String) As StackPanel

        Dim PrintHeader As New StackPanel
        PrintHeader.Width = A4_WIDTH - MARGIN_LEFT - MARGIN_RIGHT
        PrintHeader.Orientation = Orientation.Horizontal

        Dim l_name As Label
        '' 2010/05/29 TR-SLT-TMS-20100331-002 Add Start ***************************
        l_name = New Label
        l_name.Content = "Period:  "
        l_name = SetPatientInfoSize(l_name)
        l_name.Foreground = Brushes.Black
        '' 2010/05/29 TR-SLT-TMS-20100331-002 Add End   ***************************

        Dim l_Ge As Label
        l_Ge = New Label
        l_Ge.Content = prmStartDate
        l_Ge = SetPatientInfoSize(l_Ge)

        Dim l_Py As Label
        l_Py = New Label
        l_Py.Content = "～"
        l_Py = SetPatientInfoSize(l_Py)
        l_Py.Margin = New Thickness(10, 0, 10, 0)

        Dim l_JyushinDate As Label
        l_JyushinDate = New Label
        l_JyushinDate.Content = prmEndDate
        l_JyushinDate = SetPatientInfoSize(l_JyushinDate)

        Dim l_sikaname As Label
        l_sikaname = New Label
        l_sikaname.Content = prmTerm
        l_sikaname = SetPatientInfoSize(l_sikaname)

        '' 2010/05/29 TR-SLT-TMS-20100331-002 Mod Start ***************************
        '' 「期間:」
        PrintHeader.Children.Add(l_name)
        '' 「20xx年xx月xx日」
        PrintHeader.Children.Add(l_Ge)
        '' 「～」
        PrintHeader.Children.Add(l_Py)
        '' 「20xx年xx月xx日」
        PrintHeader.Children.Add(l_JyushinDate)
        '' 「XXX診察」
        PrintHeader.Children.Add(l_sikaname)
        PrintHeader.Height = l_name.Height
        '' 2010/05/29 TR-SLT-TMS-20100331-002 Mod End   ***************************

        Return PrintHeader

    End Function

    ''' <summary>
    ''' One printable range row; values are held as strings and shown as given by
    ''' GetGlucoseRangeRow.
    ''' </summary>
    Public Class GlucoseRange
        ''' <summary>グルコース項目名</summary>
        Public Property ItemName As String

        ''' <summary>グルコース高い値</summary>
        Public Property HightValue As String

        ''' <summary>グルコース低い値</summary>
        Public Property LowValue As String

    End Class

    ''' <summary>
    ''' Merges the three configured ranges into rows, comparing sets by both max and min: one row
    ''' with an empty name when all three match, two rows when some pair but not all match, three
    ''' otherwise. E.g. set 1 = 140/70, set 2 = 140/70, set 3 = 180/80 gives "140 / 70 (Before
    ''' meal・Nighttime)" and "180 / 80 (After meal)".
    ''' </summary>
    Public Shared Function GetGlucoseRangeList(prmConfigRec As DataConfigDao.DataConfig) As List(Of GlucoseRange)
        '' 設定しない場合でも初期データ化されているため
        Dim result As New List(Of GlucoseRange)

        ' treeFlg compares sets 1 and 3, twoFlg sets 1 and 2, oneFlg sets 2 and 3; all start
        ' False.
        Dim oneFlg, twoFlg, treeFlg As Boolean '' 同一な高低値を示すフラグ

        If prmConfigRec.NormalMax1 = prmConfigRec.NormalMax3 And prmConfigRec.NormalMin1 = prmConfigRec.NormalMin3 Then
            treeFlg = True
        End If

        If prmConfigRec.NormalMax1 = prmConfigRec.NormalMax2 And prmConfigRec.NormalMin1 = prmConfigRec.NormalMin2 Then
            twoFlg = True
        End If

        If prmConfigRec.NormalMax2 = prmConfigRec.NormalMax3 And prmConfigRec.NormalMin2 = prmConfigRec.NormalMin3 Then
            oneFlg = True
        End If
        '' ①[食前]==[食後]且つ[食前]==[就寝時]の場合
        If treeFlg And twoFlg And oneFlg Then
            Dim glurangeDto As New GlucoseRange
            glurangeDto.HightValue = prmConfigRec.NormalMax1
            glurangeDto.LowValue = prmConfigRec.NormalMin1
            glurangeDto.ItemName = ""
            result.Add(glurangeDto)
            Return result
        End If
        '' ②[食前]==[食後]の場合
        Dim glurangeDto1 As New GlucoseRange
        glurangeDto1.HightValue = prmConfigRec.NormalMax1
        glurangeDto1.LowValue = prmConfigRec.NormalMin1
        ' When more than one flag is True, the order treeFlg, twoFlg, oneFlg decides the name, and
        ' the same order picks the second row below.
        If treeFlg Then
            glurangeDto1.ItemName = "(Before meal・After meal)"
        ElseIf twoFlg Then
            glurangeDto1.ItemName = "(Before meal・Nighttime)"
        Else
            glurangeDto1.ItemName = "(Before meal)"
        End If
        result.Add(glurangeDto1)


        Dim glurangeDto2 As New GlucoseRange
        '' ③[食前]==[就寝時]の場合
        If treeFlg Then
            glurangeDto2.HightValue = prmConfigRec.NormalMax2
            glurangeDto2.LowValue = prmConfigRec.NormalMin2
            glurangeDto2.ItemName = "(Before bed・Nighttime)"
            result.Add(glurangeDto2)
            Return result
        End If
        '' ④[食後]==[就寝時]の場合
        If twoFlg Then
            glurangeDto2.HightValue = prmConfigRec.NormalMax3
            glurangeDto2.LowValue = prmConfigRec.NormalMin3
            glurangeDto2.ItemName = "(After meal)"
            result.Add(glurangeDto2)
            Return result
        End If
        ' Sets 2 and 3 match, so one row with set 3's values stands for both.
        If oneFlg Then
            glurangeDto2.HightValue = prmConfigRec.NormalMax3
            glurangeDto2.LowValue = prmConfigRec.NormalMin3
            glurangeDto2.ItemName = "(After meal・Nighttime)"
            result.Add(glurangeDto2)
            Return result
        End If
        '' ⑤となる場合
        glurangeDto2.HightValue = prmConfigRec.NormalMax3
        glurangeDto2.LowValue = prmConfigRec.NormalMin3
        glurangeDto2.ItemName = "(After meal)"
        result.Add(glurangeDto2)
        Dim glurangeDto3 As New GlucoseRange
        glurangeDto3.HightValue = prmConfigRec.NormalMax2
        glurangeDto3.LowValue = prmConfigRec.NormalMin2
        glurangeDto3.ItemName = "(Before bed・Nighttime)"
        result.Add(glurangeDto3)

        Return result

    End Function

    ''' <summary>
    ''' Same block as GetGlucoseRange in a fixed 300 × 135 canvas, except that a three-row list
    ''' switches the caption and rows to size 11 with tighter padding through IsSmall.
    ''' </summary>
    Public Shared Function GetGlucoseRangeStreach(prmConfigRec As DataConfigDao.DataConfig) As Canvas

        Dim PrintHeader As New Canvas
        PrintHeader.Width = 300
        PrintHeader.Height = 135

        Dim glurangeList As List(Of GlucoseRange)
        glurangeList = GetGlucoseRangeList(prmConfigRec)
        Dim flg As Boolean
        flg = False
        Dim tsize As Integer = MAKE_DATE_FONTSIZE
        If (glurangeList.Count = 3) Then
            flg = True
            tsize = 11
        End If

        Dim l_name As Label
        l_name = New Label
        l_name.FontSize = tsize
        l_name.Padding = New System.Windows.Thickness(5, 2, 5, 0)
        l_name.Content = My.Application.Resources("HighLowSetting")

        PrintHeader.Children.Add(l_name)

        Dim spPanel As New StackPanel
        ' Rows start 130 units from the left, right of the caption; Top stays at the Canvas
        ' default of 0, so caption and first row share the top edge.
        Canvas.SetLeft(spPanel, 130)
        For i As Integer = 0 To glurangeList.Count - 1
            Dim PanelE As StackPanel = GetGlucoseRangeRow(glurangeList(i), i, flg)
            spPanel.Children.Add(PanelE)
        Next
        PrintHeader.Children.Add(spPanel)

        Return PrintHeader
    End Function

    ''' <summary>
    ''' Builds the range block at full size for any number of rows, with IsSmall left at False.
    ''' </summary>
    Public Shared Function GetGlucoseRange(prmConfigRec As DataConfigDao.DataConfig) As Canvas

        Dim PrintHeader As New Canvas
        PrintHeader.Width = 300
        PrintHeader.Height = 135

        Dim glurangeList As List(Of GlucoseRange)
        glurangeList = GetGlucoseRangeList(prmConfigRec)

        Dim l_name As Label
        l_name = New Label
        l_name.FontSize = MAKE_DATE_FONTSIZE
        l_name.Padding = New System.Windows.Thickness(5, 2, 5, 0)
        l_name.Content = My.Application.Resources("HighLowSetting")

        PrintHeader.Children.Add(l_name)

        Dim spPanel As New StackPanel
        Canvas.SetLeft(spPanel, 130)
        For i As Integer = 0 To glurangeList.Count - 1
            Dim PanelE As StackPanel = GetGlucoseRangeRow(glurangeList(i), i)
            spPanel.Children.Add(PanelE)
        Next
        PrintHeader.Children.Add(spPanel)

        Return PrintHeader


    End Function

    ''' <summary>
    ''' Lays out high value, "/", low value and item name left to right; the first three labels are
    ''' a fixed 36 wide and unmeasured, while the name label is sized by layout.
    ''' </summary>
    Public Shared Function GetGlucoseRangeRow(prmTarget As GlucoseRange, rowIdx As Integer, Optional IsSmall As Boolean = False) As StackPanel
        Dim panel As New StackPanel
        panel.Orientation = Orientation.Horizontal
        Dim l_seirt As Label
        Dim l_value1 As String = ""
        Dim l_value2 As String = ""

        Dim l_kugirin As Label
        Dim l_setsumei As Label

        Dim l_space As String = " "
        Dim l_margintop As Double = 2
        Dim fsize As Integer = MAKE_DATE_FONTSIZE
        Dim kfsize As Integer = 16
        Dim margin As Integer = 5

        ' Compact settings: values and separator at 11 instead of 14 and 16, side padding 3
        ' instead of 5, top padding 1 instead of 2.
        If IsSmall Then
            fsize = 11
            kfsize = 11
            margin = 3
            l_margintop = 1
        End If

        ' The first row gets no top padding in either mode, e.g. compact row 0 pads (3,0,3,0) and
        ' compact row 1 pads (3,1,3,0).
        If (rowIdx = 0) Then
            l_margintop = 0
        End If

        l_value1 = prmTarget.HightValue
        l_value2 = prmTarget.LowValue
        ' The initial single space is always replaced by the item name, which is empty for the
        ' single merged row.
        l_space = prmTarget.ItemName

        l_seirt = New Label
        l_seirt.Padding = New System.Windows.Thickness(margin, l_margintop, margin, 0)
        l_seirt.Width = 36
        l_seirt.FontSize = fsize
        l_seirt.Content = l_value1
        panel.Children.Add(l_seirt)

        '区切り
        l_kugirin = New Label
        l_kugirin.Padding = New System.Windows.Thickness(margin, l_margintop, margin, 0)
        l_kugirin.Width = 36
        l_kugirin.FontSize = kfsize
        l_kugirin.Content = "/"
        panel.Children.Add(l_kugirin)

        l_seirt = New Label
        l_seirt.Padding = New System.Windows.Thickness(margin, l_margintop, margin, 0)
        l_seirt.Width = 36
        l_seirt.FontSize = fsize
        l_seirt.HorizontalContentAlignment = HorizontalAlignment.Left
        l_seirt.Content = l_value2
        panel.Children.Add(l_seirt)


        l_setsumei = New Label
        l_setsumei.Padding = New System.Windows.Thickness(margin, l_margintop, margin, 0)
        l_setsumei.FontSize = fsize
        l_setsumei.Content = l_space
        panel.Children.Add(l_setsumei)


        Return panel

    End Function





#End Region

    ''' <summary>
    ''' レポート計算値項目の大きさを設定
    ''' </summary>
    ''' <param name="prmLabel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetCalcInfoSize(prmLabel As Label) As Label
        ' Like SetPatientInfoSize, but adds a 12-unit right margin after measuring, so consecutive
        ' calculated-value labels get a gap outside their measured width.
        prmLabel.VerticalContentAlignment = System.Windows.VerticalAlignment.Center
        prmLabel.FontSize = HEADER_HEIGHT2_FONT_SIZE
        prmLabel.Padding = New System.Windows.Thickness(0)
        Dim tf As New System.Windows.Media.Typeface(prmLabel.FontFamily, prmLabel.FontStyle, prmLabel.FontWeight, prmLabel.FontStretch)
        Dim bf As System.Windows.Size = Text.MeasureString(prmLabel.Content, prmLabel.FontSize, tf)
        prmLabel.Width = bf.Width
        prmLabel.Height = bf.Height
        prmLabel.Margin = New Thickness(0, 0, 12, 0)
        prmLabel.Foreground = Brushes.Black

        Return prmLabel
    End Function

#Region "正常範囲、参考値表示用 Canvas-横並び"
    Public Shared Sub dummysub()
    End Sub

    ''' <summary>
    ''' Uses the two-call GetPrinter pattern: a first call with no buffer reports the needed byte
    ''' count, then a buffer of that size is allocated and filled. If OpenPrinter rejects the name,
    ''' a Win32Exception carrying the last Win32 error is thrown.
    ''' </summary>
    Public Shared Function GetPrinterInfo(printerName As String) As PRINTER_INFO_2
        '開き先プリンタ設定の取得
        Dim PrinterHandle As IntPtr
        If OpenPrinter(printerName, PrinterHandle, IntPtr.Zero) = False Then
            'Win32Exceptionの生成で取得できるエラーメッセージは以下
            'ERROR_INVALID_PRINTER_NAME : When the printer name is invalid
            'ERROR_ACCESS_DENIED : When the user does not have sufficient privileges
            'ERROR_INVALID_PARAMETER : When a parameter is invalid
            Throw New Win32Exception(Marshal.GetLastWin32Error())
        End If
        Dim pInfo2 As New PRINTER_INFO_2
        Dim pInfo2out As New PRINTER_INFO_2
        Dim pcbneeded As Integer
        Dim pcproduced As Integer
        Dim pPrinterInfo As IntPtr = IntPtr.Zero ' Point to the return structure

        Try
            '必要なバッファサイズを取得
            GetPrinter(PrinterHandle, 2, IntPtr.Zero, 0, pcbneeded)

            ' A zero size means nothing can be read, so the generic exception is thrown; the
            ' Finally below still closes the handle.
            If Not pcbneeded > 0 Then
                Throw New Exception("Unable to print.")
            End If

            ' This method owns the unmanaged buffer and frees it in Finally on success or throw.
            pPrinterInfo = Marshal.AllocHGlobal(pcbneeded)
            If Not GetPrinter(PrinterHandle, 2, pPrinterInfo, pcbneeded, pcproduced) Then
                Throw New Win32Exception(Marshal.GetLastWin32Error())
            End If
            'MarshalによりPI型へ変換
            pInfo2 = CType(Marshal.PtrToStructure(pPrinterInfo, GetType(PRINTER_INFO_2)), PRINTER_INFO_2)
            pInfo2out = pInfo2

            ' PtrToStructure has already copied the string fields into managed strings, so they
            ' stay readable after the buffer is freed.
            Return pInfo2out
        Finally
            ' Runs for every outcome once OpenPrinter has succeeded; FreeHGlobal does nothing for
            ' IntPtr.Zero, which covers a throw before allocation.
            ClosePrinter(PrinterHandle)
            Marshal.FreeHGlobal(pPrinterInfo)
        End Try
    End Function
#End Region
End Class
End Namespace
