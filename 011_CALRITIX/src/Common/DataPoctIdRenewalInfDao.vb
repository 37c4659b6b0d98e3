' Reads and deletes rows of POCT_ID_RENEWAL_INF, which pairs a serial number with user and patient
' update stamps, all held as strings. Load fills the shared _List through LoadDataTable, ordered
' by SERIAL_NO, while isExist queries the table directly and ignores _List. The deletes return the
' row count from DB.ExecuteSQLCount, or -1 when an exception is caught.
Namespace Common

    Public Class DataPoctIdRenewalInfDao
        Inherits BaseDao


#Region "Record"
        Public Class Record

            ''' <summary>
            ''' シリアルNo
            ''' </summary>
            Public Property SerialNo As String

            ''' <summary>
            ''' ユーザー情報更新日時
            ''' </summary>
            Public Property UserUpDate As String

            ''' <summary>
            ''' 患者情報更新日時
            ''' </summary>
            Public Property PatientUpDate As String

        End Class
#End Region

        ' Record
        Private _List As New List(Of Record)

        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "POCT_ID_RENEWAL_INF"
        End Sub

        ''' <summary>
        ''' Returns the live _List; Load clears and refills this same instance.
        ''' </summary>
        Public Function GetAll() As List(Of Record)
            Return _List
        End Function

        Public Function GetDataCount() As Integer
            Return _List.Count
        End Function

        ''' <summary>
        ''' Clears before adding, so an empty result leaves _List empty rather than keeping earlier
        ''' rows.
        ''' </summary>
        Private Sub LoadDataTable(prmdt As DataTable)

            _List.Clear()

            For i As Integer = 0 To prmdt.Rows.Count - 1
                Dim dr As DataRow = prmdt.Rows(i)
                Dim data As New Record
                With data
                    .SerialNo = NullConvertNothing(dr("SERIAL_NO"))
                    .UserUpDate = NullConvertNothing(dr("USER_UP_DATE"))
                    .PatientUpDate = NullConvertNothing(dr("PATIENT_UP_DATE"))
                End With
                _List.Add(data)
            Next

        End Sub

        Public Sub Load()

            Dim dt As DataTable
            Dim strSql As String = String.Empty

            strSql = "SELECT * "
            strSql &= " FROM " & _TableName
            strSql &= " ORDER BY SERIAL_NO "

            dt = DB.GetDataTable(strSql)
            LoadDataTable(dt)
        End Sub

        ''' <summary>
        ''' Runs a fresh query on each call and is true when at least one row has exactly this
        ''' SERIAL_NO. Exceptions from the query are not caught here.
        ''' </summary>
        Public Function isExist(SerialNo As String) As Boolean

            Dim strSql As String = "SELECT * FROM  " & _TableName
            strSql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "'"
            Dim dt As DataTable = DB.GetDataTable(strSql)

            Return dt.Rows.Count > 0
        End Function

        Public Function DeleteDatabySerial(SerialNo As String) As Integer

            Try
                Dim ret As Integer = 0

                Dim sql As String = ""
                sql = "DELETE FROM " & _TableName
                sql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "' "

                DB.ExecuteSQL(sql)

                ret = DB.ExecuteSQLCount

                Return ret

            Catch ex As Exception
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Deletes all rows except those whose SERIAL_NO equals the literal in the WHERE clause.
        ''' Under SQL comparison rules, rows with a NULL SERIAL_NO also survive, because &lt;&gt;
        ''' against NULL is not true.
        ''' </summary>
        Public Function DeleteData() As Integer

            Try
                Dim ret As Integer = 0

                Dim sql As String = ""
                sql = "DELETE FROM " & _TableName
                sql &= " WHERE SERIAL_NO <> '--------------------' "

                DB.ExecuteSQL(sql)

                ret = DB.ExecuteSQLCount

                Return ret

            Catch ex As Exception
                Return -1
            End Try

        End Function

    End Class
End Namespace
