/*
 * Holds one staff record with login fields, contact details, picture URLs, eight decimal fields
 * and an optional ListingPercent, and no links to other records.
 */
using System;

namespace Teldavel.Data
{
    public class AW_Staff
    {
        public System.Guid StaffId { get; set; }
        public string Initial { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        /// <summary>
        /// StaffType is a byte, and nothing here gives meaning to its values, so the code that sets
        /// and reads it decides what they mean.
        /// </summary>
        public byte StaffType { get; set; }
        public string Name { get; set; }
        public decimal SR { get; set; }
        public decimal SC { get; set; }
        public decimal SL { get; set; }
        public decimal SI { get; set; }
        public decimal RR { get; set; }
        public decimal RC { get; set; }
        public decimal RL { get; set; }
        public decimal RI { get; set; }
        public string Avatar { get; set; }
        public string Phone { get; set; }
        public string Mobile { get; set; }
        public string Fax { get; set; }
        public string Email { get; set; }
        /// <summary>
        /// Nullable, unlike the eight decimal fields above, so a staff row may have no listing
        /// percent and readers must check HasValue.
        /// </summary>
        public Nullable<decimal> ListingPercent { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
        public string pictureURL { get; set; }
        public string PhotoId { get; set; }
        public string MediumUrl { get; set; }
        public string SmallUrl { get; set; }
        public string LargeUrl { get; set; }
        public string Ren { get; set; }
    }
}
