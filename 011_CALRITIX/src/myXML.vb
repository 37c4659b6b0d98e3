' Reads and edits an XML settings file found in the application base directory under the name
' given to the constructor. Lookups load the file into a DataSet, where each section element
' becomes a table and its add children are reached through the relation named section_add, matched
' on Key and read from Value. Adding or removing sections and keys goes through XmlDocument and
' saves straight back. Every call reloads the file, so each method sees the previous one's
' changes. A new setting takes SetSectionBySettingConfig, then SetKeyBySettingConfig, then
' SetValueBySettingConfig.
Imports System.Xml
Public Class myXML

    Private sConfigName As String

    Public Sub New(ByVal sConfigName As String)
        Me.sConfigName = sConfigName
    End Sub

    Public Overloads Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String

        Try

            ' 現在のアプリケーション起動パスを取得する
            Dim sExePath As String
            sExePath = AppDomain.CurrentDomain.BaseDirectory

            Dim myDs As DataSet = New DataSet
            myDs.ReadXml(sExePath & sConfigName, XmlReadMode.Auto)

            Dim dr As DataRow
            Dim _DrParent As DataRow

            ' Rows(0) and the child index (0) take the first section row and its first add. A
            ' missing section, a section with no add entries, or a key containing a single quote
            ' throws and ends in the Catch with an empty string.
            For Each dr In myDs.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                ' 設定項目の親Rowを取得
                _DrParent = dr.GetParentRow(section & "_add")
                ' 親Rowが存在するときのみ、取得した変数と該当の親Rowに設定されている変数を比較する
                If Not IsNothing(_DrParent) AndAlso section = _DrParent.Table.TableName Then
                    ' The parent check keeps only rows of this section, since add elements from
                    ' other sections can share the inferred table; the first match wins.
                    Return dr("Value")
                End If
            Next

        Catch ex As Exception
            ' 何もしない
            Return ""
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' ToUpper makes this case-insensitive, so true, True and TRUE give True; a missing key or any
    ''' other text gives False.
    ''' </summary>
    Public Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        If GetValueBySettingConfig(section, key).ToUpper = "TRUE" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same lookup as GetValueBySettingConfig, stops at the first match, and gives False
    ''' on any failure.
    ''' </summary>
    Public Overloads Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
        Dim flag As Boolean = False

        Try
            Dim myDs As DataSet = New DataSet
            myDs.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName, XmlReadMode.Auto)

            Dim dr As DataRow
            Dim _DrParent As DataRow

            For Each dr In myDs.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                ' 設定項目の親Rowを取得
                _DrParent = dr.GetParentRow(section & "_add")
                ' 親Rowが存在するときのみ、取得した変数と該当の親Rowに設定されている変数を比較する
                If Not IsNothing(_DrParent) AndAlso section = _DrParent.Table.TableName Then
                    flag = True
                    Exit For
                End If
            Next

            Return flag

        Catch ex As Exception
            ' 何もしない
            Return False
        End Try

    End Function

    Public Overloads Function IsExistSection(ByRef section As Object) As Boolean
        Dim flag As Boolean = False

        Try
            Dim myDs As DataSet = New DataSet
            myDs.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName, XmlReadMode.Auto)

            Dim o1 = myDs.Tables(section)
            If Not IsNothing(o1) Then
                flag = True
            End If

            Return flag

        Catch ex As Exception
            ' 何もしない
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Checks only that the file exists, not that it parses.
    ''' </summary>
    Public Function IsExistConfig() As Boolean
        Dim flag As Boolean = False

        Dim strXMLPath As String = System.AppDomain.CurrentDomain.BaseDirectory & sConfigName

        If System.IO.File.Exists(strXMLPath) Then
            flag = True
        End If

        Return flag

    End Function

    ''' <summary>
    ''' Collects every matching Value instead of the first; after an exception it returns what was
    ''' gathered so far, possibly nothing.
    ''' </summary>
    Public Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)

        Dim _list As New List(Of String)

        Try
            Dim myDs As DataSet = New DataSet
            myDs.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName, XmlReadMode.Auto)

            Dim dr As DataRow
            Dim _DrParent As DataRow

            For Each dr In myDs.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                ' 設定項目の親Rowを取得
                _DrParent = dr.GetParentRow(section & "_add")
                ' 親Rowが存在するときのみ、取得した変数と該当の親Rowに設定されている変数を比較する
                If Not IsNothing(_DrParent) AndAlso section = _DrParent.Table.TableName Then
                    _list.Add(dr("Value"))
                End If
            Next

        Catch ex As Exception
            ' 何もしない
            Return _list
        End Try

        Return _list

    End Function

    ''' <summary>
    ''' Has no Try, so a missing file, an unknown section (a Nothing node) or a non-element child
    ''' such as a comment raises to the caller.
    ''' </summary>
    Public Sub RemoveKeyBySettingConfig(ByVal section As String, ByVal key As String)

        Dim oXmlDoc As XmlDocument = New XmlDocument()

        ''XMLファイルを読込む
        oXmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

        ''ドキュメント ルートを取得する
        Dim oXmlRoot As XmlElement = oXmlDoc.DocumentElement

        Dim configNode As XmlNode
        Dim sectionNode As XmlNode
        Dim AddNode As XmlElement
        configNode = oXmlDoc.Item("configuration")
        sectionNode = configNode.Item(section)

        For i As Integer = 0 To sectionNode.ChildNodes.Count - 1
            AddNode = sectionNode.ChildNodes.Item(i)
            ' Matching is case-sensitive on the attribute named Key; leaving after the first
            ' removal also avoids indexes shifting after RemoveChild.
            If AddNode.GetAttribute("Key") = key Then

                sectionNode.RemoveChild(AddNode)
                Exit For
            End If
        Next

        oXmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

    End Sub

    ''' <summary>
    ''' Any failure, including an absent section, is shown in a message box rather than raised.
    ''' </summary>
    Public Sub RemoveSection(ByVal section As String)
        Try

            Dim oXmlDoc As XmlDocument = New XmlDocument()

            oXmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

            '' ドキュメント ルートを取得する
            Dim oXmlRoot As XmlElement = oXmlDoc.DocumentElement

            Dim configNode As XmlNode
            Dim sectionNode As XmlNode

            configNode = oXmlDoc.Item("configuration")
            sectionNode = configNode.Item(section)

            oXmlRoot.RemoveChild(sectionNode)

            oXmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

        Catch ex As Exception
            MessageBox.Show("Config section delete error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does not check for an existing section, so two calls create two sections with the same name.
    ''' </summary>
    Public Sub SetSectionBySettingConfig(ByVal section As String)

        ' XmlDocumentオブジェクトを生成する
        Dim oXmlDoc As XmlDocument = New XmlDocument()

        ''XMLファイルを読込む
        oXmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

        ''ドキュメント ルートを取得する
        Dim oXmlRoot As XmlElement = oXmlDoc.DocumentElement

        Dim SettingNode As XmlNode
        SettingNode = oXmlDoc.Item("configuration")

        Dim DiscoveryNode As XmlElement
        DiscoveryNode = oXmlDoc.CreateElement(section)

        SettingNode.AppendChild(DiscoveryNode)

        oXmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

    End Sub

    Public Sub SetKeyBySettingConfig(ByVal section As String, ByVal key As String)

        ' XmlDocumentオブジェクトを生成する
        Dim oXmlDoc As XmlDocument = New XmlDocument()

        ''XMLファイルを読込む
        oXmlDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

        ''ドキュメント ルートを取得する
        Dim oXmlRoot As XmlElement = oXmlDoc.DocumentElement

        Dim ConfigNode As XmlNode
        ' Item takes the first child with this name; with no such section, AppendChild throws.
        ConfigNode = oXmlDoc.Item("configuration").Item(section)


        Dim AddNode As XmlElement
        AddNode = oXmlDoc.CreateElement("add")
        AddNode.SetAttribute("Key", key)
        ' The key starts with an empty Value, and repeated calls add duplicate keys.
        AddNode.SetAttribute("Value", "")

        ConfigNode.AppendChild(AddNode)

        oXmlDoc.Save(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

    End Sub

    Public Function SetValueBySettingConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean

        Try

            Dim myDs As DataSet = New DataSet
            myDs.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName, XmlReadMode.Auto)

            Dim dr As DataRow
            Dim _DrParent As DataRow

            For Each dr In myDs.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                ' 設定項目の親Rowを取得
                _DrParent = dr.GetParentRow(section & "_add")
                ' 親Rowが存在するときのみ、取得した変数と該当の親Rowに設定されている変数を比較する
                If Not IsNothing(_DrParent) AndAlso section = _DrParent.Table.TableName Then
                    ' Every matching add row in the section is updated, not only the first.
                    dr("Value") = Value
                End If
            Next

            ' Rewrites the whole file even when no key matched; XML comments are not loaded by the
            ' DataSet, so they are not written back.
            myDs.WriteXml(System.AppDomain.CurrentDomain.BaseDirectory & sConfigName)

        Catch ex As Exception
            ' 何もしない
            Return False
        End Try

        ' True only means no exception occurred.
        Return True
    End Function
End Class
