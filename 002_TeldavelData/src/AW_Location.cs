/*
 * Models a location under one state, through StateId and AW_State, with the roads under it in
 * AW_Road.
 */
using System;
using System.Collections.Generic;

namespace Teldavel.Data
{
    public class AW_Location
    {
        public AW_Location()
        {
            // Starts as an empty set, so roads can be added without a null check.
            this.AW_Road = new HashSet<AW_Road>();
        }

        public System.Guid LocationId { get; set; }
        public System.Guid StateId { get; set; }
        public string Location { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
    
        public virtual AW_State AW_State { get; set; }
        public virtual ICollection<AW_Road> AW_Road { get; set; }
    }
}
