/*
 * Carries a result type and a result message, both plain strings.
 */
namespace Teldavel.Data
{
    public class CreateUser_Result
    {
        public string C_ResultType { get; set; }
        public string C_ResultMessage { get; set; }
    }
}
