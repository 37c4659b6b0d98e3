''' <summary>
''' Writes a list of text lines into a new numbered .DAT file inside a folder read from the "poct"
''' settings; one switch picks between the normal folder and the QC folder. MakeDatFile asks
''' GetFilePutDirectory for the folder, which creates it if absent. GetDatFileName then scans that
''' folder for names that IsReciveFile accepts and picks the next number. Errors are shown in a
''' message box and reported as False, not thrown.
''' </summary>
Public Class FileCreater
    Implements IDisposable

#Region "定数/構造体"

    ''' <summary>
    ''' 送信用DATファイル拡張子
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DAT_FILE_EXTENSION As String = ".DAT"

    ''' <summary>
    ''' ファイル名 文字列長
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FILE_NAME_LENGTH As Integer = 6


#End Region

    Private disposedValue As Boolean

#Region "デストラクタ/IDisposable"
    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If (Not Me.disposedValue) Then
            If (disposing) Then
            End If
        End If
        ' Dispose only records that disposal happened; the class holds no resource to release.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "ファイル作成処理"
    ''' <summary>
    ''' 送信用DATファイル作成
    ''' </summary>
    ''' <param name="prmDataList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeDatFile(ByVal prmDataList As List(Of String), Optional blCont As Boolean = False) As Boolean
        Dim retVal As Boolean = False
        Try
            ' The file name is appended straight to this path, so the file lands inside the folder
            ' only when the configured path ends with a separator.
            Dim filePath As String = GetFilePutDirectory(blCont)
            Dim FileName As String = GetDatFileName(filePath)

            ' Append is False, and the name is always one above the highest existing number, so
            ' each call creates a fresh file.
            Using sw As New System.IO.StreamWriter(filePath & FileName, False, Common.Csv.GetEncoding())
                For i As Integer = 0 To prmDataList.Count - 1
                    ' Every entry, the last one included, ends with CR LF.
                    sw.Write(prmDataList(i) & vbCrLf)
                Next i
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            MessageBox.Show("Data file creation error:" & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' [CR][LF] > vbCrLf等へのコードの変換
    ''' </summary>
    ''' <param name="prmStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertLineFeed(ByVal prmStr As String)
        Dim rtnString As String = prmStr
        ' Order matters: "[CR][ETB]" goes before "[CR]" is replaced, and "[CR][LF]" becomes one
        ' vbCrLf before "[CR]" and "[LF]" are handled one by one. So "A[CR][LF]B" gives A, CR LF,
        ' B, not two line breaks.
        rtnString = rtnString.Replace("[CR][ETB]", "")
        rtnString = rtnString.Replace("[CR][LF]", vbCrLf)
        rtnString = rtnString.Replace("[CR]", vbCrLf)
        rtnString = rtnString.Replace("[LF]", vbCrLf)
        rtnString = rtnString.Replace("[ETB]", "")
        Return rtnString
    End Function

    ''' <summary>
    ''' 送信DATファイル名の取得(ファイル名=+1)
    ''' </summary>
    ''' <param name="prmFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDatFileName(ByVal prmFilePath As String)
        Dim strFileOutPath As String = ""

        Dim dirinfo As New System.IO.DirectoryInfo(prmFilePath)
        Dim keyList As New List(Of Integer)
        For Each f As System.IO.FileInfo In dirinfo.GetFiles
            If IsReciveFile(f.Name) Then
                Dim key As Integer = Integer.Parse(System.IO.Path.GetFileNameWithoutExtension(f.Name))
                keyList.Add(Integer.Parse(System.IO.Path.GetFileNameWithoutExtension(f.Name)))
            End If
        Next

        ' With no matching files the name is 000001.DAT. With 000003.DAT and 000007.DAT present,
        ' the maximum 7 plus 1 gives 000008.DAT; gaps are not reused.
        Dim nNewFileNo As Integer = 1
        If keyList.Count <> 0 Then
            keyList.Sort()
            nNewFileNo = keyList(keyList.Count - 1) + 1
        End If

        strFileOutPath = nNewFileNo.ToString.PadLeft(FILE_NAME_LENGTH, "0"c) & DAT_FILE_EXTENSION
        Return strFileOutPath
    End Function

    ''' <summary>
    ''' DATファイルであるかを判定する
    ''' </summary>
    ''' <param name="prmFileName">相対パスファイル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsReciveFile(ByVal prmFileName As String) As Boolean
        ' The extension check is case-insensitive, so "000012.dat" passes. "12.DAT" fails the
        ' six-character length test, and "ABC123.DAT" fails the numeric test.
        If Not System.IO.Path.GetExtension(prmFileName).ToUpper() = DAT_FILE_EXTENSION Then Return False
        If System.IO.Path.GetFileNameWithoutExtension(prmFileName).Length <> FILE_NAME_LENGTH Then Return False
        If Not IsNumeric(System.IO.Path.GetFileNameWithoutExtension(prmFileName)) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 送信フォルダ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFilePutDirectory(Optional blCont As Boolean = False)
        Dim blDirPath As String
        ' When blCont is True the "BGHidQCPath" setting is used instead of "BGHidPath".
        If Not blCont Then
            blDirPath = Common.XML.GetValueBySettingConfig("poct", "BGHidPath")
        Else
            blDirPath = Common.XML.GetValueBySettingConfig("poct", "BGHidQCPath")
        End If

        If Not System.IO.Directory.Exists(blDirPath) Then
            System.IO.Directory.CreateDirectory(blDirPath)
        End If
        Return blDirPath
    End Function
#End Region

End Class
