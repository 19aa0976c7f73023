/*
 * Pairs a state's Guid key with its name.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class GetState_Result
    {
        public System.Guid StateId { get; set; }
        public string State { get; set; }
    }
}
