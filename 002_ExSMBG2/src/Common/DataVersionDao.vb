Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' M_VERSION(アプリケーションのバージョン：DBを最後に更新したexeのファイルバージョン)へのアクセス処理クラス。1行だけ持つ。
    ''' </summary>
    Public Class DataVersionDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' Filled by Load and returned as-is by GetRrecord. It is Nothing when the table has no
        ''' rows.
        ''' </summary>
        Private _Record As Record

        ''' <summary>M_VERSIONの1行</summary>
        Public Class Record
            ''' <summary>
            ''' Each part is stored as text of up to three characters, matching the TEXT(3) columns.
            ''' </summary>
            Public DbMajorVersion As String
            Public DbMinorVersion As String
            Public DbBuildNo As String
            Public DbPrivatePartNo As String
        End Class

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "M_VERSION"
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTable(Optional ByVal prmIsSqlServer As Boolean = False)
            ' No key, and each column is three characters of text.
            Dim sql As String = "CREATE TABLE M_VERSION(" _
                & "  DB_MAJOR_VERSION TEXT(3) " _
                & " ,DB_MINOR_VERSION TEXT(3) " _
                & " ,DB_BUILD_NO TEXT(3) " _
                & " ,DB_PRIVATE_PART_NO TEXT(3) " _
                & " )"
            If prmIsSqlServer Then
                ' Replace changes every "TEXT" in the statement to "nvarchar", giving nvarchar(3).
                ' None of the column names contain "TEXT", so only the types change.
                sql = sql.Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 読込(先頭行。行が無ければGetRrecordはNothing)
        ''' </summary>
        Public Sub Load()
            ' Reads all rows but uses only the first.
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM M_VERSION", False)
            ' Reset first, so an empty table leaves GetRrecord returning Nothing rather than an
            ' older record.
            _Record = Nothing
            If dt.Rows.Count > 0 Then
                _Record = New Record
                _Record.DbMajorVersion = NullConvert(dt.Rows(0)("DB_MAJOR_VERSION"))
                _Record.DbMinorVersion = NullConvert(dt.Rows(0)("DB_MINOR_VERSION"))
                _Record.DbBuildNo = NullConvert(dt.Rows(0)("DB_BUILD_NO"))
                _Record.DbPrivatePartNo = NullConvert(dt.Rows(0)("DB_PRIVATE_PART_NO"))
            End If
        End Sub

        ''' <summary>
        ''' Returns the stored reference, not a copy.
        ''' </summary>
        Public Function GetRrecord() As Record
            Return _Record
        End Function

        Public Sub Insert(ByVal prmRec As Record)
            ' Inserts without checking. Use it when GetRrecord returns Nothing after Load, because
            ' update changes nothing on an empty table.
            DB.ExecuteSQL("INSERT INTO M_VERSION (DB_MAJOR_VERSION, DB_MINOR_VERSION, DB_BUILD_NO, DB_PRIVATE_PART_NO) VALUES (?, ?, ?, ?)",
                          New Object() {prmRec.DbMajorVersion, prmRec.DbMinorVersion, prmRec.DbBuildNo, prmRec.DbPrivatePartNo})
        End Sub

        Public Sub update(ByVal prmRec As Record)
            ' There is no WHERE, so every row is rewritten. With no rows it affects nothing, which
            ' is why Insert is needed first.
            DB.ExecuteSQL("UPDATE M_VERSION SET DB_MAJOR_VERSION = ?, DB_MINOR_VERSION = ?, DB_BUILD_NO = ?, DB_PRIVATE_PART_NO = ?",
                          New Object() {prmRec.DbMajorVersion, prmRec.DbMinorVersion, prmRec.DbBuildNo, prmRec.DbPrivatePartNo})
        End Sub
    End Class
End Namespace
