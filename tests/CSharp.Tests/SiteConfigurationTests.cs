/*
 * Exercises the static SiteConfiguration API against the Sites.xml file it keeps: adding,
 * renaming, deleting and looking up sites, and what happens with IDs that are not in the file. The
 * state lives in that file rather than in the test instance. So the constructor removes any
 * leftover Sites.xml, and Dispose deletes its whole folder, and each test starts with no sites.
 */
using System;
using System.IO;
using Xunit;

namespace CSharp.Tests
{
    // Sites.xml is found through the appSetting SitesConfigFile (App.config) and AppSettings.MapPath
    public class SiteConfigurationTests : IDisposable
    {
        private readonly string _sitesFile = AppSettings.MapPath(AppSettings.SitesConfigFile);

        public SiteConfigurationTests()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(_sitesFile));
            // File.Delete does nothing when the file is absent, so a first run needs no existence
            // check.
            File.Delete(_sitesFile);
        }

        public void Dispose()
        {
            Directory.Delete(Path.GetDirectoryName(_sitesFile), true);
        }

        // the site manager adds, renames, finds and deletes web applications; every call reads Sites.xml anew
        [Fact]
        public void AddRenameFindAndDeleteSitesInSitesXml()
        {
            Site parcels = new Site { Name = "Parcels", Host = "web1", Port = 8080, Path = "Parcels", PhysicalPath = @"C:\Inetpub\wwwroot\Parcels", Description = "parcel map" };
            Site roads = new Site { Name = "Roads", Host = "web1", Path = "Roads", PhysicalPath = @"C:\Inetpub\wwwroot\Roads" };

            SiteConfiguration.AddSite(parcels);
            SiteConfiguration.AddSite(roads);
            Assert.True(File.Exists(_sitesFile));
            Assert.Equal(2, SiteConfiguration.SiteCount);

            SiteConfiguration.RenameSite(parcels.ID, "Parcels2009");
            SiteConfiguration.DeleteSite(roads.ID);

            Site site = Assert.Single(SiteConfiguration.GetSites());
            Assert.Equal(parcels.ID, site.ID);
            Assert.Equal("Parcels2009", site.Name);
            // Renaming changes Path along with Name. The other fields checked below stay as they
            // were.
            Assert.Equal("Parcels2009", site.Path);
            Assert.Equal(8080, site.Port);
            Assert.Equal(@"C:\Inetpub\wwwroot\Parcels", site.PhysicalPath);
            Assert.Equal("parcel map", site.Description);
            Assert.Equal("Parcels2009", SiteConfiguration.FindExistingSiteByID(parcels.ID).Name);
            Assert.Null(SiteConfiguration.FindExistingSiteByID(roads.ID));
        }

        // renaming or updating a site that is not in Sites.xml fails; deleting it changes nothing
        [Fact]
        public void ChangesToAnUnknownSiteFailOrDoNothing()
        {
            Site kept = new Site { Name = "Kept" };
            SiteConfiguration.AddSite(kept);
            Site unknown = new Site { Name = "Unknown" };

            // Assert.Throws demands exactly System.Exception, so a more specific exception type
            // would fail these checks.
            Assert.Throws<Exception>(() => SiteConfiguration.RenameSite(unknown.ID, "Other"));
            Assert.Throws<Exception>(() => SiteConfiguration.UpdateSiteInfo(unknown));
            // Deleting an unknown ID throws nothing, and the site that was added stays in place.
            SiteConfiguration.DeleteSite(unknown.ID);

            Assert.Equal("Kept", Assert.Single(SiteConfiguration.GetSites()).Name);
        }
    }
}
