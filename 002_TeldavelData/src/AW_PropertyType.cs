/*
 * Holds one property type row with a Guid key, a name and a description, and no links to other
 * records.
 */
using System;

namespace Teldavel.Data
{
    public class AW_PropertyType
    {
        public System.Guid TypeId { get; set; }
        public string Type { get; set; }
        public string TypeDesc { get; set; }
        public System.DateTime CreateDate { get; set; }
        public byte StatusDelete { get; set; }
    }
}
