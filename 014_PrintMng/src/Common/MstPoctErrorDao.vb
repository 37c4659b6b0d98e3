' Reads the MST_POCT_ERROR master table and turns a device error code plus its info value into a
' display error number such as E-26 or E-1C. That number is then looked up to get the master's
' ERROR_NO or explanation. Load fills Records in ERROR_ID order, while GetTable fills
' sMasterErrorList keyed by ERROR_ID. The two lookup functions read only sMasterErrorList, so
' GetTable must run before them. GetErrorType decides from a fixed table whether a code takes a
' letter suffix, and GetErrorAlfabet maps the info number to that letter.
Imports PrintMng.Common.Text
Imports PrintMng.Common.Print
Imports LogLib.LogWriter


Namespace Common
''' <summary>
''' 2-5データアクセス
''' MST_POCT_ERROR
''' </summary>
Public Class MstPoctErrorDao
    Inherits BaseDao

#Region "プロパティ"
    '2-5 ERROR(MST_POCT_ERROR)データテーブル
    Public Records As List(Of DataMstPoctError)
    'マスタからErrorNo,Errorの内容を設定する
    Friend sMasterErrorList As Dictionary(Of String, DataMstPoctError)
#End Region

#Region "定数"
    Private Const CLASS_NAME As String = "MstPoctErrorDao"

    'テーブル名
    Private Const TableName As String = "MST_POCT_ERROR"

    ''ERROR INFO 対応(alfabet)
    Public Const ERROR_TYPE_ALPHABET As String = "1"
    ''ERROR INFO 対応(Infomessage)
    Public Const ERROR_TYPE_INFOCODE As String = "2"
#End Region

#Region "データテーブル設定処理"
    '******************************************************
    '機能:ERRORデータをテーブルから読み込む
    '引数:なし
    '戻値:なし
    '******************************************************
    Sub Load()
        Dim strSQL As String = ""

        ' Rows come back in ERROR_ID order and every column passes through NullConvert, so Records
        ' keeps that order.
        strSQL = " SELECT * FROM MST_POCT_ERROR "
        strSQL = strSQL + " ORDER BY ERROR_ID"

        Dim datatable As DataTable
        datatable = DB.GetDataTable(strSQL)
        'テーブルセット
        SetDataTable(DB.GetDataTable(strSQL))

    End Sub

    'データテーブルセット
    '戻値:なし
    '******************************************************
    Private Sub SetDataTable(DbData As DataTable)
        ' A new list replaces the old one on each load, so rows from an earlier call never
        ' accumulate.
        Records = New List(Of DataMstPoctError)
        For count As Integer = 0 To DbData.Rows.Count - 1
            'データクラスへセット
            Dim Data As New DataMstPoctError()

            Data.ErrorId = NullConvert(DbData.Rows(count)("ERROR_ID"))
            Data.ErrorNo = NullConvert(DbData.Rows(count)("ERROR_NO"))
            Data.ErrorExplanation = NullConvert(DbData.Rows(count)("ERROR_EXPLANATION"))
            Data.ErrorDispEnable = NullConvert(DbData.Rows(count)("ERROR_DISP_ENABLE"))

            Records.Add(Data)
        Next
    End Sub
#End Region

#Region "件数を返す"
    Public Function ReCordCount() As Integer
        ' Records stays Nothing until Load runs, so calling this first raises a
        ' NullReferenceException.
        Return Records.Count
    End Function
#End Region

#Region "マスタからErrorNo,Errorの内容を設定する"

    ''' <summary>
    ''' マスタからErrorNo,Errorの内容を設定する
    ''' </summary>
    Friend Sub GetTable()

        ' The dictionary is recreated on every call and keyed by ERROR_ID. A duplicate ERROR_ID
        ' makes Add throw, and this method does not catch it. ErrorId on each entry is left unset
        ' because the key already carries it.
        Me.sMasterErrorList = New Dictionary(Of String, DataMstPoctError)

        Dim strSQL As String = "SELECT * FROM MST_POCT_ERROR"
        Dim dt As DataTable = DB.GetDataTable(strSQL)

        Dim list As List(Of DataMstPoctError) = New List(Of DataMstPoctError)
        For i As Integer = 0 To dt.Rows.Count - 1
            With dt
                Dim strErrorNo As String = NullConvertNothing(.Rows(i)("ERROR_ID"))
                Dim sError As DataMstPoctError = New DataMstPoctError
                sError.ErrorNo = NullConvertNothing(.Rows(i)("ERROR_NO"))
                sError.ErrorExplanation = NullConvertNothing(.Rows(i)("ERROR_EXPLANATION"))
                sError.ErrorDispEnable = NullConvertNothing(.Rows(i)("ERROR_DISP_ENABLE"))

                Me.sMasterErrorList.Add(strErrorNo, sError)
            End With
        Next

    End Sub

#End Region

#Region "ErrorNo取得"
    ''' <summary>
    ''' ErrorNoを返す。
    ''' 例：E-26C
    ''' </summary>
    ''' <param name="strErrorID">エラーコード</param>
    ''' <param name="strErrorInfo">エラー情報</param>
    ''' <returns>戻値 エラーNo</returns>
    Friend Function strGetErrorNo2(strErrorID As String, strErrorInfo As String) As String

        ' The result starts empty, so an exception, an unknown code or a name with no matching
        ' ERROR_NO all return an empty string.
        strGetErrorNo2 = ""
        Try
            Dim sErrorData As DataMstPoctError
            Dim strErrorNo = ""
            Dim strErrAlphabet As String = ""
            Dim strErrorNoName As String = ""

            '如パレーションを外す
            Dim strErrCode As String = ""
            ' CInt strips leading zeros before the value goes back into a String, so "026" becomes
            ' "26", the form the table in GetErrorType matches against. A non-numeric ID throws
            ' and ends in the catch block.
            strErrCode = CInt(strErrorID)

            ' Type "1" means the info value becomes a letter suffix and type "2" means no suffix.
            ' An ID missing from the table gives "", which falls to the "??" branch.
            Dim strErrType As String = GetErrorType(strErrCode)
            '[1:ALPHABET,2:Info code,0:something wrong]
            If strErrType.Equals(ERROR_TYPE_ALPHABET) Then
                strErrAlphabet = GetErrorAlfabet(strErrorInfo)
            ElseIf strErrType.Equals(Common.MstPoctErrorDao.ERROR_TYPE_INFOCODE) Then
                strErrAlphabet = ""
            Else
                strErrAlphabet = "??"
            End If

            If Not strErrAlphabet.Equals("??") Then
                ' For example, ID "01" with info "3" is type "1" and letter "C", giving "E-1C",
                ' while ID "26" is type "2", giving "E-26".
                strErrorNoName = "E-" + strErrCode + strErrAlphabet

            Else
                strErrorNoName = "E-??"
            End If

            ' The scan compares against ERROR_NO values rather than the dictionary keys and takes
            ' the first match in insertion order. If GetTable has not run, the Nothing dictionary
            ' throws here and the error is only logged.
            For Each sError As KeyValuePair(Of String, DataMstPoctError) In Me.sMasterErrorList
                sErrorData = sError.Value

                If strErrorNoName.Equals(sErrorData.ErrorNo) Then
                    strGetErrorNo2 = sErrorData.ErrorNo
                    Exit For
                End If

            Next
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.PG_FILE_PROCESS_ERR, MstPoctErrorDao.CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Function


#End Region


    ''' <param name="strErrorID">エラーコード</param>
    ''' <param name="strErrorInfo">エラー情報</param>
    ''' <returns>メッセージを戻す</returns>
    Friend Function strGetErrorExplanation2(strErrorID As String, strErrorInfo As String) As String

        ' Builds the same E- name as strGetErrorNo2 step for step, but returns the
        ' ERROR_EXPLANATION of the matching master row instead of its ERROR_NO. Any change to the
        ' naming rules has to be made in both functions.
        strGetErrorExplanation2 = ""

        Try

            Dim sErrorData As DataMstPoctError
            Dim strErrorNo = ""
            Dim strErrAlphabet As String = ""
            Dim strErrorNoName = ""

            '如パレーションを外す
            Dim strErrCode As String = ""
            strErrCode = CInt(strErrorID)

            Dim strErrType As String = GetErrorType(strErrCode)
            '[1:ALPHABET,2:Info code,0:something wrong]
            If strErrType.Equals(ERROR_TYPE_ALPHABET) Then
                strErrAlphabet = GetErrorAlfabet(strErrorInfo)
            ElseIf strErrType.Equals(Common.MstPoctErrorDao.ERROR_TYPE_INFOCODE) Then
                strErrAlphabet = ""
            Else
                strErrAlphabet = "??"
            End If

            If Not strErrAlphabet.Equals("??") Then
                strErrorNoName = "E-" + strErrCode + strErrAlphabet

            Else
                ' An unknown type produces "E-??", which matches only if the master holds a row
                ' with that literal ERROR_NO.
                strErrorNoName = "E-??"
            End If

            For Each sError As KeyValuePair(Of String, DataMstPoctError) In Me.sMasterErrorList
                sErrorData = sError.Value

                If strErrorNoName.Equals(sErrorData.ErrorNo) Then
                    strGetErrorExplanation2 = sErrorData.ErrorExplanation
                    Exit For
                End If

            Next

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.PG_FILE_PROCESS_ERR, MstPoctErrorDao.CLASS_NAME, Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try


    End Function

    ''' <summary>
    '''  アルファベットを返す
    ''' </summary>
    Private Function GetErrorAlfabet(strErrorInfo As String) As String

        Dim strErrAlphabet As String
        Dim l As Integer
        Dim rgAlfabets As String()

        Try
            ' The info value is used directly as an array index: 0 gives no letter and 1 to 26
            ' give A to Z. A non-numeric value or an index outside 0 to 26 throws and becomes
            ' "??".
            l = CInt(strErrorInfo)
            rgAlfabets = _
                {
                 "",
                 "A",
                 "B",
                 "C",
                 "D",
                 "E",
                 "F",
                 "G",
                 "H",
                 "I",
                 "J",
                 "K",
                 "L",
                 "M",
                 "N",
                 "O",
                 "P",
                 "Q",
                 "R",
                 "S",
                 "T",
                 "U",
                 "V",
                 "W",
                 "X",
                 "Y",
                 "Z"
             }

            strErrAlphabet = rgAlfabets(l)

        Catch ex As Exception
            strErrAlphabet = "??"
        End Try

        Return strErrAlphabet
    End Function

    ''' <summary>
    ''' エラータイプを返す
    ''' </summary>
    Public Shared Function GetErrorType(strErrorNo As String) As String

        Dim strErrType As String

        Try
            Dim i As Integer

            ' Each row pairs a normalized error code with its type code: codes 1, 13 and 21 are
            ' type "1", and the rest listed are type "2". The lookup is an exact string
            ' comparison, so "01" does not match "1".
            Dim strError As String(,) = {
                  {"1", "1"},
                  {"4", "2"},
                  {"6", "2"},
                  {"7", "2"},
                  {"8", "2"},
                  {"11", "2"},
                  {"13", "1"},
                  {"14", "2"},
                  {"21", "1"},
                  {"23", "2"},
                  {"26", "2"},
                  {"27", "2"},
                  {"28", "2"}
                 }

            For i = 0 To strError.GetLength(0) - 1
                If strError(i, 0).Equals(strErrorNo) Then
                    Return strError(i, 1)
                End If
            Next

            ' A code absent from the table returns an empty string, which both callers turn into
            ' "E-??".
            strErrType = ""

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.PG_FILE_PROCESS_ERR, MstPoctErrorDao.CLASS_NAME, EventLogEntryType.Error, ex.Message)
            strErrType = ""
        End Try

        Return strErrType

    End Function

#Region "データクラス"
    ''' <summary>
    ''' 2-5データアクセス 
    ''' </summary>
    Public Class DataMstPoctError
        Public ErrorId As String        'ERROR_ID                           文字列  AI      ○
        ''' <summary>
        ''' Holds the display name that both lookup functions compare with the built E- string.
        ''' </summary>
        Public ErrorNo As String        'ERROR_NO                           文字列  256     
        Public ErrorExplanation As String        'ERROR_EXPLANATION                         文字列  256     
        Public ErrorDispEnable As String        'ERROR_DISP_ENABLE                            文字列  1       
    End Class
#End Region

End Class
End Namespace
