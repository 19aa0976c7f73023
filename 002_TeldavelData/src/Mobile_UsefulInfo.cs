/*
 * Holds one information entry as plain settable properties keyed by a Guid and, unlike the news
 * item, has no date of its own.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class Mobile_UsefulInfo
    {
        public System.Guid InfoId { get; set; }
        public string Title { get; set; }
        public string Source { get; set; }
        public string Details { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.Guid> CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.Guid> UpdateWho { get; set; }
        /// <summary>
        /// Defaults to 0 on a new object until it is set.
        /// </summary>
        public byte StatusDelete { get; set; }
    }
}
