/*
 * Holds one picture record, linked to a property only through the PropertyId Guid, with separate
 * URL strings for each size.
 */
using System;

namespace Teldavel.Data
{
    public class AW_Picture
    {
        public System.Guid PictureId { get; set; }
        public string Picture { get; set; }
        public System.Guid PropertyId { get; set; }
        public string PictureDesc { get; set; }
        /// <summary>
        /// A nullable byte, so a row may carry no thumbnail value at all.
        /// </summary>
        public Nullable<byte> isThumbnail { get; set; }
        public System.DateTime CreateDate { get; set; }
        public string PhotoId { get; set; }
        public string MediumUrl { get; set; }
        public string SmallUrl { get; set; }
        public string LargeUrl { get; set; }
        public string pictureURL { get; set; }
    }
}
