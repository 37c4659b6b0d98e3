' Code-behind for a draggable settings window that pages through the tabs of Tabmain and plays a
' close animation before it actually closes. The page buttons ask GetNextTab or GetRevIDx for an
' index that wraps around at either end, select that tab and show it as a one-based page number.
' Closing is a two-pass sequence. The first Close is cancelled while CloseStoryboard runs, and the
' storyboard's Completed handler sets _closeComplete and calls Close again, which then goes
' through.
Imports System.Windows

Public Class MakeMeterSettingView
    ''' <summary>
    ''' Stays False until the close animation has finished, and while it is False the Closing
    ''' handler cancels every close request.
    ''' </summary>
    Dim _closeComplete As Boolean = False

    '--------------------------------------------------------------------------------
    '   機能：設定ファイル読み込みおよび、
    '       　画面へのデータバインド
    '   引数　
    '       prmTitleBar : タイトルバー
    '--------------------------------------------------------------------------------
    Public Sub New(prmTitleBar As String)
        Me.InitializeComponent()
        ' Pressing the left button anywhere on the window starts a drag, because the handler is
        ' attached to the window itself.
        AddHandler Me.MouseLeftButtonDown, AddressOf MouseButtonEventHandler
        ' Attaching to Completed here is what later triggers the second, real Close once the
        ' animation ends.
        AddHandler CType(Me.Resources("CloseStoryboard"), Animation.Storyboard).Completed, AddressOf closeStoryBord_competed
        ' Only the exact string "1" switches to a bordered window with a title bar. Any other
        ' value keeps the window's existing style.
        If prmTitleBar = "1" Then Me.WindowStyle = WindowStyle.SingleBorderWindow

    End Sub
    Private Sub MouseButtonEventHandler(sender As Object, e As EventArgs)
        ' Begin dragging the window
        Me.DragMove()
    End Sub
    Private Sub BtnPageFeed_Click(sender As Object, e As RoutedEventArgs) Handles BtnPageFeed.Click
        Dim NextIdx As Integer
        NextIdx = GetNextTab()
        Tabmain.SelectedIndex = NextIdx
        ' The label is one-based, so tab index 2 shows page 3.
        lblNowPage.Content = NextIdx + 1
    End Sub
    Private Function GetNextTab() As Integer

        Dim IdxNow As Integer = Me.Tabmain.SelectedIndex
        Dim IdxNext As Integer = 0
        ' Moving forward from the last tab wraps to the first. With 4 tabs at index 3, the next
        ' index is 0.
        If IdxNow <> (Me.Tabmain.Items.Count() - 1) Then
            IdxNext = IdxNow + 1
        End If
        Return IdxNext


    End Function
    Private Sub BtnPageRev_Click(sender As Object, e As RoutedEventArgs) Handles BtnPageRev.Click
        Dim IdxRev As Integer
        IdxRev = GetRevIDx()
        Tabmain.SelectedIndex = IdxRev
        '48Query 10/19 追加
        lblNowPage.Content = IdxRev + 1
    End Sub

    Private Function GetRevIDx() As Integer
        Dim IdxNow As Integer = Me.Tabmain.SelectedIndex
        Dim IdxRev As Integer = Me.Tabmain.Items.Count() - 1
        ' Moving back from the first tab wraps to the last. With 4 tabs at index 0, the result is
        ' 3.
        If IdxNow <> 0 Then
            IdxRev = IdxNow - 1
        End If
        Return IdxRev
    End Function
    Private Sub MeterSettingView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.lblNowPage.Content = Me.Tabmain.SelectedIndex + 1
        Me.lblTotalPage.Content = Me.Tabmain.Items.Count()
    End Sub

    Private Sub MeterSettingView_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If _closeComplete = False Then
            CType(Me.Resources("CloseStoryboard"), Animation.Storyboard).Begin()
            ' Cancelling keeps the window open while the storyboard plays, and
            ' closeStoryBord_competed closes it afterwards.
            e.Cancel = True
        End If

    End Sub
    Private Sub closeStoryBord_competed()
        '実際にウィンドウを閉じる

        _closeComplete = True
        ' Because _closeComplete is now True, this Close passes through the Closing handler
        ' without being cancelled.
        Me.Close()

    End Sub


End Class
