Imports System.Windows.Controls
'******************************************************************************
'* クラス(R011ReportHeader)
'*
'* R011の伝票ヘッダーの情報を保持するクラス
'*
'* REMARKS: -
'******************************************************************************
''' <summary>
''' Page header band showing the page number, the total page count and the time the header was
''' built.
''' </summary>
Public Class R011ReportHeader

    Private Const CLASS_NAME As String = "R011ReportHeader"

    '******************************************************************************
    ' * メソッド（Contractor)
    ' *
    ' * <M>New</M>
    ' *
    ' * REMARKS: -
    ' *
    ' * arguments:
    ' * <P name="pcls" type="D">なし</P>
    ' * returns  : なし
    ' **** 変更履歴 ************************************************************
    '*****************************************************************************
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' セット処理
    ''' </summary>
    ''' <param name="prmPageCount">現在ページ番号</param>
    ''' <param name="prmAllPageCount">全ページ番号</param>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmPageCount As String, ByVal prmAllPageCount As String)
        Try
            lblPage.Content = prmPageCount
            lblAllPage.Content = prmAllPageCount
            ' The time is taken on each call, so each page carries the time its own header was
            ' built. In .NET custom formats, "/" and ":" are replaced by the current culture's
            ' date and time separators.
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")

            ' R011Report reads these right after SetPrm: Height decides where the column header
            ' starts and Width sets the footer width, so both must be set here.
            Me.Height = 80
            Me.Width = 1053


        Catch ex As Exception
            Call LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.ApplicationError, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
End Class
