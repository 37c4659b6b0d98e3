' Reads and updates settings in two XML configuration files kept in the application's base
' directory, SMBG.config and MeasExport2.config. Each lookup loads the whole file into a DataSet
' with an inferred schema. It goes from the section's table through the relation named section_add
' to the child rows, filters them by Key and keeps those whose parent row is that section.
' Failures are logged and turned into an empty string or False rather than thrown. Writes rewrite
' all of SMBG.config from the DataSet, and SetValueBySettingConfig3 wraps the single write in a
' retry loop.
Imports LogLib
Imports System.Xml
Imports System
Imports System.Data

Namespace Common
Public Class XML
    ''' <summary>
    ''' Passed as the source name to every action-log entry written by this class.
    ''' </summary>
    Const CLASS_NAME As String = "XML"

    Public Const SMBG_CONFIG As String = "SMBG.config"
    Private Const MEAS_EXPORT2_CONFIG As String = "MeasExport2.config"

    '**********************************************************************************
    '*　機能：SMBG.Config ファイル内で指定されたsectionとKeyに対応するValeを返す
    '*　引数：section ： section名
    '*　　　：key     ： key名
    '*　戻値：成功：section,keyに対応したValue
    '*    　：失敗："" 文字列を返す 
    '*
    '**********************************************************************************
    Shared Function GetValueBySettingConfig(ByVal section As String, ByVal key As String) As String
        Try
            Dim projectpath As String = ""
            projectpath = System.AppDomain.CurrentDomain.BaseDirectory
            Dim ds As DataSet = New DataSet()
            ' The file is read fresh on every call with nothing cached, so an edit on disk is seen
            ' by the next lookup.
            ds.ReadXml(projectpath & SMBG_CONFIG, XmlReadMode.Auto)

            Dim datarows() As DataRow
            ' Rows(0) needs at least one element for the section and the trailing (0) needs at
            ' least one child row; if either is missing, or the section table does not exist, an
            ' exception is raised and the method returns "". Select runs over the whole child
            ' table, which can also hold rows from other sections.
            datarows = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
            For Each datarow As DataRow In datarows
                ' A row that belongs to a different section has no parent through this section's
                ' relation, so it gets Nothing here and is skipped.
                Dim dr As DataRow = datarow.GetParentRow(section & "_add")
                If Not IsNothing(dr) Then
                    If section = dr.Table.TableName Then
                        ' When a key appears more than once in the section, the first matching row
                        ' is returned.
                        Return CStr(datarow.Item("Value"))
                    End If
                End If
            Next

        Catch ex As Exception
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Place1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex)
            Return ""
        End Try
        ' A key that is not found also returns "", so callers cannot tell it from an error or a
        ' stored empty value.
        Return ""
    End Function

    '**********************************************************************************
    '*　機能：MeasExport2.config ファイルが存在するかを返す
    '*　引数：
    '*　戻値：成功：存在していればTrue
    '*        ：失敗：
    '*
    '**********************************************************************************
    Public Shared Function IsExistMeasExport2() As Boolean
        Dim ret As Boolean = False

        ' Unlike IsExistConfig, this check has no Try block around it.
        Dim filepath As String = System.AppDomain.CurrentDomain.BaseDirectory & MEAS_EXPORT2_CONFIG

        If System.IO.File.Exists(filepath) Then
            ret = True
        End If

        Return ret
    End Function
    '**********************************************************************************
    '*　機能：MeasExport2.config ファイル内で指定されたsectionとKeyに対応するValeを返す
    '*　引数：section ： section名
    '*　　　：key     ： key名
    '*　戻値：成功：section,keyに対応したValue
    '*        ：失敗："" 文字列を返す 
    '*
    '**********************************************************************************
    Shared Function GetValueByMeasExport2(ByVal section As String, ByVal key As String) As String
        Try
            Dim projectpath As String = ""
            projectpath = System.AppDomain.CurrentDomain.BaseDirectory
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(projectpath & MEAS_EXPORT2_CONFIG, XmlReadMode.Auto)

            Dim datarows() As DataRow
            ' Same lookup chain and failure behaviour as GetValueBySettingConfig, run against
            ' MeasExport2.config.
            datarows = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("Key='" & key & "'")
            For Each datarow As DataRow In datarows
                Dim dr As DataRow = datarow.GetParentRow(section & "_add")
                If Not IsNothing(dr) Then
                    If section = dr.Table.TableName Then
                        Return CStr(datarow.Item("Value"))
                    End If
                End If
            Next

        Catch ex As Exception
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Place1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex)
            Return ""
        End Try
        Return ""
    End Function

    '**********************************************************************************
    '*　機能：SMBG.Config ファイルが存在するかを返す
    '*　引数：
    '*　戻値：成功：存在していればTrue
    '*        ：失敗：
    '*
    '**********************************************************************************
    Shared Function IsExistConfig() As Boolean
        Dim ret As Boolean = False
        Try

            Dim filepath As String = System.AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG

            If System.IO.File.Exists(filepath) Then
                ret = True
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Place1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex)
        End Try

        Return ret
    End Function

    '**********************************************************************************
    '*　機能：SMBG.Config ファイル内で指定されたsectionとKeyに対応するValeをセットする
    '*　引数：section ： section名
    '*　　　：key     ： key名
    '*　　　：value   ： セットするvalue
    '*　戻値：成功：true
    '*        ：失敗：false
    '*
    '**********************************************************************************
    Shared Function SetValueBySettingConfig(ByVal section As String, ByVal key As String _
                                                , ByVal Value As String) As Boolean
        Try
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(System.AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG, XmlReadMode.Auto)

            Dim datarows() As DataRow
            datarows = ds.Tables(section).Rows(0).GetChildRows(section & "_add")(0).Table.Select("key='" & key & "'")

            For Each datarow As DataRow In datarows
                Dim dr As DataRow = datarow.GetParentRow(section & "_add")
                If Not IsNothing(dr) Then
                    If section = dr.Table.TableName Then
                        ' Every matching row in the section is updated, so duplicate keys all
                        ' receive the new value.
                        datarow.Item("Value") = Value
                    End If
                End If
            Next

            ' The file is rewritten even when no row matched, and the method still returns True in
            ' that case. Only what ReadXml loaded into the DataSet is written back.
            ds.WriteXml(System.AppDomain.CurrentDomain.BaseDirectory & SMBG_CONFIG)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Place1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex)
            ' Any exception from reading, the lookup or writing ends here as False, after being
            ' logged.
            Return False
        End Try

        Return True '成功

    End Function

    '******************************************************************************
    '* 関数名: SetValueBySettingConfig3
    '*
    '* 機能:　SMBG.config ファイル内で指定sectionとkeyに対応する値をセットする。
    '*         失敗する場合、3回までチャレンジする。
    '* 戻り値:　 成功：True　失敗：False
    '*
    '******************************************************************************
    Public Shared Function SetValueBySettingConfig3(ByVal section As String, ByVal key As String, _
                                      ByVal Value As String) As Object
        Dim ret As Boolean = False
        Try
            Dim cnt As Integer = 0

            ' Up to three attempts are made. If one fails, the loop sleeps for 2 s and cnt becomes
            ' 1. After a second failure it sleeps again and cnt becomes 2. After a third failure
            ' it sleeps, cnt becomes 3, which is greater than 2, and Exit Try leaves both the loop
            ' and the Try block.
            Do
                ret = XML.SetValueBySettingConfig(section, key, Value)

                If ret = True Then
                    Exit Try
                End If

                ' The pause also runs after the final failed attempt, so a full failure spends
                ' about 6 s sleeping.
                System.Threading.Thread.Sleep(2000)
                cnt += 1
                If cnt > 2 Then
                    Exit Try
                End If

            Loop
        Catch ex As Exception
            LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.Place1, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Log.AddErrLog(ex)
        End Try
        ' Returns True only when one of the attempts succeeded.
        Return ret

    End Function

End Class
End Namespace
