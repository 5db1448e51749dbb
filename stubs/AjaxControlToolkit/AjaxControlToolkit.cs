// Stand-in for AjaxControlToolkit (not served by the registry): members called by the project only.
using System.Collections;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;

[assembly: WebResource("AjaxControlToolkit.Behaviors.js", "application/x-javascript")]

namespace AjaxControlToolkit
{
    /// <summary>
    /// Common base of the extenders: resolves the server IDs the extenders are given into client IDs
    /// and points to the client behaviours in Behaviors.js.
    /// </summary>
    public abstract class ExtenderControlBase : ExtenderControl
    {
        internal const string BehaviorsScriptName = "AjaxControlToolkit.Behaviors.js";

        /// <summary>Client ID of the control with the given server ID, or the ID itself for plain HTML elements.</summary>
        protected string ResolveControlClientID(string controlID)
        {
            if (string.IsNullOrEmpty(controlID))
                return controlID;
            Control control = NamingContainer != null ? NamingContainer.FindControl(controlID) : null;
            return control != null ? control.ClientID : controlID;
        }

        protected override IEnumerable<ScriptReference> GetScriptReferences()
        {
            yield return new ScriptReference(BehaviorsScriptName, typeof(ExtenderControlBase).Assembly.FullName);
        }

        /// <summary>Describes the client behaviour (found with $find(ClientID)) with the given state.</summary>
        protected ScriptBehaviorDescriptor CreateBehaviorDescriptor(string clientType, Control targetControl, IDictionary<string, object> state)
        {
            ScriptBehaviorDescriptor descriptor = new ScriptBehaviorDescriptor(clientType, targetControl.ClientID);
            descriptor.ID = ClientID;
            descriptor.AddProperty("state", state);
            return descriptor;
        }
    }

    /// <summary>
    /// Shows the popup control over a background when the target control is clicked; the OK and
    /// Cancel controls hide it again and run their scripts. X and Y place the popup (centred when negative).
    /// </summary>
    public class ModalPopupExtender : ExtenderControlBase
    {
        private int _x = -1;
        private int _y = -1;

        public string PopupControlID { get; set; }
        public string BackgroundCssClass { get; set; }
        public string OkControlID { get; set; }
        public string CancelControlID { get; set; }
        public string OnOkScript { get; set; }
        public string OnCancelScript { get; set; }

        public int X
        {
            get { return _x; }
            set { _x = value; }
        }

        public int Y
        {
            get { return _y; }
            set { _y = value; }
        }

        protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors(Control targetControl)
        {
            Dictionary<string, object> state = new Dictionary<string, object>();
            state["PopupControlID"] = ResolveControlClientID(PopupControlID);
            state["BackgroundCssClass"] = BackgroundCssClass;
            state["OkControlID"] = ResolveControlClientID(OkControlID);
            state["CancelControlID"] = ResolveControlClientID(CancelControlID);
            state["OnOkScript"] = OnOkScript;
            state["OnCancelScript"] = OnCancelScript;
            state["X"] = X;
            state["Y"] = Y;
            yield return CreateBehaviorDescriptor("AjaxControlToolkit.ModalPopupBehavior", targetControl, state);
        }
    }

    public enum HorizontalSide
    {
        Left,
        Center,
        Right
    }

    public enum VerticalSide
    {
        Top,
        Middle,
        Bottom
    }

    /// <summary>Keeps the target control at one side of the browser window, VerticalOffset pixels from the edge.</summary>
    public class AlwaysVisibleControlExtender : ExtenderControlBase
    {
        public HorizontalSide HorizontalSide { get; set; }
        public VerticalSide VerticalSide { get; set; }
        public int VerticalOffset { get; set; }

        protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors(Control targetControl)
        {
            Dictionary<string, object> state = new Dictionary<string, object>();
            state["HorizontalSide"] = HorizontalSide.ToString();
            state["VerticalSide"] = VerticalSide.ToString();
            state["VerticalOffset"] = VerticalOffset;
            yield return CreateBehaviorDescriptor("AjaxControlToolkit.AlwaysVisibleControlBehavior", targetControl, state);
        }
    }

    /// <summary>
    /// A stack of panes, each a header and a content part; only the selected pane shows its content.
    /// </summary>
    public class Accordion : WebControl
    {
        private AccordionPaneCollection _panes;

        public Accordion()
        {
            RequireOpenedPane = true;
        }

        public AccordionPaneCollection Panes
        {
            get
            {
                if (_panes == null)
                    _panes = new AccordionPaneCollection(this);
                return _panes;
            }
        }

        public int SelectedIndex { get; set; }

        /// <summary>When set, a pane is always open: an index outside the panes opens the first one.</summary>
        public bool RequireOpenedPane { get; set; }

        /// <summary>When set, clicks inside a header do not post the page back.</summary>
        public bool SuppressHeaderPostbacks { get; set; }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            List<AccordionPane> panes = new List<AccordionPane>(Panes);
            int openIndex = SelectedIndex;
            if ((openIndex < 0 || openIndex >= panes.Count) && RequireOpenedPane)
                openIndex = 0;
            for (int i = 0; i < panes.Count; i++)
            {
                panes[i].IsOpen = i == openIndex;
                panes[i].SuppressHeaderPostbacks = SuppressHeaderPostbacks;
                panes[i].RenderControl(writer);
            }
        }
    }

    /// <summary>The panes of an accordion, kept as its child controls.</summary>
    public class AccordionPaneCollection : IEnumerable<AccordionPane>
    {
        private readonly Accordion _owner;

        internal AccordionPaneCollection(Accordion owner)
        {
            _owner = owner;
        }

        public void Add(AccordionPane pane)
        {
            _owner.Controls.Add(pane);
        }

        public IEnumerator<AccordionPane> GetEnumerator()
        {
            foreach (Control control in _owner.Controls)
            {
                AccordionPane pane = control as AccordionPane;
                if (pane != null)
                    yield return pane;
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>One pane of an accordion: its Header and Content templates are instantiated as its children.</summary>
    public class AccordionPane : WebControl
    {
        private Control _header;
        private Control _content;

        public ITemplate Header { get; set; }
        public ITemplate Content { get; set; }

        internal bool IsOpen { get; set; }
        internal bool SuppressHeaderPostbacks { get; set; }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        protected override void CreateChildControls()
        {
            Controls.Clear();
            _header = new Control();
            if (Header != null)
                Header.InstantiateIn(_header);
            Controls.Add(_header);
            _content = new Control();
            if (Content != null)
                Content.InstantiateIn(_content);
            Controls.Add(_content);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            EnsureChildControls();
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_header");
            if (SuppressHeaderPostbacks)
                writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "return false;");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            _header.RenderControl(writer);
            writer.RenderEndTag();
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_content");
            if (!IsOpen)
                writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            _content.RenderControl(writer);
            writer.RenderEndTag();
        }
    }

    /// <summary>
    /// A row of tabs, one per TabPanel child; a click makes a tab active and raises the client
    /// event named by OnClientActiveTabChanged.
    /// </summary>
    public class TabContainer : ScriptControl
    {
        public string OnClientActiveTabChanged { get; set; }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        private List<TabPanel> Tabs
        {
            get
            {
                List<TabPanel> tabs = new List<TabPanel>();
                foreach (Control control in Controls)
                {
                    TabPanel tab = control as TabPanel;
                    if (tab != null)
                        tabs.Add(tab);
                }
                return tabs;
            }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_header");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            List<TabPanel> tabs = Tabs;
            for (int i = 0; i < tabs.Count; i++)
            {
                if (i == 0)
                    writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_active");
                writer.RenderBeginTag(HtmlTextWriterTag.Span);
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_outer");
                writer.RenderBeginTag(HtmlTextWriterTag.Span);
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_inner");
                writer.RenderBeginTag(HtmlTextWriterTag.Span);
                tabs[i].RenderControl(writer);
                writer.RenderEndTag();
                writer.RenderEndTag();
                writer.RenderEndTag();
            }
            writer.RenderEndTag();
        }

        protected override IEnumerable<ScriptDescriptor> GetScriptDescriptors()
        {
            List<string> tabIDs = new List<string>();
            foreach (TabPanel tab in Tabs)
                tabIDs.Add(tab.ClientID);
            ScriptControlDescriptor descriptor = new ScriptControlDescriptor("AjaxControlToolkit.TabContainer", ClientID);
            descriptor.AddProperty("tabIDs", tabIDs);
            if (!string.IsNullOrEmpty(OnClientActiveTabChanged))
                descriptor.AddEvent("activeTabChanged", OnClientActiveTabChanged);
            yield return descriptor;
        }

        protected override IEnumerable<ScriptReference> GetScriptReferences()
        {
            yield return new ScriptReference(ExtenderControlBase.BehaviorsScriptName, typeof(TabContainer).Assembly.FullName);
        }
    }

    /// <summary>One tab of a TabContainer; it renders the instantiated HeaderTemplate as the tab caption.</summary>
    public class TabPanel : WebControl
    {
        public ITemplate HeaderTemplate { get; set; }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Span; }
        }

        protected override void CreateChildControls()
        {
            Controls.Clear();
            if (HeaderTemplate != null)
                HeaderTemplate.InstantiateIn(this);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "ajax__tab_tab");
        }
    }
}
