Imports System.Windows

Namespace My.Controls.Common
    ''' <summary>
    ''' ボタンのコマンドに渡すパラメータ（コマンド名と対象の行）
    ''' </summary>
    ''' <remarks>A Freezable, so that Item="{Binding}" takes the row of the button it is set on.</remarks>
    Public Class CommandParameter
        Inherits Freezable

        ''' <summary>
        ''' Command and Item are dependency properties so that XAML bindings can target them.
        ''' Item="{Binding}" then resolves to the row of the button the parameter is set on.
        ''' </summary>
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(String), GetType(CommandParameter))
        Public Shared ReadOnly ItemProperty As DependencyProperty = DependencyProperty.Register("Item", GetType(Object), GetType(CommandParameter))

        ''' <summary>コマンド名</summary>
        Public Property Command As String
            Get
                ' An unset Command holds null, because the registration gives no default metadata,
                ' so CStr returns Nothing rather than an empty string.
                Return CStr(GetValue(CommandProperty))
            End Get
            Set(value As String)
                SetValue(CommandProperty, value)
            End Set
        End Property

        ''' <summary>対象の行</summary>
        Public Property Item As Object
            Get
                Return GetValue(ItemProperty)
            End Get
            Set(value As Object)
                SetValue(ItemProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Freezable requires this override when the parameter is cloned or frozen. It returns a
        ''' fresh CommandParameter, which the base class then fills with the property values.
        ''' </summary>
        Protected Overrides Function CreateInstanceCore() As Freezable
            Return New CommandParameter
        End Function
    End Class
End Namespace
