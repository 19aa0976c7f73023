' Wraps a LocalReport loaded from an RDLC file so callers can attach data tables and string
' parameters, then send the rendered report to the browser as a download. The constructor must run
' first, because it creates the LocalReport and loads the definition. AddDatabase and AddParameter
' then build up data sources and parameters on that same instance, and ExportReport renders
' whatever has been set up. GetReport hands out that configured instance itself.
Imports Microsoft.Reporting.WebForms

Namespace RDLC
Public Class RDLC
    ''' <summary>
    ''' The one report that every method works on; data sources and parameters added to it remain
    ''' for later renders.
    ''' </summary>
    Private RDLCToManip As LocalReport
    Private strReportPath As String
    ''' <summary>
    ''' Used only as the base of the download file name; the renderer supplies the extension.
    ''' </summary>
    Private strReportName As String

    Private ReportParam() As ReportParameter

    Public Enum ExportTypeFormat
        PDF = 1
        Excel = 2
        Image = 3
    End Enum

    Public Sub New(ByVal ReportPath As String, ByVal ReportName As String)
        strReportPath = ReportPath
        strReportName = ReportName
        RDLCToManip = New LocalReport
        RDLCToManip.ReportPath = strReportPath
    End Sub

    Public Sub AddDatabase(ByVal objDatatable As DataTable)
        ' The data source is named after the table's TableName, so that name must match a dataset
        ' name in the report definition.
        RDLCToManip.DataSources.Add(New ReportDataSource(objDatatable.TableName, objDatatable))
    End Sub

    ''' <summary>
    ''' Declared without a return type, so the LocalReport comes back typed as Object.
    ''' </summary>
    Public Function GetReport()
        Return RDLCToManip
    End Function

    ''' <summary>
    ''' Each call grows the array by one. The first ReDim gives length 1 and index 0; a second call,
    ''' with Count 1, gives length 2 and index 1. The whole array is then passed again, so every
    ''' earlier parameter is set along with the new one.
    ''' </summary>
    Public Sub AddParameter(ByVal ParameterName As String, ByVal ParametarValue As String)
        If ReportParam Is Nothing Then
            ReDim Preserve ReportParam(0)
        Else
            ReDim Preserve ReportParam(ReportParam.Count)
        End If
        ReportParam(ReportParam.Count - 1) = New ReportParameter(ParameterName, ParametarValue)
        RDLCToManip.SetParameters(ReportParam)
    End Sub

    Public Sub ExportReport(ByVal ExportType As ExportTypeFormat, ByVal HttpResponseValue As System.Web.HttpContext)
        ' Buffering and clearing discard anything already written to the response, so the file
        ' bytes become the whole body.
        HttpResponseValue.Response.Buffer = True
        HttpResponseValue.Response.Clear()

        Dim mimeType As String
        Dim encoding As String
        Dim extension As String
        Dim streamids As String()
        Dim warnings As Warning()

        Dim bytePdfRep As Byte()
        Dim byteExcelRep As Byte()
        Dim myResultImage As Byte()
        Try
            ' Render fills mimeType, encoding and extension by reference, and the content type and
            ' file name below take their values from it.
            mimeType = String.Empty
            encoding = String.Empty
            extension = String.Empty


            ' A value outside the three members matches no case and writes nothing, even though
            ' the response has already been cleared.
            Select Case ExportType
                Case ExportTypeFormat.PDF
                    bytePdfRep = RDLCToManip.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)
                    HttpResponseValue.Response.ContentType = mimeType
                    HttpResponseValue.Response.AddHeader("content-disposition", "attachment;filename=" & strReportName & "." & extension)
                    HttpResponseValue.Response.BinaryWrite(bytePdfRep)
                    HttpResponseValue.Response.Flush()
                Case ExportTypeFormat.Excel
                    byteExcelRep = RDLCToManip.Render("Excel", Nothing, mimeType, encoding, extension, streamids, warnings)
                    HttpResponseValue.Response.ContentType = mimeType
                    HttpResponseValue.Response.AddHeader("content-disposition", "attachment;filename=" & strReportName & "." & extension)
                    HttpResponseValue.Response.BinaryWrite(byteExcelRep)
                    HttpResponseValue.Response.Flush()
                Case ExportTypeFormat.Image
                    ' The renderer is named Image; its device info picks JPEG over its default, TIFF.
                    myResultImage = RDLCToManip.Render("Image", "<DeviceInfo><OutputFormat>JPEG</OutputFormat></DeviceInfo>", mimeType, encoding, extension, streamids, warnings)
                    HttpResponseValue.Response.ContentType = mimeType
                    HttpResponseValue.Response.AddHeader("content-disposition", "attachment;filename=" & strReportName & "." & extension)
                    HttpResponseValue.Response.BinaryWrite(myResultImage)
                    HttpResponseValue.Response.Flush()

            End Select

        Catch E As Exception
            Throw E
        End Try

    End Sub


End Class
End Namespace
