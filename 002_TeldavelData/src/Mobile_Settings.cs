/*
 * Holds one settings record: a Guid key, name and value text, optional create and update times
 * each paired with a Guid, and a StatusDelete byte.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class Mobile_Settings
    {
        public System.Guid SettingsId { get; set; }
        public string Name { get; set; }
        public string Value { get; set; }
        public Nullable<System.DateTime> CreateDate { get; set; }
        public Nullable<System.Guid> CreateWho { get; set; }
        public Nullable<System.DateTime> UpdateDate { get; set; }
        public Nullable<System.Guid> UpdateWho { get; set; }
        public byte StatusDelete { get; set; }
    }
}
