using Xunit;

namespace NorreRo {
    public class ZALLAREX_PluginTests {
        // The host initializes the plug-in, then asks for what it kept.
        [Fact]
        public void QueryCommandReturnsTheRuntimeInfoKeptByOnInitialize() {
            ZALLAREX_Plugin plugin = new ZALLAREX_Plugin();
            Assert.Null(plugin.QueryCommand());
            Assert.Equal(0, plugin.OnInitialize("host=example;version=1"));
            Assert.Equal("host=example;version=1", plugin.QueryCommand());
        }
    }
}
