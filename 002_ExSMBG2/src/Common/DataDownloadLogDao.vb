' Keeps a per-patient log of download dates and times in the INF_DOWNLOAD_LOG table through a
' DBCommonVer2 connection. It can create the table and load every row into the public
' DataDownloadLogs list, ordered by date and then time. AlterColumnDownLoadTime reloads the rows
' and shortens any stored time longer than four characters by deleting and reinserting the row. It
' then narrows the column to four characters. Load must run before ReCordCount, because the list
' stays Nothing until SetDataTable builds it.
Imports System.Data.OleDb
Namespace Common
Public Class DataDownloadLogDao
    Inherits BaseDao

    Private Const MAX_COUNT As Integer = 5


    Public DataDownloadLogs As List(Of DataDownloadLog)
    Dim DB As DBCommonVer2

#Region "Const"
    Public Sub New(ByVal prmDB As DBCommonVer2)

        Me.DB = prmDB

    End Sub
#End Region

#Region "Public Method"

    ''' <summary>
    ''' Create Table
    ''' </summary>
    Public Sub CreateTbl()
        ' The key is PATIENT_ID plus DOWNLOAD_DATE, so a patient can have only one row per date,
        ' and a second insert for the same pair conflicts with the key.
        Dim sql As String = "CREATE TABLE INF_DOWNLOAD_LOG (" _
                          & "  PATIENT_ID TEXT(15) " _
                          & " ,DOWNLOAD_DATE TEXT(8) " _
                          & " ,DOWNLOAD_TIME TEXT(4) " _
                          & " ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, DOWNLOAD_DATE)" _
                          & " )"
        DB.ExecuteSQL(sql, False)
    End Sub

    ''' <summary>
    ''' Select
    ''' </summary>
    Public Sub Load()
        Dim Sql As String = ""

        Sql = " SELECT * FROM INF_DOWNLOAD_LOG "
        ' Both columns are text, so the rows are sorted as strings, by date first and by time only
        ' within equal dates.
        Sql += " ORDER BY DOWNLOAD_DATE,  DOWNLOAD_TIME"

        DB.GetDataTable(Sql, False)
        SetDataTable(DB.GetDataTable(Sql, False))
    End Sub

    Private Sub SetDataTable(ByVal DbData As DataTable)

        ' The list is rebuilt on every load, so zero rows give an empty list rather than Nothing.
        DataDownloadLogs = New List(Of DataDownloadLog)
        Dim DataDownloadLog As DataDownloadLog
        For index As Integer = 0 To DbData.Rows.Count - 1

            DataDownloadLog = New DataDownloadLog
            ' The patient id is read directly, while the date and time go through NullConvert.
            DataDownloadLog.PatientId = DbData.Rows(index).Item("PATIENT_ID")
            DataDownloadLog.DownLoadDate = NullConvert(DbData.Rows(index).Item("DOWNLOAD_DATE"))
            DataDownloadLog.DownloadTime = NullConvert(DbData.Rows(index).Item("DOWNLOAD_TIME"))
            DataDownloadLogs.Add(DataDownloadLog)
        Next

    End Sub

    Private Sub Insert(ByVal prmData As DataDownloadLog)

        Dim Sql As String

        Sql = "INSERT INTO INF_DOWNLOAD_LOG (" _
            & "  PATIENT_ID " _
            & "  ,DOWNLOAD_DATE " _
            & "  ,DOWNLOAD_TIME " _
            & " ) " _
            & " VALUES ( " _
            & "'" & Replace(prmData.PatientId, "'", "''") & "', " _
            & "'" & Replace(prmData.DownLoadDate, "'", "''") & "', " _
            & "'" & Replace(prmData.DownloadTime, "'", "''") & "' " _
            & ") "

        If DB IsNot Nothing Then
            DB.ExecuteSQL(Sql, False)
        Else
            DB.ExecuteSQL(Sql, False)
        End If

    End Sub

    Private Sub Update(ByVal prmData As DataDownloadLog)

        Dim Sql As String

        ' Only the time is changed, and the row is found by its full key of patient and date.
        Sql = "UPDATE INF_DOWNLOAD_LOG SET " _
                & " DOWNLOAD_TIME ='" & Replace(prmData.DownloadTime, "'", "''") & "' " _
                & "WHERE " _
                & "PATIENT_ID = '" & Replace(prmData.PatientId, "'", "''") & "' " _
                & "AND " _
                & "  DOWNLOAD_DATE = '" & Replace(prmData.DownLoadDate, "'", "''") & "'"


        If DB IsNot Nothing Then
            DB.ExecuteSQL(Sql, False)
        Else
            DB.ExecuteSQL(Sql, False)
        End If

    End Sub

    Private Sub delete(ByVal prmData As DataDownloadLog)

        Dim Sql As String

        ' Deletes the single row matching the key of patient and date.
        Sql = "DELETE FROM INF_DOWNLOAD_LOG " _
            & " WHERE " _
            & "PATIENT_ID = '" & Replace(prmData.PatientId, "'", "''") & "' " _
            & "AND " _
            & "  DOWNLOAD_DATE = '" & Replace(prmData.DownLoadDate, "'", "''") & "'"

        If DB IsNot Nothing Then
            DB.ExecuteSQL(Sql, False)
        Else
            DB.ExecuteSQL(Sql, False)
        End If

    End Sub

    Public Function ReCordCount() As Integer
        Return DataDownloadLogs.Count
    End Function

    Public Sub AlterColumnDownLoadTime(Optional ByVal isSqlServer As Boolean = False)
        Load()
        For i As Integer = 0 To DataDownloadLogs.Count - 1
            ' A time such as 123456 has a length of six, so its row is deleted and reinserted as
            ' 1234; the list entry is changed in place, so the list matches the table afterwards.
            If Not IsNothing(DataDownloadLogs(i).DownloadTime) AndAlso DataDownloadLogs(i).DownloadTime.Length > 4 Then
                delete(DataDownloadLogs(i))
                DataDownloadLogs(i).DownloadTime = DataDownloadLogs(i).DownloadTime.Substring(0, 4)
                Insert(DataDownloadLogs(i))
            End If
        Next
        ' The column is narrowed only after every longer value has been cut, so no stored time
        ' exceeds the new four-character width.
        AlterDownLoadTime(isSqlServer)
    End Sub


#End Region

#Region "Private Method"
    Private Sub AlterDownLoadTime(Optional ByVal isSqlServer As Boolean = False)
        Dim Sql As String = ""

        Sql = "ALTER TABLE INF_DOWNLOAD_LOG ALTER COLUMN "
        Sql += "DOWNLOAD_TIME TEXT(4) "

        If isSqlServer Then
            ' For SQL Server the statement becomes DOWNLOAD_TIME nvarchar(4).
            Sql = Sql.Replace("TEXT", "nvarchar")
        End If

        DB.ExecuteSQL(Sql, False)
    End Sub

#End Region

#Region "Class"

    ''' <summary>
    ''' Holds one table row, with each column kept as a string.
    ''' </summary>
    Public Class DataDownloadLog
        Public PatientId As String
        Public DownLoadDate As String
        Public DownloadTime As String
    End Class

#End Region

End Class
End Namespace
