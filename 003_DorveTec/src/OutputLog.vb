' Appends a line to a monthly log file whenever a meter's clock is set to a different date and
' time. OutPutAutoSyncLog formats the previous and new values with GetFormatNengetu and
' GetFormatTime and skips writing when they match. Otherwise it writes one line to yyyyMM.log
' under the configured path plus AutoClockSync\, in the system default encoding. Errors are shown
' in a message box and reported as False.
Imports System.IO
Imports DorveTec.Common

Public Class OutputLog

    '機器から日時補正を行ったみたいな形でファイルに書き出し

    Private Shared SetID As String = "AutoClockSync\"

#Region "Log出力"

    ''' <summary>
    ''' True means either a line was written or nothing changed. Empty previous values leave the
    ''' "before" part out of the line. A new date shorter than six characters makes Substring throw,
    ''' which is caught and returns False.
    ''' </summary>
    Public Shared Function OutPutAutoSyncLog(ByVal prmYYMMdd As String, ByVal prmHHmm As String, ByVal prmSerial As String, ByVal prmPatient As String, ByVal prmBefyyMMdd As String, ByVal prmBefHHmm As String) As Boolean


        Try

            Dim YYYYMM As String = Now.ToString("yyyyMM")

            Dim NowNengetu As String = GetFormatNengetu(prmYYMMdd)

            Dim NowTime As String = GetFormatTime(prmHHmm)

            Dim BeforeNengetu As String = ""
            If prmBefyyMMdd <> "" Then
                BeforeNengetu = GetFormatNengetu(prmBefyyMMdd)
            End If

            Dim BeforeTime As String = ""
            If prmBefHHmm <> "" Then
                BeforeTime = GetFormatTime(prmBefHHmm)
            End If

            Dim OutPutFlg As Boolean = False

            ' The previous and new values are compared as joined strings, so an empty "before"
            ' pair always differs from the new setting and is logged.
            If BeforeNengetu & BeforeTime <> NowNengetu & NowTime Then
                OutPutFlg = True
            End If

            If OutPutFlg = False Then
                Return True
            End If


            Dim Path As String = GetLogOutputPath()
            Path &= SetID
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
            End If

            Dim nowStr As String = ""
            Dim FileName As String = ""

            nowStr &= "[" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "]"
            nowStr &= " メータ日時変更："
            If BeforeNengetu <> "" Then
                nowStr &= BeforeNengetu
                nowStr &= " " & BeforeTime
                nowStr &= " 【変更前】"
                nowStr &= "  ⇒ "
            End If

            nowStr &= NowNengetu
            nowStr &= " " & NowTime
            nowStr &= " 【変更後】"
            nowStr &= " S/N=" & prmSerial & ","
            nowStr &= " ID=" & prmPatient

            FileName = YYYYMM & ".log"

            ' The True argument opens in append mode, so each call adds one line to the current
            ' month's file.
            Using writer As New StreamWriter(Path & "\" & FileName, True, System.Text.Encoding.Default)
                writer.WriteLine(nowStr)
            End Using

            Return True

        Catch ex As Exception
            MessageBox.Show("OutPutLog　Error：" & ex.Message)
            Return False
        End Try

    End Function

    Private Shared Function GetLogOutputPath() As String

        ' The configured path must end in a backslash, because SetID is appended to it directly.
        Dim Path As String = GetValueBySettingConfig("meter", "HidFilePath")

        ' A trailing Meas\ is removed so the logs sit beside that folder instead of inside it. A
        ' path shorter than five characters throws here.
        If Path.Substring(Path.Length - 5, 5) = "Meas\" Then
            Path = Path.Substring(0, Path.LastIndexOf("Meas\"))
        End If

        Return Path

    End Function

#Region "提携関数"

    ''' <summary>
    ''' Keeps the last six characters and inserts slashes, e.g. "12345678" becomes "345678" and then
    ''' "34/56/78". Input shorter than six characters throws.
    ''' </summary>
    Private Shared Function GetFormatNengetu(ByVal value As String) As String
        If value.Length > 6 Then
            value = value.Substring(value.Length - 6)
        End If
        Return value.ToString().Substring(0, 2) & "/" & value.ToString().Substring(2, 2) & "/" & value.ToString().Substring(4, 2)
    End Function
#End Region

#End Region

End Class
