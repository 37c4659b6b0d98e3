' Extends the DATA_HINKAI table for data conversion. Three methods each add a fixed set of columns
' in one ALTER TABLE statement, and AddTextColumn adds one TEXT column with a name and length
' chosen by the caller. Every statement runs through the DBCommonVer2 handed to the constructor.
Imports ADODB

Namespace Common
Public Class DataHinkaiDao
    Inherits BaseDao

    Private DB As DBCommonVer2

    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' データ変換用カラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addColumnForGt1830()
        Dim sql = ""
        ' The column definitions follow as one comma-separated list. Each fragment begins with
        ' spaces so the joined pieces keep their keywords apart. MEAL_ELAPSED_TIME is the only
        ' column that is not TEXT.
        sql = "ALTER TABLE DATA_HINKAI ADD COLUMN "
        sql += "  MEAS_SEQ           TEXT(10) "
        sql += " ,SERIAL_NO          TEXT(15) "
        sql += " ,CAUSE_FLG          TEXT(1) "
        sql += " ,DT_REVISION_TARGET TEXT(1) "
        sql += " ,DT_REVISION_APPLY  TEXT(1) "
        sql += " ,MEAL_ELAPSED_TIME  LONG    "
        sql += " ,MEAS_TZ            TEXT(1) "
        sql += " ,HL_FLG             TEXT(1) "
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' データ変換用カラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addColumnForBGM()
        Dim sql = ""
        sql = "ALTER TABLE DATA_HINKAI ADD COLUMN "
        sql += "  MEAS_USERID           TEXT(15) "
        sql += " ,BCRUNIT_SERIAL          TEXT(15) "
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' データ変換用カラム追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addColumnForBGM2()
        Dim sql = ""
        sql = "ALTER TABLE DATA_HINKAI ADD COLUMN "
        sql += "  HOSTSEND_FLG           TEXT(1) "
        DB.ExecuteSQL(sql, False)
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
        sql = "ALTER TABLE DATA_HINKAI ADD COLUMN  "
        ' A ']' in the name is stripped so the name cannot close the bracketed identifier early;
        ' for example "X]Y" with length 5 becomes [XY] TEXT(5).
        sql = sql & "[" & Replace(prmColumnName, "]", "") & "]" & " TEXT(" & prmColumnLength & ")"
        DB.ExecuteSQL(sql, False)
    End Sub


End Class
End Namespace
