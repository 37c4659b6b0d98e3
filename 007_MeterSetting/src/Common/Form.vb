' Shared WPF window helpers. GetChildren walks the logical tree depth-first and collects every
' descendant whose runtime class name matches. SetDisplayMode applies edit-mode, title-bar and
' maximize choices to a window in three ordered steps, and consults Text.IsOsXp to pin the window
' to the screen corner on that system.
Imports System.Windows
Imports System.Windows.Controls
Namespace Common
Public Class Form

#Region "タッチパネル ロジカルツリー探索"
  ''' <summary>
  ''' ロジカルツリーから指定した名前の要素を探し出す
  ''' </summary>
  ''' 
  ''' <param name="PearentItem">対象のオブジェクト</param>
  ''' <param name="prmTypeName">探し出したい名前</param>
  ''' 
  ''' <returns>返ってきた要素の配列</returns>
  ''' 
  Public Shared Function GetChildren(PearentItem As DependencyObject, prmTypeName As String) As ArrayList

    Dim rtnArray As New ArrayList
    ' Children that are not DependencyObjects, such as plain strings, are neither matched nor
    ' searched.
    For Each child As Object In LogicalTreeHelper.GetChildren(PearentItem)
      If TypeOf child Is DependencyObject Then
        ' TypeName gives the short class name, so prmTypeName must look like "TextBox", not a
        ' namespace-qualified name.
        If TypeName(child) = prmTypeName Then
          rtnArray.Add(child)
        End If

        ' Recursion continues below a match, so matches nested inside matches are collected too,
        ' with parents before their descendants.
        rtnArray.AddRange(GetChildren(CType(child, DependencyObject), prmTypeName))
      End If
    Next
    Return rtnArray

  End Function

#End Region

  ''' <summary>
  ''' ディスプレイモード一括設定
  ''' </summary>
  Public Shared Sub SetDisplayMode(ByRef prmForm As Object, prmEdtion As Boolean, prmToolBar As Boolean, prmEveryMaximized As Boolean)

    ' Throws InvalidCastException when prmForm is not a Window.
    Dim ChangeForm As Window = DirectCast(prmForm, Window)

    ' Later steps override this block: step two always resets WindowStyle and step three always
    ' resets WindowState, so only the startup location set here survives.
    If prmEdtion = False Then
      ' 編集モード
      ChangeForm.WindowState = WindowState.Normal
      ChangeForm.WindowStyle = WindowStyle.SingleBorderWindow
      ChangeForm.WindowStartupLocation = WindowStartupLocation.CenterOwner
      If Text.IsOsXp Then
        ChangeForm.WindowStartupLocation = WindowStartupLocation.Manual
        ChangeForm.Top = 0
        ChangeForm.Left = 0
      End If

    End If

    '２．ツールバー
    If prmToolBar = False Then
      ChangeForm.WindowStyle = WindowStyle.None
    Else
      ChangeForm.WindowStyle = WindowStyle.SingleBorderWindow
    End If

    '３．全画面最大化
    If prmEveryMaximized = False Then
      ChangeForm.WindowState = WindowState.Normal
      ChangeForm.ResizeMode = ResizeMode.CanResize
    Else
      ChangeForm.WindowState = WindowState.Maximized
      ChangeForm.ResizeMode = ResizeMode.NoResize
    End If



  End Sub

End Class

End Namespace
