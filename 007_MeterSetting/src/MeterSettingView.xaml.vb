' Code-behind for the meter setting window. It lets the user drag the window with the left mouse
' button, shows a title bar when the caller asks for one, and pages through the tabs with buttons
' that wrap around at either end. It keeps a 1-based "page x of n" label in step with the selected
' tab. Closing is held back until a close animation finishes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports MeterSetting.Common

Public Class MeterSettingView

    ''' <summary>
    ''' False on the first Closing, which cancels the close and starts the animation. The Completed
    ''' handler then sets it and closes again, letting the second Closing through.
    ''' </summary>
    Private _closeComplete As Boolean = False

    Public Sub New(prmTitleBar As String)

        InitializeComponent()


        AddHandler Me.MouseLeftButtonDown, AddressOf MouseButtonEventHandler        'onMouseDownにてDrug可能にするための設定
        AddHandler CType(Me.Resources("CloseStoryboard"), Animation.Storyboard).Completed, AddressOf closeStoryBord_competed

        'TitleBarのスタイルセット
        If prmTitleBar = "1" Then
            ' Only "1" switches to a bordered title bar. Any other value keeps the style defined
            ' in XAML.
            Me.WindowStyle = WindowStyle.SingleBorderWindow
        End If

    End Sub

    Private Sub MouseButtonEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DragMove()
    End Sub

    Private Sub BtnPageFeed_Click(sender As Object, e As RoutedEventArgs) Handles BtnPageFeed.Click
        Dim nextIDx As Integer = GetNextTab()

        Me.Tabmain.SelectedIndex = nextIDx
        ' SelectedIndex is 0-based, so the label shows it plus one.
        Me.lblNowPage.Content = nextIDx + 1

    End Sub

    ''' <summary>
    ''' Moves one tab forward and wraps from the last tab to the first. With 3 tabs, index 0 goes to
    ''' 1 and index 2 goes to 0.
    ''' </summary>
    Private Function GetNextTab() As Integer
        Dim nextIDx As Integer = Me.Tabmain.SelectedIndex
        Dim firstTabIDx As Integer = 0
        If nextIDx <> Me.Tabmain.Items.Count - 1 Then
            firstTabIDx = nextIDx + 1
        End If
        Return firstTabIDx
    End Function

    Private Sub BtnPageRev_Click(sender As Object, e As RoutedEventArgs) Handles BtnPageRev.Click
        Dim nextIDx As Integer = GetRevIDx()

        Me.Tabmain.SelectedIndex = nextIDx
        Me.lblNowPage.Content = nextIDx + 1
    End Sub

    ''' <summary>
    ''' Moves one tab back and wraps from the first tab to the last. With 3 tabs, index 0 goes to 2
    ''' and index 2 goes to 1.
    ''' </summary>
    Private Function GetRevIDx() As Integer
        Dim nextIDx As Integer = Me.Tabmain.SelectedIndex
        Dim firstTabIDx As Integer = Me.Tabmain.Items.Count - 1
        If nextIDx <> 0 Then
            firstTabIDx = nextIDx - 1
        End If
        Return firstTabIDx
    End Function


    Private Sub MeterSettingView_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Not _closeComplete Then

            CType(Me.Resources("CloseStoryboard"), Animation.Storyboard).Begin()
            ' Keeps the window open while the storyboard plays.
            e.Cancel = True

        End If

    End Sub

    Private Sub closeStoryBord_competed()
        _closeComplete = True
        Me.Close()
    End Sub


    Private Sub MeterSettingView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Me.lblNowPage.Content = Me.Tabmain.SelectedIndex + 1
        Me.lblTotalPage.Content = Me.Tabmain.Items.Count

    End Sub

    Private Sub Tabmain_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles Tabmain.SelectionChanged

    End Sub
End Class
