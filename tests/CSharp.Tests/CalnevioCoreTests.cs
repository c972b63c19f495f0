using CALNEVIO;
using CALNEVIO.Properties;
using Xunit;

namespace CSharp.Tests
{
    // Session files and settings that every analysis and macro run rests on.
    public class CalnevioCoreTests
    {
        // Macros name session files as "{SessionKey}_<name>"; the reports must find them there.
        [Fact]
        public void SessionFileNameStartsWithTheSessionKey()
        {
            Assert.Equal(Globals.SessionKey + "_RIS - sau.txt", new SessionFile("RIS - sau.txt").FileName);
        }

        // A locked update is saved, so a fresh copy of the settings reads the new value.
        [Fact]
        public void LockedSettingsUpdateIsSaved()
        {
            Settings.Default.UpdateLocked(s => s.DHIS2_ParentUID = "orgUnit42");
            Assert.Equal("orgUnit42", new Settings().DHIS2_ParentUID);
        }
    }
}
