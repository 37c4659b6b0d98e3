' Keeps quality-control measurement rows in the DATA_QC table in step with an in-memory list of
' Record objects, and creates the table when asked. load reads the whole table through
' LoadDataTable into _List, which GetAll then hands out. Regist writes records back by choosing
' update or insert per record after an isExist check on the (SERIAL_NO, MEAS_DAY, MEAS_TIME) key,
' the same columns CreateTbl declares as the primary key. Every query is built as a string, with
' each text value passed through EscapeSql first. SetQCData looks up display names for one
' measurement by joining three other tables.
Namespace Common

    Public Class DataQCDataDao
        Inherits BaseDao

        ''' <summary>
        ''' One DATA_QC row as plain properties with no validation. Each property maps to the column
        ''' of the same meaning in LoadDataTable, update and insert, so adding a field means
        ''' touching all three plus CreateTbl.
        ''' </summary>
        Public Class Record
            Private _SerialNo As String
            Private _MeasDay As String
            Private _MeasTime As String
            ''' <summary>
            ''' Held as Integer while the column is LONG (int on SQL Server), and it is written into
            ''' SQL unquoted as a number.
            ''' </summary>
            Private _MeasValue As Integer
            Private _QCPass As String
            Private _ContMark As String
            Private _DelMark As String
            ''' <summary>
            ''' Read from and written to the TEMP_ERR_MARK column, not a column named after this
            ''' field.
            ''' </summary>
            Private _TempMark As String
            Private _HlFlg As String
            Private _SensorLotNo As String
            Private _ReagentLotNo As String
            Private _MeasUserId As String
            Private _QcMeasSeq As String
            Private _ReagentType As String
            ''' <summary>
            ''' Paired with the UPPER_LIMIT column; _LowerRimit likewise pairs with LOWER_LIMIT, and
            ''' both are kept as text, not numbers.
            ''' </summary>
            Private _UpperRimit As String
            Private _LowerRimit As String
            ''' <summary>
            ''' Paired with the REGENT_EXPRY_DATE column; the sensor date pairs with
            ''' SENSOR_EXPRY_DATE, both stored as TEXT(8).
            ''' </summary>
            Private _RegentExprtDate As String
            Private _SensorExprtDate As String


            Public Property SerialNo() As String
                Get
                    Return Me._SerialNo
                End Get
                Set(ByVal value As String)
                    Me._SerialNo = value
                End Set
            End Property

            Public Property MeasDay() As String
                Get
                    Return Me._MeasDay
                End Get
                Set(ByVal value As String)
                    Me._MeasDay = value
                End Set
            End Property

            Public Property MeasTime() As String
                Get
                    Return Me._MeasTime
                End Get
                Set(ByVal value As String)
                    Me._MeasTime = value
                End Set
            End Property

            Public Property MeasValue() As Integer
                Get
                    Return Me._MeasValue
                End Get
                Set(ByVal value As Integer)
                    Me._MeasValue = value
                End Set
            End Property

            Public Property QCPass() As String
                Get
                    Return Me._QCPass
                End Get
                Set(ByVal value As String)
                    Me._QCPass = value
                End Set
            End Property

            Public Property ContMark() As String
                Get
                    Return Me._ContMark
                End Get
                Set(ByVal value As String)
                    Me._ContMark = value
                End Set
            End Property

            Public Property DelMark() As String
                Get
                    Return Me._DelMark
                End Get
                Set(ByVal value As String)
                    Me._DelMark = value
                End Set
            End Property

            Public Property TempMark() As String
                Get
                    Return Me._TempMark
                End Get
                Set(ByVal value As String)
                    Me._TempMark = value
                End Set
            End Property

            Public Property HlFlg() As String
                Get
                    Return Me._HlFlg
                End Get
                Set(ByVal value As String)
                    Me._HlFlg = value
                End Set
            End Property

            Public Property SensorLotNo() As String
                Get
                    Return Me._SensorLotNo
                End Get
                Set(ByVal value As String)
                    Me._SensorLotNo = value
                End Set
            End Property

            Public Property ReagentLotNo() As String
                Get
                    Return Me._ReagentLotNo
                End Get
                Set(ByVal value As String)
                    Me._ReagentLotNo = value
                End Set
            End Property

            Public Property MeasUserId() As String
                Get
                    Return Me._MeasUserId
                End Get
                Set(ByVal value As String)
                    Me._MeasUserId = value
                End Set
            End Property

            Public Property QcMeasSeq() As String
                Get
                    Return Me._QcMeasSeq
                End Get
                Set(ByVal value As String)
                    Me._QcMeasSeq = value
                End Set
            End Property

            Public Property ReagentType() As String
                Get
                    Return Me._ReagentType
                End Get
                Set(ByVal value As String)
                    Me._ReagentType = value
                End Set
            End Property

            Public Property UpperRimit() As String
                Get
                    Return Me._UpperRimit
                End Get
                Set(ByVal value As String)
                    Me._UpperRimit = value
                End Set
            End Property

            Public Property LowerRimit() As String
                Get
                    Return Me._LowerRimit
                End Get
                Set(ByVal value As String)
                    Me._LowerRimit = value
                End Set
            End Property

            Public Property RegentExprtDate() As String
                Get
                    Return Me._RegentExprtDate
                End Get
                Set(ByVal value As String)
                    Me._RegentExprtDate = value
                End Set
            End Property

            Public Property SensorExprtDate() As String
                Get
                    Return Me._SensorExprtDate
                End Get
                Set(ByVal value As String)
                    Me._SensorExprtDate = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Cache filled by load; it is cleared and refilled in place, never replaced.
        ''' </summary>
        Private _List As New List(Of Record)

        ''' <summary>
        ''' Fixes the table every query in this class targets; CreateTbl also uses it to name the
        ''' SQL Server primary key constraint.
        ''' </summary>
        Public Sub New()
            _TableName = "DATA_QC"
        End Sub

        ''' <summary>
        ''' Returns the cached list itself, not a copy, so a caller holding it will see it emptied
        ''' and refilled by the next load.
        ''' </summary>
        Public Function GetAll() As List(Of Record)
            Return _List
        End Function

        ''' <summary>
        ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. a'b
        ''' becomes a''b. Nothing is returned unchanged, and VB's &amp; then concatenates it as an
        ''' empty string.
        ''' </summary>
        Private Shared Function EscapeSql(ByVal value As String) As String
            If value Is Nothing Then Return value
            Return value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Replaces the cache with one Record per row, in the row order of prmdt. prmdt must not be
        ''' Nothing, because its Rows are read with no check.
        ''' </summary>
        Private Sub LoadDataTable(ByVal prmdt As DataTable)
            ' Clearing first keeps rows from an earlier load from piling up with the new ones.
            _List.Clear()

            For i = 0 To prmdt.Rows.Count - 1
                Dim row = prmdt.Rows(i)

                Dim rec As New Record
                With rec
                    .SerialNo = NullConvertNothing(row("SERIAL_NO"))
                    .MeasDay = NullConvertNothing(row("MEAS_DAY"))
                    .MeasTime = NullConvertNothing(row("MEAS_TIME"))
                    ' The converted value is assigned to an Integer property, so VB's implicit
                    ' conversion applies here.
                    .MeasValue = NullConvertNothing(row("MEAS_VALUE"))
                    .QCPass = NullConvertNothing(row("QC_PASS"))
                    .ContMark = NullConvertNothing(row("CONT_MARK"))
                    .DelMark = NullConvertNothing(row("DEL_MARK"))
                    .TempMark = NullConvertNothing(row("TEMP_ERR_MARK"))
                    .HlFlg = NullConvertNothing(row("HL_FLG"))
                    .SensorLotNo = NullConvertNothing(row("SENSOR_LOTNO"))
                    .ReagentLotNo = NullConvertNothing(row("REAGENT_LOTNO"))
                    .MeasUserId = NullConvertNothing(row("MEAS_USERID"))
                    .QcMeasSeq = NullConvertNothing(row("QC_MEAS_SEQ"))
                    .ReagentType = NullConvertNothing(row("REAGENT_TYPE"))
                    .UpperRimit = NullConvertNothing(row("UPPER_LIMIT"))
                    .LowerRimit = NullConvertNothing(row("LOWER_LIMIT"))
                    .RegentExprtDate = NullConvertNothing(row("REGENT_EXPRY_DATE"))
                    .SensorExprtDate = NullConvertNothing(row("SENSOR_EXPRY_DATE"))
                End With

                _List.Add(rec)
            Next

        End Sub

        ''' <summary>
        ''' Removes every row whose PATIENT_ID matches, in a single statement, with no count or
        ''' result returned.
        ''' </summary>
        Public Sub DeleteByPatientId(ByVal prmPatientID As String)

            Dim strDelQuery As String

            strDelQuery = "DELETE FROM  " & _TableName
            strDelQuery += " WHERE PATIENT_ID= '" & EscapeSql(prmPatientID) & "'"
            My.Application.DB.ExecuteSQL(strDelQuery)

        End Sub

        ''' <summary>
        ''' Upserts each record in list order, costing one SELECT plus one write per record. If two
        ''' records share a key, the first is inserted and the second finds it and updates it, so
        ''' the later one's values remain. It returns True whenever it finishes; a failing statement
        ''' raises instead of returning False.
        ''' </summary>
        Public Function Regist(ByVal prmList As List(Of Record)) As Boolean

            For i = 0 To prmList.Count - 1

                ' The existence check uses only the three key columns, so a record whose other
                ' fields differ still takes the update path.
                If isExist(prmList(i)) Then
                    update(prmList(i))
                Else
                    insert(prmList(i))
                End If

            Next

            Return True

        End Function

        ''' <summary>
        ''' True when any row already has this record's SERIAL_NO, MEAS_DAY and MEAS_TIME. This
        ''' mirrors the primary key, so it tells Regist whether an INSERT would collide.
        ''' </summary>
        Private Function isExist(ByVal rec As Record) As Boolean

            Dim strQuery As String
            Dim dt As DataTable

            strQuery = "SELECT * FROM  " & _TableName
            strQuery += " WHERE SERIAL_NO ='" & EscapeSql(rec.SerialNo) & "'"
            strQuery += " AND   MEAS_DAY  ='" & EscapeSql(rec.MeasDay) & "'"
            strQuery += " AND   MEAS_TIME ='" & EscapeSql(rec.MeasTime) & "'"

            dt = My.Application.DB.GetDataTable(strQuery)
            Return dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Stricter than isExist: it also requires MEAS_VALUE and REAGENT_TYPE to match. With the
        ''' same key but a stored value of 118 against rec.MeasValue 120, isExist is True but this
        ''' is False.
        ''' </summary>
        Public Function IsExistBy(ByVal rec As Record) As Boolean
            Dim strQuery As String
            Dim dt As DataTable

            strQuery = "SELECT * FROM  " & _TableName
            strQuery += " WHERE SERIAL_NO ='" & EscapeSql(rec.SerialNo) & "'"
            strQuery += " AND MEAS_DAY  ='" & EscapeSql(rec.MeasDay) & "'"
            strQuery += " AND MEAS_TIME ='" & EscapeSql(rec.MeasTime) & "'"

            ' MeasValue is an Integer, so it is appended without quotes and needs no escaping.
            strQuery += " AND MEAS_VALUE = " & rec.MeasValue
            strQuery += " AND REAGENT_TYPE ='" & EscapeSql(rec.ReagentType) & "'"

            dt = My.Application.DB.GetDataTable(strQuery)
            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Finds the ward name, meter name and user name for one measurement and returns them
        ''' through the ByRef arguments. If no row matches, or the query yields Nothing, the three
        ''' arguments keep whatever the caller passed in.
        ''' </summary>
        Public Sub SetQCData(ByVal strSerialNo As String, ByVal strMeasDay As String, ByVal strMeasTime As String, ByRef ByotoName As String, ByRef MachineName As String, ByRef UserName As String)

            Dim dt As DataTable
            Dim strSelQuery As String

            strSelQuery = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
            ' The nested parentheses around each LEFT JOIN are the form the Access/Jet SQL dialect
            ' needs for more than one join. LEFT JOIN keeps the QC row even when the meter, ward
            ' or user lookup has no match, leaving those names null.
            strSelQuery += " FROM ((DATA_QC a LEFT JOIN INF_POCT_METER_LOCATION b "
            strSelQuery += " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
            strSelQuery += " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
            strSelQuery += " ON a.MEAS_USERID = d.USER_ID "

            strSelQuery += " WHERE a.SERIAL_NO = '" & EscapeSql(strSerialNo) & "' "
            strSelQuery += "   AND a.MEAS_DAY  = '" & EscapeSql(strMeasDay) & "' "
            strSelQuery += "   AND a.MEAS_TIME = '" & EscapeSql(strMeasTime) & "' "

            ' Only the first row is read below, so this ordering decides which row supplies the
            ' names if the joins return several.
            strSelQuery += " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "

            dt = My.Application.DB.GetDataTable(strSelQuery)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ByotoName = NullConvertNothing(dt.Rows(0)("BYOTO_NAME"))
                MachineName = NullConvertNothing(dt.Rows(0)("MACHINE_NAME"))
                UserName = NullConvertNothing(dt.Rows(0)("USER_NAME"))
            End If
        End Sub

        ''' <summary>
        ''' Builds the DDL in Access/Jet types (TEXT(n), LONG) and rewrites it for SQL Server before
        ''' running it. It always issues CREATE TABLE, so running it when the table already exists
        ''' leaves the outcome to the database.
        ''' </summary>
        Public Sub CreateTbl()

            Dim strQuery As String


            strQuery = "CREATE TABLE " & _TableName & " ( " _
                & " SERIAL_NO TEXT(20)   " _
                & ",MEAS_DAY TEXT(8)  " _
                & ",MEAS_TIME TEXT(8)  " _
                & ",MEAS_VALUE LONG  " _
                & ",QC_PASS TEXT(5)  " _
                & ",CONT_MARK TEXT(1)   " _
                & ",DEL_MARK TEXT(1)  " _
                & ",TEMP_ERR_MARK TEXT(1)  " _
                & ",HL_FLG TEXT(1)  " _
                & ",SENSOR_LOTNO TEXT(25)  " _
                & ",REAGENT_LOTNO TEXT(25)  " _
                & ",MEAS_USERID TEXT(15)  " _
                & ",QC_MEAS_SEQ TEXT(8)  " _
                & ",REAGENT_TYPE TEXT(1)  " _
                & ",UPPER_LIMIT TEXT(5)  " _
                & ",LOWER_LIMIT TEXT(5)  " _
                & ",REGENT_EXPRY_DATE TEXT(8)  " _
                & ",SENSOR_EXPRY_DATE TEXT(8)  " _
                & ", CONSTRAINT PrimaryKey PRIMARY KEY (SERIAL_NO, MEAS_DAY,MEAS_TIME ) )"

            ' The rewrites are plain substring replacements over the whole statement, so any
            ' column name containing TEXT or "LONG " would be changed too.
            If My.Application.DB.GetDBType = "SQLSERVER" Then
                ' -- SQL SERVER用に項目タイプ等を変更
                strQuery = strQuery.Replace("LONG ", "int ")
                ' Turns TEXT(20) into nvarchar(20) and keeps each length.
                strQuery = strQuery.Replace("TEXT", "nvarchar")
                ' SQL Server requires constraint names to be unique within a schema, so the key
                ' name gets the table name as a prefix.
                strQuery = strQuery.Replace("PrimaryKey", _TableName & "_PrimaryKey")
            End If

            My.Application.DB.ExecuteSQL(strQuery)

        End Sub

        ''' <summary>
        ''' Overwrites every non-key column of the row matched by the three key columns. The key
        ''' itself is never changed here, so moving a record to a new key takes a delete and an
        ''' insert.
        ''' </summary>
        Private Sub update(ByVal rec As Record)

            Dim strQuery As String

            strQuery = ""

            strQuery = "UPDATE " & _TableName & " SET "

            strQuery += "  MEAS_VALUE =" & rec.MeasValue
            strQuery += ", QC_PASS='" & EscapeSql(rec.QCPass) & "'"
            strQuery += ", CONT_MARK='" & EscapeSql(rec.ContMark) & "'"
            strQuery += ", DEL_MARK='" & EscapeSql(rec.DelMark) & "'"
            strQuery += ", TEMP_ERR_MARK='" & EscapeSql(rec.TempMark) & "'"
            strQuery += ", HL_FLG='" & EscapeSql(rec.HlFlg) & "'"
            strQuery += ", SENSOR_LOTNO='" & EscapeSql(rec.SensorLotNo) & "'"
            strQuery += ", REAGENT_LOTNO='" & EscapeSql(rec.ReagentLotNo) & "'"
            ' MEAS_USERID alone goes through ConvertStr before escaping, in both update and
            ' insert.
            strQuery += ", MEAS_USERID='" & EscapeSql(ConvertStr(rec.MeasUserId)) & "'"
            strQuery += ", QC_MEAS_SEQ='" & EscapeSql(rec.QcMeasSeq) & "'"
            strQuery += ", REAGENT_TYPE='" & EscapeSql(rec.ReagentType) & "'"
            strQuery += ", UPPER_LIMIT='" & EscapeSql(rec.UpperRimit) & "'"

            strQuery += ", LOWER_LIMIT='" & EscapeSql(rec.LowerRimit) & "'"
            strQuery += ", REGENT_EXPRY_DATE='" & EscapeSql(rec.RegentExprtDate) & "'"
            strQuery += ", SENSOR_EXPRY_DATE='" & EscapeSql(rec.SensorExprtDate) & "'"

            ' The three key conditions must stay in step with isExist, or Regist could pick update
            ' for a row this WHERE clause does not match.
            strQuery += "WHERE SERIAL_NO ='" & EscapeSql(rec.SerialNo) & "'"
            strQuery += "AND   MEAS_DAY  ='" & EscapeSql(rec.MeasDay) & "'"
            strQuery += "AND   MEAS_TIME ='" & EscapeSql(rec.MeasTime) & "'"

            My.Application.DB.ExecuteSQL(strQuery)

        End Sub

        ''' <summary>
        ''' Adds one full row of all 18 columns. Regist calls it only after isExist finds no row
        ''' with the key, since a duplicate key would break the primary key built by CreateTbl.
        ''' </summary>
        Private Sub insert(ByVal rec As Record)

            Dim strQuery As String

            strQuery = ""

            strQuery = "INSERT INTO " & _TableName & " ("
            strQuery += " SERIAL_NO"
            strQuery += ", MEAS_DAY"
            strQuery += ", MEAS_TIME"
            strQuery += ", MEAS_VALUE"
            strQuery += ", QC_PASS"

            strQuery += ", CONT_MARK"
            strQuery += ", DEL_MARK"
            strQuery += ", TEMP_ERR_MARK"
            strQuery += ", HL_FLG"
            strQuery += ", SENSOR_LOTNO"

            strQuery += ", REAGENT_LOTNO"
            strQuery += ", MEAS_USERID"
            strQuery += ", QC_MEAS_SEQ"
            strQuery += ", REAGENT_TYPE"
            strQuery += ", UPPER_LIMIT"

            strQuery += ", LOWER_LIMIT"
            strQuery += ", REGENT_EXPRY_DATE"
            strQuery += ", SENSOR_EXPRY_DATE"

            ' The VALUES list below must keep the same order and count as the column list above; a
            ' mismatch shifts values into the wrong columns with no error if the types still fit.
            strQuery += " ) VALUES ("

            strQuery += "'" & EscapeSql(rec.SerialNo) & "'"
            strQuery += ",'" & EscapeSql(rec.MeasDay) & "'"
            strQuery += ",'" & EscapeSql(rec.MeasTime) & "'"
            ' Unquoted, because MEAS_VALUE is numeric.
            strQuery += "," & rec.MeasValue
            strQuery += ",'" & EscapeSql(rec.QCPass) & "'"
            strQuery += ",'" & EscapeSql(rec.ContMark) & "'"

            strQuery += ",'" & EscapeSql(rec.DelMark) & "'"
            strQuery += ",'" & EscapeSql(rec.TempMark) & "'"
            strQuery += ",'" & EscapeSql(rec.HlFlg) & "'"
            strQuery += ",'" & EscapeSql(rec.SensorLotNo) & "'"

            strQuery += ",'" & EscapeSql(rec.ReagentLotNo) & "'"
            strQuery += ",'" & EscapeSql(ConvertStr(rec.MeasUserId)) & "'"
            strQuery += ",'" & EscapeSql(rec.QcMeasSeq) & "'"
            strQuery += ",'" & EscapeSql(rec.ReagentType) & "'"
            strQuery += ",'" & EscapeSql(rec.UpperRimit) & "'"

            strQuery += ",'" & EscapeSql(rec.LowerRimit) & "'"
            strQuery += ",'" & EscapeSql(rec.RegentExprtDate) & "'"
            strQuery += ",'" & EscapeSql(rec.SensorExprtDate) & "'"

            strQuery += " ) "

            My.Application.DB.ExecuteSQL(strQuery)

        End Sub

        ''' <summary>
        ''' Reloads the whole table with no filter or ORDER BY, so list order is whatever the
        ''' database returns. It replaces any earlier contents of the list GetAll hands out.
        ''' </summary>
        Public Sub load()

            Dim dt As DataTable

            Dim strQuery As String

            strQuery = ""

            strQuery = "SELECT * FROM " & _TableName

            dt = My.Application.DB.GetDataTable(strQuery)
            LoadDataTable(dt)
        End Sub

    End Class

End Namespace
