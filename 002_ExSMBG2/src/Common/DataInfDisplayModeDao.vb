' Creates INF_DISPLAY_MODE, with one row of one-character window-mode settings per TERM_ID.
' AddTextColumn lets callers add further text columns later. Both methods run their statement
' through the DBCommonVer2 given to the constructor.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataInfDisplayModeDao
        Inherits BaseDao
        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            sql = "CREATE TABLE INF_DISPLAY_MODE (" _
                & "   TERM_ID         TEXT(30)  " _
                & "  ,TABLET_EDITION  TEXT(1)  " _
                & "  ,EVERY_MAXIMIZED TEXT(1)  " _
                & "  ,TITLE_BAR       TEXT(1) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub

        ''' <summary>
        ''' テキスト項目追加
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            Dim sql As String
            sql = ""

            ' Name and length are concatenated as-is, so ("X_FLG", 1) gives "ADD COLUMN  X_FLG
            ' TEXT(1)". Unlike the detail table's helpers, there is no SQL Server form here.
            sql = "ALTER TABLE INF_DISPLAY_MODE ADD COLUMN " & " " & prmColumnName & " TEXT(" & prmColumnLength & ")"

            DB.ExecuteSQL(sql, False)

        End Sub


    End Class
End Namespace
