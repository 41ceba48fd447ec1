' Stand-in for the outside document module DocumentScanForm.DS.vvv: finds light paper documents
' on a darker background with OpenCvSharp and cuts each one out with its perspective straightened.
Imports OpenCvSharp

Namespace DocumentScan
    Public Class DocumentScanClass
        ''' <summary>The capture size that the scan program works in.</summary>
        Public Property currentImageSize As System.Drawing.Size
        ''' <summary>Each document's bounding box in image pixels.</summary>
        Public Property area As New List(Of System.Drawing.Rectangle)
        ''' <summary>Each document's four corners relative to its box: top left, top right, bottom right, bottom left.</summary>
        Public Property cutArea As New List(Of Point2f())

        Public Function GetImageArea(image As Mat) As Boolean
            area = New List(Of System.Drawing.Rectangle)
            cutArea = New List(Of Point2f())
            Dim imageArea = image.Width * image.Height
            Using gray As New Mat, binary As New Mat
                Cv2.CvtColor(image, gray, ColorConversionCodes.BGR2GRAY)
                Cv2.GaussianBlur(gray, gray, New OpenCvSharp.Size(5, 5), 0)
                Cv2.Threshold(gray, binary, 0, 255, ThresholdTypes.Binary Or ThresholdTypes.Otsu)
                Dim contours As Point()() = Nothing
                Dim hierarchy As HierarchyIndex() = Nothing
                Cv2.FindContours(binary, contours, hierarchy, RetrievalModes.External, ContourApproximationModes.ApproxSimple)
                For Each contour In contours
                    Dim size = Cv2.ContourArea(contour)
                    ' Specks and a background that fills the whole picture are not documents.
                    If size < imageArea * 0.01 OrElse size > imageArea * 0.9 Then Continue For
                    Dim approx = Cv2.ApproxPolyDP(contour, 0.02 * Cv2.ArcLength(contour, True), True)
                    Dim corners = If(approx.Length = 4,
                        approx.Select(Function(p) New Point2f(p.X, p.Y)).ToArray(),
                        Cv2.MinAreaRect(contour).Points())
                    corners = OrderCorners(corners)
                    Dim box = Cv2.BoundingRect(corners)
                    area.Add(New System.Drawing.Rectangle(box.X, box.Y, box.Width, box.Height))
                    cutArea.Add(corners.Select(Function(p) New Point2f(p.X - box.X, p.Y - box.Y)).ToArray())
                Next
            End Using
            Return area.Count > 0
        End Function

        ''' <summary>Cuts document no (-1: the whole picture) out of image and, when isWrite, saves it in outputPath.</summary>
        Public Sub ImageCut(image As Mat, no As Integer, isWrite As Boolean, outputPath As String)
            Using result As New Mat
                If no = -1 Then
                    image.CopyTo(result)
                Else
                    Dim box = area(no)
                    Dim source = cutArea(no).Select(Function(p) New Point2f(p.X + box.X, p.Y + box.Y)).ToArray()
                    Dim width = CInt(Math.Max(source(0).DistanceTo(source(1)), source(3).DistanceTo(source(2))))
                    Dim height = CInt(Math.Max(source(0).DistanceTo(source(3)), source(1).DistanceTo(source(2))))
                    Dim target = {New Point2f(0, 0), New Point2f(width - 1, 0), New Point2f(width - 1, height - 1), New Point2f(0, height - 1)}
                    Using transform = Cv2.GetPerspectiveTransform(source, target)
                        Cv2.WarpPerspective(image, result, transform, New OpenCvSharp.Size(width, height))
                    End Using
                End If
                If isWrite Then
                    Cv2.ImWrite(NewFileName(outputPath), result)
                End If
            End Using
        End Sub

        Private Shared Function NewFileName(outputPath As String) As String
            Dim stamp = DateTime.Now.ToString("yyyyMMddHHmmss")
            Dim number = 1
            Do
                Dim fileName = IO.Path.Combine(outputPath, String.Format("{0}_{1:000}.jpg", stamp, number))
                If Not IO.File.Exists(fileName) Then Return fileName
                number += 1
            Loop
        End Function

        ''' <summary>Top left has the smallest x+y, bottom right the largest; top right the smallest y-x.</summary>
        Private Shared Function OrderCorners(corners As Point2f()) As Point2f()
            Dim bySum = corners.OrderBy(Function(p) p.X + p.Y).ToArray()
            Dim byDiff = corners.OrderBy(Function(p) p.Y - p.X).ToArray()
            Return {bySum(0), byDiff(0), bySum(3), byDiff(3)}
        End Function
    End Class
End Namespace
