' Stand-in for OpenCvSharp.Extensions' BitmapConverter (no version of that package is served):
' the one member that the scan program calls.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace OpenCvSharp.Extensions
    Public NotInheritable Class BitmapConverter
        Private Sub New()
        End Sub

        ''' <summary>Copies an 8-bit Mat (grey, BGR or BGRA) into a new Bitmap.</summary>
        Public Shared Function ToBitmap(src As Global.OpenCvSharp.Mat) As Bitmap
            Using gray As New Global.OpenCvSharp.Mat
                ' Only grey needs converting; BGR and BGRA are copied from src as they are.
                Dim bgr = src
                If src.Channels() = 1 Then
                    Global.OpenCvSharp.Cv2.CvtColor(src, gray, Global.OpenCvSharp.ColorConversionCodes.GRAY2BGR)
                    bgr = gray
                End If
                Dim bmp As New Bitmap(bgr.Cols, bgr.Rows, If(bgr.Channels() = 4, PixelFormat.Format32bppArgb, PixelFormat.Format24bppRgb))
                Dim data = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.WriteOnly, bmp.PixelFormat)
                Dim row(CInt(bgr.Cols * bgr.ElemSize()) - 1) As Byte
                For y = 0 To bgr.Rows - 1
                    Marshal.Copy(bgr.Ptr(y), row, 0, row.Length)
                    Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, row.Length)
                Next
                bmp.UnlockBits(data)
                Return bmp
            End Using
        End Function
    End Class
End Namespace
