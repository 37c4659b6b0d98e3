''' <summary>
''' A modal patient-search dialog that takes a ward, patient ID, kana name and room, and runs the
''' search against one of two patient sources through the MyPUSetting object passed in by the
''' caller. The constructor stores the caller's context and asks MyPUSetting whether the EHR-linked
''' option is available. Load uses that answer, with the ward-use flag, to enable or disable the
''' source and scope radio buttons, then resets the inputs. btnSearch_Click hands the criteria, the
''' ward ID and the caller's patient ArrayList to the chosen search method, and the result code
''' decides whether the dialog reports an error, warns, or closes with OK.
''' </summary>
Public Class FormSubSearchPatient
    Private Const CLASS_NAME As String = "FormSubSearchPatient"

    ''' <summary>
    ''' Ward-use flag from the caller; only the value "1" enables the belonging-patient option in
    ''' Load.
    ''' </summary>
    Private ByotoUseKbn As String
    Private clsPUSetting As MyPUSetting
    ''' <summary>
    ''' Refers to the same ArrayList object the caller passed in, and is handed to both search
    ''' methods, so the caller can see the list after the dialog closes.
    ''' </summary>
    Private aryPatientList As ArrayList

    Private ByotoInfo_ByotoID As String

    ''' <summary>
    ''' Starts False and is passed to CheckKarteOption; whatever value it holds afterwards is the
    ''' only thing deciding whether rdoKarteDb can be chosen.
    ''' </summary>
    Private checkF As Boolean
#Region "初期処理"
    '----メイン処理----
    Public Sub New(ByVal prmByotoUseKbn As String, ByVal prmclsPUSetting As MyPUSetting, ByVal prmByotoInfo_ByotoID As String, ByRef refaryPatientList As ArrayList)
        InitializeComponent()

        ByotoUseKbn = prmByotoUseKbn
        clsPUSetting = prmclsPUSetting
        ByotoInfo_ByotoID = prmByotoInfo_ByotoID
        aryPatientList = refaryPatientList

        checkF = False

        Dim result As Integer

        result = clsPUSetting.CheckKarteOption(checkF)
        ' A return of -1 only shows the settings error; the form is still built, and checkF keeps
        ' the value it had after the call.
        If result = -1 Then
            MsgBox("Error occurred when obtaining EHR-linked settings information." & ControlChars.CrLf & clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
            Exit Sub
        End If
    End Sub

    Private Sub FormSubSearchPatient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' With any other flag value the belonging option is unchecked before it is disabled,
            ' so it cannot stay selected while greyed out.
            If ByotoUseKbn = "1" Then
                rdoBelongingPatient.Enabled = True
            Else
                rdoBelongingPatient.Checked = False
                rdoBelongingPatient.Enabled = False
            End If

            rdoKarteDb.Enabled = checkF

            'コントロールの初期化
            ClearItem()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "FormSubSearchPatient_Load", 1, "FormSubSearchPatient_Load Error. " & ex.Message)
        End Try
    End Sub
#End Region

#Region "ボタン,アイテムイベント"
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            ClearItem()
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnClear_Click", 1, "btnClear_Click Error. " & ex.Message)
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' All four criteria are trimmed, so input made only of spaces is sent to the search as
            ' an empty string.
            Dim strByoto As String = Trim(txtByoto.Text)
            Dim strPatientID As String = Trim(txtPatientId.Text)
            Dim strPatientKana As String = Trim(txtPatientKana.Text)
            Dim strRoom As String = Trim(txtRoom.Text)
            Dim boolSVDb As Boolean
            Dim boolBelong As Boolean
            Dim jcnt As Integer

            boolSVDb = rdoSVDb.Checked
            ' The scope flag is whether rdoAllPatient is checked, and it is passed through
            ' unchanged as the search's boolean argument.
            boolBelong = rdoAllPatient.Checked

            ' Any choice other than rdoSVDb, which here means rdoKarteDb, runs the EHR-linked
            ' search; both branches get the same arguments.
            If boolSVDb = False Then 'Karte系DB使用
                jcnt = clsPUSetting.GetKartePatientListbySearch(strByoto, strPatientID, strPatientKana, strRoom, boolBelong, ByotoInfo_ByotoID, aryPatientList)
            Else 'SVDB使用
                jcnt = clsPUSetting.GetSVPatientListbySearch(strByoto, strPatientID, strPatientKana, strRoom, boolBelong, ByotoInfo_ByotoID, aryPatientList)
            End If

            ' The result code drives the outcome: -1 shows the message from MyPUSetting and moves
            ' focus to the patient ID, 2 shows that message as a warning, and 0 closes with OK;
            ' any other value leaves the dialog open with nothing shown.
            If jcnt = -1 Then 'エラー
                MsgBox("Error occurred when obtaining patient information." & ControlChars.CrLf & clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                txtPatientId.Focus()

                Exit Sub
            ElseIf jcnt = 2 Then '複数存在の場合
                MsgBox(clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "Error")
                Exit Sub
            ElseIf jcnt = 0 Then '抽出0件の場合
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnSearch_Click", 1, "btnSearch_Click Error. " & ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnClose_Click", 1, "btnClose_Click Error. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The nine mouse handlers switch each button's image between three resources: pressed on mouse
    ''' down, hover while moving over it, and normal on mouse up or leave.
    ''' </summary>
    Private Sub btnClear_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseDown
        btnClear.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClear_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.MouseLeave
        btnClear.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClear_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseMove
        btnClear.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClear_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseUp
        btnClear.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnSearch_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseDown
        btnSearch.Image = My.Resources.btnPress
    End Sub

    Private Sub btnSearch_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.MouseLeave
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnSearch_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseMove
        btnSearch.Image = My.Resources.btnOn
    End Sub

    Private Sub btnSearch_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseUp
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

#End Region

#Region "Function "
    '----コントロールの初期化処理
    Private Sub ClearItem()
        'アイテムの初期化
        txtByoto.Text = String.Empty
        txtPatientId.Text = String.Empty
        txtPatientKana.Text = String.Empty
        txtRoom.Text = String.Empty

        ' Restores the default search: the server DB source and the all-patients scope, which is
        ' also the state Load starts from.
        rdoSVDb.Checked = True
        rdoAllPatient.Checked = True

    End Sub

#End Region
End Class
