' Reads settings from SMBG.config in the application's base directory by loading the XML into a
' DataSet and looking up a Key under a named section. Both methods catch any exception, write it
' to the action log through LogWriter, and return an empty string or False instead of throwing.
Imports LogLib
Imports System.IO

Namespace Common
''' <summary>
''' XML Read Write
''' </summary>
''' <remarks></remarks>
Public Class XML
    '***************************************************************************
    '* 定数 *
    '***************************************************************************
    Private Const CLASS_NAME As String = "XML"
    Public Const SMBG_CONFIG As String = "SMBG.config"

    ''' <summary>
    ''' get value under configuration by section and key
    ''' </summary>
    ''' <param name="section"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String
        Dim result As String
        Try
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
            Dim ds As New DataSet

            ds.ReadXml(appPath & SMBG_CONFIG, XmlReadMode.Auto)

            ' Reaches the section's add table through the first child row of the section's first
            ' row, then filters it by Key; a missing section or a section with no add entries
            ' throws and ends in the empty result.
            Dim drs As DataRow() = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
            For Each dr As DataRow In drs
                Dim drPrent As DataRow = dr.GetParentRow(section & "_add")
                ' Keeps only an entry whose parent row lies in the table named after the section;
                ' the first such entry's Value is returned.
                If Not IsNothing(drPrent) AndAlso section = drPrent.Table.TableName Then
                    result = CStr(dr("Value"))
                    Return result
                End If
            Next
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Sys, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return ""
        End Try
        ' Reached when no entry with this key belongs to the section.
        Return ""
    End Function

    ''' <summary>
    ''' is exist config
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsExistConfig() As Boolean
        Try
            Dim result As Boolean = False
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG
            If File.Exists(appPath) Then
                result = True
            End If

            Return result
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Sys, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return False
        End Try
    End Function
End Class
End Namespace
