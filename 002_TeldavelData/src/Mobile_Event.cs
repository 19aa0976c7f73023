/*
 * Holds one event record as plain settable properties with no behaviour, keyed by a Guid, with
 * optional start and end times and audit stamps.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class Mobile_Event
    {
        public System.Guid EventId { get; set; }
        public string Name { get; set; }
        public string Venue { get; set; }
        /// <summary>
        /// Start and end are both nullable, and nothing here checks that the end comes after the
        /// start.
        /// </summary>
        public Nullable<System.DateTime> StartDateTime { get; set; }
        public Nullable<System.DateTime> EndDateTime { get; set; }
        public string Details { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.Guid> CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.Guid> UpdateWho { get; set; }
        public byte StatusDelete { get; set; }
    }
}
