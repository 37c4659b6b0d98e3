' Reads and edits two XML settings files, SMBG.config and SVDBCheck.config, kept in the
' application's base directory as sections of add elements with Key and Value attributes under a
' configuration root. Lookups and value updates load the whole file into a DataSet. Its schema
' inference turns each section into a table and puts every add element, whatever its section, into
' one shared add table, linked to its section by a relation named section_add. Rows are filtered
' on Key and kept only when that relation leads back to the requested section. Adding or removing
' sections and keys goes through XmlDocument and saves at once. No state is kept between calls, so
' a section must exist before SetKeyBySettingConfig can add a key, and a key must exist before
' SetValueBySettingConfig can change it.
Imports System.Xml

Namespace Common
Public Class XML

    ''' <summary>
    ''' 取得 SMBG.config 搜尋值：傳入Section、Key 
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    ''' <returns>String</returns>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String

        Dim appPath As String = ""
        Dim ds As DataSet

        Try
            ' BaseDirectory ends with a path separator, so the file name is appended directly.
            appPath = AppDomain.CurrentDomain.BaseDirectory
            ds = New DataSet
            ' Auto mode infers the schema from the file itself.
            ds.ReadXml(appPath & "SMBG.config", XmlReadMode.Auto)
            ' Rows(0) is the first element of this section, and its first child row only serves to
            ' reach the shared add table. Select then searches every section's add rows. With DB
            ' and Log sections that both hold Key="Server", Select returns both rows. Asked for
            ' Log, the DB row has no parent through Log_add and is skipped, so "B" comes back from
            ' the Log row. A missing section or a section with no add children throws here and
            ' ends in the catch.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                ' Filters out matching keys that belong to other sections of the shared table.
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    ' Returns the first match in the section, so a duplicate key later in the same
                    ' section is never read.
                    Return CStr(dr("Value"))
                End If
            Next
        Catch ex As Exception
            ' Any failure, from a missing file to an absent section or key, yields the same empty
            ' string as not finding the key.
            Return ""
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' 取得 SMBG.config 搜尋值:Key:True,Value的值為Ture
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    ''' <returns>Boolean</returns>
    Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        ' An empty result from a missing key or unreadable file gives False. Only a value spelled
        ' true in any letter case gives True, so values like 1 or yes also give False.
        If GetValueBySettingConfig(section, key).ToUpper = "TRUE" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Check the key is Exist in SMBG.Config file
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    ''' <returns>Boolean</returns>
    Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
        Dim blExistKey As Boolean = False
        Dim ds As DataSet

        Try
            ds = New DataSet
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            ' Uses the same section-scoped lookup as GetValueBySettingConfig.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    blExistKey = True
                    Exit For
                End If
            Next
            Return blExistKey
        Catch ex As Exception
            ' A section with no add entries throws before the loop, so it reports False rather
            ' than failing.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Check the section is exist in SMBG.Config file
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <returns>Boolean</returns>
    Public Shared Function IsExistSection(ByRef section As Object) As Boolean
        ' The section is late-bound as an Object, and a name that is not a table makes the Item
        ' lookup return Nothing.
        Dim blExistSection As Boolean = False
        Dim ds As DataSet : Dim colDs
        Try
            ds = New DataSet
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)

            ' Under schema inference, an empty section element with no attributes and no children
            ' becomes a column, not a table. A section just made by SetSectionBySettingConfig can
            ' therefore report False until a key is added to it.
            colDs = ds.Tables.Item(section)

            If Not IsNothing(colDs) Then
                blExistSection = True
            End If
            Return blExistSection
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Check the SMBG.Config is Exist
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Shared Function IsExistConfig() As Boolean
        Dim blExistConfig As Boolean = False
        Dim strConfigDir As String = ""
        strConfigDir = AppDomain.CurrentDomain.BaseDirectory & "SMBG.config"
        ' Only checks that the file exists, not that it parses.
        If IO.File.Exists(strConfigDir) = True Then
            blExistConfig = True
        End If
        Return blExistConfig

    End Function

    ''' <summary>
    ''' 取得 SMBG.config 搜尋值：傳入Section、Key 
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    ''' <returns>List(Of String)</returns>
    Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)

        Dim listDBContainer As New List(Of String)
        Dim ds As DataSet

        Try
            ds = New DataSet
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            ' Same lookup as GetValueBySettingConfig, but every match in the section is collected,
            ' in row order.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    listDBContainer.Add(CStr(dr("Value")))
                End If
            Next
        Catch ex As Exception
            ' Returns whatever was gathered before the failure, so the list can be empty or
            ' partial.
            Return listDBContainer
        End Try

        Return listDBContainer

    End Function

    ''' <summary>
    ''' 刪除 SMBG.config Key
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    Public Shared Sub RemoveKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim xDoc As New XmlDocument
        Dim xNode As XmlNode

        ' This method has no exception handling, so a missing file or section propagates to the
        ' caller.
        xDoc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Dim xRoot As XmlElement = xDoc.DocumentElement
        ' Item returns the first child element with that name, and the chain gives Nothing when
        ' there is no configuration element.
        xNode = xDoc.Item("configuration").Item(section)

        ' The loop bound is computed once, so after RemoveChild the indices shift. Exit For stops
        ' at the first removal, so only one entry is deleted even if duplicates exist.
        For i As Integer = 0 To xNode.ChildNodes.Count - 1
            ' Children that are not elements, such as comments, are skipped.
            Dim x As XmlElement = TryCast(xNode.ChildNodes(i), XmlElement)
            ' GetAttribute returns an empty string when Key is absent, and the comparison here is
            ' exact and case-sensitive.
            If x IsNot Nothing AndAlso x.GetAttribute("Key") = key Then
                xNode.RemoveChild(x)
                Exit For
            End If
        Next
        ' Saves even when no entry matched.
        xDoc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
    End Sub

    ''' <summary>
    ''' 刪除 SMBG.config Section
    ''' </summary>
    ''' <param name="section">SMBG.confing section區塊</param>
    Public Shared Sub RemoveSection(ByVal section As String)
        Try
            Dim xDoc As New XmlDocument
            Dim xNode As XmlNode
            xDoc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
            Dim xRoot As XmlElement = xDoc.DocumentElement
            ' Works only when configuration is the document's root element, because the node is
            ' removed from DocumentElement.
            xNode = xDoc.Item("configuration").Item(section)
            xRoot.RemoveChild(xNode)
            xDoc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Catch ex As Exception
            ' Errors are shown to the user instead of reaching the caller, and the file is left
            ' unsaved.
            MessageBox.Show("Config section delete error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 新增 SMBG.config Section
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    Public Shared Sub SetSectionBySettingConfig(ByVal section As String)
        Dim xmlDoc As New XmlDocument
        Dim xElemSection As XmlNode

        xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        xElemSection = xmlDoc.Item("configuration")

        ' No check is made for an existing section of the same name. A duplicate would be
        ' appended, and later Item lookups would only see the first.
        Dim xElement As XmlElement = xmlDoc.CreateElement(section)
        xElemSection.AppendChild(xElement)
        xmlDoc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
    End Sub

    ''' <summary>
    ''' 新增傳入Section的Key:Value
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    Public Shared Sub SetKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim xmlDoc As New XmlDocument
        Dim xElemSection As XmlNode

        xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        ' A missing section leaves this Nothing, and AppendChild then throws to the caller.
        xElemSection = xmlDoc.Item("configuration").Item(section)

        ' Writes a new add element with an empty Value, and does not check whether the key already
        ' exists in the section.
        Dim xElement As XmlElement = xmlDoc.CreateElement("add")
        xElement.SetAttribute("Key", key)
        xElement.SetAttribute("Value", "")
        xElemSection.AppendChild(xElement)
        xmlDoc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
    End Sub

    ''' <summary>
    ''' 設置 SMBG.config Section/key
    ''' </summary>
    ''' <param name="section">SMBG.config section區塊</param>
    ''' <param name="key">SMBG.config Key區塊</param>
    ''' <param name="Value">新的Value值</param>
    ''' <returns>Boolean</returns>
    Public Shared Function SetValueBySettingConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean
        Dim ds As DataSet

        Try
            ds = New DataSet
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            ' Unlike the getters, every matching row in the section is updated, not just the
            ' first.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    dr("Value") = Value
                End If
            Next
            ' The file is regenerated from the DataSet, so only content kept by schema inference
            ' is written back. It is rewritten, and True is returned, even when no key matched.
            ds.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Catch ex As Exception
            ' False means the file could not be read, the section lookup failed, or the write
            ' failed.
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' 取得 SVDBCheck.config 搜尋值：傳入Section、Key 
    ''' </summary>
    ''' <param name="section">SVDBCheck.config section區塊</param>
    ''' <param name="key">SVDBCheck.config Key區塊</param>
    ''' <returns>String</returns>
    Public Shared Function GetValueBySVDBCheck(ByVal section As String, ByVal key As String) As String

        Dim appPath As String = ""
        Dim ds As DataSet

        Try
            appPath = AppDomain.CurrentDomain.BaseDirectory
            ds = New DataSet
            ds.ReadXml(appPath & "SVDBCheck.config", XmlReadMode.Auto)
            ' Same section-scoped lookup as GetValueBySettingConfig, applied to SVDBCheck.config.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    Return CStr(dr("Value"))
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' 設置 SVDBCheck.config Section/key
    ''' </summary>
    ''' <param name="section">SVDBCheck.config section區塊</param>
    ''' <param name="key">SVDBCheck.config Key區塊</param>
    ''' <param name="Value">新的Value值</param>
    ''' <returns>Boolean</returns>
    Public Shared Function SetValueBySettingConfigSVDBCheck(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean
        Dim ds As DataSet

        Try
            ds = New DataSet
            ds.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SVDBCheck.config", XmlReadMode.Auto)
            ' Updates every match in the section, then rewrites SVDBCheck.config from the DataSet
            ' as in SetValueBySettingConfig.
            For Each dr As DataRow In ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If (Not IsNothing(parentRow)) AndAlso section = parentRow.Table.TableName Then
                    dr("Value") = Value
                End If
            Next
            ds.WriteXml(AppDomain.CurrentDomain.BaseDirectory & "SVDBCheck.config")
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Check the SVDBCheck.Config is Exist
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Shared Function IsExistSVDBCheck() As Boolean
        Dim blExistConfig As Boolean = False
        Dim strConfigDir As String = ""
        strConfigDir = AppDomain.CurrentDomain.BaseDirectory & "SVDBCheck.config"
        ' Like IsExistConfig, only checks that the file exists.
        If IO.File.Exists(strConfigDir) = True Then
            blExistConfig = True
        End If
        Return blExistConfig

    End Function

End Class

End Namespace
