' Maps the table T_C48_SEND_INFO to a list of DataCharengeSendInfo records and back. Load runs one
' SELECT, newest ID first, and ConvertDataTable turns each row into a record, which is cached for
' GetAll. Regist inserts one record. The list-taking Update and Delete loop over their items and
' call the private single-record overloads, which find rows by the TERM_ID and ID pair. Every
' statement is a SQL string built by concatenation: text values go through EscapeSql and are
' quoted, numbers are unquoted. Call Load before GetAll, or GetAll returns Nothing.
Option Strict On

Namespace Common
Public Class DataCharengeSendInfoDao
    Inherits BaseDao

    ''' <summary>
    ''' Cache filled only by Load and returned as-is by GetAll; it holds Nothing until the first
    ''' Load.
    ''' </summary>
    Private _CharengeSendList As List(Of DataCharengeSendInfo)

    ''' <summary>
    ''' One record per table row, one property per column. Integer properties hold LONG columns,
    ''' Double properties hold FLOAT columns and String properties hold TEXT columns, as created by
    ''' CreateTbl.
    ''' </summary>
    Public Class DataCharengeSendInfo
        Public Property TermId As String
        Public Property Id As String
        Public Property PatientID As String
        Public Property StartDate As String
        Public Property EndDate As String
        Public Property Check01_1 As Integer
        Public Property Check01_1Time As Double
        Public Property Check01_2 As Integer
        Public Property Check01_2Time As Double
        Public Property Check02_1 As Integer
        Public Property Check02_1Time As Double
        Public Property Check02_2 As Integer
        Public Property Check02_2Time As Double
        Public Property Check03_1 As Integer
        Public Property Check03_1Time As Double
        Public Property Check03_2 As Integer
        Public Property Check03_2Time As Double
        Public Property Check04 As Integer
        Public Property Check04_Time As Double
        Public Property Check05 As Integer
        Public Property Check05_Time As Double
        Public Property Check06 As Integer
        Public Property Check06_Time As Double
        Public Property Check07_1 As Integer
        Public Property Check07_1Text As String
        Public Property Check07_1Time As Double
        Public Property Check07_2 As Integer
        Public Property Check07_2Text As String
        Public Property Check07_2Time As Double
        Public Property Check07_3 As Integer
        Public Property Check07_3Text As String
        Public Property Check07_3Time As Double
        Public Property Check07_4 As Integer
        Public Property Check07_4Text As String
        Public Property Check07_4Time As Double
        Public Property Check07_5 As Integer
        Public Property Check07_5Text As String
        Public Property Check07_5Time As Double

        Public Property DoctMemo As String
        Public Property Status As Integer
        Public Property SendDateTime As String
    End Class


    ''' <summary>
    ''' DirectCast needs the argument to be a DBCommon or a type derived from it, or it throws
    ''' InvalidCastException; Nothing passes through and leaves DB empty.
    ''' </summary>
    Public Sub New(prmDB As Object)
        Me.DB = DirectCast(prmDB, DBCommon)
    End Sub

    ''' <summary>
    ''' Returns the cached list instance itself, so changes a caller makes to it are seen by later
    ''' GetAll calls until the next Load.
    ''' </summary>
    Public Function GetAll() As List(Of DataCharengeSendInfo)
        Return _CharengeSendList
    End Function

    Public Sub Load()
        ' If GetDataTable throws, this empty list stays in place, so GetAll then returns an empty
        ' list rather than the rows from a previous Load.
        _CharengeSendList = New List(Of DataCharengeSendInfo)
        Dim sql As String = ""
        sql += "  SELECT * FROM T_C48_SEND_INFO "
        ' ID is a TEXT column, so the order is by string, not by number: descending, "9" comes
        ' before "10".
        sql += " ORDER BY ID DESC "
        _CharengeSendList = ConvertDataTable(DB.GetDataTable(sql, False))
    End Sub

    ''' <summary>
    ''' Builds one record per row, in row order, so Load's descending ID order is kept. Columns are
    ''' read by name, and a missing column makes the DataRow indexer throw.
    ''' </summary>
    Private Function ConvertDataTable(ByVal DbData As DataTable) As List(Of DataCharengeSendInfo)
        Dim list As New List(Of DataCharengeSendInfo)
        Dim i As Integer
        For i = 0 To DbData.Rows.Count - 1
            Dim r As New DataCharengeSendInfo
            ' TERM_ID and PATIENT_ID go to CStr with no helper, so these columns must hold values
            ' here; a DBNull would make CStr throw.
            r.TermId = CStr((DbData.Rows(i)("TERM_ID")))
            r.Id = CStr(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("ID")))
            r.PatientID = CStr((DbData.Rows(i)("PATIENT_ID")))
            r.StartDate = CStr(Text.GetGCNbyDB(DbData.Rows(i)("START_DATE")))
            r.EndDate = CStr(Text.GetGCNbyDB(DbData.Rows(i)("END_DATE")))
            ' The CHECK_01 pair goes through GetGCNbyDB, while the CHECK_02 to CHECK_07 values use
            ' GetGCNbyDB_to_ZERO. Keep each column's helper as it is when editing, since the
            ' helpers differ.
            r.Check01_1 = CInt(Text.GetGCNbyDB(DbData.Rows(i)("CHECK_01_1")))
            r.Check01_1Time = CDbl(Text.GetGCNbyDB(DbData.Rows(i)("CHECK_01_1_TIME")))
            r.Check01_2 = CInt(Text.GetGCNbyDB(DbData.Rows(i)("CHECK_01_2")))
            r.Check01_2Time = CDbl(Text.GetGCNbyDB(DbData.Rows(i)("CHECK_01_2_TIME")))
            r.Check02_1 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_02_1")))
            r.Check02_1Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_02_1_TIME")))
            r.Check02_2 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_02_2")))
            r.Check02_2Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_02_2_TIME")))
            r.Check03_1 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_03_1")))
            r.Check03_1Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_03_1_TIME")))
            r.Check03_2 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_03_2")))
            r.Check03_2Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_03_2_TIME")))

            r.Check04 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_04")))
            r.Check04_Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_04_TIME")))
            r.Check05 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_05")))
            r.Check05_Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_05_TIME")))
            r.Check06 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_06")))
            r.Check06_Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_06_TIME")))

            r.Check07_1 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_1")))
            ' Text columns, DOCT_MEMO, STATUS and SEND_DATETIME go through NullConvert before CStr
            ' or CInt.
            r.Check07_1Text = CStr(Text.NullConvert(DbData.Rows(i)("CHECK_07_1_TEXT")))
            r.Check07_1Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_1_TIME")))
            r.Check07_2 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_2")))
            r.Check07_2Text = CStr(Text.NullConvert(DbData.Rows(i)("CHECK_07_2_TEXT")))
            r.Check07_2Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_2_TIME")))
            r.Check07_3 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_3")))
            r.Check07_3Text = CStr(Text.NullConvert(DbData.Rows(i)("CHECK_07_3_TEXT")))
            r.Check07_3Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_3_TIME")))
            r.Check07_4 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_4")))
            r.Check07_4Text = CStr(Text.NullConvert(DbData.Rows(i)("CHECK_07_4_TEXT")))
            r.Check07_4Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_4_TIME")))
            r.Check07_5 = CInt(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_5")))
            r.Check07_5Text = CStr(Text.NullConvert(DbData.Rows(i)("CHECK_07_5_TEXT")))
            r.Check07_5Time = CDbl(Text.GetGCNbyDB_to_ZERO(DbData.Rows(i)("CHECK_07_5_TIME")))
            r.DoctMemo = CStr(Text.NullConvert(DbData.Rows(i)("DOCT_MEMO")))

            r.Status = CInt(Text.NullConvert(DbData.Rows(i)("STATUS")))
            r.SendDateTime = CStr(Text.NullConvert(DbData.Rows(i)("SEND_DATETIME")))

            list.Add(r)
        Next i
        Return list
    End Function

    ''' <summary>
    ''' Writes all 41 columns. The column list and the VALUES list must stay in the same order and
    ''' have the same count, or values land in the wrong column or the statement fails. Each String
    ''' is wrapped in quotes after EscapeSql; Integer and Double values are appended as their string
    ''' form without quotes.
    ''' </summary>
    Private Function Insert(ByVal prmInfo As DataCharengeSendInfo) As Boolean

        Dim sql As String = "INSERT INTO T_C48_SEND_INFO(  " &
                            "TERM_ID  " &
                            ",ID  " &
                            ",PATIENT_ID  " &
                            ",START_DATE  " &
                            ",END_DATE  " &
                            ",CHECK_01_1  " &
                            ",CHECK_01_1_TIME  " &
                            ",CHECK_01_2  " &
                            ",CHECK_01_2_TIME  " &
                            ",CHECK_02_1  " &
                            ",CHECK_02_1_TIME  " &
                            ",CHECK_02_2  " &
                            ",CHECK_02_2_TIME  " &
                            ",CHECK_03_1  " &
                            ",CHECK_03_1_TIME  " &
                            ",CHECK_03_2  " &
                            ",CHECK_03_2_TIME  " &
                            ",CHECK_04  " &
                            ",CHECK_04_TIME  " &
                            ",CHECK_05  " &
                            ",CHECK_05_TIME  " &
                            ",CHECK_06  " &
                            ",CHECK_06_TIME  " &
                            ",CHECK_07_1  " &
                            ",CHECK_07_1_TEXT  " &
                            ",CHECK_07_1_TIME  " &
                            ",CHECK_07_2  " &
                            ",CHECK_07_2_TEXT  " &
                            ",CHECK_07_2_TIME  " &
                            ",CHECK_07_3  " &
                            ",CHECK_07_3_TEXT  " &
                            ",CHECK_07_3_TIME  " &
                            ",CHECK_07_4  " &
                            ",CHECK_07_4_TEXT  " &
                            ",CHECK_07_4_TIME  " &
                            ",CHECK_07_5  " &
                            ",CHECK_07_5_TEXT  " &
                            ",CHECK_07_5_TIME  " &
                            ",DOCT_MEMO  " &
                            ",STATUS  " &
                            ",SEND_DATETIME )  " &
                            "VALUES('" & EscapeSql(prmInfo.TermId) &
                            "', '" & EscapeSql(prmInfo.Id) &
                            "', '" & EscapeSql(prmInfo.PatientID) &
                            "', '" & EscapeSql(prmInfo.StartDate) &
                            "', '" & EscapeSql(prmInfo.EndDate) &
                            "', " & prmInfo.Check01_1 &
                            ", " & prmInfo.Check01_1Time &
                            ", " & prmInfo.Check01_2 &
                            ", " & prmInfo.Check01_2Time &
                            ", " & prmInfo.Check02_1 &
                            ", " & prmInfo.Check02_1Time &
                            ", " & prmInfo.Check02_2 &
                            ", " & prmInfo.Check02_2Time &
                            ", " & prmInfo.Check03_1 &
                            ", " & prmInfo.Check03_1Time &
                            ", " & prmInfo.Check03_2 &
                            ", " & prmInfo.Check03_2Time &
                            ", " & prmInfo.Check04 &
                            ", " & prmInfo.Check04_Time &
                            ", " & prmInfo.Check05 &
                            ", " & prmInfo.Check05_Time &
                            ", " & prmInfo.Check06 &
                            ", " & prmInfo.Check06_Time &
                            ", " & prmInfo.Check07_1 &
                            ", '" & EscapeSql(prmInfo.Check07_1Text) &
                            "', " & prmInfo.Check07_1Time &
                            ", " & prmInfo.Check07_2 &
                             ", '" & EscapeSql(prmInfo.Check07_2Text) &
                            "', " & prmInfo.Check07_2Time &
                            ", " & prmInfo.Check07_3 &
                             ", '" & EscapeSql(prmInfo.Check07_3Text) &
                            "', " & prmInfo.Check07_3Time &
                            ", " & prmInfo.Check07_4 &
                             ", '" & EscapeSql(prmInfo.Check07_4Text) &
                            "', " & prmInfo.Check07_4Time &
                            ", " & prmInfo.Check07_5 &
                             ", '" & EscapeSql(prmInfo.Check07_5Text) &
                            "', " & prmInfo.Check07_5Time &
                            ", '" & EscapeSql(prmInfo.DoctMemo) &
                             "'," & prmInfo.Status &
                            ", '" & EscapeSql(prmInfo.SendDateTime) & "' ) "
        ' Returns ExecuteSQL's Boolean result unchanged. With the primary key from CreateTbl, a
        ' second insert with the same TERM_ID and ID pair is rejected by the database.
        Return DB.ExecuteSQL(sql)
    End Function

    Private Function Update(ByVal prmInfo As DataCharengeSendInfo) As Boolean
        ' Changes only STATUS. The row is found by the TERM_ID and ID key pair, so no other field
        ' of prmInfo is written.
        Dim sql = " UPDATE T_C48_SEND_INFO SET " &
                  " STATUS=" & prmInfo.Status &
                  " WHERE TERM_ID ='" & EscapeSql(prmInfo.TermId) &
                  "' AND   ID      ='" & EscapeSql(prmInfo.Id) & "'"
        Return DB.ExecuteSQL(sql)
    End Function

    '登録のラッパー
    Public Sub Regist(ByVal prmRec As DataCharengeSendInfo)
        ' Insert's Boolean result is not passed on, so the caller gets no success flag.
        Insert(prmRec)
    End Sub

    '更新のラッパー
    Public Sub Update(ByVal prmUpateList As List(Of DataCharengeSendInfo))
        ' The call below passes one record, so it binds to the private single-record Update
        ' overload, not back to this one. Each item runs its own statement, and a False result
        ' does not stop the loop. An empty list does nothing.
        For i = 0 To prmUpateList.Count - 1
            Update(prmUpateList(i))
        Next i
    End Sub

    Public Function GetSendTargetCount() As Integer
        Dim intResult As Integer
        ' COUNT(*) always returns exactly one row, so Rows(0) exists even when no row has STATUS
        ' 1; the count is then 0.
        Dim sql As String = "  SELECT COUNT(*) AS DATA_COUNT FROM T_C48_SEND_INFO "
        sql += " WHERE  STATUS= 1"
        intResult = CInt(DB.GetDataTable(sql, False).Rows(0)("DATA_COUNT"))
        Return intResult
    End Function

    Public Sub Delete(ByVal prmDeleteList As List(Of DataCharengeSendInfo))
        For i = 0 To prmDeleteList.Count - 1
            ' As in the list-taking Update, one record binds to the private Delete overload. Items
            ' are deleted one statement at a time, and results are ignored.
            Delete(prmDeleteList(i))
        Next i
    End Sub

    Private Function Delete(ByVal prmInfo As DataCharengeSendInfo) As Boolean
        ' Deletes at most one row, because TERM_ID and ID together form the primary key.
        Dim sql = " DELETE FROM T_C48_SEND_INFO  " &
                  " WHERE TERM_ID ='" & EscapeSql(prmInfo.TermId) &
                  "' AND   ID      ='" & EscapeSql(prmInfo.Id) & "'"
        Return DB.ExecuteSQL(sql)
    End Function

    Public Sub CreateTbl()
        ' Column types match the record properties: LONG for the Integer fields, FLOAT for the
        ' Double fields and TEXT(n) for strings. The TEXT lengths cap what Insert can store; for
        ' example, ID takes at most 14 characters. The composite key (TERM_ID, ID) is the pair
        ' that Update and Delete match on.
        Dim sql = "CREATE TABLE T_C48_SEND_INFO (  " &
                  "TERM_ID TEXT(50)   " &
                  ",ID TEXT(14)  " &
                  ",PATIENT_ID TEXT(15)  " &
                  ",START_DATE TEXT(8)  " &
                  ",END_DATE TEXT(8)  " &
                  ",CHECK_01_1 LONG   " &
                  ",CHECK_01_1_TIME FLOAT  " &
                  ",CHECK_01_2 LONG  " &
                  ",CHECK_01_2_TIME FLOAT  " &
                  ",CHECK_02_1 LONG  " &
                  ",CHECK_02_1_TIME FLOAT  " &
                  ",CHECK_02_2 LONG  " &
                  ",CHECK_02_2_TIME FLOAT  " &
                  ",CHECK_03_1 LONG  " &
                  ",CHECK_03_1_TIME FLOAT  " &
                  ",CHECK_03_2 LONG  " &
                  ",CHECK_03_2_TIME FLOAT  " &
                  ",CHECK_04 LONG  " &
                  ",CHECK_04_TIME FLOAT  " &
                  ",CHECK_05 LONG  " &
                  ",CHECK_05_TIME FLOAT  " &
                  ",CHECK_06 LONG  " &
                  ",CHECK_06_TIME FLOAT  " &
                  ",CHECK_07_1 LONG  " &
                  ",CHECK_07_1_TEXT TEXT(100)  " &
                  ",CHECK_07_1_TIME FLOAT  " &
                  ",CHECK_07_2 LONG  " &
                  ",CHECK_07_2_TEXT TEXT(100)  " &
                  ",CHECK_07_2_TIME FLOAT  " &
                  ",CHECK_07_3 LONG  " &
                  ",CHECK_07_3_TEXT TEXT(100)  " &
                  ",CHECK_07_3_TIME FLOAT  " &
                  ",CHECK_07_4 LONG  " &
                  ",CHECK_07_4_TEXT TEXT(100)  " &
                  ",CHECK_07_4_TIME FLOAT  " &
                  ",CHECK_07_5 LONG  " &
                  ",CHECK_07_5_TEXT TEXT(100)  " &
                  ",CHECK_07_5_TIME FLOAT  " &
                  ",DOCT_MEMO TEXT(250)  " &
                  ",STATUS LONG  " &
                  ",SEND_DATETIME TEXT(14)  " &
                  ", CONSTRAINT PrimaryKey PRIMARY KEY (TERM_ID, ID) )"
        ' The Boolean result is ignored, so running this when the table already exists gives no
        ' signal to the caller.
        DB.ExecuteSQL(sql)
    End Sub

    ''' <summary>
    ''' Changes an existing column to FLOAT so it matches the Double properties. prmColumnName is
    ''' placed into the statement as-is, without EscapeSql, so it must be a plain column name.
    ''' </summary>
    Public Sub AlterFloatColumn(prmColumnName As String)
        Dim sql As String = "ALTER TABLE T_C48_SEND_INFO ALTER COLUMN "
        sql += prmColumnName & " FLOAT "
        DB.ExecuteSQL(sql)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays one SQL string literal: O'Brien becomes
    ''' O''Brien, which the database reads back as O'Brien.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal prmValue As String) As String
        Return Replace(prmValue, "'", "''")
    End Function

End Class
End Namespace
