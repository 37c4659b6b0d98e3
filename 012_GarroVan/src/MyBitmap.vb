' Reduces an image file to a small palette plus one palette-index byte per pixel, keeping both in
' fields. Create4bppIndexedGifBy24RGB loads the file and calls SaveGIFWithNewColorTable for 16
' colours. That method gets the lowest and highest ARGB pixels and a per-entry step from
' GetPaletteMinMaxColor, builds stepped palette entries, then maps each pixel to an entry by
' walking the palette in ARGB order. Results are read afterwards through GetPalette, GetBitData
' and GetLowQuality. A failure returns False and leaves the exception text in Message; a success
' replaces the stored palette and pixel data.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class MyBitmap
    Private mMessage As String
    ''' <summary>
    ''' Stays Nothing until a conversion succeeds, and is replaced by each later success.
    ''' </summary>
    Private mPalette As System.Drawing.Imaging.ColorPalette
    '24bpp BMPデータ
    Private mBitData() As Byte
    '低品質タイプ（１色に統一）かを記録
    Private mLowQuality As Boolean

    ''' <summary>処理結果のメッセージ</summary>
    Public Property Message As String
        Get
            Return mMessage
        End Get
        Set(ByVal value As String)
            mMessage = value
        End Set
    End Property

    Public Function GetPalette() As System.Drawing.Imaging.ColorPalette
        Return mPalette
    End Function

    ''' <summary>
    ''' Returns the stored array itself, not a copy. It holds one index byte per pixel with rows
    ''' |Stride| bytes apart, so the padding bytes at the end of each row stay 0.
    ''' </summary>
    Public Function GetBitData() As Byte()
        Return mBitData
    End Function

    ''' <summary>
    ''' Set by GetPaletteMinMaxColor during the most recent conversion that reached it.
    ''' </summary>
    Public Function GetLowQuality() As Boolean
        Return mLowQuality
    End Function

    ''' <summary>
    ''' 24bpp RGB GIFの作成
    ''' </summary>
    ''' <param name="strSource">元画像データ</param>
    ''' <param name="strSaveFileName">出力ファイル名。未指定(null or "")の場合はstrSourceにGIFをつけたものになる</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Create4bppIndexedGifBy24RGB(ByVal strSource As String, ByVal strSaveFileName As String) As Boolean
        Try

            ' The loaded bitmap is only read to draw a copy, so Using disposes it, releasing its
            ' file, once the conversion returns.
            Using bmp As New Bitmap(strSource)

                ' 16 colours makes GetColorPalette supply a 4bpp palette of 16 entries.
                ' Transparency is off, so every entry is opaque.
                Return SaveGIFWithNewColorTable(bmp, strSaveFileName, 16, False)
            End Using
        Catch ex As Exception
            mMessage = ex.Message
            Return False
        End Try
    End Function

#Region "GIF形式関連＜変換用＞"
    ''------------------------------------------------------
    ''カスタムカラーテーブルの取得
    ''------------------------------------------------------
    Private Function GetColorPalette(ByVal nColors As Integer) As System.Drawing.Imaging.ColorPalette

        ' The palette is taken from a throwaway 1×1 indexed bitmap whose format fixes the entry
        ' count: 2 colours gives 1bpp with 2 entries, 3–16 gives 4bpp with 16, and 17–256 gives
        ' 8bpp with 256. Reading Palette yields a copy, so the bitmap can be disposed right after.
        Dim bmpTemp As Bitmap

        Dim pix As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format1bppIndexed
        If nColors > 2 Then
            pix = System.Drawing.Imaging.PixelFormat.Format4bppIndexed
        End If
        If nColors > 16 Then
            pix = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
        End If
        bmpTemp = New Bitmap(1, 1, pix)

        GetColorPalette = bmpTemp.Palette
        bmpTemp.Dispose()

    End Function

    ''' <summary>画像をGIFで保存(新規のカラーパレットで)</summary>
    ''' <param name="image">保存する画像</param>
    ''' <param name="filename">保存する場所</param>
    ''' <param name="nColors">色数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveGIFWithNewColorTable(ByVal image As Image, ByVal filename As String, ByVal nColors As Integer, ByVal fTransparent As Boolean) As Boolean

        Dim bmpIdx As Bitmap = Nothing
        Dim bmp As Bitmap = Nothing
        Dim bmpLock As System.Drawing.Imaging.BitmapData = Nothing
        Try
            ' Clamping to 2–256 keeps the request within the formats that GetColorPalette can
            ' supply.
            If nColors > 256 Then
                nColors = 256
            End If
            If nColors < 2 Then
                nColors = 2
            End If

            Dim width As Integer = image.Width							'書き込む画像の幅
            Dim height As Integer = image.Height						'書き込む画像の高さ

            'インデックスカラー形式（8bppIndexed）Bitmapの作成
            bmpIdx = New Bitmap( _
                                        width, height, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

            'カスタムパレットの取得
            Dim paletteCopy As System.Drawing.Imaging.ColorPalette = Me.GetColorPalette(nColors)

            'パレットの色域を取得。パレットの色域はnPaletteKbn=0の通常配色の場合、
            'min_col_r(g/b)がRGBの中で一番暗い色、max_col_r(g/b)が一番明るい色になる。

            '通常時とnPaletteKbn=1の場合（黒地に白文字のEXIFパターン）の場合、
            'min_col_r(g/b)がRGBの中で一番色が濃い色、max_col_r(g/b)が一番色が薄い色になる。

            Dim max_col_rgb() As Integer = New Integer(2) {}
            Dim min_col_rgb() As Integer = New Integer(2) {}
            Dim avg_col_rgb() As Integer = New Integer(2) {}
            ' nPaletteKbn comes back 0 when the top-left pixel has the lowest ARGB value and 1
            ' otherwise. It decides both the stepping direction of the palette and the search
            ' direction when pixels are mapped.
            Dim nPaletteKbn As Integer
            '色域からスタックするパレットの値を作成
            Me.GetPaletteMinMaxColor(image, nColors, max_col_rgb, min_col_rgb, avg_col_rgb, nPaletteKbn)

            Dim i As Integer
            Dim nAlpha As Integer
            Dim ave_col_b As Double
            Dim ave_col_g As Double
            Dim r As Double

            ' Each entry starts from one array and adds the step once per index, and the last
            ' entry is set to the other array outright. For example, with max_col_rgb(0) = 40, a
            ' step of 10 and 16 colours, red runs 40, 50, … 180 and entry 15 takes min_col_rgb(0).
            ' Array slot 0 feeds red, 1 green and 2 blue. When fewer colours than entries are
            ' requested, the extra entries keep the values the palette came with.
            For i = 0 To nColors - 1
                nAlpha = 255
                If nPaletteKbn = 0 Then
                    ave_col_b = max_col_rgb(0) + avg_col_rgb(0) * i
                    ave_col_g = max_col_rgb(1) + avg_col_rgb(1) * i
                    r = max_col_rgb(2) + avg_col_rgb(2) * i

                    If i = nColors - 1 Then
                        ave_col_b = min_col_rgb(0)
                        ave_col_g = min_col_rgb(1)
                        r = min_col_rgb(2)
                    End If
                Else
                    ave_col_b = min_col_rgb(0) + avg_col_rgb(0) * i
                    ave_col_g = min_col_rgb(1) + avg_col_rgb(1) * i
                    r = min_col_rgb(2) + avg_col_rgb(2) * i

                    If i = nColors - 1 Then
                        ave_col_b = max_col_rgb(0)
                        ave_col_g = max_col_rgb(1)
                        r = max_col_rgb(2)
                    End If
                End If
                ' With fTransparent set, entry 0 gets alpha 0 so GIF output can treat it as the
                ' transparent colour.
                If i = 0 And fTransparent Then
                    'Gifシェイプデータ利用用透過色対応(nAlphaが0の色を透過色扱いとする)
                    nAlpha = 0
                End If
                ' FromArgb throws for components outside 0–255, so each channel is clamped first:
                ' a computed 265 becomes 255 and -5 becomes 0. CInt then rounds the Double.
                paletteCopy.Entries(i) = _
                    System.Drawing.Color.FromArgb(nAlpha, CInt(Math.Min(255.0, Math.Max(0.0, ave_col_b))), CInt(Math.Min(255.0, Math.Max(0.0, ave_col_g))), CInt(Math.Min(255.0, Math.Max(0.0, r))))

            Next

            ' The palette obtained earlier was a copy, so it only takes effect on the bitmap once
            ' it is assigned back here.
            bmpIdx.Palette = paletteCopy

            ' Drawing the source into a 32bpp ARGB bitmap gives GetPixel one pixel format, however
            ' the source was stored.
            bmp = New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.PageUnit = GraphicsUnit.Pixel
            g.DrawImage(image, 0, 0, width, height)
            g.Dispose()

            Dim rect As New Rectangle(0, 0, width, height)
            ' The bitmap is locked write-only in its own 8bpp format, so the buffer takes one byte
            ' per pixel.
            bmpLock = bmpIdx.LockBits(rect, System.Drawing.Imaging.ImageLockMode.WriteOnly, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

            Dim ptr As IntPtr = bmpLock.Scan0
            Dim addr As IntPtr
            ' A negative Stride means the rows are stored bottom-up. The copy start then moves to
            ' the lowest-addressed row, so the single block copy of height × |Stride| bytes stays
            ' inside the locked buffer.
            If bmpLock.Stride > 0 Then
                addr = ptr
            Else
                addr = New IntPtr(ptr.ToInt64() + CLng(bmpLock.Stride) * (height - 1))
            End If

            Dim sPos As Integer
            Dim y As Integer
            Dim x As Integer
            Dim v As Integer
            Dim idx As Integer
            Dim lLowVal As Integer
            Dim pixColor As Color

            ' |Stride| is the row length in bytes including padding. GDI+ rounds it up to a
            ' multiple of 4, so a width of 10 gives 12 and each row's last 2 bytes stay 0.
            sPos = Math.Abs(bmpLock.Stride)

            Dim pixs() As Byte
            ReDim pixs(height * sPos - 1)

            'インデックス数の増減によって分岐する。
            'GIFのパレット値を取得。
            For y = 0 To height - 1
                For x = 0 To width - 1
                    idx = y * sPos + x
                    pixColor = bmp.GetPixel(x, y)
                    ' The search treats each ARGB value as one signed Integer and assumes the
                    ' entries are sorted in the direction that nPaletteKbn implies.
                    For v = 0 To paletteCopy.Entries.Length - 1
                        ' Reaching the last entry stops the search and picks it, so a pixel beyond
                        ' every earlier entry maps to the final index without any comparison.
                        If v = paletteCopy.Entries.Length - 1 Then
                            lLowVal = v
                            Exit For
                        End If
                        ' Ascending case: the first entry larger than the pixel ends the search,
                        ' and the pixel takes whichever of that entry and the previous one is
                        ' closer. A tie goes to the previous entry because the test is strict. For
                        ' a pixel at 105 between entries 100 and 120, the test 15 < 5 fails, so
                        ' index v - 1 is chosen.
                        If nPaletteKbn = 0 Then
                            If pixColor.ToArgb() = paletteCopy.Entries(v).ToArgb() Then
                                lLowVal = v
                                Exit For
                            ElseIf pixColor.ToArgb() < paletteCopy.Entries(v).ToArgb() Then
                                ' A pixel below the first entry maps to index 0.
                                If v = 0 Then
                                    lLowVal = v
                                    Exit For
                                ElseIf paletteCopy.Entries(v).ToArgb() - pixColor.ToArgb() < pixColor.ToArgb() - paletteCopy.Entries(v - 1).ToArgb() Then
                                    lLowVal = v
                                    Exit For
                                Else
                                    lLowVal = v - 1
                                    Exit For
                                End If
                            End If
                        Else
                            ' Descending mirror: the first entry smaller than the pixel ends the
                            ' search. Index v is kept when entry(v) - pixel is greater than pixel
                            ' - entry(v-1); both differences are then negative, so the closer
                            ' entry wins. For entries 120 then 100 and a pixel at 105, -5 > -15
                            ' picks 100.
                            If pixColor.ToArgb() = paletteCopy.Entries(v).ToArgb() Then
                                lLowVal = v
                                Exit For
                            ElseIf pixColor.ToArgb() > paletteCopy.Entries(v).ToArgb() Then
                                If v = 0 Then
                                    lLowVal = v
                                    Exit For
                                ElseIf paletteCopy.Entries(v).ToArgb() - pixColor.ToArgb() > pixColor.ToArgb() - paletteCopy.Entries(v - 1).ToArgb() Then
                                    lLowVal = v
                                    Exit For
                                Else
                                    lLowVal = v - 1
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' lLowVal always lies between 0 and Entries.Length - 1, so it fits in a byte.
                    pixs(idx) = CByte(lLowVal)
                Next
            Next

            'ピクセルを対象のイメージへコピー
            Marshal.Copy(pixs, 0, addr, height * sPos)

            bmpIdx.UnlockBits(bmpLock)
            ' Unlocking has already written the buffer back; clearing bmpLock stops the Finally
            ' block from unlocking a second time.
            bmpLock = Nothing

            bmp.Dispose()
            bmpIdx.Dispose()

            ' The palette and index bytes are stored only on this success path. The indexed bitmap
            ' itself is disposed and not kept.
            mPalette = paletteCopy
            mBitData = pixs

            Return True
        Catch ex As Exception
            mMessage = ex.Message
            Return False
        Finally
            ' On an exception the Finally block releases whatever was created: first the lock,
            ' while bmpIdx still exists, then both bitmaps.
            If bmpLock IsNot Nothing Then
                bmpIdx.UnlockBits(bmpLock)
            End If
            If bmp IsNot Nothing Then
                bmp.Dispose()
            End If
            If bmpIdx IsNot Nothing Then
                bmpIdx.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Pixels are ordered by their signed ToArgb value, so for opaque pixels red dominates, then
    ''' green, then blue. minColor starts above any Integer, so the first pixel always sets the low
    ''' colour. maxColor starts below any Integer, so the first pixel
    ''' always sets the high colour.
    ''' </summary>
    Private Sub GetPaletteMinMaxColor(ByVal bmp As Bitmap, ByVal nColors As Integer, ByRef nMinRGB() As Integer, ByRef nMaxRGB() As Integer, ByRef nAvgRGB() As Integer, ByRef nPaletteKbn As Integer)
        Dim maxColor As Long '最大色
        Dim minColor As Long '最小色
        Dim initColor As Integer '初期色
        Dim pixColor As Integer
        Dim x As Integer
        Dim y As Integer
        Dim i As Integer

        minColor = 9999999999999
        maxColor = -9999999999999

        ' All three arrays are reset using nMinRGB's length, so the other two must be at least
        ' that long; the caller passes three-element arrays. The -1 markers never survive, since
        ' every bitmap has a first pixel.
        For i = 0 To nMinRGB.Length - 1
            nMinRGB(i) = -1
            nMaxRGB(i) = -1
            nAvgRGB(i) = 0
        Next

        '最初の画素の色を求める　
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                ' initColor records the top-left pixel, which later decides the palette direction
                ' and the quality flag.
                If y = 0 And x = 0 Then
                    initColor = bmp.GetPixel(x, y).ToArgb()
                End If
                pixColor = bmp.GetPixel(x, y).ToArgb()
                If minColor > pixColor Then
                    minColor = pixColor

                    ' nMinRGB and nMaxRGB keep the R, G and B of the pixel holding the current
                    ' extreme, in slots 0, 1 and 2.
                    nMinRGB(0) = bmp.GetPixel(x, y).R
                    nMinRGB(1) = bmp.GetPixel(x, y).G
                    nMinRGB(2) = bmp.GetPixel(x, y).B
                End If
                If maxColor < pixColor Then
                    maxColor = pixColor

                    nMaxRGB(0) = bmp.GetPixel(x, y).R
                    nMaxRGB(1) = bmp.GetPixel(x, y).G
                    nMaxRGB(2) = bmp.GetPixel(x, y).B
                End If
            Next
        Next
        ' When the top-left pixel holds the lowest ARGB value the step stays positive; otherwise
        ' it is negated. For red extremes of 200 and 40 with 16 colours, (200 - 40) / 16 = 10,
        ' giving a step of 10 or -10.
        If minColor = initColor Then
            nPaletteKbn = 0
            nAvgRGB(0) = CInt((((nMaxRGB(0) - nMinRGB(0)) / nColors) * 1))
            nAvgRGB(1) = CInt((((nMaxRGB(1) - nMinRGB(1)) / nColors) * 1))
            nAvgRGB(2) = CInt((((nMaxRGB(2) - nMinRGB(2)) / nColors) * 1))
        Else
            nPaletteKbn = 1
            nAvgRGB(0) = CInt((((nMaxRGB(0) - nMinRGB(0)) / nColors) * -1))
            nAvgRGB(1) = CInt((((nMaxRGB(1) - nMinRGB(1)) / nColors) * -1))
            nAvgRGB(2) = CInt((((nMaxRGB(2) - nMinRGB(2)) / nColors) * -1))
        End If


        ' mLowQuality is False when the top-left pixel is one of the two extremes and True when it
        ' lies strictly between them.
        If initColor = maxColor Or initColor = minColor Then
            mLowQuality = False
        Else
            mLowQuality = True
        End If



    End Sub

#End Region
    ''' <summary>
    ''' Nested holder for an RtlMoveMemory declaration that copies cbCopy bytes from a byte array to
    ''' an address passed as a 32-bit Integer.
    ''' </summary>
    Public Class Win32API
        <DllImport("KERNEL32.DLL", EntryPoint:="RtlMoveMemory", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
        Public Shared Sub CopyArrayTo(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.I4)> ByVal hpvDest As Integer, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.OutAttribute()> ByVal hpvSource() As Byte, ByVal cbCopy As Integer)
        End Sub

    End Class
End Class
