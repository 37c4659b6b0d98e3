' A page-header control that shows the page number, the total page count and the time it was
' filled, and gives itself a fixed size that the report uses to lay out the rows below it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Drawing
Imports System.Drawing.Printing
Imports LogLib
Imports PrintMng.Common
Imports LogLib.LogWriter

Public Class R001ReportHeader
    Inherits System.Windows.Controls.UserControl

#Region "2.2 Ïè"

    ''' <summary>
    ''' Ìu[Nat@Ìè
    ''' </summary>
    Private Const CLASS_NAME As String = "R001ReportHeader"

#End Region

#Region "2.5 R\tB"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Ïð_ÉZbg
    ''' </summary>
    ''' <param name="prmPageCount">ûübÔ</param>
    ''' <param name="prmAllPageCount">ûügÇ[Ö</param>
    Public Sub SetPrm(ByVal prmPageCount As String, ByVal prmAllPageCount As String)
        ' The timestamp is taken on each call, so every page shows when its own header was built.
        Try
            'ûübÔ»èØèË¦B
            lblPage.Content = prmPageCount

            'ûügÇ[Ö»èØèË¦B
            lblAllPage.Content = prmAllPageCount

            '[o úÔ»èØèË¦B
            lblDate.Content = DateAndTime.Now.ToString("yyyy/MM/dd HH:mm:ss")

            ' R001Report reads this Height right after SetPrm to place the column titles, so
            ' changing it moves every row; the width becomes the footer width.
            Me.Height = 80
            Me.Width = 1053

        Catch ex As Exception
            WriteActionLog(LogWriter.OccuerdPointID.Mod1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

#End Region
End Class
