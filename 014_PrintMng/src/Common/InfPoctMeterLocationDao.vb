' Reads meter rows from INF_POCT_METER_LOCATION by serial number into Records. Loadbyp and
' GetMachineName run the same query, and both pass the result to SetDataTable, which replaces
' Records. Calling GetMachineName therefore also discards any earlier load. RecordCount and
' GetMachineName read that list afterwards.
Namespace Common
Public Class InfPoctMeterLocationDao
    Inherits BaseDao

    ' メーター情報
    Private Const TableName As String = "INF_POCT_METER_LOCATION"

    Public Class DataPoctMeterLocation
        Public SerialNo As String
        Public ByotoId As String
        Public MachineName As String
        Public EntryDate As String

    End Class

    Public Records As List(Of DataPoctMeterLocation)

    ''' <summary>
    ''' 下記のテーブル検索を行う
    ''' </summary>
    Public Sub Loadbyp(ByVal prmSerialNo As String)
        ' SQL文を作成する
        Dim strSql As String

        strSql = ""
        strSql = " SELECT * FROM INF_POCT_METER_LOCATION "
        ' Quotes in the serial number are doubled so it stays one SQL literal.
        strSql = strSql & " WHERE SERIAL_NO ='" & Replace(prmSerialNo, "'", "''") & "' "
        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))
    End Sub

    ''' <summary>
    ''' Returns the machine name from the first matching row, or an empty string when no row has
    ''' this serial number.
    ''' </summary>
    Public Function GetMachineName(ByVal prmSerialNo As String) As String
        ' SQL文を作成する
        Dim strSql As String

        strSql = ""
        strSql = " SELECT * FROM INF_POCT_METER_LOCATION "
        strSql = strSql & " WHERE SERIAL_NO ='" & Replace(prmSerialNo, "'", "''") & "' "

        DB.GetDataTable(strSql)
        SetDataTable(DB.GetDataTable(strSql))

        ' SetDataTable has just reassigned Records, so the list is never Nothing here, even when
        ' no row matched.
        If Records.Count > 0 Then
            Return Records(0).MachineName
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' DBから戻されたData.Tableを同クラスにセットする
    ''' </summary>
    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' 移送されてきた件数分ループ
        Records = New List(Of DataPoctMeterLocation)
        ' Each call starts a new list, so rows from an earlier serial number are never mixed in.
        For index As Integer = 0 To DbData.Rows.Count - 1
            Dim record As New DataPoctMeterLocation
            record.SerialNo = Text.NullConvert(DbData.Rows(index).Item("SERIAL_NO"))
            record.ByotoId = Text.NullConvert(DbData.Rows(index).Item("BYOTO_ID"))
            record.MachineName = Text.NullConvert(DbData.Rows(index).Item("MACHINE_NAME"))
            record.EntryDate = Text.NullConvert(DbData.Rows(index).Item("ENTRY_DATE"))
            Records.Add(record)
        Next

    End Sub

    ''' <summary>
    ''' 取得データ数
    ''' </summary>
    Public Function RecordCount() As Integer
        ' Returns 0 before any load, while Records is still Nothing.
        If Records Is Nothing Then
            Return 0
        Else
            Return Records.Count
        End If
    End Function

End Class
End Namespace
