' Loads the option row for one terminal from the INF_KARTE_OPTION table through the DBCommon
' handle given to the constructor, and keeps it as an InfkarteOption record. LoadByTemId must run
' first. GetRecord then returns the stored record, which is Nothing before any load and becomes
' Nothing again when a load finds no row. Columns missing from the table are filled with fixed
' defaults instead of failing the load.
Namespace Common
    Public Class DataInfKarteOptionDao
        Inherits BaseDao

        ''' <summary>
        ''' Default KNJ_DBTYPE, used when the column is empty or missing from the table.
        ''' </summary>
        Public Const DEF_KNJ_DBTYPE As String = "0"
        ''' <summary>
        ''' Default for all three save-path fields when the newer columns are absent.
        ''' </summary>
        Public Const InitSavePath As String = "C:\SMBGViewer\SaveData\"

        ''' <summary>
        ''' Holds one row's values, all as strings, with properties named after the table columns.
        ''' </summary>
        Public Class InfkarteOption
            Public Property TermId() As String
            Public Property KnjDbPath() As String
            Public Property KnjTblName() As String
            Public Property KnjDbtype() As String
            Public Property KnjServer() As String
            Public Property KnjDbname() As String
            Public Property KnjUser() As String
            Public Property KnjPass() As String
            Public Property KarteOption() As String
            Public Property CsvOutputFlg() As String
            Public Property CsvOutputFlg2() As String
            Public Property Hl7OutputFlg() As String
            Public Property CsvSavePath() As String
            Public Property CsvSavePath2() As String
            Public Property hl7SavePath() As String
        End Class

        ''' <summary>
        ''' Set only by LoadByTemId; each load replaces the previous record.
        ''' </summary>
        Private _record As InfkarteOption
        Public Sub New(ByVal prmDb As DBCommon)
            Me.DB = prmDb
        End Sub

        '選択された端末IDのオプション取得
        Public Function GetRecord() As InfkarteOption
            ' Returns the record from the last LoadByTemId call without querying again.
            Return Me._record
        End Function
        Public Sub LoadByTemId(ByVal prmTermId As String)
            Dim dt As DataTable
            Dim _strSQL As String = ""

            ' Single quotes in the terminal id are doubled so the id stays one SQL literal, e.g.
            ' A'1 becomes 'A''1'.
            _strSQL = "SELECT * FROM INF_KARTE_OPTION " + _
                "WHERE TERM_ID='" + Replace(prmTermId, "'", "''") + "'"
            dt = Me.DB.GetDataTable(_strSQL, False)
            Me._record = ConvertDataTbale(dt)
        End Sub


        'DataTable --> InfkarteOption
        Private Function ConvertDataTbale(ByVal prmDt As DataTable) As InfkarteOption
            Dim _result As InfkarteOption = Nothing
            ' An empty result leaves the record as Nothing; with several rows only the first is
            ' mapped.
            If prmDt.Rows.Count > 0 Then
                _result = New InfkarteOption

                _result.TermId = Text.NullConvert(prmDt.Rows(0)("TERM_ID"))
                _result.KnjDbPath = Text.NullConvert(prmDt.Rows(0)("KNJ_DBPATH"))
                _result.KnjTblName = Text.NullConvert(prmDt.Rows(0)("KNJ_TBL_NAME"))
                ' The columns from here on may be missing from the table; indexing a row by a
                ' missing column name throws, and the Catch fills in defaults.
                Try
                    _result.KnjDbtype = Text.NullConvert(prmDt.Rows(0)("KNJ_DBTYPE"))
                    ' An empty KNJ_DBTYPE value is treated like a missing one.
                    If _result.KnjDbtype = "" Then
                        _result.KnjDbtype = DEF_KNJ_DBTYPE
                    End If
                    _result.KnjServer = Text.NullConvert(prmDt.Rows(0)("KNJ_SERVER"))
                    _result.KnjDbname = Text.NullConvert(prmDt.Rows(0)("KNJ_DBNAME"))
                    _result.KnjUser = Text.NullConvert(prmDt.Rows(0)("KNJ_USER"))
                    _result.KnjPass = Text.NullConvert(prmDt.Rows(0)("KNJ_PASS"))

                    _result.KarteOption = Text.NullConvert(prmDt.Rows(0)("KARTE_OPTION"))
                    _result.CsvOutputFlg = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG"))
                    _result.CsvOutputFlg2 = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG2"))

                    _result.Hl7OutputFlg = Text.NullConvert(prmDt.Rows(0)("HL7_OUTPUT_FLG"))

                    _result.CsvSavePath = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH"))
                    _result.CsvSavePath2 = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH2"))
                    _result.hl7SavePath = Text.NullConvert(prmDt.Rows(0)("HL7_SAVE_PATH"))
                Catch ex As Exception
                    '新しく追加したカラムがない時には初期値をセットする
                    _result.KnjDbtype = DEF_KNJ_DBTYPE
                    ' The Catch overwrites KnjDbtype and the option fields even if some were read
                    ' before the failing column. KnjServer, KnjDbname, KnjUser and KnjPass are not
                    ' reset: they keep what was read before the failure, or stay Nothing.
                    _result.KarteOption = "0"
                    _result.CsvOutputFlg = "0"
                    _result.CsvOutputFlg2 = "0"
                    _result.Hl7OutputFlg = "0"
                    _result.CsvSavePath = InitSavePath
                    _result.CsvSavePath2 = InitSavePath
                    _result.hl7SavePath = InitSavePath
                End Try
            End If
            Return _result
        End Function

    End Class
End Namespace
