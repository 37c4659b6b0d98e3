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

        Private Const MC_USE_START_DATE As String = "00000000"
        Private Const MC_USE_END_DATE As String = "99999999"


        ''' <summary>
        ''' メンバーを宣言
        ''' </summary>
        ''' <remarks></remarks>
        Private DataMeasUsers As New List(Of DataMeasUser)

        Private _ErrorMsg As String
        Public Property ErrorMsg() As String
            Get
                Return _ErrorMsg
            End Get
            Set(ByVal value As String)
                _ErrorMsg = value
            End Set
        End Property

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

            Dim dt As DataTable = My.Application.DB.GetDataTable(sql)
            If dt.Rows.Count > 0 Then
                ' A null name goes through NullConvert rather than falling through to the
                ' empty-string return.
                measUserName = CStr(NullConvert(dt.Rows(0).Item("USER_NAME")))
                Return measUserName
            End If

            Return ""
        End Function

    End Class
End Namespace
