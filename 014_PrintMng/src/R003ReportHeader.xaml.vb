' Fills the header band of a printed report page: the page number and total, the current time, and
' the ward, term and meter text, each shown with a ": " prefix. The pass and NG counts appear only
' on the first page. Any exception is written to the action log instead of being raised.
Imports LogLib.LogWriter
Imports System.Windows.Controls

Public Class R003ReportHeader
    Private Const CLASS_NAME As String = "R003ReportHeader"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '   この呼び出しは、デザイナで必要です。
        InitializeComponent()
        '   InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    ''' <summary>
    ''' パラメータセット
    ''' </summary>
    ''' <param name="prmPageCount">ページ数</param>
    ''' <param name="prmAllPageCount">総ページ数</param>
    ''' <param name="SetByotoId"></param>
    ''' <param name="SetTerm"></param>
    ''' <param name="SetMeter"></param>
    ''' <remarks></remarks>
    Public Sub SetPrm(prmPageCount As String, prmAllPageCount As String, SetByotoId As String, SetTerm As String, SetMeter As String _
                      , PassCount As String, NGCount As String)

        Try

            lblPage.Content = prmPageCount
            lblAllPage.Content = prmAllPageCount
            ' Each header takes the clock time of its own SetPrm call.
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")
            lblByoto.Content = ": " & SetByotoId
            lblDispTerm.Content = ": " & SetTerm
            lblMeter.Content = ": " & SetMeter

            ' The page string is converted to a number for this comparison, so "1" matches; a
            ' non-numeric value throws here, and the fixed size below is then not applied.
            If prmPageCount = 1 Then
                lblPassCount.Content = PassCount
                lblNGCount.Content = NGCount
            Else
                lblPassCountTitle.Visibility = Windows.Visibility.Collapsed
                lblPassCount.Visibility = Windows.Visibility.Collapsed
                lblNGCountTitle.Visibility = Windows.Visibility.Collapsed
                lblNGCount.Visibility = Windows.Visibility.Collapsed
            End If

            ' The header is sized explicitly, with fixed values.
            Me.Height = 115
            Me.Width = 1053

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.ActionLogEntry, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

End Class
