''' <summary>
''' Holds file and string helpers that copy VB6 behaviour. PF_CheckFolder returns 1 or 0 for whether
''' a folder exists, and PF_MoveFile moves a file only if Dir finds it; both use
''' Scripting.FileSystemObject. PS_Kill deletes a file only if Dir finds it. The LeftB, MidB and
''' RightB variants encode the string with Common.Csv.GetEncoding, slice the byte array by byte
''' positions, where iStart counts from 1, and decode the slice back to text. Their results
''' therefore depend on the configured encoding: under Shift-JIS, LeftBVB6("あa", 2) gives "あ".
''' PF_SingleQuotation doubles single quotes using binary comparison.
''' </summary>
Module Mdl_BasicFuntion

    'フォルダが存在するかチェック
    Public Function PF_CheckFolder(ByVal S_FolderName As String) As Long
        Dim O_File                              As Object

        O_File = CreateObject("Scripting.FileSystemObject")

        If O_File.FolderExists(S_FolderName) = True Then
            PF_CheckFolder = 1
        Else
            PF_CheckFolder = 0
        End If

        O_File = Nothing
    End Function

    Public Function LeftBVB6(ByVal stTarget As String, ByVal iByteSize As Integer) As String
        Return MidBVb6(stTarget, 1, iByteSize)
    End Function

    Public Function MidBVb6(ByVal stTarget As String _
                            ,ByVal iStart As Integer) As String

        Dim Enc As System.Text.Encoding
        Dim sjis() As Byte

        Enc = Common.Csv.GetEncoding
        sjis = Enc.GetBytes(stTarget)

        Return Enc.GetString(sjis, iStart - 1, sjis.Length - iStart + 1)
    End Function

    Public Function MidBVb6(ByVal stTarget As String _
                            ,ByVal iStart As Integer _
                            ,ByVal iByteSize As Integer) As String

        Dim Enc As System.Text.Encoding
        Dim sjis() As Byte

        Enc = Common.Csv.GetEncoding
        sjis = Enc.GetBytes(stTarget)

        Return Enc.GetString(sjis, iStart - 1, iByteSize)

    End Function

    Public Function RightBVb6(ByVal stTarget As String _
                              ,ByVal iByteSize As Integer) As String

        Dim Enc As System.Text.Encoding
        Dim sjis() As Byte

        Enc = Common.Csv.GetEncoding
        sjis = Enc.GetBytes(stTarget)

        Return Enc.GetString(sjis, sjis.Length - iByteSize, iByteSize)
    End Function

    '=========================================================================
    '   機能     : ファイルを削除する
    '   引数     : S_File As String : 削除するファイルのパス
    '   戻り値   : なし
    '   機能説明 :
    '   備考     : VB:Kill関数よりもエラーを出さない
    '=========================================================================
    Public Sub PS_Kill(ByVal S_File As String)
        If Dir(S_File) <> "" Then
            Kill(S_File)
        End If
    End Sub

    Public Function PF_SingleQuotation(ByVal S_Str As String) As String
        PF_SingleQuotation = Replace(S_Str, "'", "''", , , vbBinaryCompare)
    End Function

    'ファイル移動
    Public Sub PF_MoveFile(ByVal S_FileNameA As String, ByVal S_FileNameB As String)
        Dim O_File As Object

        O_File = CreateObject("Scripting.FileSystemObject")

        If Dir(S_FileNameA) <> "" Then
            O_File.MoveFile(S_FileNameA, S_FileNameB)
        End If

        O_File = Nothing
    End Sub

End Module
