' Reads and writes INF_POCT_SEND_TERM rows, each identified by type code, serial number,
' measurement day, time, sequence and terminal ID. Load and Loadbyp query the table and pass the
' result to SetDataTable, which builds a fresh Records list whose size ReCordCount reports. Regist
' asks isExist about the six-column key of a record, then calls Update or Insert. Every query goes
' to My.Application.DB, not to the inherited DB property.
Namespace Common
Public Class InfPoctSendTermDao
    Inherits BaseDao

#Region "構造体"
    ''' <summary>
    ''' Plain holder for one row; all columns, the dates included, are strings.
    ''' </summary>
    Public Class Record
        Public TypeCode As String
        Public SerialNo As String
        Public MeasDay As String
        Public MeasTime As String
        Public MeasSeq As String
        Public TermId As String
        Public RegistDate As String
        Public UpdateDate As String
    End Class
#End Region

    ' テーブル名
    Private Const Table As String = "INF_POCT_SEND_TERM"

    ' 列セット
    Private Records As New List(Of Record)

    ''' <summary>
    ''' 全てロード
    ''' </summary>
    Public Sub Load()

        Dim sql As String = ""

        sql = " SELECT * FROM INF_POCT_SEND_TERM "
        ' Sorting by the key columns, terminal last, gives Records in key order.
        sql &= " ORDER BY TYPE_CODE, SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, TERM_ID"

        My.Application.DB.GetDataTable(sql)
        SetDataTable(My.Application.DB.GetDataTable(sql))

    End Sub

    ''' <summary>
    ''' パラメータ指定されたものだけロード
    ''' </summary>
    Public Sub Loadbyp(ByVal prmTypeCode As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmTermId As String)

        Dim sql As String = ""

        sql = " SELECT * FROM INF_POCT_SEND_TERM "

        ' Matches on all six key columns, the same condition that isExist and Update use.
        sql &= " WHERE TYPE_CODE ='" & EscapeSql(prmTypeCode) & "' "
        sql &= " AND SERIAL_NO ='" & EscapeSql(prmSerialNo) & "' "
        sql &= " AND MEAS_DAY ='" & EscapeSql(prmMeasDay) & "' "
        sql &= " AND MEAS_TIME ='" & EscapeSql(prmMeasTime) & "' "
        sql &= " AND MEAS_SEQ ='" & EscapeSql(prmMeasSeq) & "' "
        sql &= " AND TERM_ID ='" & EscapeSql(prmTermId) & "' "

        My.Application.DB.GetDataTable(sql)
        SetDataTable(My.Application.DB.GetDataTable(sql))

    End Sub

    Private Function isExist(ByVal prmData As Record) As Boolean
        ' Starts as False and becomes True only when the SELECT returns at least one row.
        Dim ret As Boolean

        Dim sql As String = ""

        sql = "SELECT * FROM INF_POCT_SEND_TERM"

        sql &= " WHERE TYPE_CODE ='" & EscapeSql(prmData.TypeCode) & "' "
        sql &= " AND SERIAL_NO ='" & EscapeSql(prmData.SerialNo) & "' "
        sql &= " AND MEAS_DAY ='" & EscapeSql(prmData.MeasDay) & "' "
        sql &= " AND MEAS_TIME ='" & EscapeSql(prmData.MeasTime) & "' "
        sql &= " AND MEAS_SEQ ='" & EscapeSql(prmData.MeasSeq) & "' "
        sql &= " AND TERM_ID ='" & EscapeSql(prmData.TermId) & "' "

        Dim dt As DataTable = My.Application.DB.GetDataTable(sql)

        If (dt.Rows.Count > 0) Then
            ret = True
        End If

        Return ret
    End Function

    Public Function Regist(ByVal prmRecord As Record) As Boolean

        If (isExist(prmRecord)) Then
            ' An existing row gets only its UPDATE_DATE changed, so REGIST_DATE keeps the value
            ' from the first insert.
            Update(prmRecord)
        Else
            Insert(prmRecord)
        End If

        ' True is returned on every path that completes; failures surface as exceptions from the
        ' database calls.
        Return True
    End Function

    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' A new list replaces the old one, so an empty result leaves Records empty and ReCordCount
        ' at 0.
        Records = New List(Of Record)

        For i = 0 To DbData.Rows.Count - 1
            Dim Record = New Record
            ' Columns are read by name, so a missing column makes the DataRow indexer throw
            ' ArgumentException.
            Record.TypeCode = NullConvert(DbData.Rows(i)("TYPE_CODE"))
            Record.SerialNo = NullConvert(DbData.Rows(i)("SERIAL_NO"))
            Record.MeasDay = NullConvert(DbData.Rows(i)("MEAS_DAY"))
            Record.MeasTime = NullConvert(DbData.Rows(i)("MEAS_TIME"))
            Record.MeasSeq = NullConvert(DbData.Rows(i)("MEAS_SEQ"))
            Record.TermId = NullConvert(DbData.Rows(i)("TERM_ID"))
            Record.RegistDate = NullConvert(DbData.Rows(i)("REGIST_DATE"))
            Record.UpdateDate = NullConvert(DbData.Rows(i)("UPDATE_DATE"))

            Records.Add(Record)
        Next

    End Sub

    Public Sub Insert(ByVal prmData As Record)

        ' Insert makes no existence check of its own; Regist calls it only after isExist found no
        ' row.
        Dim Sql As String = "INSERT INTO INF_POCT_SEND_TERM ("
        Sql &= "  TYPE_CODE  "
        Sql &= " ,SERIAL_NO  "
        Sql &= " ,MEAS_DAY "
        Sql &= " ,MEAS_TIME "
        Sql &= " ,MEAS_SEQ "
        Sql &= " ,TERM_ID "
        Sql &= " ,REGIST_DATE "
        Sql &= " ,UPDATE_DATE "
        Sql &= " ) "
        Sql &= " VALUES ("
        Sql &= " '" & EscapeSql(prmData.TypeCode) & "'"
        Sql &= ", '" & EscapeSql(prmData.SerialNo) & "'"
        Sql &= ", '" & EscapeSql(prmData.MeasDay) & "'"
        Sql &= ", '" & EscapeSql(prmData.MeasTime) & "'"
        Sql &= ", '" & EscapeSql(prmData.MeasSeq) & "'"
        Sql &= ", '" & EscapeSql(prmData.TermId) & "'"
        Sql &= ", '" & EscapeSql(prmData.RegistDate) & "'"
        Sql &= ", '" & EscapeSql(prmData.UpdateDate) & "'"
        Sql &= " ) "

        My.Application.DB.ExecuteSQL(Sql)
    End Sub

    Private Sub Update(ByVal prmData As Record)
        Dim Sql As String = "UPDATE INF_POCT_SEND_TERM SET"
        ' UPDATE_DATE is the only column set; the other fields of prmData serve only as the key.
        Sql &= "  UPDATE_DATE ='" & EscapeSql(prmData.UpdateDate) & "'"
        Sql &= " WHERE TYPE_CODE ='" & EscapeSql(prmData.TypeCode) & "' "
        Sql &= " AND SERIAL_NO ='" & EscapeSql(prmData.SerialNo) & "' "
        Sql &= " AND MEAS_DAY ='" & EscapeSql(prmData.MeasDay) & "' "
        Sql &= " AND MEAS_TIME ='" & EscapeSql(prmData.MeasTime) & "' "
        Sql &= " AND MEAS_SEQ ='" & EscapeSql(prmData.MeasSeq) & "' "
        Sql &= " AND TERM_ID ='" & EscapeSql(prmData.TermId) & "' "
        My.Application.DB.ExecuteSQL(Sql)
    End Sub

    Public Function ReCordCount() As Integer
        Return Records.Count
    End Function

End Class
End Namespace
