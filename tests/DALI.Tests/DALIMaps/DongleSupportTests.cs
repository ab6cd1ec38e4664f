/*
 * Verifies that, with no dongle, initialising then priming DongleSupport refuses connections, sets
 * network 1, puts the time-cripple value between 106 and 135, shows the no-dongle title and fails
 * the challenge.
 */
using DALIMaps;
using Xunit;

namespace DALI.Tests.DALIMaps
{
    public class DongleSupportTests
    {
        [Fact]
        public void WithoutADongleTheLicenceRunsAsATimedDemonstrationThatNeverConnects()
        {
            DongleSupport dongle = new DongleSupport();
            dongle.DongleInitialise();
            dongle.DonglePrimeRuntime();

            Assert.False(dongle.m_DongleAllowConnect);
            Assert.Equal(1u, dongle.m_DongleNetwork);
            Assert.InRange(dongle.m_DongleTimeCripple, 106, 135);
            Assert.Equal("DALIMaps - CybeVio - No dongle present", dongle.DisplayTitle());
            Assert.False(dongle.DoChallange());
        }
    }
}
