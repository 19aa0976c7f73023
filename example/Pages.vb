Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports ZalveLio
Imports ZalveLio.WebComponent

''' <summary>image.aspx: ImageComp's jobs on the files posted from its form, saved under Images/.</summary>
Public Class ImagePage
    Inherits ImageComp

    ''' <summary>
    ''' Carries out at most one action per post, then always writes the form; the saved name and any
    ''' error message go HTML-encoded into the saved and error paragraphs, where the tests read
    ''' them.
    ''' </summary>
    Protected Overrides Sub Render(writer As HtmlTextWriter)
        Dim saved = "", message = ""
        Dim form = Request.Form
        Try
            ' Parsed before any action, so a position name not in the enum fails the whole post
            ' with its message; a missing field falls back to BottmRight.
            Dim position As WaterMarkPosition = [Enum].Parse(GetType(WaterMarkPosition), If(form("position"), "BottmRight"))
            Select Case form("action")
                ' Val gives 0 for an empty or non-numeric size; resizing happens only when the
                ' checkbox posts "on".
                Case "upload" : saved = UploadSingleImage(Request.Files("file"), "Images", form("resize") = "on", Val(form("size")))
                Case "any" : saved = UploadAnyFile(Request.Files("file"), "Images")
                Case "text"
                    ' Edits the already saved file under Images in place; style and colour fall
                    ' back to Bold and Black when not posted, and 5 is passed as a fixed value.
                    AddTextWatermark("Images/" & form("name"), form("text"), [Enum].Parse(GetType(FontStyle), If(form("style"), "Bold")), Val(form("size")), Color.FromName(If(form("color"), "Black")), 5, position, Val(form("opacity")))
                    ' The edited file keeps its name, so that name is echoed as saved.
                    saved = form("name")
                Case "image"
                    ' transparent is true only when its checkbox posts "on".
                    AddImageWatermark("Images/" & form("name"), "Images/" & form("mark"), 5, 100, position, form("transparent") = "on", Val(form("opacity")))
                    saved = form("name")
                ' Delete leaves saved empty; success shows as an empty error paragraph.
                Case "delete" : DeleteSingleFile("Images", form("name"))
            End Select
        Catch ex As Exception
            ' Every failure becomes the error text instead of an error response, so the form still
            ' renders.
            message = ex.Message
        End Try
        writer.Write("<html><body><h1>Images</h1><form method=""post"" enctype=""multipart/form-data"">" &
            "<select name=""action""><option>upload</option><option>any</option><option>text</option><option>image</option><option>delete</option></select> " &
            "<input type=""file"" name=""file""> <label><input type=""checkbox"" name=""resize""> resize</label> size <input name=""size"" value=""100""><br>" &
            "file name <input name=""name""> watermark image <input name=""mark""> text <input name=""text""> style <input name=""style"" value=""Bold""> colour <input name=""color"" value=""Black""><br>" &
            "position <select name=""position""><option>TopLeft</option><option>TopRight</option><option>BottomLeft</option><option>BottmRight</option><option>Center</option></select> " &
            "opacity <input name=""opacity"" value=""100""> <label><input type=""checkbox"" name=""transparent""> transparent background</label> <input type=""submit""></form>" &
            "<p id=""saved"">" & HttpUtility.HtmlEncode(saved) & "</p><p id=""error"">" & HttpUtility.HtmlEncode(message) & "</p></body></html>")
    End Sub
End Class

''' <summary>report.aspx?format=PDF|Excel|Image: the live states and a running number, exported with RDLC.</summary>
Public Class ReportPage
    Inherits Page

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        Dim format = Request.QueryString("format")
        ' Without a format only the links are written and nothing is read from the database.
        If String.IsNullOrEmpty(format) Then
            writer.Write("<html><body><h1>States report</h1><a href=""?format=PDF"">PDF</a> <a href=""?format=Excel"">Excel</a> <a href=""?format=Image"">Image</a></body></html>")
            Return
        End If
        ' The configured connection string is split into the four values the Database and
        ' RunningNo constructors take.
        Dim settings As New SqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings("ZalveLio").ConnectionString)
        Dim db As New Database.Database(settings.DataSource, settings.InitialCatalog, settings.UserID, settings.Password)
        Dim states As New DataTable
        db.dbVariable.SQLString = "SELECT State, CreateDate FROM AW_State WHERE StatusDelete = @StatusDelete ORDER BY State"
        ' TinyInt 0 selects only states not marked deleted.
        db.AddParameter("StatusDelete", SqlDbType.TinyInt, 0)
        db.FillData(states, "States", Database.Database.SQLCommandType.NormalString)
        ' A number is taken on every export request, so each download uses up one from the daily
        ' counter kept under this run type.
        Dim number = New RunningNo.RunningNo(settings.DataSource, settings.InitialCatalog, settings.UserID, settings.Password).GetNewRunningNumResetOnDate("STATES REPORT")
        ' The report name States becomes the download name, e.g. States.pdf.
        Dim report As New RDLC.RDLC(Server.MapPath("~/States.rdlc"), "States")
        report.AddDatabase(states)
        report.AddParameter("RunningNo", number)
        ' The format must match an ExportTypeFormat name such as the linked PDF, Excel or Image;
        ' anything else throws here, since this Render has no Catch.
        report.ExportReport([Enum].Parse(GetType(RDLC.RDLC.ExportTypeFormat), format), Context)
    End Sub
End Class

''' <summary>listings.aspx?min=...&amp;max=...: the sale properties in that price range.</summary>
Public Class ListingsPage
    Inherits Page

    Private Function Price(name As String) As Long?
        ' A missing or empty value gives no bound; anything else goes through CLng, which throws
        ' when it is not a number.
        Return If(String.IsNullOrEmpty(Request.QueryString(name)), New Long?(), CLng(Request.QueryString(name)))
    End Function

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        writer.Write("<html><body><h1>Sale properties</h1><ul>")
        Using db As New Teldavel.Data.teldavelEntities()
            ' Max is passed before min in the procedure's argument order; every other argument is
            ' Nothing.
            For Each p In db.GetSaleProperty(Nothing, Price("max"), Price("min"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The heading is HTML-encoded and the price written with two decimals.
                writer.Write("<li>" & HttpUtility.HtmlEncode(p.LongHeading) & ": " & p.SalePrice.ToString("0.00") & "</li>")
            Next
        End Using
        writer.Write("</ul></body></html>")
    End Sub
End Class
