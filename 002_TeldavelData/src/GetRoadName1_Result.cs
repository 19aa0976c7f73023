/*
 * Pairs a road name with its Guid identifier, with the same two fields as GetRoadName_Result.
 */
namespace Teldavel.Data
{
    using System;
    
    public class GetRoadName1_Result
    {
        public string Road { get; set; }
        public System.Guid RoadId { get; set; }
    }
}
