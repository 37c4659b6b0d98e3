' Provides an attached Boolean property that, when set on an AutoCompleteBox, fills its drop-down
' with the subfolders of the folder path typed so far. The property's change callback subscribes
' or unsubscribes OnPopulating on the box's Populating event. OnPopulating then lists the folders
' and tells the box that population is complete.
Imports System.Windows
Imports System.Windows.Controls
Imports System.IO
Imports System.Linq

''' <summary>
''' オートコンプリートの動作
''' </summary>
Public Class AutoCompleteBehaviors

#Region "注視イベント"

    ''' <summary>
    ''' 注視メソッド
    ''' </summary>
    Public Shared ReadOnly IsCompleteDirectory As DependencyProperty = DependencyProperty.RegisterAttached(
                                                        "IsCompleteDirectory", GetType(Boolean),
                                                        GetType(AutoCompleteBehaviors),
                                                        New UIPropertyMetadata(False,
                                                        AddressOf IsPopulating))
#End Region


#Region "宣言"

    ''' <summary>
    ''' ディレクトリセット
    ''' </summary>
    ''' <param name="obj"></param>
    Public Shared Function GetIsCompleteDirectory(ByVal obj As DependencyObject) As Boolean
        Return DirectCast(obj.GetValue(IsCompleteDirectory), Boolean)
    End Function

    ''' <summary>
    ''' ディレクトリ（値設定）
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="value"></param>
    Public Shared Sub SetIsCompleteDirectory(ByVal obj As DependencyObject, ByVal value As Boolean)
        obj.SetValue(IsCompleteDirectory, value)
    End Sub

    ''' <summary>
    ''' ドロップダウンの表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub IsPopulating(ByVal sender As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Change callbacks run only when the value actually changes, so each switch to True adds
        ' one handler and each switch back to False removes it; targets that are not an
        ' AutoCompleteBox are ignored.
        Dim act As AutoCompleteBox = TryCast(sender, AutoCompleteBox)

        If act Is Nothing Then
            Return
        End If
        If GetIsCompleteDirectory(act) Then
            AddHandler act.Populating, AddressOf OnPopulating
        Else
            RemoveHandler act.Populating, AddressOf OnPopulating
        End If

    End Sub

#End Region

#Region "呼び出し"

    ''' <summary>
    ''' ドロップダウンの表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub OnPopulating(ByVal sender As Object, ByVal e As PopulatingEventArgs)
        Dim autoComb As AutoCompleteBox = TryCast(sender, AutoCompleteBox)
        Dim text As String = autoComb.Text

        ' For example, the text C:\Data with subfolders A and B yields the items C:\Data\A\ and
        ' C:\Data\B\; because of the trailing backslash a chosen item is itself an existing
        ' folder, so the next populate lists its children.
        If Directory.Exists(text) Then
            Dim subDirectories As String()
            Try
                subDirectories = Directory.GetDirectories(text, "*.*", SearchOption.TopDirectoryOnly)
            Catch ex As UnauthorizedAccessException
                Return
            Catch ex As IOException
                Return
            End Try
            Dim directories As New List(Of String)()
            For i As Integer = 0 To subDirectories.Count() - 1
                directories.Add(subDirectories(i) + "\")
            Next
            autoComb.ItemsSource = directories
            autoComb.PopulateComplete()
        End If

    End Sub

#End Region

End Class
