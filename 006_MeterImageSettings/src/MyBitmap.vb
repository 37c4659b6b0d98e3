' Turns an image file into a 16-colour indexed GIF. Create4bppIndexedGifBy24RGB loads the bitmap
' and passes it to SaveGIFWithNewColorTable. That method asks GetPaletteMinMaxColor for the pixels
' with the smallest and largest packed ARGB values, builds an evenly stepped palette between them,
' maps every pixel to an index, writes the indices into an 8bpp indexed bitmap and saves it. On
' success the palette, the index buffer and a quality flag stay in fields for the Get methods.
' Failures return False and leave the exception text in Message.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class MyBitmap

	'----------------------------------------------------------------------
	' テスト用
	'    32bitカラー(フォトショップ出力) → 4bitカラー(GIF)
	'----------------------------------------------------------------------
	Private mMessage As String
	''' <summary>
	''' Holds the text of the last caught exception; a later successful call does not clear it.
	''' </summary>
	Public Property Message() As String
		Get
			Return mMessage
		End Get
		Set(ByVal value As String)

			mMessage = value
		End Set
	End Property

    Private mPalette As ColorPalette
    Public Function GetPalette() As ColorPalette
		Return mPalette
    End Function

    Private mBitData() As Byte
    Public Function GetBitData() As Byte()
		Return mBitData
    End Function

    Private mLowQuality As Boolean
    Public Function GetLowQuality() As Boolean
		Return mLowQuality
    End Function

    Public Function Create4bppIndexedGifBy24RGB(ByVal strSource As String, ByVal strSaveFileName As String) As Boolean
		Try

			Dim objImage As New Bitmap(strSource)

			' Asks for 16 palette entries with no transparent entry.
			Return SaveGIFWithNewColorTable(objImage, strSaveFileName, 16, False)

		Catch ex As Exception
			mMessage = ex.Message
			Return False

		End Try

    End Function

    '-----------------------------------------------
    ' グラフィック の指定した階調のカラーパレットを取得します。
    '-----------------------------------------------
    Private Function GetColorPalette(ByVal nColors As Integer) As ColorPalette

        'グラフィックフォーマットを決定する。
        'デフォルトは２色（白黒）
        Dim nPixelFormat As System.Drawing.Imaging.PixelFormat = _
        System.Drawing.Imaging.PixelFormat.Format1bppIndexed

        ' The pixel format fixes the palette length: up to 2 colours gives 1bpp (2 entries), 3 to
        ' 16 gives 4bpp (16 entries), and more gives 8bpp (256 entries).
        If nColors > 2 Then
            '１６色
            nPixelFormat = System.Drawing.Imaging.PixelFormat.Format4bppIndexed
        End If
        If nColors > 16 Then
            '２５６色
            nPixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
        End If

        'ピクチャーオブジェクトを用意する
        Dim oTmp As New System.Drawing.Bitmap(1, 1, nPixelFormat)

        '新しいカラーパレットを取り出す
        Dim colPalette As System.Drawing.Imaging.ColorPalette = oTmp.Palette

        '後片付け
        oTmp.Dispose()

        Return colPalette

	End Function

	'-----------------------------------------------
	' 指定した画像を、指定されたカラーパレットで
	'  8ビットGIF形式で保存します。
	'-----------------------------------------------
	Private Function SaveGIFWithNewColorTable(ByVal image As Image, ByVal filename As String, ByVal nColors As Integer, ByVal fTransparent As Boolean) As Boolean

		Dim newImage As Bitmap = Nothing
		Dim newImage32 As Bitmap = Nothing
		Dim data As System.Drawing.Imaging.BitmapData = Nothing
		Try

			Dim nMaxRGB() As Integer
			Dim nMinRGB() As Integer
			Dim nAvgRGB() As Integer

			Dim nPaletteKbn As Integer

			'8ビットグレースケールにフォーマット
			Dim nPixelFormat As PixelFormat = PixelFormat.Format8bppIndexed

			'色数を256色以下に制限する
			If nColors > 256 Then nColors = 256
			' Keeps nColors within 2 to 256 so GetColorPalette returns a palette with at least
			' nColors entries.
			If nColors < 2 Then nColors = 2

			Dim width As Integer = image.Width
			Dim height As Integer = image.Height

            '新しい8ビット画像を作る
            '(このとき、カラーテーブルがデフォルトのものに初期化される)
            newImage = New Bitmap(width, height, nPixelFormat)

			'新しいカラーパレットの作成
			Dim colPalette As ColorPalette = GetColorPalette(nColors)

			'[MyCommon/GetPaletteMinMaxRGB]
			ReDim nMinRGB(2)
			ReDim nMaxRGB(2)
			ReDim nAvgRGB(2)
			' Fills the start, end and per-entry step for each channel and sets nPaletteKbn to 0
			' for an ascending palette or 1 for a descending one.
			GetPaletteMinMaxColor(image, nColors, nMinRGB, nMaxRGB, nAvgRGB, nPaletteKbn)

			Dim r, g, b As Double

			' In ascending mode entry i is min + step*i and the last entry is forced to max. For
			' example, with red min 0, max 255 and 16 colours, the step is CInt(15.9375) = 16,
			' entry 14 is 224 and entry 15 becomes 255. Descending mode starts at max with a
			' negative step and ends forced to min.
			For i As Integer = 0 To nColors - 1
				Dim nAlpha As Integer = 255

				If nPaletteKbn = 0 Then
					r = nMinRGB(0) + nAvgRGB(0) * i
					g = nMinRGB(1) + nAvgRGB(1) * i
					b = nMinRGB(2) + nAvgRGB(2) * i
					If i = nColors - 1 Then
						r = nMaxRGB(0)
						g = nMaxRGB(1)
						b = nMaxRGB(2)
					End If
				Else
					r = nMaxRGB(0) + nAvgRGB(0) * i
					g = nMaxRGB(1) + nAvgRGB(1) * i
					b = nMaxRGB(2) + nAvgRGB(2) * i
					If i = nColors - 1 Then
						r = nMinRGB(0)
						g = nMinRGB(1)
						b = nMinRGB(2)
					End If
				End If

				' Only index 0 can become fully transparent, and only when fTransparent is set.
				If i = 0 And fTransparent = True Then
					nAlpha = 0
				End If

				' Rounding can carry a stepped value past 255 or below 0, so each channel is
				' clamped before building the colour.
				colPalette.Entries(i) = Color.FromArgb(nAlpha, Math.Min(255.0, Math.Max(0.0, r)), Math.Min(255.0, Math.Max(0.0, g)), Math.Min(255.0, Math.Max(0.0, b)))

			Next

			newImage.Palette = colPalette

			'#########
			newImage32 = New Bitmap(width, height, PixelFormat.Format32bppArgb)
			Dim g2 = Graphics.FromImage(newImage32)
			g2.PageUnit = GraphicsUnit.Pixel
			g2.DrawImage(image, 0, 0, width, height)
			g2.Dispose()

			Dim myRectangle As New Rectangle(0, 0, width, height)

			'ロックする
			data = newImage.LockBits(myRectangle, ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)

			Dim ptr As IntPtr = data.Scan0
			Dim pos As IntPtr
			' pos becomes the lowest address of the locked block. That is Scan0 for a positive
			' stride; otherwise Scan0 moves back by (height−1) rows. A single contiguous copy of
			' height × |stride| bytes then stays inside the block.
			If data.Stride > 0 Then
				pos = ptr
			Else
				pos = IntPtr.Add(ptr, data.Stride * (height - 1))
			End If

			Dim w As Integer = System.Math.Abs(data.Stride)
			' Each buffer row is |stride| bytes, so the row padding past width stays 0 and n = y*w
			' + x addresses pixel (x, y).
			Dim b2(height * w - 1) As Byte

			Dim c(0) As Integer

			Dim n As Integer
			For y As Integer = 0 To height - 1
				For x As Integer = 0 To width - 1
					n = y * w + x
					Dim col = newImage32.GetPixel(x, y)
					' The search compares packed ARGB integers in palette order. In ascending mode
					' it stops at the first entry greater than the pixel and picks that entry or
					' the one before it, whichever is nearer. For example, a pixel between entries
					' 3 and 4 but nearer 4 gets 4, and one exactly halfway gets 3. Descending mode
					' stops at the first smaller entry instead, and a pixel reaching the last
					' entry always takes that last index.
					For ii As Integer = 0 To colPalette.Entries.Length - 1
						If ii = colPalette.Entries.Length - 1 Then
							c(0) = ii
							Exit For
						End If
						If nPaletteKbn = 0 Then
							If col.ToArgb = colPalette.Entries(ii).ToArgb Then
								c(0) = ii
								Exit For
							ElseIf col.ToArgb < colPalette.Entries(ii).ToArgb Then
								If ii = 0 Then
									c(0) = ii
									Exit For
								End If
								If colPalette.Entries(ii).ToArgb - col.ToArgb < col.ToArgb - colPalette.Entries(ii - 1).ToArgb Then
									c(0) = ii
									Exit For
								Else
									c(0) = ii - 1
									Exit For
								End If
							End If
						Else
							If col.ToArgb = colPalette.Entries(ii).ToArgb Then
								c(0) = ii
								Exit For
							ElseIf col.ToArgb > colPalette.Entries(ii).ToArgb Then
								If ii = 0 Then
									c(0) = ii
									Exit For
								End If
								If colPalette.Entries(ii).ToArgb - col.ToArgb > col.ToArgb - colPalette.Entries(ii - 1).ToArgb Then
									c(0) = ii
									Exit For
								Else
									c(0) = ii - 1
									Exit For
								End If
							End If
						End If
					Next

					b2(n) = c(0)

				Next
			Next

			' The whole buffer is copied to the locked bits in one call.
			MyBitmap.Win32API.CopyArrayTo(pos, b2, height * w)

			' Unlocking must come before Save. Clearing data afterwards stops the catch block from
			' unlocking a second time.
			newImage.UnlockBits(data)
			data = Nothing

			newImage.Save(filename, ImageFormat.Gif)

			newImage32.Dispose()
			newImage.Dispose()

			' The fields are set only on success, so after a failure the getters still return the
			' previous result.
			mPalette = colPalette
			mBitData = b2

			Return True

		Catch ex As Exception
			mMessage = ex.Message
			If data IsNot Nothing Then newImage.UnlockBits(data)
			If newImage32 IsNot Nothing Then newImage32.Dispose()
			If newImage IsNot Nothing Then newImage.Dispose()
			Return False

		End Try

    End Function

    ''' <summary>
    ''' The outer loop variable x walks rows and y walks columns. Strict comparisons keep the first
    ''' pixel found when several share the minimum or maximum packed ARGB value.
    ''' </summary>
    Private Sub GetPaletteMinMaxColor(ByVal bmp As Bitmap, ByVal nColors As Integer, ByRef nMinRGB() As Integer, ByRef nMaxRGB() As Integer, ByRef nAvgRGB() As Integer, ByRef nPaletteKbn As Integer)
        Dim nTemp As Integer
        Dim nTempFirst As Integer
        ' The start is above any Integer, so the first pixel always sets the minimum.
        Dim nNegative As Long = 9999999999999
        Dim nPositive As Long = -9999999999999

        Dim nCh As Integer
        For nCh = 0 To nMinRGB.Length - 1
            ' The -1 values remain only when the bitmap has no pixels.
            nMinRGB(nCh) = -1
            nMaxRGB(nCh) = -1
            nAvgRGB(nCh) = 0
        Next
        For x As Integer = 0 To bmp.Height - 1
            For y As Integer = 0 To bmp.Width - 1

                If x = 0 And y = 0 Then
                    nTempFirst = bmp.GetPixel(y, x).ToArgb()
                End If

                nTemp = bmp.GetPixel(y, x).ToArgb()
                If nNegative > nTemp Then
                    nNegative = nTemp
                    nMinRGB(0) = bmp.GetPixel(y, x).R
                    nMinRGB(1) = bmp.GetPixel(y, x).G
                    nMinRGB(2) = bmp.GetPixel(y, x).B
                End If

                If nPositive < nTemp Then
                    nPositive = nTemp
                    nMaxRGB(0) = bmp.GetPixel(y, x).R
                    nMaxRGB(1) = bmp.GetPixel(y, x).G
                    nMaxRGB(2) = bmp.GetPixel(y, x).B
                End If

            Next
        Next

        ' When the top-left pixel has the smallest packed value, the palette ascends from min with
        ' step (max − min)/nColors. Otherwise the step is negated and the palette descends from
        ' max.
        If nNegative = nTempFirst Then
            nPaletteKbn = 0
            nAvgRGB(0) = CInt((nMaxRGB(0) - nMinRGB(0)) / nColors * 1D)
            nAvgRGB(1) = CInt((nMaxRGB(1) - nMinRGB(1)) / nColors * 1D)
            nAvgRGB(2) = CInt((nMaxRGB(2) - nMinRGB(2)) / nColors * 1D)
        Else
            nPaletteKbn = 1
            nAvgRGB(0) = CInt((nMaxRGB(0) - nMinRGB(0)) / nColors * -1D)
            nAvgRGB(1) = CInt((nMaxRGB(1) - nMinRGB(1)) / nColors * -1D)
            nAvgRGB(2) = CInt((nMaxRGB(2) - nMinRGB(2)) / nColors * -1D)
        End If

        ' mLowQuality is False only when the top-left pixel holds either the minimum or the
        ' maximum packed value.
        If nTempFirst = nPositive Or nTempFirst = nNegative Then
            mLowQuality = False
        Else
            mLowQuality = True
        End If
    End Sub

	''' <summary>
	''' Copies cbCopy bytes of the byte array to the destination address (Marshal.Copy, which also
	''' takes a 64-bit address).
	''' </summary>
	Public Class Win32API
		Public Shared Sub CopyArrayTo(ByVal hpvDest As IntPtr, _
			 ByVal hpvSource As Byte(), _
			 ByVal cbCopy As Integer)
			' cbCopy may not exceed the array length, and it must fit the destination block.
			Marshal.Copy(hpvSource, 0, hpvDest, cbCopy)
		End Sub
	End Class


End Class
