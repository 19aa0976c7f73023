/*
 * Holds one event row with a name, venue, details and a PropertyURL string. Its start, end, create
 * and update times are all nullable, so any of them may be absent.
 */
using System;

namespace Teldavel.Data
{
    public class GetEvent_Result
    {
        public System.Guid EventId { get; set; }
        public string Name { get; set; }
        public string Venue { get; set; }
        public Nullable<System.DateTime> StartDateTime { get; set; }
        public Nullable<System.DateTime> EndDateTime { get; set; }
        public string Details { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public string PropertyURL { get; set; }
    }
}
