Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.VisualTreeHelper

Namespace Common

''' <summary>
''' 要素系共通関数
''' </summary>
''' <remarks></remarks>
Public Class Elements

    ''' <summary>
    ''' PointToScreen returns device pixels, so both corners are converted with it and the
    ''' rectangle is in device pixels at any DPI. The element must be connected to a
    ''' presentation source, or PointToScreen throws.
    ''' </summary>
    Public Shared Function GetRectOnScreen(prmControl As UIElement) As Rect
        Dim pos As Point = prmControl.PointToScreen(New Point(0, 0))
        Dim endPos As Point = prmControl.PointToScreen(New Point(prmControl.RenderSize.Width, prmControl.RenderSize.Height))
        Return New Rect(pos, endPos)
    End Function

    ''' <summary>
    ''' オブジェクト配下を検索
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="targetObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FindChildObjectByType(Of T As {Class})(ByVal targetObject As DependencyObject) As T
        ' Depth-first search of the visual tree. It returns targetObject itself if it is a T,
        ' otherwise the first match in child order, otherwise Nothing. Content that has not been
        ' templated yet is not found.
        Dim result As Object = Nothing
        If TryCast(targetObject, T) IsNot Nothing Then Return TryCast(targetObject, T)
        Dim ctrlCount As Integer = GetChildrenCount(targetObject)
        For idx As Integer = 0 To ctrlCount - 1
            Dim tmpObj As T = GetChildElement(Of T)(targetObject, idx)
            If tmpObj IsNot Nothing Then
                result = tmpObj
                Exit For
            End If
        Next
        Return result
    End Function

    Private Shared Function GetChildElement(Of T As Class)(ByVal targetObject As DependencyObject, idx As Integer) As T
        Dim tmp As DependencyObject = GetChild(targetObject, idx)
        If TryCast(tmp, T) IsNot Nothing Then Return TryCast(tmp, T)
        Dim result As Object = Nothing
        Dim childCount As Integer = GetChildrenCount(tmp)
        For childIdx As Integer = 0 To childCount - 1
            Dim tmpObj As T = GetChildElement(Of T)(tmp, childIdx)
            If tmpObj IsNot Nothing Then
                result = tmpObj
                Exit For
            End If
        Next
        Return result
    End Function

End Class
End Namespace
