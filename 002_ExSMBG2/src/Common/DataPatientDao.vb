' Changes the INF_PATIENT table schema, each method running one fixed ALTER TABLE statement
' through the DBCommonVer2 passed to the constructor. addColumnForBGM creates BYOTO_CODE and
' ROOM_NO as TEXT(15). The DropColumn and AddColumn pairs recreate those columns as TEXT(30), so
' each drop must run before its matching add, because the add reuses the same column name.
' Dropping a column discards the values stored in it.
Imports ADODB

Namespace Common
Public Class DataPatientDao
    Inherits BaseDao

    ''' <summary>クラス名</summary>
    Const CLASS_NAME = "DataPatientDao"

    Private DB As DBCommonVer2

    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' 入院中フラグカラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnNyugaiFlg()
        Dim sql = ""
        sql = "ALTER TABLE INF_PATIENT ADD COLUMN NYUGAI_FLG TEXT(1)"
        DB.ExecuteSQL(sql, False)
    End Sub


    ''' <summary>
    ''' 最終測定SEQカラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addColumnForGt1830()
        Dim sql = ""
        sql = "ALTER TABLE INF_PATIENT ADD COLUMN LAST_MEAS_SEQ TEXT(10)"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' 入院日 退院日カラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addColumnForBGM()
        Dim sql = ""
        ' One statement adds all four columns. Each fragment after the first starts with a comma
        ' that separates the column definitions.
        sql = "ALTER TABLE INF_PATIENT ADD COLUMN "
        sql += "  NYUIN_DATE TEXT(8)"
        sql += " ,TAIIN_DATE TEXT(8)"
        sql += " ,BYOTO_CODE TEXT(15)"
        sql += " ,ROOM_NO TEXT(15)"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' BYOTO_CODEカラム削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DropColumnByotoCode()
        Dim sql = ""
        sql = "ALTER TABLE INF_PATIENT DROP COLUMN BYOTO_CODE"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' ROOM_NOカラム削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DropColumnRoomNo()
        Dim sql = ""
        sql = "ALTER TABLE INF_PATIENT DROP COLUMN ROOM_NO"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' BYOTO_CODEカラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnByotoCode()
        Dim sql = ""
        ' Run this after DropColumnByotoCode; the column comes back empty at the wider length of
        ' 30.
        sql = "ALTER TABLE INF_PATIENT ADD COLUMN BYOTO_CODE TEXT(30)"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' ROOM_NOカラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnRoomNo()
        Dim sql = ""
        ' Pairs with DropColumnRoomNo in the same way; the column returns empty as TEXT(30).
        sql = "ALTER TABLE INF_PATIENT ADD COLUMN ROOM_NO TEXT(30)"
        DB.ExecuteSQL(sql, False)
    End Sub

End Class
End Namespace
