' Records, per patient, the download date and time kept in the INF_DOWNLOAD_LOG table, with one
' row for each patient and day. A Load method fills the public DataDownloadLogs list in ascending
' date and time order. Regist, RemoveOldData, ReCordCount and GetDesc then work against that list,
' so one of the loads must run before any of them. Regist writes to the database but does not
' change the list, while RemoveOldData removes the oldest entry from both. AlterColumnDownLoadTime
' shortens existing time values and then narrows the DOWNLOAD_TIME column to four characters.
Imports POCTMng.Common
Namespace Common


''' <summary>
''' テーブル名  : INF_DOWNLOAD_LOG
''' </summary>
''' <remarks></remarks>
Public Class DataDownloadLogDao
    Inherits BaseDao
    Const MAX_COUNT As Integer = 5
    Public DataDownloadLogs As List(Of DataDownloadLog)

    ''' <summary>
    ''' One row of INF_DOWNLOAD_LOG, with every value held as text exactly as stored.
    ''' </summary>
    Class DataDownloadLog
        Public PatientId As String
        Public DownLoadDate As String
        Public DownloadTime As String
    End Class

    ''' <summary>
    ''' The composite key (PATIENT_ID, DOWNLOAD_DATE) allows only one row per patient per day, so a
    ''' second download on the same day has to go through Update, not Insert.
    ''' </summary>
    Public Sub CreateTbl()
        Dim SQL As String = "" &
            "CREATE TABLE INF_DOWNLOAD_LOG (  PATIENT_ID TEXT(15)  " &
            ",DOWNLOAD_DATE TEXT(8)  " &
            ",DOWNLOAD_TIME TEXT(4)  " &
            ",CONSTRAINT PrimaryKey PRIMARY KEY (PATIENT_ID, DOWNLOAD_DATE) )"

        My.Application.DB.ExecuteSQL(SQL)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     Load処理 </summary>
    ''' <param name="prmPatientId">条件        :   PATIENT_ID</param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub LoadByPatientId(ByVal prmPatientId As String)
        Dim SQL As String = ""

        SQL = " SELECT * FROM INF_DOWNLOAD_LOG "
        ' Single quotes in the id are doubled so the value stays inside the quoted SQL literal,
        ' and this same escaping is used in every statement below.
        SQL = SQL & " WHERE PATIENT_ID ='" & Replace(prmPatientId, "'", "''") & "' "
        ' Ascending order puts the oldest entry at index 0 and the newest at the end, which
        ' RemoveOldData and GetDesc rely on.
        SQL = SQL & " ORDER BY DOWNLOAD_DATE,  DOWNLOAD_TIME"

        My.Application.DB.GetDataTable(SQL)
        ' SetDataTable builds a new list, so any earlier contents of DataDownloadLogs are replaced
        ' and not merged.
        SetDataTable(My.Application.DB.GetDataTable(SQL))

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     Load処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub Load()
        Dim SQL As String = ""

        SQL = " SELECT * FROM INF_DOWNLOAD_LOG "
        ' Loads the rows for every patient, still in date and time order.
        SQL = SQL & " ORDER BY DOWNLOAD_DATE,  DOWNLOAD_TIME"

        My.Application.DB.GetDataTable(SQL)
        SetDataTable(My.Application.DB.GetDataTable(SQL))

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     登録処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub Regist(ByVal prmData As DataDownloadLog)
        ' Decides between insert and update by searching the list already loaded. It throws if no
        ' Load has run, because DataDownloadLogs would still be Nothing.
        Dim IsExist As Boolean = False

        For i = 0 To DataDownloadLogs.Count - 1
            ' Only the date is compared, so this works when the list holds the rows of the same
            ' patient as prmData, as LoadByPatientId produces.
            If DataDownloadLogs(i).DownLoadDate = prmData.DownLoadDate Then
                IsExist = True
                Exit For
            End If
        Next

        ' A row with a matching date can only have its time rewritten, since inserting it again
        ' would break the primary key.
        If IsExist = True Then
            Update(prmData)
        Else
            Insert(prmData)
        End If
    End Sub

    Private Sub SetDataTable(ByVal DbData As DataTable)
        DataDownloadLogs = New List(Of DataDownloadLog)

        Dim row As DataDownloadLog
        For i = 0 To DbData.Rows.Count - 1
            row = New DataDownloadLog
            ' PATIENT_ID is part of the key and is read directly, while the other two columns go
            ' through Text.NullConvert.
            row.PatientId = DbData.Rows(i)("PATIENT_ID")
            row.DownLoadDate = Text.NullConvert(DbData.Rows(i)("DOWNLOAD_DATE"))
            row.DownloadTime = Text.NullConvert(DbData.Rows(i)("DOWNLOAD_TIME"))

            DataDownloadLogs.Add(row)
        Next
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     Insert処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Private Sub Insert(ByVal prmData As DataDownloadLog)
        Dim SQL As String = "" &
            "INSERT INTO INF_DOWNLOAD_LOG (  PATIENT_ID   " &
            ",DOWNLOAD_DATE   " &
            ",DOWNLOAD_TIME  )  " &
            "VALUES ( '" & Replace(prmData.PatientId, "'", "''") & "'" &
            ", '" & Replace(prmData.DownLoadDate, "'", "''") & "'" &
            ", '" & Replace(prmData.DownloadTime, "'", "''") & "' ) "
        My.Application.DB.ExecuteSQL(SQL)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     UPDATE処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Private Sub Update(ByVal prmData As DataDownloadLog)
        ' Changes only DOWNLOAD_TIME and finds the row by the full key of patient and date.
        Dim SQL As String = "" &
            "UPDATE INF_DOWNLOAD_LOG SET " &
            " DOWNLOAD_TIME ='" & Replace(prmData.DownloadTime, "'", "''") & "' WHERE " &
            "PATIENT_ID = '" & Replace(prmData.PatientId, "'", "''") & "' AND  " &
            " DOWNLOAD_DATE = '" & Replace(prmData.DownLoadDate, "'", "''") & "'"
        My.Application.DB.ExecuteSQL(SQL)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     DELETE処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Private Sub delete(ByVal prmData As DataDownloadLog)
        ' Deletes by the full key, so at most one row is removed.
        Dim SQL As String = "" &
            "DELETE FROM INF_DOWNLOAD_LOG " &
            " WHERE " &
            "PATIENT_ID = '" & Replace(prmData.PatientId, "'", "''") & "' AND  " &
            " DOWNLOAD_DATE = '" & Replace(prmData.DownLoadDate, "'", "''") & "'"

        My.Application.DB.ExecuteSQL(SQL)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     件数カウント処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Function ReCordCount() As Integer
        ' Counts the entries in the loaded list, not the rows in the table.
        Return DataDownloadLogs.Count
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     過去データ削除処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub RemoveOldData()
        '最古の日付を削除する
        delete(DataDownloadLogs(0))

        ' Removing the same entry from the list keeps index 0 pointing at the next oldest entry
        ' and keeps ReCordCount in step with the table. An empty list throws here.
        DataDownloadLogs.RemoveAt(0)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     List取得処理 </summary>
    ''' <remarks>日付の降順でlistから取得</remarks>
    ''' --------------------------------------------------------------------
    Public Function GetDesc(ByVal p1 As Integer) As Object
        ' Indexes from the end of the ascending list, so p1 = 0 gives the newest entry. With Count
        ' 5, p1 = 0 reads index 4 and p1 = 4 reads index 0, while p1 = 5 throws. The result is
        ' typed Object, so callers must cast it to DataDownloadLog.
        Return DataDownloadLogs(DataDownloadLogs.Count - 1 - p1)
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     DOWNLOAD_TIME項目幅変更処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Sub AlterColumnDownLoadTime(Optional isSqlServer As Boolean = False)
        ' Loads every patient so that all stored times are checked before the column is narrowed.
        Load()
        '4文字をこえるレコードを4文字に切り詰めて登録し直す
        For i = 0 To DataDownloadLogs.Count - 1
            ' Rows whose DOWNLOAD_TIME is Nothing or at most four characters are left as they are.
            If Not IsNothing(DataDownloadLogs(i).DownloadTime) AndAlso DataDownloadLogs(i).DownloadTime.Length > 4 Then
                ' The row is deleted and inserted again with the shortened time, for example
                ' "12345" becomes "1234". The key stays the same and the value fits the column
                ' once it is narrowed.
                delete(DataDownloadLogs(i))
                DataDownloadLogs(i).DownloadTime = DataDownloadLogs(i).DownloadTime.Substring(0, 4)
                Insert(DataDownloadLogs(i))
            End If
        Next
        '項目幅を4に変更する
        AlterDownLoadTime(isSqlServer)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''     ALTER処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Private Sub AlterDownLoadTime(Optional isSqlServer As Boolean = False)
        Dim SQL As String = ""

        SQL = "ALTER TABLE INF_DOWNLOAD_LOG ALTER COLUMN "
        ' TEXT(n) is the column type used by CreateTbl.
        SQL = SQL & "DOWNLOAD_TIME TEXT(4) "

        If isSqlServer Then
            ' Replace changes every occurrence of "TEXT". This statement has only one, giving
            ' nvarchar(4), because neither the table name nor the column name contains that word.
            SQL = SQL.Replace("TEXT", "nvarchar")
        End If

        My.Application.DB.ExecuteSQL(SQL)
    End Sub

End Class
End Namespace
