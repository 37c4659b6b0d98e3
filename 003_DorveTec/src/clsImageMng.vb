' Turns two image files into transfer frames. A background picture is scaled to 176x198 and
' encoded as 16-bit RGB565 pixels, and a name picture is scaled to 176x64 and encoded as packed
' 4-bit palette indices followed by an RGB565 palette. Assigning BkImagePath or NameImagePath does
' all the work at once: it fills the matching clsImageData with a header block carrying a file
' name and size, the image bytes cut into 1024-byte data blocks, and an end block. Every frame has
' the same layout: a start byte, a block number, that number's one's complement, the payload, and
' two CRC bytes from the shared mCRC2. Block numbers come from mBlockNo, which each load resets,
' so the header is block 0 and later blocks count up in call order.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Text
Imports Norrera.SVHIDCS

Public Class clsImageMng

    ''' <summary>
    ''' 画像データ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IMG_TYPE
        IMG_TYPE_16BIT = 0
        IMG_TYPE_4BIT = 1
    End Enum

#Region "クラス"
    ''' <summary>
    ''' One image's frames in send order: HeaderBlock, each entry of DataBlock, then EndBlock, each
    ''' 1029 bytes while mBinaryDataSize is 1024; the blocks stay Nothing when the file did not
    ''' exist at load time.
    ''' </summary>
    Public Class clsImageData
        ''' <summary>
        ''' 画像ファイルパス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ImagePath As String
        ''' <summary>
        ''' ヘッダブロック
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HeaderBlock As Byte()
        ''' <summary>
        ''' データブロック
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataBlock As List(Of Byte())
        ''' <summary>
        ''' 画像終了ブロック
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EndBlock As Byte()

    End Class
#End Region

#Region "変数"
    ''' <summary>
    ''' Configured once in New and used by every block builder, so all CRC bytes come from the same
    ''' settings.
    ''' </summary>
    Private mCRC2 As Norrera.SVHIDCS.SVHIDCRC2
    ''' <summary>
    ''' Last block number handed out; -1 makes the next GetNextBlockNo call return 0.
    ''' </summary>
    Private mBlockNo As Integer = -1
#End Region

    Public Sub New()
        mCRC2 = New Norrera.SVHIDCS.SVHIDCRC2()
        ' Must run before any path property is set, because setting a path builds frames that need
        ' CRC values immediately.
        mCRC2.Crc16Ccitt(InitialCrcValue.Zeros)
    End Sub

#Region "画像"

#Region "背景画像"
    Public Property BkImagePath As String '画像ファイルパス
    Get
        Return _BkImagePath
    End Get
    Set(ByVal value As String)
        _BkImagePath = value
        ' Setting the path rebuilds BkImageData at once, replacing the previous frames; assigning
        ' the same path again reloads the file.
        LoadBkImageData(_BkImagePath)
    End Set
    End Property
    Private _BkImagePath As String

    Public Property BkImageData As clsImageData '画像ファイルデータ
    Get
        Return _BkImageData
    End Get
    Set(ByVal value As clsImageData)
        _BkImageData = value
    End Set
    End Property
    Private _BkImageData As clsImageData

    Private Sub LoadBkImageData(ByVal prmImagePath As String)

        _BkImageData = New clsImageData
        _BkImageData.ImagePath = prmImagePath

        If (System.IO.File.Exists(prmImagePath) = True) Then
            ' Resetting the counter makes this image's header block 0, and the header, data and
            ' end blocks must be built in this order because each takes the next number; the
            ' 69696-byte background gives header 0, data blocks 1 to 69 and end block 70.
            mBlockNo = -1
            _BkImageData.HeaderBlock = GetHeaderBlock(IMG_TYPE.IMG_TYPE_16BIT)
            _BkImageData.DataBlock = GetBlockDataByBkImage()
            _BkImageData.EndBlock = GetEndBlock()
        End If

    End Sub

#End Region

#Region "名前画像"
    Public Property NameImagePath As String '画像ファイルパス
    Get
        Return _NameImagePath
    End Get
        Set(ByVal value As String)
            _NameImagePath = value
            LoadNameImageData(_NameImagePath)
        End Set
    End Property
    Private _NameImagePath As String

    Public Property NameImageData As clsImageData '画像ファイルデータ
        Get
            Return _NameImageData
        End Get
        Set(ByVal value As clsImageData)
            _NameImageData = value
        End Set
    End Property
    Private _NameImageData As clsImageData

    Private Sub LoadNameImageData(ByVal prmImagePath As String)

        _NameImageData = New clsImageData
        _NameImageData.ImagePath = prmImagePath

        If (System.IO.File.Exists(prmImagePath) = True) Then
            ' Same numbering as the background: 5664 bytes of name data give header 0, data blocks
            ' 1 to 6 and end block 7.
            mBlockNo = -1
            _NameImageData.HeaderBlock = GetHeaderBlock(IMG_TYPE.IMG_TYPE_4BIT)
            _NameImageData.DataBlock = GetBlockDataByNameImage()
            _NameImageData.EndBlock = GetEndBlock()
        End If

        ' mBmp4Bit is needed only for its size while GetImageData4Bit runs, so it is released once
        ' the frames exist.
        If (Not IsNothing(mBmp4Bit) = True) Then
            mBmp4Bit.Dispose()
            mBmp4Bit = Nothing
        End If

    End Sub

#End Region

    Private Function GetImageData16Bit() As Byte()

        'ビットマップイメージを作成

        Call Set16BitImage(_BkImagePath)

        ' Set16BitImage runs before this Try, so its file errors propagate to the caller instead
        ' of reaching the message box.
        Try

            If (Not IsNothing(mBmp16Bit) = True) Then

                Dim bTmp As Byte()
                ReDim bTmp(176 * 198 * 2 - 1)

                Dim nRed As Integer
                Dim nGreen As Integer
                Dim nBlue As Integer
                Dim nColor16Bit As Integer
                Dim nRed5Bit As Integer
                Dim nGreen6Bit As Integer
                Dim nBlue5Bit As Integer
                Dim sColor16Bit1 As String
                Dim sColor16Bit2 As String

                ' Each 24-bit pixel is reduced to RGB565 by keeping the top 5, 6 and 5 bits of
                ' red, green and blue, and stored high byte first at offset (h * 176 + w) * 2, row
                ' by row. Example: pure red (255, 0, 0) gives 31 << 11 = &HF800, written as &HF8
                ' then &H00. The buffer holds 176 * 198 * 2 = 69696 bytes.
                For h As Integer = 0 To 197
                    For w As Integer = 0 To 175
                        nRed = CInt(mBmp16Bit.GetPixel(w, h).R)
                        nGreen = CInt(mBmp16Bit.GetPixel(w, h).G)
                        nBlue = CInt(mBmp16Bit.GetPixel(w, h).B)

                        nRed5Bit = nRed >> 3
                        nGreen6Bit = nGreen >> 2
                        nBlue5Bit = nBlue >> 3

                        nColor16Bit = (nRed5Bit << 11) Or (nGreen6Bit << 5) Or nBlue5Bit

                        ' The 16-bit value is split through its zero-padded 16-character binary
                        ' text: the first 8 characters form the high byte, the last 8 the low
                        ' byte.
                        sColor16Bit1 = Convert.ToString(nColor16Bit, 2).PadLeft(16, "0"c).Substring(0, 8)
                        sColor16Bit2 = Convert.ToString(nColor16Bit, 2).PadLeft(16, "0"c).Substring(8, 8)

                        bTmp(w * 2 + h * 176 * 2) = CByte(Convert.ToInt32(sColor16Bit1, 2))
                        bTmp(w * 2 + 1 + h * 176 * 2) = CByte(Convert.ToInt32(sColor16Bit2, 2))
                    Next
                Next

                Return bTmp

            Else
                Return Nothing

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing

        End Try

    End Function

    Private Function GetImageData4Bit() As Byte()

        'ビットマップイメージを作成

        Call Set4BitImage(_NameImagePath)

        ' Set4BitImage also runs outside this Try; failures inside it are swallowed and reported
        ' as Nothing.
        Try

            If (System.IO.File.Exists(_NameImagePath)) Then

                Dim bTmp As Byte()
                ' Length is the packed pixels plus two bytes per palette entry: 176 * 64 / 2 =
                ' 5632, plus 32 for 16 entries, gives 5664, the size written into the name image's
                ' header.
                ReDim bTmp((mImgPalette4Bit.Entries.Length * 2) + ((mBmp4Bit.Width * mBmp4Bit.Height) / 2) - 1)

                ' mImgBitData is read as one index per entry. Each pair becomes one byte built
                ' from their hexadecimal text, with the later entry in the high nibble and the
                ' earlier one in the low nibble, e.g. entries 3 and 10 give &HA3 at position w /
                ' 2.
                For w As Integer = 0 To mImgBitData.Length - 1 Step 2
                    bTmp(w / 2) = CByte("&H" + Convert.ToString(mImgBitData(w + 1), 16) + Convert.ToString(mImgBitData(w), 16))
                Next

                Dim nRed2 As Integer
                Dim nGreen2 As Integer
                Dim nBlue2 As Integer
                Dim nColor16Bit2 As Integer
                Dim nRed5Bit2 As Integer
                Dim nGreen6Bit2 As Integer
                Dim nBlue5Bit2 As Integer
                Dim sColor16Bit3 As String
                Dim sColor16Bit4 As String

                ' Palette colours follow the pixel bytes, reduced to RGB565 as for the background
                ' but stored low byte first, so red (&HF800) is written as &H00 then &HF8.
                For c As Integer = 0 To mImgPalette4Bit.Entries.Length - 1

                    nRed2 = CInt(mImgPalette4Bit.Entries(c).R)
                    nGreen2 = CInt(mImgPalette4Bit.Entries(c).G)
                    nBlue2 = mImgPalette4Bit.Entries(c).B

                    nRed5Bit2 = nRed2 >> 3
                    nGreen6Bit2 = nGreen2 >> 2
                    nBlue5Bit2 = nBlue2 >> 3

                    nColor16Bit2 = (nRed5Bit2 << 11) Or (nGreen6Bit2 << 5) Or nBlue5Bit2

                    sColor16Bit3 = Convert.ToString(nColor16Bit2, 2).PadLeft(16, "0"c).Substring(8, 8)
                    sColor16Bit4 = Convert.ToString(nColor16Bit2, 2).PadLeft(16, "0"c).Substring(0, 8)

                    bTmp(((mBmp4Bit.Width * mBmp4Bit.Height) / 2) + c * 2) = CByte(Convert.ToInt32(sColor16Bit3, 2))
                    bTmp(((mBmp4Bit.Width * mBmp4Bit.Height) / 2) + (c * 2 + 1)) = CByte(Convert.ToInt32(sColor16Bit4, 2))

                Next

                Return bTmp

            Else
                Return Nothing

            End If

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Results of the last Set4BitImage: the path of the generated GIF, the palette and index data
    ''' read by GetImageData4Bit, and the value of GetLowQuality.
    ''' </summary>
    Private mImgPath4Bit As String = ""
    Private mImgPalette4Bit As System.Drawing.Imaging.ColorPalette
    Private mImgBitData As Byte()
    Private mImgLowQuality As Boolean

    ' ビットマップイメージの作成

#Region "画像"

    ''' <summary>
    ''' Scaled working bitmaps, replaced on each Set call and read by the GetImageData methods.
    ''' </summary>
    Private mBmp16Bit As Bitmap = Nothing
    Private mBmp4Bit As Bitmap = Nothing

    ''' <summary>
    ''' 16BPPビットマップイメージを作成する
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <remarks></remarks>
    Private Sub Set16BitImage(ByVal strPath As String)

        '既存のビットマップイメージの削除
        If (Not IsNothing(mBmp16Bit) = True) Then
            mBmp16Bit.Dispose()
            mBmp16Bit = Nothing
        End If

        '新規ビットマップイメージを作成
        If (System.IO.File.Exists(strPath) = True) Then

            ' The source is redrawn with bicubic interpolation onto a fresh 176x198 24-bit canvas,
            ' so any source size is stretched to exactly this size without keeping its aspect
            ' ratio; when the file is missing, mBmp16Bit stays Nothing.
            mBmp16Bit = New Bitmap(176, IMG_HEIGHT_16Bit, PixelFormat.Format24bppRgb)

            Dim strExt As String = LCase(strPath.Substring(strPath.LastIndexOf(".") + 1))
            Dim stream As FileStream = File.OpenRead(strPath)
            Try
                Dim bmpImage As Bitmap = DirectCast(Bitmap.FromStream(stream), Bitmap)

                Dim g As Graphics = Graphics.FromImage(mBmp16Bit)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(bmpImage, 0, 0, 176, IMG_HEIGHT_16Bit)
                bmpImage.Dispose()
                g.Dispose()
            Finally
                ' The stream is closed even when decoding fails; the exception still propagates.
                stream.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' 4BPPビットマップイメージを作成する
    ''' </summary>
    ''' <param name="strSourcePath"></param>
    ''' <remarks></remarks>
    Private Sub Set4BitImage(ByVal strSourcePath As String)

        Dim ChgdImgPath As String = ""
        Dim strExt As String = ""

        '既存のビットマップイメージの削除
        If (Not IsNothing(mBmp4Bit) = True) Then
            mBmp4Bit.Dispose()
            mBmp4Bit = Nothing
        End If

        '新規ビットマップイメージを作成
        If (File.Exists(strSourcePath) = True) Then

            'ファイル名作成(過去にデータが上書きされてしまったため,同一ファイル名があった場合の対策)
            Dim dtNow As String = DateTime.Now.ToString("yyyyMMddHHmmss")

            Dim mi4bitGifImg As MyBitmap

            mi4bitGifImg = New MyBitmap

            ' MyBitmap writes the 4-bit indexed GIF beside the source under the timestamp name,
            ' and the palette and index data are taken from that object, not from the scaled
            ' bitmap made below.
            ChgdImgPath = System.IO.Path.GetDirectoryName(strSourcePath) & "\" & dtNow & ".gif"
            mi4bitGifImg.Create4bppIndexedGifBy24RGB(strSourcePath, ChgdImgPath)
            mImgPath4Bit = ChgdImgPath
            mImgPalette4Bit = mi4bitGifImg.GetPalette()
            mImgBitData = mi4bitGifImg.GetBitData()
            mImgLowQuality = mi4bitGifImg.GetLowQuality()

            mi4bitGifImg = Nothing

            ' This 176x64 copy of the source supplies only Width and Height to GetImageData4Bit.
            mBmp4Bit = New Bitmap(176, 64, PixelFormat.Format24bppRgb)

            strExt = LCase(strSourcePath.Substring(strSourcePath.LastIndexOf(".") + 1))
            Dim stream As FileStream = File.OpenRead(strSourcePath)
            Try
                Dim bmpImage As Bitmap = DirectCast(Bitmap.FromStream(stream), Bitmap)

                Dim g As Graphics = Graphics.FromImage(mBmp4Bit)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(bmpImage, 0, 0, 176, 64)
                bmpImage.Dispose()
                g.Dispose()
            Finally
                stream.Close()
            End Try

        End If

    End Sub


#End Region

#Region "ブロックデータ"

    Private Const BLOCK_DATA_SIZE_128 As Integer = 128
    Private Const BLOCK_DATA_SIZE_1024 As Integer = 1024

    Private Const IMG_WIDTH_16Bit As Integer = 176
    Private Const IMG_HEIGHT_16Bit As Integer = 198
    Private Const IMG_WIDTH_4Bit As Integer = 176
    Private Const IMG_HEIGHT_4Bit As Integer = 64
    ''' <summary>
    ''' Payload size; while it holds 1024 the frames start with CTL_STX and are 1029 bytes long, and
    ''' any other value switches the start byte to CTL_SOH.
    ''' </summary>
    Private mBinaryDataSize As Integer = BLOCK_DATA_SIZE_1024

    Private Const BINARY_DATA_SIZE As Integer = 1024
    Private Const CTL_STX As Integer = 2
    Private Const CTL_SOH As Integer = 1
    Private Const CTL_EOF As Integer = 26

    ''' <summary>
    ''' IntelHEXフォーマットリポートのサイズ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const REPORT_SIZE As Integer = 64


    ''' <summary>
    ''' 画像のヘッダブロックデータを返す
    ''' </summary>
    ''' <param name="prmImgType">画像タイプ</param>
    ''' <returns>Byte配列型データ</returns>
    ''' <remarks></remarks>
    Private Function GetHeaderBlock(ByVal prmImgType As IMG_TYPE) As Byte()
        Try

            Dim bStx_Soh As Integer
            If mBinaryDataSize = BLOCK_DATA_SIZE_1024 Then
                bStx_Soh = CTL_STX                          'Stx使用
            Else
                bStx_Soh = CTL_SOH                          'Soh使用
            End If

            Dim bRetData As Byte()
            Dim bBinaryData0 As Byte()
            Dim bCRC As Byte()

            ' The frame holds the start byte, the block number and its one's complement (block 1
            ' gives 254), then the payload at offset 3; the array is grown later by two bytes for
            ' the CRC.
            ReDim bRetData(0 To mBinaryDataSize + 2)        'CRC 2byte分
            bRetData(0) = CByte(bStx_Soh) '指示書から
            bRetData(1) = CByte(GetNextBlockNo())
            bRetData(2) = Not bRetData(1)

            bBinaryData0 = GetBinaryData0(prmImgType)       'データ作成

            If Not IsNothing(bBinaryData0) Then
                For i As Integer = 0 To bBinaryData0.Length - 1
                    bRetData(i + 3) = bBinaryData0(i)
                Next
            Else
                Return Nothing
            End If

            ReDim bCRC(1)
            bCRC = mCRC2.ComputeChecksumBytes(bBinaryData0)
            ReDim Preserve bRetData(0 To mBinaryDataSize + 4)
            ' The CRC covers only the payload, not the three leading bytes, and the second byte
            ' returned by ComputeChecksumBytes is stored first.
            bRetData(mBinaryDataSize + 3) = bCRC(1)
            bRetData(mBinaryDataSize + 4) = bCRC(0)

            Return bRetData

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 背景画像のブロックデータを返す
    ''' </summary>
    ''' <returns>Byte配列型データリスト</returns>
    ''' <remarks></remarks>
    Private Function GetBlockDataByBkImage() As List(Of Byte())
        Dim bRetDataList As List(Of Byte()) = New List(Of Byte())
        Dim bRetData As Byte()
        Dim nBlockDataSize As Integer
        ReDim bRetData(1023)                    'データブロック
        Dim bImgData As Byte()
        bImgData = GetImageData16Bit()
        Dim nBlockCount As Integer                              'ブロック数
        ' Ceiling division: 69696 bytes give 68 + 1 = 69 blocks, and an exact multiple of 1024
        ' drops the extra one.
        nBlockCount = (bImgData.Length \ BLOCK_DATA_SIZE_1024) + 1
        If bImgData.Length Mod BLOCK_DATA_SIZE_1024 = 0 Then        '分割サイズにキレイにおさまったらnBlckCount-1
            nBlockCount -= 1
        End If

        For blck As Integer = 0 To nBlockCount - 1
            Dim bTmpData As Byte() = Nothing
            nBlockDataSize = BLOCK_DATA_SIZE_1024

            'データを分割する。ブロック数分ループ　※最後のブロック処理は除く
            If blck = nBlockCount - 1 Then
                If bImgData.Length Mod BLOCK_DATA_SIZE_1024 <> 0 Then  '最後のブロック分割数が異なる場合
                    nBlockDataSize = bImgData.Length Mod BLOCK_DATA_SIZE_1024
                End If
            End If

            If bRetData.Length <> nBlockDataSize Then
                ReDim bRetData(0 To nBlockDataSize - 1)
            End If

            For dCnt As Integer = 0 To bRetData.Length - 1
                bRetData(dCnt) = bImgData(blck * BLOCK_DATA_SIZE_1024 + dCnt)     '分割数ループ　一ブロック分のデータ内容設定
            Next

            'バイナリーデータ作成　SR-No.03-003
            bTmpData = GetBinaryDataBlock1(bRetData)
            bRetDataList.Add(bTmpData)      'ブロックデータ作成

        Next

        Return bRetDataList

    End Function

    ''' <summary>
    ''' 名前画像のブロックデータを返す
    ''' </summary>
    ''' <returns>Byte配列型データリスト</returns>
    ''' <remarks></remarks>
    Private Function GetBlockDataByNameImage() As List(Of Byte())
        Dim bRetDataList As List(Of Byte()) = New List(Of Byte())
        Dim bRetData As Byte()
        Dim nBlockDataSize As Integer
        ReDim bRetData(1023)                    'データブロック
        Dim bImgData As Byte()

        bImgData = GetImageData4Bit()

        Dim nBlockCount As Integer                              'ブロック数
        ' Same splitting as the background: 5664 bytes give five full blocks and a last one of 544
        ' bytes.
        nBlockCount = (bImgData.Length \ BLOCK_DATA_SIZE_1024) + 1
        If bImgData.Length Mod BLOCK_DATA_SIZE_1024 = 0 Then        '分割サイズにキレイにおさまったらnBlckCount-1
            nBlockCount -= 1
        End If

        For blck As Integer = 0 To nBlockCount - 1
            Dim bTmpData As Byte() = Nothing
            nBlockDataSize = BLOCK_DATA_SIZE_1024

            'データを分割する。ブロック数分ループ　※最後のブロック処理は除く
            If blck = nBlockCount - 1 Then
                If bImgData.Length Mod BLOCK_DATA_SIZE_1024 <> 0 Then  '最後のブロック分割数が異なる場合
                    nBlockDataSize = bImgData.Length Mod BLOCK_DATA_SIZE_1024
                End If
            End If

            If bRetData.Length <> nBlockDataSize Then
                ReDim bRetData(0 To nBlockDataSize - 1)
            End If

            For dCnt As Integer = 0 To bRetData.Length - 1
                bRetData(dCnt) = bImgData(blck * BLOCK_DATA_SIZE_1024 + dCnt)     '分割数ループ　一ブロック分のデータ内容設定
            Next

            'バイナリーデータ作成　SR-No.03-003
            bTmpData = GetBinaryDataBlock1(bRetData)
            bRetDataList.Add(bTmpData)      'ブロックデータ作成

        Next

        Return bRetDataList

    End Function

    ''' <summary>
    ''' 終了ブロックデータ
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetEndBlock() As Byte()
        Try
            Dim bRetData As Byte()
            Dim bBinary As Byte()

            Dim bStx_Soh As Integer
            If mBinaryDataSize = BLOCK_DATA_SIZE_1024 Then
                bStx_Soh = CTL_STX                          'Stx使用
            Else
                bStx_Soh = CTL_SOH                          'Soh使用
            End If

            ReDim bRetData(0 To mBinaryDataSize + 2)
            ReDim bBinary(0 To mBinaryDataSize - 1)

            bRetData(0) = CByte(bStx_Soh)
            bRetData(1) = CByte(GetNextBlockNo())      '指示書より
            bRetData(2) = Not bRetData(1)

            ' The end block's payload is all zeros, with its CRC taken over those zeros; its
            ' number continues after the last data block.
            For i As Integer = 0 To mBinaryDataSize - 1
                bBinary(i) = 0
                bRetData(i + 3) = 0
            Next

            Dim bCRC As Byte() '16ビットCRC 2 Byte
            ReDim bCRC(1)
            bCRC = mCRC2.ComputeChecksumBytes(bBinary)

            ReDim Preserve bRetData(0 To mBinaryDataSize + 4)
            bRetData(mBinaryDataSize + 3) = bCRC(1)
            bRetData(mBinaryDataSize + 4) = bCRC(0)

            Return bRetData

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 画像の０番目のバイナリーデータ構成を返す　1024byte
    ''' </summary>
    ''' <param name="prmImgType">画像タイプ</param>
    ''' <returns>Byte配列型データ</returns>
    ''' <remarks></remarks>
    Private Function GetBinaryData0(ByVal prmImgType As IMG_TYPE) As Byte()

        Try

            ' Payload: the file name, a 0 byte, the size as decimal text, then space, 0, space, 0,
            ' space, 0, and zeros up to 1024 bytes. For the background, "customim.bin" fills
            ' offsets 0 to 11, the 0 sits at 12, "69696" at 13 to 17, and the space and 0 pairs at
            ' 18 to 23.
            Dim nDataSize As Integer = 1024
            Dim sImgName As String = ""                  'データファイル名称
            Dim sImgSize As String = ""                  'データファイルサイズ
            If prmImgType = IMG_TYPE.IMG_TYPE_16BIT Then
                sImgName = "customim.bin"
                sImgSize = CStr(IMG_WIDTH_16Bit * IMG_HEIGHT_16Bit * 2)
            Else
                sImgName = "username.bin"
                ' (176 * 64 / 2) + 16 * 2 = 5664: packed 4-bit pixels plus a 16-entry palette at
                ' two bytes per colour.
                sImgSize = CStr((IMG_WIDTH_4Bit * IMG_HEIGHT_4Bit / 2) + 16 * 2)
            End If

            Dim bImgData(nDataSize - 1) As Byte

            For i As Integer = 0 To sImgName.Length - 1
                bImgData(i) = Encoding.UTF8.GetBytes(sImgName)(i)
            Next

            bImgData(sImgName.Length) = 0 '0固定

            For i As Integer = 0 To sImgSize.Length - 1
                bImgData(i + sImgName.Length + 1) = Encoding.UTF8.GetBytes(sImgSize)(i)
            Next

            bImgData(sImgName.Length + 1 + sImgSize.Length) = 32 '空白
            bImgData(sImgName.Length + 1 + sImgSize.Length + 1) = 0 '0固定
            bImgData(sImgName.Length + 1 + sImgSize.Length + 2) = 32 '空白
            bImgData(sImgName.Length + 1 + sImgSize.Length + 3) = 0 '0固定
            bImgData(sImgName.Length + 1 + sImgSize.Length + 4) = 32 '空白
            bImgData(sImgName.Length + 1 + sImgSize.Length + 5) = 0 '0固定

            For i As Integer = sImgName.Length + 1 + sImgSize.Length + 6 To nDataSize - 1
                bImgData(i) = 0
            Next

            Return bImgData

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' 最初のデータ以外のブロック　1024byte
    ''' </summary>
    ''' <param name="bImgData">画像データ</param>
    ''' <returns>byte配列型データ</returns>
    ''' <remarks></remarks>
    Private Function GetBinaryDataBlock1(ByRef bImgData As Byte()) As Byte()

        Try

            Dim bStx_Soh As Integer
            If mBinaryDataSize = BLOCK_DATA_SIZE_1024 Then
                bStx_Soh = CTL_STX                          'Stx使用
            Else
                bStx_Soh = CTL_SOH                          'Soh使用
            End If

            Dim bRetData As Byte() 'ヘッダ2Byteを含むデータ
            Dim bData As Byte() 'データ
            Dim bCRC As Byte() '16ビットCRC 2 Byte

            ReDim bRetData(0 To mBinaryDataSize + 2)
            ReDim bData(0 To mBinaryDataSize - 1)
            bRetData(0) = CByte(bStx_Soh)
            bRetData(1) = CByte(GetNextBlockNo())
            bRetData(2) = Not bRetData(1)

            ' A Nothing chunk returns Nothing, but GetNextBlockNo has already run, so its number
            ' is still used up.
            If Not IsNothing(bImgData) Then
                For i As Integer = 0 To bImgData.Length - 1 'データ設定
                    bData(i) = bImgData(i)
                Next
            Else
                Return Nothing
            End If

            ' Unused payload bytes are filled with CTL_EOF (26) before the CRC is taken, so the
            ' padding is part of the checksum.
            For i As Integer = bImgData.Length To mBinaryDataSize - 1 'データの余白を補完
                bData(i) = CTL_EOF
            Next

            For i As Integer = 0 To bData.Length - 1 'データをレポートデータに設定
                bRetData(i + 3) = bData(i)
            Next

            ReDim bCRC(1)
            bCRC = mCRC2.ComputeChecksumBytes(bData)

            ReDim Preserve bRetData(0 To mBinaryDataSize + 4)
            bRetData(mBinaryDataSize + 3) = bCRC(1)
            bRetData(mBinaryDataSize + 4) = bCRC(0)

            Return bRetData

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

#End Region

#Region "ブロック番号"

    Private Function GetNextBlockNo() As Integer
        ' Numbers run 0 to 255 and then wrap to 0, so the one-byte field in each frame never
        ' overflows.
        If mBlockNo = 255 Then
            mBlockNo = 0
        Else
            mBlockNo += 1
        End If
        Return mBlockNo
    End Function

#End Region

End Class
