Imports System.IO
Imports System.Web
Imports Xunit

Public Class RDLCTests
    ''' <summary>Captures what ASP.NET sends for one request, as the host would.</summary>
    Friend Class CapturedRequest
        Inherits Hosting.SimpleWorkerRequest
        ''' <summary>
        ''' Case-insensitive keys let the checks look up Content-Type and content-disposition
        ''' whatever casing ASP.NET used when sending them.
        ''' </summary>
        Public ReadOnly Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Body As New MemoryStream

        Public Sub New()
            ' The temp folder serves as the physical application path; TextWriter.Null is the base
            ' class's output, left unused because the overrides below capture headers and body.
            MyBase.New("/", Path.GetTempPath(), "report.aspx", "", TextWriter.Null)
        End Sub

        Public Overrides Sub SendKnownResponseHeader(index As Integer, value As String)
            ' Known headers arrive as an index; GetKnownResponseHeaderName turns it into the
            ' header name.
            Headers(GetKnownResponseHeaderName(index)) = value
        End Sub

        Public Overrides Sub SendUnknownResponseHeader(name As String, value As String)
            Headers(name) = value
        End Sub

        Public Overrides Sub SendResponseFromMemory(data As Byte(), length As Integer)
            ' Only the first length bytes of data are valid, so only those are appended.
            Body.Write(data, 0, length)
        End Sub
    End Class

    ''' <summary>
    ''' Builds a report named Monthly over a two-row Sales table with Month and Branch parameters;
    ''' the name becomes the download file name, as in Monthly.pdf.
    ''' </summary>
    Private Shared Function NewReport(definitionPath As String) As RDLC.RDLC
        Dim table As New DataTable("Sales")
        table.Columns.Add("Item")
        table.Columns.Add("Amount", GetType(Integer))
        table.Rows.Add("Shophouse", 120)
        table.Rows.Add("Condo", 80)
        Dim report As New RDLC.RDLC(definitionPath, "Monthly")
        report.AddDatabase(table)
        report.AddParameter("Month", "June")
        report.AddParameter("Branch", "KL")
        Return report
    End Function

    <Fact>
    Public Sub ExportReport_AsPdf_WritesTheRenderedFileAsAnAttachment()
        Dim definition = Path.GetTempFileName()
        ' A minimal definition file so the path exists; the checks look only at the parameter
        ' lines and tab-separated rows in the body.
        File.WriteAllText(definition, "<Report />")
        Dim request As New CapturedRequest
        ' Wrapping the captured request in an HttpContext sends the export's headers and body into
        ' memory.
        NewReport(definition).ExportReport(RDLC.RDLC.ExportTypeFormat.PDF, New HttpContext(request))

        ' StartsWith allows a charset after the media type.
        Assert.StartsWith("application/pdf", request.Headers("Content-Type"))
        Assert.Equal("attachment;filename=Monthly.pdf", request.Headers("content-disposition"))
        Dim body = Text.Encoding.UTF8.GetString(request.Body.ToArray())
        Assert.Contains("Parameter Month = June", body)
        Assert.Contains("Parameter Branch = KL", body)
        Assert.Contains("Shophouse" & vbTab & "120", body)
        Assert.Contains("Condo" & vbTab & "80", body)
    End Sub

    <Fact>
    Public Sub ReportPage_ExportsTheRowsAndTheRunningNumberInEachFormat()
        ' A unique state name lets the body check find this row among any others in AW_State.
        Dim state = UniqueName("State ")
        Dim db = NewDatabase()
        ' StatusDelete 0 matches the page's filter, so the new row is exported.
        db.dbVariable.SQLString = "INSERT INTO AW_State (StateId, State, CreateDate, StatusDelete) VALUES (@StateId, @State, @CreateDate, 0)"
        db.AddParameter("StateId", SqlDbType.UniqueIdentifier, Guid.NewGuid())
        db.AddParameter("State", SqlDbType.NVarChar, state)
        db.AddParameter("CreateDate", SqlDbType.DateTime, Today)
        db.ExecuteQuery()
        Dim number As Integer = 0
        ' Each tuple is the format name, the expected media type and the file extension.
        For Each export In {("PDF", "application/pdf", "pdf"), ("Excel", "application/vnd.ms-excel", "xls"), ("Image", "image/jpeg", "jpg")}
            Dim response = Site.GetAsync("report.aspx?format=" & export.Item1).Result
            Assert.Equal(export.Item2, response.Content.Headers.ContentType.MediaType)
            Assert.Equal("attachment", response.Content.Headers.ContentDisposition.DispositionType)
            Assert.Equal("States." & export.Item3, response.Content.Headers.ContentDisposition.FileName)
            Dim body = response.Content.ReadAsStringAsync().Result
            Assert.Contains(state & vbTab, body)
            ' The page takes a new number on every request, so the three exports must show
            ' consecutive numbers, e.g. 7, 8, 9; the first only sets the baseline.
            Dim shown = CInt(Text.RegularExpressions.Regex.Match(body, "Parameter RunningNo = (\d+)").Groups(1).Value)
            If number > 0 Then Assert.Equal(number + 1, shown)
            number = shown
        Next
    End Sub

    <Fact>
    Public Sub ExportReport_WithAMissingDefinition_Fails()
        ' A random GUID name points at a file that does not exist; ThrowsAny also accepts
        ' subclasses such as FileNotFoundException.
        Dim report = NewReport(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".rdlc"))
        Assert.ThrowsAny(Of IOException)(Sub() report.ExportReport(RDLC.RDLC.ExportTypeFormat.PDF, New HttpContext(New CapturedRequest)))
    End Sub
End Class
