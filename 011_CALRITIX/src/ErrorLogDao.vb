''' <summary>
''' POCTエラーログ情報テーブルを操作するためのクラス
''' </summary>
''' <remarks></remarks>
Public Class ErrorLogDao
    ''' <summary>
    ''' Table name shared by GetErrorLog, AddList and the parameterless lstGetDBSerialNo. The
    ''' ward-filtered lstGetDBSerialNo writes the same table name out inside its own SQL text, so
    ''' renaming the table means changing both places.
    ''' </summary>
    Private _TableName As String = "INF_POCT_ERROR_LOG"

    '情報をもつため、フィールドをもつ
    Friend sErrorLog As List(Of ErrorLogData)


    ''' <summary>
    ''' POCTエラーログ情報テーブルから情報を取得する処理
    ''' </summary>
    ''' <param name="strMeterID"></param>
    ''' <remarks></remarks>
    Friend Sub GetErrorLog(ByVal strMeterID As String)

        ' Declared outside the Try so that the Catch block can reach it. If the DBCommon
        ' constructor or Connect throws, this is still Nothing or unconnected, and the inner Try
        ' around Disconnect swallows the resulting failure.
        Dim cnDB As Common.DBCommon = Nothing

        Try
            cnDB = New Common.DBCommon
            cnDB.Connect()

            Dim dt As DataTable
            Dim strSQL As String = ""

            '一覧表示では単純にエラーログテーブルをSELECTするだけ
            strSQL = "SELECT * FROM " & _TableName

            '指定したメーターIDを抽出
            strSQL = strSQL & " WHERE SERIAL_NO='" & Replace(strMeterID, "'", "''") & "'"

            '日付の新しい順にソート
            strSQL = strSQL & " ORDER BY ERROR_DATE DESC"

            ' The meter ID is embedded with its single quotes doubled, so a value such as O'1
            ' becomes 'O''1' in the literal. Rows come back newest ERROR_DATE first, and
            ' ConvertDataTable keeps that order.
            dt = cnDB.GetDataTable(strSQL)

            ' After this method returns, sErrorLog is never Nothing: zero rows or any exception
            ' leaves an empty list. Callers therefore cannot tell a database failure from a meter
            ' that has no log entries.
            If (dt.Rows.Count > 0) Then

                '取得した情報を設定
                sErrorLog = ConvertDataTable(dt)

            Else

                ' Listクラスのインスタンスを作成します
                sErrorLog = New List(Of ErrorLogData)

            End If

            cnDB.Disconnect()

        Catch ex As Exception

            ' エラログの型インスタンスを作成します
            sErrorLog = New List(Of ErrorLogData)

            '例外が発生した時の処理
            Try
                ' cnDB is Nothing here when the DBCommon constructor itself failed; the empty
                ' Catch absorbs that as well as a failing Disconnect.
                cnDB.Disconnect()
            Catch ex2 As Exception
            End Try

        End Try

    End Sub


    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="prmDt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertDataTable(ByVal prmDt As DataTable) As List(Of ErrorLogData)

        ' Listクラスのインスタンスを作成します
        Dim tmpList As New List(Of ErrorLogData)

        ' Builds one ErrorLogData per row, in row order. A table with zero rows would give an
        ' empty list, although GetErrorLog only calls this when rows exist.
        For i As Integer = 0 To prmDt.Rows.Count - 1

            With prmDt

                'ふたたび繰り返し内でデータ変数を宣言・初期化します
                Dim tmpData As New ErrorLogData


                ' Only these three columns are copied; SERIAL_NO is not kept because every row
                ' already matches the requested meter. Each value goes through
                ' Common.Text.NullConvertNothing before it is stored.
                tmpData.strErrorDate = Common.Text.NullConvertNothing(prmDt.Rows(i)("ERROR_DATE"))
                tmpData.strErrorID = Common.Text.NullConvertNothing(prmDt.Rows(i)("ERROR_ID"))
                tmpData.strErrorInfo = Common.Text.NullConvertNothing(prmDt.Rows(i)("ERROR_INFO"))

                tmpList.Add(tmpData)

            End With

        Next

        Return tmpList

    End Function


    ''' <summary>
    ''' POCTエラーログ情報テーブルの一覧へコピーする処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CopyList() As List(Of ErrorLogData)

        ' Returns a copy in which each item is a new ErrorLogData, so a caller that edits the
        ' returned entries does not change sErrorLog. GetErrorLog must run first; otherwise
        ' sErrorLog is Nothing and the For Each throws out of this method, since nothing here
        ' catches it.
        Dim value As New List(Of ErrorLogData)

        For Each itmData In sErrorLog
            With sErrorLog
                Dim tmpDate As New ErrorLogData
                tmpDate.strErrorDate = itmData.strErrorDate
                tmpDate.strErrorID = itmData.strErrorID
                tmpDate.strErrorInfo = itmData.strErrorInfo

                value.Add(tmpDate)

            End With

        Next

        Return value

    End Function


    ''' <summary>
    ''' 新しい情報をセットする処理
    ''' </summary>
    ''' <param name="strErrorDate"></param>
    ''' <param name="strErrorID"></param>
    ''' <param name="strErrorInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function SetNewErrorLogData(ByRef strErrorDate As String, ByVal strErrorID As String, ByVal strErrorInfo As String) As ErrorLogData

        ' Truncates each argument with Left: the date keeps at most 12 characters, the ID 2 and
        ' the info 5. Shorter strings pass through unchanged, so an ID of "123" becomes "12" while
        ' "7" stays "7".
        Dim NewErrorLogData As New ErrorLogData

        NewErrorLogData.strErrorDate = Left(strErrorDate, 12)

        NewErrorLogData.strErrorID = Left(strErrorID, 2)

        NewErrorLogData.strErrorInfo = Left(strErrorInfo, 5)

        Return NewErrorLogData

    End Function

    ''' <summary>
    ''' POCTエラーログ情報テーブルへ情報を設定する処理
    ''' </summary>
    ''' <param name="strSerialNo"></param>
    ''' <param name="sMeterErrorLog"></param>
    ''' <remarks></remarks>
    Friend Sub AddList(ByVal strSerialNo As String, ByVal sMeterErrorLog As List(Of ErrorLogData))

        Dim dbCn As Common.DBCommon = Nothing
        Try
            dbCn = New Common.DBCommon
            dbCn.Connect()
            ' All inserts share one transaction, so either every entry of sMeterErrorLog is
            ' written or, after any failure, none are. An empty list commits without inserting
            ' anything.
            dbCn.BeginTransaction()

            '取得した個数でループし、レコードを1行ずつ登録する
            For i As Integer = 0 To sMeterErrorLog.Count - 1

                Dim strSQL As String = ""

                strSQL = "INSERT INTO " & _TableName

                strSQL = strSQL & " (SERIAL_NO, ERROR_DATE, ERROR_ID, ERROR_INFO) VALUES ("

                ' Every value, the serial number included, is quoted with its single quotes
                ' doubled; an info of A'B is written as 'A''B'.
                strSQL = strSQL & "'" & Replace(strSerialNo, "'", "''") & "', "

                strSQL = strSQL & "'" & Replace(sMeterErrorLog(i).strErrorDate, "'", "''") & "', "

                strSQL = strSQL & "'" & Replace(sMeterErrorLog(i).strErrorID, "'", "''") & "', "

                strSQL = strSQL & "'" & Replace(sMeterErrorLog(i).strErrorInfo, "'", "''") & "')"

                dbCn.ExecuteSQL(strSQL)

            Next

            dbCn.CommitTransaction()
            dbCn.Disconnect()

        Catch ex As Exception

            'このEX変数を例外発生時の戻り値に使うことが出来る
            dbCn.RollbackTransaction()
            ' After the rollback the connection is closed and the exception is rethrown. Unlike
            ' the read methods in this class, AddList therefore lets the caller see failures.
            Try
                dbCn.Disconnect()
            Catch ex2 As Exception
            End Try

            Throw ex 'あえて投げる

        End Try

    End Sub


    ''' <summary>
    ''' MDBから情報を取得し一覧をセットする処理
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function lstGetDBSerialNo(ByVal strByotoID As String) As List(Of String)

        Dim value As New List(Of String)
        Dim dbCn As Common.DBCommon = Nothing

        Try
            dbCn = New Common.DBCommon
            dbCn.Connect()

            Dim dt As DataTable
            Dim strSQL As String = ""

            '全て表示の場合の処理
            If strByotoID.Equals("-9") Then

                ' "-9" selects every serial number in the error log. The LEFT JOIN keeps serials
                ' that have no INF_POCT_METER_LOCATION row, and their ward and machine columns
                ' come back null. A Nothing strByotoID makes Equals throw, and the Catch turns
                ' that into an empty list.
                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                ' Each join is wrapped in its own parentheses, the nesting that Access/Jet SQL
                ' requires when a query chains more than one JOIN.
                strSQL = strSQL & " FROM (( "
                strSQL = strSQL & "     SELECT DISTINCT SERIAL_NO  "
                strSQL = strSQL & "     FROM INF_POCT_ERROR_LOG) a LEFT JOIN INF_POCT_METER_LOCATION b "
                strSQL = strSQL & "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL = strSQL & "   ON b.BYOTO_ID = c.BYOTO_ID  "
                strSQL = strSQL & " ORDER BY a.SERIAL_NO "

            Else

                '病棟IDで絞り込む場合の処理
                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                strSQL = strSQL & " FROM (( "
                strSQL = strSQL & "     SELECT DISTINCT SERIAL_NO  "
                ' The INNER JOIN together with the WHERE on b.BYOTO_ID drops any serial that has
                ' no location row or belongs to another ward. The LEFT JOIN to INF_POCT_BYOTO
                ' still keeps a ward ID that is missing from that table, leaving its name null.
                strSQL = strSQL & "     FROM INF_POCT_ERROR_LOG) a INNER JOIN INF_POCT_METER_LOCATION b "
                strSQL = strSQL & "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL = strSQL & "   ON b.BYOTO_ID = c.BYOTO_ID  "
                strSQL = strSQL & " WHERE b.BYOTO_ID = '" & Replace(strByotoID, "'", "''") & "' "
                strSQL = strSQL & " ORDER BY a.SERIAL_NO "

            End If

            dt = dbCn.GetDataTable(strSQL)

            If (dt.Rows.Count > 0) Then

                'シリアル番号に病棟名・機器名を付けてリストに追加
                Dim strKanjaID As String
                Dim strViewKanjaID As String
                Dim Kanjaname As String

                For index As Integer = 0 To dt.Rows.Count - 1

                    ' Concatenating with "" turns a null column into an empty string, which the
                    ' checks below then replace with fallback text.
                    strKanjaID = dt.Rows(index)("BYOTO_NAME") & ""
                    strViewKanjaID = dt.Rows(index)("MACHINE_NAME") & ""

                    If strKanjaID.Equals("") Then

                        strKanjaID = "Ward is not set."

                    End If

                    If strViewKanjaID.Equals("") Then

                        strViewKanjaID = "Device name not set"

                    End If

                    ' Builds the display entry. For example, serial 1001 with no ward name and
                    ' machine M-2 gives "1001 (Ward is not set., M-2)".
                    Kanjaname = dt.Rows(index)("SERIAL_NO") & " (" & strKanjaID & ", " & strViewKanjaID & ")"

                    value.Add(Kanjaname)

                Next

            End If

            dbCn.Disconnect()

        Catch ex As Exception
            '例外が発生した時の処理
            Try
                dbCn.Disconnect()
            Catch ex2 As Exception
            End Try


        End Try

        ' After an exception, the list holds whatever entries were added before the failure,
        ' possibly none, and the error itself is not reported.
        Return value

    End Function

    ''' <summary>
    ''' MDBから情報を取得し一覧をセットする処理
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function lstGetDBSerialNo() As List(Of String)

        Dim value As New List(Of String)
        Dim dbCn As Common.DBCommon = Nothing

        Try
            dbCn = New Common.DBCommon
            dbCn.Connect()

            Dim dt As DataTable
            Dim strSQL As String = ""

            ' Sorting places equal serials next to each other, so comparing each row only with the
            ' last added entry is enough to drop duplicates. For example, A, A, B, B, C yields A,
            ' B, C.
            strSQL = "SELECT SERIAL_NO FROM " & _TableName
            strSQL = strSQL & " ORDER BY SERIAL_NO"

            dt = dbCn.GetDataTable(strSQL)

            If (dt.Rows.Count > 0) Then

                ' The first row is added unconditionally so that the comparison in the loop has an
                ' entry to check against.
                value.Add(dt.Rows(0)("SERIAL_NO")) '1行目

                For i As Integer = 1 To dt.Rows.Count - 1

                    Dim strSerialNo As String = dt.Rows(i)("SERIAL_NO")

                    If strSerialNo <> value(value.Count - 1) Then
                        value.Add(strSerialNo)

                    End If

                Next

            End If

            dbCn.Disconnect()

        Catch ex As Exception
            '例外が発生した時の処理
            Try
                dbCn.Disconnect()
            Catch ex2 As Exception
            End Try


        End Try

        ' Failures are swallowed as in the other read methods, so the result may be empty or
        ' partial.
        Return value


    End Function

    ''' <summary>
    ''' エラーログ情報を格納する構造体
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class ErrorLogData

        ''' <summary>
        ''' Values are kept as strings exactly as they were read or passed in; only
        ''' SetNewErrorLogData limits their length.
        ''' </summary>
        Friend strErrorDate As String
        Friend strErrorID As String
        Friend strErrorInfo As String

    End Class

End Class
