/*
 * Carries a result type and a message as two settable strings.
 */
namespace Teldavel.Data
{
    public partial class VerifyUserWeb_Result
    {
        public string C_ResultType { get; set; }
        public string C_ResultMessage { get; set; }
    }
}
