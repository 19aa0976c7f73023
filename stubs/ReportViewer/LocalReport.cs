// Stand-in for Microsoft.Reporting.WebForms (ReportViewer for WebForms), which no registry serves.
// It is not a renderer: Render reads the report definition at ReportPath and returns a plain text
// rendering of what it was given (the report's name, its parameters, the rows of its data sources),
// with the MIME type and extension of the format asked for (PDF, Excel, or Image: TIFF, or JPEG when
// the device info's OutputFormat says so). Only the members RDLC.vb calls exist.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace Microsoft.Reporting.WebForms
{
    public class LocalReport
    {
        readonly List<ReportParameter> parameters = new List<ReportParameter>();

        public string ReportPath { get; set; }

        public Collection<ReportDataSource> DataSources { get; } = new Collection<ReportDataSource>();

        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            foreach (var parameter in parameters)
            {
                this.parameters.RemoveAll(p => p.Name == parameter.Name);
                this.parameters.Add(parameter);
            }
        }

        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding, out string fileNameExtension, out string[] streams, out Warning[] warnings)
        {
            switch (format)
            {
                case "PDF": mimeType = "application/pdf"; fileNameExtension = "pdf"; break;
                case "Excel": mimeType = "application/vnd.ms-excel"; fileNameExtension = "xls"; break;
                case "Image":
                    var jpeg = deviceInfo != null && XElement.Parse(deviceInfo).Element("OutputFormat")?.Value == "JPEG";
                    mimeType = jpeg ? "image/jpeg" : "image/tiff"; fileNameExtension = jpeg ? "jpg" : "tif"; break;
                default: throw new ArgumentException("Unsupported rendering format: " + format, nameof(format));
            }
            XDocument.Load(ReportPath); // a missing or broken definition fails here
            var text = new StringBuilder("Report " + System.IO.Path.GetFileNameWithoutExtension(ReportPath) + "\n");
            foreach (var parameter in parameters)
                text.Append("Parameter " + parameter.Name + " = " + string.Join(", ", parameter.Values) + "\n");
            foreach (var source in DataSources)
            {
                text.Append("DataSource " + source.Name + "\n");
                if (source.Value is DataTable table)
                    foreach (DataRow row in table.Rows)
                        text.Append(string.Join("\t", row.ItemArray.Select(Convert.ToString)) + "\n");
            }
            encoding = "utf-8";
            streams = new string[0];
            warnings = new Warning[0];
            return Encoding.UTF8.GetBytes(text.ToString());
        }
    }

    public class ReportDataSource
    {
        public ReportDataSource(string name, object dataSourceValue)
        {
            Name = name;
            Value = dataSourceValue;
        }

        public string Name { get; }

        public object Value { get; }
    }

    public class ReportParameter
    {
        public ReportParameter(string name, string value)
        {
            Name = name;
            Values = new[] { value };
        }

        public string Name { get; }

        public string[] Values { get; }
    }

    public class Warning
    {
    }
}
