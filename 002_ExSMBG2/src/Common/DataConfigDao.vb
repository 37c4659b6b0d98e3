' Adds a TEXT column of a given name and length to the INF_CONFIG table by running an ALTER TABLE
' statement through the DBCommonVer2 passed to the constructor.
Imports ADODB

Namespace Common
Public Class DataConfigDao
    Inherits BaseDao

    Private DB As DBCommonVer2

    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' カラム名、カラム長を指定してTEXT型カラムを追加する。
    ''' </summary>
    ''' <param name="prmColumnName">カラム名[String]</param>
    ''' <param name="prmColumnLength">カラム長[int]</param>
    ''' <remarks></remarks>
    Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
        Dim sql = ""

        ' カラムの追加
        sql = "ALTER TABLE INF_CONFIG ADD COLUMN  "
        ' Removing ']' keeps the name inside its brackets; for example "A]B" with length 20 gives
        ' [AB] TEXT(20).
        sql = sql & "[" & Replace(prmColumnName, "]", "") & "]" & " TEXT(" & prmColumnLength & ")"
        DB.ExecuteSQL(sql, False)
    End Sub
End Class
End Namespace
