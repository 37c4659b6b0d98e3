' Maps a meter error number to one of two error type codes through a fixed table. Numbers that are
' not in the table get an empty string.
Imports CALRITIX.Common

Public Class MyMeterErrorLog

    '2017.09.20 Integrated log output to CSV (loglib.dll) INSERT Start
#Region "定数宣言"
    '-------------------------------------------------------------------------------
    ' 定数宣言
    '-------------------------------------------------------------------------------
    Public Const ERROR_TYPE_ALPHABET As String = "1"        'エラー種別「英字記号」
    Public Const ERROR_TYPE_INFOCODE As String = "2"        'エラー種別「情報コード」
#End Region

#Region "エラー種別を取得する関数(GetErrorType)"
    '-------------------------------------------------------------------------------
    '   機能: エラー種別を取得する関数
    '   引数: strErrorNo    : エラー番号
    '   戻値: エラー種別
    '-------------------------------------------------------------------------------
    Public Shared Function GetErrorType(ByVal strErrorNo As String) As String
        Try
            ' Each row pairs an error number with its type code. The lookup compares whole
            ' strings, so "13" matches but "013" or " 13" does not.
            Dim strErrMap As String(,) = New String(,) {
                {"1", ERROR_TYPE_ALPHABET},
                {"4", ERROR_TYPE_INFOCODE},
                {"6", ERROR_TYPE_INFOCODE},
                {"7", ERROR_TYPE_INFOCODE},
                {"8", ERROR_TYPE_INFOCODE},
                {"11", ERROR_TYPE_INFOCODE},
                {"13", ERROR_TYPE_ALPHABET},
                {"14", ERROR_TYPE_INFOCODE},
                {"21", ERROR_TYPE_ALPHABET},
                {"23", ERROR_TYPE_INFOCODE},
                {"26", ERROR_TYPE_INFOCODE},
                {"27", ERROR_TYPE_INFOCODE},
                {"28", ERROR_TYPE_INFOCODE}
            }

            Dim index As Integer

            ' The table is scanned in a linear pass and the first matching row wins; no number
            ' appears twice.
            For index = 0 To strErrMap.GetLength(0) - 1
                If strErrMap(index, 0).Equals(strErrorNo) Then
                    Return strErrMap(index, 1)
                End If
            Next

            ' Reached for any number not in the table, including Nothing, because Equals(Nothing)
            ' is False.
            Return ""

        Catch ex As Exception
            ' Any exception also yields an empty string, so callers cannot tell an error apart
            ' from an unknown number.
            Return ""
        End Try

    End Function
#End Region
    '2017.09.20 Integrated log output to CSV (loglib.dll) INSERT End

End Class
