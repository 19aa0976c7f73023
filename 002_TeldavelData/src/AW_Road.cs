/*
 * Models a road within a location, linked by LocationId and AW_Location, and holds the road's
 * projects in AW_Project.
 */
using System;
using System.Collections.Generic;

namespace Teldavel.Data
{
    public class AW_Road
    {
        public AW_Road()
        {
            // Starts as an empty set, so projects can be added without a null check.
            this.AW_Project = new HashSet<AW_Project>();
        }

        public System.Guid RoadId { get; set; }
        public System.Guid LocationId { get; set; }
        public string Road { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
    
        public virtual AW_Location AW_Location { get; set; }
        public virtual ICollection<AW_Project> AW_Project { get; set; }
    }
}
