using Xunit;

namespace MBUtils.Tests
{
    public class OptionsKeyTests
    {
        [Fact]
        public void AFolderKeptAtTheRootLeavesThePortSettingsWritable()
        {
            // Connect saves the port, Save Display then keeps its folder, the next connect saves
            // the port again.
            Options.Caltelio.Port.BaudRate = 9600;
            Options.Paths.SaveTextPath = "/tmp/screens";
            Options.Caltelio.Port.BaudRate = 19200;
            Assert.Equal(19200, Options.Caltelio.Port.BaudRate);
            Assert.Equal("/tmp/screens", Options.Paths.SaveTextPath);
        }
    }
}
