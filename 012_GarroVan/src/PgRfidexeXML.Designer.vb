Imports System.IO
Imports System.Xml
Imports System.Configuration

Public Class PgRfidexeXML
    Const CONFIG_FILE_NAME = "PGRFID.config"
    Private Shared CONFIG_FULL_FILE_NAME As String = AppDomain.CurrentDomain.BaseDirectory & CONFIG_FILE_NAME

    ''' <summary>
    ''' GetValueBySettingConfig :  AppSettingsにより、iniファイルの読込を行う
    ''' IN:config ファイルｓSection名
    ''' IN:config Key名
    ''' OUT:Value (専用の情報はiniの値）
    ''' </summary>
    ''' <param name="section">config　ファイルsection　名</param>
    ''' <param name="key">section の Key　名</param>
    ''' <returns>keyの設定値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String


        Dim dsPgRfidexe As DataSet
        Try

            dsPgRfidexe = New DataSet
            dsPgRfidexe.ReadXml(CONFIG_FULL_FILE_NAME, XmlReadMode.Auto)

            Dim dr As DataRow

            For Each dr In dsPgRfidexe.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If Not IsNothing(parentRow) Then
                    If section = parentRow.Table.TableName Then
                        Return CStr(dr.Item("Value"))
                    End If
                End If
            Next

        Catch ex As Exception
            Return ""
        End Try
        Return ""

    End Function


    Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        If GetValueBySettingConfig(section, key).ToUpper() = "TRUE" Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' IsExistKey :  AppSettingsにより、設定ファイルのkeyの存在の確認
    ''' IN:config ファイルｓSection名
    ''' IN:config Key名
    ''' OUT:Logic (keyの存在するかない）
    ''' </summary>
    ''' <param name="section">config　ファイルsection　名</param>
    ''' <param name="key">section の Key　名</param>
    ''' <returns>Key存在True、存在しないFalse</returns>
    ''' <remarks></remarks>
    Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
        Dim boExist As Boolean = False
        Dim dsPgRfidexe As DataSet
        Try

            dsPgRfidexe = New DataSet
            dsPgRfidexe.ReadXml(CONFIG_FULL_FILE_NAME, XmlReadMode.Auto)

            Dim dr As DataRow
            For Each dr In dsPgRfidexe.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If Not IsNothing(parentRow) Then
                    If section = parentRow.Table.TableName Then
                        boExist = True
                        Exit For
                    End If
                End If
            Next
            Return boExist
        Catch ex As Exception
            Return False
        End Try

    End Function


    Public Shared Function IsExistSection(ByRef section As Object) As Boolean
        Dim boExist As Boolean = False
        Dim dsPgRfidexe As DataSet
        Dim retObj As Object
        Try

            dsPgRfidexe = New DataSet
            dsPgRfidexe.ReadXml(CONFIG_FULL_FILE_NAME, XmlReadMode.Auto)

            retObj = dsPgRfidexe.Tables(section)
            If Not IsNothing(retObj) Then
                boExist = True
            End If
            Return boExist
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Shared Function IsExistConfig() As Boolean
        Dim boExist As Boolean = False
        Dim retObj As String
        retObj = AppDomain.CurrentDomain.BaseDirectory & CONFIG_FILE_NAME
        If File.Exists(retObj) = True Then
            boExist = True
        End If
        Return boExist
    End Function

    Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)
        Dim rtnList As New List(Of String)
        Dim dsPgRfidexe As DataSet
        Try

            dsPgRfidexe = New DataSet
            dsPgRfidexe.ReadXml(CONFIG_FULL_FILE_NAME, XmlReadMode.Auto)

            Dim dr As DataRow

            For Each dr In dsPgRfidexe.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If Not IsNothing(parentRow) Then
                    If section = parentRow.Table.TableName Then
                        rtnList.Add(CStr(dr.Item("Value")))
                    End If
                End If
            Next

        Catch ex As Exception
            Return rtnList
        End Try
        Return rtnList

    End Function


    Public Shared Sub RemoveKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim xDoc As XmlDocument = New XmlDocument
        xDoc.Load(CONFIG_FULL_FILE_NAME)
        Dim docElement As XmlElement = xDoc.DocumentElement
        Dim xPNode As XmlNode = xDoc.Item("configuration").Item(section)
        For j As Integer = 0 To xPNode.ChildNodes.Count - 1
            Dim xElement As XmlElement = TryCast(xPNode.ChildNodes(j), XmlElement)
            If xElement IsNot Nothing AndAlso (xElement.GetAttribute("Key") = key) Then
                xPNode.RemoveChild(xElement)
                Exit For
            End If
        Next

        xDoc.Save(CONFIG_FULL_FILE_NAME)
    End Sub

    Public Shared Sub SetSectionBySettingConfig(ByVal section As String)

        Dim xDoc As XmlDocument = New XmlDocument
        xDoc.Load(CONFIG_FULL_FILE_NAME)
        Dim node As XmlElement = xDoc.DocumentElement
        Dim PNode As XmlNode = xDoc.Item("configuration")

        Dim sectionNode As XmlElement

        sectionNode = xDoc.CreateElement(section)

        PNode.AppendChild(sectionNode)
        xDoc.Save(CONFIG_FULL_FILE_NAME)
    End Sub

    Public Shared Sub SetKeyBySettingConfig(ByVal section As String, ByVal key As String)
        Dim xDoc As XmlDocument = New XmlDocument
        xDoc.Load(CONFIG_FULL_FILE_NAME)
        Dim node As XmlElement = xDoc.DocumentElement
        Dim PNode As XmlNode = xDoc.Item("configuration").Item(section)

        Dim keyNode As XmlElement

        keyNode = xDoc.CreateElement("add")

        keyNode.SetAttribute("Key", key)
        keyNode.SetAttribute("Value", "")
        PNode.AppendChild(keyNode)

        xDoc.Save(CONFIG_FULL_FILE_NAME)
    End Sub

    Public Shared Function SetValueBySettingConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean

        Dim dsPgRfidexe As DataSet
        Try

            dsPgRfidexe = New DataSet
            dsPgRfidexe.ReadXml(CONFIG_FULL_FILE_NAME, XmlReadMode.Auto)

            Dim dr As DataRow
            Dim boFound As Boolean = False
            For Each dr In dsPgRfidexe.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                Dim parentRow As DataRow = dr.GetParentRow(section & "_add")
                If Not IsNothing(parentRow) Then
                    If section = parentRow.Table.TableName Then
                        dr.Item("Value") = Value
                        boFound = True
                    End If
                End If
            Next
            If Not boFound Then
                Return False
            End If
            dsPgRfidexe.WriteXml(CONFIG_FULL_FILE_NAME)

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

End Class
