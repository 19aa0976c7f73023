/*
 * Holds one rental listing as plain settable properties: coordinates, address parts, staff
 * contact, sizes, room counts, descriptive attributes, the four nullable rent amounts and
 * RentPrice, timestamps, headings and a remark. It has no sale fields and no logic, so nothing
 * here keeps the rent amounts and RentPrice consistent with each other.
 */
namespace Teldavel.Data
{
    using System;
    
    public class GetRentProperty_Result
    {
        public System.Guid propertyid { get; set; }
        public Nullable<decimal> Latitude { get; set; }
        public Nullable<decimal> Longitude { get; set; }
        public string road { get; set; }
        public string location { get; set; }
        public string state { get; set; }
        public string type { get; set; }
        public Nullable<System.Guid> staffid { get; set; }
        public string agentname { get; set; }
        public string mobile { get; set; }
        public string email { get; set; }
        public string StaffPicURL { get; set; }
        public decimal LandSqrtFt { get; set; }
        public decimal BuildUp { get; set; }
        public string Project { get; set; }
        public string ProjectRemark { get; set; }
        public string Developer { get; set; }
        public string PropertyDesc { get; set; }
        public int Room { get; set; }
        public int Bathroom { get; set; }
        public string FloorLoad { get; set; }
        public string Ceiling { get; set; }
        /// <summary>
        /// BestBuy is a nullable byte, so it holds null or a number from 0 to 255, not a true/false
        /// flag.
        /// </summary>
        public Nullable<byte> BestBuy { get; set; }
        public string Tenure { get; set; }
        public string Facing { get; set; }
        public string Zoning { get; set; }
        public string Furnished { get; set; }
        public string FurnishedRemark { get; set; }
        public string Renovated { get; set; }
        public string RenovatedRemark { get; set; }
        public string Condition { get; set; }
        public Nullable<decimal> RRAmt { get; set; }
        public Nullable<decimal> RCAmt { get; set; }
        public Nullable<decimal> RIAmt { get; set; }
        public Nullable<decimal> RLAmt { get; set; }
        public decimal RentPrice { get; set; }
        /// <summary>
        /// UpdateDate, CreateDate and UpdatedDate are all nullable and independent, and nothing
        /// here orders them or fills one from another.
        /// </summary>
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.DateTime> UpdatedDate { get; set; }
        public string PropertyURL { get; set; }
        public string LongHeading { get; set; }
        public string ShortHeading { get; set; }
        public string Remark { get; set; }
    }
}
