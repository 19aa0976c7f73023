/*
 * Describes one recent rental transaction with type, address text, a nullable price and date, and
 * nullable sizes and bedroom count. Unlike the TELDAVEL and Teldavel1 variants it has no
 * PropertyURL, so code that expects a link must use one of those.
 */
namespace Teldavel.Data
{
    using System;
    
    public class GetRecentRentProperty_Result
    {
        public string LandType { get; set; }
        public string PropertyType { get; set; }
        public string Alamat { get; set; }
        public string Kawasan { get; set; }
        public string Daerah { get; set; }
        public string Address { get; set; }
        public Nullable<decimal> Price { get; set; }
        public Nullable<System.DateTime> TransactionDate { get; set; }
        public Nullable<decimal> Land { get; set; }
        public Nullable<decimal> BuildUp { get; set; }
        public Nullable<int> Bedroom { get; set; }
    }
}
