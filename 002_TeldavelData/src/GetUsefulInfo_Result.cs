/*
 * Holds one info entry as plain settable properties: title, source, details, two dates, a delete
 * marker and a URL.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class GetUsefulInfo_Result
    {
        public System.Guid InfoId { get; set; }
        public string Title { get; set; }
        public string Source { get; set; }
        public string Details { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        /// <summary>
        /// StatusDelete is a non-nullable byte, so it reads 0 when never set.
        /// </summary>
        public byte StatusDelete { get; set; }
        public string PropertyURL { get; set; }
    }
}
