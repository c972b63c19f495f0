namespace CALNEVIO.INFECT_AMR
{
    /// <summary>
    /// Result of the INFECT-AMR export (Export.GenerateExport); the command line turns every code
    /// but Success into an error exit.
    /// </summary>
    public enum ReturnCodes
    {
        Success = 0,
        NoIsolatesFound = 1,
        UnableToGenerateOutputFile = 2
    }
}
