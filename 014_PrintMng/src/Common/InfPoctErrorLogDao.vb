' Counts the rows in INF_POCT_ERROR_LOG for one serial number within a date range. It builds the
' SQL text by hand and reads the single count back through the DB helper inherited from BaseDao.
Namespace Common
''' <summary>
''' 1-5データアクセス
''' INF_POCT_ERROR_LOG
''' </summary>
Public Class InfPoctErrorLogDao
    Inherits BaseDao

#Region "プロパティ"
    '1-5 ERRORログテーブル
    Public Records As List(Of DataInfPoctErrorLog)

#End Region

#Region "定数"
    'テーブル名
    Private Const TableName As String = "INF_POCT_ERROR_LOG"
#End Region

#Region "件数カウント"
    Public Function GetErrorCountbyDate(prmSerialNo As String, StartDate As String, EndDate As String) As Integer
        Dim strSQL As String = ""

        strSQL = " SELECT COUNT(SERIAL_NO) FROM INF_POCT_ERROR_LOG "
        ' Each argument has its single quotes doubled before it goes inside a quoted SQL literal.
        ' Both date bounds are inclusive, so passing the same value for StartDate and EndDate
        ' counts only rows with exactly that ERROR_DATE.
        strSQL = strSQL + " WHERE SERIAL_NO ='" + Replace(prmSerialNo, "'", "''") + "' "
        strSQL = strSQL + " AND ERROR_DATE >='" + Replace(StartDate, "'", "''") + "' "
        strSQL = strSQL + " AND ERROR_DATE <='" + Replace(EndDate, "'", "''") + "' "
        '件数取得
        Dim DataTable As DataTable

        DataTable = DB.GetDataTable(strSQL)

        If DataTable.Rows.Count > 0 Then
            Return NullConvertZero(DataTable.Rows(0).Item(0))
        End If

        Return 0
    End Function

#End Region

#Region "データクラス"
    ''' <summary>
    '''データクラス
    ''' </summary>
    Public Class DataInfPoctErrorLog
        Public SerialNo As String       'SERIAL_NO
        Public ErrorId As String        'ERROR_ID
        Public ErrorNo As String        'ERROR_NO
        Public ErrorDate As String      'ERROR_DATE

    End Class


#End Region

End Class
End Namespace
