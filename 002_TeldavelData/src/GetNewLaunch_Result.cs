/*
 * Holds one launch project row with a name, location, details, website, a text price, and nullable
 * create and update dates, each with the Guid of who made it.
 */
using System;

namespace Teldavel.Data
{
    public class GetNewLaunch_Result
    {
        public System.Guid ProjectId { get; set; }
        public string ProjectName { get; set; }
        public string ProjectLocation { get; set; }
        public string ProjectDetails { get; set; }
        /// <summary>
        /// ProjectPrice is text, so it cannot be sorted or compared as a number without parsing.
        /// </summary>
        public string ProjectPrice { get; set; }
        public string Website { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.Guid> CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.Guid> UpdateWho { get; set; }
        public string PropertyURL { get; set; }
    }
}
