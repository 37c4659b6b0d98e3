' Reads and deletes rows of METER_POCT_PNAME through the DBCommon given to the constructor, and
' buffers read results in a private list of Record objects that carry fifteen String properties,
' one per column read. Load runs a SELECT ordered by SERIAL_NO then SYNC_ID and passes the table
' to LoadDataTable, which clears and refills _List. GetAll and GetDataCount expose that list
' afterwards. isExist, DeleteData and DeleteDatabySerial query or change the table directly and
' leave _List as it was, so a new Load is needed to see the effect of a delete.
Namespace Common

    ''' <summary> 
    ''' METER_POCT_PNAMEアクセス用DAO
    ''' </summary> 
    Public Class DataMeterPoctPnameDao : Inherits BaseDao

        ''' <summary> 
        ''' レコード格納用データクラス
        ''' </summary> 
        Public Class Record

            ''' <summary> 
            ''' SERIAL_NO
            ''' </summary> 
            Private _SerialNo As String

            ''' <summary> 
            ''' SYNC_ID
            ''' </summary> 
            Private _SyncId As String

            ''' <summary> 
            ''' PATIENT_KANA
            ''' </summary> 
            Private _PatientKana As String

            ''' <summary> 
            ''' PNAME_DISPLAY
            ''' </summary> 
            Private _PnameDisplay As String

            ''' <summary> 
            ''' ID_TYPE
            ''' </summary> 
            Private _IdType As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK1
            ''' </summary> 
            Private _MeasTimeblock1 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK2
            ''' </summary> 
            Private _MeasTimeblock2 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK3
            ''' </summary> 
            Private _MeasTimeblock3 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK4
            ''' </summary> 
            Private _MeasTimeblock4 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK5
            ''' </summary> 
            Private _MeasTimeblock5 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK6
            ''' </summary> 
            Private _MeasTimeblock6 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK7
            ''' </summary> 
            Private _MeasTimeblock7 As String

            ''' <summary> 
            ''' MEAS_TIMEBLOCK8
            ''' </summary> 
            Private _MeasTimeblock8 As String

            ''' <summary> 
            ''' TARGET_LOWER_LIMIT
            ''' </summary> 
            Private _TargetLowerLimit As String

            ''' <summary> 
            ''' TARGET_UPPER_LIMIT
            ''' </summary> 
            Private _TargetUpperLimit As String

            ''' <summary> 
            ''' SERIAL_NO
            ''' </summary> 
            Public Property SerialNo() As String
                Get
                    ' SERIAL_NO is the only column that isExist and DeleteDatabySerial filter on,
                    ' so this value groups every record that belongs to one serial number.
                    Return _SerialNo
                End Get
                Set(ByVal value As String)
                    _SerialNo = value
                End Set
            End Property

            ''' <summary> 
            ''' SYNC_ID
            ''' </summary> 
            Public Property SyncId() As String
                Get
                    ' Within one serial number Load orders records by this value, so it sets a
                    ' record's position inside its serial group.
                    Return _SyncId
                End Get
                Set(ByVal value As String)
                    _SyncId = value
                End Set
            End Property

            ''' <summary> 
            ''' PATIENT_KANA
            ''' </summary> 
            Public Property PatientKana() As String
                Get
                    ' Copied straight from PATIENT_KANA with no conversion beyond the null
                    ' handling in LoadDataTable.
                    Return _PatientKana
                End Get
                Set(ByVal value As String)
                    _PatientKana = value
                End Set
            End Property

            ''' <summary> 
            ''' PNAME_DISPLAY
            ''' </summary> 
            Public Property PnameDisplay() As String
                Get
                    Return _PnameDisplay
                End Get
                Set(ByVal value As String)
                    _PnameDisplay = value
                End Set
            End Property

            ''' <summary> 
            ''' ID_TYPE
            ''' </summary> 
            Public Property IdType() As String
                Get
                    ' Held as the raw String from ID_TYPE, and nothing in this class interprets or
                    ' checks its value.
                    Return _IdType
                End Get
                Set(ByVal value As String)
                    _IdType = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK1
            ''' </summary> 
            Public Property MeasTimeblock1() As String
                Get
                    ' MeasTimeblock1 through MeasTimeblock8 are eight separate properties, each
                    ' filled from the column with the same number. There is no collection form, so
                    ' code that walks all of them must name all eight.
                    Return _MeasTimeblock1
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock1 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK2
            ''' </summary> 
            Public Property MeasTimeblock2() As String
                Get
                    Return _MeasTimeblock2
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock2 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK3
            ''' </summary> 
            Public Property MeasTimeblock3() As String
                Get
                    Return _MeasTimeblock3
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock3 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK4
            ''' </summary> 
            Public Property MeasTimeblock4() As String
                Get
                    Return _MeasTimeblock4
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock4 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK5
            ''' </summary> 
            Public Property MeasTimeblock5() As String
                Get
                    Return _MeasTimeblock5
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock5 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK6
            ''' </summary> 
            Public Property MeasTimeblock6() As String
                Get
                    Return _MeasTimeblock6
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock6 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK7
            ''' </summary> 
            Public Property MeasTimeblock7() As String
                Get
                    Return _MeasTimeblock7
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock7 = value
                End Set
            End Property

            ''' <summary> 
            ''' MEAS_TIMEBLOCK8
            ''' </summary> 
            Public Property MeasTimeblock8() As String
                Get
                    Return _MeasTimeblock8
                End Get
                Set(ByVal value As String)
                    _MeasTimeblock8 = value
                End Set
            End Property

            ''' <summary> 
            ''' TARGET_LOWER_LIMIT
            ''' </summary> 
            Public Property TargetLowerLimit() As String
                Get
                    ' The limit is kept as a String with no numeric parsing, and nothing here
                    ' checks that it lies below TargetUpperLimit, so callers must convert and
                    ' compare the values themselves.
                    Return _TargetLowerLimit
                End Get
                Set(ByVal value As String)
                    _TargetLowerLimit = value
                End Set
            End Property

            ''' <summary> 
            ''' TARGET_UPPER_LIMIT
            ''' </summary> 
            Public Property TargetUpperLimit() As String
                Get
                    ' Filled only from TARGET_UPPER_LIMIT, and like every other field it passes
                    ' through Text.NullConvertNothing on load.
                    Return _TargetUpperLimit
                End Get
                Set(ByVal value As String)
                    _TargetUpperLimit = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' This field is private, so the only way out is GetAll, which hands back this same
        ''' instance.
        ''' </summary>
        Private _List As New List(Of Record)

        ''' <summary> 
        ''' コンストラクタ
        ''' </summary> 
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            ' Every statement below reads _TableName, so it must be assigned before any Load,
            ' isExist or delete call.
            _TableName = "METER_POCT_PNAME"
        End Sub

        ''' <summary> 
        ''' データをすべてリスト格納して返す
        ''' </summary> 
        ''' <returns>全データ</returns>
        Public Function [GetAll]() As List(Of Record)
            ' Returns the live list rather than a copy, so the next Load clears and refills what
            ' an earlier caller holds.
            Return _List
        End Function
        ''' <summary> 
        ''' データ件数取得
        ''' </summary> 
        ''' <returns>データ件数</returns>
        Public Function GetDataCount() As Integer
            ' Counts what the last Load put into _List, not the rows currently in the table, so
            ' before any Load it is 0.
            Return _List.Count
        End Function
        ''' <summary> 
        ''' データテーブルからリストへの格納
        ''' </summary> 
        Private Sub LoadDataTable(ByVal prmdt As DataTable)

            Dim LoopCnt As Integer
            Dim rec As Record
            Dim dRow As DataRow

            ' Clearing first makes each load a full replacement: with 10 records buffered and a
            ' 3-row result, the list ends with exactly those 3.
            _List.Clear()
            For LoopCnt = 0 To prmdt.Rows.Count - 1

                dRow = prmdt.Rows(LoopCnt)
                rec = New Record

                With rec
                    ' Each column value passes through Text.NullConvertNothing before assignment.
                    ' A column name missing from the result table makes the DataRow indexer throw,
                    ' and that exception leaves Load.
                    .SerialNo = Text.NullConvertNothing(dRow("SERIAL_NO"))
                    .SyncId = Text.NullConvertNothing(dRow("SYNC_ID"))
                    .PatientKana = Text.NullConvertNothing(dRow("PATIENT_KANA"))
                    .PnameDisplay = Text.NullConvertNothing(dRow("PNAME_DISPLAY"))
                    .IdType = Text.NullConvertNothing(dRow("ID_TYPE"))
                    .MeasTimeblock1 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK1"))
                    .MeasTimeblock2 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK2"))
                    .MeasTimeblock3 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK3"))
                    .MeasTimeblock4 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK4"))
                    .MeasTimeblock5 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK5"))
                    .MeasTimeblock6 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK6"))
                    .MeasTimeblock7 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK7"))
                    .MeasTimeblock8 = Text.NullConvertNothing(dRow("MEAS_TIMEBLOCK8"))
                    .TargetLowerLimit = Text.NullConvertNothing(dRow("TARGET_LOWER_LIMIT"))
                    .TargetUpperLimit = Text.NullConvertNothing(dRow("TARGET_UPPER_LIMIT"))
                End With

                ' Records are added in row order, so the list keeps the ORDER BY of the query.
                _List.Add(rec)
            Next

        End Sub


        ''' <summary> 
        ''' データ取得しリストへ格納
        ''' </summary> 
        Public Sub Load()
            Dim dt As DataTable
            Dim SQL As String = String.Empty

            SQL = "SELECT * "
            SQL &= " FROM " & _TableName
            ' Sorting by SERIAL_NO then SYNC_ID keeps all rows of one serial together. For
            ' example, serial A stored with sync ids 2 and then 1 comes out as A/1 then A/2, under
            ' the database's ordering for those column types.
            SQL &= " ORDER BY SERIAL_NO,SYNC_ID "

            ' Exceptions from GetDataTable are not caught here, so a failed query skips
            ' LoadDataTable, leaves _List unchanged and reaches the caller.
            dt = DB.GetDataTable(SQL)

            Call LoadDataTable(dt)

        End Sub

        ''' <summary> 
        ''' 対象データの存在を調べる
        ''' </summary> 
        Public Function isExist(ByVal SerialNo As String) As Boolean

            Dim dt As DataTable
            Dim SQL As String

            SQL = "SELECT * FROM  " & _TableName
            SQL &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "'"
            dt = DB.GetDataTable(SQL)

            ' True when one or more rows share the serial number, whatever their SYNC_ID, and
            ' _List is not consulted.
            Return (dt.Rows.Count > 0)

        End Function


        Public Function DeleteData() As Integer
            Try

                Dim rtn As Integer = 0
                Dim sql As String = ""

                ' No WHERE clause, so every row of the table is removed while the buffered list
                ' keeps its contents.
                sql = "DELETE FROM " & _TableName

                DB.ExecuteSQL(sql)
                ' Read after ExecuteSQL returns, so the value belongs to this DELETE.
                rtn = DB.ExecuteSQLCount

                Return rtn


            Catch ex As Exception

                ' The exception is discarded, and -1 is the only sign of failure that reaches the
                ' caller.
                Return -1

            End Try
        End Function

        Public Function DeleteDatabySerial(ByVal SerialNo As String) As Integer
            Try
                Dim rtn As Integer = 0
                Dim sql As String = ""

                sql = "DELETE FROM " & _TableName
                ' Removes every SYNC_ID row under the given serial number, not a single record.
                sql &= " WHERE SERIAL_NO ='" & DB.ConvertStr(SerialNo) & "' "

                DB.ExecuteSQL(sql)
                rtn = DB.ExecuteSQLCount

                Return rtn

            Catch ex As Exception

                ' Same failure contract as DeleteData: -1 on any exception, with the exception
                ' itself discarded.
                Return -1

            End Try
        End Function

    End Class
End Namespace
