<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class R003ReportHeader
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents MainGrid As System.Windows.Controls.Grid

    Friend WithEvents HeaderCanvas As System.Windows.Controls.Canvas

    Friend WithEvents lblPage As System.Windows.Controls.Label

    Friend WithEvents lblAllPage As System.Windows.Controls.Label

    Friend WithEvents lblDate As System.Windows.Controls.Label

    Friend WithEvents lblByoto As System.Windows.Controls.Label

    Friend WithEvents lblDispTerm As System.Windows.Controls.Label

    Friend WithEvents lblMeter As System.Windows.Controls.Label

    Friend WithEvents lblPassCountTitle As System.Windows.Controls.Label

    Friend WithEvents lblPassCount As System.Windows.Controls.Label

    Friend WithEvents lblNGCountTitle As System.Windows.Controls.Label

    Friend WithEvents lblNGCount As System.Windows.Controls.Label

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent メソッドです。
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"), _
     System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/PrintMng;component/print/report/r003/r003reportheader.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"), _
     System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")> _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.MainGrid = CType(target, System.Windows.Controls.Grid)
            Return
        ElseIf (connectionId = 2) Then
            Me.HeaderCanvas = CType(target, System.Windows.Controls.Canvas)
            Return
        ElseIf (connectionId = 3) Then
            Me.lblPage = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 4) Then
            Me.lblAllPage = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 5) Then
            Me.lblDate = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 6) Then
            Me.lblByoto = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 7) Then
            Me.lblDispTerm = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 8) Then
            Me.lblMeter = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 9) Then
            Me.lblPassCountTitle = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 10) Then
            Me.lblPassCount = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 11) Then
            Me.lblNGCountTitle = CType(target, System.Windows.Controls.Label)
            Return
        ElseIf (connectionId = 12) Then
            Me.lblNGCount = CType(target, System.Windows.Controls.Label)
            Return
        End If
        Me._contentLoaded = True
    End Sub
End Class
