''' <summary>
''' Lets the user search for users by ID and kana text against one of two sources, chosen with the
''' rdoSVDb and rdoKarteDb radio buttons. The constructor stores the setting object and the caller's
''' list, and asks the setting object whether the EHR-linked option is on. Load uses that flag to
''' enable or disable rdoKarteDb and then resets the inputs. Search passes the trimmed inputs and
''' the same list to one of two lookup methods, and closes with DialogResult.OK only when the lookup
''' returns 0. Each button swaps its image on mouse events to show normal, hover and pressed states.
''' </summary>
Public Class FormSubSearchUser

#Region "Const"
    ''' <summary>
    ''' Class Name
    ''' </summary>
    ''' <remarks></remarks>
    Const CLASS_NAME As String = "FormSubSearchUser"
#End Region

#Region "Private Field"
    ''' <summary>
    ''' Setting object supplied by the caller; every lookup and error message goes through it, so it
    ''' must be non-null before Load or Search runs.
    ''' </summary>
    Private clsPUSetting As MyPUSetting
    ''' <summary>
    ''' Same ArrayList object the caller passed, handed unchanged to whichever lookup method Search
    ''' picks, so the caller can read any changes made to that object through its own reference.
    ''' </summary>
    Private aryUserList As ArrayList
    ''' <summary>
    ''' Result of CheckKarteOption, read by Load to decide whether rdoKarteDb can be picked.
    ''' </summary>
    Private checkF As Boolean
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="prmclsPUSetting">Setting class</param>
    ''' <param name="refaryUserList">User list</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmclsPUSetting As MyPUSetting, ByRef refaryUserList As ArrayList)
        Me.InitializeComponent()

        clsPUSetting = prmclsPUSetting
        aryUserList = refaryUserList

        ''Obtaining EHR-linked settings
        checkF = False
        ' checkF is preset to False just above, so if this call leaves it untouched, the EHR radio
        ' button stays disabled.
        Dim intRet As Integer = clsPUSetting.CheckKarteOption(checkF)

        If intRet = -1 Then
            MsgBox("Error occurred when obtaining EHR-linked settings information." & vbCrLf & _
                   clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
            ' Return only skips the rest of the constructor, which is already at its end; the form
            ' is still built and can be shown, with checkF as the call left it.
            Return
        End If

    End Sub

#End Region

#Region " Form Event "

    ''' <summary>
    ''' FormSubSearchUser Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormSubSearchUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Check EHR-linked data
            Me.rdoKarteDb.Enabled = checkF

            ' ClearItem runs after the Enabled assignment and selects rdoSVDb, so the form opens
            ' with the SV source chosen even when rdoKarteDb is enabled.
            Call ClearItem()
        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "FormSubSearchUser_Load", 1, "FormSubSearchUser_Load Error. " & ex.Message)
        End Try
    End Sub

#End Region

#Region " Button "

    ''' <summary>
    ''' Click button Clear
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            Call ClearItem()
        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "btnClear_Click", 1, "btnClear_Click Error. " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Click button Search
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Dim strUserId As String = Trim(txtUserId.Text)
            Dim strUserKana As String = Trim(txtUserKana.Text)
            Dim blnSVDb As Boolean = Me.rdoSVDb.Checked
            Dim intRet As Integer

            ' Any state other than rdoSVDb checked goes to the EHR lookup; the inputs are already
            ' trimmed, so an ID typed as "  A12 " is sent as "A12".
            If blnSVDb = False Then
                intRet = clsPUSetting.GetKarteUserListbySearch(strUserId, strUserKana, aryUserList)
            Else
                intRet = clsPUSetting.GetSVUserListbySearch(strUserId, strUserKana, aryUserList)
            End If

            ' Return codes: -1 shows the setting object's message as an error; 2 shows it and puts
            ' focus back on the ID box; 0 closes the form; any other value leaves the form open
            ' with no message.
            If intRet = -1 Then
                MsgBox("Error occurred when obtaining user information. " & vbCrLf & _
                       clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Error")
                Return
            End If
            If intRet = 2 Then
                MsgBox(clsPUSetting.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal _
                            Or MsgBoxStyle.Question, "Error")
                txtUserId.Focus()
                Return
            End If

            ' Only this branch sets DialogResult to OK, so a caller checking for OK knows that a
            ' lookup returned 0.
            If intRet = 0 Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Call Me.Close()
            End If

        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "btnSearch_Click", 1, "btnSearch_Click Error. " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Click button Close
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' The form closes without setting DialogResult; when it is shown with ShowDialog,
            ' WinForms then reports Cancel.
            Me.Close()
        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "btnClose_Click", 1, "btnClose_Click Error. " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The pressed image is shown on MouseDown, the hover image on MouseMove, and the normal image
    ''' on MouseUp and MouseLeave; because MouseMove also fires while the button is held, moving the
    ''' pointer during a press switches to the hover image.
    ''' </summary>
    Private Sub btnClear_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseDown
        btnClear.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClear_MouseLeave(sender As Object, e As System.EventArgs) Handles btnClear.MouseLeave
        btnClear.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClear_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseMove
        btnClear.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClear_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClear.MouseUp
        btnClear.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Same three-image pattern as btnClear.
    ''' </summary>
    Private Sub btnSearch_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseDown
        btnSearch.Image = My.Resources.btnPress
    End Sub

    Private Sub btnSearch_MouseLeave(sender As Object, e As System.EventArgs) Handles btnSearch.MouseLeave
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnSearch_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseMove
        btnSearch.Image = My.Resources.btnOn
    End Sub

    Private Sub btnSearch_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnSearch.MouseUp
        btnSearch.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' Same three-image pattern as btnClear.
    ''' </summary>
    Private Sub btnClose_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub

    Private Sub btnClose_MouseLeave(sender As Object, e As System.EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub

    Private Sub btnClose_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub

    Private Sub btnClose_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

#End Region

#Region " Private Method "

    ''' <summary>
    ''' Clear item
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearItem()

        ' Called from both Load and the Clear button, so both paths leave the form in the same
        ' starting state.
        Me.txtUserId.Text = String.Empty
        Me.txtUserKana.Text = String.Empty

        ' This selects the SV source, which stays selectable even when rdoKarteDb is disabled
        ' because checkF is False.
        Me.rdoSVDb.Checked = True
    End Sub


#End Region


End Class
