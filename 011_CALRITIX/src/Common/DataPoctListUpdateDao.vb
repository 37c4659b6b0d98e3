' Treats the POCT_LIST_UPDATE table as holding one row of update time, terminal ID and timestamp.
' Load reads all rows into _List and GetRecord returns the first, so check GetRecordcount before
' calling GetRecord. Writes go through setRecord and then Regist: Regist inserts when the table is
' empty and otherwise runs an UPDATE with no WHERE clause, which overwrites every row. InitRegist
' inserts the starting row inside its own transaction.
Imports CALRITIX.Common
Imports CALRITIX.Common.DB

Namespace Common

    ''' <summary>
    ''' POCT判定区分取得テーブルのDAO
    ''' </summary>
    Public Class DataPoctListUpdateDao
        Inherits BaseDao

        ''' <summary>
        ''' POCT判定区分取得テーブルのレコードクラス
        ''' </summary>
        Public Class Record
            ''' <summary>更新時刻</summary>
            Public Property Update_Time As String
            ''' <summary>更新端末ID</summary>
            Public Property UpdateTermId As String
            ''' <summary>更新時刻</summary>
            Public Property UpdateTimestamp As String
        End Class

        ''' <summary>POCT判定区分取得テーブルのレコードコレクション</summary>
        Private _List As New List(Of Record)
        ''' <summary>POCT判定区分取得テーブルのレコード</summary>
        Private _Record As New Record

#Region "初期処理"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "POCT_LIST_UPDATE"
        End Sub

        ''' <summary>
        ''' Counts the rows read by the last Load; this is zero before any Load, because _List
        ''' starts empty.
        ''' </summary>
        Public Function GetRecordcount() As Integer
            Return _List.Count
        End Function

        ''' <summary>
        ''' Takes the first element of _List. With no rows loaded this throws
        ''' ArgumentOutOfRangeException. With several rows, which one comes first depends on the
        ''' unordered SELECT in Load.
        ''' </summary>
        Public Function GetRecord() As Record
            Return _List(0)
        End Function
#End Region
#Region "取得系"
        ''' <summary>
        ''' POCT判定区分取得テーブルの取得処理
        ''' </summary>
        Public Sub Load()
            Dim dt As DataTable
            Dim strSql As String = ""

            strSql = "SELECT * FROM " & _TableName
            dt = DB.GetDataTable(strSql)
            ' An empty result clears _List, so GetRecordcount reports zero.
            If dt.Rows.Count > 0 Then
                ' ConvertDataTable builds a new list, so a reference taken from an earlier Load
                ' keeps its old contents.
                _List = ConvertDataTable(dt)
            Else
                _List = New List(Of Record)
            End If
        End Sub

        ''' <summary>
        ''' データテーブルをPOCT判定区分取得テーブルのレコードコレクションに変換する
        ''' </summary>
        Private Function ConvertDataTable(prmDt As DataTable) As List(Of Record)
            ' Maps each row by column name. A missing column makes the DataRow indexer throw, and
            ' the exception leaves Load, which has no handler.
            Dim recList As New List(Of Record)

            For i As Integer = 0 To prmDt.Rows.Count - 1 Step 1
                With prmDt
                    Dim rec As New Record()
                    rec.Update_Time = NullConvertNothing(.Rows(i)("UPDATE_TIME"))
                    rec.UpdateTermId = NullConvertNothing(.Rows(i)("UPDATE_TERM_ID"))
                    rec.UpdateTimestamp = NullConvertNothing(.Rows(i)("UPDATE_TIMESTAMP"))
                    recList.Add(rec)
                End With
            Next
            Return recList
        End Function
#End Region
#Region "レコードの設定"
        ''' <summary>
        ''' POCT判定区分取得テーブルのレコードを設定する。
        ''' </summary>
        ''' <param name="prmRecord">レコード</param>
        Public Sub setRecord(prmRecord As Record)
            ' Stores the reference without copying it, so Regist writes whatever this object holds
            ' when Regist runs. If setRecord is never called, Regist writes a new Record whose
            ' fields are all unset.
            _Record = prmRecord
        End Sub
#End Region
#Region "登録"
        ''' <summary>
        ''' POCT判定区分取得テーブル登録処理
        ''' </summary>
        Public Function Regist() As Boolean
            ' isExist decides between update and insert. Any exception from the check or the write
            ' becomes False, so the caller gets no detail about the failure.
            Try
                If isExist(_Record) = True Then
                    update(_Record)
                Else
                    insert(_Record)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region
#Region "補助系処理"
        ''' <summary>
        ''' 対象レコードの存在チェック
        ''' </summary>
        Private Function isExist(prmRec As Record) As Boolean
            Dim retBln As Boolean = False
            Try
                Dim dt As DataTable
                ' prmRec is not used in the query. If the query throws, the exception passes to
                ' Regist, which returns False.
                Dim strSql As String = "SELECT * FROM " & _TableName

                dt = DB.GetDataTable(strSql) '履歴の複数返還

                ' True as soon as the table has any row, whatever that row contains.
                If dt.Rows.Count > 0 Then
                    retBln = True
                End If
                Return retBln
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' POCT判定区分取得テーブルの登録処理
        ''' </summary>
        ''' <remarks>テーブルが空の場合</remarks>
        Private Sub insert(prmRec As Record)
            ' Each value passes through DB.ConvertStr and is quoted as a string literal, so all
            ' three columns receive text.
            Dim strSql As String = "INSERT INTO  " & _TableName & " ("
            strSql &= " UPDATE_TIME   "
            strSql &= " ,UPDATE_TERM_ID   "
            strSql &= " ,UPDATE_TIMESTAMP   "

            strSql &= " ) VALUES ("
            strSql &= " '" & DB.ConvertStr(prmRec.Update_Time) & "'"
            strSql &= " ,'" & DB.ConvertStr(prmRec.UpdateTermId) & "'"
            strSql &= " ,'" & DB.ConvertStr(prmRec.UpdateTimestamp) & "'"
            strSql &= " ) "
            DB.ExecuteSQL(strSql)
        End Sub

        ''' <summary>
        ''' POCT判定区分取得テーブルの更新処理
        ''' </summary>
        ''' <remarks>テーブルにレコードが存在する場合</remarks>
        Private Sub update(prmRec As Record)
            ' With no WHERE clause, every existing row gets the same three values, so multiple
            ' rows stay identical.
            Dim strSql As String = "UPDATE " & _TableName
            strSql &= " SET "
            strSql &= " UPDATE_TIME='" & DB.ConvertStr(prmRec.Update_Time) & "'"
            strSql &= " ,UPDATE_TERM_ID='" & DB.ConvertStr(prmRec.UpdateTermId) & "'"
            strSql &= " ,UPDATE_TIMESTAMP='" & DB.ConvertStr(prmRec.UpdateTimestamp) & "'"
            DB.ExecuteSQL(strSql)
        End Sub

#End Region
        ''' <summary>
        ''' POCT判定区分取得テーブルの更新処理
        ''' </summary>
        ''' <remarks>テーブルにレコードの初期登録</remarks>
        Public Sub InitRegist()
            ' The transaction makes the initial insert all-or-nothing. A failure is rolled back
            ' and swallowed, so the caller cannot tell whether the row was added.
            DB.BeginTransaction()
            Try
                ' Only Update_Time is set; the terminal ID and timestamp stay unset on the new
                ' Record.
                Dim rec As New Record()
                rec.Update_Time = "030000"
                insert(rec)
                DB.CommitTransaction()
            Catch ex As Exception
                DB.RollbackTransaction()
            End Try
        End Sub

        ''' <summary>
        ''' レコードの削除
        ''' </summary>
        ''' <returns>削除件数</returns>
        Public Function DeleteData() As Integer

            ' Clears the whole table and returns DB.ExecuteSQLCount after the statement, or -1 on
            ' an exception. _List is unchanged until the next Load.
            Try
                Dim ret As Integer = 0

                Dim sql As String = ""
                sql = "DELETE FROM " & _TableName

                DB.ExecuteSQL(sql)

                ret = DB.ExecuteSQLCount

                Return ret

            Catch ex As Exception
                Return -1
            End Try

        End Function

    End Class

End Namespace
