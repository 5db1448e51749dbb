using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.ADFPage;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using Xunit;

namespace CSharp.Tests
{
    // The rules the wizard's layers step rests on: how the services browser names and finds what it lists, and how
    // the service properties panel gets its properties back from the client.
    public class LayersStepRulesTests
    {
        private static T Call<T>(string method, params object[] arguments)
        {
            return (T)typeof(ServicesBrowser).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, arguments);
        }

        // A listed item's value is its path of indexes in the browser's tree (data source, folder, service), which a
        // later callback (open, preview, pick) walks back; services are the only items that can be picked, an image
        // service is told from a map service by its definition.
        [Fact]
        public void BrowserItemsCarryTheirPathKindAndWhetherTheyCanBePicked()
        {
            TreeViewPlusNode folder = new TreeViewPlusNode("City");
            folder.Nodes.Add(new TreeViewPlusNode("Streets") { Data = new ResourceInfo("City/Streets/MapServer", ResourceType.MapServer, false, true) });
            folder.Nodes.Add(new TreeViewPlusNode("Photos") { Data = new ResourceInfo("City/Photos/ImageServer", ResourceType.MapServer, false, true) });
            folder.Nodes.Add(new TreeViewPlusNode("Addresses") { Data = new ResourceInfo("City/Addresses/GeocodeServer", ResourceType.GeocodeServer, false, true) });
            TreeViewPlusNode source = new TreeViewPlusNode("server") { Data = new DataSourceInfo("http://127.0.0.1:8096/services", null, "ArcGIS Server Internet") };
            source.Nodes.Add(new TreeViewPlusNode("World") { Data = new ResourceInfo("World/MapServer", ResourceType.MapServer, false, true) });
            source.Nodes.Add(folder);

            List<ServicesBrowserItem> top = Call<List<ServicesBrowserItem>>("TreeNodeCollectionToBrowserItems", source.Nodes, "0");
            List<ServicesBrowserItem> inFolder = Call<List<ServicesBrowserItem>>("TreeNodeCollectionToBrowserItems", folder.Nodes, "0/1");

            Assert.Equal(new[] { "0/0 MapResource True", "0/1 Folder False" },
                top.Select(i => i.ItemValue + " " + i.BrowserItemType + " " + i.IsItemSelectable));
            Assert.Equal(new[] { "0/1/0 MapResource", "0/1/1 ImageMapResource", "0/1/2 GeocodeResource" },
                inFolder.Select(i => i.ItemValue + " " + i.BrowserItemType));
        }

        // Up goes from a service in a folder to the folder, from a service or folder to its data source, and from a
        // data source to the list of data sources.
        [Theory]
        [InlineData(ServicesBrowserItemType.MapResource, "0/1/2", "0/1", ServicesBrowserItemType.Folder)]
        [InlineData(ServicesBrowserItemType.MapResource, "0/2", "0", ServicesBrowserItemType.DataSource)]
        [InlineData(ServicesBrowserItemType.Folder, "0/1", "0", ServicesBrowserItemType.DataSource)]
        [InlineData(ServicesBrowserItemType.DataSource, "3", "3", ServicesBrowserItemType.Root)]
        public void UpLeadsToTheParentItem(ServicesBrowserItemType type, string value, string parentValue, ServicesBrowserItemType parentType)
        {
            Assert.Equal(parentValue, Call<string>("GetParentItemValue", type, value));
            Assert.Equal(parentType, Call<ServicesBrowserItemType>("GetParentItemType", type, value));
        }

        // A data source shows as its address with the user it signs in as; the online end point the settings name shows
        // under its own name, and a WMS source under the WMS name with its address as the tool tip.
        [Fact]
        public void DataSourcesShowTheirAddressUserOrTheirKind()
        {
            string tip = null;
            object[] user = { new DataSourceInfo("http://127.0.0.1:8096/services", new Identity("ann", "pw", "GIS"), "ArcGIS Server Internet"), "x", tip };
            object[] online = { new DataSourceInfo(AppSettings.ArcGISOnline_EndPoint, null, "ArcGIS Server Internet"), "x", tip };
            object[] wms = { new DataSourceInfo("http://127.0.0.1:8096/wms", null, AppSettings.OGC_WMS_EndPoint2), "x", tip };

            Assert.Equal(@"http://127.0.0.1:8096/services (GIS\ann)", Call<string>("FormatDisplayTextForDataSourceNode", user));
            Assert.Equal(Resources.ManagerResources.ArcGISOnline, Call<string>("FormatDisplayTextForDataSourceNode", online));
            Assert.Equal(Resources.ManagerResources.OGC_WMS, Call<string>("FormatDisplayTextForDataSourceNode", wms));
            Assert.Equal("http://127.0.0.1:8096/wms", wms[2]);
        }

        // The panel sends its properties to the client as JSON and gets them back with each change: every kind comes
        // back as itself with its value, a dropdown with the option the user chose (the layers step applies an image
        // format from it and restores a name emptied by mistake).
        [Fact]
        public void PropertiesComeBackFromTheClientAsTheyWereSent()
        {
            PropertyPanel panel = new PropertyPanel();
            panel.Properties = new List<Property>
            {
                new Property("Name", "Name:", "World", string.Empty),
                new BooleanProperty("Visibility", "Visible:", string.Empty, false),
                new ReadOnlyProperty("Resource", "Resource", string.Empty, "World/MapServer"),
                new DropDownProperty("ImageFormat", "Image format:", new[] { "PNG8", "PNG32", "JPG" }, "JPG", string.Empty, "150", -1)
            };
            PropertyChangeEventArgs change = null;
            panel.PropertyChange += (sender, args) => change = args;

            panel.RaiseCallbackEvent("EventArg=propertyChange&propertyID=Name&oldValue=World&newValue=&properties=" + panel.GetPropertiesAsJSON());
            panel.GetCallbackResult();

            Assert.Equal("Name", change.PropertyID);
            Assert.Equal("World", change.OldValue);
            Assert.Equal(new[] { "Property Name World", "BooleanProperty Visibility false", "ReadOnlyProperty Resource World/MapServer", "DropDownProperty ImageFormat JPG" },
                change.Properties.Select(p => p.GetType().Name + " " + p.PropertyID + " " + p.TextBoxValue));
            Assert.Equal("JPG", ((DropDownProperty)change.Properties[3]).SelectedOption);
        }
    }
}
