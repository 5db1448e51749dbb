/*
 * Builds the header and footer rows of a paged site list, and models an ADF web application that
 * can be loaded from a website folder on disk, saved back to it, and round-tripped through XML or
 * binary serialization. SiteManagerHeaderFooterTemplate receives its paging state in its
 * constructor and, when instantiated, adds a pager row, a column header row or a no-sites message.
 * ADFWebApplication reads page controls, themes, browser title, identity and web.config tag
 * prefixes from the folder in LoadWebApplicationFromPhysicalPath. SaveToPhysicalPath writes them
 * back in a fixed order that ends with the identity. Its XML and ISerializable paths write and
 * read the same fields in matching order, and the page controls travel as a serialized XML
 * document.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.Text;

using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Diagnostics;
using System.Web.SessionState;
using System.IO;
using System.Runtime.Serialization;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.Connection.Local;
using ESRI.ArcGIS.ADF.Connection.AGS;
using ESRI.ArcGIS.ADF.Connection;

using ESRI.ArcGIS.ADF.ApplicationBuilder;
using ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration;
using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.Display;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.Geometry;
using ESRI.ArcGIS.ADF.Web.Resources;
using System.Web.UI.WebControls.WebParts;
using ESRI.ArcGIS.ADF.Manager;

/// <summary>
/// Holds data source type names. HasArcGISLocalDatasources compares resource definitions against
/// AGSLocal, ignoring case.
/// </summary>
public abstract class DataSourceConstants
{
    public const string AGSLocal = "ArcGIS Server Local";
    public const string OGCWMS = "OGC WMS Service";
}

/// <summary>
/// Template for the header and footer of the site list. One instance is built per position, and the
/// isHeader flag decides which rows InstantiateIn adds.
/// </summary>
public class SiteManagerHeaderFooterTemplate : ITemplate
{
    /// <summary>
    /// When false, the header shows only the no-sites message and the footer adds nothing.
    /// </summary>
    private bool _hasSites;

    /// <summary>
    /// Zero-based page index. The pager shows page 0 as items starting at 1.
    /// </summary>
    private int _PageNumber;
    private int _PageCount;
    private int _PageSize;
    private int _TotalItems;
    private bool _isHeader;
    /// <summary>
    /// Read once in the constructor. When true, the Permissions column is left out of the header
    /// row.
    /// </summary>
    private bool isArcIMSManager = false;

    public SiteManagerHeaderFooterTemplate(bool hasSites, int pageNum, int pageCount, int pageSize, int totalItems, bool isHeader)
    {
        _hasSites = hasSites;
        _PageNumber = pageNum;
        _PageCount = pageCount;
        _PageSize = pageSize;
        _TotalItems = totalItems;
        _isHeader = isHeader;

        isArcIMSManager = AppSettings.IsArcIMSWebManager;
    }

    /// <summary>
    /// A header with sites gets the pager first and then the column titles, so the pager sits above
    /// them. A header without sites gets only the message. A footer gets the pager only when there
    /// are sites.
    /// </summary>
    public void InstantiateIn(Control container)
    {
        if (_isHeader)
        {
            if (_hasSites)
            {
                container.Controls.Add(CreatePagerRow());
                container.Controls.Add(CreateHeaderRow());
            }
            else
            {
                container.Controls.Add(CreateNoSitesRow());
            }
        }
        else
        {
            if (_hasSites)
            {
                container.Controls.Add(CreatePagerRow());
            }
        }
    }

    /// <summary>
    /// Builds a single header cell holding two localized messages on separate lines. The div resets
    /// the font weight so header cells don't render the text bold.
    /// </summary>
    private TableRow CreateNoSitesRow()
    {
        //Create the header row
        TableHeaderRow headerRow = new TableHeaderRow();

        TableHeaderCell headerCell = new TableHeaderCell();
        headerCell.HorizontalAlign = HorizontalAlign.Left;
        HtmlGenericControl text = new HtmlGenericControl("div");
        text.Style[HtmlTextWriterStyle.FontWeight] = "normal";

        //Message about how to create an App
        Label label = new Label();
        label.Text = global::Resources.ManagerResources.NoAppsLabel1;
        text.Controls.Add(label);

        //Second part of page
        label = new Label();
        label.Text = global::Resources.ManagerResources.NoAppsLabel2;
        text.Controls.Add(new LiteralControl("<br />"));
        text.Controls.Add(label);

        headerCell.Controls.Add(text);
        headerRow.Cells.Add(headerCell);

        return headerRow;
    }

    /// <summary>
    /// Adds Name, URL, optional Permissions, Edit and Delete columns in that order, so this row has
    /// five cells or four when isArcIMSManager is true.
    /// </summary>
    private TableRow CreateHeaderRow()
    {
        //Create the header row
        TableHeaderRow headerRow = new TableHeaderRow();

        TableHeaderCell headerCell = new TableHeaderCell();
        headerCell = new TableHeaderCell();
        headerCell.CssClass = "list-header";
        headerCell.Style["width"] = "150px";
        headerCell.Text = global::Resources.ManagerResources.Name;
        headerRow.Cells.Add(headerCell);

        headerCell = new TableHeaderCell();
        headerCell.CssClass = "list-header";
        headerCell.Text = global::Resources.ManagerResources.URL;
        headerRow.Cells.Add(headerCell);

        if (!isArcIMSManager)
        {
            headerCell = new TableHeaderCell();
            headerCell.CssClass = "list-header";
            headerCell.Style["width"] = "30px";
            headerCell.Text = global::Resources.ManagerResources.Permissions;
            headerRow.Cells.Add(headerCell);
        }

        headerCell = new TableHeaderCell();
        headerCell.CssClass = "list-header";
        headerCell.Style["width"] = "30px";
        headerCell.Text = global::Resources.ManagerResources.Edit;
        headerRow.Cells.Add(headerCell);

        headerCell = new TableHeaderCell();
        headerCell.CssClass = "list-header";
        headerCell.Style["width"] = "30px";
        headerCell.Text = global::Resources.ManagerResources.Delete;
        headerRow.Cells.Add(headerCell);

        return headerRow;
    }

    /// <summary>
    /// Builds one right-aligned row whose single cell spans five columns and holds the back link,
    /// the item range text and the forward link.
    /// </summary>
    private TableRow CreatePagerRow()
    {
        //Create the pager row
        TableRow pagerRow = new TableRow();
        pagerRow.HorizontalAlign = HorizontalAlign.Right;

        TableCell bColumn = new TableCell();
        bColumn.ColumnSpan = 5;

        //Create previous << link
        HyperLink backLink = new HyperLink();
        // Encoded because a HyperLink renders its Text as markup, so the raw angle brackets would
        // be read as a tag.
        backLink.Text = HttpUtility.HtmlEncode("<<");
        //Disable if this is the first page
        if (_PageNumber == 0)
        {
            backLink.Enabled = false;
            backLink.Attributes["style"] = "cursor:default";
        }
        else
        {
            // Paging runs on the client: the onclick calls SiteManager.GoToPage with the target
            // index, and return false stops the link's own navigation.
            backLink.Attributes["onclick"] = String.Format("SiteManager.GoToPage({0});return false;", _PageNumber - 1);
            backLink.Attributes["style"] = "cursor:pointer";
        }
        bColumn.Controls.Add(backLink);

        //Add the text for numbers
        Label lbl = new Label();
        // Example: page 2 with page size 10 and 25 items gives start 21 and end 30, which is
        // clamped to 25, so the text reads "21 - 25", the localized "of", then "25".
        int startNum = _PageNumber * _PageSize + 1;
        int endNum = startNum + _PageSize - 1;
        endNum = endNum > _TotalItems ? _TotalItems : endNum;
        // Placeholder 3 is the localized "of" word, so it is placed between the end number and the
        // total.
        lbl.Text = String.Format("{0} - {1} {3} {2}", startNum, endNum, _TotalItems, global::Resources.ManagerResources.Of);
        bColumn.Controls.Add(lbl);

        //Create next >> link
        HyperLink frontLink = new HyperLink();
        frontLink.Text = HttpUtility.HtmlEncode(">>");
        //Disable if this is the last page
        if (_PageNumber >= _PageCount - 1)
        {
            frontLink.Enabled = false;
            frontLink.Attributes["style"] = "cursor:default";
        }
        else
        {
            frontLink.Attributes["onclick"] = String.Format("SiteManager.GoToPage({0});return false;", _PageNumber + 1);
            frontLink.Attributes["style"] = "cursor:pointer";
        }
        bColumn.Controls.Add(frontLink);

        pagerRow.Cells.Add(bColumn);

        return pagerRow;
    }
}

/// <summary>
/// Represents a web application based on the ADF
/// Provides functionality of serializing the application in the folder
/// </summary>
[Serializable]
public class ADFWebApplication : System.Xml.Serialization.IXmlSerializable, ISerializable
{
    /// <summary>
    /// The default values of these fields hold until LoadWebPageFromPhysicalPath or a
    /// deserialization path overwrites them.
    /// </summary>
    private string _aspxFileName = "Default.aspx"; //the file name of the Web page holding the ADF controls
    private string _websitePhysicalPath; //the location of the Web site on the server
    private ADFWebPage _webPage; //the Web page representing the ADF controls
    private string _esriTagPrefix = "esri";
    private string _esriNamespace = "ESRI.ArcGIS.ADF.Web.UI.WebControls";
    private Site _website;
    private Identity _webApplicationIdentity;
    private string _imagesSubFolder = "images";
    private string _browserTitle;
    private List<string> _themes;
    private string _chosenThemeName;
    private string _adfVersion = "9.3";
    private string _languageUsed = "C#";
    private TagPrefixCollection _webConfigTagPrefixes;
    private ActionCollection _actions;

    public ADFWebApplication()
    {
    }

    /// <summary>
    /// Only sets the folder. Call LoadWebApplicationFromPhysicalPath to fill the rest from disk.
    /// </summary>
    public ADFWebApplication(string webSitePhysicalPath)
    {
        _websitePhysicalPath = webSitePhysicalPath;
    }

    /// <summary>
    /// Deserialization constructor. It reads the keys that GetObjectData writes, and both must keep
    /// the same key names.
    /// </summary>
    public ADFWebApplication(SerializationInfo info, StreamingContext context)
    {
        this.WebsitePhysicalPath = info.GetString("WebsitePhysicalPath");
        this.AspxFileName = info.GetString("AspxFileName");
        this.esriTagPrefix = info.GetString("esriTagPrefix");
        this.esriNamespace = info.GetString("esriNamespace");
        this.ImagesSubFolder = info.GetString("ImagesSubFolder");

        string webApplicationIdentity = info.GetString("WebApplicationIdentity");
        if (!string.IsNullOrEmpty(webApplicationIdentity))
            this.WebApplicationIdentity = Identity.FromString(webApplicationIdentity);

        // Themes are stored comma-joined with a trailing comma, such as "Blue,Green,". Removing
        // empty entries turns that back into two names. An empty string leaves the lazily created
        // empty list.
        string strThemes = info.GetString("Themes");
        if (!String.IsNullOrEmpty(strThemes))
            this.Themes = new List<string>(strThemes.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries));

        // The action collection reads its own entries from the same SerializationInfo that
        // ActionCollection.GetObjectData filled.
        this.Actions = new ActionCollection(info, context);

        
        // Website fields are restored only when an ID was stored. Otherwise the Website getter
        // creates an empty Site on first use.
        string siteID = info.GetString("WebSiteID");
        if (!String.IsNullOrEmpty(siteID))
        {
            this.Website = new Site();
            this.Website.ID = siteID;
            this.Website.Name = info.GetString("WebSiteName");
            this.Website.Host = info.GetString("WebSiteHost");
            this.Website.Port = info.GetInt32("WebSitePort");
            this.Website.HttpScheme = info.GetString("WebSiteHttpScheme");
            this.Website.Path = info.GetString("WebSitePath");
            this.Website.PhysicalPath = info.GetString("WebSitePhysicalPath");
            this.Website.Author = info.GetString("WebSiteAuthor");
            this.Website.LastModified = info.GetDateTime("WebSiteLastModified");
            this.Website.Description = info.GetString("WebSiteDescription");
            this.Website.InternetHost = info.GetString("WebSiteInternetHost");
            this.Website.ADFVersion = info.GetString("WebSiteADFVersion");
        }

        // Must run before the page is parsed below, because the parser is given
        // _webConfigTagPrefixes.
        this.WebConfigTagPrefixes = new TagPrefixCollection(info, context);

        this.BrowserTitle = info.GetString("BrowserTitle");
        this.ChosenThemeName = info.GetString("ChosenThemeName");
        this.ADFVersion = info.GetString("ADFApplicationVersion");
        this.LanguageUsed = info.GetString("LanguageUsed");

        string stDoc = info.GetString("ADFWebPage");

        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
        // With no resolver, LoadXml does not fetch external DTDs or entities that the stored text
        // may reference.
        doc.XmlResolver = null;

        doc.LoadXml(stDoc);

        // Rebuilds the page controls from the XML document that GetObjectData produced, using the
        // restored tag prefix and web.config prefixes.
        WebPage = ADFWebPageParser.GetADFWebPageFromXmlDocument(doc, esriTagPrefix, _webConfigTagPrefixes);
    }

    /// <summary>
    /// Physical path to the website
    /// </summary>
    public string WebsitePhysicalPath
    {
        get { return _websitePhysicalPath; }
        set { _websitePhysicalPath = value; }
    }

    /// <summary>
    /// File name of the aspx file
    /// </summary>
    public string AspxFileName
    {
        get { return _aspxFileName; }
        set { _aspxFileName = value; }
    }

    public string esriTagPrefix
    {
        get { return _esriTagPrefix; }
        set { _esriTagPrefix = value; }
    }

    public string esriNamespace
    {
        get { return _esriNamespace; }
        set { _esriNamespace = value; }
    }

    public string ImagesSubFolder
    {
        get { return _imagesSubFolder; }
        set { _imagesSubFolder = value; }
    }

    /// <summary>
    /// Created on first read, so callers never get null. The same lazy creation applies to Website,
    /// Themes, WebConfigTagPrefixes and Actions.
    /// </summary>
    public ADFWebPage WebPage
    {
        get { if (_webPage == null) _webPage = new ADFWebPage();
        return _webPage;
        }
        set { _webPage = value; }
    }

    public Site Website
    {
        get { if (_website == null) _website = new Site();
        return _website;
        }
        set { _website = value; }
    }

    public Identity WebApplicationIdentity
    {
        get { return _webApplicationIdentity; }
        set { _webApplicationIdentity = value; }
    }

    public string BrowserTitle
    {
        get
        {
            return _browserTitle;
        }
        set
        {
            _browserTitle = value;
        }
    }

    public List<string> Themes
    {
        get
        {
            if (_themes == null) _themes = new List<string>();
            return _themes;
        }
        set
        {
            _themes = value;
        }
    }

    public string ChosenThemeName
    {
        get
        {
            return _chosenThemeName;
        }
        set
        {
            _chosenThemeName = value;
        }
    }

    public string ADFVersion
    {
        get
        {
            return _adfVersion;
        }
        set
        {
            _adfVersion = value;
        }

    }

    public string LanguageUsed
    {
        get
        {
            return _languageUsed;
        }
        set
        {
            _languageUsed = value;
        }
    }

    public TagPrefixCollection WebConfigTagPrefixes
    {
        get { if (_webConfigTagPrefixes == null) _webConfigTagPrefixes = new TagPrefixCollection();
        return _webConfigTagPrefixes;
        }
        set { _webConfigTagPrefixes = value; }
    }

    public ActionCollection Actions
    {
        get
        {
            if (_actions == null) _actions = new ActionCollection();
            return _actions;
        }
        set { _actions = value; }
    }

    //***************************************
    // METHODS
    //***************************************

    /// <summary>
    /// Loads the web application from the specified physical path
    /// </summary>
    public void LoadWebApplicationFromPhysicalPath(bool loadIdentityInformation)
    {
        LoadWebPageFromPhysicalPath();
        LoadThemesForWebApp();
        LoadPageThemeForWebApp();
        LoadBrowserTitleForWebApp();
        if (loadIdentityInformation)
        {
            LoadIdentityForWebApp();
        }

        // Tag prefixes come from the web.config in the site root, joined with a backslash.
        WebConfigTagPrefixes = ADFWebPageBuilder.GetWebConfigTagPrefixes(String.Format("{0}\\web.config", WebsitePhysicalPath));
    }

    public void LoadWebApplicationFromPhysicalPath()
    {
        LoadWebApplicationFromPhysicalPath(true);
    }

    public void PerformWebsiteHousekeeping()
    {
        HousekeepUserControlTasksForWebApp();
    }

    /// <summary>
    /// Saves the web application to the physical path
    /// </summary>
    public void SaveToPhysicalPath()
    {
        ADFWebPageBuilder.MergeADFWebPageToPhysicalPath(WebPage, WebsitePhysicalPath);
        SavePageThemeForWebApp();
        SaveBrowserTitleForWebApp();
        HashAspxFile();
        SaveApplicationSettingsKeysFromSiteDetails();
        if (!SaveIdentityForWebApp() ){
            throw new System.ApplicationException("Failed to set application identity");
        }

    }

    /// <summary>
    /// Loads the WebPage property from the specified physical path
    /// </summary>
    public void LoadWebPageFromPhysicalPath()
    {
        string aspxFileName;
        string websiteTagPrefixName;
        string websiteTagNamespaceName;

        // The builder reports the aspx file and the ADF tag prefix and namespace it found. These
        // replace the defaults, and the next lines use the found file name to detect version and
        // language.
        WebPage = ADFWebPageBuilder.GetADFWebApplicationPageFromPhysicalPath(WebsitePhysicalPath, out aspxFileName, out websiteTagPrefixName, out websiteTagNamespaceName);
        AspxFileName = aspxFileName;
        esriTagPrefix = websiteTagPrefixName;
        esriNamespace = websiteTagNamespaceName;
        ADFVersion = Utility.GetVersionOfAdfInWebApplication(WebsitePhysicalPath,aspxFileName);
        LanguageUsed = Utility.GetLanguageUsedInWebApplication(WebsitePhysicalPath, aspxFileName);
        ImagesSubFolder = Utility.GetImagesSubFolder(WebsitePhysicalPath);


    }

    /// <summary>
    /// Gets the possible themes
    /// </summary>
    public void LoadThemesForWebApp()
    {
        Themes.Clear();
        string baseFolder = WebsitePhysicalPath;
        // Appends a trailing backslash so the path formatted below joins correctly whether or not
        // the stored path ends with one.
        if (!baseFolder.EndsWith("\\"))
        {
            baseFolder += "\\" ;
        }

        string themesFolder = String.Format("{0}App_Themes", baseFolder);
        if (System.IO.Directory.Exists(themesFolder))
        {
            System.IO.DirectoryInfo themesFolderInfo = new System.IO.DirectoryInfo(themesFolder);
            foreach (System.IO.DirectoryInfo themeFolder in themesFolderInfo.GetDirectories())
            {
                string titleBannerImageName = string.Format("{0}{1}", themeFolder.FullName, @"\images\TitleBanner.jpg");
                if (System.IO.File.Exists(titleBannerImageName))
                {
                    Themes.Add(themeFolder.Name);
                }
            }
        }
    }

    /// <summary>
    /// Loads the theme information for the web application
    /// </summary>
    public void LoadPageThemeForWebApp()
    {
        string webconfigFilename = String.Format(@"{0}\web.config", WebsitePhysicalPath);
        ChosenThemeName = "Blue_Bridge";
        if (System.IO.File.Exists(webconfigFilename))
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(webconfigFilename);
            // The XPath takes the first pages element under any system.web element in the file.
            System.Xml.XmlNode pagesNode = doc.SelectSingleNode("//system.web/pages");
            if (pagesNode != null)
            {
                System.Xml.XmlAttribute themeAttribute = pagesNode.Attributes["theme"];
                if (themeAttribute != null)
                {
                    ChosenThemeName = themeAttribute.Value;
                }
            }
        }
    }

    /// <summary>
    /// Saves the theme to the web.config file
    /// </summary>
    void SavePageThemeForWebApp()
    {
        string webconfigFilename = String.Format(@"{0}\web.config", WebsitePhysicalPath);
        if (System.IO.File.Exists(webconfigFilename))
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(webconfigFilename);
            System.Xml.XmlNode pagesNode = doc.SelectSingleNode("//system.web/pages");
            bool hasFileChanged = false;
            if (pagesNode != null)
            {
                System.Xml.XmlAttribute themeAttribute = pagesNode.Attributes["theme"];
                if (themeAttribute == null)
                {
                    themeAttribute = doc.CreateAttribute("theme");
                    pagesNode.Attributes.Append(themeAttribute);
                }
                themeAttribute.Value = ChosenThemeName;
                hasFileChanged = true;
            }

            if (hasFileChanged)
                doc.Save(webconfigFilename);
        }
    }

    /// <summary>
    /// Loads the identity for the web application
    /// </summary>
    public void LoadIdentityForWebApp()
    {

        string status = string.Empty;
        string UserName = string.Empty;
        string pwd = string.Empty;
        bool hasIdentity = false;

        IWebConfigManager iWcMgr = ApplicationBuilderFactory.GetWebConfigManager();

        bool identityIsApplicationSpecific = false; // by default, not application specific
        // A lookup error counts as no identity, so control falls to the configuration-file branch
        // below.
        try
        {
            hasIdentity = iWcMgr.GetIdentity(Website, out identityIsApplicationSpecific, out UserName, out pwd, out status);
        }
        catch (System.Exception)
        {
            // ignore not found error, return empty value user name below
        }

        if (hasIdentity)
        {
            // split the domain part off the user name
            if (!String.IsNullOrEmpty(UserName))
            {
                string sDomain = null;
                // Splits at the first backslash. For example, "CORP\gis" gives domain "CORP" and
                // user "gis". A name without a backslash keeps a null domain.
                int index = UserName.IndexOf('\\');
                if (index > -1)
                {
                    sDomain = UserName.Substring(0, index);
                    UserName = UserName.Substring(index + 1);
                }

                WebApplicationIdentity = new Identity(UserName, pwd, sDomain);
            }
            else
            {
                // An identity that is reported present but has an empty user name is handled the
                // same way as no identity: it is read from configuration under impersonation,
                // which ends when the using block disposes the context.
                using (WindowsVistaImpersonation impersonationContext = new WindowsVistaImpersonation())
                {
                    impersonationContext.Impersonate();
                    WebApplicationIdentity = SiteBuilderConfiguration.LoadIdentityFromConfig();
                }


            }
        }
        else
        {
            // simply load from our config file
            using (WindowsVistaImpersonation impersonationContext = new WindowsVistaImpersonation())
            {
                impersonationContext.Impersonate();
                WebApplicationIdentity = SiteBuilderConfiguration.LoadIdentityFromConfig();
            }


        }
    }

    /// <summary>
    /// Sets the application identity only when some resource item uses the local ArcGIS Server data
    /// source. Otherwise it returns true and changes nothing.
    /// </summary>
    public bool SaveIdentityForWebApp()
    {
        bool hasArcGISLocalDatasources = HasArcGISLocalDatasources();
        if (hasArcGISLocalDatasources)
        {
            if (WebApplicationIdentity == null)
            {
                // Fallback chain: the current identity, then the configured default, then the
                // membership provider when the user name is still empty.
                WebApplicationIdentity = SiteBuilderConfiguration.LoadIdentityFromConfig();
            }

            if (string.IsNullOrEmpty(WebApplicationIdentity.UserName))
            {
                WebApplicationIdentity = WindowsAuthenticationMembershipProvider.GetIdentity();
            }

            if (WebApplicationIdentity == null)
                Debug.Fail("No identity found to set for the application");

            string userName;
            // Builds "Domain\User", or just the user name when there is no domain, as expected by
            // SetIdentity.
            if (string.IsNullOrEmpty(WebApplicationIdentity.Domain))
                userName = WebApplicationIdentity.UserName;
            else
                userName = WebApplicationIdentity.Domain + @"\" + WebApplicationIdentity.UserName;

            string info = string.Empty;
            IWebConfigManager iWebConfigMgr = ApplicationBuilderFactory.GetWebConfigManager();

            // On success, stores this identity as the default local identity in the site builder
            // configuration under impersonation. The return inside the using still disposes the
            // context.
            if (iWebConfigMgr.SetIdentity(Website, true, userName, WebApplicationIdentity.Password, true, out info))
            {
                using (WindowsVistaImpersonation impersonationContext = new WindowsVistaImpersonation())
                {
                    impersonationContext.Impersonate();

                    ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration.SiteBuilderConfiguration.GetConfiguration().DefaultArcGISLocalIdentity = WebApplicationIdentity.ToString();
                    ESRI.ArcGIS.ADF.ApplicationBuilder.Configuration.SiteBuilderConfiguration.SaveConfiguration();

                    return true;
                }
            }
            else
            {
                // On failure, the manager's message goes to the event log and the method returns
                // false, which makes SaveToPhysicalPath throw.
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", info);

                return false;
            }
            
        }
        else
            return true;
    }

    /// <summary>
    /// Loads the title information for the web application
    /// </summary>
    public void LoadBrowserTitleForWebApp()
    {
        // Needs AspxFileName to already point at the loaded page.
        BrowserTitle = ADFWebPageBuilder.GetBrowserWindowTitle(WebsitePhysicalPath, AspxFileName);
    }

    /// <summary>
    /// Saves the browser title for the application to the Web page
    /// </summary>
    void SaveBrowserTitleForWebApp()
    {
        ADFWebPageBuilder.SetBrowserWindowTitle(WebsitePhysicalPath, AspxFileName, BrowserTitle);
    }

    /// <summary>
    /// This is called when we are about to save the web application.
    /// The objective is to run any configuration tasks for user controls that are known to cause the most common problems.
    /// Example of tasks to do in user controls:
    /// 
    /// Resource managers:
    ///       Task - Switch application to point to the local ArcGIS Server services (Instead of shared ArcGIS ONLINE)
    /// </summary>
    void HousekeepUserControlTasksForWebApp()
    {
        string errorMessage = string.Empty;
        if (Actions != null && !Actions.ExecuteByCategory(ActionCategory.USER_CONTROL_TASKS_SYNC, WebsitePhysicalPath, out errorMessage))
            throw new Exception(errorMessage);
    }

    /// <summary>
    /// Clears the ADF statefor the webpage
    /// This is used when saving/creating applications to throw away any references to old data in the ADF state
    /// </summary>
    public void ClearStateFromSession()
    {
        WebPage.ClearStateFromSession();
    }

    /// <summary>
    /// Changed the encoding of the web page which will cause ASP.NET to recompile the web page
    /// This is used when editing the web application
    /// </summary>
    private void HashAspxFile()
    {
        ADFWebPageBuilder.HashAspxFile(WebsitePhysicalPath, AspxFileName);
    }

    /// <summary>
    /// Saves the new site details to the application's configuration file
    /// </summary>
    void SaveApplicationSettingsKeysFromSiteDetails()
    {
        IWebConfigManager iWebConfig = ApplicationBuilderFactory.GetWebConfigManager();
        NameValueCollection appSettings = new NameValueCollection(2);

        // The "f" format writes the full date and short time in the current culture.
        appSettings.Add("LastUpdated", DateTime.Now.ToString("f"));
        appSettings.Add("RequireSSL", Website.HttpScheme == "https://" ? "true" : "false");

        try
        {
            iWebConfig.SetAppSettingKeysInConfig(Website, appSettings);
        }
        catch
        {
        }
    }

    /// <summary>
    /// Delegates to the page, and the page fills the HTML error text.
    /// </summary>
    public bool AreTaskConfigurationsValid(out string errorMessagesHtml)
    {
        return (WebPage.AreTaskConfigurationsValid(out errorMessagesHtml));
    }

    /// <summary>
    /// Returns true at the first local ArcGIS Server item found in the map, geocode or
    /// geoprocessing resource managers, checked in that order. Null map resource managers are
    /// skipped, and false is returned when none match.
    /// </summary>
    public bool HasArcGISLocalDatasources()
    {
        List<MapResourceManager> mapRM = WebPage.MapResourceManagers;
        if (mapRM != null)
        {
            foreach (MapResourceManager rm in mapRM)
            {
                if (rm != null)
                {
                    foreach (MapResourceItem item in rm.ResourceItems)
                    {
                        if (item.Definition.DataSourceType.Equals(DataSourceConstants.AGSLocal, StringComparison.InvariantCultureIgnoreCase))
                            return true;
                    }
                }
            }

        }
        GeocodeResourceManager geo = WebPage.GeocodeResourceManager ;
        if (geo != null)
        {
            foreach (GeocodeResourceItem item in geo.ResourceItems)
            {
                if (item.Definition.DataSourceType.Equals(DataSourceConstants.AGSLocal, StringComparison.InvariantCultureIgnoreCase))
                    return true;
            }
        }

        GeoprocessingResourceManager gp = WebPage.GeoprocessingResourceManager;
        if (gp != null)
        {
            foreach (GeoprocessingResourceItem item in gp.ResourceItems)
            {
                if (item.Definition.DataSourceType.Equals(DataSourceConstants.AGSLocal, StringComparison.InvariantCultureIgnoreCase))
                    return true;
            }
        }

        return false;


    }

    #region IXmlSerializable Members

    /// <summary>
    /// No schema is supplied. ReadXml and WriteXml define the format by element order alone.
    /// </summary>
    public System.Xml.Schema.XmlSchema GetSchema()
    {
        return null;
    }

    /// <summary>
    /// Reads the elements in exactly the order WriteXml writes them, so both methods must change
    /// together.
    /// </summary>
    public void ReadXml(System.Xml.XmlReader reader)
    {
        // Moves past the wrapper start element that the serializer positions the reader on. The
        // final Read consumes its end element.
        reader.Read();

        this.WebsitePhysicalPath = reader.ReadElementString("WebsitePhysicalPath");
        this.AspxFileName = reader.ReadElementString("AspxFileName");
        this.esriTagPrefix = reader.ReadElementString("esriTagPrefix");
        this.esriNamespace = reader.ReadElementString("esriNamespace");
        this.ImagesSubFolder = reader.ReadElementString("ImagesSubFolder");
        this.LanguageUsed = reader.ReadElementString("LanguageUsed");
        this.ADFVersion = reader.ReadElementString("ADFVersion");
        this.ChosenThemeName = reader.ReadElementString("ChosenThemeName");
        this.BrowserTitle = reader.ReadElementString("BrowserTitle");
        string webApplicationIdentity = reader.ReadElementString("WebApplicationIdentity");
        if (!string.IsNullOrEmpty(webApplicationIdentity))
            this.WebApplicationIdentity = Identity.FromString(webApplicationIdentity);
        string strThemes = reader.ReadElementString("Themes");
        if (!String.IsNullOrEmpty(strThemes))
            this.Themes = new List<string>(strThemes.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries));
        // Each collection and the site read their own nested elements, in the same order as the
        // ActionsCollection, Website and WebConfigTagPrefixes elements that WriteXml emits.
        this.Actions.ReadXml(reader);
        this.Website.ReadXml(reader);
        this.WebConfigTagPrefixes.ReadXml(reader);

        // Takes the raw markup inside the ADFWebPage element and turns it, with the web.config
        // prefixes, into an XML string that LoadXml can parse.
        string xmlSchema = reader.ReadInnerXml();
        string stDoc = AspxXmlHelper.GetValidXmlStringForWebFormText(xmlSchema, WebConfigTagPrefixes, "ADFWebPage", null, false);

        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
        doc.XmlResolver = null;

        doc.LoadXml(stDoc);

        WebPage = ADFWebPageParser.GetADFWebPageFromXmlDocument(doc, esriTagPrefix, _webConfigTagPrefixes);
        reader.Read();
    }

    public void WriteXml(System.Xml.XmlWriter writer)
    {
        writer.WriteElementString("WebsitePhysicalPath", WebsitePhysicalPath);
        writer.WriteElementString("AspxFileName", AspxFileName);
        writer.WriteElementString("esriTagPrefix", esriTagPrefix);
        writer.WriteElementString("esriNamespace", esriNamespace);
        writer.WriteElementString("ImagesSubFolder", ImagesSubFolder);
        writer.WriteElementString("LanguageUsed", LanguageUsed);
        writer.WriteElementString("ADFVersion", ADFVersion);
        writer.WriteElementString("ChosenThemeName", ChosenThemeName);
        writer.WriteElementString("BrowserTitle", BrowserTitle);
        // A missing identity is written as an empty string, which ReadXml treats as no identity.
        writer.WriteElementString("WebApplicationIdentity", WebApplicationIdentity == null ? String.Empty : WebApplicationIdentity.ToString());
        if (Themes != null)
        {
            StringBuilder sbThemes = new StringBuilder();
            foreach (string theme in Themes)
                sbThemes.AppendFormat("{0},", theme);
            writer.WriteElementString("Themes", sbThemes.ToString());
        }
        writer.WriteStartElement("ActionsCollection");
        if (Actions != null)
            Actions.WriteXml(writer);
        writer.WriteEndElement();
        writer.WriteStartElement("Website");
        if (Website != null)
            Website.WriteXml(writer);
        writer.WriteEndElement();
        writer.WriteStartElement("WebConfigTagPrefixes");
        WebConfigTagPrefixes.WriteXml(writer);
        writer.WriteEndElement();
        
        writer.WriteStartElement("ADFWebPage");
        TagPrefixCollection codeTagPrefixes = null;
        // Serializes the page controls to an XML document. Only the children of its root are
        // written raw, so they sit directly inside the ADFWebPage element.
        System.Xml.XmlDocument doc = ADFWebPageMerger.SerializeADFPageControlsToXmlDocument(WebPage, esriTagPrefix, esriNamespace, _webConfigTagPrefixes, out codeTagPrefixes, AspxFileName);
        writer.WriteRaw(doc.DocumentElement.InnerXml);        
        writer.WriteEndElement();
    }

    #endregion

    #region ISerializable Members

    /// <summary>
    /// Writes the keys that the deserialization constructor reads. Site fields use their own
    /// WebSite-prefixed keys, and the application's ADF version uses ADFApplicationVersion so it
    /// stays apart from the site's.
    /// </summary>
    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        info.AddValue("WebsitePhysicalPath", WebsitePhysicalPath);
        info.AddValue("AspxFileName", AspxFileName);
        info.AddValue("esriTagPrefix", esriTagPrefix);
        info.AddValue("esriNamespace", esriNamespace);
        info.AddValue("ImagesSubFolder", ImagesSubFolder);
        info.AddValue("WebApplicationIdentity", WebApplicationIdentity == null ? string.Empty : WebApplicationIdentity.ToString());
        if (Themes != null)
        {
            StringBuilder sbThemes = new StringBuilder();
            foreach (string theme in Themes)
                sbThemes.AppendFormat("{0},", theme);
            info.AddValue("Themes", sbThemes.ToString());
        }
        // The action and tag-prefix collections add their own entries to the same
        // SerializationInfo, and their info-based constructors read them back.
        Actions.GetObjectData(info, context);

        if (Website != null)
        {
            info.AddValue("WebSiteID", Website.ID);
            info.AddValue("WebSiteHost", Website.Host);
            info.AddValue("WebSiteName", Website.Name);
            info.AddValue("WebSitePort", Website.Port);
            info.AddValue("WebSiteHttpScheme", Website.HttpScheme);
            info.AddValue("WebSitePath", Website.Path);
            info.AddValue("WebSitePhysicalPath", Website.PhysicalPath);
            info.AddValue("WebSiteAuthor", Website.Author);
            info.AddValue("WebSiteLastModified", Website.LastModified);
            info.AddValue("WebSiteDescription", Website.Description);
            info.AddValue("WebSiteInternetHost", Website.InternetHost);
            info.AddValue("WebSiteADFVersion", Website.ADFVersion);
        }

        WebConfigTagPrefixes.GetObjectData(info, context);
        info.AddValue("BrowserTitle", BrowserTitle);
        info.AddValue("ChosenThemeName", ChosenThemeName);
        info.AddValue("ADFApplicationVersion", ADFVersion);
        info.AddValue("LanguageUsed", LanguageUsed);

        TagPrefixCollection codeTagPrefixes = null;
        System.Xml.XmlDocument doc = ADFWebPageMerger.SerializeADFPageControlsToXmlDocument(WebPage, esriTagPrefix, esriNamespace, _webConfigTagPrefixes, out codeTagPrefixes, AspxFileName);
        // Unlike WriteXml, this stores the whole document, root included, so the constructor can
        // load it directly with LoadXml.
        string strDoc = doc.InnerXml;
        info.AddValue("ADFWebPage", strDoc);

        #endregion
    }
}
