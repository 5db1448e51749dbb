using System;
using System.Collections.Specialized;
using System.Drawing;
using System.Drawing.Text;
using System.IO;
using System.Text;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;

using Image = System.Web.UI.WebControls.Image;
using ImageFormat = System.Drawing.Imaging.ImageFormat;

/// <summary>
/// Dialog of the NavigationConfigurator to pick the character (a font and the index of a character in it)
/// that the Navigation control displays, with a preview of the character.
/// </summary>
public class DisplayCharacterConfigurator : ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl, INamingContainer
{
    #region Private members

    private const int previewImageSize = 100;

    private DropDownList fontNames = null;
    private TextBox characterIndex = null;
    private Image previewImage = null;
    private Button btnOk = null;
    private HtmlInputButton btnCancel = null;

    #endregion

    #region Overridden Methods

    /// <summary>
    /// Initializes internal sub controls
    /// </summary>
    protected override void CreateChildControls()
    {
        Controls.Clear();

        Table configuratorTable = new Table();
        configuratorTable.ID = "DisplayCharacterConfiguratorPanel";
        configuratorTable.CellPadding = 8;
        Controls.Add(configuratorTable);

        #region Header Row

        TableRow row = new TableRow();
        configuratorTable.Rows.Add(row);
        row.CssClass = "modalDialogHeaderRow";
        TableCell cell = new TableCell();
        row.Cells.Add(cell);
        cell.ColumnSpan = 2;
        Label label = new Label();
        cell.Controls.Add(label);
        label.Text = Resources.ManagerResources.UseCharacter;

        #endregion Header Row

        #region Character Row

        row = new TableRow();
        configuratorTable.Rows.Add(row);

        cell = new TableCell();
        row.Cells.Add(cell);
        cell.VerticalAlign = VerticalAlign.Top;

        fontNames = new DropDownList();
        fontNames.ID = "fontNames";
        cell.Controls.Add(fontNames);

        cell.Controls.Add(new LiteralControl("&nbsp;"));

        characterIndex = new TextBox();
        characterIndex.ID = "characterIndex";
        characterIndex.Width = new Unit(40);
        characterIndex.MaxLength = 5;
        cell.Controls.Add(characterIndex);

        cell = new TableCell();
        row.Cells.Add(cell);
        cell.Width = previewImageSize;
        cell.Height = previewImageSize;
        cell.HorizontalAlign = HorizontalAlign.Center;
        cell.VerticalAlign = VerticalAlign.Middle;
        cell.BorderColor = Color.Silver;
        cell.BorderStyle = BorderStyle.Solid;
        cell.BorderWidth = 1;

        previewImage = new Image();
        previewImage.ID = "previewImage";
        cell.Controls.Add(previewImage);
        previewImage.ImageUrl = "~/Modules/Applications/images/blank.gif";
        previewImage.ToolTip = Resources.ManagerResources.CurrentSymbolPrompt;

        #endregion Character Row

        #region Buttons Row

        row = new TableRow();
        configuratorTable.Rows.Add(row);
        cell = new TableCell();
        row.Cells.Add(cell);
        cell.ColumnSpan = 2;
        cell.HorizontalAlign = HorizontalAlign.Right;

        btnOk = new Button();
        cell.Controls.Add(btnOk);
        btnOk.UseSubmitBehavior = false;
        btnOk.Text = Resources.ManagerResources.OK;
        btnOk.ID = "okButton";

        cell.Controls.Add(new LiteralControl("&nbsp;"));

        btnCancel = new HtmlInputButton();
        btnCancel.Attributes["class"] = "button";
        btnCancel.ID = "cancelButton";
        cell.Controls.Add(btnCancel);
        btnCancel.Value = Resources.ManagerResources.Cancel;

        #endregion Buttons Row
    }

    /// <summary>
    /// Gets the results of a server callback: the preview of the character picked on the client
    /// </summary>
    /// <returns>the result object in a string serialized with CallbackResults.ToString()</returns>
    public override string GetCallbackResult()
    {
        NameValueCollection param = CallbackUtility.ParseStringIntoNameValueCollection(CallbackEventArgument);
        string eventArg = param["EventArg"];
        switch (eventArg)
        {
            case "getPreview":
                DisplayCharacter displayCharacter = new DisplayCharacter();
                displayCharacter.FontName = param["fontName"];
                displayCharacter.CharacterIndex = Convert.ToInt32(param["characterIndex"]);
                string previewUrl = GetPreviewImageForDisplayCharacter(displayCharacter);
                if (!string.IsNullOrEmpty(previewUrl))
                    CallbackResults.Add(CallbackResult.CreateSetImageSource(previewImage.ClientID, previewUrl));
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

    protected override void AddAttributesToRender(HtmlTextWriter writer)
    {
        base.AddAttributesToRender(writer);
        //wrap the entire control in a div. Used for making the div into a modal window.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
    }

    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        //only hook-up client scripts at full post back time
        if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
        {
            LoadFontNames();
            RegisterScriptControl();
        }
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Draws the character of the display character and stores the picture in the session.
    /// </summary>
    /// <param name="displayCharacter">The font name and character index to draw.</param>
    /// <returns>The url of the picture; empty when the display character has no font.</returns>
    public static string GetPreviewImageForDisplayCharacter(DisplayCharacter displayCharacter)
    {
        if (displayCharacter == null || string.IsNullOrEmpty(displayCharacter.FontName))
            return string.Empty;

        byte[] imageBytes;
        using (Bitmap bitmap = new Bitmap(previewImageSize, previewImageSize))
        using (Graphics graphics = Graphics.FromImage(bitmap))
        using (Font font = new Font(displayCharacter.FontName, previewImageSize / 2, GraphicsUnit.Pixel))
        using (StringFormat format = new StringFormat())
        using (MemoryStream stream = new MemoryStream())
        {
            graphics.Clear(Color.White);
            graphics.TextRenderingHint = TextRenderingHint.AntiAlias;
            format.Alignment = StringAlignment.Center;
            format.LineAlignment = StringAlignment.Center;
            graphics.DrawString(((char)displayCharacter.CharacterIndex).ToString(), font, Brushes.Black,
                new RectangleF(0, 0, previewImageSize, previewImageSize), format);
            bitmap.Save(stream, ImageFormat.Png);
            imageBytes = stream.ToArray();
        }

        MimeData md = new MimeData(imageBytes, ImageFormat.Png);
        string requestId = Guid.NewGuid().ToString();
        md.StoreMimeInSession(requestId);
        return MimeData.GetMimeUrl(requestId, 1, false, true);
    }

    #endregion

    #region Private methods

    /// <summary>
    /// Lists the fonts installed on the server, which are the fonts the preview can draw
    /// </summary>
    private void LoadFontNames()
    {
        fontNames.Items.Clear();
        using (InstalledFontCollection fonts = new InstalledFontCollection())
        {
            foreach (FontFamily family in fonts.Families)
            {
                fontNames.Items.Add(family.Name);
            }
        }
    }

    /// <summary>
    /// Adds the script control to the ajax manager
    /// </summary>
    private void RegisterScriptControl()
    {
        StringBuilder script = new StringBuilder();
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
    /// Creates the javascript to be sent to the script manager to create the client side component
    /// </summary>
    /// <returns></returns>
    private string GetExtenderScript()
    {
        StringBuilder builder = new StringBuilder();
        builder.AppendFormat(
            @"$create(ESRI.ADF.UI.DisplayCharacterConfigurator,{{""callbackFunctionString"":""{1}"",""fontNamesID"":""{2}"",""characterIndexID"":""{3}"",""previewImageID"":""{4}"",""btnOkID"":""{5}"",""btnCancelID"":""{6}""}}, null, null, $get('{0}'));",
            ClientID, CallbackFunctionString,
            fontNames.ClientID, characterIndex.ClientID, previewImage.ClientID, btnOk.ClientID, btnCancel.ClientID);
        return builder.ToString();
    }

    #endregion
}
