Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Module OCRHelper

    ' Apply the entire preprocessing pipeline for OCR.
    Public Function PreprocessForOcr(original As Bitmap) As Bitmap
        ' Turns an image into black and white with dark text on white. The steps are grey
        ' conversion, brightness gain, sharpening, an Otsu threshold, and inversion when dark
        ' pixels dominate. Each step returns a new bitmap or edits gray in place, and the caller's
        ' original is only read.
        Dim gray As Bitmap = ConvertToGrayscale(original)
        EnhanceContrast(gray, 1.5)
        Dim sharpened As Bitmap = SharpenImage(gray)
        Dim binary As Bitmap = ApplyOtsuThreshold(sharpened)
        If IsDarkBackground(binary) Then InvertColors(binary)

        Return binary
    End Function

    ''' <summary>
    ''' The matrix gives the R, G and B outputs the same 0.3/0.59/0.11 weights, so every output
    ''' pixel has equal channels. Later steps rely on this and read only the first byte of each
    ''' pixel.
    ''' </summary>
    Private Function ConvertToGrayscale(original As Bitmap) As Bitmap
        ' 24bpp gives three bytes per pixel, which the offset arithmetic in SharpenImage and the
        ' Step 3 loops assume.
        Dim gray As New Bitmap(original.Width, original.Height, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(gray)
            Dim colorMatrix As New ColorMatrix(New Single()() {
            New Single() {0.3F, 0.3F, 0.3F, 0, 0},
            New Single() {0.59F, 0.59F, 0.59F, 0, 0},
            New Single() {0.11F, 0.11F, 0.11F, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}
        })

            Dim attributes As New ImageAttributes()
            attributes.SetColorMatrix(colorMatrix)

            g.DrawImage(original, New Rectangle(0, 0, gray.Width, gray.Height), 0, 0, original.Width, original.Height, GraphicsUnit.Pixel, attributes)
        End Using
        Return gray
    End Function

    ''' <summary>
    ''' Scales every byte by factor and clips at 255; with 1.5, 100 becomes 150 and 200 becomes 255.
    ''' It is a plain gain rather than a spread around mid-grey, so 0 stays 0.
    ''' </summary>
    Private Sub EnhanceContrast(ByRef bmp As Bitmap, Optional factor As Double = 1.5)
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadWrite, bmp.PixelFormat)

        ' Stride can be negative for bottom-up bitmaps, so its absolute value sizes the buffer.
        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim rgbValues(bytes - 1) As Byte
        Marshal.Copy(bmpData.Scan0, rgbValues, 0, bytes)

        For i As Integer = 0 To rgbValues.Length - 1
            Dim newValue As Integer = CInt(rgbValues(i) * factor)
            If newValue > 255 Then newValue = 255
            rgbValues(i) = CByte(newValue)
        Next

        Marshal.Copy(rgbValues, 0, bmpData.Scan0, bytes)
        bmp.UnlockBits(bmpData)
    End Sub

    ''' <summary>
    ''' Applies a 3x3 kernel (centre 5, four neighbours -1) to the first channel and writes the
    ''' result to all three. A flat area keeps its value (5*100 - 4*100 = 100), while a 100 centre
    ''' among 80s becomes 5*100 - 4*80 = 180. Border rows and columns are not computed and stay
    ''' black in the new bitmap.
    ''' </summary>
    Private Function SharpenImage(bmp As Bitmap) As Bitmap
        Dim result As New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format24bppRgb)

        Dim kernel As Double(,) = New Double(,) {
        {0, -1, 0},
        {-1, 5, -1},
        {0, -1, 0}
    }

        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim srcData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim dstData As BitmapData = result.LockBits(rect, ImageLockMode.WriteOnly, bmp.PixelFormat)

        Dim bytes As Integer = Math.Abs(srcData.Stride) * bmp.Height
        Dim srcPixels(bytes - 1) As Byte
        Dim dstPixels(bytes - 1) As Byte
        Marshal.Copy(srcData.Scan0, srcPixels, 0, bytes)

        Dim width As Integer = bmp.Width
        Dim height As Integer = bmp.Height
        Dim stride As Integer = srcData.Stride

        For y As Integer = 1 To height - 2
            For x As Integer = 1 To width - 2
                Dim sum As Double = 0

                For ky As Integer = -1 To 1
                    For kx As Integer = -1 To 1
                        Dim pixelOffset As Integer = (y + ky) * stride + (x + kx) * 3
                        sum += srcPixels(pixelOffset) * kernel(ky + 1, kx + 1)
                    Next
                Next

                Dim newPixelOffset As Integer = y * stride + x * 3
                ' The kernel sum can fall below 0 or exceed 255, so it is clamped before being
                ' stored as a byte.
                Dim intensity As Integer = Math.Min(255, Math.Max(0, CInt(sum)))
                dstPixels(newPixelOffset) = CByte(intensity)
                dstPixels(newPixelOffset + 1) = CByte(intensity)
                dstPixels(newPixelOffset + 2) = CByte(intensity)
            Next
        Next

        Marshal.Copy(dstPixels, 0, dstData.Scan0, bytes)
        bmp.UnlockBits(srcData)
        result.UnlockBits(dstData)
        Return result
    End Function

    ''' <summary>
    ''' Pixels strictly above the Otsu threshold become white and the rest black, with the same
    ''' value copied into all three channels.
    ''' </summary>
    Private Function ApplyOtsuThreshold(bmp As Bitmap) As Bitmap
        Dim result As New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format24bppRgb)
        Dim threshold As Byte = ComputeOtsuThreshold(bmp)

        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim srcData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim dstData As BitmapData = result.LockBits(rect, ImageLockMode.WriteOnly, bmp.PixelFormat)

        Dim bytes As Integer = Math.Abs(srcData.Stride) * bmp.Height
        Dim srcPixels(bytes - 1) As Byte
        Dim dstPixels(bytes - 1) As Byte
        Marshal.Copy(srcData.Scan0, srcPixels, 0, bytes)

        For i As Integer = 0 To srcPixels.Length - 3 Step 3
            Dim gray As Byte = srcPixels(i)
            If gray > threshold Then
                dstPixels(i) = &HFF
                dstPixels(i + 1) = &HFF
                dstPixels(i + 2) = &HFF
            Else
                dstPixels(i) = &H0
                dstPixels(i + 1) = &H0
                dstPixels(i + 2) = &H0
            End If
        Next

        Marshal.Copy(dstPixels, 0, dstData.Scan0, bytes)
        bmp.UnlockBits(srcData)
        result.UnlockBits(dstData)
        Return result
    End Function

    ''' <summary>
    ''' Builds a 256-bin histogram from the first byte of every 3-byte group. It then picks the
    ''' level t that maximises wB*wF*(mB-mF)^2, the between-class variance of pixels at or below t
    ''' versus those above. For an image split evenly between 50 and 200, t = 50 gives the largest
    ''' variance, so 50 is returned.
    ''' </summary>
    Private Function ComputeOtsuThreshold(bmp As Bitmap) As Byte
        Dim histogramArray(255) As Long
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim pixels(bytes - 1) As Byte
        Marshal.Copy(bmpData.Scan0, pixels, 0, bytes)

        bmp.UnlockBits(bmpData)

        For i As Integer = 0 To pixels.Length - 1 Step 3
            histogramArray(pixels(i)) += 1
        Next

        Dim total As Long = CLng(bmp.Width) * CLng(bmp.Height)
        Dim sum As Double = 0
        For t As Integer = 0 To 255
            sum += t * histogramArray(t)
        Next

        Dim sumB As Double = 0
        Dim wB As Long = 0
        Dim wF As Long = 0
        Dim varMax As Double = 0
        ' Stays 128 when every pixel has one value, because the loop exits at wF = 0 before any
        ' variance exceeds zero.
        Dim threshold As Byte = 128

        For t As Integer = 0 To 255
            wB += histogramArray(t)
            If wB = 0 Then Continue For
            wF = total - wB
            If wF = 0 Then Exit For

            sumB += t * histogramArray(t)

            Dim mB As Double = sumB / wB
            Dim mF As Double = (sum - sumB) / wF

            ' Computed in Double so the product of two pixel counts and a squared mean difference
            ' cannot overflow.
            Dim betweenVar As Double = CDbl(wB) * CDbl(wF) * (mB - mF) * (mB - mF)
            If betweenVar > varMax Then
                varMax = betweenVar
                threshold = CByte(t)
            End If
        Next
        Return threshold

    End Function

    ''' <summary>
    ''' After thresholding each sampled byte is 0 or 255. More black than white means a dark
    ''' background, and a tie counts as light.
    ''' </summary>
    Private Function IsDarkBackground(bmp As Bitmap) As Boolean
        Dim darkCount As Integer = 0
        Dim lightCount As Integer = 0

        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim pixels(bytes - 1) As Byte
        Marshal.Copy(bmpData.Scan0, pixels, 0, bytes)
        bmp.UnlockBits(bmpData)

        For i As Integer = 0 To pixels.Length - 1 Step 3
            If pixels(i) < 128 Then darkCount += 1 Else lightCount += 1
        Next

        Return (darkCount > lightCount)
    End Function

    ''' <summary>
    ''' Replaces every byte with 255 minus itself, swapping black and white in place on the locked
    ''' bits.
    ''' </summary>
    Public Sub InvertColors(ByRef bmp As Bitmap)
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp.LockBits(rect, ImageLockMode.ReadWrite, bmp.PixelFormat)

        Dim bytes As Integer = Math.Abs(bmpData.Stride) * bmp.Height
        Dim rgbValues(bytes - 1) As Byte
        Marshal.Copy(bmpData.Scan0, rgbValues, 0, bytes)

        For i As Integer = 0 To rgbValues.Length - 1
            rgbValues(i) = CByte(255 - rgbValues(i))
        Next

        Marshal.Copy(rgbValues, 0, bmpData.Scan0, bytes)
        bmp.UnlockBits(bmpData)
    End Sub

End Module
