/*
 * Holds one user record as plain settable properties, with both a numeric Id and a string UserId,
 * plus contact fields and audit stamps.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class Mobile_User
    {
        public long Id { get; set; }
        public string UserId { get; set; }
        public string Email { get; set; }
        public string Handphone { get; set; }
        public string Name { get; set; }
        public string Password { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        /// <summary>
        /// The audit fields are Guids, unlike this class's long and string identifiers.
        /// </summary>
        public Nullable<System.Guid> CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.Guid> UpdateWho { get; set; }
        public byte StatusDelete { get; set; }
    }
}
