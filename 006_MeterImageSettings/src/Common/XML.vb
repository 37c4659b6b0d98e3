' Reads and edits SMBG.config in the application's base directory, where each section element
' holds add children carrying Key and Value attributes. Lookups load the file into a DataSet with
' ReadXml, which turns each section into a table and its add children into rows reached through
' the relation named section_add. Structural edits load the file into an XmlDocument, change
' elements and save it. Every call reloads the file, so a change saved by one method is seen by
' the next. A section comes from SetSectionBySettingConfig and a key from SetKeyBySettingConfig;
' SetValueBySettingConfig changes only keys that already exist.
Imports System.Data
Imports System.Windows.Forms


Namespace Common
Public Class XML

    ''' <summary>
    ''' Returns the Value of the first add under section whose Key equals key. It returns an empty
    ''' string when the file, section or key is missing or any step throws.
    ''' </summary>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String
        Try
            Dim dirpath As String = AppDomain.CurrentDomain.BaseDirectory
            Dim sConfName As String = "SMBG.config"
            Dim dts As DataSet = New DataSet()
            dts.ReadXml(dirpath & sConfName, XmlReadMode.Auto)
            ' Select runs over the whole add table, which can hold rows from every section, so the
            ' parent lookup below drops rows that belong elsewhere. A quote in key breaks the
            ' filter expression, and that exception also yields the empty string.
            For Each configRow As DataRow In dts.Tables(section).Rows(0).GetChildRows(section + "_add")(0).Table.Select("Key='" & key & "'")
                Dim sectionRow = configRow.GetParentRow(section + "_add")
                If Not IsNothing(sectionRow) Then
                    If section = sectionRow.Table.TableName Then
                        Return configRow("Value")
                    End If
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Any casing of TRUE gives True; every other value, including a missing key, gives False.
    ''' </summary>
    Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        If GetValueBySettingConfig(section, key).ToUpper = "TRUE" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same lookup as GetValueBySettingConfig, but it only reports whether a matching row exists;
    ''' errors read as False.
    ''' </summary>
    Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim dts As DataSet = New DataSet()
            dts.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            For Each configRow As DataRow In dts.Tables(section).Rows(0).GetChildRows(section + "_add")(0).Table.Select("Key='" & key & "'")
                Dim sectionRow = configRow.GetParentRow(section + "_add")
                If Not IsNothing(sectionRow) Then
                    If section = sectionRow.Table.TableName Then
                        returnValue = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return returnValue
    End Function
    ''' <summary>
    ''' True when ReadXml produced a table named after section; a missing file or any other error
    ''' gives False.
    ''' </summary>
    Public Shared Function IsExistSection(ByRef section) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim dts As DataSet = New DataSet()
            dts.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            Dim val = dts.Tables(section)
            If Not IsNothing(val) Then
                returnValue = True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return returnValue
    End Function

    Public Shared Function IsExistConfig() As Boolean
        Dim returnValue As Boolean = False
        Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "SMBG.config"
        If IO.File.Exists(path) Then
            returnValue = True
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Collects the Value of every add whose Key matches, in file order, so duplicate keys return
    ''' several entries. On an error, the entries gathered so far are returned.
    ''' </summary>
    Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)
        Dim returnValue As List(Of String) = New List(Of String)
        Try
            Dim dts As DataSet = New DataSet()
            dts.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config", XmlReadMode.Auto)
            For Each configRow As DataRow In dts.Tables(section).Rows(0).GetChildRows(section + "_add")(0).Table.Select("key='" & key & "'")
                Dim sectionRow = configRow.GetParentRow(section + "_add")
                If Not IsNothing(sectionRow) Then
                    If section = sectionRow.Table.TableName Then
                        returnValue.Add(configRow("Value"))
                    End If
                End If
            Next
        Catch ex As Exception
            Return returnValue
        End Try
        Return returnValue
    End Function


    Public Shared Sub RemoveKeyBySettingConfig(ByVal section As String, ByVal key As String)

        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")

        '一番上の要素を取得
        Dim element As System.Xml.XmlElement = doc.DocumentElement
        ' No Try here: a missing file or section makes this method throw to the caller, unlike the
        ' read methods.
        Dim target = doc("configuration")(section)

        ' Children that are not elements, such as comments, are skipped. Only the first
        ' matching Key is removed, and the attribute name is case-sensitive.
        For i As Integer = 0 To target.ChildNodes.Count - 1
            Dim addnode As System.Xml.XmlElement = TryCast(target.ChildNodes(i), System.Xml.XmlElement)
            If addnode IsNot Nothing AndAlso addnode.GetAttribute("Key") = key Then
                target.RemoveChild(addnode)
                Exit For
            End If
        Next


        ' The file is saved even when no add matched, so its content stays the same.
        doc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
    End Sub
    ''' <summary>
    ''' Configファイルのセクションを削除します。
    ''' </summary>
    ''' <param name="section">プロパティセクション名</param>
    Public Shared Sub RemoveSection(ByVal section As String)
        Try
            Dim doc As New System.Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")

            '一番上の要素を取得
            Dim element As System.Xml.XmlElement = doc.DocumentElement

            ' RemoveChild is called on the root, so section must be a direct child of
            ' configuration; failures are shown in a message box and not rethrown.
            Dim target = doc("configuration")(section)
            element.RemoveChild(target)

            doc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
        Catch ex As Exception
            MessageBox.Show("Configセクション削除エラー：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends an empty section element with no check for an existing one, so calling it twice
    ''' leaves two elements of that name.
    ''' </summary>
    Public Shared Sub SetSectionBySettingConfig(ByVal section As String)
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")

        '一番上の要素を取得
        Dim element As System.Xml.XmlElement = doc.DocumentElement
        Dim target = doc("configuration")

        'セクション書き込み
        Dim addnode As System.Xml.XmlElement = doc.CreateElement(section)
        target.AppendChild(addnode)

        doc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")


    End Sub


    ''' <summary>
    ''' Adds an add element with Key and an empty Value at the end of the section, without checking
    ''' for a duplicate Key. The section must already exist, or target is Nothing and the call
    ''' throws.
    ''' </summary>
    Public Shared Sub SetKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")

        '一番上の要素を取得
        Dim element As System.Xml.XmlElement = doc.DocumentElement
        Dim target = doc("configuration")(section)

        Dim addnode As System.Xml.XmlElement = doc.CreateElement("add")

        addnode.SetAttribute("Key", key)
        addnode.SetAttribute("Value", "")
        target.AppendChild(addnode)

        doc.Save(AppDomain.CurrentDomain.BaseDirectory & "SMBG.config")
    End Sub
    ''' <summary>
    ''' Updates every matching row rather than only the first, then writes the whole DataSet back
    ''' over the file. It returns True even when no key matched, and False only when reading,
    ''' updating or writing throws.
    ''' </summary>
    Public Shared Function SetValueBySettingConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean
        Try
            Dim dirpath As String = AppDomain.CurrentDomain.BaseDirectory
            Dim sConfName As String = "SMBG.config"
            Dim dts As DataSet = New DataSet()
            dts.ReadXml(dirpath & sConfName, XmlReadMode.Auto)
            For Each configRow As DataRow In dts.Tables(section).Rows(0).GetChildRows(section + "_add")(0).Table.Select("key='" & key & "'")
                Dim sectionRow = configRow.GetParentRow(section + "_add")
                If Not IsNothing(sectionRow) Then
                    If section = sectionRow.Table.TableName Then
                        configRow("Value") = Value
                    End If
                End If
            Next
            dts.WriteXml(dirpath & sConfName)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


End Class
End Namespace
