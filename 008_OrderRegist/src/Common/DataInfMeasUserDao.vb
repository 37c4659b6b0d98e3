' Reads and writes rows of the INF_MEAS_USER table by building SQL text, running it through DB,
' and keeping the rows in an in-memory list of Record objects. Every loading method empties or
' replaces that list with the query result, and GetAll, GetRecord and GetDataCount read whatever
' the last load left there. Writing follows a fixed order: SetRecord puts one record in the list,
' then Regist inserts every listed record, which is exactly what RegistMeasUserEasy does. Text
' values are quoted with EscapeSql before they go into SQL.
Namespace Common
Public Class DataInfMeasUserDao
    Inherits BaseDao

    ''' <summary>
    ''' Shared by all load and write methods. GetAll hands out this same list object, so a later
    ''' LoadDataTable clears what the caller holds, while SetRecord swaps in a new list and leaves
    ''' the caller's old one alone.
    ''' </summary>
    Private _List As List(Of Record) = New List(Of Record)

    Public Function GetAll() As List(Of DataInfMeasUserDao.Record)
        Return _List
    End Function

    Public Function GetRecord(ByVal Idx As Integer) As DataInfMeasUserDao.Record
        ' Idx is zero-based; an index at or past GetDataCount throws from List.Item.
        Return _List.Item(Idx)
    End Function

    Public Function GetDataCount() As Integer
        Return _List.Count
    End Function

    Private Sub LoadDataTable(ByVal prmdt As DataTable)
        ' Cleared in place, so an empty result leaves the list empty rather than keeping earlier
        ' rows.
        _List.Clear()
        Dim rec As New Record
        Dim dr As DataRow

        For i As Integer = 0 To prmdt.Rows.Count - 1 Step 1
            dr = prmdt.Rows(i)
            ' A fresh Record for each row is needed; reusing the one made above would make every
            ' list entry the same object holding the last row's values.
            rec = New Record
            With rec
                .UserId = NullConvertNothing(dr.Item("USER_ID"))
                .UserKananame = NullConvertNothing(dr.Item("USER_KANANAME"))
                .UserName = NullConvertNothing(dr.Item("USER_NAME"))
                .UserType = NullConvertNothing(dr.Item("USER_TYPE"))
                .LastAccessDatetime = NullConvertNothing(dr.Item("LAST_ACCESS_DATETIME"))
                .UseStartDate = NullConvertNothing(dr.Item("USE_START_DATE"))
                .UseEndDate = NullConvertNothing(dr.Item("USE_END_DATE"))
                .UpdateDate = NullConvertNothing(dr.Item("UPDATE_DATE"))
            End With
            _List.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value stays inside its SQL string literal, e.g. ab'c becomes
    ''' ab''c. Nothing is passed back unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal prmValue As String) As String
        If prmValue Is Nothing Then
            Return prmValue
        End If
        Return prmValue.Replace("'", "''")
    End Function

    Public Sub load()

        Dim dt As DataTable

        Dim sql As String = ""
        sql = "SELECT *"
        sql &= " FROM INF_MEAS_USER"

        dt = DB.GetDataTable(sql, False)

        LoadDataTable(dt)
    End Sub

    Public Sub Loadby(ByVal prmMeasUserId As String)

        Dim dt As DataTable

        Dim sql As String = ""
        sql = "SELECT *"
        sql &= " FROM INF_MEAS_USER"
        ' Exact match on USER_ID; an unknown ID leaves the list empty.
        sql &= " WHERE USER_ID = '" & EscapeSql(prmMeasUserId) & "'"

        dt = DB.GetDataTable(sql, False)

        LoadDataTable(dt)
    End Sub

    ''' <summary>
    ''' 枬定ナヌザID存圚チェック
    ''' </summary>
    ''' <param name="prmMeasUserId">枬定ナヌザID</param>
    ''' <returns>チェック結果Boolen</returns>
    Public Function IsExistsMeasUserNameby(ByVal prmMeasUserId As String) As Boolean

        Dim dt As DataTable

        Dim sql As String = ""
        sql = "SELECT *"
        sql &= " FROM INF_MEAS_USER"
        sql &= " WHERE USER_ID = '" & EscapeSql(prmMeasUserId) & "'"

        ' Only the row count is used; unlike the load methods, this leaves the list untouched.
        dt = DB.GetDataTable(sql, False)

        '存圚する

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 枬定ナヌザ名取埗
    ''' </summary>
    ''' <param name="prmMeasUserId">枬定ナヌザID</param>
    ''' <returns>枬定ナヌザ名</returns>
    Public Function GetMeasUserNameby(ByVal prmMeasUserId As String) As String

        Dim dt As DataTable

        Dim sql As String = ""
        sql = "SELECT *"
        sql &= " FROM INF_MEAS_USER"
        sql &= " WHERE USER_ID = '" & EscapeSql(prmMeasUserId) & "'"

        dt = DB.GetDataTable(sql, False)

        ' The list is refilled only when a row is found. On no match, the previous list contents
        ' stay as they were and an empty string is returned.
        If dt.Rows.Count > 0 Then
            LoadDataTable(dt)
            ' Takes the first row's name when more than one row matches.
            Return _List.Item(0).UserName
        Else
            Return ""
        End If
    End Function

    Public Sub LoadMeasUserby(ByVal prmUserId As String, _
                              ByVal prmUserName As String, _
                              ByVal prmUserNameKana As String, _
                              ByVal prmUserType As String)

        Dim dt As DataTable

        Dim sql As String = String.Empty
        Dim wkWhere As String = String.Empty
        sql = "SELECT *"
        sql &= " FROM INF_MEAS_USER"

        ' Each non-empty filter adds one condition joined by AND; the text filters are prefix
        ' matches, the type is exact. For example, ID "A1" with type "2" gives WHERE USER_ID LIKE
        ' 'A1%' AND USER_TYPE = '2'. A Nothing argument counts as empty in VB string comparison,
        ' and with every filter empty no WHERE is added, so all rows load.
        If prmUserId <> String.Empty Then
            wkWhere &= " USER_ID LIKE '" & EscapeSql(prmUserId) & "%'"
        End If
        If prmUserName <> String.Empty Then
            If wkWhere <> String.Empty Then
                wkWhere &= " AND "
            End If
            wkWhere &= " USER_NAME LIKE '" & EscapeSql(prmUserName) & "%'"
        End If
        If prmUserNameKana <> String.Empty Then
            If wkWhere <> String.Empty Then
                wkWhere &= " AND "
            End If
            wkWhere &= " USER_KANANAME LIKE '" & EscapeSql(prmUserNameKana) & "%'"
        End If
        If prmUserType <> String.Empty Then
            If wkWhere <> String.Empty Then
                wkWhere &= " AND "
            End If

            wkWhere &= " USER_TYPE = '" & EscapeSql(prmUserType) & "'"
        End If

        If wkWhere <> String.Empty Then
            sql &= " WHERE " & wkWhere
        End If

        dt = DB.GetDataTable(sql, False)

        LoadDataTable(dt)
    End Sub

    ''' <summary>
    ''' 枬定ナヌザかんたん登録
    ''' </summary>
    Public Function RegistMeasUserEasy(ByVal prmUserId As String, _
                                       ByVal prmUserName As String, _
                                       ByVal prmUserKananame As String, _
                                       ByVal prmUserType As String) As Boolean

        Dim BlRet As Boolean = False

        Try
            Dim rec As New DataInfMeasUserDao.Record
            With rec
                .UserId = prmUserId
                .UserName = prmUserName
                .UserKananame = prmUserKananame
                .UserType = prmUserType
                ' Fixed lowest and highest eight-digit values are used as the start and end dates.
                ' LastAccessDatetime is left as Nothing, which Insert writes as an empty string.
                .UseStartDate = "00000000"
                .UseEndDate = "99999999"
                .UpdateDate = Now.ToString("yyyyMMdd")
            End With

            '登録
            SetRecord(rec)
            BlRet = Regist()

            Return BlRet

        Catch ex As Exception
            ' Any exception while building or inserting is reported as False instead of being
            ' thrown.
            Return False
        End Try
    End Function

    Public Sub SetRecord(ByVal prmUserList As DataInfMeasUserDao.Record)

        ' A new list replaces the old one, so the list holds only this single record. Its fields
        ' are copied into a new Record, so later changes to the argument do not reach the list.
        _List = New List(Of Record)

        Dim rec As New Record
        With rec
            .UserId = prmUserList.UserId
            .UserKananame = prmUserList.UserKananame
            .UserName = prmUserList.UserName
            .UserType = prmUserList.UserType
            .LastAccessDatetime = prmUserList.LastAccessDatetime
            .UseStartDate = prmUserList.UseStartDate
            .UseEndDate = prmUserList.UseEndDate
            .UpdateDate = prmUserList.UpdateDate
        End With
        _List.Add(rec)

    End Sub

    Public Function Regist() As Boolean

        Dim BlRet As Boolean = False

        Try

            ' Stops at the first failed insert, and rows already inserted are not undone here.
            ' With an empty list the loop never runs and False is returned.
            For i As Integer = 0 To _List.Count - 1 Step 1
                BlRet = Insert(_List(i))
                If BlRet = False Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            BlRet = False
        End Try

        Return BlRet
    End Function

    ''' <summary>
    ''' 最終アクセス時間の曎新凊理
    ''' </summary>
    ''' <param name="prmUserId">ナヌザID</param>
    ''' <param name="prmLastAccessDatetime">アクセス日時yyyyMMddHHmmss</param>
    ''' <returns>Boolean</returns>
    Public Function updateLastAccessTime(ByVal prmUserId As String, _
                                          ByVal prmLastAccessDatetime As String) As Boolean

        Dim BlRet As Boolean = False

        Try
            Dim sql As String = ""
            sql = "UPDATE INF_MEAS_USER SET "
            sql &= "  LAST_ACCESS_DATETIME ='" & EscapeSql(prmLastAccessDatetime) & "'"
            ' UPDATE_DATE is always set to today's date, while the access time is written exactly
            ' as the caller passed it.
            sql &= ", UPDATE_DATE='" & Now.ToString("yyyyMMdd") & "'"
            sql &= " WHERE USER_ID ='" & EscapeSql(prmUserId) & "'"

            BlRet = DB.ExecuteSQL(sql)

        Catch ex As Exception
            Return False
        End Try

        Return BlRet

    End Function
    ''' <summary>
    ''' Builds one INSERT with all eight columns in a fixed order that must match the VALUES list
    ''' below.
    ''' </summary>
    Private Function Insert(ByVal rec As Record) As Boolean
        Dim sql As String = ""
        With rec
            sql = "INSERT INTO INF_MEAS_USER"
            sql &= " (USER_ID,"
            sql &= " USER_KANANAME,"
            sql &= " USER_NAME,"
            sql &= " USER_TYPE,"
            sql &= " LAST_ACCESS_DATETIME,"
            sql &= " USE_START_DATE,"
            sql &= " USE_END_DATE,"
            sql &= " UPDATE_DATE"
            sql &= " ) VALUES("
            ' A Nothing field concatenates as an empty string, so it is stored as '' rather than
            ' NULL.
            sql &= " '" & EscapeSql(.UserId) & "',"
            sql &= " '" & EscapeSql(.UserKananame) & "',"
            sql &= " '" & EscapeSql(.UserName) & "',"
            sql &= " '" & EscapeSql(.UserType) & "',"
            sql &= " '" & EscapeSql(.LastAccessDatetime) & "',"
            sql &= " '" & EscapeSql(.UseStartDate) & "',"
            sql &= " '" & EscapeSql(.UseEndDate) & "',"
            sql &= " '" & EscapeSql(.UpdateDate) & "'"
            sql &= " )"
        End With

        Return DB.ExecuteSQL(sql)
    End Function

    ''' <summary>
    ''' Every column, dates included, is held as a string; this class writes dates as yyyyMMdd text.
    ''' </summary>
    Public Class Record
        Public Property UserId As String
        Public Property UserKananame As String
        Public Property UserName As String
        Public Property UserType As String
        Public Property LastAccessDatetime As String
        Public Property UseStartDate As String
        Public Property UseEndDate As String
        Public Property UpdateDate As String
    End Class

End Class
End Namespace
