Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_KARTE_OPTION(端末ごとのカルテ連携・出力設定)へのアクセス処理クラス
    ''' </summary>
    Public Class DataInfKarteOptionDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2
        ''' <summary>
        ''' The single record this class works on. It is filled by LoadByTemId or setRecord and
        ''' written back by Regist.
        ''' </summary>
        Private _record As InfkarteOption

        ''' <summary>接続先DBの種類(KNJ_DBTYPE)</summary>
        Public Enum DBTYPE
            ''' <summary>
            ''' KnjDbtype is a String, so compare it with these values as text. For example,
            ''' SqlServer is "1".
            ''' </summary>
            Access = 0
            SqlServer = 1
        End Enum

        ''' <summary>
        ''' All fifteen fields are strings. Their names map one-to-one to the columns read in
        ''' LoadByTemId and written in Regist.
        ''' </summary>
        Public Class InfkarteOption
            Public Property TermId As String
            Public Property KnjDbPath As String
            Public Property KnjTblName As String
            Public Property KnjDbtype As String
            Public Property KnjServer As String
            Public Property KnjDbname As String
            Public Property KnjUser As String
            Public Property KnjPass As String
            Public Property KarteOption As String
            Public Property CsvOutputFlg As String
            Public Property CsvOutputFlg2 As String
            Public Property Hl7OutputFlg As String
            Public Property CsvSavePath As String
            Public Property CsvSavePath2 As String
            Public Property hl7SavePath As String
        End Class

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "INF_KARTE_OPTION"
        End Sub

        ''' <summary>
        ''' テーブル作成(接続先等の項目はバージョンアップで追加)
        ''' </summary>
        Public Sub CreateTable()
            ' Only TERM_ID, KNJ_DBPATH and KNJ_TBL_NAME are created here. LoadByTemId and Regist
            ' name all fifteen columns, so the others must be added through AddTextColumn before
            ' those methods run.
            Dim sql As String = "CREATE TABLE INF_KARTE_OPTION (" _
                & "   TERM_ID      TEXT(50) " _
                & "  ,KNJ_DBPATH   TEXT(255) " _
                & "  ,KNJ_TBL_NAME TEXT(50) " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID)" _
                & " )"
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' カラム追加(フリー文字列)
        ''' </summary>
        Public Sub AddTextColumn(ByVal prmColumnName As String, ByVal prmColumnLength As Integer)
            ' The name and length are joined into the DDL. For example, ("KNJ_SERVER", 50) gives
            ' ADD COLUMN KNJ_SERVER TEXT(50). Adding an existing column makes the statement fail.
            DB.ExecuteSQL("ALTER TABLE INF_KARTE_OPTION ADD COLUMN " & prmColumnName & " TEXT(" & prmColumnLength & ")", False)
        End Sub

        Public Function GetRecord() As InfkarteOption
            ' Returns the stored object itself, so changes a caller makes to it are written by
            ' Regist without calling setRecord again.
            Return _record
        End Function

        Public Sub setRecord(ByVal prmRecord As InfkarteOption)
            ' Stores the reference, not a copy. Later changes through the caller's variable still
            ' reach Regist.
            _record = prmRecord
        End Sub

        ''' <summary>
        ''' 端末IDで読込(無ければGetRecordはNothing)
        ''' </summary>
        Public Sub LoadByTemId(ByVal prmTermId As String)
            ' TERM_ID is the primary key, so this parameterized query returns at most one row.
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM INF_KARTE_OPTION WHERE TERM_ID = ?", New Object() {prmTermId})
            ' Cleared first, so a terminal ID that is not found does not leave an earlier
            ' terminal's record in place.
            _record = Nothing
            If dt.Rows.Count > 0 Then
                _record = New InfkarteOption
                With _record
                    ' Each column is read by name. All fifteen must exist in the table, or the
                    ' DataRow indexer throws.
                    .TermId = NullConvert(dt.Rows(0)("TERM_ID"))
                    .KnjDbPath = NullConvert(dt.Rows(0)("KNJ_DBPATH"))
                    .KnjTblName = NullConvert(dt.Rows(0)("KNJ_TBL_NAME"))
                    .KnjDbtype = NullConvert(dt.Rows(0)("KNJ_DBTYPE"))
                    .KnjServer = NullConvert(dt.Rows(0)("KNJ_SERVER"))
                    .KnjDbname = NullConvert(dt.Rows(0)("KNJ_DBNAME"))
                    .KnjUser = NullConvert(dt.Rows(0)("KNJ_USER"))
                    .KnjPass = NullConvert(dt.Rows(0)("KNJ_PASS"))
                    .KarteOption = NullConvert(dt.Rows(0)("KARTE_OPTION"))
                    .CsvOutputFlg = NullConvert(dt.Rows(0)("CSV_OUTPUT_FLG"))
                    .CsvOutputFlg2 = NullConvert(dt.Rows(0)("CSV_OUTPUT_FLG2"))
                    .Hl7OutputFlg = NullConvert(dt.Rows(0)("HL7_OUTPUT_FLG"))
                    .CsvSavePath = NullConvert(dt.Rows(0)("CSV_SAVE_PATH"))
                    .CsvSavePath2 = NullConvert(dt.Rows(0)("CSV_SAVE_PATH2"))
                    .hl7SavePath = NullConvert(dt.Rows(0)("HL7_SAVE_PATH"))
                End With
            End If
        End Sub

        ''' <summary>
        ''' setRecordした内容を登録(端末IDの行があれば更新、無ければ追加)
        ''' </summary>
        Public Sub Regist()
            ' _record must hold a record before this runs. If LoadByTemId found no row and
            ' setRecord was never called, member access throws.
            With _record
                ' TERM_ID is placed last because it is last both in the UPDATE, where it fills the
                ' WHERE, and in the INSERT column list. One array serves both statements, so
                ' reorder it whenever either statement changes.
                Dim values As Object() = {.KnjDbPath, .KnjTblName, .KnjDbtype, .KnjServer, .KnjDbname, .KnjUser, .KnjPass,
                                          .KarteOption, .CsvOutputFlg, .CsvOutputFlg2, .Hl7OutputFlg, .CsvSavePath, .CsvSavePath2, .hl7SavePath, .TermId}
                ' COUNT(*) always returns one row holding a single number, so reading Rows(0)(0)
                ' is valid even when no row matches.
                Dim dt As DataTable = DB.GetDataTable("SELECT COUNT(*) FROM INF_KARTE_OPTION WHERE TERM_ID = ?", New Object() {.TermId})
                ' For example, a count of 1 updates the existing terminal row and 0 inserts a new
                ' one, so each TERM_ID ends up with exactly one row.
                If CInt(dt.Rows(0)(0)) > 0 Then
                    DB.ExecuteSQL("UPDATE INF_KARTE_OPTION SET KNJ_DBPATH = ?, KNJ_TBL_NAME = ?, KNJ_DBTYPE = ?, KNJ_SERVER = ?, KNJ_DBNAME = ?, KNJ_USER = ?, KNJ_PASS = ?," _
                                  & " KARTE_OPTION = ?, CSV_OUTPUT_FLG = ?, CSV_OUTPUT_FLG2 = ?, HL7_OUTPUT_FLG = ?, CSV_SAVE_PATH = ?, CSV_SAVE_PATH2 = ?, HL7_SAVE_PATH = ?" _
                                  & " WHERE TERM_ID = ?", values)
                Else
                    DB.ExecuteSQL("INSERT INTO INF_KARTE_OPTION (KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE, KNJ_SERVER, KNJ_DBNAME, KNJ_USER, KNJ_PASS," _
                                  & " KARTE_OPTION, CSV_OUTPUT_FLG, CSV_OUTPUT_FLG2, HL7_OUTPUT_FLG, CSV_SAVE_PATH, CSV_SAVE_PATH2, HL7_SAVE_PATH, TERM_ID)" _
                                  & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", values)
                End If
            End With
        End Sub
    End Class
End Namespace
