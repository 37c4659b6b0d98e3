' Schema upgrade helpers and schema probes for the database held in DB. The Make… and Alter…
' routines each open a DAO over the shared DB in a Using block, make one call to create a table or
' add or alter a column, and dispose the DAO at once. The probes (isExistsTable, isExistsColumn,
' isColumnLength, isColumnType, isColumnTypeDouble) run a small SELECT and read the result's
' column metadata or a single aggregate value. Apart from isExistPrimaryKey, each probe catches
' any exception, reports it through OutPutErr (all but isColumnType also write an action log) and
' returns its negative value, so a failed query reads the same as "absent" or "does not fit".
' AlterColCharLength uses isExistsTable as a guard before issuing its ALTER statement.
Imports LogLib
Imports System.Windows
Imports System.Windows.Media.Effects
Imports ADODB
Imports System

Partial Public Class DBVersionUp
    Implements IDisposable

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes every Dispose call after the first do nothing more than set the flag
        ' again.
        If Not disposedValue Then
            If disposing Then
            End If
        End If
        disposedValue = True
    End Sub

#Region "Db Ver 4 リファクタリング処理"
    Private Sub MakePatientLinkColumn()
        ' The DAO works on the caller's DB connection, and Using disposes the DAO as soon as the
        ' single column addition returns.
        Using dbDao As New Common.DataMasterDao(DB)
            dbDao.AddColumnPatientLink()
        End Using
    End Sub
#End Region

#Region "Db Ver 5 リファクタリング処理"
    Private Sub MakeCharengeSendInfo()
        Using dao As New Common.DataCharengeSendInfoDao(DB)
            dao.CreateTbl()
        End Using
    End Sub

    ''' <summary>
    ''' Only the column name is passed; the DAO decides which table is altered and to what type.
    ''' </summary>
    Private Sub AlterFloatColumn(ByVal prmColumnName As String)
        Using dao As New Common.DataCharengeSendInfoDao(DB)
            dao.AlterFloatColumn(prmColumnName)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' INF_AUTO_PRINT_TBLの枠組み作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeInfAutoPrint()

        ' Same pattern as the other Make… routines: a short-lived DAO makes one CreateTbl call on
        ' the shared connection.
        Using dao As New Common.DataAutoPrintDao(DB)
            dao.CreateTbl()
        End Using

    End Sub

    Private Sub MakeInfDocComment()

        Using dao As New Common.DataInfDocComment(DB)
            dao.CreateTbl()
        End Using

    End Sub

    Private Sub MakeInfOtherTiming()

        Using dao As New Common.DataInfCharengeTiming(DB)
            dao.CreateTbl()
        End Using

    End Sub

    ''' <summary>
    ''' テーブル存在チェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <returns>判定結果(TRUE:存在する, FALSE:存在しない)</returns>
    ''' <remarks></remarks>
    Private Function isExistsTable(strTableName As String) As Boolean

        Try
            ' Any exception from the lookup is logged and turned into False, so callers cannot
            ' tell a missing table from a failed query.
            Return DB.IsExistsTable(strTableName)

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.SMBG2Db, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' プライマリーキー存在チェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <returns>判定結果(TRUE:存在する, FALSE:存在しない)</returns>
    ''' <remarks></remarks>
    Private Function isExistPrimaryKey(strTableName) As Boolean

        Dim ret As Boolean = False

        ' Unlike the other probes there is no Try here, so an exception from the lookup reaches
        ' the caller.
        ret = DB.isExistPrimaryKey(strTableName)

        Return ret

    End Function

    ''' <summary>
    ''' カラム存在チェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <param name="strColumnName">チェック対象のカラム名</param>
    ''' <param name="WhereStr">条件文(省略可)</param>
    ''' <returns>判定結果(TRUE:存在する, FALSE:存在しない)</returns>
    ''' <remarks></remarks>
    Private Function isExistsColumn(strTableName As String, strColumnName As String,
                                   Optional WhereStr As String = "") As Boolean

        Dim strSQL As String

        ' TOP 1 keeps the query cheap, because only the result's column list is examined, not its
        ' rows.
        strSQL = "SELECT TOP 1 * FROM " & strTableName

        ' WhereStr is appended straight after the table name, so the caller must supply the
        ' leading space and keyword, e.g. " WHERE ID = 1".
        If WhereStr <> "" Then
            strSQL = strSQL & WhereStr
        End If

        Try
            Dim dt As DataTable = DB.GetDataTable(strSQL, False)
            Dim ret As Boolean = False
            For index = 0 To dt.Columns.Count - 1
                ' The first column whose name equals strColumnName ends the scan; if none matches,
                ' ret stays False.
                If dt.Columns(index).ColumnName = strColumnName Then
                    ret = True
                    Exit For
                End If
            Next
            Return ret

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.SMBG2Db, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' カラム存在/文字数チェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <param name="strColumnName">チェック対象のカラム名</param>
    ''' <param name="ColumnLength">チェック対象のカラム文字数</param>
    ''' <returns>判定結果(-1:文字数以内, 0:文字数超過/エラー)</returns>
    ''' <remarks></remarks>
    Private Function isColumnLength(strTableName As String, strColumnName As String, ColumnLength As Integer) As Integer

        Dim strSQL As String

        ' The query returns the length of the longest stored value, e.g. values "ab" and "abcde"
        ' give MAX_LENGTH 5.
        strSQL = "SELECT MAX(LEN(" & strColumnName & ")) AS MAX_LENGTH FROM " & strTableName

        Try
            Dim dt As DataTable = DB.GetDataTable(strSQL, False)
            Dim dr As DataRow = dt.Rows(0)

            ' NULL appears when the table is empty or every value is NULL, and counts as fitting.
            ' With ColumnLength 10, a maximum of 8 returns -1 and a maximum of 12 returns 0. The
            ' value -1 matches what True converts to as an Integer.
            If IsDBNull(dr("MAX_LENGTH")) OrElse dr("MAX_LENGTH") <= ColumnLength Then
                Return -1
            Else
                Return 0
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.SMBG2Db, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' カラムタイプチェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <param name="strColumnName">チェック対象のカラム名</param>
    ''' <param name="ColumnType">チェック対象のカラムタイプ</param>
    ''' <returns>判定結果(TRUE:タイプが同じ, FALSE:タイプが異なる)</returns>
    ''' <remarks></remarks>
    Private Function isColumnType(strTableName As String, strColumnName As String, ColumnType As String) As Boolean

        Dim strSQL As String

        strSQL = "SELECT TOP 1 " & strColumnName & " FROM " & strTableName

        Try
            Dim dt As DataTable = DB.GetDataTable(strSQL, False)
            ' The query selects only strColumnName, so column 0 is that column.
            Dim dc As DataColumn = dt.Columns(0)

            ' Only the first three letters of the .NET type name are compared, so ColumnType must
            ' be such a prefix: Int32 gives "Int", String gives "Str", Double gives "Dou".
            If (dc.DataType.Name.Substring(0, 3) = ColumnType) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Auto印刷対象項目追加(PDF)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeAutoPdfTargetColumn()

        ' Each of the four Auto-print column routines delegates to its own DataAutoPrintDao method
        ' and disposes the DAO right after.
        Using dao As New Common.DataAutoPrintDao(DB)
            dao.AddColumnPdfTarget()
        End Using

    End Sub

    ''' <summary>
    ''' Auto印刷対象PDFファイルパス追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeAutoPdPathColumn()

        Using dao As New Common.DataAutoPrintDao(DB)
            dao.AddColumnPdfPath()
        End Using

    End Sub

    ''' <summary>
    ''' Auto印刷対象項目追加(XPS)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeAutoXpsTargetColumn()

        Using dao As New Common.DataAutoPrintDao(DB)
            dao.AddColumnXpsTarget()
        End Using

    End Sub

    ''' <summary>
    ''' Auto印刷対象XPSファイルパス追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeAutoXpsPathColumn()

        Using dao As New Common.DataAutoPrintDao(DB)
            dao.AddColumnXpsPath()
        End Using

    End Sub

    ''' <summary>
    ''' カラムタイプチェック
    ''' </summary>
    ''' <param name="strTableName">チェック対象のテーブル名</param>
    ''' <param name="strColumnName">チェック対象のカラム名</param>
    ''' <returns>判定結果(TRUE:Double型, FALSE:Double型以外)</returns>
    ''' <remarks></remarks>
    Private Function isColumnTypeDouble(strTableName As String, strColumnName As String) As Boolean

        Dim strSQL As String

        strSQL = "SELECT TOP 1 " & strColumnName & " FROM " & strTableName

        Try
            Dim dt As DataTable = DB.GetDataTable(strSQL, False)
            Dim dc As DataColumn = dt.Columns(0)

            ' The full type name is compared, so Single or Decimal columns return False even
            ' though they hold fractional numbers.
            If dc.DataType.Name = "Double" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.SMBG2Db, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            My.Application.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error", ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 文字数を変更する
    ''' </summary>
    ''' <param name="prmTable">対象のテーブル名</param>
    ''' <param name="prmColName">対象のカラム名</param>
    ''' <param name="prmLen">文字数</param>
    ''' <remarks></remarks>
    Private Sub AlterColCharLength(prmTable As String, prmColName As String, prmLen As Integer)
        '指定されたカラムの属性を文字型にする
        Dim strSQL As String

        ' If the table is missing, or the existence check itself failed, the method returns
        ' without doing anything.
        If isExistsTable(prmTable) = False Then
            Exit Sub
        End If

        ' For example, prmTable "T", prmColName "C" and prmLen 50 build "ALTER TABLE T ALTER
        ' COLUMN C  VARCHAR(50)". isColumnLength can show beforehand whether the stored values fit
        ' prmLen.
        strSQL = "ALTER TABLE " & prmTable
        strSQL = strSQL & " ALTER COLUMN " & prmColName
        strSQL = strSQL & "  VARCHAR(" & prmLen & ")"
        ' There is no Try here, so a rejected ALTER propagates to the caller.
        DB.ExecuteSQL(strSQL, False)

    End Sub

#Region " IDisposable Support "
    ' Visual Basic はこのコードを正しく実装するために追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' The finalizer is suppressed because Dispose(True) has already run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
