' Fills the page header of a printed report: page number and page count, the time the header is
' filled in, and three values that each get a ": " prefix. Any error is logged under CLASS_NAME
' and not passed to the caller.
Imports System.Windows.Controls
Imports LogLib.LogWriter


Partial Public Class R013ReportHeader
    Inherits UserControl

    '################################################################################
    '    定数定義
    '################################################################################
    Private Const CLASS_NAME As String = "R013ReportHeader"              'クラス名　

#Region "R013ReportHeader セットタグ"
    '********************************************************************************
    ' <SUMMARY>
    ' 各タグをセット
    ' </SUMMARY>
    ' <PARAM name="prmPageCount">ページ番号</PARAM>
    ' <PARAM name="prmAllPageCount">ページ数</PARAM>
    '********************************************************************************
    Public Sub SetPrm(ByVal prmPageCount As String, ByVal prmAllPageCount As String, ByVal SetByotoId As String, ByVal SetTerm As String, ByVal SetMeter As String)

        ' An exception partway through leaves the labels set before it in place and the rest
        ' unchanged.
        Try

            lblPage.Content = prmPageCount
            lblAllPage.Content = prmAllPageCount
            ' The timestamp is taken each time SetPrm runs, so each page shows its own fill time
            ' rather than one shared time.
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' Each value gets a ": " prefix, so "A" shows as ": A" and an empty string shows as ":
            ' ".
            lblByoto.Content = ": " & SetByotoId
            lblDispTerm.Content = ": " & SetTerm
            lblMeter.Content = ": " & SetMeter
            ' The header is given a fixed size of 116 by 1053.
            Me.Height = 116
            Me.Width = 1053

        Catch ex As Exception

            '例外が発生した時の処理
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME _
                           , EventLogEntryType.Error _
                           , ex.Message())

        End Try

    End Sub
#End Region

End Class
