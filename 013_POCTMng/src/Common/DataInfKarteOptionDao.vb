' Reads and creates the per-terminal row of INF_KARTE_OPTION, keyed by TERM_ID, and keeps the
' loaded row as an InfkarteOption record. LoadByTemId queries the row and hands the table to
' ConvertDataTbale, which builds the record from the first row and fills gaps from DataMasterDao
' and DataEnvironmentDao. The result is kept in _record for GetRecord, and setRecord can replace
' it without touching the database. InitRegist builds a default record for the current machine
' name and writes it through Insert. Every value placed into SQL text passes through EscapeSql
' first.
Imports POCTMng.Common
Imports System.Data.SqlClient


Namespace Common
''' <summary>
''' Data access for INF_KARTE_OPTION built on BaseDao; each instance holds at most one loaded record
''' at a time.
''' </summary>
Public Class DataInfKarteOptionDao
    Inherits BaseDao

    ''' <summary>
    ''' Used when the stored KNJ_DBTYPE is empty or cannot be read, and in the row that InitRegist
    ''' creates.
    ''' </summary>
    Public Const DEF_KNJ_DBTYPE As String = "0"  '０：SQLSERVER、１：ORACLE 
    ''' <summary>
    ''' Fallback folder for all three save paths after a read error, and in new rows; it ends in a
    ''' backslash, so a file name can be appended without adding a separator.
    ''' </summary>
    Public Const InitSavePath As String = "C:\SMBGViewer\SaveData\"
    ''' <summary>
    ''' Written to SocketPoctSend when the column is absent or empty, and in new rows.
    ''' </summary>
    Public Const DEF_SOCKET_POCT_SEND As String = "0"  '０：非自動配信機能使用しない、1:自動配信機能使用する

    '内部メンバー宣言
    Private _record As InfkarteOption = Nothing

#Region "テーブル項目"

    ''' <summary>
    ''' Plain holder for one INF_KARTE_OPTION row; every column is kept as a string, so the flags
    ''' are the text "0" or "1", not numbers.
    ''' </summary>
    Public Class InfkarteOption
        Private _TermId As String       '端末ID
        Private _KnjDbPath As String
        Private _KnjTblName As String
        Private _KnjDbtype As String   '基幹DBタイプ
        Private _KnjServer As String              '基幹DBサーバー
        Private _KnjDbname As String              '基幹DB名
        Private _KnjUser As String                '基幹DBユーザー
        Private _KnjPass As String                '基幹DBパスワード
        Private _KarteOption As String            'カルテオプション0:なし、1:あり
        Private _CsvOutputFlg As String           'CSV出力フラグ0:なし、1:あり
        Private _CsvOutputFlg2 As String           'CSV出力フラグ0:なし、1:あり
        Private _Hl7OutputFlg As String           'HL7出力フラグ0:なし、1:あり
        Private _CsvSavePath As String            'CSV保存パス
        Private _CsvSavePath2 As String   'CSV保存パス2
        Private _hl7SavePath As String   'HL7保存パス
        Private _SocketPoctSend As String   'ソケット自動配信機能0:使用しない、1:使用する
        ''' <summary>
        ''' Matched against TERM_ID when loading; InitRegist fills it with the machine name.
        ''' </summary>
        Public Property TermId() As String
            Get
                TermId = _TermId
            End Get
            Set(value As String)
                _TermId = value
            End Set
        End Property
        Public Property KnjDbPath() As String
            Get
                Return _KnjDbPath
            End Get
            Set(value As String)
                _KnjDbPath = value
            End Set
        End Property
        Public Property KnjTblName() As String
            Get
                Return _KnjTblName
            End Get
            Set(value As String)
                _KnjTblName = value
            End Set
        End Property
        Public Property KnjDbtype() As String
            Get
                Return _KnjDbtype
            End Get
            Set(value As String)
                _KnjDbtype = value
            End Set
        End Property

        Public Property KnjServer() As String
            Get
                KnjServer = _KnjServer
            End Get
            Set(value As String)
                _KnjServer = value
            End Set
        End Property

        Public Property KnjDbname() As String
            Get
                KnjDbname = _KnjDbname
            End Get
            Set(value As String)
                _KnjDbname = value
            End Set
        End Property

        Public Property KnjUser() As String
            Get
                KnjUser = _KnjUser
            End Get
            Set(value As String)
                _KnjUser = value
            End Set
        End Property

        Public Property KnjPass() As String
            Get
                KnjPass = _KnjPass
            End Get
            Set(value As String)
                _KnjPass = value
            End Set
        End Property

        Public Property KarteOption() As String
            Get
                KarteOption = _KarteOption
            End Get
            Set(value As String)
                _KarteOption = value
            End Set
        End Property

        Public Property CsvOutputFlg() As String
            Get
                CsvOutputFlg = _CsvOutputFlg
            End Get
            Set(value As String)
                _CsvOutputFlg = value
            End Set
        End Property

        Public Property CsvOutputFlg2() As String
            Get
                CsvOutputFlg2 = _CsvOutputFlg2
            End Get
            Set(value As String)
                _CsvOutputFlg2 = value
            End Set
        End Property

        Public Property Hl7OutputFlg() As String
            Get
                Hl7OutputFlg = _Hl7OutputFlg
            End Get
            Set(value As String)
                _Hl7OutputFlg = value
            End Set
        End Property

        Public Property CsvSavePath() As String
            Get
                CsvSavePath = _CsvSavePath
            End Get
            Set(value As String)
                _CsvSavePath = value
            End Set
        End Property

        Public Property CsvSavePath2() As String
            Get
                CsvSavePath2 = _CsvSavePath2
            End Get
            Set(value As String)
                _CsvSavePath2 = value
            End Set
        End Property
        Public Property hl7SavePath() As String
            Get
                Return _hl7SavePath
            End Get
            Set(value As String)
                _hl7SavePath = value
            End Set
        End Property
        Public Property SocketPoctSend() As String
            Get
                Return _SocketPoctSend
            End Get
            Set(value As String)
                _SocketPoctSend = value
            End Set
        End Property
    End Class
#End Region

    'データ取得
    Public Function GetRecord() As InfkarteOption
        ' Returns whatever the last LoadByTemId or setRecord stored, and Nothing before either has
        ' been called.
        Return Me._record
    End Function
    'データセット
    Public Sub LoadByTemId(ByVal prmTermId As String)
        ' Replaces _record on every call. When no row matches prmTermId the record becomes
        ' Nothing, so GetRecord then returns Nothing instead of the previously loaded terminal's
        ' data.
        Dim sql As String = ""
        Dim dt As DataTable

        'SQL文生成
        sql = "SELECT * FROM INF_KARTE_OPTION WHERE TERM_ID='" & EscapeSql(prmTermId) & "'"

        '取得したデータをデータテーブルへセット
        dt = My.Application.DB.GetDataTable(sql)

        '取得したレコードをクラス変数にセット
        Me._record = ConvertDataTbale(dt)

    End Sub

    ''' <summary>
    ''' Counts the matching rows instead of fetching them. COUNT(*) gives exactly one row even when
    ''' nothing matches, so Rows(0) exists whenever a table comes back. Returns False when the count
    ''' is zero or the table is Nothing.
    ''' </summary>
    Public Function IsExists(ByVal prmTermId As String) As Boolean
        Dim sql As String = ""
        Dim dt As New DataTable

        sql = " SELECT COUNT(*) FROM INF_KARTE_OPTION "
        sql &= " WHERE TERM_ID ='" & EscapeSql(prmTermId) & "' "

        dt = My.Application.DB.GetDataTable(sql)
        If Not dt Is Nothing Then
            If Text.NullConvertZero(dt.Rows(0)(0)) > 0 Then
                Return True
            End If
        End If

        Return False

    End Function

    'データテーブルをレコードに変換
    Private Function ConvertDataTbale(ByVal prmDt As DataTable) As InfkarteOption
        ' Stays Nothing when the table has no rows, and that Nothing is what LoadByTemId stores.
        Dim rec As InfkarteOption = Nothing

        ' Only the first row is read; any further rows are ignored.
        If prmDt.Rows.Count > 0 Then

            rec = New InfkarteOption
            ' These three reads sit outside the Try, so a missing TERM_ID, KNJ_DBPATH or
            ' KNJ_TBL_NAME column throws out of the method instead of falling back to defaults.
            rec.TermId = Text.NullConvert(prmDt.Rows(0)("TERM_ID"))
            rec.KnjDbPath = Text.NullConvert(prmDt.Rows(0)("KNJ_DBPATH"))
            rec.KnjTblName = Text.NullConvert(prmDt.Rows(0)("KNJ_TBL_NAME"))

            '項目に追加_ADD_201811 Start -------------------------------------------
            Try
                ' Reading a column the table lacks makes the DataRow indexer throw, which jumps to
                ' the Catch below. Properties assigned before the failing column keep their
                ' values.
                rec.KnjDbtype = Text.NullConvert(prmDt.Rows(0)("KNJ_DBTYPE")) '基幹DBタイプ
                rec.KnjServer = Text.NullConvert(prmDt.Rows(0)("KNJ_SERVER")) '基幹DBサーバー
                rec.KnjDbname = Text.NullConvert(prmDt.Rows(0)("KNJ_DBNAME")) '基幹DB名
                rec.KnjUser = Text.NullConvert(prmDt.Rows(0)("KNJ_USER")) '基幹DBユーザー
                rec.KnjPass = Text.NullConvert(prmDt.Rows(0)("KNJ_PASS")) '基幹DBパスワード

                rec.KarteOption = Text.NullConvert(prmDt.Rows(0)("KARTE_OPTION")) 'カルテオプション0:なし、1:あり
                rec.CsvOutputFlg = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG")) 'CSV出力フラグ0:なし、1:あり
                rec.CsvOutputFlg2 = Text.NullConvert(prmDt.Rows(0)("CSV_OUTPUT_FLG2")) 'CSV出力フラグ0:なし、1:あり
                rec.Hl7OutputFlg = Text.NullConvert(prmDt.Rows(0)("HL7_OUTPUT_FLG")) 'HL7出力フラグ0:なし、1:あり
                rec.CsvSavePath = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH")) 'CSV保存パス
                rec.CsvSavePath2 = Text.NullConvert(prmDt.Rows(0)("CSV_SAVE_PATH2")) 'CSV保存パス2
                rec.hl7SavePath = Text.NullConvert(prmDt.Rows(0)("HL7_SAVE_PATH")) 'HL7保存パス

                ' Has its own Try, so a missing SOCKET_POCT_SEND column only leaves this property
                ' Nothing and does not throw away the columns already read.
                Try
                    rec.SocketPoctSend = Text.NullConvert(prmDt.Rows(0)("SOCKET_POCT_SEND"))
                Catch ex As Exception

                End Try


                'ソケット自動配信機能0:使用しない、1:使用する
                If rec.SocketPoctSend = "" Then
                    ' In VB string comparison Nothing equals "", so both a missing column and an
                    ' empty value end up here and become "0".
                    rec.SocketPoctSend = DEF_SOCKET_POCT_SEND
                End If
                ' An empty KNJ_DBTYPE means the row has no values in the added columns. The type
                ' gets its default, and the flags and paths are taken from the master and
                ' environment tables instead of from the row.
                If rec.KnjDbtype = "" Then
                    rec.KnjDbtype = DEF_KNJ_DBTYPE
                    Using masterDao As New DataMasterDao
                        masterDao.Load()
                        ' Only the first master record is used. With no master records, the flag
                        ' values read from the row stay.
                        If masterDao.GetRecordCount > 0 Then
                            Dim masterdao2 As DataMasterDao.DataMaster = masterDao.GetRecord(0)
                            rec.KarteOption = masterdao2.KarteOption
                            rec.CsvOutputFlg = masterdao2.CsvOutputFlg
                            rec.CsvOutputFlg2 = masterdao2.CsvOutputFlg2
                            rec.Hl7OutputFlg = masterdao2.Hl7OutputFlg
                            rec.hl7SavePath = masterdao2.Hl7SavePath
                        End If
                    End Using

                    '環境設定取得
                    Using EnvironmentDao As New DataEnvironmentDao
                        ' Looked up by the current machine name, not by prmTermId, so loading
                        ' another terminal's row still takes its paths from this computer's
                        ' environment record.
                        EnvironmentDao.LoadByTermId(Environment.MachineName)
                        If EnvironmentDao.GetRecordCount > 0 Then
                            Dim EnvironmentDao2 As DataEnvironmentDao.DataEnvironment = EnvironmentDao.GetRecord(0)
                            rec.CsvSavePath = EnvironmentDao2.CsvSavePath
                            rec.CsvSavePath2 = EnvironmentDao2.CsvSavePath2
                            ' Order matters for hl7SavePath: the master value is set first, and
                            ' the environment value overwrites it whenever an environment record
                            ' exists. Example: master gives A and environment gives B, so the
                            ' record ends with B; with no environment record it keeps A.
                            rec.hl7SavePath = EnvironmentDao2.Hl7SavePath
                        End If
                    End Using
                End If
            Catch ex As Exception
                ' Reached when any column read or lookup above throws. All flags and paths are
                ' first reset to the same defaults that InitRegist writes, then overridden by
                ' master and environment values in the same order as above. KnjServer, KnjDbname,
                ' KnjUser and KnjPass are not reset and keep whatever was read before the failure.
                rec.KnjDbtype = DEF_KNJ_DBTYPE
                rec.KarteOption = "0" 'カルテオプション0:なし、1:あり
                rec.CsvOutputFlg = "0"   'CSV出力フラグ0:なし、1:あり
                rec.CsvOutputFlg2 = "0"   'CSV出力フラグ0:なし、1:あり
                rec.Hl7OutputFlg = "0"   'HL7出力フラグ0:なし、1:あり
                rec.CsvSavePath = InitSavePath  'CSV保存パス
                rec.CsvSavePath2 = InitSavePath  'CSV保存パス
                rec.hl7SavePath = InitSavePath  'HL7保存パス
                rec.SocketPoctSend = DEF_SOCKET_POCT_SEND  'ソケット自動配信機能0:使用しない、1:使用する

                'マスタテーブル取得
                Using masterDao As New DataMasterDao
                    ' Unlike the lookups in the Try branch, a failure here is not caught, so it
                    ' leaves the method and reaches LoadByTemId's caller.
                    masterDao.Load()
                    If masterDao.GetRecordCount > 0 Then
                        Dim masterdao2 As DataMasterDao.DataMaster = masterDao.GetRecord(0)
                        rec.KarteOption = masterdao2.KarteOption
                        rec.CsvOutputFlg = masterdao2.CsvOutputFlg
                        rec.CsvOutputFlg2 = masterdao2.CsvOutputFlg2
                        rec.Hl7OutputFlg = masterdao2.Hl7OutputFlg
                        rec.hl7SavePath = masterdao2.Hl7SavePath
                    End If
                End Using

                '環境設定取得
                Using EnvironmentDao As New DataEnvironmentDao
                    EnvironmentDao.LoadByTermId(Environment.MachineName)
                    If EnvironmentDao.GetRecordCount > 0 Then
                        Dim EnvironmentDao2 As DataEnvironmentDao.DataEnvironment = EnvironmentDao.GetRecord(0)
                        rec.CsvSavePath = EnvironmentDao2.CsvSavePath
                        rec.CsvSavePath2 = EnvironmentDao2.CsvSavePath2
                        rec.hl7SavePath = EnvironmentDao2.Hl7SavePath
                    End If
                End Using
            End Try
            '項目に追加_ADD_201811 End   -------------------------------------------
        End If

        Return rec

    End Function
    'レコードを設定
    Public Sub setRecord(prmRecord As InfkarteOption)
        ' Only swaps the in-memory record; nothing is written to INF_KARTE_OPTION.
        Me._record = prmRecord
    End Sub

    Public Sub InitRegist()
        ' Builds a default row for this computer and inserts it straight away. No existence check
        ' is made here; IsExists can be called with Environment.MachineName beforehand.
        Dim rec As New InfkarteOption
        rec.TermId = Environment.MachineName
        rec.KnjDbtype = DEF_KNJ_DBTYPE   '０：SQLSERVER、１：ORACLE 
        rec.KnjServer = ""  '基幹DBサーバー
        rec.KnjDbname = ""  '基幹DB名
        rec.KnjUser = ""   '基幹DBユーザー
        rec.KnjPass = ""  '基幹DBパスワード
        rec.KarteOption = "0" 'カルテオプション0:なし、1:あり
        rec.CsvOutputFlg = "0"   'CSV出力フラグ0:なし、1:あり
        rec.CsvOutputFlg2 = "0"   'CSV出力フラグ0:なし、1:あり
        rec.Hl7OutputFlg = "0"   'HL7出力フラグ0:なし、1:あり
        rec.CsvSavePath = InitSavePath  'CSV保存パス
        rec.CsvSavePath2 = InitSavePath  'CSV保存パス
        rec.hl7SavePath = InitSavePath  'HL7保存パス
        rec.SocketPoctSend = DEF_SOCKET_POCT_SEND  'ソケット自動配信機能0:使用しない、1:使用する

        Insert(rec)
    End Sub

    Private Sub Insert(prmRec As InfkarteOption)
        ' The column list and the value list are built in the same order. A new column has to be
        ' added to both at matching positions, or values are stored under the wrong columns.
        Dim sqlStr As String = ""
        With prmRec
            sqlStr = "INSERT INTO INF_KARTE_OPTION ("
            sqlStr &= "  TERM_ID"
            sqlStr &= " ,KNJ_DBPATH"
            sqlStr &= " ,KNJ_TBL_NAME"
            sqlStr &= " ,KNJ_DBTYPE"
            sqlStr &= " ,KNJ_SERVER"
            sqlStr &= " ,KNJ_DBNAME"
            sqlStr &= " ,KNJ_USER"
            sqlStr &= " ,KNJ_PASS"

            sqlStr &= " ,KARTE_OPTION" 'カルテオプション0:なし、1:あり
            sqlStr &= " ,CSV_OUTPUT_FLG"           'CSV出力フラグ0:なし、1:あり
            sqlStr &= " ,CSV_OUTPUT_FLG2"           'CSV出力フラグ0:なし、1:あり
            sqlStr &= " ,HL7_OUTPUT_FLG"
            sqlStr &= " ,CSV_SAVE_PATH"            'CSV保存パス
            sqlStr &= " ,CSV_SAVE_PATH2"            'CSV保存パス
            sqlStr &= " ,HL7_SAVE_PATH"            'HL7保存パス
            sqlStr &= " ,SOCKET_POCT_SEND"
            sqlStr &= " ) VALUES ( "
            ' Every value, flags included, is written as a quoted string literal after passing
            ' through EscapeSql.
            sqlStr &= " '" & EscapeSql(.TermId) & "'"
            sqlStr &= ", '" & EscapeSql(.KnjDbPath) & "'"
            sqlStr &= ", '" & EscapeSql(.KnjTblName) & "'"

            sqlStr &= ", '" & EscapeSql(.KnjDbtype) & "'"   '０：SQLSERVER、１：ORACLE 
            sqlStr &= ", '" & EscapeSql(.KnjServer) & "'"       '基幹DBサーバー
            sqlStr &= ", '" & EscapeSql(.KnjDbname) & "'"       '基幹DB名
            sqlStr &= ", '" & EscapeSql(.KnjUser) & "'"         '基幹DBユーザー
            sqlStr &= ", '" & EscapeSql(.KnjPass) & "'"         '基幹DBパスワード

            sqlStr &= ", '" & EscapeSql(.KarteOption) & "'"      'カルテオプション0:なし、1:あり
            sqlStr &= ", '" & EscapeSql(.CsvOutputFlg) & "'"        'CSV出力フラグ0:なし、1:あり
            sqlStr &= ", '" & EscapeSql(.CsvOutputFlg2) & "'"        'CSV出力フラグ0:なし、1:あり
            sqlStr &= ", '" & EscapeSql(.Hl7OutputFlg) & "'"        'HL7出力フラグ0:なし、1:あり
            sqlStr &= ", '" & EscapeSql(.CsvSavePath) & "'"         'CSV保存パス
            sqlStr &= ", '" & EscapeSql(.CsvSavePath2) & "'"         'CSV保存パス
            sqlStr &= ", '" & EscapeSql(.hl7SavePath) & "'"         'HL7保存パス
            sqlStr &= ", '" & EscapeSql(.SocketPoctSend) & "'"
            sqlStr &= " ) "

            ' Runs at once through the application's shared DB object; no result is examined here.
            My.Application.DB.ExecuteSQL(sqlStr)
        End With

    End Sub

    'SQL文字列リテラル用に単一引用符をエスケープ
    Private Function EscapeSql(ByVal prmValue As String) As String
        ' Doubles each single quote so the value stays inside its quoted literal, for example ab'c
        ' becomes ab''c. No other characters are changed.
        Return Replace(prmValue, "'", "''")
    End Function


End Class
End Namespace
