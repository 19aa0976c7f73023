/*
 * Models a project under one road, reached through RoadId and the AW_Road navigation, at the
 * bottom of the state, location, road and project chain.
 */
using System;

namespace Teldavel.Data
{
    public class AW_Project
    {
        public System.Guid ProjectId { get; set; }
        public System.Guid RoadId { get; set; }
        public string Project { get; set; }
        public string ProjectDesc { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
        public string Picture { get; set; }
    
        public virtual AW_Road AW_Road { get; set; }
    }
}
