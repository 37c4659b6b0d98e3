' Code-behind for the registration dialog: it takes the caller's model, saves through it when Save
' is clicked and closes with a true dialog result only on success, and puts the initial focus on
' the ID or name box.
Imports PatientRegist.Common.DataConfigDao
Imports System.Windows
Imports System.Windows.Controls
Imports PatientRegist.Common


Public Class PatientRegistView
    ''' <summary>
    ''' The constructor replaces this instance with the caller's model, so all calls go to the
    ''' caller's model.
    ''' </summary>
    Dim vm As New PatientRegistModel()

    Private Sub PatientRegistView_ContentRendered(sender As Object, e As EventArgs)
        SetFocus()
    End Sub

    ''' <summary>
    ''' VMをセット
    ''' </summary>
    ''' <param name="prmvm"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmvm As PatientRegistModel)

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        vm = prmvm
    End Sub

    ''' <summary>
    ''' 閉じるボタンクリック時処理
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント発生情報</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, _
                               e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        'ダイアログを閉じる(Noであること知らせている)
        Me.Close()

    End Sub

    ''' <summary>
    ''' 保存ボタンクリック時処理
    ''' </summary>
    ''' <param name="sender">イベント発生コントロール</param>
    ''' <param name="e">イベント発生情報</param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(sender As System.Object, _
                              e As System.Windows.RoutedEventArgs) Handles btnSave.Click
        ' On failure the dialog stays open; the model has already shown the message and set the
        ' focus.
        If vm.DataSave() = True Then
            Me.DialogResult = True
            Me.Close() 'データ登録成功の場合
        End If

    End Sub

    ''' <summary>
    ''' Focus is set both on Loaded and on ContentRendered.
    ''' </summary>
    Private Sub PatientRegistView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetFocus()
    End Sub
    Private Sub SetFocus()

        ' An empty ID box, or text equal to the placeholder for its own length or for the maximum
        ' length, focuses the ID box and selects its text; a real ID sends focus to the name box.
        If txtPatientId.Text <> String.Empty Then
            If txtPatientId.Text = POCTCommon.GetRepNoReadIdText(txtPatientId.Text.Length) _
            OrElse txtPatientId.Text = POCTCommon.GetRepNoReadIdText(POCTCommon.PATIENT_ID_MAX_LEN) Then
                txtPatientId.Focus()
                txtPatientId.SelectAll()
            Else

                TxtPatientName.Focus()
            End If
        Else
            txtPatientId.Focus()
            txtPatientId.SelectAll()
        End If
    End Sub
End Class
