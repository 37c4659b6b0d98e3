Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' T_C48_SEND_INFO(職員向けダイエット機能：48時間チャレンジの送信情報)のテーブル作成と項目追加
    ''' </summary>
    Public Class DataCharengeSendInfoDao
        Inherits BaseDao

        Private DB As DBCommonVer2

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "T_C48_SEND_INFO"
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        Public Sub CreateTbl()
            ' TERM_ID and ID form the primary key, so two terminals can hold the same ID, but one
            ' terminal cannot hold it twice. Each check item pairs a LONG value with a FLOAT time.
            ' Items 07_1 to 07_5 also carry a text of up to 100 characters. STATUS and
            ' SEND_DATETIME follow the doctor's memo.
            Dim sql = "CREATE TABLE T_C48_SEND_INFO (  " &
                      "TERM_ID TEXT(50)   " &
                      ",ID TEXT(14)  " &
                      ",PATIENT_ID TEXT(15)  " &
                      ",START_DATE TEXT(8)  " &
                      ",END_DATE TEXT(8)  " &
                      ",CHECK_01_1 LONG   " &
                      ",CHECK_01_1_TIME FLOAT  " &
                      ",CHECK_01_2 LONG  " &
                      ",CHECK_01_2_TIME FLOAT  " &
                      ",CHECK_02_1 LONG  " &
                      ",CHECK_02_1_TIME FLOAT  " &
                      ",CHECK_02_2 LONG  " &
                      ",CHECK_02_2_TIME FLOAT  " &
                      ",CHECK_03_1 LONG  " &
                      ",CHECK_03_1_TIME FLOAT  " &
                      ",CHECK_03_2 LONG  " &
                      ",CHECK_03_2_TIME FLOAT  " &
                      ",CHECK_04 LONG  " &
                      ",CHECK_04_TIME FLOAT  " &
                      ",CHECK_05 LONG  " &
                      ",CHECK_05_TIME FLOAT  " &
                      ",CHECK_06 LONG  " &
                      ",CHECK_06_TIME FLOAT  " &
                      ",CHECK_07_1 LONG  " &
                      ",CHECK_07_1_TEXT TEXT(100)  " &
                      ",CHECK_07_1_TIME FLOAT  " &
                      ",CHECK_07_2 LONG  " &
                      ",CHECK_07_2_TEXT TEXT(100)  " &
                      ",CHECK_07_2_TIME FLOAT  " &
                      ",CHECK_07_3 LONG  " &
                      ",CHECK_07_3_TEXT TEXT(100)  " &
                      ",CHECK_07_3_TIME FLOAT  " &
                      ",CHECK_07_4 LONG  " &
                      ",CHECK_07_4_TEXT TEXT(100)  " &
                      ",CHECK_07_4_TIME FLOAT  " &
                      ",CHECK_07_5 LONG  " &
                      ",CHECK_07_5_TEXT TEXT(100)  " &
                      ",CHECK_07_5_TIME FLOAT  " &
                      ",DOCT_MEMO TEXT(250)  " &
                      ",STATUS LONG  " &
                      ",SEND_DATETIME TEXT(14)  " &
                      ", CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID, ID) )"
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 指定カラムの型をFLOATに変更
        ''' </summary>
        Public Sub AlterFloatColumn(ByVal prmColumnName As String)
            ' Changes the type of an existing column in place, in the non-SQL Server form only.
            Dim sql As String = "ALTER TABLE T_C48_SEND_INFO ALTER COLUMN " & prmColumnName & " FLOAT "
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 文字列カラム追加(SQLServerはnvarchar)
        ''' </summary>
        Public Sub addTxtColumn(ByVal prmColumnName As String, ByVal prmLength As Integer, Optional ByVal isSqlserver As Boolean = False)
            ' Example: ("NOTE", 30) gives "ALTER TABLE T_C48_SEND_INFO ADD COLUMN NOTE TEXT(30)".
            ' With isSqlserver, the replacements give "ALTER TABLE T_C48_SEND_INFO ADD  NOTE
            ' nvarchar(30)".
            Dim sql As String = "ALTER TABLE T_C48_SEND_INFO ADD COLUMN " & prmColumnName & " TEXT(" & prmLength & ")"
            If isSqlserver Then
                sql = sql.Replace("COLUMN", "").Replace("TEXT", "nvarchar")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 登録順カラム(REGIST_SEQ)追加
        ''' </summary>
        Public Sub AddColumnRegistSeq(Optional ByVal isSqlserver As Boolean = False)
            ' With isSqlserver the statement becomes "ALTER TABLE T_C48_SEND_INFO ADD  REGIST_SEQ
            ' int". The column must exist before NumberingRegistSeq runs.
            Dim sql As String = "ALTER TABLE T_C48_SEND_INFO ADD COLUMN REGIST_SEQ LONG"
            If isSqlserver Then
                sql = sql.Replace("COLUMN", "").Replace("LONG", "int")
            End If
            DB.ExecuteSQL(sql, False)
        End Sub

        ''' <summary>
        ''' 既存行にIDの順で登録順(1から)を振る
        ''' </summary>
        Public Sub NumberingRegistSeq()
            ' Rows are sorted by ID, then by TERM_ID, so numbering follows ID across terminals.
            ' Example: keys (T1,B), (T2,A) and (T1,A) become (T1,A)=1, (T2,A)=2 and (T1,B)=3.
            Dim dt As DataTable = DB.GetDataTable("SELECT TERM_ID, ID FROM T_C48_SEND_INFO ORDER BY ID, TERM_ID", False)
            For i As Integer = 0 To dt.Rows.Count - 1
                ' One UPDATE per row, matched on the full key. A second run numbers every row
                ' again from 1 in the same order.
                DB.ExecuteSQL("UPDATE T_C48_SEND_INFO SET REGIST_SEQ = ? WHERE TERM_ID = ? AND ID = ?",
                              New Object() {i + 1, dt.Rows(i)("TERM_ID"), dt.Rows(i)("ID")})
            Next
        End Sub
    End Class
End Namespace
