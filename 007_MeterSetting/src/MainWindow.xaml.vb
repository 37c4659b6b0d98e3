' Runs the program only when its first command-line argument is SET, and otherwise ends the
' process with exit code -1. With SET, the window hides and minimises itself. Once it has loaded,
' it opens the meter setting view and binds a new MeterSettingViewModel to that view's main grid.
' The view is owned by this window, and closing the view closes this window, which ends the
' application.
Imports MeterSetting.Common
Imports System.Windows
Imports System.Windows.Controls

Public Class MainWindow

    Private _cmds() As String = Nothing
    Private _db As DBCommon
    Private _meterSettingForm As MeterSettingView

    Public Sub New()

        Try
            InitializeComponent()

            ' Element 0 is the program path, so the first real argument is at index 1.
            _cmds = Environment.GetCommandLineArgs
            If _cmds.Length > 1 AndAlso _cmds(1) = "SET" Then
                Visibility = Windows.Visibility.Collapsed
                WindowState = WindowState.Minimized
            Else
                Environment.Exit(-1)
            End If

            AddHandler MouseLeftButtonDown, AddressOf MouseButtonEventHandler
        Catch ex As Exception
            MessageBox.Show("設定初期化エラー：" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the window be dragged with the left mouse button, since DragMove needs that button held
    ''' down.
    ''' </summary>
    Private Sub MouseButtonEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        DragMove()
    End Sub

    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If _cmds.Length > 1 AndAlso _cmds(1) = "SET" Then
            OpenSettingForm()
        Else
            Environment.Exit(-1)
        End If
    End Sub


    ''' <summary>設定フォームを開く</summary>
    ''' <remarks></remarks>
    Private Sub OpenSettingForm()
        Dim _settingVM As New MeterSettingViewModel
        ' Falls back to normal mode when the view model has no display mode.
        Dim _titleBar As String = "1" '通常モード

        If Not (IsNothing(_settingVM)) Then
            If Not (IsNothing(_settingVM.Displaymode)) Then
                _titleBar = _settingVM.Displaymode.TitleBar
            End If
        End If
        '' 設定フォームNo1の生成
        _meterSettingForm = New MeterSettingView(_titleBar)

        ' Closing the settings view calls SystemEnd, which closes this window as well.
        AddHandler _meterSettingForm.Closed, AddressOf SystemEnd

        '' データバインディング
        _meterSettingForm.grdMain.DataContext = _settingVM
        _meterSettingForm.Owner = Me

        _meterSettingForm.Topmost = True
        _meterSettingForm.Show()
    End Sub

    Public Sub SystemEnd()
        Me.Close()
    End Sub

    Public Sub CloseSettingForm()
        _meterSettingForm.Close()
        _meterSettingForm = Nothing

    End Sub
End Class
