/*
 * Server control that lets a user choose whether a navigation symbol is shown as a font character
 * or as an image, with a clickable preview. CreateChildControls builds a table with a description,
 * two grouped radio buttons, the preview image and a hidden label, and adds an image file browser,
 * a character configurator and two hidden buttons. On full postbacks, OnPreRender registers
 * startup script that creates the client component, passing it every child client ID and JSON for
 * the current and default navigation. The client reports changes through callbacks.
 * GetCallbackResult raises the matching event so the host can react or supply data, then returns
 * commands that update the preview.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using System.Web.Script.Serialization;
using System.Text;

public class NavigationConfigurator : ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, INamingContainer
{
    #region Private members

    /// <summary>
    /// previewImage through navigationLabel are built by CreateChildControls. The callback and
    /// script code read their client IDs, so that code depends on the children having been created.
    /// </summary>
    private Image previewImage = null;
    private RadioButton rdoUseFont = null;
    private RadioButton rdoUseImage = null;
    private ImageFileBrowser imgFileBrowser = null;
    private DisplayCharacterConfigurator displayCharacterConfigurator = null;
    private HtmlInputButton hdnImageDialogBtn = null;
    private HtmlInputButton hdnDisplayCharacterDialogBtn = null;
    private Label navigationLabel = null;
    /// <summary>
    /// Set by the host and may be null. In that case navigationInstance in the client script is
    /// built from a default Navigation and usingImage is true.
    /// </summary>
    private Navigation _navigation = null;
    /// <summary>
    /// These hold the physical folder of navigation images and the images subfolder name. Empty
    /// values leave the file browser's own settings unchanged; otherwise both are used to resolve
    /// chosen image files.
    /// </summary>
    private string _navigationImagesDirectoryPath = string.Empty;
    private string _imagesFolderName = string.Empty;

    #endregion

    #region Public Properties

    public Navigation Navigation
    {
        get { return _navigation; }
        set { _navigation = value; }
    }
    public string NavigationImagesDirectoryPath
    {
        get { return _navigationImagesDirectoryPath; }
        set { _navigationImagesDirectoryPath = value; }
    }
    public string ImagesFolderName
    {
        get { return _imagesFolderName; }
        set { _imagesFolderName = value; }
    }

    #endregion Public Properties

    #region Overridden Methods

    /// <summary>
    /// Initializes internal sub controls
    /// </summary>
    protected override void CreateChildControls()
    {
        // Clearing first keeps a repeated call from adding a second copy of every child.
        Controls.Clear();

        Table configuratorTable = new Table();
        configuratorTable.ID = "NavigationConfiguratorPanel";
        Controls.Add(configuratorTable);

        #region First Row

        TableRow overviewRow = new TableRow();
        configuratorTable.Rows.Add(overviewRow);

        TableCell descriptionCell = new TableCell();
        overviewRow.Cells.Add(descriptionCell);
        descriptionCell.ColumnSpan = 2;

        Label overviewLabel = new Label();
        descriptionCell.Controls.Add(overviewLabel);
        overviewLabel.Text = Resources.ManagerResources.NavigationDescription;

        #endregion First Row

        #region Second Row

        overviewRow = new TableRow();
        configuratorTable.Rows.Add(overviewRow);

        TableCell radiobuttonCell = new TableCell();
        overviewRow.Cells.Add(radiobuttonCell);
        rdoUseFont = new RadioButton();
        radiobuttonCell.Controls.Add(rdoUseFont);
        // Both buttons share a group name, so the browser lets only one of them be checked.
        rdoUseFont.GroupName = "navigationDisplayType";
        rdoUseFont.ID = "navDisplayFont";
        rdoUseFont.Text = Resources.ManagerResources.UseCharacter;

        radiobuttonCell = new TableCell();
        overviewRow.Cells.Add(radiobuttonCell);
        rdoUseImage = new RadioButton();
        radiobuttonCell.Controls.Add(rdoUseImage);
        rdoUseImage.GroupName = "navigationDisplayType";
        rdoUseImage.ID = "navDisplayImage";
        rdoUseImage.Text = Resources.ManagerResources.UseImage;

        #region Third Row

        overviewRow = new TableRow();
        configuratorTable.Rows.Add(overviewRow);

        descriptionCell = new TableCell();
        overviewRow.Cells.Add(descriptionCell);
        descriptionCell.ColumnSpan = 2;
        descriptionCell.HorizontalAlign = HorizontalAlign.Left;
        descriptionCell.Style[HtmlTextWriterStyle.PaddingLeft] = "4px";

        Table tblPreview = new Table();
        tblPreview.ID = "NavigationControlPreview";
        descriptionCell.Controls.Add(tblPreview);

        TableRow descriptionRow = new TableRow();
        tblPreview.Rows.Add(descriptionRow);
        TableCell dataCell = new TableCell();
        descriptionRow.Cells.Add(dataCell);

        overviewLabel = new Label();
        dataCell.Controls.Add(overviewLabel);
        overviewLabel.Text = Resources.ManagerResources.CurrentSymbolPrompt;

        dataCell = new TableCell();
        descriptionRow.Cells.Add(dataCell);
        dataCell.Width = 100;
        dataCell.Height = 125;
        dataCell.HorizontalAlign = HorizontalAlign.Center;
        dataCell.VerticalAlign = VerticalAlign.Middle;
        dataCell.BorderColor = System.Drawing.Color.Silver;
        dataCell.BorderStyle = BorderStyle.Solid;
        dataCell.BorderWidth = 1;

        previewImage = new Image();
        dataCell.Controls.Add(previewImage);
        // Starts as a blank image until a callback result sets the preview source.
        previewImage.ImageUrl = "~/Modules/Applications/images/blank.gif";
        previewImage.ToolTip = Resources.ManagerResources.ClickToChange;
        previewImage.Style[HtmlTextWriterStyle.Cursor] = "pointer";


        descriptionRow = new TableRow();
        tblPreview.Rows.Add(descriptionRow);
        dataCell = new TableCell();
        descriptionRow.Cells.Add(dataCell);
        dataCell.Controls.Add(new LiteralControl("&nbsp;"));
        dataCell = new TableCell();
        descriptionRow.Cells.Add(dataCell);
        overviewLabel = new Label();
        dataCell.Controls.Add(overviewLabel);
        overviewLabel.Text = Resources.ManagerResources.ClickToChange;

        #endregion Third Row

        #region Fourth Row

        overviewRow = new TableRow();
        configuratorTable.Rows.Add(overviewRow);
        // The row holding navigationLabel is hidden with display none. Only the label's client ID
        // is handed to the client component.
        overviewRow.Style[HtmlTextWriterStyle.Display] = "none";

        descriptionCell = new TableCell();
        overviewRow.Cells.Add(descriptionCell);
        descriptionCell.ColumnSpan = 2;

        navigationLabel = new Label();
        descriptionCell.Controls.Add(navigationLabel);
        navigationLabel.Font.Bold = true;


        #endregion Fourth Row

        #endregion Second Row

        #region Dialogs

        imgFileBrowser = new ImageFileBrowser();
        imgFileBrowser.ID = "imageFileBrowser";
        Controls.Add(imgFileBrowser);
        // This is applied here and again in OnPreRender, so directory values the host sets after
        // the children are built still reach the browser.
        SetImageFileBrowserProperties();

        displayCharacterConfigurator = new DisplayCharacterConfigurator();
        Controls.Add(displayCharacterConfigurator);

        // The two hidden input buttons get no text or handler here. Only their client IDs are
        // passed to the client component.
        hdnImageDialogBtn = new HtmlInputButton();
        hdnImageDialogBtn.Style[HtmlTextWriterStyle.Display] = "none";
        Controls.Add(hdnImageDialogBtn);
        hdnDisplayCharacterDialogBtn = new HtmlInputButton();
        hdnDisplayCharacterDialogBtn.Style[HtmlTextWriterStyle.Display] = "none";
        Controls.Add(hdnDisplayCharacterDialogBtn);

        #endregion Dialogs
    }

    /// <summary>
    /// Gets the results of a server callback from a client callback associated with this control
    /// </summary>
    /// <returns>the result object in a string serialized with CallbackResults.ToString()</returns>
    public override string GetCallbackResult()
    {
        // The callback argument is parsed into name/value pairs, and the EventArg entry selects
        // the case. An unknown or missing value adds nothing, and the results are returned as they
        // stand.
        NameValueCollection param = CallbackUtility.ParseStringIntoNameValueCollection(CallbackEventArgument);
        string eventArg = param["EventArg"];
        switch (eventArg)
        {
            case "displayCharacterChanged":
                // The client sends the chosen character as JSON. Its preview image is sent back
                // only when one is found, but the event is raised either way.
                string displayCharacterAsJSON = param["displayCharacterAsJSON"];
                DisplayCharacter displayCharacter = GetDisplayCharacterFromJSONRepresentation(displayCharacterAsJSON);
                string previewUrl = DisplayCharacterConfigurator.GetPreviewImageForDisplayCharacter(displayCharacter);
                if (!string.IsNullOrEmpty(previewUrl))
                    CallbackResults.Add(CallbackResult.CreateSetImageSource(previewImage.ClientID, previewUrl));

                if (onDisplayCharacterChanged != null) onDisplayCharacterChanged(this, displayCharacter);

                break;
            case "displayImageChanged":
                string displayImageUrl = param["displayImageUrl"];
                string directoryPath = this.NavigationImagesDirectoryPath;
                string imagesSubFolder = this.ImagesFolderName;
                // GetFileName keeps only the name part, so "images/nav/arrow.png" is resolved as
                // "arrow.png" within the configured directory and subfolder.
                string fileName = System.IO.Path.GetFileName(param["fileName"]);
                string mimeUrl = ImageFileBrowser.GetMimeUrlForImageFile(directoryPath, imagesSubFolder, fileName);
                if (!string.IsNullOrEmpty(mimeUrl))
                    CallbackResults.Add(CallbackResult.CreateSetImageSource(previewImage.ClientID, mimeUrl));
                // Handlers receive the URL exactly as the client sent it, not the preview URL
                // built above.
                if (onDisplayImageChanged != null) onDisplayImageChanged(this, displayImageUrl);
                break;
            case "navigationDisplayTypeChanged":
                // The out values start empty or null and keep those values when no handler is
                // subscribed. A subscribed handler supplies the stored image location or character
                // for the chosen type.
                bool useDisplayImage = Convert.ToBoolean(param["useDisplayImage"]);
                string outDisplayImageDirectoyPhysicalPath = string.Empty;
                string outDisplayImagesFolder = string.Empty;
                string outFileName = string.Empty;
                DisplayCharacter outDisplayCharacter = null;
                if (onNavigationDisplayTypeChanged != null)
                    onNavigationDisplayTypeChanged(this, useDisplayImage, out outDisplayImageDirectoyPhysicalPath,
                        out outDisplayImagesFolder, out outFileName, out outDisplayCharacter);
                string navPreviewImgUrl = string.Empty;
                string javaScript = string.Empty;
                if (useDisplayImage)
                {
                    navPreviewImgUrl = ImageFileBrowser.GetMimeUrlForImageFile(outDisplayImageDirectoyPhysicalPath,
                             outDisplayImagesFolder, outFileName);
                    // For folder "images\nav" and file "arrow.png" this gives
                    // "~/images/nav/arrow.png", with the backslashes turned into URL slashes.
                    string fileLoc = string.Format("~/{0}/{1}", outDisplayImagesFolder.Replace("\\", "/"), outFileName);

                    //concatenate javascript
                    javaScript = string.Format("$find('{0}')._setNavigationTypeDetails('{1}',null, null)",
                        this.ClientID, fileLoc);

                }
                else
                {
                    // Character mode passes the font name and character index to the client
                    // method, with null in place of the image location.
                    navPreviewImgUrl = DisplayCharacterConfigurator.GetPreviewImageForDisplayCharacter(
                    outDisplayCharacter);
                    //concatenate javascript

                    javaScript = string.Format("$find('{0}')._setNavigationTypeDetails(null,'{1}', '{2}')", this.ClientID,
                       outDisplayCharacter .FontName, outDisplayCharacter.CharacterIndex );
                }
                // The preview and the script are sent only when a preview URL was found, so
                // otherwise the client's type details stay as they were.
                if (!string.IsNullOrEmpty(navPreviewImgUrl))
                {
                    CallbackResults.Add(CallbackResult.CreateSetImageSource(previewImage.ClientID, navPreviewImgUrl));
                    CallbackResults.Add(CallbackResult.CreateJavaScript(javaScript));
                }
                break;
        }
        return CallbackResults.ToString();
    }

    #endregion Overridden Methods

    #region Overridden Virtual Methods

    protected override HtmlTextWriterTag TagKey
    {
        get { return HtmlTextWriterTag.Div; }
    }

    /// <summary>
    /// Adds display none and a white background after the base attributes, so the outer div is
    /// rendered hidden.
    /// </summary>
    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        //only hook-up client scripts at full post back time
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            SetImageFileBrowserProperties();
            RegisterScriptControl();
        }
    }
    #endregion

    #region Private methods

    /// <summary>
    /// Sets the properties of the imagefilebrowser subcontrol
    /// </summary>
    private void SetImageFileBrowserProperties()
    {
        // Only non-empty values are copied, so an unset property leaves the browser's existing
        // DirectoryPath or ImagesSubFolder unchanged.
        if (!string.IsNullOrEmpty(this.NavigationImagesDirectoryPath))
            this.imgFileBrowser.DirectoryPath = this.NavigationImagesDirectoryPath;
        if (!string.IsNullOrEmpty(this.ImagesFolderName))
            this.imgFileBrowser.ImagesSubFolder = this.ImagesFolderName;
    }

    /// <summary>
    /// Adds the script control to the ajax manager
    /// </summary>
    private void RegisterScriptControl()
    {
        StringBuilder script = new StringBuilder();
        // The script is wrapped in Sys.Application.add_init so the component is created during
        // client application initialisation. The key, ID plus "_startup", identifies this
        // control's startup script.
        script.AppendLine("Sys.Application.add_init(function() {");
        script.AppendLine(GetExtenderScript());
        script.AppendLine("});");
        ScriptManager.RegisterStartupScript(this,
                                            GetType(),
                                            ID + "_startup",
                                            script.ToString(),
                                            true);
    }

    /// <summary>
    /// Creates the javascript to be sent to the script manager to create the client side extender component
    /// </summary>
    /// <returns></returns>
    private string GetExtenderScript()
    {
        // usingImage is false only when a Navigation is set and its DisplayImageUrl is empty. With
        // no Navigation it is true.
        StringBuilder builder = new StringBuilder();
        // Doubled braces are literal braces in the format string. {0} is this control's client ID,
        // used by $get as the component's element, and {1} through {14} fill the property object.
        // Backslashes in the two paths are doubled so they survive inside JavaScript string
        // literals; for example, C:\img becomes C:\\img in the script.
        builder.AppendFormat(
            @"$create(ESRI.ADF.UI.NavigationConfigurator,{{""callbackFunctionString"":""{1}"",""previewImageID"":""{2}"",""rdoUseFontID"":""{3}"",""rdoUseImageID"":""{4}"",""imgFileBrowserID"":""{5}"",""displayCharacterConfiguratorID"":""{6}"",""hdnImageDialogBtnID"":""{7}"",""hdnDisplayCharacterDialogBtnID"":""{8}"",""navigationLabelID"":""{9}"",""navigationInstance"":{10},""defaultNavigationRepresentation"":{11},""NavigationImagesDirectoryPath"":""{12}"",""ImagesFolderName"":""{13}"",""usingImage"":{14}}}, null, null, $get('{0}'));",
           ClientID, CallbackFunctionString,
           previewImage.ClientID, rdoUseFont.ClientID, rdoUseImage.ClientID, imgFileBrowser.ClientID,
           displayCharacterConfigurator.ClientID, hdnImageDialogBtn.ClientID, hdnDisplayCharacterDialogBtn.ClientID,

           navigationLabel.ClientID, NavigationToJSON(this.Navigation), NavigationToJSON(null),
           NavigationImagesDirectoryPath.Replace("\\", "\\\\"), ImagesFolderName.Replace("\\", "\\\\"),
           this.Navigation != null && string.IsNullOrEmpty(this.Navigation.DisplayImageUrl) ? "false" : "true");
        return builder.ToString();
    }

    private string NavigationToJSON(Navigation nav)
    {
        // A null argument yields the default representation. A passed Navigation that has no
        // DisplayCharacter gets a new one assigned to it, so the caller's object is changed.
        if (nav == null) nav = new Navigation();
        StringBuilder json = new StringBuilder();
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        json.Append("{");
        nav.DisplayCharacter = nav.DisplayCharacter == null ? new DisplayCharacter() : nav.DisplayCharacter;
        string serializeObject = serializer.Serialize(nav.DisplayCharacter);
        json.AppendFormat(@"""DisplayCharacter"":{0},", serializeObject);
        string displayImageUrl = nav.DisplayImageUrl;
        // An empty DisplayImageUrl falls back to the default folder and file from AppSettings
        // joined by a slash. The result has the form
        // {"DisplayCharacter":{...},"DisplayImageUrl":"folder/file"}.
        displayImageUrl = string.IsNullOrEmpty(displayImageUrl) ?
            string.Format(@"{0}/{1}", AppSettings.DefaultNorthArrowImageFolderPath,
            AppSettings.DefaultNorthArrowFileName) : displayImageUrl;
        serializeObject = serializer.Serialize(displayImageUrl);
        json.AppendFormat(@"""DisplayImageUrl"":{0}", serializeObject);

        json.Append("}");
        return json.ToString();
    }

    /// <summary>
    /// Returns a DisplayCharacter object from a JSON string
    /// </summary>
    /// <param name="json"></param>
    /// <returns></returns>
    private DisplayCharacter GetDisplayCharacterFromJSONRepresentation(string json)
    {
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        // Expects a JSON object. Keys that are absent leave the new DisplayCharacter's defaults,
        // and CharacterIndex is converted, so both 65 and "65" give 65.
        Dictionary<string, object> dict = serializer.DeserializeObject(json) as Dictionary<string, object>;
        var displayCharacter = new DisplayCharacter();
        if (dict.ContainsKey("FontName")) displayCharacter.FontName = dict["FontName"] as string;
        if (dict.ContainsKey("CharacterIndex")) displayCharacter.CharacterIndex = Convert.ToInt32(dict["CharacterIndex"]);

        return displayCharacter;
    }

    #endregion

    #region Events

    /// <summary>
    /// Handlers fill the out parameters with the image location or display character for the chosen
    /// type, and GetCallbackResult reads them back.
    /// </summary>
    public delegate void OnNavigationDisplayTypeChanged(object sender, bool useDisplayImage,
        out string displayImageDirectoyPhysicalPath, out string displayImagesFolder,
            out string fileName, out DisplayCharacter displayCharacter);
    /// <summary>
    /// Each event keeps its handlers in a private delegate field, which GetCallbackResult invokes
    /// directly after a null check.
    /// </summary>
    private OnNavigationDisplayTypeChanged onNavigationDisplayTypeChanged;

    public event OnNavigationDisplayTypeChanged NavigationDisplayTypeChanged
    {
        add { onNavigationDisplayTypeChanged += value; }
        remove { onNavigationDisplayTypeChanged -= value; }
    }

    public delegate void OnDisplayImageChanged(object sender, string displayImageUrl);
    private OnDisplayImageChanged onDisplayImageChanged;

    public event OnDisplayImageChanged DisplayImageChanged
    {
        add { onDisplayImageChanged += value; }
        remove { onDisplayImageChanged -= value; }
    }

    public delegate void OnDisplayCharacterChanged(object sender, DisplayCharacter displayCharacter);
    private OnDisplayCharacterChanged onDisplayCharacterChanged;

    public event OnDisplayCharacterChanged DisplayCharacterChanged
    {
        add { onDisplayCharacterChanged += value; }
        remove { onDisplayCharacterChanged -= value; }
    }
    #endregion
}
