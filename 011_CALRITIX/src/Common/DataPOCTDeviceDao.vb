' Loads and deletes rows of the INF_POCT_DEVICE table through the DBCommon passed to the
' constructor. load and loadbySerialNo each run a SELECT and pass the DataTable to LoadDataTable,
' which rebuilds the shared _List of Record objects; GetAll and GetDataCount then read that list.
' The delete methods run straight against the table and leave _List alone, so a list read before a
' delete still holds the deleted rows until a load runs again.
Namespace Common

    Public Class DataPOCTDeviceDao
        Inherits BaseDao


#Region "Record"
        ''' <summary>
        ''' Holds one INF_POCT_DEVICE row, with every column kept as a String, including the
        ''' sequence numbers and date columns.
        ''' </summary>
        Public Class Record

            ''' <summary>
            ''' シリアルNo
            ''' </summary>
            Public Property SerialNo As String

            ''' <summary>
            ''' 製品コード
            ''' </summary>
            Public Property ProductCode As String

            ''' <summary>
            ''' デバイス名称
            ''' </summary>
            Public Property DeviceName As String

            ''' <summary>
            ''' 最後に使用した測定No
            ''' </summary>
            ''' <remarks>vt:String</remarks>
            Public Property LastMeasSeq As String

            ''' <summary>
            ''' 最後に使用したQC測定No
            ''' </summary>
            ''' <remarks>vt:String</remarks>
            Public Property LastQcMeasSeq As String

            ''' <summary>
            ''' 最終ダウンロード日時
            ''' </summary>
            ''' <remarks>vt:String</remarks>
            Public Property LastDownLoad As String

            ''' <summary>
            ''' 使用終了日付
            ''' </summary>
            ''' <remarks>vt:String</remarks>
            Public Property UseEndDate As String

            ''' <summary>
            ''' 更新日時
            ''' </summary>
            Public Property UpdateDate As String

        End Class
#End Region

        ' Record
        Private _List As New List(Of Record)

        ''' <summary>
        ''' Sets the inherited DB and _TableName; every query and delete below builds its SQL from
        ''' _TableName, so both must be set before any of them runs.
        ''' </summary>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "INF_POCT_DEVICE"
        End Sub

        ''' <summary>
        ''' Returns the _List instance itself rather than a copy; the next load clears and refills
        ''' that same object, so a caller holding it sees the new rows.
        ''' </summary>
        Public Function GetAll() As List(Of Record)
            Return _List
        End Function

        Public Function GetDataCount() As Integer
            Return _List.Count
        End Function

        ''' <summary>
        ''' Clears _List before filling, so each load replaces rather than appends, and an empty
        ''' DataTable leaves the list empty. Every column passes through NullConvertNothing before
        ''' it is stored.
        ''' </summary>
        Private Sub LoadDataTable(prmdt As DataTable)

            _List.Clear()

            For i As Integer = 0 To prmdt.Rows.Count - 1
                Dim dr As DataRow = prmdt.Rows(i)
                Dim data As New Record
                With data
                    .SerialNo = NullConvertNothing(dr("SERIAL_NO"))
                    .ProductCode = NullConvertNothing(dr("PRODUCT_CD"))
                    .DeviceName = NullConvertNothing(dr("DEVICE_NAME"))
                    .LastMeasSeq = NullConvertNothing(dr("LAST_MEAS_SEQ"))
                    .LastQcMeasSeq = NullConvertNothing(dr("LAST_QC_MEAS_SEQ"))
                    .LastDownLoad = NullConvertNothing(dr("LAST_DOWNLOAD"))
                    .UseEndDate = NullConvertNothing(dr("USE_END_DATE"))
                    .UpdateDate = NullConvertNothing(dr("UPDATE_DATE"))
                End With
                _List.Add(data)
            Next

        End Sub

        Public Sub load()

            Dim dt As DataTable
            Dim strSql As String = ""

            strSql = "SELECT * FROM " & _TableName
            dt = DB.GetDataTable(strSql)

            LoadDataTable(dt)

        End Sub

        ''' <summary>
        ''' Matches SERIAL_NO exactly; with no match, _List ends empty and GetDataCount returns 0.
        ''' </summary>
        Public Sub loadbySerialNo(SerialNo As String)

            Dim dt As DataTable
            Dim strSql As String = ""

            strSql = "SELECT * FROM " & _TableName
            strSql &= " WHERE SERIAL_NO='" & DB.ConvertStr(SerialNo) & "'"

            dt = DB.GetDataTable(strSql)
            LoadDataTable(dt)

        End Sub

        ''' <summary>
        ''' Deletes every row of the table and returns the count read from DB.ExecuteSQLCount after
        ''' the statement. Any exception is swallowed and reported as -1, so callers must treat a
        ''' negative result as failure.
        ''' </summary>
        Public Function DeleteData() As Integer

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

        ''' <summary>
        ''' Same flow as DeleteData but limited to one SERIAL_NO; 0 means no row matched and -1
        ''' means an exception was caught.
        ''' </summary>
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

    End Class
End Namespace
