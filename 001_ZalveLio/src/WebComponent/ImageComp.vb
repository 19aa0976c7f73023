Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO

Namespace WebComponent
    Public Class ImageComp
        Inherits System.Web.UI.Page
        Public Enum WaterMarkPosition
            TopLeft = 0
            TopRight = 1
            BottomLeft = 2
            BottmRight = 3
            Center = 4
        End Enum
        'Extensions the web server runs as code, refused by UploadAnyFile
        Private Shared ReadOnly ServerCodeExtensions() As String = {".asp", ".aspx", ".asmx", ".ashx", ".asax", ".ascx", ".axd", ".master", ".svc", ".cshtml", ".vbhtml", ".php"}

        'Upload the Image
        Public Function UploadSingleImage(ByVal _PostedFile As System.Web.HttpPostedFile, _
                                               ByVal ImgDirectory As String, _
                                                ByVal WithResize As Boolean, _
                                              ByVal ResizeValue As Integer) As String
            'check if a bitmap
            Dim PostedBitMap As Bitmap = BitmapTypeCheck(_PostedFile)
            'set the directory
            'the complete directory
            Dim strDirectory = Server.MapPath("~/")
            If Not strDirectory.EndsWith(Path.DirectorySeparatorChar) Then strDirectory &= Path.DirectorySeparatorChar
            Dim _Directory As String = strDirectory & ImgDirectory & Path.DirectorySeparatorChar
            'check if the directory exist
            If Not Directory.Exists(_Directory) Then Directory.CreateDirectory(_Directory)
            'Set the FileName Automatically by guid
            Dim FileName As String = Guid.NewGuid().ToString

            'save the Image
            'save as jpeg
            Dim ImageEncoder As ImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)
            Dim encoder_params As New EncoderParameters(1)
            encoder_params.Param(0) = New EncoderParameter(Encoder.Quality, 100L)
            If WithResize = True Then
                Dim ResizedBitMap As Bitmap = ChangeSize(PostedBitMap, ResizeValue, False)
                ResizedBitMap.Save(_Directory & FileName & ".jpg", ImageEncoder, encoder_params)
                ResizedBitMap.Dispose()
            Else
                PostedBitMap.Save(_Directory & FileName & ".jpg", ImageEncoder, encoder_params)
            End If
            PostedBitMap.Dispose()
            Return FileName & ".jpg"

        End Function


        Public Function UploadAnyFile(ByVal _PostedFile As System.Web.HttpPostedFile, ByVal DirectorytoUpload As String) As String
            'the complete directory
            Dim strDirectory = Server.MapPath("~/")
            If Not strDirectory.EndsWith(Path.DirectorySeparatorChar) Then strDirectory &= Path.DirectorySeparatorChar
            Dim _Directory As String = strDirectory & DirectorytoUpload & Path.DirectorySeparatorChar
            'check if the directory exist
            If Not Directory.Exists(_Directory) Then Directory.CreateDirectory(_Directory)
            'Set the FileName Automatically by guid
            Dim FileName As String = Guid.NewGuid().ToString
            Dim ext As String = Path.GetExtension(_PostedFile.FileName)
            If Array.IndexOf(ServerCodeExtensions, ext.ToLowerInvariant()) >= 0 Then
                Throw New ApplicationException("Sorry, this file type is not allowed.")
            End If
            'saved the file
            _PostedFile.SaveAs(_Directory & FileName & ext)
            Return FileName & ext

        End Function

        Public Sub DeleteSingleFile(ByVal Directory As String, ByVal FileName As String)
            'the complete directory
            Dim strDirectory = Server.MapPath("~/")
            If Not strDirectory.EndsWith(Path.DirectorySeparatorChar) Then strDirectory &= Path.DirectorySeparatorChar
            Dim _Directory As String = strDirectory & Directory & Path.DirectorySeparatorChar

            Dim info As New FileInfo(_Directory & FileName)
            If info.Exists Then
                File.Delete(_Directory & FileName)
            End If
        End Sub
        Public Sub AddImageWatermark(ByVal ImageURL As String, ByVal WaterMarkImageURL As String, ByVal SpaceFromEdgePixel As Integer, ByVal PercentageOfWaterMarkImageResize As Integer, ByVal Position As WaterMarkPosition, ByVal WaterMarkImageTransparentBackground As Boolean, ByVal WaterMarkOpasity As Integer)
            ' Supports wmark persentages
            'Get Full Directory
            Dim strDirectory = Server.MapPath("~/")
            If Not strDirectory.EndsWith(Path.DirectorySeparatorChar) Then strDirectory &= Path.DirectorySeparatorChar

            'Get the Original Picture and The Watermark Picture
            'The file is read into memory, so it is not held open, and the bitmap keeps its stream until both are disposed
            Dim fs As New MemoryStream(File.ReadAllBytes(strDirectory & ImageURL))
            Dim b As Bitmap = Image.FromStream(fs)

            'Height and Widht of picture
            Dim OrgImgHeight As Integer = b.Height
            Dim OrgImgWidth As Integer = b.Width

            Dim bwmark As Bitmap = Nothing
            Dim gr As Graphics = Nothing
            Dim imgAttributes As New ImageAttributes
            Try
                bwmark = New Bitmap(strDirectory & WaterMarkImageURL)
                gr = Graphics.FromImage(b)
                Dim WMimgHeight As Integer = bwmark.Height
                Dim WMimgWidth As Integer = bwmark.Width

                Dim ImageEncoder As ImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)
                Dim encoder_params As New EncoderParameters(1)
                encoder_params.Param(0) = New EncoderParameter(Encoder.Quality, 100L)

                'if The WaterMark Background is Transparent
                If WaterMarkImageTransparentBackground = True Then
                    Dim colorTransparent As Color = bwmark.GetPixel(0, 0)
                    imgAttributes.SetColorKey(colorTransparent, colorTransparent)
                Else
                    Dim matrix As New ColorMatrix
                    matrix.Matrix33 = WaterMarkOpasity / 100
                    imgAttributes.SetColorMatrix(matrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                End If

                gr.InterpolationMode = InterpolationMode.HighQualityBicubic
                gr.SmoothingMode = SmoothingMode.HighQuality
                gr.PixelOffsetMode = PixelOffsetMode.HighQuality
                gr.CompositingQuality = CompositingQuality.HighQuality

                'For Placing Image
                Dim DrawRectangle As Rectangle
                If Position = WaterMarkPosition.TopLeft Then
                    DrawRectangle = New Rectangle(SpaceFromEdgePixel, SpaceFromEdgePixel, WMimgWidth * (PercentageOfWaterMarkImageResize / 100), WMimgHeight * (PercentageOfWaterMarkImageResize / 100))
                ElseIf Position = WaterMarkPosition.TopRight Then
                    DrawRectangle = New Rectangle(OrgImgWidth - SpaceFromEdgePixel - WMimgWidth * (PercentageOfWaterMarkImageResize / 100), SpaceFromEdgePixel, WMimgWidth * (PercentageOfWaterMarkImageResize / 100), WMimgHeight * (PercentageOfWaterMarkImageResize / 100))
                ElseIf Position = WaterMarkPosition.BottomLeft Then
                    DrawRectangle = New Rectangle(SpaceFromEdgePixel, OrgImgHeight - WMimgHeight * (PercentageOfWaterMarkImageResize / 100) - SpaceFromEdgePixel, WMimgWidth * (PercentageOfWaterMarkImageResize / 100), WMimgHeight * (PercentageOfWaterMarkImageResize / 100))
                ElseIf Position = WaterMarkPosition.BottmRight Then
                    DrawRectangle = New Rectangle(OrgImgWidth - SpaceFromEdgePixel - WMimgWidth * (PercentageOfWaterMarkImageResize / 100), OrgImgHeight - WMimgHeight * (PercentageOfWaterMarkImageResize / 100) - SpaceFromEdgePixel, WMimgWidth * (PercentageOfWaterMarkImageResize / 100), WMimgHeight * (PercentageOfWaterMarkImageResize / 100))
                ElseIf Position = WaterMarkPosition.Center Then
                    DrawRectangle = New Rectangle(OrgImgWidth / 2 - SpaceFromEdgePixel - WMimgWidth * (PercentageOfWaterMarkImageResize / 100) / 2, OrgImgHeight / 2 - SpaceFromEdgePixel - WMimgHeight * (PercentageOfWaterMarkImageResize / 100) / 2, WMimgWidth * (PercentageOfWaterMarkImageResize / 100), WMimgHeight * (PercentageOfWaterMarkImageResize / 100))

                End If

                'Draw the WaterMark Image to the original Picture
                gr.DrawImage(bwmark, DrawRectangle, 0, 0, WMimgWidth, WMimgHeight, GraphicsUnit.Pixel, imgAttributes)

                'Saved beside the original first, so a failed save leaves the original in place
                b.Save(strDirectory & ImageURL & ".tmp", ImageEncoder, encoder_params)
                File.Delete(strDirectory & ImageURL)
                File.Move(strDirectory & ImageURL & ".tmp", strDirectory & ImageURL)
            Finally
                If gr IsNot Nothing Then gr.Dispose()
                imgAttributes.Dispose()
                If bwmark IsNot Nothing Then bwmark.Dispose()
                b.Dispose()
                fs.Close()
            End Try
        End Sub
        Public Sub AddTextWatermark(ByVal ImageURL As String, ByVal WatermarkText As String, ByVal WaterMarkFontSytle As FontStyle, ByVal FontSize As Integer, ByVal FontColor As Color, ByVal SpaceFromEdgePixel As Integer, ByVal Position As WaterMarkPosition, ByVal WaterMarkOpasity As Integer)
            'Get Full Directory
            Dim strDirectory = Server.MapPath("~/")
            If Not strDirectory.EndsWith(Path.DirectorySeparatorChar) Then strDirectory &= Path.DirectorySeparatorChar
            Dim fs As New MemoryStream(File.ReadAllBytes(strDirectory & ImageURL))
            Dim Image As Bitmap = Bitmap.FromStream(fs)

            Dim Font As New Font("Arial", FontSize, WaterMarkFontSytle, GraphicsUnit.Pixel)
            Dim WaterMarkTextColor As Color = Color.FromArgb(WaterMarkOpasity, FontColor)
            Dim SolidTextBrush As Brush = New SolidBrush(WaterMarkTextColor)

            'For Placing Text
            Dim DrawPoint As New Point
            Dim ImageEncoder As ImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)
            Dim encoder_params As New EncoderParameters(1)
            encoder_params.Param(0) = New EncoderParameter(Encoder.Quality, 100L)
            If Position = WaterMarkPosition.TopLeft Then
                DrawPoint = New Point(SpaceFromEdgePixel, SpaceFromEdgePixel)
            ElseIf Position = WaterMarkPosition.TopRight Then
                'WatermarkText.Length * FontSize =Text Witdh
                DrawPoint = New Point(Image.Width - SpaceFromEdgePixel - FontSize * WatermarkText.Length, SpaceFromEdgePixel)
            ElseIf Position = WaterMarkPosition.BottomLeft Then
                DrawPoint = New Point(SpaceFromEdgePixel, Image.Height - FontSize - SpaceFromEdgePixel)
            ElseIf Position = WaterMarkPosition.BottmRight Then
                DrawPoint = New Point(Image.Width - SpaceFromEdgePixel - FontSize * WatermarkText.Length, Image.Height - FontSize - SpaceFromEdgePixel)
            ElseIf Position = WaterMarkPosition.Center Then
                DrawPoint = New Point(Image.Width / 2 - SpaceFromEdgePixel - FontSize * WatermarkText.Length / 2, Image.Height / 2 - SpaceFromEdgePixel - FontSize / 2)

            End If
            Dim GR As Graphics = Nothing
            Try
                GR = Graphics.FromImage(Image)
                GR.DrawString(WatermarkText, Font, SolidTextBrush, DrawPoint)
                'Saved beside the original first, so a failed save leaves the original in place
                Image.Save(strDirectory & ImageURL & ".tmp", ImageEncoder, encoder_params)
                IO.File.Delete(strDirectory & ImageURL)
                IO.File.Move(strDirectory & ImageURL & ".tmp", strDirectory & ImageURL)
            Finally
                Image.Dispose()
                If GR IsNot Nothing Then GR.Dispose()
                Font.Dispose()
                SolidTextBrush.Dispose()
                fs.Close()
            End Try
        End Sub
        'Private Method
        Private Shared Function BitmapTypeCheck(ByVal PostedFile As System.Web.HttpPostedFile) As Bitmap
            Dim bmpPostedPicture As Bitmap = Nothing

            If PostedFile.ContentType.StartsWith("image") Then
                Try
                    bmpPostedPicture = New Bitmap(PostedFile.InputStream)
                Catch e As ArgumentException
                    If bmpPostedPicture IsNot Nothing Then bmpPostedPicture.Dispose()
                    ' It is possible that ASP will accept a file as "image" but GDI+ will not

                    Throw New ApplicationException("Sorry, this is not an image file.<BR>" & _
                        "Please use an image file instead.")
                End Try
            Else
                ' Neither GDI+ nor ASP could decipher the file, so we know that
                ' it definitely is not an acceptable image file

                Throw New ApplicationException("Sorry, this is not an image file.<BR>" & _
                        "Please use an image file instead.")
            End If

            Return bmpPostedPicture
        End Function

        Private Shared Function ChangeSize(ByVal SourceBitmap As Bitmap, ByVal Length As Integer, ByVal JustWidth As Boolean) As Bitmap
            Dim w As Integer = SourceBitmap.Width
            Dim h As Integer = SourceBitmap.Height
            Dim Ratio As Double
            If JustWidth = True Then
                ' First figure out if the scaling is necessary
                If SourceBitmap.Width > Length Then
                    w = Length
                    Ratio = w / SourceBitmap.Width
                    h = SourceBitmap.Height * Ratio
                End If
            Else
                If SourceBitmap.Width > Length AndAlso SourceBitmap.Width >= SourceBitmap.Height Then
                    ' Width is the greater value, so it gets the length
                    w = Length
                    ' Get the ratio so we can calculate the height
                    Ratio = w / SourceBitmap.Width
                    ' Now multiply the ratio by the height to scale it
                    h = SourceBitmap.Height * Ratio
                ElseIf SourceBitmap.Height > Length AndAlso SourceBitmap.Height >= SourceBitmap.Width Then
                    ' Height is the greater value, so it gets the length
                    h = Length
                    ' Get the ratio so we can calculate the width
                    Ratio = h / SourceBitmap.Height
                    ' Now multiply the ratio by the width to scale it
                    w = SourceBitmap.Width * Ratio
                End If
            End If
            ' Setup the position where the resized image will be placed
            Dim DestX As Integer = 0
            Dim DestY As Integer = 0

            ' Create the Bitmap that will be returned.
            Dim bmp As New Bitmap(w, h)
            ' Create a Graphics object to modify the Bitmap image file
            Dim g As Graphics = Graphics.FromImage(bmp)
            ' The setting that will create the best looking resized image
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            ' We dont want a "tiny" picture to be blured, so we use this
            g.SmoothingMode = SmoothingMode.HighQuality
            ' When drawing the image use actual pixels in the original image, not infringing into any adjacent pixels
            g.PixelOffsetMode = PixelOffsetMode.HighQuality
            ' Maximize the presentation quality for compositing images
            g.CompositingQuality = CompositingQuality.HighQuality
            ' Draw the Image from the original onto the new bitmap with the new dimension
            g.DrawImage(SourceBitmap, DestX, DestY, w, h)
            g.Dispose()

            ' Return the bitmap with changed dimensions
            Return bmp
        End Function

        Private Shared Function GetEncoderInfo(ByVal format As ImageFormat) As ImageCodecInfo
            'Common Method for gettin ImageEncoderInfo
            Dim j As Integer
            Dim encoders() As ImageCodecInfo

            encoders = ImageCodecInfo.GetImageEncoders()

            j = 0
            While j < encoders.Length
                If encoders(j).FormatID = format.Guid Then
                    Return encoders(j)
                End If
                j = j + 1
            End While
            Return Nothing
        End Function
    End Class
End Namespace
