/*
 * Carries one setting as a name and its value, both strings.
 */
namespace Teldavel.Data
{
    using System;
    
    public partial class GetSettings_Result
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}
