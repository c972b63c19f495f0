/*
 * One drug's part of a resistance profile, as GetProfileString builds it: the short code (profile
 * letter), the long code (display drug code) and the drug class counted as non-susceptible.
 */
namespace CALNEVIO
{
    internal class ProfileInfo
    {
        public string ShortProfileCode { get; }
        public string LongProfileCode { get; }
        public string ProfileClass { get; }

        public ProfileInfo(string shortProfileCode, string longProfileCode, string profileClass)
        {
            ShortProfileCode = shortProfileCode;
            LongProfileCode = longProfileCode;
            ProfileClass = profileClass;
        }
    }
}
