' Writes timestamped lines to UTF-8 log files opened in append mode, and holds a few string
' helpers. Output_LocalLogMsg writes to PatientLog\<yyyy>\<yyyyMM>.log beside the running
' assembly. AddErrLog writes the exception message and stack trace to ErrLog\<yyyyMMdd>.log under
' the application base directory. AddPoctunsendLog writes to PoctUnsend.log in a folder the caller
' gives. All three catch and discard every exception, so a failed write never reaches the caller.
' LeftVB6 is used here to strip the trailing separator before each folder check.
Namespace Common
    ''' <summary>
    ''' デバッグログ出力クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Log
        Private Const CLASS_NAME As String = "Log"

        ''' <summary>
        ''' 保守用ログ出力(透析支援システム用).
        ''' </summary>
        ''' <param name="strText">出力文字列。</param>
        ''' <param name="prmOutputNGLog">True:NG専用ログにも出力する</param>
        ''' <remarks>ログファイル名は同一ディレクトリに実行ファイル名+年月の.LOGとする。</remarks>
        Public Shared Sub Output_LocalLogMsg(strText As String, Optional ByVal prmOutputNGLog As Boolean = False)
            Const METHOD_NAME As String = "Output_LocalLogMsg"
            Dim strCrtLine As String
            Dim strAddLine As String
            Dim stLogFolder As String       'ログファイルフォルダ
            Dim stLogFileName As String     'ログファイル名
            Dim fs As IO.StreamWriter

            Try
                stLogFolder = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\PatientLog\"
                ' The line timestamp comes from its own Now call. The folder and file names use Dt
                ' below, which is a separate reading of the clock.
                strCrtLine = "[" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "]" & Space(1) & strText

                ' Dir with the Directory attribute returns the folder's name if it exists, and ""
                ' if it does not. LeftVB6 drops the trailing backslash so that Dir and MkDir see a
                ' plain folder path. MkDir creates only one level at a time, which is why
                ' PatientLog is created before the year folder inside it.
                If Trim(Dir(LeftVB6(stLogFolder, Len(stLogFolder) - 1), FileAttribute.Directory)) = String.Empty Then
                    Call MkDir(LeftVB6(stLogFolder, Len(stLogFolder) - 1))
                End If
                ' One captured instant feeds both the year folder and the yyyyMM file name, so the
                ' two cannot disagree around midnight on New Year's Eve.
                Dim Dt As DateTime = Now
                stLogFolder = stLogFolder & Dt.ToString("yyyy") & "\"
                If Trim(Dir(LeftVB6(stLogFolder, Len(stLogFolder) - 1), FileAttribute.Directory)) = String.Empty Then
                    Call MkDir(LeftVB6(stLogFolder, Len(stLogFolder) - 1))
                End If
                stLogFileName = stLogFolder & Dt.ToString("yyyyMM") & ".log"
                fs = New IO.StreamWriter(stLogFileName, True, System.Text.Encoding.UTF8)

                ' The Finally block closes the writer even if WriteLine throws, so the log file is
                ' not left open.
                Try
                    fs.WriteLine(strCrtLine)
                Finally
                    fs.Close()
                End Try
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' エラーログ出力.
        ''' </summary>
        ''' <param name="ex">発生した例外</param>
        ''' <param name="strText">付加する文字列</param>
        ''' <remarks>ログファイルは実行ファイルと同じフォルダのErrLog\yyyyMMdd.logとする。</remarks>
        Public Shared Sub AddErrLog(ByVal ex As Exception, Optional ByVal strText As String = "")
            ' Like Output_LocalLogMsg, a failure to write is swallowed.
            Try
                Dim logFolder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrLog")
                ' CreateDirectory does nothing if the folder exists and creates any missing parent
                ' folders, so no Dir check is needed here.
                IO.Directory.CreateDirectory(logFolder)
                Using sw As New IO.StreamWriter(IO.Path.Combine(logFolder, Now.ToString("yyyyMMdd") & ".log"), True, System.Text.Encoding.UTF8)
                    ' Each entry takes two lines: the time, the message and the extra text, then
                    ' the stack trace. The stack trace is empty for an exception that was created
                    ' but never thrown.
                    sw.WriteLine("[" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "]" & Space(1) & ex.Message & Space(1) & strText)
                    sw.WriteLine(ex.StackTrace)
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 未送信ログ出力(PoctUnsendフォルダ).
        ''' </summary>
        ''' <param name="strText">出力文字列</param>
        ''' <param name="strDir">未送信フォルダ</param>
        ''' <remarks>ログファイルは未送信フォルダのPoctUnsend.logとする。</remarks>
        Public Shared Sub AddPoctunsendLog(ByVal strText As String, ByVal strDir As String)
            Try
                ' The caller's folder is created if it is missing, so the first message can still
                ' be written.
                IO.Directory.CreateDirectory(strDir)
                Using sw As New IO.StreamWriter(IO.Path.Combine(strDir, "PoctUnsend.log"), True, System.Text.Encoding.UTF8)
                    sw.WriteLine("[" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "]" & Space(1) & strText)
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' VB6.0 Left関数同等.
        ''' </summary>
        ''' <param name="stTarget">対象文字列</param>
        ''' <param name="iLength">抽出文字数(省略時:対象文字列長)</param>
        ''' <returns>抽出文字列</returns>
        ''' <remarks>
        ''' VB6.0 Left同等.
        ''' </remarks>
        Public Shared Function LeftVB6(stTarget As String, ByVal iLength As Integer) As String
            ' A length at or beyond the string's end returns the whole string, so ("abc", 5) gives
            ' "abc" and ("abc", 2) gives "ab". A negative length makes Substring throw.
            If iLength <= stTarget.Length Then
                Return stTarget.Substring(0, iLength)
            Else
                Return stTarget
            End If
        End Function

        ''' <summary>
        ''' 文字列のByte数を求める
        ''' </summary>
        Public Shared Function GetByteCount(ByVal StringValue As String) As Integer
            Dim Enc As System.Text.Encoding

            If IsNothing(StringValue) Then
                Return 0
            End If
            'UTF-8を使う
            Enc = System.Text.Encoding.UTF8
            ' Counts bytes in UTF-8 whatever the CSV encoding is. For example, "あ" counts 3 here
            ' but 2 in Text.GetByteCount under Shift-JIS.
            Return Enc.GetByteCount(StringValue)
        End Function

        '=========================================================================
        '   機能     : Nullをアプリケーション内で使用できるように変換する
        '   引数     : Value As Object   : 変換前Null
        '   戻り値   : Object            : 変換後空白
        '   機能説明 :
        '   備考     :
        '=========================================================================
        Public Shared Function NullConvert(ByVal Value)
            ' Both Nothing and DBNull become "". Any other value is returned unchanged and keeps
            ' its own type, because the parameter and the result are Object.
            If IsNothing(Value) Then
                Return ""
            ElseIf IsDBNull(Value) Then
                Return ""
            Else
                Return Value
            End If
        End Function

    End Class
End Namespace
