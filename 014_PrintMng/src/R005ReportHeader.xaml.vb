' Fills the fixed-size report page header. SetPrm writes the page number, the total page count,
' the current print timestamp, and the ward and meter values, each prefixed with ": ". Only on the
' first page does it also fill the error count and six import counts; on every other page those
' labels, their title and the title line are collapsed. Errors are logged through LogWriter with
' the class name and are not rethrown.
Imports System.Windows.Controls
Imports LogLib

''' <summary>
'''  ヘッダー　UserControl
''' </summary>
''' <remarks></remarks>
Public Partial Class R005ReportHeader
    Inherits UserControl

#Region "定数･変数定義"

    ''' <summary>クラス名(エラーログ出力用)</summary>
    Private Const CLASS_NAME As String = "R005ReportHeader"

#End Region

#Region "データ設定処理"

    ''' <summary>
    ''' ユーザーコントロールへのデータ設定処理
    ''' </summary>
    ''' <param name="prmPageCount"> prmPageCount　ページ数</param>
    ''' <param name="prmAllPageCount">prmPageCount 全ページ数</param>
    ''' <param name="SetByotoId">SetByotoId　病棟名</param>
    ''' <param name="SetMeter">SetMeter　</param>
    ''' <param name="prmSetErrorCount">prmSetErrorCount　異常数</param>
    ''' <param name="SetCount">SetCount　取込数 </param>
    ''' <remarks></remarks>
    Public Sub SetPrm(prmPageCount As String, _
                      prmAllPageCount As String, _
                      ByVal SetByotoId As String, _
                      ByVal SetMeter As String, _
                      ByVal prmSetErrorCount As Integer, _
                      ByVal SetCount() As Integer)

        ' Any exception is logged and swallowed, such as a SetCount array with fewer than six
        ' elements. Labels set before the failure keep their new values, and the fixed size below
        ' is not applied.
        Try

            'ページ
            lblPage.Content = prmPageCount

            '全ページ
            lblAllPage.Content = prmAllPageCount

            '発行日時
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")

            '病棟名
            lblByoto.Content = ": " & SetByotoId

            'メーターNo
            lblMeter.Content = ": " & SetMeter

            'ラベル：異常数（誤判定含む）および 取込数へのセット
            If prmPageCount = 1 Then
                ' prmPageCount is a String compared with the Integer 1, so it is converted to a
                ' number: "1" and "01" both count as the first page, and non-numeric text throws
                ' into the Catch.
                lblErrorCount1.Content = prmSetErrorCount
                ' SetCount indexes 0 to 5 go to lblCount1 to lblCount6 in the same order as the
                ' row control's counters A to F, so the header totals line up with the row
                ' columns.
                lblCount1.Content = SetCount(0)  '測定回数
                lblCount2.Content = SetCount(1)  '血糖値
                lblCount3.Content = SetCount(2)  'メーターNo
                lblCount4.Content = SetCount(3)  'USER
                lblCount5.Content = SetCount(4)  '検体
                lblCount6.Content = SetCount(5)  'OP
            Else
                'タイトル以外を非表示
                lblCountTitle.Visibility = Windows.Visibility.Collapsed
                lblErrorCount1.Visibility = Windows.Visibility.Collapsed
                lblCount1.Visibility = Windows.Visibility.Collapsed
                lblCount2.Visibility = Windows.Visibility.Collapsed
                lblCount3.Visibility = Windows.Visibility.Collapsed
                lblCount4.Visibility = Windows.Visibility.Collapsed
                lblCount5.Visibility = Windows.Visibility.Collapsed
                lblCount6.Visibility = Windows.Visibility.Collapsed
                lineCountTitle.Visibility = Windows.Visibility.Collapsed
            End If

            ' The size is set last, so it only takes effect when every earlier step succeeded.
            Me.Height = 114
            Me.Width = 1053

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try

    End Sub

#End Region


End Class
