/*
 * Holds one news row with a title, source, optional news time, details, optional create and update
 * dates, and a PropertyURL string.
 */
using System;

namespace Teldavel.Data
{
    public class GetNews_Result
    {
        public System.Guid NewsId { get; set; }
        public string Title { get; set; }
        public string Source { get; set; }
        public Nullable<System.DateTime> NewsDateTime { get; set; }
        public string Details { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public string PropertyURL { get; set; }
    }
}
