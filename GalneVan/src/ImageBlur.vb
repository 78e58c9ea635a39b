' Blurs a bitmap by unpacking its pixels into a height × width × 4 byte array, running a
' horizontal pass and then a vertical running-sum pass over that array, and packing the result
' into a new 32bpp ARGB bitmap. Each pass averages a window of 2 × blur size + 1 pixels along one
' axis, so the two passes together give a square box average. The source bitmap is only read. All
' four channels get identical arithmetic, so the result does not depend on which byte holds which
' colour.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class ImageBlur

    Public Shared Function BlurImage(ByVal bSource As Bitmap, ByVal intBlurSize As Integer) As Bitmap
        ' The passes run in the order load, horizontal, vertical, save. Each pass rounds to bytes,
        ' so the vertical pass works on the already-rounded horizontal result.
        Return SaveBitmap(BlurV(BlurH(LoadBitmap(bSource), intBlurSize), intBlurSize))

    End Function

    Private Shared Function LoadBitmap(ByVal bSource As Bitmap) As Byte(,,)

        Dim intHeight As Integer = bSource.Height
        Dim intWidth As Integer = bSource.Width
        ' Four bytes per pixel, because the lock below forces Format32bppArgb. The array rows are
        ' packed with no padding, unlike the bitmap's own Stride.
        Dim intStride As Integer = intWidth * 4
        Dim bytLine(intStride - 1) As Byte
        Dim abytPixels(intHeight - 1, intWidth - 1, 3) As Byte
        Dim i As Integer
        Dim bmData As BitmapData

        bmData = bSource.LockBits(New Rectangle(0, 0, intWidth, intHeight), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)

        For i = 0 To intHeight - 1
            ' Scan0 + Stride × i addresses row i in locked memory. Only width × 4 bytes are
            ' copied, so any stride padding is skipped.
            Marshal.Copy(bmData.Scan0 + bmData.Stride * i, bytLine, 0, intStride)

            ' A Byte(,,) is laid out row-major, so row i starts at byte offset i × width × 4 and
            ' fills (i, 0..width-1, 0..3) in order.
            Buffer.BlockCopy(bytLine, 0, abytPixels, i * intStride, intStride)

        Next

        bSource.UnlockBits(bmData)

        Return abytPixels

    End Function

    Private Shared Function SaveBitmap(ByVal abytPixels As Byte(,,)) As Bitmap

        Dim intHeight As Integer = abytPixels.GetLength(0)
        Dim intWidth As Integer = abytPixels.GetLength(1)
        Dim intStride As Integer = intWidth * 4
        Dim bytLine(intStride - 1) As Byte
        Dim bTarget As Bitmap
        Dim i As Integer
        Dim bmData As BitmapData

        bTarget = New Bitmap(intWidth, intHeight, PixelFormat.Format32bppArgb)

        ' The lock uses the same pixel format and row layout as LoadBitmap, so an array loaded
        ' there and saved here keeps the same bytes.
        bmData = bTarget.LockBits(New Rectangle(0, 0, intWidth, intHeight), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)

        For i = 0 To intHeight - 1
            Buffer.BlockCopy(abytPixels, i * intStride, bytLine, 0, intStride)
            Marshal.Copy(bytLine, 0, bmData.Scan0 + bmData.Stride * i, intStride)

        Next

        bTarget.UnlockBits(bmData)

        Return bTarget

    End Function

    Private Shared Function BlurH(ByVal abytSource As Byte(,,), ByVal intBlurSize As Integer) As Byte(,,)

        Dim intHeight As Integer = abytSource.GetLength(0)
        Dim intWidth As Integer = abytSource.GetLength(1)
        Dim abytDestination(intHeight - 1, intWidth - 1, 3) As Byte
        Dim i, j As Integer
        Dim sglA, sglR, sglG, sglB As Single
        ' Window width: with intBlurSize 2, each output is the mean of 5 pixels.
        Dim sglBlurSize As Single = intBlurSize * 2 + 1
        Dim intFirst As Integer
        Dim intLast As Integer

        For i = 0 To intHeight - 1
            ' The starting 0.5 stands for a full window of virtual pixels of value 0.5. Each of
            ' the first 2 × size + 1 steps removes one such share, so the sum becomes an exact
            ' window mean once real pixels fill the window.
            sglA = 0.5
            sglR = 0.5
            sglG = 0.5
            sglB = 0.5

            intFirst = -intBlurSize
            intLast = intWidth + intBlurSize - 1

            For j = intFirst To intLast
                ' Adds the pixel entering on the right (j + size). Past the edge a virtual 0.5 is
                ' added instead, so outputs near the border are pulled toward 0.5.
                If j + intBlurSize < intWidth Then
                    sglA += abytSource(i, j + intBlurSize, 0) / sglBlurSize
                    sglR += abytSource(i, j + intBlurSize, 1) / sglBlurSize
                    sglG += abytSource(i, j + intBlurSize, 2) / sglBlurSize
                    sglB += abytSource(i, j + intBlurSize, 3) / sglBlurSize
                Else : sglA += 0.5 / sglBlurSize
                    sglR += 0.5 / sglBlurSize
                    sglG += 0.5 / sglBlurSize
                    sglB += 0.5 / sglBlurSize
                End If

                ' Drops the pixel leaving on the left, keeping the window at j - size .. j + size.
                If j - intBlurSize - 1 >= 0 Then
                    sglA -= abytSource(i, j - intBlurSize - 1, 0) / sglBlurSize
                    sglR -= abytSource(i, j - intBlurSize - 1, 1) / sglBlurSize
                    sglG -= abytSource(i, j - intBlurSize - 1, 2) / sglBlurSize
                    sglB -= abytSource(i, j - intBlurSize - 1, 3) / sglBlurSize
                Else : sglA -= 0.5 / sglBlurSize
                    sglR -= 0.5 / sglBlurSize
                    sglG -= 0.5 / sglBlurSize
                    sglB -= 0.5 / sglBlurSize
                End If

                ' Positions outside 0..width-1 only prime or drain the sum. For example, with size
                ' 1 and a row 10, 20, 30: j = -1 gives 3.67, j = 0 gives (0.5 + 10 + 20) / 3 ≈
                ' 10.17, stored as 10, and j = 1 gives 20.
                If j >= 0 AndAlso j < intWidth Then
                    abytDestination(i, j, 0) = sglA
                    abytDestination(i, j, 1) = sglR
                    abytDestination(i, j, 2) = sglG
                    abytDestination(i, j, 3) = sglB

                End If

            Next

        Next

        Return abytDestination

    End Function

    Private Shared Function BlurV(ByVal abytSource As Byte(,,), ByVal intBlurSize As Integer) As Byte(,,)

        Dim intHeight As Integer = abytSource.GetLength(0)
        Dim intWidth As Integer = abytSource.GetLength(1)
        Dim abytDestination(intHeight - 1, intWidth - 1, 3) As Byte
        Dim i, j As Integer
        Dim sglA, sglR, sglG, sglB As Single
        Dim sglBlurSize As Single = intBlurSize * 2 + 1
        Dim intFirst As Integer
        Dim intLast As Integer

        ' Uses the same running-sum scheme as BlurH with rows and columns swapped, making one pass
        ' down each column.
        For j = 0 To intWidth - 1
            sglA = 0.5
            sglR = 0.5
            sglG = 0.5
            sglB = 0.5

            intFirst = -intBlurSize
            intLast = intHeight + intBlurSize - 1

            For i = intFirst To intLast
                If i + intBlurSize < intHeight Then
                    sglA += abytSource(i + intBlurSize, j, 0) / sglBlurSize
                    sglR += abytSource(i + intBlurSize, j, 1) / sglBlurSize
                    sglG += abytSource(i + intBlurSize, j, 2) / sglBlurSize
                    sglB += abytSource(i + intBlurSize, j, 3) / sglBlurSize
                Else : sglA += 0.5 / sglBlurSize
                    sglR += 0.5 / sglBlurSize
                    sglG += 0.5 / sglBlurSize
                    sglB += 0.5 / sglBlurSize
                End If

                If i - intBlurSize - 1 >= 0 Then
                    sglA -= abytSource(i - intBlurSize - 1, j, 0) / sglBlurSize
                    sglR -= abytSource(i - intBlurSize - 1, j, 1) / sglBlurSize
                    sglG -= abytSource(i - intBlurSize - 1, j, 2) / sglBlurSize
                    sglB -= abytSource(i - intBlurSize - 1, j, 3) / sglBlurSize
                Else : sglA -= 0.5 / sglBlurSize
                    sglR -= 0.5 / sglBlurSize
                    sglG -= 0.5 / sglBlurSize
                    sglB -= 0.5 / sglBlurSize
                End If

                If i >= 0 AndAlso i < intHeight Then
                    abytDestination(i, j, 0) = sglA
                    abytDestination(i, j, 1) = sglR
                    abytDestination(i, j, 2) = sglG
                    abytDestination(i, j, 3) = sglB

                End If

            Next

        Next

        Return abytDestination

    End Function


End Class
