/*
 * Holds one picture row with its URL, Guid id, description and a creation date that cannot be
 * null.
 */
using System;

namespace Teldavel.Data
{
    public class GetPictureByID_Result
    {
        public string pictureURL { get; set; }
        public System.Guid pictureid { get; set; }
        public string PictureDesc { get; set; }
        public System.DateTime createDate { get; set; }
    }
}
