' Prints the QC graph by handing the job to an external printing program. Releasing the mouse over
' the print label calls Printout. Printout inserts one request record through DataQcRpt002Dao:
' machine name, group sequence, ward and meter selection, and date range. It then starts
' PrintMng.exe with that group sequence, minimizes this form and hides its owner. When the process
' exits, p_Exited runs on the UI thread, deletes the chart image files under the QCChartImage
' folder and restores both windows.
Imports System.IO
Imports QC.Common


Partial Public Class FrmQCGraph
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtSerialNo As System.Windows.Forms.Label
    Friend WithEvents TxtByotoName As System.Windows.Forms.Label

#Region "CONSTANTS"

#End Region
    ' The separator of this system: the chart images are saved by GDI+ itself, which takes the
    ' path as given.
    Private Shared ReadOnly QCChartImage As String = "QCChartImage" & Path.DirectorySeparatorChar
    ''' <summary>
    ''' Set by Printout from the application base directory plus QCChartImage and searched by
    ''' SetQCChartImagefiles, so p_Exited depends on Printout having run first.
    ''' </summary>
    Private QCChartImageDir As String
#Region "private member"
    Private _byotoID As Integer

    Private _serialNo2 As String

    Private _startDate As String

    Private _endDate As String

    Private _byotoInfo As QCDB.ByotoInfo
    ''' <summary>
    ''' Window state saved just before Printout minimizes the form and put back by p_Exited.
    ''' </summary>
    Private MyFormWindowState As FormWindowState


#End Region

#Region "proprty"
    Private QCChartImageCount As Integer
    ''' <summary>
    ''' Holds full paths of the image files to delete; Printout replaces it with an empty list on
    ''' each print and SetQCChartImagefiles fills it.
    ''' </summary>
    Private QCChartImageFiles As System.Collections.ArrayList
#End Region
    Private Sub PicGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGraph.MouseDown
        _mouseX = e.X
        _mouseY = e.Y
    End Sub
#Region "Print"

    ''' <summary>
    ''' Selections captured at print time so the exit handler works from the values of the print
    ''' that ran; p_Exited reads QCChartByotoId.
    ''' </summary>
    Private QCChartByotoId As String
    Private QCChartSetMeter As String
    Private QCChartSerialNo As String
    Private Sub lblBtnPrint_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnPrint.MouseDown
        lblBtnPrint.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnPrint_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnPrint.MouseEnter
        lblBtnPrint.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnPrint_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnPrint.MouseLeave
        lblBtnPrint.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnPrint_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnPrint.MouseUp
        lblBtnPrint.Image = My.Resources.btnNormal
        ' MouseUp also fires when the button is released outside the label, so printing starts
        ' only if the cursor is still over it, letting a drag-off cancel.
        If lblBtnPrint.ClientRectangle.Contains(lblBtnPrint.PointToClient(System.Windows.Forms.Cursor.Position)) Then
            Printout()
        End If
    End Sub
    Private Sub Printout()
        Try
            Cursor = Cursors.WaitCursor
            QCChartImageDir = AppDomain.CurrentDomain.BaseDirectory & QCChartImage
            If Directory.Exists(QCChartImageDir) = False Then
                Directory.CreateDirectory(QCChartImageDir)
            End If
            Dim dao = New DataQcRpt002Dao()
            QCChartImageFiles = New ArrayList()
            Dim i = 0
            ' The same number becomes the record's GroupSeq and the printing program's argument,
            ' so both refer to one print request.
            Dim maxGroupSeqby As Integer = CInt(dao.GetMaxGroupSeqby())
            Dim PrintEXE As String = "PrintMng.exe"

            ' DataSeq is 0 because exactly one record is written per print.
            Dim record = New DataQcRpt002Dao.Record With {
                .TermId = Environment.MachineName,
                .GroupSeq = maxGroupSeqby,
                .DataSeq = i,
                .SetByotoId = GetSetByotoId(),
                .StartDate = _startDate,
                .EndDate = _endDate,
                .SetMeter = GetSetMeter(),
                .ByotoId = _byotoID,
                .SerialNo = _serialNo2}
            QCChartSetMeter = record.SetMeter
            QCChartByotoId = CStr(_byotoID)
            QCChartSerialNo = _serialNo2

            i = i + 1

            dao.Insert(record)

            dao.Disconnect()
            System.Threading.Thread.Sleep(2000)
            Cursor = Cursors.Default
            ' If the printing program is missing, the record has already been inserted, but
            ' nothing is launched and the windows are left unchanged.
            If Not File.Exists(AppDomain.CurrentDomain.BaseDirectory & PrintEXE) Then
                QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, AppDomain.CurrentDomain.BaseDirectory & PrintEXE & " does not exist.")
                MSGB.ShowWarningMSGBox(AppDomain.CurrentDomain.BaseDirectory & PrintEXE & " does not exist.", Nothing)
                Return
            End If
            MyFormWindowState = Me.WindowState
            ' The form is minimized and its owner hidden while printing; p_Exited reverses both.
            Me.WindowState = FormWindowState.Minimized
            Me.Owner.Visible = False
            Dim p As New Process()
            p.StartInfo.FileName = AppDomain.CurrentDomain.BaseDirectory & PrintEXE
            p.StartInfo.UseShellExecute = True
            ' For example, a maxGroupSeqby of 7 gives the arguments "P 7 R012".
            p.StartInfo.Arguments = "P " & maxGroupSeqby & " R012"

            ' SynchronizingObject raises Exited on this form's thread so p_Exited can change the
            ' windows; without EnableRaisingEvents the Exited event would never fire.
            p.SynchronizingObject = Me
            AddHandler p.Exited, AddressOf p_Exited
            p.EnableRaisingEvents = True


            p.Start()

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.FileIO, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, "Print error" & ex.Message)
            MSGB.ShowErrorMSGBox("Print error" & ex.Message, Nothing)
        Finally
            ' Restores the cursor on every path, including the early return when the printing
            ' program is missing.
            Cursor = Cursors.Default
        End Try

    End Sub
    Private Sub p_Exited(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dbUtil = New QCDB()
            Dim result As Integer
            Dim codeList As New ArrayList()
            result = dbUtil.GetSerialNoOnlyList(QCChartByotoId, codeList)
            ' A database error is only logged, and cleanup still goes on.
            If result = QCDB.DB_RET_ERR Then
                LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.FileIO, CLASS_NAME, EventLogEntryType.Error, QCDB.Message())
                QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, "Print error" & QCDB.Message())
            End If
            SetQCChartImagefiles()
            QCChartImageCount = QCChartImageFiles.Count
            If QCChartImageCount > 0 Then
                ' Deletes every collected file, so images left from earlier runs are removed as
                ' well.
                For i As Integer = 0 To QCChartImageCount - 1
                    System.IO.File.Delete(CStr(QCChartImageFiles(i)))
                Next
            End If
            Me.WindowState = MyFormWindowState
            Me.Owner.Visible = True

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.FileIO, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "p_Exited", ErrorLevel.ErrorLevel1, ex.Message)
        End Try
    End Sub


    Private Sub SetQCChartImagefiles()
        Try
            ' Collects files whose names contain an underscore, across all subfolders:
            ' "chart_1.png" matches, "chart.png" does not.
            Dim fileEntries() As String = Directory.GetFiles(QCChartImageDir, "*_*.*", SearchOption.AllDirectories)
            For Each Str As String In fileEntries
                QCChartImageFiles.Add(Str)
            Next
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.FileIO, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "Printout", ErrorLevel.ErrorLevel1, "Print error" & ex.Message)
            ' Rethrown so p_Exited's handler logs it; the deletion and window restore in p_Exited
            ' are then skipped.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Maps the ward label to a code: "All" gives "ALL", "Ward is not set" gives "UN", and any
    ''' other name is looked up by GetByotoID.
    ''' </summary>
    Private Function GetSetByotoId() As String
        Dim SelectedByoto As String = TxtByotoName.Text
        If SelectedByoto = "All" Then
            Return "ALL"
        ElseIf SelectedByoto = "Ward is not set" Then
            Return "UN"
        Else
            Return GetByotoID()
        End If
    End Function

    ''' <summary>
    ''' Texts longer than three characters whose first eight characters are "Show all" give "ALL";
    ''' for example, "Show all meters" gives "ALL", and any other text falls through to GetSerialNo.
    ''' </summary>
    Private Function GetSetMeter() As String
        If Len(TxtSerialNo.Text) > 3 Then
            Dim SelectedSerialNo As String = Microsoft.VisualBasic.Left(TxtSerialNo.Text, 8)
            If SelectedSerialNo = "Show all" Then
                Return "ALL"
            Else
                Return GetSerialNo()
            End If
        Else
            Return GetSerialNo()
        End If
    End Function
#End Region
    ''' <summary>
    ''' When the ward setting is on (UseKbn "1"), searches ByotoList for the entry whose name equals
    ''' the label and returns its ID; no match leaves the result empty. The setting off, or any
    ''' exception, yields BYOTO_ID_OFF.
    ''' </summary>
    Private Function GetByotoID() As String
        Try
            Dim retVal As String = ""
            Dim strByotoName As String = ""
            If _byotoInfo.UseKbn = "1" Then
                strByotoName = TxtByotoName.Text
                If (Not strByotoName.Equals("Ward is not set")) And (Not strByotoName.Equals("All")) Then
                    For i As Integer = 0 To _byotoInfo.ByotoList.Count - 1 Step 1
                        If (strByotoName.Equals(DirectCast(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoName)) Then
                            retVal = DirectCast(_byotoInfo.ByotoList(i), QCDB.ByotoListInfo).ByotoID
                            Exit For
                        End If
                    Next
                ElseIf (strByotoName.Equals("Ward is not set")) Then
                    retVal = QCConstants.BYOTO_ID_UNSET
                Else
                    retVal = QCConstants.BYOTO_ID_ALL
                End If
            Else
                retVal = QCConstants.BYOTO_ID_OFF
            End If
            Return retVal
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Logic, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetByotoID", ErrorLevel.ErrorLevel1, ex.Message)
            Return QCConstants.BYOTO_ID_OFF
        End Try

    End Function
    ''' <summary>
    ''' Returns the label text up to its first space, so "A1234 Meter" gives "A1234". Text without a
    ''' space makes Substring throw, which is caught and returns an empty string.
    ''' </summary>
    Private Function GetSerialNo() As String
        Try
            Dim strSerialNoDes As String = TxtSerialNo.Text
            Return strSerialNoDes.Substring(0, strSerialNoDes.IndexOf(" "))
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Logic, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetSerialNo", ErrorLevel.ErrorLevel1, ex.Message)
            Return ""
        End Try
    End Function
End Class
