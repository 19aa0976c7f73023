using System;

namespace Teldavel.Data
{
    /// <summary>
    /// Pairs a location Guid with its name, the same shape as GetLocation_Result.
    /// </summary>
    public class GetLocationByStateId_Result
    {
        public System.Guid LocationId { get; set; }
        public string Location { get; set; }
    }
}
