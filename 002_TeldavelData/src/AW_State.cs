/*
 * Top of the state, location, road and project chain: a state holds its locations in AW_Location,
 * while CountryId is a plain Guid with no navigation property.
 */
using System;
using System.Collections.Generic;

namespace Teldavel.Data
{
    public class AW_State
    {
        public AW_State()
        {
            this.AW_Location = new HashSet<AW_Location>();
        }

        public System.Guid StateId { get; set; }
        public System.Guid CountryId { get; set; }
        public string State { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
    
        public virtual ICollection<AW_Location> AW_Location { get; set; }
    }
}
