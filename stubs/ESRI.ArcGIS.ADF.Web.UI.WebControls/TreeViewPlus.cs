// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// The tree view control, its nodes, and the small generic tree used for layer definitions.
//
// Client protocol: a node click sends the callback argument "EventArg=nodeClicked&NodeID=<id>",
// a selection "EventArg=nodeSelected&NodeID=<id>", an expansion "EventArg=nodeExpanded&NodeID=<id>"
// (see Callbacks.cs for the callback reply). Refresh() answers with the re-rendered tree.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.IO;
using System.Web;
using System.Web.UI;

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// What a click on a node does.
    /// </summary>
    public enum TreeViewPlusNodeClickBehavior
    {
        Select,
        SelectNode,
        ExpandCollapse,
        NoClick
    }

    /// <summary>
    /// Something that holds tree nodes: the tree itself or a node.
    /// </summary>
    public interface ITreeViewPlusNodeContainer
    {
        TreeViewPlusNodeCollection Nodes { get; }
    }

    public class TreeViewPlusNodeEventArgs : EventArgs
    {
        private TreeViewPlusNode _node;

        public TreeViewPlusNodeEventArgs(TreeViewPlusNode node)
        {
            _node = node;
        }

        public TreeViewPlusNode Node
        {
            get { return _node; }
        }
    }

    public delegate void TreeViewPlusNodeSelectedEventHandler(object sender, TreeViewPlusNodeEventArgs args);
    public delegate void TreeViewPlusNodeExpandedEventHandler(object sender, TreeViewPlusNodeEventArgs args);
    public delegate void TreeViewPlusNodeClickedEventHandler(object sender, TreeViewPlusNodeEventArgs args);

    /// <summary>
    /// The child nodes of a container; adding a node makes the container its parent.
    /// </summary>
    public class TreeViewPlusNodeCollection : Collection<TreeViewPlusNode>
    {
        private ITreeViewPlusNodeContainer _owner;

        public TreeViewPlusNodeCollection(ITreeViewPlusNodeContainer owner)
        {
            _owner = owner;
        }

        /// <summary>
        /// Gives the nodes a new container (a tree control of a later request holding the same nodes).
        /// </summary>
        internal void SetOwner(ITreeViewPlusNodeContainer owner)
        {
            _owner = owner;
            foreach (TreeViewPlusNode node in this)
                node.Parent = owner;
        }

        internal ITreeViewPlusNodeContainer Owner
        {
            get { return _owner; }
        }

        protected override void InsertItem(int index, TreeViewPlusNode item)
        {
            // the node is not taken out of a collection it is in already (callers copy nodes while
            // enumerating their old collection); its parent becomes the new container
            item.Parent = _owner;
            base.InsertItem(index, item);
        }

        protected override void SetItem(int index, TreeViewPlusNode item)
        {
            Release(this[index]);
            item.Parent = _owner;
            base.SetItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            Release(this[index]);
            base.RemoveItem(index);
        }

        protected override void ClearItems()
        {
            foreach (TreeViewPlusNode node in this)
                Release(node);
            base.ClearItems();
        }

        /// <summary>
        /// Clears the parent of a node leaving this collection, unless it was added elsewhere since.
        /// </summary>
        private void Release(TreeViewPlusNode node)
        {
            if (node.Parent == _owner)
                node.Parent = null;
        }
    }

    /// <summary>
    /// A node of a TreeViewPlus.
    /// </summary>
    public class TreeViewPlusNode : ITreeViewPlusNodeContainer
    {
        private readonly string _nodeID = "n" + Guid.NewGuid().ToString("N");
        private TreeViewPlusNodeCollection _nodes;
        private Dictionary<string, string> _textCellAttributes = new Dictionary<string, string>();
        private Dictionary<string, string> _textCellStyleAttributes = new Dictionary<string, string>();

        public TreeViewPlusNode()
        {
            ShowCheckBox = true;
            ShowClearButton = true;
            ClickBehavior = TreeViewPlusNodeClickBehavior.Select;
        }

        /// <summary>
        /// A node whose text and value are both the given text.
        /// </summary>
        public TreeViewPlusNode(string text)
            : this()
        {
            Text = text;
            Value = text;
        }

        /// <summary>
        /// A node showing the given text and carrying the given value.
        /// </summary>
        public TreeViewPlusNode(string value, string text)
            : this()
        {
            Text = text;
            Value = value;
        }

        public string NodeID
        {
            get { return _nodeID; }
        }

        public string Text { get; set; }
        public string Value { get; set; }
        public string ToolTip { get; set; }
        public object Data { get; set; }
        public bool Expanded { get; set; }
        public bool ShowCheckBox { get; set; }
        public bool ShowClearButton { get; set; }
        public bool AlwaysShowExpandCollapseButton { get; set; }
        public TreeViewPlusNodeClickBehavior ClickBehavior { get; set; }
        public string LegendCollapsedImage { get; set; }
        public string LegendExpandedImage { get; set; }

        /// <summary>
        /// Extra attributes of the text cell (e.g. "ondblclick").
        /// </summary>
        public Dictionary<string, string> TextCellAttributes
        {
            get { return _textCellAttributes; }
        }

        /// <summary>
        /// Extra style entries of the text cell (e.g. "padding").
        /// </summary>
        public Dictionary<string, string> TextCellStyleAttributes
        {
            get { return _textCellStyleAttributes; }
        }

        /// <summary>
        /// The tree or node holding this node.
        /// </summary>
        public ITreeViewPlusNodeContainer Parent { get; internal set; }

        public TreeViewPlusNodeCollection Nodes
        {
            get
            {
                if (_nodes == null)
                    _nodes = new TreeViewPlusNodeCollection(this);
                return _nodes;
            }
        }

        /// <summary>
        /// 1 for a node directly in the tree, 2 for its children and so on.
        /// </summary>
        public int Depth
        {
            get
            {
                TreeViewPlusNode parent = Parent as TreeViewPlusNode;
                return parent == null ? 1 : parent.Depth + 1;
            }
        }

        /// <summary>
        /// The values from the top node down to this one, separated by '/'.
        /// </summary>
        public string ValuePath
        {
            get
            {
                TreeViewPlusNode parent = Parent as TreeViewPlusNode;
                return parent == null ? Value : parent.ValuePath + "/" + Value;
            }
        }

        /// <summary>
        /// The tree this node is in, or null.
        /// </summary>
        internal TreeViewPlus TreeView
        {
            get
            {
                ITreeViewPlusNodeContainer container = Parent;
                while (container is TreeViewPlusNode)
                    container = ((TreeViewPlusNode)container).Parent;
                return container as TreeViewPlus;
            }
        }

        /// <summary>
        /// Sends the current state of this node to the client in the tree's callback results.
        /// </summary>
        public void Refresh()
        {
            TreeViewPlus tree = TreeView;
            if (tree != null)
                tree.CallbackResults.Add(new CallbackResult("TreeViewPlusNode", NodeID, "outercontent", tree.RenderNode(this)));
        }
    }

    /// <summary>
    /// A tree of nodes rendered as nested lists, with selection and expansion by callback.
    /// The nodes and the selection are kept in the control's session state.
    /// </summary>
    public class TreeViewPlus : CompositeControl, ITreeViewPlusNodeContainer
    {

        public event TreeViewPlusNodeSelectedEventHandler NodeSelected;
        public event TreeViewPlusNodeExpandedEventHandler NodeExpanded;
        public event TreeViewPlusNodeClickedEventHandler NodeClicked;

        [Browsable(false)]
        public TreeViewPlusNodeCollection Nodes
        {
            get
            {
                TreeViewPlusNodeCollection nodes = StateManager["Nodes"] as TreeViewPlusNodeCollection;
                if (nodes == null)
                {
                    nodes = new TreeViewPlusNodeCollection(this);
                    StateManager["Nodes"] = nodes;
                }
                else if (nodes.Owner != this)
                    nodes.SetOwner(this);
                return nodes;
            }
        }

        [Browsable(false)]
        public TreeViewPlusNode SelectedNode
        {
            // through Nodes first, so that the nodes of an earlier request belong to this tree
            get { return Nodes == null ? null : StateManager["SelectedNode"] as TreeViewPlusNode; }
            set { StateManager["SelectedNode"] = value; }
        }

        /// <summary>
        /// Finds a node anywhere in the tree by its NodeID.
        /// </summary>
        internal TreeViewPlusNode FindNodeByID(string nodeID)
        {
            return FindNode(Nodes, nodeID);
        }

        private static TreeViewPlusNode FindNode(TreeViewPlusNodeCollection nodes, string nodeID)
        {
            foreach (TreeViewPlusNode node in nodes)
            {
                if (node.NodeID == nodeID)
                    return node;
                TreeViewPlusNode found = FindNode(node.Nodes, nodeID);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>
        /// Sends the whole tree to the client in the callback results.
        /// </summary>
        public void Refresh()
        {
            CallbackResults.Add(CallbackResult.CreateSetInnerContent(ClientID, RenderNodes()));
        }

        public override string GetCallbackResult()
        {
            NameValueCollection arguments = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);
            TreeViewPlusNode node = FindNodeByID(arguments["NodeID"]);
            if (node != null)
            {
                TreeViewPlusNodeEventArgs args = new TreeViewPlusNodeEventArgs(node);
                switch (arguments["EventArg"])
                {
                    case "nodeSelected":
                        SelectedNode = node;
                        if (NodeSelected != null)
                            NodeSelected(this, args);
                        break;
                    case "nodeExpanded":
                        node.Expanded = true;
                        if (NodeExpanded != null)
                            NodeExpanded(this, args);
                        break;
                    case "nodeCollapsed":
                        node.Expanded = false;
                        break;
                    case "nodeClicked":
                        if (node.ClickBehavior == TreeViewPlusNodeClickBehavior.Select || node.ClickBehavior == TreeViewPlusNodeClickBehavior.SelectNode)
                        {
                            SelectedNode = node;
                            if (NodeSelected != null)
                                NodeSelected(this, args);
                        }
                        else if (node.ClickBehavior == TreeViewPlusNodeClickBehavior.ExpandCollapse)
                        {
                            node.Expanded = !node.Expanded;
                            if (node.Expanded && NodeExpanded != null)
                                NodeExpanded(this, args);
                        }
                        if (NodeClicked != null)
                            NodeClicked(this, args);
                        break;
                }
            }
            return base.GetCallbackResult();
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write(RenderNodes());
        }

        /// <summary>
        /// The tree's callback statement, which the client script (Callbacks.js) runs for node clicks.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute("data-callback", CallbackFunctionString);
        }

        internal string RenderNodes()
        {
            StringWriter html = new StringWriter();
            html.Write("<ul>");
            foreach (TreeViewPlusNode node in Nodes)
                html.Write(RenderNode(node));
            html.Write("</ul>");
            return html.ToString();
        }

        /// <summary>
        /// A node as a list item: legend image, optional check box, text, and its children.
        /// </summary>
        internal string RenderNode(TreeViewPlusNode node)
        {
            StringWriter html = new StringWriter();
            html.Write("<li id=\"{0}\" data-click=\"{1}\"{2}>", node.NodeID, node.ClickBehavior,
                node == SelectedNode ? " class=\"selected\"" : string.Empty);
            string image = node.Expanded ? node.LegendExpandedImage : node.LegendCollapsedImage;
            if (!string.IsNullOrEmpty(image))
                html.Write("<img src=\"{0}\" alt=\"\" />", HttpUtility.HtmlAttributeEncode(ResolveClientUrl(image)));
            if (node.ShowCheckBox)
                html.Write("<input type=\"checkbox\" />");
            html.Write("<span");
            if (!string.IsNullOrEmpty(node.ToolTip))
                html.Write(" title=\"{0}\"", HttpUtility.HtmlAttributeEncode(node.ToolTip));
            foreach (KeyValuePair<string, string> attribute in node.TextCellAttributes)
                html.Write(" {0}=\"{1}\"", attribute.Key, HttpUtility.HtmlAttributeEncode(attribute.Value));
            if (node.TextCellStyleAttributes.Count > 0)
            {
                html.Write(" style=\"");
                foreach (KeyValuePair<string, string> style in node.TextCellStyleAttributes)
                    html.Write("{0}:{1};", style.Key, HttpUtility.HtmlAttributeEncode(style.Value));
                html.Write("\"");
            }
            html.Write(">{0}</span>", HttpUtility.HtmlEncode(node.Text));
            if (node.Nodes.Count > 0 || node.AlwaysShowExpandCollapseButton)
            {
                html.Write(node.Expanded ? "<ul>" : "<ul style=\"display:none\">");
                foreach (TreeViewPlusNode child in node.Nodes)
                    html.Write(RenderNode(child));
                html.Write("</ul>");
            }
            html.Write("</li>");
            return html.ToString();
        }
    }

    /// <summary>
    /// A node of a Tree: a text, data and child nodes.
    /// </summary>
    [Serializable]
    public class TreeNode<TData>
    {
        private List<TreeNode<TData>> _nodes = new List<TreeNode<TData>>();

        public TreeNode()
        {
        }

        public TreeNode(string text, TData data)
        {
            Text = text;
            Data = data;
        }

        public string Text { get; set; }
        public TData Data { get; set; }

        public List<TreeNode<TData>> Nodes
        {
            get { return _nodes; }
        }
    }

    /// <summary>
    /// A tree of data nodes (TKey names the kind of key the tree is organised by).
    /// </summary>
    [Serializable]
    public class Tree<TKey, TData>
    {
        private List<TreeNode<TData>> _nodes = new List<TreeNode<TData>>();

        public List<TreeNode<TData>> Nodes
        {
            get { return _nodes; }
        }

        /// <summary>
        /// The first node with the text, searching level by level from the top.
        /// </summary>
        public TreeNode<TData> FindNode(string text)
        {
            List<TreeNode<TData>> level = _nodes;
            while (level.Count > 0)
            {
                List<TreeNode<TData>> next = new List<TreeNode<TData>>();
                foreach (TreeNode<TData> node in level)
                {
                    if (string.Compare(node.Text, text) == 0)
                        return node;
                    next.AddRange(node.Nodes);
                }
                level = next;
            }
            return null;
        }
    }
}
