''' <summary>
''' 設定画面: the CSV save folder of this terminal (tab 0) and the export options (tab 1). Save writes
''' them to the database and closes; Close leaves them as they were.
''' </summary>
Public Class SettingForm

    Private Sub SettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            TxtSavePath.Text = SQL.GetCsvSaveDirectory2()

            Dim master As DataRow = SQL.GetMasterRec()
            If Not IsNothing(master) Then
                ChkIdZeroPadding.Checked = (Common.Text.NullConvert(master("ID_ZERO_PADDING_FILENAME")) = "1")
            End If

        Catch ex As Exception
            MessageBox.Show("SettingForm_Load Error: " & ex.Message, "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub BtnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectFolder.Click

        Using objDialog As New FolderBrowserDialog
            objDialog.Description = "Select the output destination."
            If TxtSavePath.Text <> "" AndAlso System.IO.Directory.Exists(TxtSavePath.Text) Then
                objDialog.SelectedPath = TxtSavePath.Text
            End If

            If objDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TxtSavePath.Text = objDialog.SelectedPath
            End If
        End Using

    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click

        Dim strPath As String = Trim(TxtSavePath.Text)

        ' The file names are joined to the folder directly, so it is kept with a closing "\".
        If strPath <> "" AndAlso Not strPath.EndsWith("\") Then
            strPath &= "\"
        End If

        Try
            SQL.SetCsvSaveDirectory2(strPath)
            SQL.SetIdZeroPaddingFileName(Common.Text.BooleanToValue(ChkIdZeroPadding.Checked))

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("Setting Error: " & ex.Message, "MeasExport", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click

        Me.Close()

    End Sub

End Class
