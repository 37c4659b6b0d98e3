' Stores and reads error records in DATA_METER_RPT_002, each identified by terminal id, group
' sequence and data sequence, with the error id, information and date kept as text. The
' constructor opens one DBCommon connection, and every statement uses it. Loadbyp loads the
' matching rows into DataMeterRpt002s. Regist checks that list to pick Update or Insert, so it
' needs an earlier Loadbyp. GetMaxGroupSeqby supplies the next group number for this machine.
Option Explicit On

Imports LogLib.Log
Imports LogLib.Common
Imports Db
Imports OrderDtl

Namespace Common

    Public Class DataMeterRpt002Dao
        Inherits BaseDao

        Private Const TableName As String = "DATA_METER_RPT_002"

        ''' <summary>
        ''' Filled by Loadbyp and replaced on each load; it stays Nothing before the first load, so
        ''' Regist and ReCordCount depend on that call.
        ''' </summary>
        Public DataMeterRpt002s As List(Of DataMeterRpt002)

        ''' <summary>
        ''' Shared by every query and command here until Disconnect is called.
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
        ''' Single quotes are doubled so the text stays inside its quoted literal: "it's" becomes
        ''' "it''s".
        ''' </summary>
        Private Shared Function ToSqlText(ByVal value As String) As String
            Return Replace(value, "'", "''")
        End Function

        ''' <summary>
        ''' Turns text into a bare number for unquoted SQL: Val takes the leading numeric part, or 0
        ''' if there is none, and Trim drops the space Str adds, so "3" gives "3" and "x" gives "0".
        ''' </summary>
        Private Shared Function ToSqlNumber(ByVal value As String) As String
            Return Trim(Str(Val(value)))
        End Function

        Public Sub Loadbyp(ByVal prmTermId As String, _
                           ByVal prmGroupSeq As String, ByVal prmDataSeq As String)

            Dim strSQL As String = ""

            strSQL = " SELECT * FROM " & Common.DataMeterRpt002Dao.TableName & " "

            ' The key values are converted here in the same way as in Insert, Update and delete,
            ' so the same input text gives the same key in every statement.
            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmTermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmGroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmDataSeq) & " "

            strSQL = strSQL & " ORDER BY TERM_ID, GROUP_SEQ, DATA_SEQ"

            _db.GetDataTable(strSQL)
            SetDataTable(_db.GetDataTable(strSQL))
        End Sub

        ''' <summary>
        ''' The next group number for this machine: with no stored rows for the machine name, no row
        ''' comes back and the result is 1, and a stored maximum of 9 gives 10.
        ''' </summary>
        Public Function GetMaxGroupSeqby() As Long

            Dim dt As DataTable
            Dim Seq As Long = 0

            Dim strSQL As String = ""
            dt = New DataTable

            strSQL = " SELECT MAX(GROUP_SEQ) FROM " & Common.DataMeterRpt002Dao.TableName & " "
            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(System.Environment.MachineName) & "' "
            strSQL = strSQL & " GROUP BY TERM_ID"

            dt = _db.GetDataTable(strSQL)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Seq = Text.NullConvertZero(dt.Rows(0).Item(0))
            End If

            Seq = Seq + 1

            Return Seq

        End Function

        Public Sub Regist(ByVal prmData As DataMeterRpt002)

            Dim IsData As Boolean = False

            ' A linear search of the loaded list on all three key fields, compared as text; a
            ' match means the row exists and is updated, otherwise it is inserted.
            For i = 0 To (DataMeterRpt002s.Count - 1)
                If (DataMeterRpt002s.Item(i).TermId = prmData.TermId And _
                   DataMeterRpt002s.Item(i).GroupSeq = prmData.GroupSeq And _
                   DataMeterRpt002s.Item(i).DataSeq = prmData.DataSeq) Then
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
            Dim Data As DataMeterRpt002

            ' Each call starts a fresh list, so only the latest query result is kept.
            DataMeterRpt002s = New List(Of DataMeterRpt002)

            For i = 0 To DbData.Rows.Count - 1
                Data = New DataMeterRpt002
                Data.TermId = Text.NullConvert(DbData.Rows(i).Item("TERM_ID"))
                Data.GroupSeq = Text.NullConvertZero(DbData.Rows(i).Item("GROUP_SEQ"))
                Data.DataSeq = Text.NullConvertZero(DbData.Rows(i).Item("DATA_SEQ"))
                Data.SetByotoId = Text.NullConvert(DbData.Rows(i).Item("SET_BYOTO_ID"))
                Data.SerialNo = Text.NullConvert(DbData.Rows(i).Item("SERIAL_NO"))
                Data.ErrorId = Text.NullConvert(DbData.Rows(i).Item("ERROR_ID"))
                Data.ErrorInfo = Text.NullConvert(DbData.Rows(i).Item("ERROR_INFO"))
                ' ERROR_DATE is read as text like the other error columns, so its format is
                ' whatever the conversion to string gives.
                Data.ErrorDate = Text.NullConvert(DbData.Rows(i).Item("ERROR_DATE"))

                DataMeterRpt002s.Add(Data)
            Next
        End Sub

        Public Sub Insert(ByVal prmData As DataMeterRpt002)

            ' Value order must follow the column list: key fields first, then the five data
            ' columns.
            Dim strSQL As String = "INSERT INTO " & Common.DataMeterRpt002Dao.TableName & " ("

            strSQL = strSQL & "  TERM_ID  "
            strSQL = strSQL & " ,GROUP_SEQ  "
            strSQL = strSQL & " ,DATA_SEQ "

            strSQL = strSQL & " ,SET_BYOTO_ID "
            strSQL = strSQL & " ,SERIAL_NO "
            strSQL = strSQL & " ,ERROR_ID "
            strSQL = strSQL & " ,ERROR_INFO "
            strSQL = strSQL & " ,ERROR_DATE "

            strSQL = strSQL & " ) "
            strSQL = strSQL & " VALUES ("

            strSQL = strSQL & " '" & ToSqlText(prmData.TermId) & "'"
            strSQL = strSQL & ", " & ToSqlNumber(prmData.GroupSeq) & ""
            strSQL = strSQL & ", " & ToSqlNumber(prmData.DataSeq) & ""

            strSQL = strSQL & ", '" & ToSqlText(prmData.SetByotoId) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.SerialNo) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.ErrorId) & "'"
            strSQL = strSQL & ", '" & ToSqlText(prmData.ErrorInfo) & "'"
            ' The error date is written as a quoted text literal, not as a date value.
            strSQL = strSQL & ", '" & ToSqlText(prmData.ErrorDate) & "'"

            strSQL = strSQL & " ) "

            _db.ExecuteSQL(strSQL)

        End Sub

        Private Sub Update(ByVal prmData As DataMeterRpt002)

            ' The key fields are never changed here; they only appear in the WHERE clause.
            Dim strSQL As String = "UPDATE " & Common.DataMeterRpt002Dao.TableName & " SET"

            strSQL = strSQL & "  SERIAL_NO ='" & ToSqlText(prmData.SerialNo) & "'"
            strSQL = strSQL & " ,SET_BYOTO_ID ='" & ToSqlText(prmData.SetByotoId) & "'"
            strSQL = strSQL & " ,ERROR_ID ='" & ToSqlText(prmData.ErrorId) & "'"
            strSQL = strSQL & " ,ERROR_INFO ='" & ToSqlText(prmData.ErrorInfo) & "'"
            strSQL = strSQL & " ,ERROR_DATE ='" & ToSqlText(prmData.ErrorDate) & "'"

            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmData.TermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "

            _db.ExecuteSQL(strSQL)

        End Sub

        Private Sub delete(ByVal prmData As DataMeterRpt002)

            Dim strSQL As String = "DELETE FROM " & Common.DataMeterRpt002Dao.TableName & " "

            ' Removes the rows with this key, using the same three-field match as Update.
            strSQL = strSQL & " WHERE TERM_ID ='" & ToSqlText(prmData.TermId) & "' "
            strSQL = strSQL & " AND GROUP_SEQ =" & ToSqlNumber(prmData.GroupSeq) & " "
            strSQL = strSQL & " AND DATA_SEQ =" & ToSqlNumber(prmData.DataSeq) & " "


            _db.ExecuteSQL(strSQL)

        End Sub

        ''' <summary>
        ''' Gives the row count of the latest Loadbyp.
        ''' </summary>
        Public Function ReCordCount() As Integer
            Return Me.DataMeterRpt002s.Count
        End Function

        ''' <summary>
        ''' All fields are strings, including the two sequence numbers and the error date.
        ''' </summary>
        Public Class DataMeterRpt002
            Public TermId As String
            Public GroupSeq As String
            Public DataSeq As String
            Public SetByotoId As String
            Public SerialNo As String
            Public ErrorId As String
            Public ErrorInfo As String
            Public ErrorDate As String
        End Class
    End Class
End Namespace
