' Static WPF tree helpers: converting a control's rendered bounds to screen coordinates, walking
' the logical tree for debug output, and depth-first searching the visual tree for the first
' descendant of a given type.
Imports System.Windows
Imports System.Windows.Media
Imports LogLib.LogWriter

Namespace Common
Public Class Elements

    ''' <summary>
    ''' Maps the origin and the RenderSize corner through PointToScreen, so the control must already
    ''' be connected to a presentation source.
    ''' </summary>
    Public Shared Function GetRectOnScreen(ByVal prmControl As UIElement) As Rect

        Dim screenPoint As Point = prmControl.PointToScreen(New Point(0, 0))
        Dim screenEndPoint As Point = prmControl.PointToScreen(New Point(prmControl.RenderSize.Width, prmControl.RenderSize.Height))
        Return New Rect(screenPoint, screenEndPoint)

    End Function

#Region "pritn for debug"


    ''' <summary>
    ''' Recurses depth-first, adding one level per generation; logical children that are not
    ''' DependencyObjects, such as plain strings, are passed to PrintObject but not descended into.
    ''' </summary>
    Public Shared Sub PrintLogicalTree(ByVal level As Integer, ByVal obj As DependencyObject)
        PrintObject(level, obj)

        Dim child As Object
        For Each child In LogicalTreeHelper.GetChildren(obj)
            If TypeOf child Is DependencyObject Then
                PrintLogicalTree(level + 1, TryCast(child, DependencyObject))
            Else
                PrintObject(level + 1, child)
            End If
        Next
    End Sub

#End Region

#Region "find"

    ''' <summary>
    ''' Returns the element itself if it already matches. Otherwise it returns the first match,
    ''' searching children in index order and finishing each child's whole subtree before the next
    ''' sibling. It returns Nothing if no element matches.
    ''' </summary>
    Public Shared Function FindChildObjectByType(Of T As Class)(ByVal targetObject As DependencyObject) As T
        Dim findTargetObject As Object = Nothing

        If TypeOf targetObject Is T Then
            Return TryCast(targetObject, T)
        End If

        For idx As Integer = 0 To VisualTreeHelper.GetChildrenCount(targetObject) - 1
            Dim targetElement As T = GetChildElement(Of T)(targetObject, idx)
            If Not targetElement Is Nothing Then
                findTargetObject = targetElement
                Exit For
            End If
        Next
        Return findTargetObject
    End Function

    ''' <summary>
    ''' Applies the same depth-first rule to the child at idx: the child itself if it matches, else
    ''' the first match in its subtree.
    ''' </summary>
    Private Shared Function GetChildElement(Of T As Class)(ByVal targetObject As DependencyObject, ByVal idx As Integer) As T
        Dim childObject As DependencyObject = VisualTreeHelper.GetChild(targetObject, idx)

        If TypeOf childObject Is T Then
            Return TryCast(childObject, T)
        End If

        Dim findTargetObject As Object = Nothing
        ' サブの子要素にTargetの型があるか？
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(childObject) - 1
            Dim targetElement As T = GetChildElement(Of T)(childObject, i)
            If Not targetElement Is Nothing Then
                findTargetObject = targetElement
                Exit For
            End If
        Next

        Return findTargetObject
    End Function

#End Region

#Region "sub"

    Private Shared Sub PrintObject(ByVal level As Integer, ByVal obj As Object)
    End Sub

#End Region

End Class

End Namespace
