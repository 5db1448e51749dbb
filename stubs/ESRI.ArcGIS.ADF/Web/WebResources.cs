// Stand-in for the ESRI ADF web core library's script and resource helpers (not served by any registry): members called by the project only.
using System;
using System.Web.UI;

namespace ESRI.ArcGIS.ADF.Web
{
    /// <summary>
    /// Where a page finds the library's web resources (scripts, images): embedded in the
    /// assembly, or in a folder of the application.
    /// </summary>
    public class WebResourceLocation
    {
        private Page _page;
        private bool _useEmbeddedResources;

        public WebResourceLocation(Page page)
        {
            _page = page;
        }

        public Page Page
        {
            get { return _page; }
        }

        public bool UseEmbeddedResources
        {
            get { return _useEmbeddedResources; }
            set { _useEmbeddedResources = value; }
        }
    }

    /// <summary>
    /// A script a piece of html needs loaded: inline code or a source url.
    /// </summary>
    [Serializable]
    public class ScriptTag
    {
        private string _source;
        private string _code;

        public ScriptTag(string source, string code)
        {
            _source = source;
            _code = code;
        }

        public string Source
        {
            get { return _source; }
        }

        public string Code
        {
            get { return _code; }
        }
    }
}
