Imports System.Runtime.InteropServices
Imports System.Windows

Namespace Common
''' <summary>
''' 画面（Window）共通処理クラス
''' </summary>
''' <remarks>POCTMng's own: the size/position restore the list windows do. 007 has another Common.Form.</remarks>
Public Class Form

    ''' <summary>
    ''' WM_SIZING の lParam が指す矩形（Win32 RECT）
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' 保存した画面情報（My.Settings MENU_SIZE / MENU_LOCATION / MENU_STATE）を復元できるか
    ''' </summary>
    ''' <param name="prmWindow">復元する画面</param>
    ''' <returns>保存した位置が左・上の2つあり、その位置が画面（仮想スクリーン）の中にあれば True</returns>
    Public Shared Function IsLoadFormInfo(ByVal prmWindow As Window) As Boolean
        Dim loc As System.Collections.Specialized.StringCollection = My.Settings.MENU_LOCATION
        If loc Is Nothing OrElse loc.Count < 2 Then
            Return False
        End If

        Dim dblLeft As Double
        Dim dblTop As Double
        If Not Double.TryParse(loc(0), dblLeft) OrElse Not Double.TryParse(loc(1), dblTop) Then
            Return False
        End If

        Return dblLeft >= SystemParameters.VirtualScreenLeft AndAlso dblLeft < SystemParameters.VirtualScreenLeft + SystemParameters.VirtualScreenWidth _
            AndAlso dblTop >= SystemParameters.VirtualScreenTop AndAlso dblTop < SystemParameters.VirtualScreenTop + SystemParameters.VirtualScreenHeight
    End Function

End Class
End Namespace
