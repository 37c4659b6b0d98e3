' Keeps a per-patient log of download dates and times in the INF_DOWNLOAD_LOG table, with at most
' one row per patient per date. Load or LoadByPatientId fills DataDownloadLogs, oldest first;
' Regist, ReCordCount, RemoveOldData and GetDesc all work on that list, so a load must come first,
' since the list is Nothing until then. Insert, Update and delete change only the table, and only
' RemoveOldData and AlterColumnDownLoadTime also change the list. AlterColumnDownLoadTime shortens
' stored times and then narrows the DOWNLOAD_TIME column.
Option Strict Off
Option Explicit On

Namespace Common
Public Class DataDownloadLogDao
    Inherits BaseDao
    Const MAX_COUNT = 5
    Public Class DataDownloadLog
        Public PatientId As String
        Public DownLoadDate As String
        Public DownloadTime As String
    End Class
    Public DataDownloadLogs As List(Of DataDownloadLog)

    Public Sub CreateTbl()

        ' The composite primary key allows one row per patient and date, which is why Regist
        ' updates rather than inserts when the date is already present.
        Dim str As String = "CREATE TABLE INF_DOWNLOAD_LOG (" & _
                            "  PATIENT_ID TEXT(15)" & _
                            "  ,DOWNLOAD_DATE TEXT(8)" & _
                            "  ,DOWNLOAD_TIME TEXT(4)" & _
                            "  ,CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, DOWNLOAD_DATE)" & _
                            " )"

        MainWindow.DB.ExecuteSQL(str)
    End Sub

   
    Public Sub LoadByPatientId(ByVal prmPatientId As String)
        Dim sql As String = ""
        sql = " SELECT * FROM INF_DOWNLOAD_LOG "
        sql &= " WHERE PATIENT_ID ='" & EscapeSql(prmPatientId) & "' "
        ' Sorting by date then time puts the oldest entry at index 0 and the newest at the end,
        ' which RemoveOldData and GetDesc depend on.
        sql &= " ORDER BY DOWNLOAD_DATE,  DOWNLOAD_TIME"

        Dim dt As DataTable = MainWindow.DB.GetDataTable(sql, False)
        SetDataTable(MainWindow.DB.GetDataTable(sql, False))
    End Sub

    Public Sub Load()
        Dim sql As String = ""
        sql = " SELECT * FROM INF_DOWNLOAD_LOG "
        sql &= " ORDER BY DOWNLOAD_DATE,  DOWNLOAD_TIME"

        Dim dt As DataTable = MainWindow.DB.GetDataTable(sql, False)
        SetDataTable(MainWindow.DB.GetDataTable(sql, False))
    End Sub


    Public Sub Regist(ByVal prmData As DataDownloadLog)
        Dim mode As Boolean = False
        For i As Integer = 0 To DataDownloadLogs.Count - 1
            ' Only DownLoadDate is compared, so the choice reflects whichever rows the last load
            ' brought in.
            If DataDownloadLogs(i).DownLoadDate = prmData.DownLoadDate Then
                mode = True
                Exit For
            End If
        Next
        If mode Then
            Update(prmData)

        Else
            Insert(prmData)
        End If
    End Sub

    Private Sub SetDataTable(ByVal DbData As DataTable)
        DataDownloadLogs = New List(Of DataDownloadLog)
        For i As Integer = 0 To DbData.Rows.Count - 1

            Dim odr As New DataDownloadLog()
            ' PATIENT_ID is part of the primary key, so it is read without NullConvert.
            odr.PatientId = DbData.Rows(i).Item("PATIENT_ID")
            odr.DownLoadDate = NullConvert(DbData.Rows(i).Item("DOWNLOAD_DATE"))
            odr.DownloadTime = NullConvert(DbData.Rows(i).Item("DOWNLOAD_TIME"))
            DataDownloadLogs.Add(odr)

        Next
    End Sub

    Private Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return value
        ' Doubling each single quote keeps a value such as O'Neil inside its SQL literal; a
        ' Nothing value is concatenated as an empty string.
        Return value.Replace("'", "''")
    End Function

    Private Sub Insert(ByVal prmData As DataDownloadLog)
        Dim sql As String
        sql = "INSERT INTO INF_DOWNLOAD_LOG (" & _
                            "  PATIENT_ID  " & _
                           " ,DOWNLOAD_DATE  " & _
                           " ,DOWNLOAD_TIME " & _
                            " )" & _
                            "  VALUES ( '" & EscapeSql(prmData.PatientId) & "', " & _
                          "'" & EscapeSql(prmData.DownLoadDate) & "', " & _
                           "'" & EscapeSql(prmData.DownloadTime) & "' ) "


        MainWindow.DB.ExecuteSQL(sql)
    End Sub

    Private Sub Update(ByVal prmData As DataDownloadLog)
        Dim sql As String

        sql = "UPDATE INF_DOWNLOAD_LOG SET " & _
            " DOWNLOAD_TIME ='" & EscapeSql(prmData.DownloadTime) & "'" & _
            " WHERE PATIENT_ID = '" & EscapeSql(prmData.PatientId) & "'" & _
            " AND   DOWNLOAD_DATE = '" & EscapeSql(prmData.DownLoadDate) & "'"

        MainWindow.DB.ExecuteSQL(sql)
    End Sub

    Private Sub delete(ByVal prmData As DataDownloadLog)
        Dim sql As String

        sql = "DELETE FROM INF_DOWNLOAD_LOG " & _
            " WHERE PATIENT_ID = '" & EscapeSql(prmData.PatientId) & "'" & _
            " AND   DOWNLOAD_DATE = '" & EscapeSql(prmData.DownLoadDate) & "'"

        MainWindow.DB.ExecuteSQL(sql)
    End Sub

    Public Function ReCordCount() As Integer
        Return DataDownloadLogs.Count
    End Function
    Public Sub RemoveOldData()
        ' Index 0 is the oldest entry, so this drops the earliest download, both from the table
        ' and from the list; an empty list throws.
        delete(DataDownloadLogs(0))
        DataDownloadLogs.RemoveAt(0)

    End Sub
    Public Function GetDesc(ByVal p1 As Integer)
        ' Counts back from the newest entry: with 5 entries, p1 = 0 gives index 4 and p1 = 1 gives
        ' index 3; p1 at or beyond Count gives a negative index and throws.
        Dim index As Integer = DataDownloadLogs.Count - 1 - p1
        Return DataDownloadLogs.Item(index)
    End Function


    '簡単な更新にするため、リストを削除して再度登録
    Public Sub AlterColumnDownLoadTime(Optional isSqlServer As Boolean = False)
        Load()
        For i As Integer = 0 To DataDownloadLogs.Count - 1
            ' A time such as "123045" becomes "1230", so every row fits TEXT(4) before the column
            ' is narrowed.
            If Not IsNothing(DataDownloadLogs(i).DownloadTime) AndAlso DataDownloadLogs(i).DownloadTime.Length > 4 Then
                delete(DataDownloadLogs(i))

                DataDownloadLogs(i).DownloadTime = DataDownloadLogs(i).DownloadTime.Substring(0, 4)
                Insert(DataDownloadLogs(i))
            End If

        Next

        ' Runs only after the rows have been shortened, so the altered column can hold every
        ' stored value.
        AlterDownLoadTime(isSqlServer)
    End Sub

    Private Sub AlterDownLoadTime(Optional isSqlServer As Boolean = False)
        Dim sql As String = ""
        sql = "ALTER TABLE INF_DOWNLOAD_LOG ALTER COLUMN "
        sql &= "DOWNLOAD_TIME TEXT(4) "
        If isSqlServer Then
            ' For SQL Server the statement reads "DOWNLOAD_TIME nvarchar(4)".
            sql = sql.Replace("TEXT", "nvarchar")
        End If
        MainWindow.DB.ExecuteSQL(sql)
    End Sub


End Class
End Namespace
