' Defines an attached IsOpenKeybord property that shows the Windows touch keyboard while a TextBox
' has keyboard focus. The focus handlers are attached only when the OS reports version 6.2 through
' the Win32 GetVersionEx call and the TabletEdition setting under displayMode is true. Focus gain
' then starts TabTip.exe, and focus loss kills every process named TabTip.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports MeterSetting.Common


Public Class TouchBehaviors

  ''' <summary>
  ''' Mirrors the Win32 OSVERSIONINFO layout. With default ANSI marshalling, the 128-character field
  ''' is stored inline, giving 148 bytes in all.
  ''' </summary>
  Public Structure OSVERSIONINFO
    Public dwOSVersionInfoSize As Integer
    Public dwMajorVersion As Integer
    Public dwMinorVersion As Integer
    Public dwBuildNumber As Integer
    Public dwPlatformId As Integer
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)>
    Public szCSDVersion As String
  End Structure

  ''' <summary>
  ''' A Declare without a character-set keyword binds the ANSI entry point, matching the structure's
  ''' ANSI layout.
  ''' </summary>
  Public Declare Function GetVersionEx Lib "kernel32" (ByRef osvi As OSVERSIONINFO) As Boolean

  Public Shared _Process As Process
  Public Shared ReadOnly IsOpenKeybord As DependencyProperty = DependencyProperty.RegisterAttached("IsOpenKeybord", GetType(Boolean), GetType(TouchBehaviors), New UIPropertyMetadata(False, AddressOf IsSetKeybord))

  Public Shared Function GetIsOpenKeybord(obj As DependencyObject) As Boolean
    Return DirectCast(obj.GetValue(IsOpenKeybord), Boolean)
  End Function

  Public Shared Sub SetIsOpenKeybord(obj As DependencyObject, value As Boolean)
    obj.SetValue(IsOpenKeybord, value)
  End Sub

  ' キーボードタッチパネルを使用するかどうか設定
  Public Shared Sub IsSetKeybord(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)

    Dim tb As TextBox = TryCast(sender, TextBox)

    If tb Is Nothing Then
      Return
    End If

    '上記以外は使用しない
    Dim isUse As Boolean = False

    'タブレット編集の場合
    Dim isTabletXml As Boolean = XML.GetBooleanBySettingConfig("displayMode", "TabletEdition")
    If IsOsWindows8() Then
      If isTabletXml Then
        isUse = True
      End If
    End If

    ' Otherwise any earlier handlers are removed, so setting the property to False detaches them.
    If GetIsOpenKeybord(tb) AndAlso isUse Then
      AddHandler tb.GotKeyboardFocus, AddressOf OpenKeyBord
      AddHandler tb.LostKeyboardFocus, AddressOf CloseKeyBord
    Else
      RemoveHandler tb.GotKeyboardFocus, AddressOf OpenKeyBord
      RemoveHandler tb.LostKeyboardFocus, AddressOf CloseKeyBord
    End If
  End Sub

  Public Shared Sub OpenKeyBord(sender As Object, e As KeyboardFocusChangedEventArgs)
    Process.Start("C:\Program Files\Common Files\microsoft shared\ink\TabTip.exe")
    e.Handled = True

  End Sub

  Public Shared Sub CloseKeyBord(sender As Object, e As KeyboardFocusChangedEventArgs)
    ' Kills every TabTip process on the machine, not only one started here. Moving focus between
    ' two such boxes raises LostKeyboardFocus before GotKeyboardFocus, so the keyboard is closed
    ' and then started again.
    For Each p As Process In Process.GetProcessesByName("TabTip")
      p.Kill()
    Next

    e.Handled = True

  End Sub

  ''' <summary>
  ''' OSがWindows8かどうか.
  ''' </summary>
  ''' <returns>判定結果</returns>
  Public Shared Function IsOsWindows8() As Boolean

    Dim OSInfo As New OSVERSIONINFO
    ' The size field must be set before the call. The call's return value is ignored, so on
    ' failure the version fields stay zero and the result is False.
    OSInfo.dwOSVersionInfoSize = System.Runtime.InteropServices.Marshal.SizeOf(OSInfo)
    GetVersionEx(OSInfo)

    ' Only 6.2 passes. Later Windows releases also report 6.2 here unless the application manifest
    ' declares support for them.
    If OSInfo.dwMajorVersion = 6 And OSInfo.dwMinorVersion = 2 Then
      'Windows 8（最新の状態）の場合、trueを返す.
      Return True
    End If

    Return False

  End Function

End Class
