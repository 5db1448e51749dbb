/*
 * Renders each site of a list as two table rows: a summary row (expand toggle, a name label with a
 * hidden rename box, a link to the site, an optional permission icon, and edit and delete icons)
 * and a hidden detail row (a preview image beside a nested table of site properties, message
 * labels and rename, copy, restart, update and cancel buttons). InstantiateIn takes no site
 * argument; a counter picks the next site and advances after each call, so the n-th call renders
 * the n-th site. Every element id embeds the site ID, which lets the SiteManager script functions
 * named in the handlers find one site's controls. Helpers build the site URL, choose the lock icon
 * and locate a preview image file.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

public class SiteManagerItemTemplate : ITemplate
{
    /// <summary>
    /// Indexed by ctr, so it needs at least as many entries as there are InstantiateIn calls on
    /// this instance.
    /// </summary>
    private List<Site> _sites;
    /// <summary>
    /// Position of the next site to render; it only moves forward, and only when InstantiateIn
    /// reaches its end.
    /// </summary>
    private int ctr = 0;
    /// <summary>
    /// Read once in the constructor; when true, the security lookup and the permissions column are
    /// both skipped for every site.
    /// </summary>
    private bool isArcIMSManager = false;
    /// <summary>
    /// Set per site in InstantiateIn and read by getLockImage; in ArcIMS mode it is never assigned
    /// and stays false.
    /// </summary>
    private bool _isSecurityEnabled = false;
    public SiteManagerItemTemplate(List<Site> sites)
    {
        _sites = sites;
        isArcIMSManager = AppSettings.IsArcIMSWebManager;

    }

    public void InstantiateIn(System.Web.UI.Control container)
    {
        // Past the end of the list the List indexer throws ArgumentOutOfRangeException, and ctr is
        // not advanced.
        Site _site = _sites[ctr];

        // Must run before the row is built, because getLockImage reads the flag this sets.
        if (!isArcIMSManager)
            _isSecurityEnabled = AGSInstanceUtil.IsSecurityEnabled(_site);

        // Site summary table row.        
        HtmlTableRow r = new HtmlTableRow();
        r.ID = string.Format("SiteRow_{0}", _site.ID);
        // Returning false from the handler suppresses the browser's own context menu, so the
        // script's menu shows instead.
        r.Attributes["oncontextmenu"] = "SiteManager.ShowContextMenu(event);return false;";

        // Add Cells.
        HtmlTableCell c = new HtmlTableCell();
        c.Attributes["class"] = "list-item";
        Image img = new Image();
        img.Attributes["id"] = string.Format("SiteManager_ToggleImage_{0}", _site.ID);
        img.ImageUrl = "~/Framework/images/expand.gif";
        img.Attributes["style"] = "cursor:pointer; vertical-align:middle;";
        // The script receives the image and the site ID; the table it can toggle carries the id
        // SiteManager_DetailTable_{ID}, set further down.
        img.Attributes["onclick"] = string.Format("SiteManager.ToggleSiteDetail(this,'{0}')", _site.ID);
        c.Controls.Add(img);


        Label l = new Label();
        l.CssClass = "field";
        l.Attributes["id"] = string.Format("SiteManager_Label_{0}",
            _site.ID); ;
        l.Style[HtmlTextWriterStyle.VerticalAlign] = "middle";
        l.Text = _site.Name;
        c.Controls.Add(l);

        TextBox tb = new TextBox();
        tb.Attributes["id"] = string.Format("SiteManager_TextBox_{0}",
            _site.ID);
        // Hidden at first and pre-filled with the current name; the label and this box share one
        // cell so one can replace the other during a rename.
        tb.Style[HtmlTextWriterStyle.Display] = "none;";
        tb.Style[HtmlTextWriterStyle.Width] = "150px";
        tb.Style[HtmlTextWriterStyle.VerticalAlign] = "middle";
        tb.Attributes["onkeypress"] = "SiteManager.CaptureKeyStrokes(event);";
        tb.Text = _site.Name;
        c.Controls.Add(tb);
        r.Cells.Add(c);

        c = new HtmlTableCell();
        c.Attributes["class"] = "list-item";

        HyperLink link = new HyperLink();
        // The link's target includes the start page and a resetSession=true query, while its
        // visible text (427) is the shorter URL without the start page.
        link.NavigateUrl = string.Format("{0}?resetSession=true", GetSiteUrl(_site, true));
        link.Target = "_blank";
        link.Attributes["id"] = string.Format("SiteManager_Link_{0}",
            _site.ID);
        link.Text = GetSiteUrl(_site, false);

        c.Controls.Add(link);
        r.Cells.Add(c);

        // The permissions cell exists only outside ArcIMS mode, so the summary row has one cell
        // fewer in that mode.
        if (!isArcIMSManager)
        {
            c = new HtmlTableCell();
            c.Attributes["align"] = "center";
            c.Attributes["class"] = "list-item";

            img = new Image();
            // Which of the three lock icons appears depends on _isSecurityEnabled and the site's
            // permissions; see getLockImage.
            img.ImageUrl = getLockImage(_site);
            img.Attributes["id"] = string.Format("ServiceRow_EditPermissions_{0}", _site.ID);
            img.ToolTip = Resources.ManagerResources.Permissions;
            img.Attributes["onclick"] = string.Format("SiteManager.EditSecurityOnSite('{0}');", _site.ID);
            img.Style[HtmlTextWriterStyle.Cursor] = "pointer";

            c.Controls.Add(img);
            r.Cells.Add(c);
        }

        // Add Edit and Delete Buttons for each site.
        c = new HtmlTableCell();
        c.Attributes["align"] = "center";
        c.Attributes["class"] = "list-item";

        img = new Image();
        img.ImageUrl = "~/Framework/images/edit_16x16.gif";
        img.ToolTip = Resources.ManagerResources.Edit;
        img.Attributes["id"] = string.Format("{0}_EditBtn", _site.ID);
        img.Attributes["onclick"] = string.Format("SiteManager.EditSite('{0}')", _site.ID);
        img.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        c.Controls.Add(img);
        r.Cells.Add(c);


        c = new HtmlTableCell();
        c.Attributes["align"] = "center";
        c.Attributes["class"] = "list-item";

        img = new Image();
        img.ImageUrl = "~/Modules/Applications/images/delete_16x16.gif";
        img.ToolTip = Resources.ManagerResources.Delete;
        img.Attributes["onclick"] = string.Format("SiteManager.DeleteSite('{0}')",
            _site.ID);
        img.Attributes["id"] = string.Format("{0}_DeleteBtn", _site.ID);
        img.Style[HtmlTextWriterStyle.Cursor] = "pointer";
        c.Controls.Add(img);

        r.Cells.Add(c);
        r.Cells.Add(c);


        container.Controls.Add(r);

        // Site Detail Summary. Hidden by default.


        HtmlTableRow detailRow = new HtmlTableRow();
        detailRow.ID = string.Format("Detail_SiteRow_{0}", _site.ID);
        detailRow.Attributes["oncontextmenu"] = "SiteManager.ShowContextMenu(event);return false;";
        HtmlTableCell detailCell = new HtmlTableCell();
        detailCell.ColSpan = 5;

        HtmlTable t1 = new HtmlTable();
        // Starts collapsed; the toggle image in the summary row refers to this id.
        t1.Attributes["style"] = "display:none";
        t1.Attributes["id"] = string.Format("SiteManager_DetailTable_{0}", _site.ID);

        HtmlTableRow rt1 = new HtmlTableRow();

        HtmlTableCell ct1 = new HtmlTableCell();

        link = new HyperLink();
        // Clicking the preview calls the same SiteManager.EditSite handler as the edit icon.
        link.Attributes["onclick"] = string.Format("SiteManager.EditSite('{0}')", _site.ID);
        img = new Image();

        // Falls back from a port-specific image to a port-less one and then to a default picture;
        // see GetSitePreviewImageUrl.
        img.ImageUrl = GetSitePreviewImageUrl(_site);
        img.Width = new Unit("150px");
        img.ToolTip = Resources.ManagerResources.Edit;
        link.Controls.Add(img);

        ct1.Controls.Add(link);
        rt1.Cells.Add(ct1);

        ct1 = new HtmlTableCell();
        ct1.VAlign = "top";

        HtmlTable tn2 = new HtmlTable();
        tn2.Attributes["id"] = string.Format("NestedDetailTable_{0}", _site.ID);


        HtmlTableRow rtn2 = new HtmlTableRow();

        HtmlTableCell ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.Description;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = _site.Description;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.HostPrompt;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = _site.Host;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.Author;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = _site.Author;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.DateModified;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Convert.ToString(_site.LastModified);
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.PortPrompt;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Convert.ToString(_site.Port);
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        l = new Label();
        l.Text = Resources.ManagerResources.PathPrompt;
        l.CssClass = "caption";
        l.Font.Bold = true;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        ctn2 = new HtmlTableCell();
        l = new Label();
        // Unlike the other value labels, this one gets an id, so script can address the site's
        // path.
        l.Attributes["id"] = string.Format("SiteManager_Path_{0}",
            _site.ID);
        l.Text = _site.Path;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        ctn2.ColSpan = 2;
        l = new Label();
        // Starts empty; its id, like the green info label's below, gives script a per-site place
        // to write a message.
        l.Attributes["id"] = string.Format("SiteManager_DetailError_{0}",
            _site.ID);
        l.CssClass = "caption";
        l.Font.Bold = true;
        l.ForeColor = System.Drawing.Color.Red;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        // Add status messages row
        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        ctn2.ColSpan = 2;
        l = new Label();
        l.Attributes["id"] = string.Format("SiteManager_DetailInfo_{0}",
            _site.ID);
        l.CssClass = "caption";
        l.Font.Bold = true;
        l.ForeColor = System.Drawing.Color.Green;
        ctn2.Controls.Add(l);
        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        // Add site rename, copy, restart buttons row.
        rtn2 = new HtmlTableRow();

        ctn2 = new HtmlTableCell();
        ctn2.ColSpan = 2;
        HtmlButton b = new HtmlButton();
        b.Attributes["id"] = string.Format("SiteManager_RenameButton_{0}", _site.ID);
        b.Attributes["class"] = "button";
        b.InnerText = Resources.ManagerResources.Rename;
        // Each handler ends with return false, which stops the HTML button from submitting the
        // page's form.
        b.Attributes["onclick"] = string.Format("SiteManager.RenameSite('{0}');return false;", _site.ID);
        b.Style[HtmlTextWriterStyle.Width] = "75px";
        ctn2.Controls.Add(b);
        // Add a space.
        ctn2.Controls.Add(new System.Web.UI.LiteralControl("&nbsp;"));
        b = new HtmlButton();
        b.Attributes["id"] = string.Format("SiteManager_CopyButton_{0}", _site.ID);
        b.Attributes["class"] = "button";
        b.InnerText = Resources.ManagerResources.Copy;
        b.Attributes["onclick"] = string.Format("SiteManager.ShowCopyWebApplicationDialog('{0}');return false;", _site.ID);
        b.Style[HtmlTextWriterStyle.Width] = "75px";
        ctn2.Controls.Add(b);
        // Add a space.
        ctn2.Controls.Add(new System.Web.UI.LiteralControl("&nbsp;"));
        b = new HtmlButton();
        b.Attributes["id"] = string.Format("SiteManager_RestartButton_{0}", _site.ID);
        b.Attributes["class"] = "button";
        b.InnerText = Resources.ManagerResources.Restart;
        b.Attributes["onclick"] = string.Format("SiteManager.RestartSite('{0}'); return false;", _site.ID);
        b.Style[HtmlTextWriterStyle.Width] = "75px";
        ctn2.Controls.Add(b);
        // Add a space.
        ctn2.Controls.Add(new System.Web.UI.LiteralControl("&nbsp;"));
        // Update and Cancel start hidden (display:none), like the rename text box, while Rename,
        // Copy and Restart are visible.
        b = new HtmlButton();
        b.Attributes["id"] = string.Format("SiteManager_UpdateButton_{0}", _site.ID);
        b.Attributes["class"] = "button";
        b.Attributes["style"] = "display:none";
        b.InnerText = Resources.ManagerResources.Update;
        b.Attributes["onclick"] = string.Format("SiteManager.UpdateSiteName('{0}'); return false;", _site.ID);
        b.Style[HtmlTextWriterStyle.Width] = "75px";
        ctn2.Controls.Add(b);
        // Add a space.
        ctn2.Controls.Add(new System.Web.UI.LiteralControl("&nbsp;"));
        b = new HtmlButton();
        b.Attributes["class"] = "button";
        b.Attributes["style"] = "display:none";
        b.Attributes["id"] = string.Format("SiteManager_CancelButton_{0}", _site.ID);
        b.InnerText = Resources.ManagerResources.CancelBtn;
        b.Attributes["onclick"] = string.Format("SiteManager.CancelRenameSite('{0}'); return false;", _site.ID);
        ctn2.Controls.Add(b);

        rtn2.Cells.Add(ctn2);

        tn2.Rows.Add(rtn2);

        ct1.Controls.Add(tn2);

        rt1.Cells.Add(ct1);

        t1.Rows.Add(rt1);

        detailCell.Controls.Add(t1);
        detailRow.Cells.Add(detailCell);
        container.Controls.Add(detailRow);

        // Advancing here ties the next call to the next site; a call that throws earlier leaves
        // ctr unchanged.
        ctr++;
    }

    private string GetSiteUrl(Site site, bool addStartPage)
    {
        // A non-empty InternetHost takes precedence over Host in the URL.
        string host = string.IsNullOrEmpty(site.InternetHost) ? site.Host : site.InternetHost;
        int defaultPort = site.HttpScheme == "https://" ? 443 : 80;
        // The port is written only when it differs from the scheme's default; either way the part
        // ends in the slash that precedes the site name.
        string visPort = site.Port == defaultPort ? "/" : string.Format(":{0}/", site.Port);
        string startPageName = string.Empty;
        
        if (addStartPage)
            startPageName = string.IsNullOrEmpty(AppSettings.StartPageName) ? "default.aspx" : AppSettings.StartPageName; 
        return string.Format("{0}{1}{2}{3}/{4}", site.HttpScheme, host, visPort, site.Name, startPageName);
    }

    /// <summary>
    /// Three outcomes: unlocked when security is off for the site, locked when
    /// SecurityHelper.HasPermissions returns true, otherwise the problem icon.
    /// </summary>
    private string getLockImage(Site _site)
    {
        if (!_isSecurityEnabled)
        {
            return "~/Modules/Security/images/service-unlocked_16x16.gif";
        }

        if (SecurityHelper.HasPermissions(_site))
        {
            return "~/Modules/Security/images/service-locked_16x16.gif";
        }

        return "~/Modules/Security/images/service-problem_16x16.gif";
    }

    /// <summary>
    /// Tries AppImagesPath + "{Host}_{Port}_{name}.png", then AppImagesPath + "{Host}_{name}.png",
    /// then a fixed default image. Example: AppImagesPath "~/images/", Host "srv", Port 80, Name
    /// "a/b" tries "~/images/srv_80_a_b.png", then "~/images/srv_a_b.png". AppImagesPath is joined
    /// directly to the file name, so it needs its own trailing slash.
    /// </summary>
    private string GetSitePreviewImageUrl(Site _site)
    {
        //Replace all / with _
        string siteName = _site.Name.Replace("/", "_");

        string imgServerRelativePath = string.Format("{0}{1}_{2}_{3}.png", AppSettings.AppImagesPath, _site.Host, _site.Port, siteName);
        // Both candidates are mapped to physical paths so File.Exists can check them on disk; the
        // app-relative form is what gets returned as the image URL.
        string imgFullPath = System.Web.HttpContext.Current.Server.MapPath(imgServerRelativePath);

        //Fall back to a file name without the port
        string imgServerRelativePathNoPort = string.Format("{0}{1}_{2}.png", AppSettings.AppImagesPath, _site.Host, siteName);
        string imgFullPathNoPort = System.Web.HttpContext.Current.Server.MapPath(imgServerRelativePathNoPort);

        if (System.IO.File.Exists(imgFullPath))
        {
            return imgServerRelativePath;
        }

        if (System.IO.File.Exists(imgFullPathNoPort))
        {
            return imgServerRelativePathNoPort;
        }

        return string.Format("~/Modules/Applications/images/MapViewer.gif", string.Empty);
    }
}
