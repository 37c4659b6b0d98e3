' Fills the report's page header with page number, total pages, print time, ward and meter texts,
' and the record count, which is shown on page 1 only.
Imports System.Windows
Imports System.Windows.Controls
Imports LogLib
Imports PrintMng.Common

Partial Public Class R004ReportHeader
    Inherits UserControl

    ''' <summary>
    ''' クラス名
    ''' </summary>
    Private Const CLASS_NAME As String = "R004ReportHeader"


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' パラメータのセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmPageCount As String, _
                      ByVal prmAllPageCount As String, _
                      ByVal SetByotoId As String, _
                      ByVal SetMeter As String, _
                      ByVal SetCount As String)

        Try
            '頁
            lblPage.Content = prmPageCount

            '総頁
            lblAllPage.Content = prmAllPageCount

            '出力日時				YYYY / MM / DD HH:MM:SS
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")

            'セットされた病棟
            lblByoto.Content = ": " & SetByotoId

            '機器
            lblMeter.Content = ": " & SetMeter


            ' prmPageCount is a String compared with the number 1, so it is converted for the
            ' comparison; from page 2 on, both the count and its title are collapsed.
            If prmPageCount = 1 Then
                '件数
                lblCount.Content = SetCount
            Else
                lblCountTitle.Visibility = Visibility.Collapsed
                lblCount.Visibility = Visibility.Collapsed
            End If


            ' Fixed 100 by 1053 size; R004Report reads these as the header height and the footer
            ' width, so changing them moves the whole page layout.
            Me.Height = 100
            Me.Width = 1053
        Catch ex As Exception
            ' イベントログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Base, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        Finally

        End Try
    End Sub

End Class
