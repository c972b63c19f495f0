namespace BacLink
{
    /// <summary>
    /// The test method a format preset gives an antibiotic column (Type_ImportAntibioticFields.DrugTestMethod):
    /// disk diffusion 0, broth (MIC) 1, or -1 when each record says which method it is.
    /// </summary>
    internal static class DefaultPipInterpretation
    {
        internal const int AutoDetect = -1;
        internal const int DiskDiffusion = 0;
        internal const int Broth = 1;
    }
}
