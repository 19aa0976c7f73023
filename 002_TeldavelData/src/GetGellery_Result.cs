/*
 * Holds one row keyed by the string gelleryid, not a Guid, plus a title, picture URL, description
 * and thumnail string.
 */
namespace Teldavel.Data
{    
    public class GetGellery_Result
    {
        public string gelleryid { get; set; }
        public string GelleryTitle { get; set; }
        public string pictureURL { get; set; }
        public string Description { get; set; }
        public string thumnail { get; set; }
    }
}
