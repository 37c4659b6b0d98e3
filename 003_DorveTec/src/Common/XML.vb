' Reads and edits SMBG.config, an XML file in the application's base directory in which sections
' under a configuration root hold add elements with Key and Value attributes. The readers and
' SetValueBySettingConfig load the whole file into a DataSet, whose inferred tables link each
' section to its add rows through a relation named section & "_add". The other writers edit it as
' an XmlDocument and save it back. Every call reopens the file, so nothing is cached between
' calls. To add a setting, create the section, then the key, then set its value, because the
' DataSet path needs at least one add row in the section.
Imports System.Xml
Imports System.IO

Namespace Common
Public Class XML

    ''' <summary>
    ''' Returns the Value of the first matching add row in the section. It returns an empty string
    ''' when the key is absent or reading fails, for example when the section does not exist
    ''' (Tables.Item gives Nothing) or has no add children (index 0 is out of range).
    ''' </summary>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String
        Try
            Dim strPath As String = System.AppDomain.CurrentDomain.BaseDirectory
            Dim ds As New DataSet
            ds.ReadXml(strPath & "SMBG.config", XmlReadMode.Auto)
            ' Select searches the whole table that holds the section's first add row, and that
            ' table can also hold add rows of other sections. Each hit is kept only if its parent
            ' through this section's relation exists and is in the section's table. Single quotes
            ' are doubled so the filter stays one literal, e.g. O'Neil becomes 'O''Neil'.
            For Each FoundRows As DataRow In ds.Tables.Item(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & Replace(key, "'", "''") & "'")
                Dim ParentRow As DataRow = FoundRows.GetParentRow(section & "_add")
                If IsNothing(ParentRow) = False Then
                    If section = ParentRow.Table.TableName Then
                        Return FoundRows("Value")
                    End If
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Matches TRUE in any letter case; any other value, a missing key or a failed read gives
    ''' False.
    ''' </summary>
    Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        Dim str As String = GetValueBySettingConfig(section, key)
        If (str.ToUpper = "TRUE") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same lookup as GetValueBySettingConfig but only reports whether a match exists, so
    ''' a key with an empty Value still counts. Any exception, including a missing or empty section,
    ''' yields False.
    ''' </summary>
    Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
        Dim result As Boolean = False

        Try
            Dim ds As New DataSet
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config", XmlReadMode.Auto)
            For Each FoundRows As DataRow In ds.Tables.Item(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & Replace(key, "'", "''") & "'")
                Dim ParentRow As DataRow = FoundRows.GetParentRow(section & "_add")
                If IsNothing(ParentRow) = False Then
                    If section = ParentRow.Table.TableName Then
                        result = True
                        Exit For
                    End If
                End If
            Next
            Return result
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Any name the DataSet inferred as a table counts as present, which is how section elements
    ''' appear after ReadXml; a failed read returns False.
    ''' </summary>
    Public Shared Function IsExistSection(ByRef section As Object) As Boolean
        Dim result As Boolean = False

        Try
            Dim ds As New DataSet
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config", XmlReadMode.Auto)
            Dim val As Object = ds.Tables.Item(section)
            If IsNothing(val) = False Then
                result = True
            End If
            Return result
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks only that the file exists, not that it parses.
    ''' </summary>
    Public Shared Function IsExistConfig() As Boolean
        Dim result As Boolean = False
        Dim strSettingconfig As String = System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config"
        If IO.File.Exists(strSettingconfig) = True Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Collects the Value of every matching row in order, so duplicate keys give several entries.
    ''' On failure it returns whatever was gathered before the exception.
    ''' </summary>
    Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)
        Dim result As List(Of String) = New List(Of String)
        Try
            Dim strSettingconfig As String = System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config"
            Dim ds As New DataSet
            ds.ReadXml(strSettingconfig, XmlReadMode.Auto)
            For Each FoundRows As DataRow In ds.Tables.Item(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & Replace(key, "'", "''") & "'")
                Dim ParentRow As DataRow = FoundRows.GetParentRow(section & "_add")
                If IsNothing(ParentRow) = False Then
                    If section = ParentRow.Table.TableName Then
                        result.Add(FoundRows("Value"))
                    End If
                End If
            Next
        Catch ex As Exception
            Return result
        End Try
        Return result
    End Function

    Public Shared Sub RemoveKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim xmlDoc As New XmlDocument
        ' Clearing the resolver keeps Load from fetching external DTDs or entities referenced by
        ' the file.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        ' Nothing here is caught, so a missing section leaves xmlNode as Nothing and the loop
        ' throws to the caller.
        Dim xmlNode As XmlNode = xmlDoc("configuration")(section)
        ' Child nodes may be comments or text, hence TryCast; the Key match is exact and
        ' case-sensitive.
        For index As Integer = 0 To xmlNode.ChildNodes.Count - 1 Step 1
            Dim xmlElementAdd As XmlElement = TryCast(xmlNode.ChildNodes(index), XmlElement)
            If xmlElementAdd IsNot Nothing AndAlso xmlElementAdd.GetAttribute("Key") = key Then
                xmlNode.RemoveChild(xmlElementAdd)
                ' Only the first match is removed; leaving the loop also avoids indexing a
                ' ChildNodes list that just shrank.
                Exit For
            End If
        Next
        ' The file is rewritten even when no key matched.
        xmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
    End Sub

    Public Shared Sub RemoveSection(ByVal section As String)
        ' A failure, such as a missing section, reaches the caller before Save, so the file stays
        ' unchanged.
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
            Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
            Dim xmlNode As XmlNode = xmlDoc("configuration")(section)
            xmlRoot.RemoveChild(xmlNode)
            xmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Sub SetSectionBySettingConfig(ByVal section As String)
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        Dim xmlNode As XmlNode = xmlDoc("configuration")
        Dim strSection As XmlElement = xmlDoc.CreateElement(section)
        ' Appends an empty element with no existence check, so calling twice with one name adds
        ' two sections.
        xmlNode.AppendChild(strSection)
        xmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
    End Sub

    Public Shared Sub SetKeyBySettingConfig(ByVal section As String, ByVal key As String)

        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        Dim xmlNode As XmlNode = xmlDoc("configuration")(section)
        Dim xmlElementAdd As XmlElement = xmlDoc.CreateElement("add")
        xmlElementAdd.SetAttribute("Key", key)
        xmlElementAdd.SetAttribute("Value", "")
        ' The key gets an empty Value and is appended even if the same Key exists;
        ' SetValueBySettingConfig fills it in later.
        xmlNode.AppendChild(xmlElementAdd)
        xmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
    End Sub

    ''' <summary>
    ''' Sets Value on every matching add row of the section and writes the whole DataSet back over
    ''' the file. Returns True even when no key matched, and False on any exception.
    ''' </summary>
    Public Shared Function SetValueBySettingConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean
        Try
            Dim ds As New DataSet
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config", XmlReadMode.Auto)
            For Each FoundRows As DataRow In ds.Tables.Item(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & Replace(key, "'", "''") & "'")
                Dim ParentRow As DataRow = FoundRows.GetParentRow(section & "_add")
                If IsNothing(ParentRow) = False Then
                    If section = ParentRow.Table.TableName Then
                        FoundRows("Value") = Value
                    End If
                End If
            Next
            ds.WriteXml(System.AppDomain.CurrentDomain.BaseDirectory + "SMBG.config")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
End Namespace
