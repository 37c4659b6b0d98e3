' Manages the per-machine settings table INF_AUTO_PRINT. CreateTbl builds its three base columns,
' and the AddColumn methods and AddTextColumn extend it with ALTER TABLE. IsExistsByTermId checks
' for the current computer's row, and initInsert writes that row with defaults. Every statement
' goes through the DBCommonVer2 passed to the constructor. Rows are keyed by
' System.Environment.MachineName, so each computer using the database gets its own record.
' initInsert names columns that CreateTbl does not create, so those columns must already have been
' added before it is called.
Imports ExSMBG2.Common
Namespace Common
''' <summary>
''' INF_AUTO_PRINTテーブルへのアクセス処理クラス
''' </summary>
''' <remarks></remarks>
Public Class DataAutoPrintDao : Inherits BaseDao

    ''' <summary>
    ''' Length of each default *_TARGET string. It matches the TEXT(50) size declared for
    ''' AUTO_PRINT_TARGET, AUTO_PDF_TARGET and AUTO_XPS_TARGET.
    ''' </summary>
    Const MAX_DATA_COUNT As Integer = 50
    ''' <summary>
    ''' Default folder that initInsert writes into PDF_PATH, XPS_PATH and JPEG_PATH.
    ''' </summary>
    Const INIT_SAVE_PATH As String = "C:\SMBGViewer\SaveData\"

    Private DB As Common.DBCommonVer2

    Public Sub New(ByVal prmDB As Common.DBCommonVer2)
        DB = prmDB
    End Sub


    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Sub CreateTbl()
        ' TERM_ID is the primary key, so the table holds at most one row per machine name.
        Dim strSQL As String = "CREATE TABLE INF_AUTO_PRINT" & _
                               " (  TERM_ID TEXT(100) CONSTRAINT PrimaryKey PRIMARY KEY" & _
                               "  ,AUTO_PRINT_FLG TEXT(1)" & _
                               "  ,AUTO_PRINT_TARGET TEXT(50)" & _
                               "  )"
        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(AUTO_PDF_TARGET)
    '''   SMBG PC1.0.0.8 [2015-06-09]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnPdfTarget()
        Dim strSQL As String = ""

        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN AUTO_PDF_TARGET TEXT(50)"
        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(PDF_PATH)
    '''   SMBG PC1.0.0.8 [2015-08-11]
    ''' </summary>
    Public Sub AddColumnPdfPath()
        Dim strSQL As String = ""

        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN PDF_PATH TEXT(255)"
        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(AUTO_XPS_TARGET)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumnXpsTarget()
        Dim strSQL As String = ""

        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN AUTO_XPS_TARGET TEXT(50)"
        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(XPS_PATH)
    ''' </summary>
    Public Sub AddColumnXpsPath()
        Dim strSQL As String = ""

        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN XPS_PATH TEXT(255)"
        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(PDF_PID_FOLDER/XPS_PID_FOLDER)
    ''' </summary>
    ''' <remarks></remarks>
    Sub AddClumnPidFolder()
        Dim strSQL As String = ""

        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN "
        strSQL += "  PDF_PID_FOLDER TEXT(1) "
        strSQL += " ,XPS_PID_FOLDER TEXT(1) "

        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' カラム追加(フリー文字列)
    ''' </summary>
    ''' <remarks></remarks>
    Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
        Dim strSQL As String = ""

        ' The name and length are concatenated straight into the DDL. For example, ("JPEG_PATH",
        ' 255) yields ALTER TABLE INF_AUTO_PRINT ADD COLUMN  JPEG_PATH TEXT(255).
        strSQL = "ALTER TABLE INF_AUTO_PRINT ADD COLUMN  "
        strSQL += prmColumnName & " TEXT(" & prmColumnLength & ")"

        DB.ExecuteSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' 対象PCにレコードが存在するか
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsExistsByTermId() As Boolean
        Dim bRet As Boolean = False
        ' Matches the same MachineName value that initInsert stores, so True means the row for
        ' this computer has already been inserted.
        Dim strSQL As String = "SELECT COUNT(*) AS DATA_COUNT FROM INF_AUTO_PRINT WHERE TERM_ID ='" & System.Environment.MachineName & "'"
        Dim tbl As DataTable
        tbl = DB.GetDataTable(strSQL, False)

        ' AndAlso keeps Rows(0) from being read when no row comes back. DATA_COUNT is an Object
        ' that is compared late-bound against 0.
        If tbl.Rows.Count > 0 AndAlso tbl.Rows(0)("DATA_COUNT") > 0 Then
            bRet = True
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' インサート
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub initInsert()

        Dim strSQL As String = ""
        ' Fifty '0' characters, giving a string of length 50. This is the initial value for every
        ' *_TARGET column.
        Dim targetDefVal As String = "".PadRight(MAX_DATA_COUNT, "0"c)

        ' TERM_ID is the primary key, so a second run on the same machine would violate the key;
        ' IsExistsByTermId tells whether the row is already there. AUTO_PRINT_FLG and the PID and
        ' DATE folder flags all start as '0'.
        strSQL = "INSERT INTO INF_AUTO_PRINT(" & _
                                    "  TERM_ID" & _
                                    "  ,AUTO_PRINT_FLG" & _
                                    "  ,AUTO_PRINT_TARGET" & _
                                    "  ,AUTO_PDF_TARGET" & _
                                    "  ,PDF_PATH" & _
                                    "  ,AUTO_XPS_TARGET" & _
                                    "  ,XPS_PATH" & _
                                    "  ,PDF_PID_FOLDER" & _
                                    "  ,XPS_PID_FOLDER" & _
                                    "  ,AUTO_JPEG_TARGET" & _
                                    "  ,JPEG_PATH" & _
                                    "  ,JPEG_PID_FOLDER" & _
                                    "  ,PDF_DATE_FOLDER" & _
                                    "  ,XPS_DATE_FOLDER" & _
                                    "  ,JPEG_DATE_FOLDER" & _
                                    " )" & _
                 "  VALUES(" & _
                                    "  '" & System.Environment.MachineName & "'" & _
                                    ", '0', '" & targetDefVal & "'" & _
                                    ", '" & targetDefVal & "'" & _
                                    ", '" & INIT_SAVE_PATH & "'" & _
                                    ", '" & targetDefVal & "'" & _
                                    ", '" & INIT_SAVE_PATH & "'" & _
                                    ", '0', '0', '" & targetDefVal & "'" & _
                                    ", '" & INIT_SAVE_PATH & "'" & _
                                    ", '0', '0', '0', '0'" & _
                                    " ) "

        DB.ExecuteSQL(strSQL, False)

    End Sub

End Class
End Namespace
