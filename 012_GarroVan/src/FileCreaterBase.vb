' Writes a header and a list of text lines to a new numbered Shift_JIS file in a folder that the
' derived class chooses, turning bracketed control-code markers into real line breaks. MakeDatFile
' asks GetFilePutDirectory for the folder, takes the next free number after the six-digit .DAT
' files already there, then writes the header line followed by each converted data line. Write
' errors are shown in a message box and reported as False.
Imports System.Text
Imports System.IO
Public MustInherit Class FileCreaterBase

    Protected Const DAT_FILE_EXTENSION As String = ".DAT" 'DATファイルの拡張子
    Protected Const TXT_FILE_EXTENSION As String = ".txt"  'TXTファイルの拡張子
    ''' <summary>
    ''' This is also the exact length a name must have to count as a numbered file, and new names
    ''' are zero-padded to it.
    ''' </summary>
    Private Const FILE_NAME_LENGTH As Integer = 6 '名前の長さ

    ''' <summary>
    ''' 保存パス
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected MustOverride Function GetFilePutDirectory() As String

    ''' <summary>
    ''' RFIDに送るDATファイルを作成
    ''' </summary>
    Public Function MakeDatFile(ByVal pHeadData As String, _
                                ByVal prmDataList As List(Of String) _
                                ) As Boolean
        Dim blnRet As Boolean = False

        Try
            Dim FilePath As String = Me.GetFilePutDirectory()
            Dim FileName As String = Me.GetDatFileName(FilePath)

            ' Append is False, so an existing file with the same name is overwritten; each data
            ' line is preceded by CRLF, so the file has no trailing line break.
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
            blnRet = False
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' 改行コードの変換
    ''' </summary>
    ''' <param name="prmStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ConvertLineFeed(ByVal prmStr As String)
        Dim strConv As String = prmStr

        ' The order matters: "[CR][ETB]" is removed before the lone "[CR]" rule could turn it into
        ' a break, and "[CR][LF]" becomes one CRLF before the separate "[CR]" and "[LF]" rules
        ' could make it two, so "A[CR][LF]B" becomes A, CRLF, B.
        strConv = strConv.Replace("[CR][ETB]", "")
        strConv = strConv.Replace("[CR][LF]", ControlChars.CrLf)
        strConv = strConv.Replace("[CR]", ControlChars.CrLf)
        strConv = strConv.Replace("[LF]", ControlChars.CrLf)
        strConv = strConv.Replace("[ETB]", "")

        Return strConv
    End Function

    ''' <summary>
    ''' ファイル名をGET
    ''' </summary>
    Private Function GetDatFileName(ByVal prmFilePath As String)
        Dim FileName As String = ""
        Dim NewFileNum As Integer = 0
        Dim FileList As List(Of Integer)

        Dim dir As New DirectoryInfo(prmFilePath)
        FileList = New List(Of Integer)
        ' Only names that pass IsReciveFile count, so other files in the folder do not affect the
        ' numbering.
        For Each f As FileInfo In dir.GetFiles
            If IsReciveFile(f.Name) Then
                Int32.Parse(System.IO.Path.GetFileNameWithoutExtension(f.Name))
                FileList.Add(Int32.Parse(System.IO.Path.GetFileNameWithoutExtension(f.Name)))
            End If
        Next

        'ファイルがあったら採番し直し
        NewFileNum = 1
        ' The next number is the highest existing one plus one: with 000001.DAT and 000007.DAT
        ' present the new name is 000008.DAT, and a folder with no such files gives 000001.DAT.
        If FileList.Count <> 0 Then
            'リストをソート
            FileList.Sort()
            'リストの最後の数字の+1したものを採番
            NewFileNum = FileList(FileList.Count - 1) + 1
        End If

        '新しいファイル名
        FileName = NewFileNum.ToString.PadLeft(FILE_NAME_LENGTH, "0"c) & DAT_FILE_EXTENSION

        Return FileName

    End Function

    ''' <summary>
    ''' 対象のファイルかチェック
    ''' </summary>
    ''' <param name="prmFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsReciveFile(ByVal prmFileName As String) As Boolean
        ' ToUpper makes the extension check case-insensitive, so ".dat" also counts.
        If System.IO.Path.GetExtension(prmFileName).ToUpper <> DAT_FILE_EXTENSION Then
            Return False
        End If

        If System.IO.Path.GetFileNameWithoutExtension(prmFileName).Length <> FILE_NAME_LENGTH Then
            Return False
        End If

        If IsNumeric(System.IO.Path.GetFileNameWithoutExtension(prmFileName)) = False Then
            Return False
        End If

        Return True
    End Function

End Class
