/*
 * Represents one project entry as settable properties: an identifier, name, location, details, a
 * price held as text rather than as a number, create and update stamps with who made each, and a
 * link.
 */
namespace Teldavel.Data
{
    using System;
    
    public class GetPropertyDirectory_Result
    {
        public System.Guid ProjectId { get; set; }
        public string ProjectName { get; set; }
        public string ProjectLocation { get; set; }
        public string ProjectDetails { get; set; }
        public string ProjectPrice { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public string CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public string UpdateWho { get; set; }
        public string PropertyURL { get; set; }
    }
}
