Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>ImageComp as the example site's image page runs it, over HTTP.</summary>
Public Class ImageCompTests
    ''' <summary>
    ''' Resolves five folders up from the test output to the example site's Images folder, where the
    ''' site saves its files, so the tests read results straight from disk.
    ''' </summary>
    Private Shared ReadOnly Images As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../example/Images"))

    ''' <summary>
    ''' Builds a solid-colour PNG in memory; ToArray copies the bytes before the Using block
    ''' disposes the bitmap, graphics and stream.
    ''' </summary>
    Private Shared Function Png(width As Integer, height As Integer, color As Color) As Byte()
        Using picture As New Bitmap(width, height), g = Graphics.FromImage(picture), stream As New MemoryStream
            g.Clear(color)
            picture.Save(stream, ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>Posts the image page's form; returns the saved file name and the error message it shows.</summary>
    Private Shared Function Post(file As Byte(), fileName As String, contentType As String, ParamArray fields As String()) As String()
        Using content As New MultipartFormDataContent
            ' fields come in name, value pairs: even indexes are names and odd ones values, so
            ' "action", "upload" posts action=upload; an odd count would index past the end.
            For i = 0 To fields.Length - 1 Step 2
                content.Add(New StringContent(fields(i + 1)), fields(i))
            Next
            ' Nothing sends only the fields, for actions that work on files already saved under
            ' Images.
            If file IsNot Nothing Then
                Dim part As New ByteArrayContent(file)
                part.Headers.ContentType = New MediaTypeHeaderValue(contentType)
                ' The part name "file" is what the page reads through Request.Files("file").
                content.Add(part, "file", fileName)
            End If
            Dim html = Site.PostAsync("image.aspx", content).Result.Content.ReadAsStringAsync().Result
            ' Index 0 is the text of the saved paragraph and index 1 the HTML-decoded text of the
            ' error paragraph; the page encodes both, and a missing match gives "".
            Return {Regex.Match(html, "<p id=""saved"">(.*?)</p>").Groups(1).Value, WebUtility.HtmlDecode(Regex.Match(html, "<p id=""error"">(.*?)</p>").Groups(1).Value)}
        End Using
    End Function

    Private Shared Function Saved(name As String) As Bitmap
        ' Loading from a copy of the bytes keeps the Bitmap from holding the file open, so later
        ' posts can still rewrite or delete it.
        Return New Bitmap(New MemoryStream(File.ReadAllBytes(Path.Combine(Images, name))))
    End Function

    Private Shared Function Upload(width As Integer, height As Integer, color As Color) As String
        Return Post(Png(width, height, color), "picture.png", "image/png", "action", "upload")(0)
    End Function

    <Fact>
    Public Sub UploadSingleImage_SavesAJpegUnderANewGuid_ResizedOrNot()
        ' A 400x200 picture with resize on and size 100 comes back 100x50, so the width is limited
        ' to size and the 2:1 ratio is kept.
        Dim resized = Post(Png(400, 200, Color.White), "wide.png", "image/png", "action", "upload", "resize", "on", "size", "100")(0)
        ' The name is a 36-character GUID plus .jpg even though a PNG was sent.
        Assert.Matches("^[0-9a-f-]{36}\.jpg$", resized)
        Using picture = Saved(resized)
            Assert.Equal(ImageFormat.Jpeg, picture.RawFormat)
            Assert.Equal(New Size(100, 50), picture.Size)
        End Using
        Dim kept = Upload(400, 200, Color.White)
        ' Each upload gets its own new name.
        Assert.NotEqual(resized, kept)
        Using picture = Saved(kept)
            Assert.Equal(New Size(400, 200), picture.Size)
        End Using
    End Sub

    <Fact>
    Public Sub UploadSingleImage_RefusesWhatIsNotAnImage()
        ' Text bytes under the upload action save nothing and report the refusal in the error
        ' paragraph.
        Dim refused = Post(System.Text.Encoding.UTF8.GetBytes("plain text"), "notes.txt", "text/plain", "action", "upload")
        Assert.Equal("", refused(0))
        Assert.Contains("not an image file", refused(1))
    End Sub

    <Fact>
    Public Sub UploadAnyFile_KeepsTheExtensionAndTheBytes_AndDeleteSingleFileRemovesIt()
        Dim bytes = System.Text.Encoding.UTF8.GetBytes("minutes of the meeting")
        ' The any action keeps the sent extension and writes the bytes unchanged.
        Dim name = Post(bytes, "minutes.txt", "text/plain", "action", "any")(0)
        Assert.Matches("^[0-9a-f-]{36}\.txt$", name)
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(Images, name)))
        ' The upper-case ASPX extension is refused too, so the check does not depend on case.
        Dim refused = Post(bytes, "minutes.ASPX", "text/plain", "action", "any")
        Assert.Equal("", refused(0))
        Assert.Contains("not allowed", refused(1))

        ' A second file shows that delete removes only the named one.
        Dim other = Post(bytes, "other.txt", "text/plain", "action", "any")(0)
        Assert.Equal("", Post(Nothing, "", "", "action", "delete", "name", name)(1))
        Assert.False(File.Exists(Path.Combine(Images, name)))
        ' Deleting a name that no longer exists still reports no error.
        Assert.Equal("", Post(Nothing, "", "", "action", "delete", "name", name)(1))
        Assert.True(File.Exists(Path.Combine(Images, other)))
    End Sub

    ''' <summary>
    ''' The loose thresholds let JPEG re-encoding shift the colours a little without failing the
    ''' checks.
    ''' </summary>
    Private Shared Function IsRed(c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80
    End Function

    Private Shared Function IsWhite(c As Color) As Boolean
        Return c.R > 235 AndAlso c.G > 235 AndAlso c.B > 235
    End Function

    <Fact>
    Public Sub AddImageWatermark_MarksOnlyItsCorner()
        ' Uploaded with the any action, the mark stays a 50x50 red PNG.
        Dim mark = Post(Png(50, 50, Color.Red), "mark.png", "image/png", "action", "any")(0)
        Dim bottomRight = Upload(400, 200, Color.White), topLeft = Upload(400, 200, Color.White)
        ' BottmRight is the enum name as the page's position list has it. Point 370,170 is 30
        ' pixels in from the right and bottom edges, inside a 50-pixel mark in that corner, while
        ' 30,30 lies in the opposite corner.
        Assert.Equal("", Post(Nothing, "", "", "action", "image", "name", bottomRight, "mark", mark, "position", "BottmRight", "opacity", "100")(1))
        Assert.Equal("", Post(Nothing, "", "", "action", "image", "name", topLeft, "mark", mark, "position", "TopLeft", "opacity", "100")(1))
        Using picture = Saved(bottomRight)
            Assert.True(IsRed(picture.GetPixel(370, 170)))
            Assert.True(IsWhite(picture.GetPixel(30, 30)))
        End Using
        Using picture = Saved(topLeft)
            Assert.True(IsRed(picture.GetPixel(30, 30)))
            Assert.True(IsWhite(picture.GetPixel(370, 170)))
        End Using
    End Sub

    <Fact>
    Public Sub AddTextWatermark_DrawsTheTextWhereItsPositionSays()
        Dim name = Upload(400, 200, Color.White)
        ' Blue text at size 40 and opacity 255 in the top-left corner.
        Assert.Equal("", Post(Nothing, "", "", "action", "text", "name", name, "text", "HELLO", "size", "40", "color", "Blue", "position", "TopLeft", "opacity", "255", "style", "Bold")(1))
        Using picture = Saved(name)
            ' Range(start, count) scans x 5 to 154 and y 5 to 44 for any pixel whose blue exceeds
            ' red by more than 100, which a white pixel cannot do but blue text does.
            Dim drawn = Enumerable.Range(5, 150).Any(Function(x) Enumerable.Range(5, 40).Any(Function(y) picture.GetPixel(x, y).B > picture.GetPixel(x, y).R + 100))
            Assert.True(drawn)
            ' The far corner stays white, so the text was drawn near its position only.
            Assert.True(IsWhite(picture.GetPixel(380, 180)))
        End Using
    End Sub
End Class
