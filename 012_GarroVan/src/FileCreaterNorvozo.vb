' Writes the same kind of line file as the base class, but into a per-port folder under the
' application's LogComm directory, with names built from a timestamp and ending in .txt. The port
' number selects the folder through the overloaded GetFilePutDirectory. This class's own
' GetDatFileName picks the name, so this MakeDatFile does not use the base class's numbering.
Imports System.Text
Imports System.IO
Public Class FileCreaterNorvozo
    Inherits FileCreaterBase

    ''' <summary>
    ''' 保存パス(未使用)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("GetFilePutDirectory() is not used.GetFilePutDirectory(pComPortNo As Integer) is used.", True)> _
    Protected Overrides Function GetFilePutDirectory() As String
        ' The MustOverride member has to be implemented, and the Obsolete attribute with True
        ' makes any call to it a compile error.
        Return ""
    End Function

    ''' <summary>
    ''' 保存パス
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overloads Function GetFilePutDirectory(ByVal pComPortNo As Integer) As String
        ' Port 3 gives startup folder\..\LogComm\COM(3)\MEAS\, and the trailing backslash lets
        ' MakeDatFile append the file name directly.
        Dim Path As String = Application.StartupPath & "\..\LogComm\COM(" & pComPortNo & ")\MEAS\"

        'フォルダが無かったら新規作成
        If (Directory.Exists(Path) = False) Then
            Directory.CreateDirectory(Path)
        End If

        Return Path

    End Function

    ''' <summary>
    ''' RFIDに送るDATファイルを作成
    ''' </summary>
    Public Overloads Function MakeDatFile(ByVal pComPortNo As Integer, _
                                          ByVal pHeadData As String, _
                                          ByVal prmDataList As List(Of String) _
                                          ) As Boolean
        Dim blnRet As Boolean = False

        Try
            Dim FilePath As String = Me.GetFilePutDirectory(pComPortNo)
            Dim FileName As String = Me.GetDatFileName(FilePath)

            Using wFile As New System.IO.StreamWriter(FilePath + FileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
                '1行目
                wFile.Write(pHeadData)

                '2～n行目
                For i As Integer = 0 To prmDataList.Count - 1
                    wFile.Write(vbCrLf & ConvertLineFeed(prmDataList(i)))
                Next
            End Using

            blnRet = True
        Catch ex As Exception
            MessageBox.Show("Data file creation error:" + ex.Message)
            ' Unlike the base version, this method also writes the error to the error log.
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            blnRet = False
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' ファイル名をGET
    ''' </summary>
    Private Function GetDatFileName(ByVal prmFilePath As String)
        ' A name already in the folder (an import in the same second) moves on to the next free second.
        Dim dtName As Date = Date.Now
        Do While File.Exists(prmFilePath & dtName.ToString("yyyyMMddHHmmss") & TXT_FILE_EXTENSION)
            dtName = dtName.AddSeconds(1)
        Loop

        ' The name is the local time in yyyyMMddHHmmss form followed by .txt.
        Return dtName.ToString("yyyyMMddHHmmss") & TXT_FILE_EXTENSION

    End Function

End Class
