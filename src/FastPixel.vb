Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Pixel access through LockBits: Lock copies the bitmap's pixels into an array, GetPixel and
''' SetPixel work on that copy, and Unlock(True) writes it back into the bitmap.
''' </summary>
Class FastPixel
    Private ReadOnly Bitmap As Bitmap
    Private Data As BitmapData
    Private Pixels() As Byte

    Public Sub New(ByVal bitmap As Bitmap)
        Me.Bitmap = bitmap
    End Sub

    Public Sub Lock()
        Data = Bitmap.LockBits(New Rectangle(0, 0, Bitmap.Width, Bitmap.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        ReDim Pixels(Data.Stride * Bitmap.Height - 1)
        Marshal.Copy(Data.Scan0, Pixels, 0, Pixels.Length)
    End Sub

    Public Sub Unlock(ByVal save As Boolean)
        If save Then Marshal.Copy(Pixels, 0, Data.Scan0, Pixels.Length)
        Bitmap.UnlockBits(Data)
    End Sub

    ' Each pixel is four bytes in the order blue, green, red, alpha.
    Public Function GetPixel(ByVal x As Integer, ByVal y As Integer) As Color
        Dim i As Integer = y * Data.Stride + x * 4
        Return Color.FromArgb(Pixels(i + 3), Pixels(i + 2), Pixels(i + 1), Pixels(i))
    End Function

    Public Sub SetPixel(ByVal x As Integer, ByVal y As Integer, ByVal c As Color)
        Dim i As Integer = y * Data.Stride + x * 4
        Pixels(i) = c.B
        Pixels(i + 1) = c.G
        Pixels(i + 2) = c.R
        Pixels(i + 3) = c.A
    End Sub
End Class
