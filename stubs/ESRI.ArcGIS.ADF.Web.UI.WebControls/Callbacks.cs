// Stand-in for the ESRI ADF web controls library (not served by any registry): members called by the project only.
// Callback plumbing shared by the controls: base controls, callback results and the callback button.
//
// Client protocol (for the page scripts):
// - CallbackFunctionString is a script statement that sends a callback for the control. Before it
//   is evaluated the script defines the variables `argument` (the argument string, a query string
//   such as "EventArg=nodeSelected&NodeID=n1") and `context` (passed through untouched). The reply
//   is handed to the global function processCallbackResult(response, context).
// - The reply (GetCallbackResult, CallbackResultCollection.ToString) is a JSON array; each element
//   is {"controlType":..,"controlID":..,"eventArg":..,"params":[..]}. eventArg is one of
//   "javascript" (params[0] is script to evaluate), "innercontent" (set innerHTML of the element
//   controlID to params[0]), "src" (set the src of the image controlID to params[0]),
//   "outercontent" (replace the whole element controlID, e.g. a tree node, by params[0]),
//   "invoke" (call the global function params[0] with the remaining params as arguments).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.SessionState;
using System.Web.UI;

[assembly: WebResource(ESRI.ArcGIS.ADF.Web.UI.WebControls.CallbackUtility.ScriptName, "application/x-javascript")]

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls
{
    /// <summary>
    /// One instruction for the client, produced while a callback is handled.
    /// </summary>
    public class CallbackResult
    {
        private string _controlType;
        private string _controlID;
        private string _eventArg;
        private object[] _parameters;

        public CallbackResult(string controlType, string controlID, string eventArg, params object[] parameters)
        {
            _controlType = controlType;
            _controlID = controlID;
            _eventArg = eventArg;
            _parameters = parameters ?? new object[0];
        }

        public CallbackResult(Control control, string eventArg, params object[] parameters)
            : this(control == null ? null : control.GetType().Name, control == null ? null : control.ClientID, eventArg, parameters)
        {
        }

        internal string ControlType
        {
            get { return _controlType; }
        }

        internal string ControlID
        {
            get { return _controlID; }
        }

        internal string EventArg
        {
            get { return _eventArg; }
        }

        internal object[] Parameters
        {
            get { return _parameters; }
        }

        /// <summary>
        /// A result that makes the client evaluate the script.
        /// </summary>
        public static CallbackResult CreateJavaScript(string script)
        {
            return new CallbackResult(null, null, "javascript", script);
        }

        /// <summary>
        /// A result that sets the src of the image element with the given client id.
        /// </summary>
        public static CallbackResult CreateSetImageSource(string imageClientID, string url)
        {
            return new CallbackResult("Image", imageClientID, "src", url);
        }

        /// <summary>
        /// A result that replaces the inner HTML of the element with the given client id.
        /// </summary>
        public static CallbackResult CreateSetInnerContent(string clientID, string html)
        {
            return new CallbackResult("div", clientID, "innercontent", html);
        }

        internal Dictionary<string, object> ToDictionary()
        {
            Dictionary<string, object> result = new Dictionary<string, object>();
            result["controlType"] = _controlType;
            result["controlID"] = _controlID;
            result["eventArg"] = _eventArg;
            string[] parameters = new string[_parameters.Length];
            for (int i = 0; i < _parameters.Length; i++)
                parameters[i] = _parameters[i] == null ? null : Convert.ToString(_parameters[i], System.Globalization.CultureInfo.InvariantCulture);
            result["params"] = parameters;
            return result;
        }

        public override string ToString()
        {
            return new JavaScriptSerializer().Serialize(ToDictionary());
        }
    }

    /// <summary>
    /// The results of one callback, in the order they are applied on the client.
    /// </summary>
    public class CallbackResultCollection : List<CallbackResult>
    {
        /// <summary>
        /// Appends all results of another collection.
        /// </summary>
        public void CopyFrom(CallbackResultCollection results)
        {
            if (results == null || results == this)
                return;
            AddRange(results);
        }

        /// <summary>
        /// The JSON array the client reads (see the comment at the top of this file).
        /// </summary>
        public override string ToString()
        {
            List<Dictionary<string, object>> list = new List<Dictionary<string, object>>();
            foreach (CallbackResult result in this)
                if (result != null)
                    list.Add(result.ToDictionary());
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            serializer.MaxJsonLength = int.MaxValue;
            return serializer.Serialize(list);
        }
    }

    /// <summary>
    /// Helpers for callback argument strings.
    /// </summary>
    public static class CallbackUtility
    {
        internal const string ScriptName = "ESRI.ArcGIS.ADF.Web.UI.WebControls.Callbacks.js";

        /// <summary>
        /// Puts the script that applies callback replies (Callbacks.js) on the control's page.
        /// </summary>
        internal static void RegisterScript(Control control)
        {
            ScriptManager.RegisterClientScriptResource(control, typeof(CallbackUtility), ScriptName);
        }

        /// <summary>
        /// Splits "a=1&amp;b=2" into a name/value collection. Each pair is split at its first '='; values
        /// are taken as sent (scripts encode '&amp;' themselves, e.g. as "__amp__").
        /// </summary>
        public static NameValueCollection ParseStringIntoNameValueCollection(string argument)
        {
            NameValueCollection values = new NameValueCollection();
            if (string.IsNullOrEmpty(argument))
                return values;
            foreach (string pair in argument.Split('&'))
            {
                if (pair.Length == 0)
                    continue;
                int equals = pair.IndexOf('=');
                if (equals < 0)
                    values[pair] = string.Empty;
                else
                    values[pair.Substring(0, equals)] = pair.Substring(equals + 1);
            }
            return values;
        }

        internal static bool IsAsync(Page page)
        {
            if (page == null)
                return false;
            ScriptManager manager = ScriptManager.GetCurrent(page);
            return page.IsCallback || (manager != null && manager.IsInAsyncPostBack);
        }

        /// <summary>
        /// The callback statement of a control (see the comment at the top of this file).
        /// </summary>
        internal static string GetCallbackFunctionString(Control control)
        {
            if (control.Page == null)
                return string.Empty;
            return control.Page.ClientScript.GetCallbackEventReference(control, "argument", "processCallbackResult", "context", true);
        }
    }

    /// <summary>
    /// State of a control kept in the session for the page it is on, so that it survives callbacks
    /// and postbacks (controls not on a page keep it in memory).
    /// </summary>
    public class StateManager
    {
        private readonly Control _owner;
        private Dictionary<string, object> _state;
        private string _sessionKey;

        public StateManager(Control owner)
        {
            _owner = owner;
        }

        private Dictionary<string, object> State
        {
            get
            {
                if (_sessionKey != null)
                    return _state;
                Page page = _owner.Page;
                HttpSessionState session = HttpContext.Current == null ? null : HttpContext.Current.Session;
                if (page == null || session == null)
                {
                    if (_state == null)
                        _state = new Dictionary<string, object>();
                    return _state;
                }
                _sessionKey = "WebControlState:" + page.AppRelativeVirtualPath + ":" + _owner.UniqueID;
                Dictionary<string, object> stored = session[_sessionKey] as Dictionary<string, object>;
                if (stored == null || !(page.IsPostBack || page.IsCallback))
                {
                    stored = _state ?? new Dictionary<string, object>();
                    session[_sessionKey] = stored;
                }
                _state = stored;
                return _state;
            }
        }

        internal object this[string name]
        {
            get
            {
                object value;
                return State.TryGetValue(name, out value) ? value : null;
            }
            set { State[name] = value; }
        }

        /// <summary>
        /// Returns the value stored under the name, storing a new one first when there is none.
        /// </summary>
        internal T GetOrCreate<T>(string name) where T : new()
        {
            object value;
            if (!State.TryGetValue(name, out value) || !(value is T))
            {
                value = new T();
                State[name] = value;
            }
            return (T)value;
        }

        /// <summary>
        /// Forgets all state of the control; with disposeValues the values that hold resources
        /// (IDisposable) are disposed first.
        /// </summary>
        public void RemoveAllSessionState(bool disposeValues)
        {
            Dictionary<string, object> state = State;
            if (disposeValues)
                foreach (object value in state.Values)
                {
                    IDisposable disposable = value as IDisposable;
                    if (disposable != null)
                        disposable.Dispose();
                }
            state.Clear();
        }
    }

    /// <summary>
    /// Base of the web controls that take part in callbacks.
    /// </summary>
    public class WebControl : System.Web.UI.WebControls.WebControl, ICallbackEventHandler
    {
        protected string _callbackArg;
        private CallbackResultCollection _callbackResults;
        private StateManager _stateManager;

        public WebControl()
            : base(HtmlTextWriterTag.Div)
        {
        }

        public WebControl(HtmlTextWriterTag tag)
            : base(tag)
        {
        }

        /// <summary>
        /// The argument of the callback being handled.
        /// </summary>
        [Browsable(false)]
        public string CallbackEventArgument
        {
            get { return _callbackArg; }
        }

        /// <summary>
        /// Results collected for the client while the current callback is handled.
        /// </summary>
        [Browsable(false)]
        public CallbackResultCollection CallbackResults
        {
            get
            {
                if (_callbackResults == null)
                    _callbackResults = new CallbackResultCollection();
                return _callbackResults;
            }
        }

        /// <summary>
        /// Script statement sending a callback to this control (see the top of this file).
        /// </summary>
        [Browsable(false)]
        public string CallbackFunctionString
        {
            get { return CallbackUtility.GetCallbackFunctionString(this); }
        }

        /// <summary>
        /// Whether scripts and images come from the embedded web resources rather than from files.
        /// </summary>
        public bool UseDefaultWebResources
        {
            get { object value = ViewState["UseDefaultWebResources"]; return value == null || (bool)value; }
            set { ViewState["UseDefaultWebResources"] = value; }
        }

        [Browsable(false)]
        public StateManager StateManager
        {
            get
            {
                if (_stateManager == null)
                    _stateManager = new StateManager(this);
                return _stateManager;
            }
        }

        /// <summary>
        /// Whether the current request is a callback or an asynchronous postback.
        /// </summary>
        [Browsable(false)]
        public bool IsAsync
        {
            get { return CallbackUtility.IsAsync(Page); }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            CallbackUtility.RegisterScript(this);
        }

        public virtual void RaiseCallbackEvent(string eventArgument)
        {
            _callbackArg = eventArgument;
        }

        public virtual string GetCallbackResult()
        {
            return CallbackResults.ToString();
        }
    }

    /// <summary>
    /// Base of the composite web controls that take part in callbacks.
    /// </summary>
    public class CompositeControl : System.Web.UI.WebControls.CompositeControl, ICallbackEventHandler
    {
        protected string _callbackArg;
        private CallbackResultCollection _callbackResults;
        private StateManager _stateManager;

        [Browsable(false)]
        public string CallbackEventArgument
        {
            get { return _callbackArg; }
        }

        [Browsable(false)]
        public CallbackResultCollection CallbackResults
        {
            get
            {
                if (_callbackResults == null)
                    _callbackResults = new CallbackResultCollection();
                return _callbackResults;
            }
        }

        [Browsable(false)]
        public string CallbackFunctionString
        {
            get { return CallbackUtility.GetCallbackFunctionString(this); }
        }

        public bool UseDefaultWebResources
        {
            get { object value = ViewState["UseDefaultWebResources"]; return value == null || (bool)value; }
            set { ViewState["UseDefaultWebResources"] = value; }
        }

        [Browsable(false)]
        public StateManager StateManager
        {
            get
            {
                if (_stateManager == null)
                    _stateManager = new StateManager(this);
                return _stateManager;
            }
        }

        /// <summary>
        /// Whether the current request is a callback or an asynchronous postback.
        /// </summary>
        [Browsable(false)]
        public bool IsAsync
        {
            get { return CallbackUtility.IsAsync(Page); }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            CallbackUtility.RegisterScript(this);
        }

        public virtual void RaiseCallbackEvent(string eventArgument)
        {
            _callbackArg = eventArgument;
        }

        public virtual string GetCallbackResult()
        {
            return CallbackResults.ToString();
        }
    }

    /// <summary>
    /// A button that sends a callback instead of a postback and raises Clicked on the server.
    /// </summary>
    public class CallbackButton : WebControl
    {
        private NameValueCollection _callbackArguments;

        public CallbackButton()
            : base(HtmlTextWriterTag.Input)
        {
        }

        public event EventHandler Clicked;

        public string Text
        {
            get { return (string)ViewState["Text"] ?? string.Empty; }
            set { ViewState["Text"] = value; }
        }

        /// <summary>
        /// Script expression evaluated in the browser at click time; its value (a query string such
        /// as "siteID=12&amp;newname=Parcels") is the callback argument.
        /// </summary>
        public string CallbackArgumentsJavaScript
        {
            get { return (string)ViewState["CallbackArgumentsJavaScript"] ?? string.Empty; }
            set { ViewState["CallbackArgumentsJavaScript"] = value; }
        }

        /// <summary>
        /// The arguments of the callback being handled, by name.
        /// </summary>
        [Browsable(false)]
        public NameValueCollection CallbackArguments
        {
            get
            {
                if (_callbackArguments == null)
                    _callbackArguments = CallbackUtility.ParseStringIntoNameValueCollection(_callbackArg);
                return _callbackArguments;
            }
        }

        /// <summary>
        /// The click script is in the onclick attribute from Load on, so the page's PreRender can read it
        /// (and build other buttons' clicks from it); it is written afresh when the button renders.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            SetClickScript();
        }

        private void SetClickScript()
        {
            string argument = string.IsNullOrEmpty(CallbackArgumentsJavaScript) ? "''" : CallbackArgumentsJavaScript.TrimEnd(' ', ';');
            Attributes["onclick"] = "var argument=(" + argument + ");var context=null;" + CallbackFunctionString + ";return false;";
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            SetClickScript();
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "button");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text);
        }

        public override void RaiseCallbackEvent(string eventArgument)
        {
            base.RaiseCallbackEvent(eventArgument);
            _callbackArguments = null;
        }

        public override string GetCallbackResult()
        {
            OnClicked(EventArgs.Empty);
            return base.GetCallbackResult();
        }

        protected virtual void OnClicked(EventArgs e)
        {
            if (Clicked != null)
                Clicked(this, e);
        }
    }
}
