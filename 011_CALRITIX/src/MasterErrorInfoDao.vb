''' <summary>
''' POCT エラーメッセージのリストとセーブ読み込みを行うクラス
''' </summary>
''' <remarks></remarks>
Public Class MasterErrorInfoDao

    Private _TableName As String = "MST_POCT_ERROR"

    ''' <summary>
    ''' Keyed by ERROR_ID, but the lookup functions below search the values by strErrorNo instead of
    ''' using the key. GetTable must run before them; until then this field is Nothing and they
    ''' return their default values.
    ''' </summary>
    Friend sMasterErrorList As Dictionary(Of String, MasterErrorData)

    ''' <summary>
    ''' POCTエラー一覧マスタテーブルから情報を取得する処理
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub GetTable()

        ' Listクラスのインスタンスを作成します
        sMasterErrorList = New Dictionary(Of String, MasterErrorData)

        ' The dictionary is replaced before connecting, so a failed load leaves it empty or
        ' holding the rows read before the failure, never the previous contents.
        Dim cnDB As Common.DBCommon = Nothing

        Try
            cnDB = New Common.DBCommon
            cnDB.Connect()

            Dim dt As DataTable
            Dim strSQL As String = ""

            '一覧表示では単純にエラーマスタテーブルをSELECTするだけ
            strSQL = "SELECT * FROM " & _TableName
            dt = cnDB.GetDataTable(strSQL)

            ' Listクラスのインスタンスを作成します
            Dim tmpMesssageList As New List(Of MasterErrorData)

            For i As Integer = 0 To dt.Rows.Count - 1

                With dt

                    Dim tmpData As New MasterErrorData
                    ' ERROR_ID becomes the key. Dictionary.Add throws on a repeated ID, which ends
                    ' the loop in the Catch and leaves only the rows read before the duplicate.
                    Dim sKey As String = Common.Text.NullConvertNothing(dt.Rows(i)("ERROR_ID"))

                    tmpData.strErrorNo = Common.Text.NullConvertNothing(dt.Rows(i)("ERROR_NO"))

                    tmpData.strErrorExplanation = Common.Text.NullConvertNothing(dt.Rows(i)("ERROR_EXPLANATION"))

                    tmpData.strErrorDispEnable = Common.Text.NullConvertNothing(dt.Rows(i)("ERROR_DISP_ENABLE"))

                    ' データが複数あるならAddRangeとする
                    sMasterErrorList.Add(sKey, tmpData)

                End With

            Next

            cnDB.Disconnect()

        Catch ex As Exception

            '例外が発生した時の処理
            Try
                ' cnDB is Nothing here if the constructor failed; the empty Catch absorbs that as
                ' well as a failing Disconnect.
                cnDB.Disconnect()
            Catch ex2 As Exception
            End Try


        End Try

    End Sub


    ''' <summary>
    ''' エラー番号の変換関数
    ''' </summary>
    ''' <param name="strErrorID">エラーID</param>
    ''' <param name="strErrorInfo">表示情報</param>
    ''' <returns>エラーID align表示文字 E-エラーID アルファベット</returns>
    ''' <remarks></remarks>
    Friend Function strGetErrorNo2(ByVal strErrorID As String, ByVal strErrorInfo As String) As String

        ' Assigning to the function name sets the value returned when the Catch runs, so any
        ' exception yields "".
        strGetErrorNo2 = ""

        Try

            Dim strErrorIDInt As String = ""
            Dim strErrorAlfabet As String = ""
            Dim strErrorFullID As String = ""

            'ERRORID取得
            strErrorIDInt = CInt(strErrorID)

            ' The value returned by MyMeterErrorLog.GetErrorType decides how the code is formed.
            ' "1" appends a letter derived from strErrorInfo, "2" uses the bare number, and any
            ' other value gives E-??.
            Dim stralliID As String = MyMeterErrorLog.GetErrorType(strErrorIDInt)


            'アルファベット取得
            If stralliID.Equals("1") = True Then

                '１回エラー（数字で表示
                strErrorAlfabet = GetErrorAlfabet(strErrorInfo)

            ElseIf stralliID.Equals("2") Then

                ' ’ではない　つまりR11等は両方表示
                strErrorAlfabet = ""

            Else

                '本来のエラー
                strErrorAlfabet = "??"

            End If

            ' GetErrorAlfabet also returns "??" for unusable info, so that case becomes E-?? too.
            ' For example, ID "07" with info "3" gives E-7C under type "1", and E-7 under type
            ' "2".
            If strErrorAlfabet.Equals("??") = False Then
                strErrorFullID = "E-" & strErrorIDInt & strErrorAlfabet
            Else
                strErrorFullID = "E-??"
            End If

            ' A linear scan over all entries that compares strErrorNo case-sensitively, where the
            ' first match wins. Because the matched strErrorNo is what gets returned, the result
            ' is either the constructed code itself or "" when the master table has no such row.
            For Each sErrorMasPar As KeyValuePair(Of String, MasterErrorData) In sMasterErrorList
                Dim sMasterError As MasterErrorData = sErrorMasPar.Value

                'エラーIDで比較　＝一致した情報がある場合の処理
                If String.Equals(sMasterError.strErrorNo, strErrorFullID) Then

                    'エラー項目採用し終了
                    Return sMasterError.strErrorNo

                End If
            Next

            'エラー項目なし　→空白表示
            Return ""

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' エラー説明文の変換関数
    ''' </summary>
    ''' <param name="strErrorID">エラーID</param>
    ''' <param name="strErrorInfo">表示情報</param>
    ''' <returns>エラーID align表示文字 E-エラーID アルファベット</returns>
    ''' <remarks></remarks>
    Friend Function strGetErrorExplanation2(ByVal strErrorID As String, ByVal strErrorInfo As String) As String

        ' The same code construction as strGetErrorNo2. The only difference is that this returns
        ' the matched row's explanation, with "" for no match or for any exception.
        strGetErrorExplanation2 = ""

        Try

            Dim strErrorIDInt As String = ""
            Dim strErrorAlfabet As String = ""
            Dim strErrorFullID As String = ""

            'ERRORID取得
            strErrorIDInt = CInt(strErrorID)

            Dim stralliID As String = MyMeterErrorLog.GetErrorType(strErrorIDInt)


            'アルファベット取得
            If stralliID.Equals("1") = True Then

                '１回エラー（数字で表示
                strErrorAlfabet = GetErrorAlfabet(strErrorInfo)

            ElseIf stralliID.Equals("2") Then

                ' ’ではない　つまりR11等は両方表示
                strErrorAlfabet = ""

            Else

                '本来のエラー
                strErrorAlfabet = "??"

            End If

            ' All three lookup functions repeat this construction. A change to the code format has
            ' to be made in all three, or the number, explanation and display flag will stop
            ' matching the same row.
            If strErrorAlfabet.Equals("??") = False Then
                strErrorFullID = "E-" & strErrorIDInt & strErrorAlfabet
            Else
                strErrorFullID = "E-??"
            End If

            ' If two master rows share a strErrorNo, the row enumerated first supplies the
            ' explanation.
            For Each sErrorMasPar As KeyValuePair(Of String, MasterErrorData) In sMasterErrorList
                Dim sMasterError As MasterErrorData = sErrorMasPar.Value

                'エラーIDで比較　＝一致した情報がある場合の処理
                If String.Equals(sMasterError.strErrorNo, strErrorFullID) Then

                    'エラー項目採用し終了
                    Return sMasterError.strErrorExplanation

                End If
            Next

            'エラー項目なし　→空白表示
            Return ""

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' 表示許可の変換関数
    ''' </summary>
    ''' <param name="strErrorID">エラーID</param>
    ''' <param name="strErrorInfo">表示情報</param>
    ''' <returns>エラーID align表示文字 E-エラーID アルファベット</returns>
    ''' <remarks></remarks>
    Friend Function strGetErrorDispEnable2(ByVal strErrorID As String, ByVal strErrorInfo As String) As String

        ' "0" is returned when there is no match and after any exception, including when GetTable
        ' has not been called. Unknown codes therefore always get the flag "0".
        strGetErrorDispEnable2 = "0"

        Try

            Dim strErrorIDInt As String = ""
            Dim strErrorAlfabet As String = ""
            Dim strErrorFullID As String = ""

            'ERRORID取得
            strErrorIDInt = CInt(strErrorID)

            Dim stralliID As String = MyMeterErrorLog.GetErrorType(strErrorIDInt)

            'アルファベット取得
            If stralliID.Equals("1") = True Then

                '１回エラー（数字で表示
                strErrorAlfabet = GetErrorAlfabet(strErrorInfo)

            ElseIf stralliID.Equals("2") Then

                ' ’ではない　つまりR11等は両方表示
                strErrorAlfabet = ""

            Else

                '本来のエラー
                strErrorAlfabet = "??"
            End If

            If strErrorAlfabet.Equals("??") = False Then
                strErrorFullID = "E-" & strErrorIDInt & strErrorAlfabet
            Else
                strErrorFullID = "E-??"
            End If

            ' The matching rule is the same as in strGetErrorNo2: case-sensitive equality on
            ' strErrorNo, with the first match taken.
            For Each sErrorMasPar As KeyValuePair(Of String, MasterErrorData) In sMasterErrorList
                Dim sMasterError As MasterErrorData = sErrorMasPar.Value

                'エラーIDで比較　＝一致した情報がある場合の処理
                If String.Equals(sMasterError.strErrorNo, strErrorFullID) Then

                    'エラー項目採用し終了
                    Return sMasterError.strErrorDispEnable

                End If
            Next

            'エラー項目なし　→非表示
            Return "0"

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' アルファベット返し関数
    ''' </summary>
    ''' <param name="strErrorInfo">表示変換文字</param>
    ''' <returns>対応珠返し</returns>
    ''' <remarks></remarks>
    Private Function GetErrorAlfabet(ByVal strErrorInfo As String) As String

        Try

            ' Info that cannot be converted to an Integer makes CInt throw, and the Catch returns
            ' "??".
            Dim intErrorInfo As Integer = CInt(strErrorInfo)
            'ＮＯ表示対応文字

            Dim enbAlfabet() As String = New String(26) {}
            ' Index 0 maps to no letter and 1 through 26 map to A through Z, so info "0" leaves
            ' the bare number and "26" gives Z. A negative value or a value above 26 raises
            ' IndexOutOfRangeException, which is caught below.
            enbAlfabet(0) = ""
            enbAlfabet(1) = "A"
            enbAlfabet(2) = "B"
            enbAlfabet(3) = "C"
            enbAlfabet(4) = "D"
            enbAlfabet(5) = "E"
            enbAlfabet(6) = "F"
            enbAlfabet(7) = "G"
            enbAlfabet(8) = "H"
            enbAlfabet(9) = "I"
            enbAlfabet(10) = "J"
            enbAlfabet(11) = "K"
            enbAlfabet(12) = "L"
            enbAlfabet(13) = "M"
            enbAlfabet(14) = "N"
            enbAlfabet(15) = "O"
            enbAlfabet(16) = "P"
            enbAlfabet(17) = "Q"
            enbAlfabet(18) = "R"
            enbAlfabet(19) = "S"
            enbAlfabet(20) = "T"
            enbAlfabet(21) = "U"
            enbAlfabet(22) = "V"
            enbAlfabet(23) = "W"
            enbAlfabet(24) = "X"
            enbAlfabet(25) = "Y"
            enbAlfabet(26) = "Z"

            Return enbAlfabet(intErrorInfo)

        Catch ex As Exception

            ' "??" is the value the three callers check for when they produce the code E-??.
            Return "??"

        End Try

    End Function

    ''' <summary>
    ''' エラーメッセージを格納する構造体
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class MasterErrorData

        ''' <summary>
        ''' エラー番号
        ''' </summary>
        ''' <remarks></remarks>
        Friend strErrorNo As String

        ''' <summary>
        ''' エラー説明文
        ''' </summary>
        ''' <remarks></remarks>
        Friend strErrorExplanation As String

        ''' <summary>
        ''' 表示許可
        ''' </summary>
        ''' <remarks></remarks>
        Friend strErrorDispEnable As String

    End Class

End Class
