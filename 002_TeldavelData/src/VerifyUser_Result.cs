/*
 * Has the same two-string result type and message shape as VerifyUserWeb_Result.
 */
namespace Teldavel.Data
{
    public partial class VerifyUser_Result
    {
        public string C_ResultType { get; set; }
        public string C_ResultMessage { get; set; }
    }
}
