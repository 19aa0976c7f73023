/*
 * Holds one agent row with a staff id, initial, username, mobile, email, and large and medium
 * picture URLs.
 */
using System;

namespace Teldavel.Data
{
    public class GetAgents_Result
    {
        public System.Guid staffid { get; set; }
        public string initial { get; set; }
        public string username { get; set; }
        public string mobile { get; set; }
        public string email { get; set; }
        public string largeUrl { get; set; }
        public string mediumUrl { get; set; }
    }
}
