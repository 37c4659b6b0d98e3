' Reads and soft-deletes QC measurement records and looks up ward (Byoto) data for the running
' terminal, building SQL text and running it through a DBCommon object. Every data method creates
' its own DBCommon, calls Connect, runs one or more queries, and calls Disconnect on every exit
' path. Results come back through ByRef parameters, and the Integer return value is one of the
' DB_RET_* codes. When a method fails, the exception text goes into the shared _Message field and
' the method returns DB_RET_ERR. SetQCDataInfo turns one joined result row into a QCDataInfo,
' using the private Get*Name methods to build the display labels.
Option Explicit On
Imports QC.Common
Imports LogLib

Public Class QCDB

    '----------------------------------------------
    ' メンバー変数の宣言
    '----------------------------------------------
    Private Const CLASS_NAME As String = "QCDB"
    ''' <summary>
    ''' Shared by every QCDB instance, so it holds the text of the most recent failure from any of
    ''' them. It is only written in Catch blocks, so after a successful call it still holds the
    ''' older message.
    ''' </summary>
    Private Shared _Message As String

    '----------------------------------------------
    ' 戻り値の定数
    '----------------------------------------------
    Public Const DB_RET_OK As Integer = 1
    Public Const DB_RET_ERR As Integer = 2
    Public Const DB_RET_NO_REC As Integer = 3

    '----------------------------------------------
    ' QCデータ情報用の構造体の宣言
    '----------------------------------------------
    Public Structure QCDataInfo
        ''' <summary>
        ''' Key is built by SetQCDataInfo as serial, measurement day and measurement time joined
        ''' with commas, for example "A1,20xx0101,0930"; those three columns are also what GetQCData
        ''' and DeleteQCData match on.
        ''' </summary>
        Public Key As String
        Public SerialNo As String
        Public ByotoName As String
        Public MachineName As String
        ''' <summary>
        ''' MeasDay and MeasTime keep the raw column text, while the Conv fields below hold the
        ''' QCCommon-converted display forms of the same two values.
        ''' </summary>
        Public MeasDay As String
        Public MeasTime As String
        Public MeasDayConv As String
        Public MeasTimeConv As String
        ''' <summary>
        ''' When the column is empty, SetQCDataInfo sets QCPass, ContMark, HiLoFlg and ReagentType
        ''' to -1, and each matching *Name field then becomes "-".
        ''' </summary>
        Public MeasValue As Integer
        Public QCPass As Integer
        Public QCPassName As String
        Public ContMark As Integer
        Public ContMarkName As String
        Public DelMark As Integer
        Public TempErrMark As Integer
        Public TempErrMarkName As String
        Public HiLoFlg As Integer
        Public HiLoFlgName As String
        Public SensorLotNo As String
        Public ReagentLotNo As String
        Public MeasUserID As String
        Public MeasUserName As String
        Public QCMeasSeq As Integer
        Public ReagentType As Integer
        Public ReagentTypeName As String
        ''' <summary>
        ''' Kept as String because the field may hold "-", a whole number re-rendered from the
        ''' column, or the raw column text when that text cannot be converted.
        ''' </summary>
        Public UpperLimit As String
        Public LowerLimit As String
        Public ReagentExpiryDate As String
        Public SensorExpiryDate As String
        Public ByotoId As String
    End Structure

    '----------------------------------------------
    ' 拠点情報用の構造体の宣言
    '----------------------------------------------
    Public Structure ByotoInfo
        ''' <summary>
        ''' UseKbn comes from INF_POCT_MASTER, and the ID, name and keyword fields describe the ward
        ''' mapped to this terminal; GetByotoInfo fills it after InitByotoInfo has reset it.
        ''' </summary>
        Public UseKbn As String
        Public ByotoID As String
        Public ByotoName As String
        Public Keyword1 As String
        Public Keyword2 As String
        Public Keyword3 As String
        ''' <summary>
        ''' Holds boxed ByotoListInfo values, one per INF_POCT_BYOTO row in numeric ID order.
        ''' Because they are boxed structure copies, changing an element read out of the list does
        ''' not change the stored entry.
        ''' </summary>
        Public ByotoList As ArrayList
    End Structure
    Public Structure ByotoListInfo
        Public ByotoID As String
        Public ByotoName As String
        Public Keyword1 As String
        Public Keyword2 As String
        Public Keyword3 As String
    End Structure

    '----------------------------------------------
    ' プロパティ
    '----------------------------------------------
    Public Shared Function Message() As String
        ' Exposed as a Shared function rather than a property, so it can be read without the
        ' instance whose call failed.
        Return _Message
    End Function

    ' SQL文字列リテラル用のエスケープ
    Private Shared Function SqlEscape(ByVal strValue As String) As String
        ' Nothing is passed through unchanged; any other value has each single quote doubled, so
        ' O'Neil becomes O''Neil and fits inside the quoted SQL literals built below.
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Appends one display string per distinct undeleted serial number in DATA_QC to arySerialNo.
    ''' strByotoID "-9" keeps serials that have no location row; any other value keeps only serials
    ''' with a location row, and every value except "-2" also limits them to that BYOTO_ID.
    ''' </summary>
    Public Function GetSerialNoList(ByVal strByotoID As String, ByRef arySerialNo As ArrayList) As Integer
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String
        Dim strByotoName As String
        Dim strMachineName As String
        Dim dsQC As DataSet
        Dim i As Integer

        Try

            '検索文の設定
            strSQL = ""
            strByotoName = ""
            strMachineName = ""

            ' 拠点未設定の分析機が存在する場合の為

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            ' The connection is opened before the SQL is built, so every return and the Catch
            ' block below must disconnect it.
            objQCDB.Connect()

            ' strByotoID must not be Nothing, because Equals is called on it; a Nothing value
            ' raises here, and the Catch returns DB_RET_ERR.
            If strByotoID.Equals("-9") Then

                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                strSQL &= " FROM (( "
                strSQL &= "     SELECT DISTINCT SERIAL_NO  "
                strSQL &= "     FROM DATA_QC "
                ' Only rows with DEL_MARK '0' are listed; DeleteQCData sets '9', so deleted
                ' records drop out of this list.
                strSQL &= "     WHERE DEL_MARK  = '" & CStr(0) & "') a LEFT JOIN INF_POCT_METER_LOCATION b "
                strSQL &= "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= "   ON b.BYOTO_ID = c.BYOTO_ID  "
                strSQL &= " ORDER BY a.SERIAL_NO "
                ' ---------------------------------------------------------------------

            Else

                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                strSQL &= " FROM (( "
                strSQL &= "     SELECT DISTINCT SERIAL_NO  "
                strSQL &= "     FROM DATA_QC "
                ' An INNER JOIN in this branch drops serial numbers that have no
                ' INF_POCT_METER_LOCATION row, which the "-9" branch keeps through its LEFT JOIN.
                strSQL &= "     WHERE DEL_MARK  = '" & CStr(0) & "') a INNER JOIN INF_POCT_METER_LOCATION b "
                strSQL &= "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= "   ON b.BYOTO_ID = c.BYOTO_ID  "

                ' ひとまず回避
                If Not strByotoID.Equals("-2") Then
                    ' With "-2" there is no WHERE clause, so every located serial number in any
                    ' ward is returned.
                    strSQL &= " WHERE b.BYOTO_ID = '" & SqlEscape(strByotoID) & "' "
                End If
                strSQL &= " ORDER BY a.SERIAL_NO "

            End If


            ' クエリーの実行
            dsQC = objQCDB.GetDataSet(strSQL)

            ' A serial that matches more than one location row gives one list entry per row,
            ' because DISTINCT is applied before the join.
            For i = 0 To dsQC.Tables(0).Rows.Count - 1

                ' 拠点名、機器名の取得
                strByotoName = CStr((dsQC.Tables(0).Rows(i).Item("BYOTO_NAME") & ""))
                strMachineName = CStr((dsQC.Tables(0).Rows(i).Item("MACHINE_NAME") & ""))
                ' The "& """ above turns a DBNull column into an empty string, and these checks
                ' then put readable placeholders in its place.
                If strByotoName.Equals("") Then
                    strByotoName = "Ward is not set"
                End If
                If strMachineName.Equals("") Then
                    strMachineName = "Meter ID not set"
                End If
                ' Builds entries such as "A123 (Ward is not set, Meter ID not set)", trimming the
                ' two names but not the serial number.
                arySerialNo.Add(dsQC.Tables(0).Rows(i).Item("SERIAL_NO") & " (" & Trim(strByotoName) & ", " & Trim(strMachineName) & ")")

            Next i

            objQCDB.Disconnect()

            ' The count includes any entries the caller already put in arySerialNo, so a non-empty
            ' list passed in never yields DB_RET_NO_REC.
            If arySerialNo.Count = 0 Then
                Return DB_RET_NO_REC
            Else
                Return DB_RET_OK
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                ' If the failure happened before the DBCommon object was created, objQCDB is
                ' Nothing; that second exception is swallowed here so _Message keeps the first
                ' one.
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : シリアルNo一覧を取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------

    Public Function GetSerialNoOnlyList(ByVal strByotoID As String, ByRef arySerialNo As ArrayList) As Integer
        ' Runs the same query and branch rules as GetSerialNoList, but adds only the bare
        ' SERIAL_NO value of each row, with no ward or machine text.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String
        Dim strByotoName As String
        Dim strMachineName As String
        Dim dsQC As DataSet
        Dim i As Integer

        Try

            '検索文の設定
            strSQL = ""
            strByotoName = ""
            strMachineName = ""

            ' 拠点未設定の分析機が存在する場合の為

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            If strByotoID.Equals("-9") Then

                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                strSQL &= " FROM (( "
                strSQL &= "     SELECT DISTINCT SERIAL_NO  "
                strSQL &= "     FROM DATA_QC "
                strSQL &= "     WHERE DEL_MARK  = '" & CStr(0) & "') a LEFT JOIN INF_POCT_METER_LOCATION b "
                strSQL &= "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= "   ON b.BYOTO_ID = c.BYOTO_ID  "
                strSQL &= " ORDER BY a.SERIAL_NO "
                ' ---------------------------------------------------------------------

            Else

                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME  "
                strSQL &= " FROM (( "
                strSQL &= "     SELECT DISTINCT SERIAL_NO  "
                strSQL &= "     FROM DATA_QC "
                strSQL &= "     WHERE DEL_MARK  = '" & CStr(0) & "') a INNER JOIN INF_POCT_METER_LOCATION b "
                strSQL &= "   ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= "   ON b.BYOTO_ID = c.BYOTO_ID  "

                ' ひとまず回避
                If Not strByotoID.Equals("-2") Then
                    strSQL &= " WHERE b.BYOTO_ID = '" & SqlEscape(strByotoID) & "' "
                End If
                strSQL &= " ORDER BY a.SERIAL_NO "

            End If


            ' クエリーの実行
            dsQC = objQCDB.GetDataSet(strSQL)

            ' The ward and machine names are still read and defaulted in each pass, but only the
            ' SERIAL_NO item is added, as the column object itself.
            For i = 0 To dsQC.Tables(0).Rows.Count - 1

                ' 拠点名、機器名の取得
                strByotoName = CStr((dsQC.Tables(0).Rows(i).Item("BYOTO_NAME") & ""))
                strMachineName = CStr((dsQC.Tables(0).Rows(i).Item("MACHINE_NAME") & ""))
                If strByotoName.Equals("") Then
                    strByotoName = "Ward is not set"
                End If
                If strMachineName.Equals("") Then
                    strMachineName = "Meter ID not set"
                End If

                ' シリアルNoのみ
                arySerialNo.Add(dsQC.Tables(0).Rows(i).Item("SERIAL_NO"))

            Next i

            objQCDB.Disconnect()

            ' As in GetSerialNoList, entries already in arySerialNo count toward this check.
            If arySerialNo.Count = 0 Then
                Return DB_RET_NO_REC
            Else
                Return DB_RET_OK
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータ一覧を取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------
    Public Function GetQCDataList(ByVal strSerialNo As String, _
                                  ByVal nMonth As Integer, _
                                  ByRef userDS As DataSet) As Integer

        ' The range starts one day after the same calendar day nMonth months back. For example, if
        ' today is the 15th and nMonth is 1, the range runs from the 16th of last month through
        ' today. nMonth 0 gives tomorrow through today, which matches no rows.
        Dim strStrDate As String
        Dim strEndDate As String


        Try
            ' 開始日と終了日を設定
            strStrDate = DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Month, -1 * nMonth, Now())).ToString("yyyyMMdd")
            ' Both bounds are yyyyMMdd strings, and the call below resolves to the four-argument
            ' overload (serial, start, end, DataSet). That overload applies no ward filter and
            ' sorts newest first.
            strEndDate = Now().ToString("yyyyMMdd")

            ' QCデータ一覧を取得
            If GetQCDataList(strSerialNo, strStrDate, strEndDate, userDS) = DB_RET_ERR Then
                Return DB_RET_ERR
            End If
            ' Apart from a failed inner call, only the row count of userDS decides what is
            ' returned.
            If userDS.Tables(0).Rows.Count = 0 Then
                Return DB_RET_NO_REC
            Else
                Return DB_RET_OK
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータ一覧を取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------
    Public Function GetQCDataList(ByVal strSerialNo As String, _
                                  ByVal strByotoID As String, _
                                  ByVal strStrDate As String, _
                                  ByVal strEndDate As String, _
                                  ByRef userDS As DataSet, _
                                  Optional ByVal prmQcPrintSortDiv As String = "" _
                                  ) As Integer

        ' Loads undeleted DATA_QC rows within the date range, with the location, ward and
        ' user-name columns joined in. strSerialNo "" means all meters, and strByotoID chooses the
        ' ward rule. prmQcPrintSortDiv chooses the ORDER BY clause.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String

        Try

            '検索文の設定
            strSQL = ""

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            ' 拠点指定後追加
            If strByotoID.Equals("-9") Then

                ' For "-9", LEFT JOINs keep QC rows even when their meter has no location or ward
                ' row, and no ward filter is added.
                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
                strSQL &= " FROM ((( SELECT * FROM DATA_QC "
                ' MEAS_DAY is compared as text, which orders correctly only while both the bounds
                ' and the column use the fixed-width yyyyMMdd form.
                strSQL &= " WHERE (MEAS_DAY >= '" & SqlEscape(strStrDate) & "' AND MEAS_DAY <= '" & SqlEscape(strEndDate) & "') "
                strSQL &= "   AND DEL_MARK  = '" & CStr(0) & "' "
                ' strSerialNo must not be Nothing; an empty string means no serial-number filter.
                If Not strSerialNo.Equals("") Then
                    strSQL &= "   AND SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "
                End If
                strSQL &= " ) a LEFT JOIN INF_POCT_METER_LOCATION b "
                strSQL &= " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
                strSQL &= " ON a.MEAS_USERID = d.USER_ID  "
            Else

                ' Outside "-9", the INNER JOIN keeps only rows whose meter has a location row; the
                ' ward rule then follows from strByotoID.
                strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
                strSQL &= " FROM ((( SELECT * FROM DATA_QC "
                strSQL &= " WHERE (MEAS_DAY >= '" & SqlEscape(strStrDate) & "' AND MEAS_DAY <= '" & SqlEscape(strEndDate) & "') "
                strSQL &= "   AND DEL_MARK  = '" & CStr(0) & "' "
                If Not strSerialNo.Equals("") Then
                    strSQL &= "   AND SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "
                End If

                strSQL &= " ) a INNER JOIN INF_POCT_METER_LOCATION b "
                strSQL &= " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
                strSQL &= " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
                strSQL &= " ON a.MEAS_USERID = d.USER_ID  "

                ' "-1" keeps located rows whose ward name is NULL, either because the BYOTO_ID has
                ' no INF_POCT_BYOTO row or because its name column is empty.
                If strByotoID.Equals("-1") Then
                    ' 拠点未設定の分析機を表示
                    strSQL &= " WHERE c.BYOTO_NAME IS NULL "
                ElseIf Not strByotoID.Equals("-2") Then
                    ' With "-2" no WHERE clause is added, so every located row is returned; any
                    ' other value must equal b.BYOTO_ID exactly.
                    strSQL &= " WHERE b.BYOTO_ID = '" & SqlEscape(strByotoID) & "' "
                End If
            End If

            ' ソート順によってSORT変更
            Select Case prmQcPrintSortDiv
                ' The cases compare strings, so "0" to "5" each pick an ordering. The optional
                ' default "" and any unknown value fall to Case Else, which uses the same order as
                ' "0".
                Case CStr(0)
                    strSQL &= " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "
                Case CStr(1)
                    strSQL &= " ORDER BY a.MEAS_DAY DESC, a.REAGENT_TYPE DESC "
                Case CStr(2)
                    strSQL &= " ORDER BY  a.REAGENT_TYPE DESC , a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "
                Case CStr(3)
                    strSQL &= " ORDER BY  a.SERIAL_NO "
                Case CStr(4)
                    strSQL &= " ORDER BY  a.SERIAL_NO DESC "
                Case CStr(5)
                    strSQL &= " ORDER BY  a.SERIAL_NO , a.REAGENT_TYPE , a.MEAS_DAY , a.MEAS_TIME , a.QC_MEAS_SEQ "
                Case Else
                    strSQL &= " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "
            End Select

            ' クエリーの実行
            userDS = objQCDB.GetDataSet(strSQL)

            ' Both success paths disconnect before returning; userDS is already assigned, so on
            ' DB_RET_NO_REC the caller still gets a DataSet with an empty first table.
            If userDS.Tables(0).Rows.Count = 0 Then

                objQCDB.Disconnect()

                Return DB_RET_NO_REC
            End If

            objQCDB.Disconnect()

            Return DB_RET_OK

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータ一覧を取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------
    Public Function GetQCDataList(ByVal strSerialNo As String, _
                                  ByVal strStrDate As String, _
                                  ByVal strEndDate As String, _
                                  ByRef userDS As DataSet) As Integer

        ' Uses the same date, DEL_MARK and serial filters as the ward-aware overload, but always
        ' LEFT JOINs, never filters by ward, and always sorts newest first.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String

        Try

            '検索文の設定
            strSQL = ""

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
            strSQL &= " FROM ((( SELECT * FROM DATA_QC "
            strSQL &= " WHERE (MEAS_DAY >= '" & SqlEscape(strStrDate) & "' AND MEAS_DAY <= '" & SqlEscape(strEndDate) & "') "
            strSQL &= "   AND DEL_MARK  = '" & CStr(0) & "' "
            If Not strSerialNo.Equals("") Then
                strSQL &= "   AND SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "
            End If
            ' The LEFT JOINs keep QC rows from meters without a location or ward row, leaving
            ' BYOTO_ID, MACHINE_NAME, BYOTO_NAME and USER_NAME as NULL.
            strSQL &= " ) a LEFT JOIN INF_POCT_METER_LOCATION b "
            strSQL &= " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
            strSQL &= " ON b.BYOTO_ID  = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
            strSQL &= " ON a.MEAS_USERID = d.USER_ID "
            ' Rows with the same day and time are ordered by QC_MEAS_SEQ, highest first.
            strSQL &= " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "


            ' クエリーの実行
            userDS = objQCDB.GetDataSet(strSQL)

            If userDS.Tables(0).Rows.Count = 0 Then

                objQCDB.Disconnect()

                Return DB_RET_NO_REC
            End If

            objQCDB.Disconnect()

            Return DB_RET_OK

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータを削除する
    ' 
    ' 返り値    : 1:OK  2:エラー
    '--------------------------------------------------------------------
    Public Function DeleteQCData(ByVal strSerialNo As String, ByVal strMeasDay As String, ByVal strMeasTime As String) As Integer

        ' Marks a record as deleted by setting DEL_MARK to '9' instead of removing the row; the
        ' three values together pick the row, which must match exactly.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String

        Try

            '検索文の設定
            strSQL = ""

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon()
            objQCDB.Connect()

            strSQL = "UPDATE DATA_QC "
            ' After this update the list queries, which require DEL_MARK '0', no longer return the
            ' row, but GetQCData can still read it.
            strSQL &= " SET DEL_MARK = '" & CStr(9) & "' "
            strSQL &= " WHERE SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "
            strSQL &= "   AND MEAS_DAY  = '" & SqlEscape(strMeasDay) & "' "
            strSQL &= "   AND MEAS_TIME = '" & SqlEscape(strMeasTime) & "' "

            ' クエリーの実行
            objQCDB.ExecuteSQL(strSQL)

            objQCDB.Disconnect()

            ' DB_RET_OK only means the statement ran without an exception; it is returned even
            ' when no row matched.
            Return DB_RET_OK

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR

        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータを取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------
    Public Function GetQCData(ByVal strSerialNo As String, _
                              ByVal strMeasDay As String, _
                              ByVal strMeasTime As String, _
                              ByRef tQCDataInfo As QCDB.QCDataInfo) As Integer

        ' Reads the record for one serial number, day and time into tQCDataInfo. It returns
        ' DB_RET_NO_REC when nothing matches and leaves the structure untouched in that case.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String
        Dim ds As DataSet

        Try

            '検索文の設定
            strSQL = ""

            'dsの初期化
            ds = New DataSet

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            ' 拠点未設定の分析機が存在する場合の為

            strSQL = "SELECT a.*, b.BYOTO_ID, b.MACHINE_NAME, c.BYOTO_NAME, d.USER_NAME "
            ' LEFT JOINs keep the record even when its meter has no location, ward or user row;
            ' those fields then become "" in SetQCDataInfo.
            strSQL &= " FROM ((DATA_QC a LEFT JOIN INF_POCT_METER_LOCATION b "
            strSQL &= " ON a.SERIAL_NO = b.SERIAL_NO ) LEFT JOIN INF_POCT_BYOTO c "
            strSQL &= " ON b.BYOTO_ID = c.BYOTO_ID) LEFT JOIN INF_MEAS_USER d "
            strSQL &= " ON a.MEAS_USERID = d.USER_ID "

            ' DEL_MARK is not tested here, so a record already marked deleted is still found.
            strSQL &= " WHERE a.SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "
            strSQL &= "   AND a.MEAS_DAY  = '" & SqlEscape(strMeasDay) & "' "
            strSQL &= "   AND a.MEAS_TIME = '" & SqlEscape(strMeasTime) & "' "
            strSQL &= " ORDER BY a.MEAS_DAY DESC, a.MEAS_TIME DESC, a.QC_MEAS_SEQ DESC "

            ' クエリーの実行
            ds = objQCDB.GetDataSet(strSQL)

            ' If several rows match, for example when one meter has more than one location row,
            ' only the first row in the ORDER BY result is used.
            If ds.Tables(0).Rows.Count > 0 Then

                ' QCデータ情報の設定
                SetQCDataInfo(ds.Tables(0).Rows(0), tQCDataInfo)

                ' SetQCDataInfo catches its own errors, so this path returns DB_RET_OK even when
                ' the structure was only partly filled.
                objQCDB.Disconnect()

                Return DB_RET_OK
            Else

                objQCDB.Disconnect()

                Return DB_RET_NO_REC
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR
        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : QCデータのグラフ表示用最大値を取得する
    ' 
    ' 返り値    : 1:OK  2:エラー  3:該当なし
    '--------------------------------------------------------------------
    Public Function GetMaxValue(ByVal strSerialNo As String, _
                                ByVal strStrDate As String, _
                                ByVal strEndDate As String, _
                                ByRef nMaxValue As Integer) As Integer

        ' Finds the largest MEAS_VALUE among undeleted records of one serial number in the date
        ' range and falls back to 300 when there is none.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String
        Dim ds As DataSet

        Try

            '検索文の設定
            strSQL = ""

            'dsの初期化
            ds = New DataSet

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            ' An aggregate without GROUP BY returns one row even when nothing matches, with
            ' MEAS_VALUE NULL, so the normal empty case goes through the DBNull branch below.
            strSQL = "SELECT MAX(MEAS_VALUE) AS MEAS_VALUE FROM DATA_QC "
            strSQL &= " WHERE (MEAS_DAY >= '" & SqlEscape(strStrDate) & "' AND MEAS_DAY <= '" & SqlEscape(strEndDate) & "') "
            strSQL &= "   AND DEL_MARK  = '" & CStr(0) & "' "
            strSQL &= "   AND SERIAL_NO = '" & SqlEscape(strSerialNo) & "' "

            ' クエリーの実行
            ds = objQCDB.GetDataSet(strSQL)

            If ds.Tables(0).Rows.Count > 0 Then

                ' CInt rounds a fractional maximum to the nearest whole number, with halves going
                ' to the even number, so 12.5 becomes 12 and 13.5 becomes 14.
                If Not (IsDBNull(ds.Tables(0).Rows(0).Item("MEAS_VALUE"))) Then
                    nMaxValue = CInt(ds.Tables(0).Rows(0).Item("MEAS_VALUE"))
                Else
                    ' No matching rows still returns DB_RET_OK here, with nMaxValue set to 300.
                    nMaxValue = 300
                End If

                objQCDB.Disconnect()

                Return DB_RET_OK
            Else
                ' This branch is reached only if the query returns no row at all; nMaxValue is set
                ' before returning so the caller still gets a value.
                nMaxValue = 300

                objQCDB.Disconnect()

                Return DB_RET_NO_REC
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            Return DB_RET_ERR
        End Try
    End Function

    ''' <summary>
    ''' Copies one joined row into tQCDataInfo, field by field. Numeric flag columns that are empty
    ''' get default codes, and the *Name labels come from the private lookup functions. The row must
    ''' contain every column read below, because a missing column raises.
    ''' </summary>
    Public Sub SetQCDataInfo(ByVal dtRow As DataRow, ByRef tQCDataInfo As QCDB.QCDataInfo)

        ' 例外発生時の処理
        Try
            ' Any failure ends the fill at that field. Fields already set keep their new values,
            ' later fields keep whatever the caller passed in, and the error is only logged.
            tQCDataInfo.Key = CStr(dtRow.Item("SERIAL_NO") & "," & dtRow.Item("MEAS_DAY") & "," & dtRow.Item("MEAS_TIME"))
            tQCDataInfo.SerialNo = CStr((dtRow.Item("SERIAL_NO") & ""))


            ' DB11008対応
            tQCDataInfo.ByotoName = CStr((dtRow.Item("BYOTO_NAME") & ""))

            ' プルダウンの変更に伴い、クエリにBYOTO_IDが追加された為
            tQCDataInfo.ByotoId = CStr((dtRow.Item("BYOTO_ID") & ""))

            tQCDataInfo.MachineName = CStr((dtRow.Item("MACHINE_NAME") & ""))

            ' DB11008対応
            tQCDataInfo.MeasDay = CStr((dtRow.Item("MEAS_DAY") & ""))

            ' DB11008対応
            tQCDataInfo.MeasTime = CStr((dtRow.Item("MEAS_TIME") & ""))

            ' 画面表示用（日付、時間）
            tQCDataInfo.MeasDayConv = QCCommon.DateConvert(CStr((dtRow.Item("MEAS_DAY") & "")), True)
            ' Both conversions are given the raw text, so an empty column becomes "" before
            ' conversion.
            tQCDataInfo.MeasTimeConv = QCCommon.TimeConvert(CStr((dtRow.Item("MEAS_TIME") & "")), True)

            ' MEAS_VALUE has no empty-value check; a DBNull or non-numeric value raises and stops
            ' the fill here.
            tQCDataInfo.MeasValue = CInt(dtRow.Item("MEAS_VALUE"))
            ' The "& """ turns DBNull into "", so an empty column takes the default branch instead
            ' of the CInt conversion.
            If Not (CStr(dtRow.Item("QC_PASS") & "").Equals("")) Then
                tQCDataInfo.QCPass = CInt(dtRow.Item("QC_PASS"))
            Else
                tQCDataInfo.QCPass = -1

            End If
            tQCDataInfo.QCPassName = GetQCPassName(tQCDataInfo.QCPass)
            If Not (CStr(dtRow.Item("CONT_MARK") & "").Equals("")) Then
                tQCDataInfo.ContMark = CInt(dtRow.Item("CONT_MARK"))
            Else
                tQCDataInfo.ContMark = -1

            End If
            tQCDataInfo.ContMarkName = GetContMarkName(tQCDataInfo.ContMark)
            ' DelMark and TempErrMark default to 0, not -1, so a missing temperature mark shows as
            ' "-" through case 0 of GetTempErrMarkName.
            If Not (CStr(dtRow.Item("DEL_MARK") & "").Equals("")) Then
                tQCDataInfo.DelMark = CInt(dtRow.Item("DEL_MARK"))
            Else
                tQCDataInfo.DelMark = 0

            End If
            If Not (CStr(dtRow.Item("TEMP_ERR_MARK") & "").Equals("")) Then
                tQCDataInfo.TempErrMark = CInt(dtRow.Item("TEMP_ERR_MARK"))
            Else
                tQCDataInfo.TempErrMark = 0
            End If
            tQCDataInfo.TempErrMarkName = GetTempErrMarkName(tQCDataInfo.TempErrMark)
            ' The HL_FLG column feeds HiLoFlg, and the -1 default becomes "-" in GetHiLoFlgName.
            If Not (CStr(dtRow.Item("HL_FLG") & "").Equals("")) Then
                tQCDataInfo.HiLoFlg = CInt(dtRow.Item("HL_FLG"))
            Else
                tQCDataInfo.HiLoFlg = -1

            End If
            tQCDataInfo.HiLoFlgName = GetHiLoFlgName(tQCDataInfo.HiLoFlg)
            tQCDataInfo.SensorLotNo = CStr((dtRow.Item("SENSOR_LOTNO") & ""))
            tQCDataInfo.ReagentLotNo = CStr((dtRow.Item("REAGENT_LOTNO") & ""))
            tQCDataInfo.MeasUserID = CStr((dtRow.Item("MEAS_USERID") & ""))

            ' ユーザー名の設定
            tQCDataInfo.MeasUserName = CStr((dtRow.Item("USER_NAME") & ""))

            ' CInt here gets the concatenated string, so an empty QC_MEAS_SEQ becomes "", which
            ' raises and stops the fill.
            tQCDataInfo.QCMeasSeq = CInt(dtRow.Item("QC_MEAS_SEQ") & "")
            If Not (CStr(dtRow.Item("REAGENT_TYPE") & "").Equals("")) Then
                tQCDataInfo.ReagentType = CInt(dtRow.Item("REAGENT_TYPE"))
            Else
                tQCDataInfo.ReagentType = -1
            End If
            tQCDataInfo.ReagentTypeName = GetReagentTypeName(tQCDataInfo.ReagentType)
            If Not (CStr(dtRow.Item("UPPER_LIMIT") & "").Equals("")) Then
                Try
                    ' Rounds numeric text to a whole number, so "150" stays "150" and "12.6"
                    ' becomes "13". Text that CInt rejects is kept as it is by the inner Catch,
                    ' and an empty column becomes "-".
                    tQCDataInfo.UpperLimit = CStr(CInt(dtRow.Item("UPPER_LIMIT") & ""))
                Catch oEx As Exception
                    tQCDataInfo.UpperLimit = CStr(dtRow.Item("UPPER_LIMIT") & "")
                End Try
            Else
                tQCDataInfo.UpperLimit = "-"
            End If
            If Not (CStr(dtRow.Item("LOWER_LIMIT") & "").Equals("")) Then
                Try
                    tQCDataInfo.LowerLimit = CStr(CInt(dtRow.Item("LOWER_LIMIT") & ""))
                Catch oEx As Exception
                    tQCDataInfo.LowerLimit = CStr(dtRow.Item("LOWER_LIMIT") & "")
                End Try
            Else
                tQCDataInfo.LowerLimit = "-"
            End If
            ' The expiry dates go through the same QCCommon.DateConvert as MeasDay, with the raw
            ' text, which may be empty.
            tQCDataInfo.ReagentExpiryDate = QCCommon.DateConvert(CStr(dtRow.Item("REGENT_EXPRY_DATE") & ""), True)
            tQCDataInfo.SensorExpiryDate = QCCommon.DateConvert(CStr(dtRow.Item("SENSOR_EXPRY_DATE") & ""), True)
        Catch ex As Exception
            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' The error is written to both the action log and QCCommon's log; _Message is not set,
            ' so callers of GetQCData see no failure.
            QCCommon.OutputLog(CLASS_NAME, "SetQCDataInfo", ErrorLevel.ErrorLevel1, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps 0 to "G" and 1 to "NG"; every other value, including the -1 default from SetQCDataInfo,
    ''' gives "-".
    ''' </summary>
    Private Function GetQCPassName(ByVal nQcPassKbn As Integer) As String

        ' 例外発生時の処理
        Try
            If nQcPassKbn = 0 Then
                Return "G"
            ElseIf nQcPassKbn = 1 Then
                Return "NG"
            Else
                Return "-"
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, objEx.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetQCPassName", ErrorLevel.ErrorLevel1, objEx.Message)

            ' エラーの場合
            Return "-"
        End Try
    End Function

    ''' <summary>
    ''' Maps 0 to "R" and 1 to "CONT"; any other value gives "-".
    ''' </summary>
    Private Function GetContMarkName(ByVal nContMarkKbn As Integer) As String

        ' 例外発生時の処理
        Try
            If nContMarkKbn = 0 Then
                Return "R"
            ElseIf nContMarkKbn = 1 Then
                Return "CONT"
            Else
                Return "-"
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, objEx.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetContMarkName", ErrorLevel.ErrorLevel1, objEx.Message)

            ' エラーの場合
            Return "-"
        End Try
    End Function

    ' 対象№56 --------------------------------------------------------------------------------
    Private Function GetTempErrMarkName(ByVal nTempErrMark As Integer) As String

        ' 例外発生時の処理
        Try

            ' Only 1 gives the mark "○"; 0 and every other value give "-".
            Select Case nTempErrMark

                Case 0
                    Return "-"

                Case 1
                    Return "○"

                Case Else
                    Return "-"

            End Select

            ' エラーの場合
        Catch objEx As Exception

            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, objEx.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetTempErrMarkName", ErrorLevel.ErrorLevel1, objEx.Message)

            ' エラーの場合
            Return "-"
        End Try
    End Function
    ' ------------------------------------------------------------------------------------------


    Private Function GetHiLoFlgName(ByVal nHiLoFlg As Integer) As String

        ' 例外発生時の処理
        Try
            ' Maps 0 to 3 to "Normal", "Hi", "Lo" and "N/A"; the -1 default and any other value
            ' give "-".
            If nHiLoFlg = 0 Then
                Return "Normal"
            ElseIf nHiLoFlg = 1 Then
                Return "Hi"
            ElseIf nHiLoFlg = 2 Then
                Return "Lo"
            ElseIf nHiLoFlg = 3 Then
                Return "N/A"
            Else
                Return "-"
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, objEx.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetHiLoFlgName", ErrorLevel.ErrorLevel1, objEx.Message)

            ' エラーの場合
            Return "-"
        End Try
    End Function

    ''' <summary>
    ''' Maps 0 to 3 to "NS", "Low", "Normal" and "High"; the -1 default and any other value give
    ''' "-".
    ''' </summary>
    Private Function GetReagentTypeName(ByVal nReagentType As Integer) As String

        ' 例外発生時の処理
        Try
            If nReagentType = 0 Then
                Return "NS"
            ElseIf nReagentType = 1 Then
                Return "Low"
            ElseIf nReagentType = 2 Then
                Return "Normal"
            ElseIf nReagentType = 3 Then
                Return "High"
            Else
                Return "-"
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' メッセージは上書きしない
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.QC, CLASS_NAME, EventLogEntryType.Error, objEx.Message)
            QCCommon.OutputLog(CLASS_NAME, "GetReagentTypeName", ErrorLevel.ErrorLevel1, objEx.Message)

            ' エラーの場合
            Return "-"
        End Try
    End Function

    '--------------------------------------------------------------------
    ' 機能      : グラフ一覧の表示方法を取得する
    ' 
    ' 返り値    : 0,1:表示方法（エラー時は0）
    '--------------------------------------------------------------------
    Public Function GetDisplayMode() As Integer

        ' Reads EVERY_MAXIMIZED for the row whose TERM_ID equals this machine's name. The result
        ' is always 0 or 1, because a missing row, an empty column, an out-of-range value and an
        ' error all give 0.
        Dim objQCDB As DBCommon = Nothing
        Dim strSQL As String
        Dim ds As DataSet
        Dim nDisplayMode As Integer

        Try

            '検索文の設定
            strSQL = ""

            'dsの初期化
            ds = New DataSet

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New DBCommon
            objQCDB.Connect()

            ' The terminal ID is this computer's network name, the same key GetByotoInfo uses for
            ' INF_POCT_TERM_LOCATION.
            strSQL = "SELECT EVERY_MAXIMIZED FROM INF_DISPLAY_MODE WHERE TERM_ID = '" & System.Environment.MachineName & "'"

            ' クエリーの実行
            ds = objQCDB.GetDataSet(strSQL)

            If ds.Tables(0).Rows.Count > 0 Then

                If Not (CStr(ds.Tables(0).Rows(0).Item("EVERY_MAXIMIZED") & "").Equals("")) Then
                    nDisplayMode = CInt(ds.Tables(0).Rows(0).Item("EVERY_MAXIMIZED"))
                    ' Any value outside 0 and 1, for example 2, is reported as 0.
                    If (nDisplayMode = 0 Or nDisplayMode = 1) Then
                        objQCDB.Disconnect()
                        Return nDisplayMode
                    Else
                        objQCDB.Disconnect()
                        Return 0
                    End If
                Else
                    objQCDB.Disconnect()
                    Return 0
                End If
            Else
                objQCDB.Disconnect()
                Return 0
            End If

            ' エラーの場合
        Catch objEx As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = objEx.Message()

            ' Unlike the other methods, an error returns 0 instead of a DB_RET code, so callers
            ' can tell a failure apart from mode 0 only by checking Message.
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Fills tByotoInfo in three queries on one connection: the use flag, this terminal's own ward,
    ''' and the list of all wards. It returns DB_RET_OK or DB_RET_ERR and never DB_RET_NO_REC.
    ''' </summary>
    Public Function GetByotoInfo(ByRef tByotoInfo As QCDB.ByotoInfo) As Integer

        Dim objQCDB As QC.Common.DBCommon = Nothing
        Dim strSQL As String
        Dim dtByotoInfo As DataTable
        Dim i As Integer
        Dim tList As QCDB.ByotoListInfo

        Try
            ' InitByotoInfo runs before any query, so even after an error the caller gets default
            ' values and a non-Nothing ByotoList.
            dtByotoInfo = New DataTable

            ' 検索結果、INF_POCT_TERM_LACATIONに該当する拠点がなかった時の初期化
            Me.InitByotoInfo(tByotoInfo)

            ' テーブル操作用オブジェクトの生成およびDBの接続処理
            objQCDB = New QC.Common.DBCommon
            objQCDB.Connect()

            ' 拠点使用区分の取得
            strSQL = "SELECT BYOTO_USE_KBN FROM INF_POCT_MASTER"
            dtByotoInfo = objQCDB.GetDataTable(strSQL)

            ' Only the first INF_POCT_MASTER row is read; no row and a NULL value both give "0".
            If dtByotoInfo.Rows.Count = 0 Then
                tByotoInfo.UseKbn = "0"
            ElseIf Not IsDBNull(dtByotoInfo.Rows(0).Item("BYOTO_USE_KBN")) Then
                tByotoInfo.UseKbn = CStr(dtByotoInfo.Rows(0).Item("BYOTO_USE_KBN"))
            Else
                tByotoInfo.UseKbn = "0"
            End If

            ' 該当端末が所属する拠点情報の取得
            strSQL = "SELECT a.*, b.BYOTO_NAME, b.KEY_WORD1, b.KEY_WORD2, b.KEY_WORD3 "
            strSQL &= " FROM INF_POCT_TERM_LOCATION a, INF_POCT_BYOTO b "
            strSQL &= " WHERE a.BYOTO_ID = b.BYOTO_ID AND a.TERM_ID = '" & System.Environment.MachineName & "' "
            dtByotoInfo = objQCDB.GetDataTable(strSQL)

            ' A terminal with no mapped ward gets ByotoID "-1", the same string GetQCDataList
            ' treats as selecting rows with a NULL ward name.
            If dtByotoInfo.Rows.Count = 0 Then

                tByotoInfo.ByotoID = CStr(-1)
                tByotoInfo.ByotoName = ""
                tByotoInfo.Keyword1 = ""
                tByotoInfo.Keyword2 = ""
                tByotoInfo.Keyword3 = ""
            Else
                tByotoInfo.ByotoID = CStr(dtByotoInfo.Rows(0).Item("BYOTO_ID"))
                tByotoInfo.ByotoName = CStr((dtByotoInfo.Rows(0).Item("BYOTO_NAME") & ""))
                tByotoInfo.Keyword1 = CStr((dtByotoInfo.Rows(0).Item("KEY_WORD1") & ""))
                tByotoInfo.Keyword2 = CStr((dtByotoInfo.Rows(0).Item("KEY_WORD2") & ""))
                tByotoInfo.Keyword3 = CStr((dtByotoInfo.Rows(0).Item("KEY_WORD3") & ""))
            End If

            ' 全拠点情報一覧の取得
            strSQL = "SELECT * FROM INF_POCT_BYOTO "
            ' 拠点IDのソート順を変更
            If objQCDB.GetDbType() = "ACCESS" Then
                ' Sorts the text IDs by numeric value, so "10" comes after "9" instead of after
                ' "1". CINT is used for Access and CONVERT(INT, ...) for other databases, and a
                ' non-numeric BYOTO_ID makes the query fail.
                strSQL &= " ORDER BY CINT(BYOTO_ID) "
            Else
                strSQL &= " ORDER BY CONVERT(INT,BYOTO_ID) "
            End If
            dtByotoInfo = objQCDB.GetDataTable(strSQL)

            If dtByotoInfo.Rows.Count > 0 Then
                For i = 0 To dtByotoInfo.Rows.Count - 1
                    tList = New QCDB.ByotoListInfo
                    tList.ByotoID = CStr(dtByotoInfo.Rows(i).Item("BYOTO_ID"))
                    tList.ByotoName = CStr((dtByotoInfo.Rows(i).Item("BYOTO_NAME") & ""))
                    tList.Keyword1 = CStr((dtByotoInfo.Rows(i).Item("KEY_WORD1") & ""))
                    tList.Keyword2 = CStr((dtByotoInfo.Rows(i).Item("KEY_WORD2") & ""))
                    tList.Keyword3 = CStr((dtByotoInfo.Rows(i).Item("KEY_WORD3") & ""))
                    ' tList is a structure, so Add stores a boxed copy, and reusing tList in the
                    ' next pass does not change entries already added.
                    tByotoInfo.ByotoList.Add(tList)
                Next i
            End If

            objQCDB.Disconnect()

            Return DB_RET_OK

        Catch ex As Exception

            ' DBの切断
            Try
                objQCDB.Disconnect()
            Catch ex2 As Exception
                ' メッセージは上書きしない
            End Try

            ' エラーメッセージを保存
            _Message = ex.Message()

            Return DB_RET_ERR

        End Try

    End Function

    ''' <summary>
    ''' Sets the defaults UseKbn "0", ByotoID "0" and empty names and keywords. It also gives
    ''' ByotoList a new empty ArrayList, which GetByotoInfo needs before it calls Add.
    ''' </summary>
    Private Sub InitByotoInfo(ByRef tByotoInfo As QCDB.ByotoInfo)

        tByotoInfo.UseKbn = "0"
        tByotoInfo.ByotoID = CStr(0)
        tByotoInfo.ByotoName = ""
        tByotoInfo.Keyword1 = ""
        tByotoInfo.Keyword2 = ""
        tByotoInfo.Keyword3 = ""
        Dim List As New ArrayList
        tByotoInfo.ByotoList = List

    End Sub

End Class
