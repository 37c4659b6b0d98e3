' Reads and writes rows of the DATA_METER_RPT_001 table, keyed by terminal id, group sequence and
' data sequence, by building SQL text and running it through one DBCommon connection opened in the
' constructor. Loadbyp fills the public DataMeterRpt001s list, and Regist then searches that list
' to choose between Update and Insert, so Loadbyp must run before Regist or ReCordCount.
' GetMaxGroupSeqby gives the next group number for the current machine. Text values pass through
' ToSqlText and sequence values through ToSqlNumber before they go into the SQL.
Option Explicit On

Imports LogLib.Log
Imports LogLib.Common
Imports Db
Imports OrderDtl

Namespace Common

    Public Class DataMeterRpt001Dao
        Inherits BaseDao

        Private Const TableName As String = "DATA_METER_RPT_001"

        ''' <summary>
        ''' Holds the rows from the latest Loadbyp; it is Nothing until the first load, and each
        ''' load replaces it.
        ''' </summary>
        Public DataMeterRpt001s As List(Of DataMeterRpt001)

        ''' <summary>
        ''' This single connection is used by every query and command in the class, and Disconnect
        ''' is the class's own way to close it.
        ''' </summary>
        Private _db As DBCommon = Nothing

        Public Sub New()
            _db = Nothing
            _db = New DBCommon
            _db.Connect()
        End Sub

        Public Sub Disconnect()
            _db.Disconnect()
        End Sub

        ''' <summary>
        ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
        ''' becomes O''Neil.
        ''' </summary>
        Private Shared Function ToSqlText(ByVal value As String) As String
            Return Replace(value, "'", "''")
        End Function

        ''' <summary>
        ''' Val reads the leading number of the text and gives 0 when there is none, and Str puts a
        ''' space before a non-negative number, which Trim removes: "12abc" gives "12" and "" gives
        ''' "0".
        ''' </summary>
        Private Shared Function ToSqlNumber(ByVal value As String) As String
            Return Trim(Str(Val(value)))
        End Function

        Public Sub Loadbyp(ByVal prmTermId As String, _
                           ByVal prmGroupSeq As String, ByVal prmDataSeq As String)

            Dim strSQL As String = ""

            strSQL = " SELECT * FROM " & Common.DataMeterRpt001Dao.TableName & " "

            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmTermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmGroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmDataSeq) & " "

            strSQL = strSQL & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

            _db.GetDataTable(strSQL)
            ' The matching rows go into DataMeterRpt001s, which Regist and ReCordCount then read.
            SetDataTable(_db.GetDataTable(strSQL))
        End Sub

        ''' <summary>
        ''' Returns one more than the largest GROUP_SEQ stored under this machine's name as TERM_ID.
        ''' A stored maximum of 5 gives 6. A machine with no rows gets 1, because the query returns
        ''' no row and Seq stays 0.
        ''' </summary>
        Public Function GetMaxGroupSeqby() As Long

            Dim dt As DataTable
            Dim Seq As Long = 0

            Dim strSQL As String = ""
            dt = New DataTable

            strSQL = " SELECT MAX(GROUP_SEQ) FROM " & Common.DataMeterRpt001Dao.TableName & " "
            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(System.Environment.MachineName) & "' "
            strSQL = strSQL & " GROUP BY TERM_ID"

            dt = _db.GetDataTable(strSQL)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Seq = Text.NullConvertZero(dt.Rows(0).Item(0))
            End If

            Seq = Seq + 1

            Return Seq

        End Function

        Public Sub Regist(ByVal prmData As DataMeterRpt001)

            Dim IsData As Boolean = False

            ' The match is made against the loaded list, not the database, and the three key
            ' fields are compared as text; with no match the record is inserted.
            For i = 0 To (DataMeterRpt001s.Count - 1)
                If (DataMeterRpt001s.Item(i).TermId = prmData.TermId And _
                   DataMeterRpt001s.Item(i).GroupSeq = prmData.GroupSeq And _
                   DataMeterRpt001s.Item(i).DataSeq = prmData.DataSeq) Then
                    IsData = True
                    Exit For
                End If
            Next

            If IsData Then
                Update(prmData)
            Else
                Insert(prmData)
            End If
        End Sub

        Private Sub SetDataTable(ByVal DbData As DataTable)
            Dim Data As DataMeterRpt001

            ' A new list is built on each call, so rows from an earlier load do not remain.
            DataMeterRpt001s = New List(Of DataMeterRpt001)

            For i = 0 To DbData.Rows.Count - 1
                Data = New DataMeterRpt001
                ' Columns are read by name, so the query must return every one of them.
                Data.TermId = Text.NullConvert(DbData.Rows(i).Item("TERM_ID"))
                Data.GroupSeq = Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ"))
                Data.DataSeq = Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ"))
                Data.SetByotoId = Text.NullConvert(DbData.Rows(i).Item("SET_BYOTO_ID"))
                Data.SetTerm = Text.NullConvert(DbData.Rows(i).Item("SET_TERM"))
                Data.ByotoId = Text.NullConvert(DbData.Rows(i).Item("BYOTO_ID"))
                Data.SerialNo = Text.NullConvert(DbData.Rows(i).Item("SERIAL_NO"))

                DataMeterRpt001s.Add(Data)
            Next
        End Sub

        Public Sub Insert(ByVal prmData As DataMeterRpt001)

            ' Columns and values are listed in the same order; TERM_ID and the text columns are
            ' quoted, and the two sequences are not.
            Dim strSQL As String = "INSERT INTO " & Common.DataMeterRpt001Dao.TableName & " ("

            strSQL = strSQL & "  TERM_ID  "
            strSQL = strSQL & " ,GROUP_SEQ  "
            strSQL = strSQL & " ,DATA_SEQ "

            strSQL = strSQL & " ,SET_BYOTO_ID "
            strSQL = strSQL & " ,SET_TERM "
            strSQL = strSQL & " ,BYOTO_ID "
            strSQL = strSQL & " ,SERIAL_NO "

            strSQL = strSQL & " ) "
            strSQL = strSQL & " VALUES ("

            strSQL = strSQL & " '" & ToSqlText(prmData.TermId) & "'"
            strSQL = strSQL & ", " & ToSqlNumber(prmData.GroupSeq) & ""
            strSQL = strSQL & ", " & ToSqlNumber(prmData.DataSeq) & ""

            strSQL = strSQL & ", '" & ToSqlText(prmData.SetByotoId) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.SetTerm) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.ByotoId) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.SerialNo) & "'"

            strSQL = strSQL & " ) "

            _db.ExecuteSQL(strSQL)

        End Sub

        Private Sub Update(ByVal prmData As DataMeterRpt001)

            Dim strSQL As String = "UPDATE " & Common.DataMeterRpt001Dao.TableName & " SET"

            ' Only the non-key columns change; the three key fields in the WHERE clause pick the
            ' row.
            strSQL = strSQL & "  SERIAL_NO ='" & ToSqlText(prmData.SerialNo) & "'"
            strSQL = strSQL & " ,BYOTO_ID ='" & ToSqlText(prmData.ByotoId) & "'"
            strSQL = strSQL & " ,SET_BYOTO_ID ='" & ToSqlText(prmData.SetByotoId) & "'"
            strSQL = strSQL & " ,SET_TERM ='" & ToSqlText(prmData.SetTerm) & "'"

            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmData.TermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "

            _db.ExecuteSQL(strSQL)

        End Sub

        Private Sub delete(ByVal prmData As DataMeterRpt001)

            Dim strSQL As String = "DELETE FROM " & Common.DataMeterRpt001Dao.TableName & " "

            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmData.TermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "


            _db.ExecuteSQL(strSQL)

        End Sub

        ''' <summary>
        ''' Gives the number of rows from the latest Loadbyp.
        ''' </summary>
        Public Function ReCordCount() As Integer
            Return Me.DataMeterRpt001s.Count
        End Function

        Public Class DataMeterRpt001
            ''' <summary>
            ''' Every field is a string, the sequence numbers too; they become numbers only when
            ''' ToSqlNumber builds the SQL.
            ''' </summary>
            Public TermId As String
            Public GroupSeq As String
            Public DataSeq As String
            Public SetByotoId As String
            Public SetTerm As String
            Public ByotoId As String
            Public SerialNo As String
        End Class
    End Class
End Namespace
