/*
 * Exit codes of a command-line (batch) run, kept in Globals.s_batchModeExitCode: 1 is a failed
 * macro or report (as MacroProcessReport sets it), 2 a run the user cancelled.
 */
namespace CALNEVIO
{
    internal enum BatchModeExitCodes
    {
        Success = 0,
        Failed = 1,
        Cancelled = 2,
    }
}
