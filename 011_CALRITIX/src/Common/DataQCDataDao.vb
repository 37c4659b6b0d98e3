' Handles the DATA_QC table of quality-control measurements. load reads every row, and
' LoadDataTable rebuilds the shared _List that GetAll returns. The other public methods delete
' rows by serial number, by measurement day, or by both, and each returns the count from
' DB.ExecuteSQLCount, or -1 on an exception. DeleteAll instead returns the result of ExecuteSQL as
' a Boolean. None of the deletes change _List.
Namespace Common

    Public Class DataQCDataDao
        Inherits BaseDao


#Region "Record"
        ''' <summary>
        ''' One DATA_QC row; MeasValue is the only non-String property. A measurement is identified
        ''' by serial number, day and time together, as isExist shows.
        ''' </summary>
        Public Class Record

            Public Property SerialNo As String
            Public Property MeasDay As String
            Public Property MeasTime As String
            Public Property MeasValue As Integer
            Public Property QCPass As String
            Public Property ContMark As String            ' 0:初期値 1:結果（画面）
            Public Property DelMark As String             ' 0:初期値
            Public Property TempMark As String
            Public Property HlFlg As String
            Public Property SensorLotNo As String
            Public Property ReagentLotNo As String
            Public Property MeasUserId As String

            Public Property QcMeasSeq As String
            Public Property ReagentType As String
            Public Property UpperRimit As String
            Public Property LowerRimit As String
            Public Property RegentExprtDate As String
            Public Property SensorExprtDate As String

        End Class
#End Region

        ' Record
        Private _List As New List(Of Record)

        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "DATA_QC"
        End Sub

        ''' <summary>
        ''' Returns the live list; load clears and refills this same instance.
        ''' </summary>
        Public Function GetAll() As List(Of Record)
            Return _List
        End Function

        ''' <summary>
        ''' Clears first, so each load replaces the contents. Several property names differ from
        ''' their columns: TempMark comes from TEMP_ERR_MARK, UpperRimit from UPPER_LIMIT and
        ''' RegentExprtDate from REGENT_EXPRY_DATE.
        ''' </summary>
        Private Sub LoadDataTable(prmdt As DataTable)

            _List.Clear()

            For i As Integer = 0 To prmdt.Rows.Count - 1
                Dim dr As DataRow = prmdt.Rows(i)
                Dim data As New Record
                With data
                    .SerialNo = NullConvertNothing(dr("SERIAL_NO"))
                    .MeasDay = NullConvertNothing(dr("MEAS_DAY"))
                    .MeasTime = NullConvertNothing(dr("MEAS_TIME"))
                    ' CInt converts the value returned by NullConvertNothing, and a non-numeric
                    ' string throws InvalidCastException. LoadDataTable has no handler, so the
                    ' exception leaves load with _List partly filled.
                    .MeasValue = CInt(NullConvertNothing(dr("MEAS_VALUE")))
                    .QCPass = NullConvertNothing(dr("QC_PASS"))
                    .ContMark = NullConvertNothing(dr("CONT_MARK"))
                    .DelMark = NullConvertNothing(dr("DEL_MARK"))
                    .TempMark = NullConvertNothing(dr("TEMP_ERR_MARK"))
                    .HlFlg = NullConvertNothing(dr("HL_FLG"))
                    .SensorLotNo = NullConvertNothing(dr("SENSOR_LOTNO"))
                    .ReagentLotNo = NullConvertNothing(dr("REAGENT_LOTNO"))
                    .MeasUserId = NullConvertNothing(dr("MEAS_USERID"))

                    .QcMeasSeq = NullConvertNothing(dr("QC_MEAS_SEQ"))
                    .ReagentType = NullConvertNothing(dr("REAGENT_TYPE"))
                    .UpperRimit = NullConvertNothing(dr("UPPER_LIMIT"))
                    .LowerRimit = NullConvertNothing(dr("LOWER_LIMIT"))
                    .RegentExprtDate = NullConvertNothing(dr("REGENT_EXPRY_DATE"))
                    .SensorExprtDate = NullConvertNothing(dr("SENSOR_EXPRY_DATE"))

                End With
                _List.Add(data)
            Next

        End Sub

        ''' <summary>
        ''' Same table-wide delete as DeleteData, but it reports ExecuteSQL's result as a Boolean
        ''' instead of a row count; an exception gives False.
        ''' </summary>
        Public Function DeleteAll() As Boolean
            Try
                Dim strSql As String = "DELETE FROM  " & _TableName
                Return DB.ExecuteSQL(strSql)
            Catch ex As Exception
                Return False
            End Try
        End Function


        ''' <summary>
        ''' A row matches only when SERIAL_NO, MEAS_DAY and MEAS_TIME are all equal; if any one
        ''' differs, it counts as a different measurement. True when at least one row matches.
        ''' </summary>
        Private Function isExist(rec As Record) As Boolean

            Dim strSql As String = "SELECT * FROM  " & _TableName
            strSql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(rec.SerialNo) & "'"
            strSql &= " AND   MEAS_DAY  ='" & DB.ConvertStr(rec.MeasDay) & "'"
            strSql &= " AND   MEAS_TIME ='" & DB.ConvertStr(rec.MeasTime) & "'"
            Dim dt As DataTable = DB.GetDataTable(strSql) '履歴の複数返還

            Return dt.Rows.Count > 0
        End Function

        Public Sub load()

            Dim dt As DataTable
            Dim strSql As String = ""

            strSql = "SELECT * FROM " & _TableName
            dt = DB.GetDataTable(strSql)

            LoadDataTable(dt)

        End Sub


        ''' <summary>
        ''' Deletes rows on or before StartDate for every serial number. The test is &lt;= against a
        ''' quoted literal, so rows dated exactly StartDate are deleted too, and the cut-off follows
        ''' the database's ordering of MEAS_DAY values.
        ''' </summary>
        Public Function DeleteDatabyMeasDay(StartDate As String) As Integer

            Try
                Dim ret As Integer = 0

                Dim sql As String = ""
                sql = "DELETE FROM " & _TableName
                sql &= " WHERE MEAS_DAY <= '" & DB.ConvertStr(StartDate) & "'"

                DB.ExecuteSQL(sql)

                ret = DB.ExecuteSQLCount

                Return ret

            Catch ex As Exception
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Same cut-off as DeleteDatabyMeasDay but limited to one SERIAL_NO; a row is deleted only
        ''' when both conditions hold.
        ''' </summary>
        Public Function DeleteDatabySerialMeasDay(SerialNo As String, StartDate As String) As Integer

            Try
                Dim ret As Integer = 0

                Dim sql As String = ""
                sql = "DELETE FROM " & _TableName
                sql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "' "
                sql &= " AND MEAS_DAY <= '" & DB.ConvertStr(StartDate) & "'"

                DB.ExecuteSQL(sql)

                ret = DB.ExecuteSQLCount

                Return ret

            Catch ex As Exception
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' This overload has no day condition and deletes every row for the serial number, the same
        ''' statement DeleteDatabySerial builds.
        ''' </summary>
        Public Function DeleteDatabySerialMeasDay(SerialNo As String) As Integer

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
        ''' Removes every row and returns the count from DB.ExecuteSQLCount, or -1 when an exception
        ''' is caught.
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
        ''' Deletes all measurements of one serial number; 0 means none matched and -1 means an
        ''' exception was caught.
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
