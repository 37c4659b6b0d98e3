Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports PrintMng.Common.Text
Imports PrintMng.Common.Com

Namespace Common

    '/// <summary>
    '/// INF_MEAS_USERを操作するクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class DataMeasUserDao
        Inherits BaseDao

        ''' <summary>
        ''' As eight-character text, these sort before and after every eight-digit day, so a user
        ''' given them has a use period with no limit on either side.
        ''' </summary>
        Private Const MC_USE_START_DATE As String = "00000000"
        Private Const MC_USE_END_DATE As String = "99999999"


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataMeasUsers As New List(Of DataMeasUser)

        ''' <summary>
        ''' コンストラクタ（接続は BaseDao の既定のもの）
        ''' </summary>
        Public Sub New()
            _TableName = "INF_MEAS_USER"
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="prmDB">Dbオブジェクト</param>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "INF_MEAS_USER"
        End Sub

        ''' <summary>
        ''' Set only on failure by Insert and Update, from either a fixed message or the exception
        ''' text. A successful call leaves the previous message in place.
        ''' </summary>
        Private _ErrorMsg As String
        Public Property ErrorMsg() As String
            Get
                Return _ErrorMsg
            End Get
            Set(ByVal value As String)
                _ErrorMsg = value
            End Set
        End Property

        ''' <summary>
        ''' UserId is the key column. The other seven fields map by position to Columns through
        ''' GetValues and SetValues.
        ''' </summary>
        Public Class DataMeasUser
            Public UserId As String
            Public UserKananame As String
            Public UserName As String
            Public UserType As String
            Public LastAccessDatetime As String
            Public UseStartDate As String
            Public UseEndDate As String
            Public UpdateDate As String
        End Class

        ''' <summary>
        ''' Returns the USER_NAME for the given user ID, or an empty string when no row matches.
        ''' When duplicate IDs exist, the first row returned is used.
        ''' </summary>
        Public Function GetMeasUserName(ByVal prmMeasUserId As String) As String
            Dim sql As String = ""
            Dim measUserName As String

            ' The ID passes through ConvertStr before it is placed between the quotes of the SQL
            ' literal.
            sql = "SELECT USER_NAME FROM INF_MEAS_USER WHERE USER_ID='" & ConvertStr(prmMeasUserId) & "'"

            Dim dt As DataTable = DB.GetDataTable(sql)
            If dt.Rows.Count > 0 Then
                ' A null name goes through NullConvert rather than falling through to the
                ' empty-string return.
                measUserName = CStr(NullConvert(dt.Rows(0).Item("USER_NAME")))
                Return measUserName
            End If

            Return ""
        End Function

        ''' <summary>
        ''' 新規測定者用の最小限のレコード（利用期間は無期限、他は空文字）
        ''' </summary>
        Public Shared Function GetLightMeasUserRec(ByVal prmUserId As String) As DataMeasUser
            Dim rec As New DataMeasUser
            ' SetValues runs first, so the two use dates set after it are not overwritten by the
            ' empty strings.
            SetValues(rec, New String() {"", "", "", "", "", "", ""})
            rec.UserId = prmUserId
            rec.UseStartDate = MC_USE_START_DATE
            rec.UseEndDate = MC_USE_END_DATE
            Return rec
        End Function

        ''' <summary>
        ''' 追加（Nothing のカラムは空文字で入る）
        ''' </summary>
        Public Function Insert(ByVal prmRec As DataMeasUser) As Boolean
            Try
                ' values holds UserId followed by the seven Columns values, matching the INSERT
                ' column list, so eight placeholders are generated.
                Dim values As New List(Of Object)
                values.Add(NullConvert(prmRec.UserId))
                ' Each field passes through NullConvert, so a field left as Nothing is still
                ' written rather than skipped, unlike in Update.
                For Each value As String In GetValues(prmRec)
                    values.Add(NullConvert(value))
                Next
                Dim sql As String = "INSERT INTO " & _TableName & " (USER_ID, " & String.Join(", ", Columns) & ")"
                sql &= " VALUES (" & String.Join(", ", Enumerable.Repeat("?", values.Count)) & ")"
                ' A False result from ExecuteSQL gets a fixed message naming the table, while an
                ' exception gets its own message.
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to add " & _TableName & "."
                    Return False
                End If
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 更新（測定者IDの行の、Nothing でないフィールドのカラムだけを書き換える）
        ''' </summary>
        Public Function Update(ByVal prmRec As DataMeasUser) As Boolean
            Try
                Dim sets As New List(Of String)
                Dim values As New List(Of Object)
                ' Fields left as Nothing are skipped, but an empty string is still written. A
                ' record from GetLightMeasUserRec therefore overwrites all seven columns.
                Dim recValues As String() = GetValues(prmRec)
                For i As Integer = 0 To Columns.Length - 1
                    If recValues(i) IsNot Nothing Then
                        sets.Add(Columns(i) & " = ?")
                        values.Add(recValues(i))
                    End If
                Next
                ' A record with every field Nothing builds no SET clause, so True is returned and
                ' nothing is sent.
                If sets.Count = 0 Then
                    Return True
                End If
                ' The user ID is added last because its placeholder follows the SET clause.
                values.Add(NullConvert(prmRec.UserId))
                Dim sql As String = "UPDATE " & _TableName & " SET " & String.Join(", ", sets) & " WHERE USER_ID = ?"
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to update " & _TableName & "."
                    Return False
                End If
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' USER_ID 以外のカラム。GetValues / SetValues のフィールドと同じ順。
        ''' </summary>
        Private Shared ReadOnly Columns As String() = {
            "USER_KANANAME", "USER_NAME", "USER_TYPE", "LAST_ACCESS_DATETIME", "USE_START_DATE", "USE_END_DATE", "UPDATE_DATE"}

        ''' <summary>
        ''' The order must match Columns, because Insert and Update pair each value with the column
        ''' at the same index.
        ''' </summary>
        Private Shared Function GetValues(ByVal rec As DataMeasUser) As String()
            With rec
                Return New String() {.UserKananame, .UserName, .UserType, .LastAccessDatetime, .UseStartDate, .UseEndDate, .UpdateDate}
            End With
        End Function

        ''' <summary>
        ''' v must hold at least seven entries, read in Columns order.
        ''' </summary>
        Private Shared Sub SetValues(ByVal rec As DataMeasUser, ByVal v As String())
            With rec
                .UserKananame = v(0) : .UserName = v(1) : .UserType = v(2) : .LastAccessDatetime = v(3)
                .UseStartDate = v(4) : .UseEndDate = v(5) : .UpdateDate = v(6)
            End With
        End Sub

    End Class
End Namespace
