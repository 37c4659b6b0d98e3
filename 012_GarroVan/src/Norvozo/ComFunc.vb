Namespace Norvozo
    ''' <summary>
    ''' Norvozo連携の共通処理
    ''' </summary>
    Public Class ComFunc

        ''' <summary>
        ''' ホストから受信した文字列をコマンドに分ける
        ''' 改行（またはChr(4)）でコマンド毎に、スペースで項目毎に区切る
        ''' </summary>
        ''' <param name="strData">受信文字列</param>
        ''' <param name="strCommand">OUT:コマンド(行, 項目)　項目0がコマンド名</param>
        ''' <param name="intCount">OUT:コマンド数</param>
        ''' <returns>True:コマンドあり、False:コマンドなし</returns>
        Public Shared Function pfBln_SetDataCommand(ByVal strData As String, _
                                                    ByRef strCommand(,) As String, _
                                                    ByRef intCount As Short) As Boolean
            ' Rows are collected first because the array's second dimension has to be the item
            ' count of the longest row.
            Dim lines As New List(Of String())
            Dim maxItem As Integer = 0

            intCount = 0
            ' On null or empty input intCount is 0 and strCommand is left unchanged.
            If String.IsNullOrEmpty(strData) Then Return False

            ' CR and LF are separate separators, so a CRLF pair yields an empty piece, which the
            ' Trim check below drops.
            For Each strLine As String In strData.Split(New Char() {ControlChars.Cr, ControlChars.Lf, Chr(4), ControlChars.NullChar})
                If strLine.Trim().Length > 0 Then
                    ' RemoveEmptyEntries collapses runs of spaces; only the space character splits
                    ' items.
                    Dim items As String() = strLine.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    lines.Add(items)
                    If items.Length > maxItem Then maxItem = items.Length
                End If
            Next
            ' Input made only of separators and blanks also returns False, with intCount 0.
            If lines.Count = 0 Then Return False

            ' Example: for "RD 1 2" & vbCrLf & "ST 5" the rows are {RD,1,2} and {ST,5}, so
            ' strCommand is 2 by 3, strCommand(1,2) is "" and intCount is 2.
            ReDim strCommand(lines.Count - 1, maxItem - 1)
            For i As Integer = 0 To lines.Count - 1
                For j As Integer = 0 To maxItem - 1
                    If j < lines(i).Length Then
                        strCommand(i, j) = lines(i)(j)
                    Else
                        strCommand(i, j) = ""
                    End If
                Next
            Next
            intCount = CShort(lines.Count)

            Return True
        End Function

    End Class
End Namespace
