/*
 * Pairs a project name with its Guid id and holds nothing else.
 */
using System;

namespace Teldavel.Data
{
    public class GetProject_Result
    {
        public string Project { get; set; }
        public System.Guid ProjectId { get; set; }
    }
}
