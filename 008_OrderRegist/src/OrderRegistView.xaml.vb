''' <summary>
''' Code-behind for the order registration window: it keeps the view model passed to its
''' constructor, forwards the save, search and patient registration buttons to it, and on load and
''' render sets the initial focus and date input control from RegistModeIns.
''' </summary>
Public Class OrderRegistView

    Private vm As OrderRegistViewModel

#Region "コンストラクタ"

    Public Sub New(ByVal prmvm As OrderRegistViewModel)
        InitializeComponent()
        vm = prmvm
    End Sub


#End Region

    Private Sub OrderRegistView_ContentRendered(sender As Object, e As EventArgs)
        SetFocus()
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSave.Click
        ' The window closes with DialogResult True only when IsDataSave is True; otherwise it
        ' stays open for correction.
        If vm.IsDataSave Then
            DialogResult = True
            Me.Close()
        End If
    End Sub

    Private Sub btnPatientSearch_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPatientSearch.Click
        vm.SearchPatientUser()
    End Sub

    Private Sub btnPatientRegist_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPatientRegist.Click
        vm.DataRegistPatientUser()
    End Sub

    Private Sub OrderRegistView_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        SetFocus()
    End Sub

#Region "画面表示時のフォーカスコントロール"

    ''' <summary>
    ''' Chooses the focused field and which of the two date controls is visible by mode; a mode
    ''' matching no Case leaves focus and visibility unchanged. Both Loaded and ContentRendered call
    ''' this.
    ''' </summary>
    Private Sub SetFocus()
        Select Case vm.RegistModeIns
            Case vm.EditDiv.InsertNew
                Me.txtOrderId.Focus()
                txtOrderDate.Visibility = Windows.Visibility.Collapsed
                dtOrderDate.Visibility = Windows.Visibility.Visible

            Case vm.EditDiv.RegistNext
                Me.txtPatientID.Focus()
                txtOrderDate.Visibility = Windows.Visibility.Visible
                dtOrderDate.Visibility = Windows.Visibility.Collapsed
            Case vm.EditDiv.RegistPatient
                Me.txtPatientID.Focus()
                txtOrderDate.Visibility = Windows.Visibility.Collapsed
                dtOrderDate.Visibility = Windows.Visibility.Visible

        End Select

    End Sub

#End Region

End Class
