namespace BacLink
{
    /// <summary>
    /// The test method number an antibiotic result is written with (the Method column of the
    /// output; 0 disk, 1 MIC, 2 Etest as in Drug.TestCodes, then the beta-lactamase test).
    /// </summary>
    internal enum MethodTypes
    {
        Disk = 0,
        MIC = 1,
        Etest = 2,
        BetaLactamase = 3
    }
}
