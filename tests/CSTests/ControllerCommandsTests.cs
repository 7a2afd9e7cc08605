/*
 * Checks the frames ControllerCommands builds, as strings of space-separated two-digit lowercase
 * hex tokens, and how its request and attempt IDs step and wrap.
 */
using System.Linq;
using UtilitiesLibrary;
using Xunit;

namespace CSTests
{
    public class ControllerCommandsTests
    {
        [Fact]
        public void SystemFrameHasItsHeaderIdsAndPayload()
        {
            var commands = new ControllerCommands();
            string[] tokens = commands.SystemPowerUp.Split(' ');
            // The 33 tokens are a 7-token head followed by 26 payload tokens, which must all be
            // "00" in a power-up frame.
            Assert.Equal(33, tokens.Length);
            Assert.Equal(new[] { "00", "db", "dd", "00", "01", "08", "82" }, tokens.Take(7));
            Assert.All(tokens.Skip(7), t => Assert.Equal("00", t));
        }

        [Fact]
        public void WriteFrameCarriesCoefficientsAs20BitFixedPoint()
        {
            var commands = new ControllerCommands();
            string[] tokens = commands.sysWrite(true, false, 3, new[] { 0.5, -0.5, 1.0, 0.25, -1.0 }).Split(' ');
            Assert.Equal(33, tokens.Length);
            // The 3 passed to sysWrite shows up as "03", the last of tokens 3 to 7.
            Assert.Equal(new[] { "01", "01", "08", "87", "03" }, tokens.Skip(3).Take(5));
            // AB[2..4] first, then AB[0] and AB[1], each as three bytes of a 22-bit value.
            Assert.Equal("100000" + "040000" + "300000" + "080000" + "380000", string.Concat(tokens.Skip(8).Take(15)));
            // The coefficients fill tokens 8 to 22 (five values of three bytes each), so the ten
            // tokens from 23 on are zero padding.
            Assert.All(tokens.Skip(23), t => Assert.Equal("00", t));
        }

        [Fact]
        public void IdsWrapFrom255To01()
        {
            var commands = new ControllerCommands();
            for (int i = 0; i < 255; i++)
                commands.incrementSpecificId("request");
            Assert.Equal(" ff", commands.RequestId);
            commands.incrementSpecificId("request");
            Assert.Equal(" 01", commands.RequestId);
            for (int i = 0; i < 254; i++)
                commands.incrementSpecificId("attempt");
            Assert.Equal(" ff", commands.AttemptId);
            commands.incrementSpecificId("attempt");
            Assert.Equal(" 01", commands.AttemptId);
            commands.incrementSpecificId("attempt");
            commands.resetAttempt();
            Assert.Equal(" 01", commands.AttemptId);
        }
    }
}
