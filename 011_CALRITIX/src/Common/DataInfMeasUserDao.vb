' Keeps an in-memory list of measurement-user rows read from the INF_MEAS_USER table, and writes
' single users back to that table. The Load methods run a SELECT, turn the DataTable into records
' through ConvertDataTable and replace the stored list; GetAll, GetRecordcount, GetRecord and
' setRecord then work on that list. Other lookups return a DataTable or a value without touching
' the list. Writes go through the private insert and update builders, and InsertData, UpdateData
' and DeleteByUserId each wrap their statement in a transaction on the shared DB object.
Option Explicit On
Option Compare Binary


Namespace Common
''' <summary>
''' 測定ユーザ情報用データクラス
''' </summary>
''' <remarks></remarks>
Public Class DataInfMeasUserDao
    Inherits BaseDao

    ''' <summary>
    ''' Stored by InsertData as the use period of every new user. As eight-character strings these
    ''' are the lowest and highest all-digit values, so any eight-digit date string compares between
    ''' them.
    ''' </summary>
    Private Const MC_USE_START_DATE As String = "00000000"
    Private Const MC_USE_END_DATE As String = "99999999"
    ''' <summary>データレコード</summary>
    ''' <remarks></remarks>
    Public Class DataInfMeasUser
        ''' <summary>
        ''' Every column is held as a String, including the date and time columns, so callers
        ''' compare and format them as text.
        ''' </summary>
        Public Property User_Id() As String
        Public Property User_Kananame() As String
        Public Property User_Name() As String
        Public Property User_Type() As String
        Public Property Last_Access_Datetime() As String
        Public Property Use_Start_Date() As String
        Public Property Use_End_Date() As String
        Public Property Update_Date() As String
    End Class

    ''' <summary>
    ''' Shared state for the accessors below; each Load method replaces the whole list instead of
    ''' appending to it.
    ''' </summary>
    Private DataInfMeasUsers As New List(Of DataInfMeasUser)

    'コンストラクタ
    Public Sub New(ByVal prmDB As DBCommon)
        ' DB is the connection used by every query here, and _TableName is concatenated into most
        ' of the SQL.
        DB = prmDB
        _TableName = "INF_MEAS_USER"
    End Sub

    ''' <summary>
    ''' データ参照メソッド
    ''' </summary>
    ''' <returns>データレコードのリスト</returns>
    ''' <remarks>全件取得する。</remarks>
    Public Function GetAll() As List(Of DataInfMeasUser)

        ' Returns the stored list itself, not a copy, so a caller that changes it changes what
        ' GetRecord and GetRecordcount see.
        Return DataInfMeasUsers

    End Function

    ''' <summary>
    ''' 格納レコード数取得関数
    ''' <returns>レコード数</returns>
    ''' <remarks></remarks>
    Public Function GetRecordcount() As Integer

        Return DataInfMeasUsers.Count

    End Function

    '    ''' <summary>
    '    ''' 格納されたレコードを取得する
    '    ''' </summary>
    '    ''' <param name="idx">インデックス</param>
    '    ''' <returns>データレコード</returns>
    '    ''' <remarks></remarks>
    Public Function GetRecord(idx As Object) As DataInfMeasUser

        ' The index is converted with CInt, so a numeric string such as "2" also works; an index
        ' outside 0 to GetRecordcount - 1 throws.
        Return DataInfMeasUsers(CInt(idx))

    End Function

    ''' <summary>
    ''' DBの情報を読込む
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load()

        Dim dtTable As DataTable
        Dim SQL As String = ""

        SQL = "SELECT * FROM " & _TableName
        dtTable = DB.GetDataTable(SQL)

        ' An empty result still yields a new empty list, so records from an earlier load are never
        ' left behind.
        If dtTable.Rows.Count > 0 Then
            DataInfMeasUsers = ConvertDataTable(dtTable)
        Else
            DataInfMeasUsers = New List(Of DataInfMeasUser)
        End If

    End Sub

    '    ''' <summary>
    '    ''' DBの情報を読込む
    '    ''' </summary>
    '    ''' <remarks></remarks>
    Public Sub LoadByUserID(ByVal User_ID As String)

        Dim dtTable As DataTable
        Dim SQL As String = ""

        SQL = "SELECT * FROM " & _TableName
        ' Doubling single quotes keeps the value inside the SQL literal; for example O'Neil is
        ' sent as 'O''Neil'.
        SQL = SQL & " WHERE USER_ID='" & Replace(User_ID, "'", "''") & "'"
        dtTable = DB.GetDataTable(SQL)

        If dtTable.Rows.Count > 0 Then
            DataInfMeasUsers = ConvertDataTable(dtTable)
        Else
            DataInfMeasUsers = New List(Of DataInfMeasUser)
        End If

    End Sub


    ''' <summary>
    ''' 測定ユーザ情報を読込む
    ''' </summary>
    ''' <param name="UserId">ユーザID</param>
    ''' <param name="UserName">ユーザ名</param>
    ''' <param name="ByotoId">病棟ID</param>
    ''' <remarks></remarks>
    Public Sub LoadNotPoctReserveMeasUser(ByVal UserId As String, ByVal UserName As String, ByVal ByotoId As String)
        Dim dtTable As DataTable
        Dim SQL As String = ""

        SQL += "SELECT * FROM INF_MEAS_USER "
        ' Keeps only users whose USER_ID has no row in POCT_RESERVE_MEAS_USER.
        SQL += " WHERE USER_ID NOT IN ( "
        SQL += "  SELECT USER_ID FROM POCT_RESERVE_MEAS_USER "
        ' With an empty ByotoId the subquery has no filter, so users reserved under any ByotoId
        ' are excluded. In VB, Nothing compares equal to String.Empty, so Nothing behaves the same
        ' way.
        If ByotoId <> String.Empty Then
            SQL += "  WHERE BYOTO_ID = '" & Replace(ByotoId, "'", "''") & "'"
        End If
        SQL += "   ) "

        Dim sqlWhere As String = String.Empty

        ' Each filter starts with " AND" because it is appended after the NOT IN condition. The
        ' trailing % makes it a prefix match, so UserId "12" matches "12" and "123".
        If UserId <> String.Empty Then
            sqlWhere += " AND USER_ID LIKE '" & Replace(UserId, "'", "''") & "%'"
        End If
        If UserName <> String.Empty Then
            sqlWhere += " AND USER_NAME LIKE '" & Replace(UserName, "'", "''") & "%'"
        End If

        SQL += sqlWhere

        dtTable = DB.GetDataTable(SQL)

        If dtTable.Rows.Count > 0 Then
            DataInfMeasUsers = ConvertDataTable(dtTable)
        Else
            DataInfMeasUsers = New List(Of DataInfMeasUser)
        End If

    End Sub


    ''' <summary>
    ''' PoctReserveMeasUser に存在しないMeasUser情報を読込む
    ''' </summary>
    ''' <param name="ByotoId">病棟ID</param>
    ''' <remarks></remarks>
    Public Function GetDataTablenotinPoctReserveMeasUser(ByVal ByotoId As String) As DataTable
        Try
            Dim dtTable As DataTable
            Dim SQL As String = ""

            SQL += "SELECT * FROM INF_MEAS_USER "
            SQL += " WHERE USER_ID NOT IN ( "
            SQL += "  SELECT USER_ID FROM POCT_RESERVE_MEAS_USER WHERE BYOTO_ID = '" & Replace(ByotoId, "'", "''") & "') "
            ' The most recently accessed users come first.
            SQL += " ORDER BY LAST_ACCESS_DATETIME DESC"

            dtTable = DB.GetDataTable(SQL)

            Return dtTable
        Catch ex As Exception
            ' Any failure gives Nothing rather than an exception, so callers must check for
            ' Nothing before reading rows.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' PoctReserveMeasUser に存在するMeasUser情報を読込む
    ''' </summary>
    ''' <param name="ByotoId">病棟ID</param>
    ''' <remarks></remarks>
    Public Function GetDataTableinPoctReserveMeasUser(ByVal ByotoId As String) As DataTable
        Try
            Dim dtTable As DataTable
            Dim SQL As String = ""

            SQL += "SELECT * FROM INF_MEAS_USER "
            ' Unlike the NOT IN query above, this one always filters by ByotoId, even when it is
            ' empty, and it sets no order.
            SQL += " WHERE USER_ID IN (SELECT USER_ID FROM POCT_RESERVE_MEAS_USER WHERE BYOTO_ID = '" & Replace(ByotoId, "'", "''") & "')"

            dtTable = DB.GetDataTable(SQL)

            Return dtTable
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 被験者情報のユーザ名を読込む(User_IDからUser_Name)
    ''' </summary>
    ''' <param name="User_ID"></param>
    ''' <remarks></remarks>
    Public Function GetUserName(ByVal User_ID As String) As String

        Try
            Dim dtTable As DataTable
            Dim SQL As String = ""

            SQL = "SELECT USER_NAME FROM " & _TableName
            SQL = SQL & " WHERE USER_ID='" & Replace(User_ID, "'", "''") & "'"
            dtTable = DB.GetDataTable(SQL)

            If dtTable.Rows.Count > 0 Then
                ' Only the first row is read if several rows share the USER_ID.
                Return CStr(NullConvertNothing(dtTable.Rows(0).Item("USER_NAME")))
            Else
                ' A missing user and a failed query both give String.Empty, so a caller cannot
                ' tell them apart.
                Return String.Empty
            End If

        Catch ex As Exception
            Return String.Empty '例外発生時は名前を返さない(空)
        End Try

    End Function

    ''' <summary>
    ''' DataTableをDataListに変換
    ''' </summary>
    ''' <param name="prmDt">変換するDataTable</param>
    ''' <returns>変換されたDataList</returns>
    ''' <remarks></remarks>
    Private Function ConvertDataTable(prmDt As DataTable) As List(Of DataInfMeasUser)

        Dim rtnLst As New List(Of DataInfMeasUser)
        ' Each row becomes one record with the columns copied by name, and rows keep their
        ' DataTable order. A missing column makes Item throw, which ends the calling Load method.
        For idx As Integer = 0 To prmDt.Rows.Count - 1
            With prmDt
                Dim rec As New DataInfMeasUser()
                rec.User_Id = CStr(NullConvertNothing(.Rows(idx).Item("USER_ID")))
                rec.User_Kananame = CStr(NullConvertNothing(.Rows(idx).Item("USER_KANANAME")))
                rec.User_Name = CStr(NullConvertNothing(.Rows(idx).Item("USER_NAME")))
                rec.User_Type = CStr(NullConvertNothing(.Rows(idx).Item("USER_TYPE")))
                rec.Last_Access_Datetime = CStr(NullConvertNothing(.Rows(idx).Item("LAST_ACCESS_DATETIME")))
                rec.Use_Start_Date = CStr(NullConvertNothing(.Rows(idx).Item("USE_START_DATE")))
                rec.Use_End_Date = CStr(NullConvertNothing(.Rows(idx).Item("USE_END_DATE")))
                rec.Update_Date = CStr(NullConvertNothing(.Rows(idx).Item("UPDATE_DATE")))
                rtnLst.Add(rec)
            End With
        Next

        Return rtnLst
    End Function

    '    ''' <summary>
    '    ''' レコードを削除する
    '    ''' </summary>
    '    ''' <remarks></remarks>
    Public Function DeleteByUserId(ByVal User_Id As String) As Boolean

        Dim SQL As String = ""

        ' BeginTransaction is called outside the Try, so a failure to start the transaction
        ' reaches the caller instead of returning False.
        DB.BeginTransaction()

        Try

            SQL = "DELETE FROM " & _TableName
            SQL = SQL & " WHERE USER_ID='" & Replace(User_Id, "'", "''") & "'"
            DB.ExecuteSQL(SQL)

            ' Commits even when no row matched, so True means the DELETE ran, not that a user was
            ' removed.
            DB.CommitTransaction()

            Return True             'Return Value

        Catch ex As Exception

            DB.RollbackTransaction()

            Return False            'Return Value

        End Try

    End Function

    Public Sub setRecord(ByVal prmRecord As DataInfMeasUser)

        ' Replaces only the first stored record; the list must already hold at least one record,
        ' for example after LoadByUserID, or the assignment throws.
        DataInfMeasUsers(0) = prmRecord

    End Sub

    ''' <summary>
    ''' ユーザー情報をinsert
    ''' 使用開始日と終了日両方に確定値を設定する
    ''' </summary>
    ''' <param name="prmRecord">ユーザー情報のレコード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertData(ByVal prmRecord As DataInfMeasUser) As Boolean

        DB.BeginTransaction()

        Try

            ' DataInfMeasUser is a class, so insRecord refers to the caller's object. The caller's
            ' record therefore ends up holding the two fixed dates, and insert receives those
            ' dates through prmRecord.
            Dim insRecord As DataInfMeasUser = prmRecord
            insRecord.Use_Start_Date = MC_USE_START_DATE
            insRecord.Use_End_Date = MC_USE_END_DATE

            insert(prmRecord)

            DB.CommitTransaction()
            Return True

        Catch ex As Exception

            DB.RollbackTransaction()
            Return False

        End Try

    End Function

    ''' <summary>
    ''' ユーザー情報をUpdate
    ''' </summary>
    ''' <param name="prmRecord">ユーザー情報のレコード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateData(ByVal prmRecord As DataInfMeasUser) As Boolean

        DB.BeginTransaction()

        Try

            ' A failed update rolls back. If no row has the record's USER_ID, nothing changes and
            ' True is still returned.
            update(prmRecord)

            DB.CommitTransaction()
            Return True

        Catch ex As Exception

            DB.RollbackTransaction()
            Return False

        End Try

    End Function

    ''' <summary>
    ''' ユーザー情報をCSVファイルから登録します。
    ''' 既に登録されている場合上書きします。
    ''' </summary>
    ''' <param name="prmRecord">CSV読込データレコード</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Function RegistCsvData(ByVal prmRecord As DataInfMeasUser) As Boolean

        Dim blnExist As Boolean = False

        Try

            ' Does not begin or commit a transaction itself, unlike InsertData and UpdateData. A
            ' failure in isExist, update or insert gives False.
            If isExist(prmRecord.User_Id) Then
                update(prmRecord)
            Else
                insert(prmRecord)
            End If

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function


    ''' <summary>
    ''' 既に登録されているか調べる
    ''' </summary>
    ''' <param name="User_Id">検索条件</param>
    ''' <returns>True:登録済 False:未登録</returns>
    ''' <remarks></remarks>
    Public Function isExist(ByVal User_Id As String) As Boolean

        Dim blnExist As Boolean = False

        Try

            Dim dtTable As DataTable
            Dim SQL As String

            SQL = "SELECT * FROM " & _TableName
            SQL = SQL & " WHERE USER_ID='" & Replace(User_Id, "'", "''") & "'"
            dtTable = DB.GetDataTable(SQL)

            ' A lookup that fails throws to the caller, so RegistCsvData returns False instead of
            ' trying an insert.
            If dtTable.Rows.Count > 0 Then
                blnExist = True
            End If

            Return blnExist

        Catch ex As Exception

            Throw

        End Try


    End Function

    ''' <summary>
    ''' 登録処理
    ''' </summary>
    ''' <param name="prmRec">登録するレコード</param>
    ''' <remarks></remarks>
    Private Sub insert(ByVal prmRec As DataInfMeasUser)

        ' Builds one INSERT that lists all eight columns, with the values in the same order as the
        ' column list.
        Dim SQL As String = "INSERT INTO  " & _TableName & " ("
        SQL = SQL & "  USER_ID  "
        SQL = SQL & ", USER_KANANAME  "
        SQL = SQL & ", USER_NAME  "
        SQL = SQL & ", USER_TYPE  "
        SQL = SQL & ", LAST_ACCESS_DATETIME  "
        SQL = SQL & ", USE_START_DATE  "
        SQL = SQL & ", USE_END_DATE  "
        SQL = SQL & ", UPDATE_DATE  "
        SQL = SQL & " ) VALUES ("
        SQL = SQL & " '" & ConvertStr(prmRec.User_Id) & "'"
        ' The two name columns go through GetStringDBConvert with the database type from DB, while
        ' the other values are quoted here.
        SQL += ", " & GetStringDBConvert(prmRec.User_Name, DB.GetDbType())
        SQL += ", " & GetStringDBConvert(prmRec.User_Name, DB.GetDbType())
        SQL = SQL & ",'" & ConvertStr(prmRec.User_Type) & "'"
        SQL = SQL & ",'" & ConvertStr(prmRec.Last_Access_Datetime) & "'"
        SQL = SQL & ",'" & ConvertStr(prmRec.Use_Start_Date) & "'"
        SQL = SQL & ",'" & ConvertStr(prmRec.Use_End_Date) & "'"
        SQL = SQL & ",'" & ConvertStr(prmRec.Update_Date) & "'"
        SQL = SQL & " ) "
        DB.ExecuteSQL(SQL)

    End Sub

    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <param name="prmRec">更新するレコード</param>
    ''' <remarks></remarks>
    Private Sub update(ByVal prmRec As DataInfMeasUser)

        ' Every column except USER_ID is overwritten, so a record with empty fields blanks those
        ' columns in the table.
        Dim SQL As String = "UPDATE " & _TableName
        SQL = SQL & " SET "
        SQL = SQL & " USER_KANANAME= " & GetStringDBConvert(prmRec.User_Name, DB.GetDbType())
        SQL = SQL & ", USER_NAME= " & GetStringDBConvert(prmRec.User_Name, DB.GetDbType())
        SQL = SQL & ", USER_TYPE  ='" & Replace(prmRec.User_Type, "'", "''") & "'"
        SQL = SQL & ", LAST_ACCESS_DATETIME ='" & Replace(prmRec.Last_Access_Datetime, "'", "''") & "'"
        SQL = SQL & ", USE_START_DATE   ='" & Replace(prmRec.Use_Start_Date, "'", "''") & "'"
        SQL = SQL & ", USE_END_DATE  ='" & Replace(prmRec.Use_End_Date, "'", "''") & "'"
        SQL = SQL & ", UPDATE_DATE='" & Replace(prmRec.Update_Date, "'", "''") & "'"
        ' USER_ID is used only to find the row and is never changed; to change a user's ID, delete
        ' the row and insert it again.
        SQL = SQL & " WHERE USER_ID ='" & Replace(prmRec.User_Id, "'", "''") & "'"
        DB.ExecuteSQL(SQL)

    End Sub

End Class
End Namespace
