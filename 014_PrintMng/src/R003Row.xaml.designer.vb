Imports System.Windows.Controls

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class R003Row
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents rowCanvas As Canvas

    Friend WithEvents lblNo As Label

    Friend WithEvents lblSerialNo As Label

    Friend WithEvents lblMachineName As Label

    Friend WithEvents lblMeasUserId As Label

    Friend WithEvents lblMeasDay As Label

    Friend WithEvents lblMarkDivTmpErr2 As Label

    Friend WithEvents lblSensorLotno As Label

    Friend WithEvents lblSensorExpryDate As Label

    Friend WithEvents lblReagentType As Label

    Friend WithEvents lblUpperLimit As Label

    Friend WithEvents lblMeasValue As Label

    Friend WithEvents lblByoto As Label

    Friend WithEvents lblMeasUserName As Label

    Friend WithEvents lblContMark As Label

    Friend WithEvents lblHlflg As Label

    Friend WithEvents lblReagentLotno As Label

    Friend WithEvents lblRegentExpryDate As Label

    Friend WithEvents lblLowerLimit As Label

    Friend WithEvents lblQcPass As Label

    Friend WithEvents cnvGraph As System.Windows.Controls.Canvas
    Friend WithEvents lblGraph As System.Windows.Controls.Label
    Friend WithEvents lblMinOver As System.Windows.Controls.Label
    Friend WithEvents lblMaxOver As System.Windows.Controls.Label

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent メソッドです。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")> _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/PrintMng;component/print/report/r003/r003row.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"), _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")> _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.rowCanvas = CType(target, System.Windows.Controls.Canvas)
            Exit Sub
        End If
        If (connectionId = 2) Then
            Me.lblNo = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 3) Then
            Me.lblSerialNo = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 4) Then
            Me.lblMachineName = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 5) Then
            Me.lblMeasUserId = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 6) Then
            Me.lblMeasDay = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 7) Then
            Me.lblMarkDivTmpErr2 = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 8) Then
            Me.lblSensorLotno = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 9) Then
            Me.lblSensorExpryDate = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 10) Then
            Me.lblReagentType = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 11) Then
            Me.lblUpperLimit = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 12) Then
            Me.lblMeasValue = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 13) Then
            Me.lblByoto = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 14) Then
            Me.lblMeasUserName = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 15) Then
            Me.lblContMark = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 16) Then
            Me.lblHlflg = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 17) Then
            Me.lblReagentLotno = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 18) Then
            Me.lblRegentExpryDate = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 19) Then
            Me.lblLowerLimit = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 20) Then
            Me.lblQcPass = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 21) Then
            Me.cnvGraph = CType(target, System.Windows.Controls.Canvas)
            Exit Sub
        End If
        If (connectionId = 22) Then
            Me.lblGraph = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 23) Then
            Me.lblMinOver = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        If (connectionId = 24) Then
            Me.lblMaxOver = CType(target, System.Windows.Controls.Label)
            Exit Sub
        End If
        Me._contentLoaded = True
    End Sub

End Class
