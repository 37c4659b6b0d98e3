' Expands the <%APP_PATH%> placeholder in the two configured image folder paths to the startup
' folder and creates each folder if it is absent. It then quits if another process with the same
' name is running, deletes files older than 30 days from the 4-bit folder, and runs the main form.
' Any exception is shown in a message box.
Imports System.IO

Public Class AppStart
	Private Const SOURCE_NAME As String = "AppStart.vb"

	Private Shared cMessage As String

    <STAThread()>
    Public Shared Sub Main(ByVal CmdArgs() As String)
        Try
			Dim strPath As String = My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath)
			If Not Directory.Exists(strPath) Then Directory.CreateDirectory(strPath)
            Dim strPath4 As String = My.Settings.IMG_PATH_4Bit.Replace("<%APP_PATH%>", Application.StartupPath)
            If Not Directory.Exists(strPath4) Then Directory.CreateDirectory(strPath4)
            If CheckProcess() = False Then
                Application.Exit()
                Exit Sub
            End If

			MyCommon.DeleteOldFile(strPath4, 30)

			Application.EnableVisualStyles()
			Application.SetCompatibleTextRenderingDefault(False)
            Application.Run(New FrmMain())

		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show(ex.ToString(), SOURCE_NAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
			Application.Exit()
		End Try
	End Sub

	Private Shared Function CheckProcess() As Boolean
		' UBound of the same-name process array is its count minus one, so 0 means only this
		' process exists; a second running copy gives 1 and returns False.
		Dim nCnt As Integer = UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName))
		If nCnt = 0 Then
			Return True
		Else
			Return False
		End If
    End Function

End Class
