' Provides one report row whose constructor loads the XAML layout, and hands its canvas to callers
' through getcanvas so the canvas can be placed in another container. Failures in every method are
' written to the action log rather than thrown. On failure, getcanvas returns Nothing.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class R012Row
#Region "Constant and Members"
    Private Const CLASS_NAME As String = "R012Row"

#End Region

#Region "Public Function"
    Public Sub SetPrm( _
        ByVal prmIdx As Integer, _
        ByVal prmData As PrintMng.Common.DataOrderRpt001Dao.Record _
    )
        Try

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Forms, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    Public Function getcanvas() As Canvas
        Try
            ' Clearing Content detaches what this control hosts, so when rowCanvas is that content
            ' it can be added to a new parent, since a WPF element may have only one logical
            ' parent.
            Me.Content = Nothing
            Return rowCanvas

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Forms, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Callers get Nothing on failure and must check for it before adding the result
            ' anywhere.
            Return Nothing
        End Try
    End Function

#End Region

#Region "P/G Header"
    Public Sub New( _
        ByVal prmPatientDao As PrintMng.Common.DataPatientDao _
    )
        Try
            InitializeComponent()
        Catch ex As Exception
            ' A failed InitializeComponent is only logged, so the object still exists but its
            ' named elements may be missing.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Forms, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

#End Region

End Class
