' Turns an image file into palette indices. Create4bppIndexedGifBy24RGB loads the bitmap and calls
' SaveGIFWithNewColorTable with 16 colors. That method asks GetPaletteMinMaxColor for the pixels
' with the lowest and highest packed ARGB value, builds a linear palette between their RGB values,
' and maps each pixel to a palette index. Palette and index bytes are kept in mPalette and
' mBitData for GetPalette and GetBitData, and mLowQuality records whether the top-left pixel was
' an extreme. Errors are caught: the message goes to Message and the call returns False.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Public Class MyBitmap

    Private mMessage As String
    Private mPalette As ColorPalette
    Private mBitData As Byte()
    Private mLowQuality As Boolean

    Public Property Message() As String
        Get
            Return mMessage
        End Get
        Set(value As String)
            mMessage = value
        End Set
    End Property

    Public Function GetPalette() As ColorPalette
        Return mPalette
    End Function

    Public Function GetBitData() As Byte()
        Return mBitData
    End Function

    Public Function GetLowQuality() As Boolean
        Return mLowQuality
    End Function

    ''' <summary>
    ''' Exposes kernel32's RtlMoveMemory as CopyArrayTo, taking the destination as a 32-bit integer
    ''' address and the source as a managed byte array.
    ''' </summary>
    Public Class Win32API
        Declare Auto Sub CopyArrayTo Lib "KERNEL32.DLL" Alias "RtlMoveMemory" (<[In](), MarshalAs(UnmanagedType.I4)> ByVal hpvDest As Integer, <[In](), Out()> ByVal hpvSource As Byte(), ByVal cbCopy As Integer)
    End Class

    Public Function Create4bppIndexedGifBy24RGB(ByVal strSource As String, strSaveFileName As String) As Boolean

        Try
            ' Using disposes the loaded bitmap afterwards; a missing or unreadable file is caught
            ' below and reported through Message.
            Using bmp As New Bitmap(strSource)
                Return SaveGIFWithNewColorTable(bmp, strSaveFileName, 16, False)
            End Using
        Catch ex As Exception
            mMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Borrows the default palette of a 1x1 indexed bitmap whose format fits the count. For
    ''' example, 16 is over 2 but not over 16, giving 4bpp and 16 entries, while 17 to 256 gives
    ''' 8bpp with 256 entries.
    ''' </summary>
    Private Function GetColorPalette(ByVal nColors As Integer) As ColorPalette
        Dim pf As PixelFormat = PixelFormat.Format1bppIndexed
        If nColors > 2 Then pf = PixelFormat.Format4bppIndexed
        If nColors > 16 Then pf = PixelFormat.Format8bppIndexed
        Dim bmp As New Bitmap(1, 1, pf)
        GetColorPalette = bmp.Palette
        bmp.Dispose()
    End Function

    Private Function SaveGIFWithNewColorTable(ByVal image As Image, ByVal filename As String, ByVal nColors As Integer, ByVal fTransparent As Boolean) As Boolean

        Dim destBitmap As Bitmap = Nothing
        Dim tmpBitmap As Bitmap = Nothing
        Dim dataDest As BitmapData = Nothing
        Try
            Dim nWidth, nHeight As Integer
            Dim palette As ColorPalette

            'Limit colors to between 2 and 256
            If nColors > 256 Then nColors = 256
            If nColors < 2 Then nColors = 2

            'Get source bitmap dimensions
            nWidth = image.Width
            nHeight = image.Height

            'Create output bitmap
            destBitmap = New Bitmap(nWidth, nHeight, PixelFormat.Format8bppIndexed)

            'Copy palette colors from colortable
            palette = GetColorPalette(nColors)

            'Get min and max RGB for each component
            Dim nMinRGB() As Int32 = New Int32(2) {}
            Dim nMaxRGB() As Int32 = New Int32(2) {}
            Dim nAvgRGB() As Int32 = New Int32(2) {}
            Dim nPaletteKbn As Integer
            ' Fills the min, max and step arrays and picks the ramp direction: nPaletteKbn 0 runs
            ' from min up to max, and 1 runs from max down to min.
            GetPaletteMinMaxColor(image, nColors, nMinRGB, nMaxRGB, nAvgRGB, nPaletteKbn)

            'Calculate color table for palette
            For nColor As Integer = 0 To nColors - 1
                Dim nAlpha As Integer = 255
                Dim newR, newG, newB As Double

                'Calculate index color
                If nPaletteKbn = 0 Then
                    newR = nMinRGB(0) + nAvgRGB(0) * nColor
                    newG = nMinRGB(1) + nAvgRGB(1) * nColor
                    newB = nMinRGB(2) + nAvgRGB(2) * nColor
                    If nColor = nColors - 1 Then
                        newR = nMaxRGB(0)
                        newG = nMaxRGB(1)
                        newB = nMaxRGB(2)
                    End If
                Else
                    ' Here the step is negative, so entries descend from the max and the last is
                    ' forced to the min.
                    newR = nMaxRGB(0) + nAvgRGB(0) * nColor
                    newG = nMaxRGB(1) + nAvgRGB(1) * nColor
                    newB = nMaxRGB(2) + nAvgRGB(2) * nColor
                    If nColor = nColors - 1 Then
                        newR = nMinRGB(0)
                        newG = nMinRGB(1)
                        newB = nMinRGB(2)
                    End If
                End If

                'If Transparent is TRUE color 0 is transparent
                If nColor = 0 And fTransparent Then nAlpha = 0

                'Palletize the colortable
                palette.Entries(nColor) = Color.FromArgb(nAlpha, Math.Min(255.0, Math.Max(0.0, newR)), Math.Min(255.0, Math.Max(0.0, newG)), Math.Min(255.0, Math.Max(0.0, newB)))

            Next

            'Set output bitmap palette to generated colortable
            destBitmap.Palette = palette

            'Create working bitmap
            tmpBitmap = New Bitmap(nWidth, nHeight, PixelFormat.Format32bppArgb)

            'Create GDI+ object
            Dim g As Graphics = Graphics.FromImage(tmpBitmap)

            'Output to correct units
            g.PageUnit = GraphicsUnit.Pixel

            'Draw source bitmap into working bitmap
            g.DrawImage(image, 0, 0, nWidth, nHeight)

            'Set the system resources back to what they were
            g.Dispose()

            'LockBits 
            Dim rect As Rectangle = New Rectangle(0, 0, nWidth, nHeight)
            ' The destination is locked write-only; its bytes are filled by one block copy after
            ' all indices are computed.
            dataDest = destBitmap.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            Dim ptrDest As IntPtr = dataDest.Scan0

            'Copy image data to binary array
            Dim iDestPtr As IntPtr
            ' A negative stride means rows run toward lower addresses from Scan0. The copy then
            ' starts at the last row, the lowest address, so one forward copy of nHeight times the
            ' stride's size covers the whole locked block.
            If dataDest.Stride > 0 Then
                iDestPtr = ptrDest
            Else
                iDestPtr = New IntPtr(ptrDest.ToInt64() + CLng(dataDest.Stride) * (nHeight - 1))
            End If
            Dim nBitStride As Integer = Math.Abs(dataDest.Stride)
            ' One byte per pixel at 8bpp. With width 10 and stride 12, row y starts at offset 12y,
            ' and bytes 10 and 11 of each row stay zero padding.
            Dim bitData As Byte() = New Byte(nHeight * nBitStride - 1) {}

            Dim y As Integer
            Dim x As Integer
            For y = 0 To nHeight - 1
                For x = 0 To nWidth - 1
                    Dim idx As Integer = y * nBitStride + x
                    ' Reading from the 32bpp copy gives a uniform ARGB value whatever the source
                    ' format.
                    Dim c As Color = tmpBitmap.GetPixel(x, y)
                    Dim color_index As Integer
                    ' Entries are compared as packed ToArgb integers, not per channel; opaque
                    ' colors share the alpha byte, so signed order follows RGB with red most
                    ' significant. The scan stops at the first exact match or the first entry past
                    ' the pixel in the ramp's direction, then picks that entry or the previous
                    ' one. The last entry is the fallback, taken without comparison.
                    For n As Integer = 0 To palette.Entries.Length - 1
                        If n = palette.Entries.Length - 1 Then
                            color_index = n
                            Exit For
                        End If
                        If nPaletteKbn = 0 Then
                            If c.ToArgb() = palette.Entries(n).ToArgb() Then
                                color_index = n
                                Exit For
                            ElseIf c.ToArgb() < palette.Entries(n).ToArgb() Then
                                ' A pixel below the first entry maps to index 0.
                                If n = 0 Then
                                    color_index = n
                                    Exit For
                                End If
                                If (palette.Entries(n).ToArgb() - c.ToArgb()) < (c.ToArgb() - palette.Entries(n - 1).ToArgb()) Then
                                    color_index = n
                                    Exit For
                                Else
                                    color_index = n - 1
                                    Exit For
                                End If
                            End If
                        Else
                            If c.ToArgb() = palette.Entries(n).ToArgb() Then
                                color_index = n
                                Exit For
                            ElseIf c.ToArgb() > palette.Entries(n).ToArgb() Then
                                If n = 0 Then
                                    color_index = n
                                    Exit For
                                End If
                                If (palette.Entries(n).ToArgb() - c.ToArgb()) > (c.ToArgb() - palette.Entries(n - 1).ToArgb()) Then
                                    color_index = n
                                    Exit For
                                Else
                                    color_index = n - 1
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' Indices stay below 256, so each fits one byte.
                    bitData(idx) = color_index
                Next
            Next

            'Copy binary array to destination image buffer
            Marshal.Copy(bitData, 0, iDestPtr, nHeight * nBitStride)

            'Unlock the bitmap bits
            destBitmap.UnlockBits(dataDest)

            'Destroy the working bitmap
            tmpBitmap.Dispose()

            'Destroy the output bitmap
            destBitmap.Dispose()

            ' Results are stored only on success, so a failed call keeps the previous palette and
            ' bits. The bitmaps are already disposed, and only these arrays carry the output.
            mPalette = palette
            mBitData = bitData

            Return True
        Catch ex As Exception
            mMessage = ex.Message
            ' Unlocks only if LockBits succeeded, then disposes whichever bitmaps were created
            ' before the failure.
            If dataDest IsNot Nothing Then destBitmap.UnlockBits(dataDest)
            If tmpBitmap IsNot Nothing Then tmpBitmap.Dispose()
            If destBitmap IsNot Nothing Then destBitmap.Dispose()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Scans every pixel, tracking the lowest and highest packed ARGB values and the RGB of the
    ''' first pixel to reach each. The top-left pixel is the reference that decides the ramp
    ''' direction.
    ''' </summary>
    Private Sub GetPaletteMinMaxColor(ByVal bmp As Bitmap, ByVal nColors As Integer, ByRef nMinRGB() As Int32, ByRef nMaxRGB() As Int32, ByRef nAvgRGB() As Int32, ByRef nPaletteKbn As Integer)

        Dim nEp As Integer
        Dim nSp As Integer
        ' This is above any Int32, so the first pixel always becomes the minimum.
        Dim nMin As Long = 9999999999999
        ' Likewise below any Int32, so the first pixel also becomes the maximum.
        Dim nMax As Long = -9999999999999
        For nInit As Integer = 0 To nMinRGB.Length - 1
            nMinRGB(nInit) = -1
            nMaxRGB(nInit) = -1
            nAvgRGB(nInit) = 0
        Next
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If y = 0 And x = 0 Then
                    nSp = bmp.GetPixel(x, y).ToArgb()
                End If
                nEp = bmp.GetPixel(x, y).ToArgb()
                If nMin > nEp Then
                    nMin = nEp
                    nMinRGB(0) = bmp.GetPixel(x, y).R
                    nMinRGB(1) = bmp.GetPixel(x, y).G
                    nMinRGB(2) = bmp.GetPixel(x, y).B
                End If
                If nMax < nEp Then
                    nMax = nEp
                    nMaxRGB(0) = bmp.GetPixel(x, y).R
                    nMaxRGB(1) = bmp.GetPixel(x, y).G
                    nMaxRGB(2) = bmp.GetPixel(x, y).B
                End If

            Next
        Next
        ' If the top-left pixel is the minimum, each channel's step is its range divided by
        ' nColors; otherwise the step is negated. The Double result is rounded into the Int32
        ' array, so (200 - 20) / 16 = 11.25 becomes 11 or -11.
        If nMin = nSp Then
            nPaletteKbn = 0
            nAvgRGB(0) = (nMaxRGB(0) - nMinRGB(0)) / nColors * 1
            nAvgRGB(1) = (nMaxRGB(1) - nMinRGB(1)) / nColors * 1
            nAvgRGB(2) = (nMaxRGB(2) - nMinRGB(2)) / nColors * 1
        Else
            nPaletteKbn = 1
            nAvgRGB(0) = (nMaxRGB(0) - nMinRGB(0)) / nColors * -1
            nAvgRGB(1) = (nMaxRGB(1) - nMinRGB(1)) / nColors * -1
            nAvgRGB(2) = (nMaxRGB(2) - nMinRGB(2)) / nColors * -1
        End If

        ' mLowQuality is False only when the top-left pixel is the overall minimum or maximum.
        If nSp = nMax Or nSp = nMin Then
            mLowQuality = False
        Else
            mLowQuality = True
        End If

    End Sub

End Class
