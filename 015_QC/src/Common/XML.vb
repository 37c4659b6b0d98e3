' Looks up one setting in the config file at a relative path. The whole file is read into a
' DataSet, the rows under the section's add elements are filtered by Key, and the Value of the
' first match whose parent row is in the section table is returned. A missing file or section is
' logged and gives an empty string, and a missing key gives an empty string.
Imports System.Xml
Imports LogLib.LogWriter

Namespace Common
Public Class XML

	Private Const CLASS_NAME As String = "XML"

    Public Shared Function GetValueBySettingConfig(section As String, key As String) As String

        Dim ds As DataSet
        Try

            Dim dr As DataRow
            Dim drParent As DataRow
            ds = New DataSet
            Dim settings As New XmlReaderSettings()
            ' No DTD is processed and no external resource is resolved while reading.
            settings.DtdProcessing = DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            Using reader As XmlReader = XmlReader.Create("SMBG.config", settings)
                ds.ReadXml(reader, XmlReadMode.Auto)
            End Using
            Dim drs As DataRow() = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
            Dim i As Integer
            For i = 0 To drs.Length - 1
                dr = drs(i)
                drParent = dr.GetParentRow(section & "_add")
                If IsNothing(drParent) = False Then
                    If section = drParent.Table.TableName Then
                        Return dr.Item("Value")
                    End If
                End If
            Next

        Catch ex As Exception
            WriteActionLog(CType(4, OccuerdPointID), CLASS_NAME, EventLogEntryType.Error, ex.Message)
			OutputLog(CLASS_NAME, "GetValueBySettingConfig", OutputLogCategory.Exception, ex.Message)
			Return ""
		End Try

		Return ""
	End Function

End Class
End Namespace
