' Provides an attached Boolean property for controls on an OS that reports version 6.2. A control
' with it calls SoftKeyBoard.Open whenever it gets keyboard focus and the application's
' IsSoftKeyboardOpen flag is True. The change callback checks the OS and hooks or unhooks the
' focus handler. Any exception in the callback is reported through the application's OutPutErr.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports ExSMBG2.Common

''' <summary>
''' キーボード操作
''' </summary>
Public Class TouchBehaviors

#Region "注視イベント"

    ''' <summary>
    ''' ソフトウェアキーボードのオープン時注視イベント
    ''' </summary>
    Public Shared ReadOnly IsOpenKeybord As DependencyProperty = DependencyProperty.RegisterAttached(
                                                        "IsOpenKeybord", GetType(Boolean),
                                                        GetType(TouchBehaviors),
                                                        New UIPropertyMetadata(False,
                                                        AddressOf IsSetKeybord))
#End Region

#Region "宣言"

    ''' <summary>
    ''' オープン設定
    ''' </summary>
    ''' <param name="obj"></param>
    Public Shared Function GetIsOpenKeybord(ByVal obj As DependencyObject) As Boolean
        Return DirectCast(obj.GetValue(IsOpenKeybord), Boolean)
    End Function

    ''' <summary>
    ''' オープン設定
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="value"></param>
    Public Shared Sub SetIsOpenKeybord(ByVal obj As DependencyObject, ByVal value As Boolean)
        obj.SetValue(IsOpenKeybord, value)
    End Sub

#End Region
    ''' <summary>
    ''' ソフトウェアキーボードの起動
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub IsSetKeybord(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Try
            Dim ctrl As Control = TryCast(sender, Control)
            If ctrl Is Nothing Then
                Return
            End If
            Dim osChkRet As Boolean = False
            ' The OS version is queried again on every property change.
            If OsCheck.IsOsWindows8 Then
                osChkRet = True
            End If
            ' On any other OS version, setting True takes the removal path, so no handler is
            ' attached.
            If GetIsOpenKeybord(ctrl) AndAlso osChkRet = True Then
                AddHandler ctrl.GotKeyboardFocus, AddressOf OpenKeyBord
            Else
                RemoveHandler ctrl.GotKeyboardFocus, AddressOf OpenKeyBord
            End If
        Catch ex As Exception
            ' The message starts with this method's name, giving IsSetKeybord Error, and passes
            ' through OutPutErr's filters.
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error", ex)
        End Try

    End Sub

    ''' <summary>
    ''' ソフトウェアキーボードの開閉を判断し、キーボードを起動する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Shared Sub OpenKeyBord(sender As Object, e As KeyboardFocusChangedEventArgs)
        ' The flag is read from the running Application object on each focus gain, so a change to
        ' it takes effect without setting the property again.
        If My.Application.IsSoftKeyboardOpen Then
            SoftKeyBoard.Open()
        End If
    End Sub

End Class
