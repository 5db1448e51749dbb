using System.Collections.Generic;
using System.Linq;
using Xunit;
using Xunit.Abstractions;

// Under Mono the first read of a web control's rendering settings (ControlPropertiesTests), or a request's context (GlobalTests), turns ConfigurationManager over
// to the web configuration, which has no appSettings outside a web server: the classes that read App.config run before it.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
[assembly: TestCollectionOrderer("CSharp.Tests.WebControlsLast", "CSharp.Tests")]

namespace CSharp.Tests
{
    public class WebControlsLast : ITestCollectionOrderer
    {
        public IEnumerable<ITestCollection> OrderTestCollections(IEnumerable<ITestCollection> testCollections)
        {
            return testCollections.OrderBy(c => c.DisplayName.EndsWith(typeof(ControlPropertiesTests).FullName) || c.DisplayName.EndsWith(typeof(GlobalTests).FullName) ? 1 : 0).ToList();
        }
    }

    public class AppSettingsTests
    {
        // typed settings read from the appSettings keys of the .config file (App.config here); a missing flag is off
        [Fact]
        public void TypedSettingsAreReadFromAppSettings()
        {
            Assert.Equal(8399, AppSettings.DeployPort);
            Assert.True(AppSettings.EnableDetailedMessagesOnClient);
            Assert.False(AppSettings.IsArcIMSWebManager);
        }
    }
}
