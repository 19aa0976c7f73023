/*
 * Holds one auction row with its tip code, address, optional price and land area, auction date,
 * description, and the agent's name, picture and mobile.
 */
using System;

namespace Teldavel.Data
{
    public class GetAuction_Result
    {
        public System.Guid LelongId { get; set; }
        public string LelongTipCode { get; set; }
        public string Address { get; set; }
        public Nullable<decimal> Price { get; set; }
        public string Type { get; set; }
        /// <summary>
        /// LandArea is a nullable double while Price is a nullable decimal, so using the two
        /// together in arithmetic needs an explicit conversion.
        /// </summary>
        public Nullable<double> LandArea { get; set; }
        public Nullable<System.DateTime> AuctionDate { get; set; }
        public string Description { get; set; }
        public string AgentName { get; set; }
        public string StaffPicURL { get; set; }
        public string AgentMobile { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public string PropertyURL { get; set; }
    }
}
