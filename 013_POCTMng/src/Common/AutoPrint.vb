' Records an automatic print request for this workstation as a new row holding the patient ID,
' registration time, start and end dates, with the machine name as terminal ID. Failures go to the
' action log and the application's error message handler instead of being thrown to the caller.
Namespace Common

''' <summary>
''' 自動Print用
''' </summary>
''' <remarks></remarks>
Public Class AutoPrint

    Private Const CLASS_NAME As String = "AutoPrint"

    Private Shared Messager As New KeyMessage

    Public Shared Sub EntryAutoPrint(prmPatientId As String, prmRegistDate As String, prmStartDate As String, prmEndDate As String)

        Try
            Using autoPrint As New DataDataAutoPrintDao     '' 自動印刷処理
                autoPrint.LoadDataByTermId(System.Environment.MachineName)
                Dim record As New DataDataAutoPrintDao.Record
                ' The same machine name serves for the load above and as the new record's terminal
                ' ID.
                record.TermId = System.Environment.MachineName
                record.RegistDatetime = prmRegistDate
                record.PatientId = prmPatientId
                record.StartDate = prmStartDate
                record.EndDate = prmEndDate
                autoPrint.Insert(record)

            End Using
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.APPLICATION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg("AutoPrint." & System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:", ex, False)
        End Try

    End Sub
End Class
End Namespace
