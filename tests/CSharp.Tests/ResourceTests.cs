using TorroTec.TorroTec_Resources;
using Xunit;

namespace CSharp.Tests
{
    // The English strings come from the embedded TorroTec.Language.Resources; a lookup that finds
    // nothing returns null, which would blank every caption and message.
    public class ResourceTests
    {
        [Fact]
        public void StringsAreFoundUnderTheirResourceKeys()
        {
            // the key of this one differs from the property name (comma and full stop in the key)
            Assert.Equal("The page you are looking for might have been removed, had its address changed, or is temporarily unavailable.",
                Resources.ThePageYouAreLookingForMightHaveBeenRemoved_HadItsAddressChangedOrIsTemporarilyUnavailable_);
            // from one of the pieces added later
            Assert.Equal("Cancel", Resources.Cancel1);
        }

        [Fact]
        public void WindowIconIsEmbedded()
        {
            // every FormTemplate window sets this icon when it loads
            Assert.Equal(32, TorroTec.My.Icons.LibraryResources.Earth.Width);
        }
    }
}
