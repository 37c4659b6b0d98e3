' Reads settings from two XML files in the application's base directory. SMBG.config is only read,
' while PatientImport.config can also be read, updated and given new keys. Every call reloads its
' file from disk, so nothing is cached and each read sees earlier writes. Lookups load the file
' into a DataSet with an inferred schema, where a section element becomes a table and its add
' children become rows linked through a relation named section plus "_add". Those rows are
' filtered by Key and kept only when their parent is the requested section. Failures are caught
' and become an empty string, False or an empty list, except in
' SetKeyBySettingConfigPatientImport.
Imports System.IO
Imports System.Xml
Namespace Common
    Public Class XML
        Private Const SMBG_Config As String = "SMBG.config"
        Public Const Local_Config As String = "PatientImport.config"

        ''' <summary>
        ''' Returns the Value of the first matching add entry in the section, or an empty string
        ''' when the file, section or key is missing, because every exception is caught.
        ''' </summary>
        Public Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String
            Try
                Dim PathDir As String
                Dim objDS As DataSet
                ' The file name is appended directly, so this relies on the base directory ending
                ' with a path separator.
                PathDir = AppDomain.CurrentDomain.BaseDirectory
                objDS = New DataSet
                objDS.ReadXml(PathDir & SMBG_Config, XmlReadMode.Auto)
                Dim _row1 As DataRow
                Dim _row2 As DataRow
                ' Row 0 of the section table and its first child row serve only to reach the add
                ' table shared by all sections. Select then searches that whole table by Key,
                ' which is why the parent check below follows. A section with no add children
                ' makes the (0) index throw, and the Catch returns an empty string.
                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        ' Keeps only entries whose parent row is in the requested section's table,
                        ' so the same Key under another section is not returned.
                        If (section = _row2.Table.TableName) Then
                            Return _row1("Value")
                        End If
                    End If
                Next
            Catch E As Exception
                Return ""
            End Try
            Return ""
        End Function
        Public Shared Function GetBooleanBySettingConfig(ByVal section As String, ByVal key As String) As Boolean
            ' Compares case-insensitively: "True" or "TRUE" give True, while "1", "yes" or a
            ' missing key give False.
            If GetValueBySettingConfig(section, key).ToUpper = "TRUE" Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Walks the entries the same way GetValueBySettingConfig does, but stops at the first
        ''' match and reports only whether one exists.
        ''' </summary>
        Public Shared Function IsExistKey(ByVal section As String, ByVal key As String) As Boolean
            Dim ret As Boolean = False
            Try
                Dim objDS As DataSet
                objDS = New DataSet
                objDS.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_Config, XmlReadMode.Auto)
                Dim _row1 As DataRow
                Dim _row2 As DataRow
                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        If section = _row2.Table.TableName Then
                            ret = True
                            Exit For
                        End If
                    End If
                Next
                Return ret
            Catch E As Exception
                Return False
            End Try
        End Function


        ''' <summary>
        ''' True when the DataSet inferred from SMBG.config has a table with this name. A read
        ''' failure gives False.
        ''' </summary>
        Public Shared Function IsExistSection(ByRef section) As Boolean
            Dim ret As Boolean = False
            Try
                Dim objDS As DataSet
                objDS = New DataSet
                objDS.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_Config, XmlReadMode.Auto)
                Dim obj = objDS.Tables.Item(section)
                If Not IsNothing(obj) Then
                    ret = True
                End If
                Return ret
            Catch E As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Checks only that SMBG.config exists, not that it parses.
        ''' </summary>
        Public Shared Function IsExistConfig() As Boolean
            Dim fName As String
            Dim ret As Boolean = False
            fName = AppDomain.CurrentDomain.BaseDirectory() & SMBG_Config
            If File.Exists(fName) Then
                ret = True
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Unlike GetValueBySettingConfig, collects the Value of every matching entry, so a key
        ''' repeated in a section yields several items. On failure it returns whatever was collected
        ''' before the exception.
        ''' </summary>
        Public Shared Function GetListBySettingConfig(ByVal section As String, ByVal key As String) As List(Of String)
            Dim ret As New List(Of String)
            Try
                Dim objDS As DataSet
                objDS = New DataSet
                objDS.ReadXml(AppDomain.CurrentDomain.BaseDirectory & SMBG_Config, XmlReadMode.Auto)
                Dim _row1 As DataRow
                Dim _row2 As DataRow
                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        If (section = _row2.Table.TableName) Then
                            ret.Add(_row1("Value"))
                        End If
                    End If
                Next
            Catch ex As Exception
                Return ret
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Checks only that PatientImport.config exists.
        ''' </summary>
        Public Shared Function IsExistPatientImport() As Boolean
            Dim fName As String
            Dim ret As Boolean = False
            fName = AppDomain.CurrentDomain.BaseDirectory() & Local_Config
            If File.Exists(fName) Then
                ret = True
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Same lookup as GetValueBySettingConfig, but it reads PatientImport.config.
        ''' </summary>
        Public Shared Function GetValueByPatientImport(ByVal section As String, ByVal key As String) As String
            Try
                Dim PathDir As String
                Dim objDS As DataSet
                PathDir = AppDomain.CurrentDomain.BaseDirectory

                objDS = New DataSet
                objDS.ReadXml(PathDir & Local_Config, XmlReadMode.Auto)
                Dim _row1 As DataRow
                Dim _row2 As DataRow

                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        If (section = _row2.Table.TableName) Then
                            Return _row1("Value")
                        End If
                    End If
                Next
            Catch E As Exception
                Return ""
            End Try

            Return ""
        End Function

        ''' <summary>
        ''' Sets Value on every matching entry, then writes the whole DataSet back over the file. It
        ''' returns True even when no entry matched. Only an exception gives False, and an exception
        ''' raised before WriteXml leaves the file unchanged.
        ''' </summary>
        Public Shared Function SetValueBySettingConfigPatientImport(ByVal section As String, ByVal key As String, ByVal Value As String) As Boolean
            Try
                Dim objDS As DataSet
                objDS = New DataSet
                objDS.ReadXml(AppDomain.CurrentDomain.BaseDirectory & Local_Config, XmlReadMode.Auto)

                Dim _row1 As DataRow
                Dim _row2 As DataRow
                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        If (section = _row2.Table.TableName) Then
                            _row1("Value") = Value
                        End If
                    End If
                Next
                objDS.WriteXml(AppDomain.CurrentDomain.BaseDirectory & Local_Config)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Appends an add element with the given Key and an empty Value under
        ''' configuration/section, then saves the file. There is no Try, so a missing file or
        ''' section raises to the caller. It does not look for an existing key, so calling it twice
        ''' adds two entries; IsExistKeyPatientImport can be checked first.
        ''' </summary>
        Public Shared Sub SetKeyBySettingConfigPatientImport(ByVal section As String, ByVal key As String)
            Dim doc As XmlDocument
            Dim Kanrikoumoku As XmlElement
            Dim root As XmlElement
            Dim nodeCursor As XmlNode

            doc = New XmlDocument
            doc.Load(AppDomain.CurrentDomain.BaseDirectory & Local_Config)
            root = doc.DocumentElement
            ' Expects the root element to be named configuration; if the section element is
            ' absent, nodeCursor is Nothing and AppendChild throws.
            nodeCursor = doc.Item("configuration").Item(section)
            Kanrikoumoku = doc.CreateElement("add")
            Kanrikoumoku.SetAttribute("Key", key)
            ' A new key reads back as an empty string until SetValueBySettingConfigPatientImport
            ' gives it a value.
            Kanrikoumoku.SetAttribute("Value", "")
            nodeCursor.AppendChild(Kanrikoumoku)
            doc.Save(AppDomain.CurrentDomain.BaseDirectory & Local_Config)
        End Sub

        ''' <summary>
        ''' Same check as IsExistKey, but it reads PatientImport.config.
        ''' </summary>
        Public Shared Function IsExistKeyPatientImport(ByVal section As String, ByVal key As String) As Boolean
            Dim ret As Boolean = False
            Try
                Dim objDS As DataSet
                objDS = New DataSet
                objDS.ReadXml(AppDomain.CurrentDomain.BaseDirectory & Local_Config, XmlReadMode.Auto)
                Dim _row1 As DataRow
                Dim _row2 As DataRow
                For Each _row1 In objDS.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
                    _row2 = _row1.GetParentRow(section & "_add")
                    If Not IsNothing(_row2) Then
                        If section = _row2.Table.TableName Then
                            ret = True
                            Exit For
                        End If
                    End If
                Next
                Return ret
            Catch E As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
