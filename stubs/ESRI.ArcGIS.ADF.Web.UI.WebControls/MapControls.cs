// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// The map and the map elements buddied to it (table of contents, overview map, scale bar, navigation,
// zoom level, copyright text, magnifier, map tips), task controls, colour picker, toolbar and extenders.
// Each renders a div with its id and its settings as data-* attributes for the page scripts.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Web;
using System.Web.UI;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Geometry;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// Image formats offered for map resources.
    /// </summary>
    public enum WebImageFormat
    {
        PNG8,
        PNG24,
        PNG32,
        JPG,
        GIF,
        MAP
    }

    public enum TocType
    {
        HtmlTree,
        TreeView
    }

    public enum ScaleBarStyle
    {
        Alternating,
        DoubleAlternating,
        SingleDivisions,
        Scaleline
    }

    public enum ScaleBarUnitConversionGroup
    {
        MilesFeet,
        KilometerMeter
    }

    /// <summary>
    /// A character of a symbol font used as an image.
    /// </summary>
    [Serializable]
    public class DisplayCharacter
    {
        public string FontName { get; set; }
        public int CharacterIndex { get; set; }
    }

    /// <summary>
    /// Base of the controls that render a div with data-* attributes.
    /// </summary>
    public abstract class DataAttributeControl : WebControl
    {
        /// <summary>The settings rendered as data-* attributes.</summary>
        protected abstract IEnumerable<KeyValuePair<string, object>> RenderedSettings { get; }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            foreach (KeyValuePair<string, object> setting in RenderedSettings)
                if (setting.Value != null)
                    writer.AddAttribute("data-" + setting.Key.ToLowerInvariant(), Convert.ToString(setting.Value, CultureInfo.InvariantCulture));
        }

        protected static KeyValuePair<string, object> Setting(string name, object value)
        {
            return new KeyValuePair<string, object>(name, value);
        }

        /// <summary>
        /// The control with the ID in the same naming container (or the page), or null.
        /// </summary>
        protected Control FindBuddy(string id)
        {
            if (string.IsNullOrEmpty(id))
                return null;
            Control container = NamingContainer ?? Page;
            return container == null ? null : container.FindControl(id);
        }
    }

    /// <summary>
    /// The map: shows the resources of its resource manager, the primary one first.
    /// </summary>
    public class Map : DataAttributeControl
    {
        private MapResourceManager _resourceManager;

        /// <summary>ID of the MapResourceManager control.</summary>
        public string MapResourceManager { get; set; }
        public bool ScrollWheelZoom { get; set; }
        public bool EnableProgressBar { get; set; }

        /// <summary>
        /// The resource manager: the one set here, or the control named by MapResourceManager.
        /// </summary>
        [Browsable(false)]
        public MapResourceManager MapResourceManagerInstance
        {
            get { return _resourceManager ?? FindBuddy(MapResourceManager) as MapResourceManager; }
            set { _resourceManager = value; }
        }

        /// <summary>Name of the resource item that sets the map's extent and spatial reference.</summary>
        public string PrimaryMapResource
        {
            get { return StateManager["PrimaryMapResource"] as string; }
            set { StateManager["PrimaryMapResource"] = value; }
        }

        /// <summary>
        /// The map resource of the primary item (the first item when none is named), or null.
        /// </summary>
        [Browsable(false)]
        public IMapResource PrimaryMapResourceInstance
        {
            get
            {
                MapResourceItem item = FindItem(PrimaryMapResource);
                return item == null ? null : item.Resource as IMapResource;
            }
        }

        [Browsable(false)]
        public Envelope Extent
        {
            get { return StateManager["Extent"] as Envelope; }
            set
            {
                StateManager["Extent"] = value;
                Refresh();
            }
        }

        private MapResourceItem FindItem(string name)
        {
            MapResourceManager manager = MapResourceManagerInstance;
            if (manager == null || manager.ResourceItems.Count == 0)
                return null;
            if (string.IsNullOrEmpty(name))
                return manager.ResourceItems[0];
            foreach (MapResourceItem item in manager.ResourceItems)
                if (item.Name == name)
                    return item;
            return null;
        }

        /// <summary>
        /// Forgets the extent and the primary resource.
        /// </summary>
        public void Reset()
        {
            StateManager.RemoveAllSessionState(false);
            Refresh();
        }

        /// <summary>
        /// Creates the resources of the map's items that have none.
        /// </summary>
        public void InitializeFunctionalities()
        {
            MapResourceManager manager = MapResourceManagerInstance;
            if (manager != null)
                manager.CreateResources();
        }

        /// <summary>
        /// Creates the resource of the primary item, which the tiles are drawn from.
        /// </summary>
        public void InitializeTileFunctionalities()
        {
            MapResourceItem item = FindItem(PrimaryMapResource);
            if (item != null)
                item.InitializeResource();
        }

        /// <summary>
        /// Re-creates the resource of the named item and re-renders the map.
        /// </summary>
        public void RefreshResource(string resourceName)
        {
            MapResourceItem item = FindItem(resourceName);
            if (item != null)
            {
                item.DisposeResource();
                item.InitializeResource();
            }
            Refresh();
        }

        /// <summary>
        /// Sends the re-rendered map in the callback results, once: it is rendered when the reply is
        /// written, so it shows the map as the callback leaves it.
        /// </summary>
        public void Refresh()
        {
            if (!CallbackResults.Exists(result => result.Parameters.Length == 1 && result.Parameters[0] is RenderedMap))
                CallbackResults.Add(new CallbackResult(this, "outercontent", new RenderedMap(this)));
        }

        private class RenderedMap
        {
            private readonly Map _map;

            internal RenderedMap(Map map)
            {
                _map = map;
            }

            public override string ToString()
            {
                System.IO.StringWriter html = new System.IO.StringWriter();
                _map.RenderControl(new HtmlTextWriter(html));
                return html.ToString();
            }
        }

        /// <summary>
        /// The callback "Extent=xmin,ymin,xmax,ymax" (Map_setExtent in Callbacks.js) sets the extent.
        /// </summary>
        public override string GetCallbackResult()
        {
            string extent = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg)["Extent"];
            if (!string.IsNullOrEmpty(extent))
            {
                double[] values = Array.ConvertAll(extent.Split(','), value => double.Parse(value, CultureInfo.InvariantCulture));
                Extent = new Envelope(values[0], values[1], values[2], values[3]);
            }
            return base.GetCallbackResult();
        }

        private static int Pixels(System.Web.UI.WebControls.Unit size)
        {
            return size.Type == System.Web.UI.WebControls.UnitType.Pixel && size.Value > 0 ? (int)size.Value : 400;
        }

        /// <summary>
        /// The extent drawn: the one set, else the primary resource's default extent, widened to the
        /// proportions of the map's size; null without a primary resource.
        /// </summary>
        private Envelope ShownExtent
        {
            get
            {
                Envelope extent = Extent;
                MapResourceItem primary = FindItem(PrimaryMapResource);
                if (extent == null && primary != null && !primary.FailedToInitialize && primary.Resource is IMapResource)
                    extent = ((IMapResource)primary.Resource).MapInformation.DefaultExtent;
                return extent == null ? null : NavigationUtility.AdjustExtent(extent, Pixels(Width), Pixels(Height));
            }
        }

        /// <summary>
        /// The map of the item's resource drawn for the extent at the map's size, as a data url.
        /// </summary>
        private string DrawImage(MapResourceItem item, Envelope extent)
        {
            IMapResource resource = item.Resource as IMapResource;
            if (resource == null || !resource.SupportsFunctionality(typeof(IMapFunctionality)))
                return null;
            IMapFunctionality functionality = (IMapFunctionality)resource.CreateFunctionality(typeof(IMapFunctionality), ID);
            ImageDescriptor image = (item.DisplaySettings ?? new DisplaySettings()).ImageDescriptor;
            functionality.DisplaySettings.ImageDescriptor = new ImageDescriptor(image.ImageFormat, Pixels(Width), Pixels(Height));
            functionality.DisplaySettings.ImageDescriptor.TransparentBackground = image.TransparentBackground;
            MimeData drawn = functionality.DrawExtent(extent).MimeData;
            return "data:" + drawn.ContentType + ";base64," + Convert.ToBase64String(drawn.Bytes);
        }

        /// <summary>
        /// The items' images are stacked in the map; its callback statement is for Callbacks.js.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddStyleAttribute(HtmlTextWriterStyle.Position, "relative");
            writer.AddStyleAttribute(HtmlTextWriterStyle.Overflow, "hidden");
            base.AddAttributesToRender(writer);
            writer.AddAttribute("data-callback", CallbackFunctionString);
        }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                Envelope extent = ShownExtent;
                yield return Setting("PrimaryMapResource", PrimaryMapResource);
                yield return Setting("ScrollWheelZoom", ScrollWheelZoom);
                yield return Setting("EnableProgressBar", EnableProgressBar);
                if (extent != null)
                    yield return Setting("Extent", string.Format(CultureInfo.InvariantCulture, "{0},{1},{2},{3}", extent.XMin, extent.YMin, extent.XMax, extent.YMax));
            }
        }

        /// <summary>
        /// One div per resource item, the primary one first, with its name and state and the image of
        /// its visible map for the shown extent; the first item of the manager lies on top.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            MapResourceManager manager = MapResourceManagerInstance;
            if (manager == null)
                return;
            List<MapResourceItem> items = new List<MapResourceItem>(manager.ResourceItems);
            MapResourceItem primary = FindItem(PrimaryMapResource);
            if (primary != null && items.Remove(primary))
                items.Insert(0, primary);
            Envelope extent = ShownExtent;
            foreach (MapResourceItem item in items)
            {
                bool visible = item.DisplaySettings == null || item.DisplaySettings.Visible;
                writer.Write("<div class=\"mapResource\" data-name=\"{0}\" data-visible=\"{1}\" data-failed=\"{2}\" style=\"position:absolute;left:0;top:0;z-index:{3}\">",
                    HttpUtility.HtmlAttributeEncode(item.Name), visible ? "true" : "false",
                    item.FailedToInitialize ? "true" : "false", items.Count - manager.ResourceItems.IndexOf(item));
                string image = extent != null && visible && !item.FailedToInitialize ? DrawImage(item, extent) : null;
                if (image != null)
                    writer.Write("<img src=\"{0}\" alt=\"\" />", image);
                writer.Write("</div>");
            }
        }
    }

    /// <summary>
    /// Extent calculations for drawing maps.
    /// </summary>
    public static class NavigationUtility
    {
        /// <summary>
        /// The extent widened in one direction, about the same centre, so that its width and height
        /// have the proportions of an image of the given size in pixels.
        /// </summary>
        public static Envelope AdjustExtent(Envelope extent, int width, int height)
        {
            double extentWidth = extent.XMax - extent.XMin;
            double extentHeight = extent.YMax - extent.YMin;
            if (width <= 0 || height <= 0 || extentWidth <= 0 || extentHeight <= 0)
                return extent;
            double centerX = (extent.XMin + extent.XMax) / 2;
            double centerY = (extent.YMin + extent.YMax) / 2;
            double unitsPerPixel = Math.Max(extentWidth / width, extentHeight / height);
            double halfWidth = unitsPerPixel * width / 2;
            double halfHeight = unitsPerPixel * height / 2;
            return new Envelope(centerX - halfWidth, centerY - halfHeight, centerX + halfWidth, centerY + halfHeight);
        }
    }

    /// <summary>
    /// Base of the controls that work with a map given by its ID.
    /// </summary>
    public abstract class MapBuddyControl : DataAttributeControl
    {
        /// <summary>ID of the Map control.</summary>
        public string Map { get; set; }
    }

    /// <summary>
    /// The table of contents of the map named by BuddyControl.
    /// </summary>
    public class Toc : DataAttributeControl
    {
        /// <summary>ID of the Map control.</summary>
        public string BuddyControl { get; set; }
        public TocType TocType { get; set; }
        public bool ShowLayerCheckBoxes { get; set; }
        public bool ShowResourceCheckBoxes { get; set; }
        /// <summary>How many levels are expanded at first.</summary>
        public int ExpandDepth { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("BuddyControl", BuddyControl);
                yield return Setting("TocType", TocType);
                yield return Setting("ShowLayerCheckBoxes", ShowLayerCheckBoxes);
                yield return Setting("ShowResourceCheckBoxes", ShowResourceCheckBoxes);
                yield return Setting("ExpandDepth", ExpandDepth);
            }
        }
    }

    public class OverviewMap : MapBuddyControl
    {
        /// <summary>ID of the MapResourceManager control.</summary>
        public string MapResourceManager { get; set; }
        /// <summary>Name of the resource item drawn in the overview.</summary>
        public string OverviewMapResource { get; set; }
        /// <summary>Whether the overview keeps its extent instead of following the map.</summary>
        public bool StaticMode { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("Map", Map);
                yield return Setting("MapResourceManager", MapResourceManager);
                yield return Setting("OverviewMapResource", OverviewMapResource);
                yield return Setting("StaticMode", StaticMode);
            }
        }
    }

    public class Magnifier : MapBuddyControl
    {
        /// <summary>ID of the MapResourceManager control.</summary>
        public string MapResourceManager { get; set; }
        /// <summary>Name of the resource item drawn in the magnifier.</summary>
        public string MagnifierMapResource { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("Map", Map);
                yield return Setting("MapResourceManager", MapResourceManager);
                yield return Setting("MagnifierMapResource", MagnifierMapResource);
            }
        }
    }

    public class ScaleBar : MapBuddyControl
    {
        public ScaleBar()
        {
            SignificantDigits = 2;
        }

        public Color BarColor { get; set; }
        /// <summary>Height of the bar in pixels.</summary>
        public int BarHeight { get; set; }
        public string LabelText { get; set; }
        public ScaleBarStyle ScaleBarStyle { get; set; }
        public ScaleBarUnitConversionGroup ScaleBarUnitConversionGroup { get; set; }
        public int SignificantDigits { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("Map", Map);
                yield return Setting("BarColor", ColorTranslator.ToHtml(BarColor));
                yield return Setting("BarHeight", BarHeight);
                yield return Setting("LabelText", LabelText);
                yield return Setting("ScaleBarStyle", ScaleBarStyle);
                yield return Setting("ScaleBarUnitConversionGroup", ScaleBarUnitConversionGroup);
                yield return Setting("SignificantDigits", SignificantDigits);
            }
        }
    }

    /// <summary>
    /// The pan control, drawn with an image or a font character.
    /// </summary>
    public class Navigation : MapBuddyControl
    {
        public string DisplayImageUrl { get; set; }
        public DisplayCharacter DisplayCharacter { get; set; }
        /// <summary>Size of the control in pixels.</summary>
        public int Size { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("Map", Map);
                yield return Setting("Size", Size);
                if (DisplayCharacter != null)
                    yield return Setting("DisplayCharacter", DisplayCharacter.FontName + ":" + DisplayCharacter.CharacterIndex.ToString(CultureInfo.InvariantCulture));
            }
        }

        /// <summary>
        /// It lies over the map, at the top left of the map's container.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddStyleAttribute(HtmlTextWriterStyle.Position, "absolute");
            writer.AddStyleAttribute(HtmlTextWriterStyle.ZIndex, "10");
            base.AddAttributesToRender(writer);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (!string.IsNullOrEmpty(DisplayImageUrl))
                writer.Write("<img src=\"{0}\" alt=\"\" />", HttpUtility.HtmlAttributeEncode(ResolveClientUrl(DisplayImageUrl)));
        }
    }

    public class ZoomLevel : MapBuddyControl
    {
        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get { yield return Setting("Map", Map); }
        }
    }

    /// <summary>
    /// The copyright text of the map's resources: a label that opens a callout with the text.
    /// </summary>
    public class MapCopyrightText : MapBuddyControl
    {
        /// <summary>The label shown on the map.</summary>
        public string Text { get; set; }
        /// <summary>The copyright text in the callout.</summary>
        public string CopyrightText { get; set; }
        public string CalloutWindowTitleText { get; set; }

        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get
            {
                yield return Setting("Map", Map);
                yield return Setting("CalloutWindowTitleText", CalloutWindowTitleText);
                yield return Setting("CopyrightText", CopyrightText);
            }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write(HttpUtility.HtmlEncode(Text));
        }
    }

    public class MapTips : MapBuddyControl
    {
        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get { yield return Setting("Map", Map); }
        }
    }

    public class TaskManager : DataAttributeControl
    {
        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get { yield return Setting("Tasks", Controls.Count); }
        }
    }

    public class TaskResults : MapBuddyControl
    {
        protected override IEnumerable<KeyValuePair<string, object>> RenderedSettings
        {
            get { yield return Setting("Map", Map); }
        }
    }

    /// <summary>
    /// A colour chooser rendered as a text box with the colour's HTML value.
    /// </summary>
    public class ColorPicker : WebControl
    {
        public ColorPicker()
            : base(HtmlTextWriterTag.Span)
        {
        }

        public Color ChosenColor
        {
            get { object value = ViewState["ChosenColor"]; return value == null ? Color.Empty : (Color)value; }
            set { ViewState["ChosenColor"] = value; }
        }

        /// <summary>Text shown next to the colour.</summary>
        public string DisplayText
        {
            get { return (string)ViewState["DisplayText"] ?? string.Empty; }
            set { ViewState["DisplayText"] = value; }
        }

        public bool ShowColorNames
        {
            get { object value = ViewState["ShowColorNames"]; return value == null || (bool)value; }
            set { ViewState["ShowColorNames"] = value; }
        }

        /// <summary>
        /// Makes the client component (Callbacks.js) that the configurators find by the control's client id.
        /// </summary>
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            ScriptManager.RegisterStartupScript(this, typeof(ColorPicker), ClientID, "ColorPicker_create('" + ClientID + "');", true);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            string color = ColorTranslator.ToHtml(ChosenColor);
            writer.Write("<input type=\"text\" id=\"{0}_value\" name=\"{1}\" value=\"{2}\" style=\"background-color:{2}\" />",
                ClientID, UniqueID, HttpUtility.HtmlAttributeEncode(color));
            string text = ShowColorNames && ChosenColor.IsNamedColor ? ChosenColor.Name : DisplayText;
            if (!string.IsNullOrEmpty(text))
                writer.Write("<span>{0}</span>", HttpUtility.HtmlEncode(text));
        }
    }

    /// <summary>
    /// Keeps the target control docked at a corner of another control.
    /// </summary>
    public class DockExtender : AjaxControlToolkit.ExtenderControlBase
    {
        public ContentAlignment Alignment { get; set; }
        /// <summary>ID of the control the target is docked to.</summary>
        public string DockControlId { get; set; }

        protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors(Control targetControl)
        {
            Dictionary<string, object> state = new Dictionary<string, object>();
            state["alignment"] = Alignment.ToString();
            state["dockControlID"] = ResolveControlClientID(DockControlId);
            yield return CreateBehaviorDescriptor("DockBehavior", targetControl, state);
        }
    }

    /// <summary>
    /// Expands the target control while the mouse is over it.
    /// </summary>
    public class HoverExpandExtender : AjaxControlToolkit.ExtenderControlBase
    {
        protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors(Control targetControl)
        {
            yield return CreateBehaviorDescriptor("HoverExpandBehavior", targetControl, new Dictionary<string, object>());
        }
    }

    /// <summary>
    /// An item of a toolbar.
    /// </summary>
    public abstract class ToolbarItem
    {
        public string Name { get; set; }
        public string Text { get; set; }
        public string ToolTip { get; set; }
    }

    /// <summary>
    /// A toolbar item drawn with images and tied to a client action and a server action class.
    /// </summary>
    public abstract class InteractiveImageToolbarItem : ToolbarItem
    {
        public string ClientAction { get; set; }
        public string DefaultImage { get; set; }
        public string HoverImage { get; set; }
        public string SelectedImage { get; set; }
        public string DisabledImage { get; set; }
        public string ServerActionAssembly { get; set; }
        public string ServerActionClass { get; set; }
        /// <summary>Name of the buddy control the item works on.</summary>
        public string BuddyItem { get; set; }
        public bool Disabled { get; set; }
    }

    /// <summary>A toolbar item that stays selected and acts on user input on the map.</summary>
    public class Tool : InteractiveImageToolbarItem
    {
        /// <summary>CSS cursor over the map while the tool is selected.</summary>
        public string Cursor { get; set; }
    }

    /// <summary>A toolbar item that acts at once when clicked.</summary>
    public class Command : InteractiveImageToolbarItem
    {
    }

    /// <summary>
    /// A control a toolbar's items act on, by its ID.
    /// </summary>
    public class BuddyControl
    {
        public string Name { get; set; }
    }

    /// <summary>
    /// A row of tools and commands acting on its buddy controls.
    /// </summary>
    public class Toolbar : WebControl
    {
        private List<ToolbarItem> _toolbarItems = new List<ToolbarItem>();
        private List<BuddyControl> _buddyControls = new List<BuddyControl>();

        public List<ToolbarItem> ToolbarItems
        {
            get { return _toolbarItems; }
        }

        public List<BuddyControl> BuddyControls
        {
            get { return _buddyControls; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            List<string> buddies = new List<string>();
            foreach (BuddyControl buddy in _buddyControls)
                buddies.Add(buddy.Name);
            writer.AddAttribute("data-buddycontrols", string.Join(",", buddies.ToArray()));
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            foreach (ToolbarItem item in _toolbarItems)
            {
                InteractiveImageToolbarItem imageItem = item as InteractiveImageToolbarItem;
                writer.Write("<span data-name=\"{0}\" data-kind=\"{1}\" title=\"{2}\"",
                    HttpUtility.HtmlAttributeEncode(item.Name), item.GetType().Name, HttpUtility.HtmlAttributeEncode(item.ToolTip));
                if (imageItem != null)
                    writer.Write(" data-clientaction=\"{0}\"", HttpUtility.HtmlAttributeEncode(imageItem.ClientAction));
                writer.Write(">");
                if (imageItem != null && !string.IsNullOrEmpty(imageItem.DefaultImage))
                    writer.Write("<img src=\"{0}\" alt=\"\" />", HttpUtility.HtmlAttributeEncode(imageItem.Disabled && !string.IsNullOrEmpty(imageItem.DisabledImage) ? imageItem.DisabledImage : imageItem.DefaultImage));
                writer.Write("{0}</span>", HttpUtility.HtmlEncode(item.Text));
            }
        }
    }
}
