namespace TorroTec
{
    public static class CodeListConstants
    {
        /// <summary>
        /// Code given to a local code that is to be left out of the conversion.
        /// </summary>
        public const string IgnoredCode = "IGNORE";
    }
}
