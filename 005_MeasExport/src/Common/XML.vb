' Reads and updates two XML settings files in the application's base directory: SMBG.config, which
' is only read, and MeasExport.config, which this class can also create, extend and rewrite. Every
' lookup loads the whole file into a new DataSet and takes the table named after the section. It
' then follows the inferred relation section_add to the shared add table, filters that table by
' Key, and keeps only rows whose parent is in that section. Nothing is cached, so each call sees
' the file as it is on disk at that moment.
Imports System.IO
Imports System.Xml

Namespace Common
Public Class XML
    ''' <summary>
    ''' Read by the SettingConfig getters, IsExistKey, IsExistSection and IsExistConfig; nothing
    ''' here writes to it.
    ''' </summary>
    Private Const SMBG_CONFIG As String = "SMBG.config"
    Public Const MY_CONFIG As String = "MeasExport.config"

#Region "SettingConfig読込処理"

    ''' <summary>
    ''' Returns the Value of the first add element with this Key in this section, or an empty string
    ''' when nothing matches or any step fails, so the caller cannot tell a missing key from a
    ''' broken file.
    ''' </summary>
    Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String

        Dim dsTarget As DataSet
        Dim strPath As String

        Try

            strPath = System.AppDomain.CurrentDomain.BaseDirectory

            dsTarget = New DataSet()
            ' XmlReadMode.Auto infers tables from the element structure: each section element
            ' becomes a table, and all add elements, whatever section they sit in, share one add
            ' table that is linked back by a relation named section_add.
            dsTarget.ReadXml(strPath & SMBG_CONFIG, XmlReadMode.Auto)

            ' The key is pasted into a DataTable filter expression; a key containing a single
            ' quote makes the expression invalid, which ends in the Catch and yields an empty
            ' string.
            Dim filterWord As String = "Key='" & key & "'"

            ' Rows(0) and the first child row serve only to reach the shared add table; if the
            ' section is missing or has no add element, the indexing throws. Select then returns
            ' matching rows from every section.
            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)
            For Each drTarget As DataRow In rs

                Dim drParent As DataRow
                ' Example: if sections csv and db both hold Key='x', the db row has no parent
                ' through csv_add, so GetParentRow returns Nothing and only the csv row is
                ' accepted.
                drParent = drTarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then

                    If section = drParent.Table.TableName Then
                        Return drTarget("Value")
                    End If

                End If

            Next

        Catch ex As Exception
            Log.Output_LocalLogMsg("GetValueBySettingConfig ex.Message:" & ex.Message)
            If ex.InnerException IsNot Nothing Then
                Log.Output_LocalLogMsg("GetValueBySettingConfig ex.InnerException.Message:" & ex.InnerException.Message)
            End If
            Return ""
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Compares without regard to case, so True, TRUE and true all give True; any other text,
    ''' including the empty string returned for a missing key or a failed read, gives False.
    ''' </summary>
    Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
        If GetValueBySettingConfig(section, key).ToUpper = "TRUE" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same section-filtered lookup but only reports whether a match exists; errors are
    ''' logged and become False.
    ''' </summary>
    Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean

        Dim blRtn As Boolean = False
        Dim dsTarget As DataSet

        Try

            dsTarget = New DataSet()

            '読み込み
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG, XmlReadMode.Auto)

            Dim filterWord As String = "Key='" & key & "'"

            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)
            Dim drtarget As DataRow

            For Each drtarget In rs

                Dim drParent As DataRow
                drParent = drtarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then
                    If section = drParent.Table.TableName Then
                        blRtn = True
                        Exit For
                    End If
                End If

            Next

            Return blRtn

        Catch ex As Exception
            Log.Output_LocalLogMsg("IsExistKey ex.Message:" & ex.Message)
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Only checks whether the inferred DataSet has a table by this name, and the indexer returns
    ''' Nothing for unknown names. Any inferred table counts, so IsExistSection("add") is True
    ''' whenever some section holds an add element. Read failures give False without logging.
    ''' </summary>
    Public Shared Function IsExistSection(ByRef section) As Boolean

        Dim blRtn As Boolean = False
        Dim dsTarget As DataSet

        Try

            dsTarget = New DataSet()

            '読み込み
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG, XmlReadMode.Auto)

            Dim wk = dsTarget.Tables.Item(section)

            If Not IsNothing(wk) Then
                blRtn = True
            End If
            Return blRtn

        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Shared Function IsExistConfig() As Boolean

        Dim blRtn As Boolean = False
        Dim Path As String

        Path = AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG

        If File.Exists(Path) Then
            blRtn = True
        End If

        Return blRtn

    End Function

    ''' <summary>
    ''' Collects the Value of every matching row in the section, so a duplicated key yields several
    ''' entries. On failure it returns the list gathered so far, which is empty if reading or the
    ''' lookup failed.
    ''' </summary>
    Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)

        Dim lstRtn As New List(Of String)
        Dim dsTarget As DataSet

        Try

            dsTarget = New DataSet()

            '読み込み
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG, XmlReadMode.Auto)

            Dim filterWord As String = "key='" & key & "'"
            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)

            Dim drtarget As DataRow
            For Each drtarget In rs

                Dim drParent As DataRow
                drParent = drtarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then
                    If section = drParent.Table.TableName Then
                        lstRtn.Add(drtarget("Value"))
                    End If
                End If

            Next

        Catch ex As Exception
            Log.Output_LocalLogMsg("GetListBySettingConfig ex.Message:" & ex.Message)
            Return lstRtn
        End Try

        Return lstRtn

    End Function

#End Region

#Region "MeasExport.config読込処理"

    Public Shared Function IsExistMeasExport() As Boolean
        Dim blRtn As Boolean = False
        Dim path As String

        path = AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG
        If File.Exists(path) Then
            blRtn = True
        End If

        Return blRtn
    End Function

    ''' <summary>
    ''' Same lookup and empty-string fallback as GetValueBySettingConfig, but it reads
    ''' MeasExport.config.
    ''' </summary>
    Public Shared Function GetValueByMeasExport(ByVal section As String, ByVal key As String) As String

        Dim dsTarget As DataSet
        Dim strPath As String

        Try

            strPath = System.AppDomain.CurrentDomain.BaseDirectory

            dsTarget = New DataSet()
            dsTarget.ReadXml(strPath & MY_CONFIG, XmlReadMode.Auto)

            Dim filterWord As String = "Key='" & key & "'"

            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)
            For Each drTarget As DataRow In rs

                Dim drParent As DataRow
                drParent = drTarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then

                    If section = drParent.Table.TableName Then
                        Return drTarget("Value")
                    End If

                End If

            Next


        Catch ex As Exception
            Log.Output_LocalLogMsg("GetValueByMeasExport ex.Message:" & ex.Message)
            Return ""
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Sets Value on every matching row in the section and then writes the whole DataSet back over
    ''' MeasExport.config. It returns True even when no row matched; in that case the file is
    ''' rewritten with the same data. False means reading, lookup or writing threw.
    ''' </summary>
    Public Shared Function SetValueBySettingConfigMeasExport(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean

        Dim dsTarget As DataSet

        Try

            dsTarget = New DataSet()
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG, XmlReadMode.Auto)

            Dim filterword As String = "key='" & key & "'"

            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterword)
            For Each drtarget As DataRow In rs

                Dim drparent As DataRow
                drparent = drtarget.GetParentRow(section & "_add")

                If Not IsNothing(drparent) Then
                    If section = drparent.Table.TableName Then
                        drtarget("Value") = Value
                    End If
                End If

            Next

            ' The file is regenerated from the DataSet rather than edited in place, so its layout
            ' comes from WriteXml and not from the previous file text.
            dsTarget.WriteXml(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG)

        Catch ex As Exception
            Log.Output_LocalLogMsg("SetValueBySettingConfigMeasExport ex.Message:" & ex.Message)
            Return False
        End Try

        Return True

    End Function

    Public Shared Function IsExistMyKey(ByVal section As String, ByVal key As String) As Boolean

        Dim blRtn As Boolean = False
        Dim dsTarget As DataSet

        Try
            dsTarget = New DataSet()

            '読み込み
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG, XmlReadMode.Auto)

            Dim filterWord As String = "Key='" & key & "'"

            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)

            For Each drtarget As DataRow In rs

                Dim drParent As DataRow
                drParent = drtarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then
                    If section = drParent.Table.TableName Then
                        blRtn = True
                        Exit For
                    End If
                End If

            Next

            Return blRtn

        Catch ex As Exception
            Log.Output_LocalLogMsg("IsExistMyKey ex.Message:" & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same steps and results as SetValueBySettingConfigMeasExport.
    ''' </summary>
    Public Shared Function SetValueBySettingMyConfig(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean

        Dim dsTarget As DataSet

        Try

            dsTarget = New DataSet()
            dsTarget.ReadXml(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG, XmlReadMode.Auto)

            Dim filterWord As String = "key='" & key & "'"

            Dim rs() As DataRow = dsTarget.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select(filterWord)
            For Each drtarget As DataRow In rs

                Dim drParent As DataRow
                drParent = drtarget.GetParentRow(section & "_add")

                If Not IsNothing(drParent) Then
                    If section = drParent.Table.TableName Then
                        drtarget("Value") = Value
                    End If
                End If

            Next
            dsTarget.WriteXml(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG)

        Catch ex As Exception
            Log.Output_LocalLogMsg("SetValueBySettingMyConfig ex.Message:" & ex.Message)
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Appends an add element with this Key and an empty Value to the section, then saves the file.
    ''' Existing keys are not checked, so two calls create two entries and the getters use the
    ''' first. With no Try here, load and save errors reach the caller; an unknown section leaves
    ''' selectSection Nothing, and AppendChild then throws.
    ''' </summary>
    Public Shared Sub SetKeyBySettingMyConfig(ByVal section As String, ByVal key As String)

        Dim xdoc As New XmlDocument()
        xdoc.Load(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG)
        Dim xroot As XmlElement = xdoc.DocumentElement    '親ノードの取得

        Dim selectSection As XmlNode = xdoc("configuration")(section)     '親ノードの下にあるノードを取得
        Dim elem As XmlElement = xdoc.CreateElement("add")                'new come node

        elem.SetAttribute("Key", key)
        elem.SetAttribute("Value", "")

        selectSection.AppendChild(elem)

        xdoc.Save(AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG)

    End Sub

    ''' <summary>
    ''' Writes a skeleton file with an empty csv section only when the file is absent, and returns
    ''' True only in that case. The section has no add elements yet, so SetKeyBySettingMyConfig has
    ''' to add keys before the DataSet-based getters and setters can find any.
    ''' </summary>
    Public Shared Function CreateMeasExport() As Boolean

        Dim rtn As Boolean = False
        Dim path As String

        path = AppDomain.CurrentDomain.BaseDirectory & MY_CONFIG

        If Not File.Exists(path) Then

            Using sw As New StreamWriter(path, True, Csv.GetEncoding())
                sw.WriteLine("<?xml version=""1.0"" standalone=""yes""?>")
                sw.WriteLine("<configuration>")
                sw.WriteLine("  <csv>")
                sw.WriteLine("  </csv>")
                sw.WriteLine("</configuration>")
            End Using
            rtn = True

        End If

        Return rtn

    End Function


#End Region

End Class
End Namespace
