/*
 * Builds a hidden modal panel that lists the image files in DirectoryPath\ImagesSubFolder, hosts
 * an upload form in a frame and previews the chosen file. CreateChildControls builds the layout
 * and keeps references to the list panel, preview image, status area, frame and buttons. On a full
 * page request, OnPreRender binds the list and registers scripts that create the client component,
 * passing it those controls' client IDs. The client then calls back with an EventArg of
 * getPreviewOfImage or imageUploadSuccess, and GetCallbackResult answers with results that set the
 * preview source or replace the rendered list. DirectoryImagesTemplate renders one clickable row
 * per file.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Collections.Specialized;

using ESRI.ArcGIS.ADF.Web;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;

using CompositeControl = ESRI.ArcGIS.ADF.Web.UI.WebControls.CompositeControl;
using WebControl = ESRI.ArcGIS.ADF.Web.UI.WebControls.WebControl;
using Image = System.Web.UI.WebControls.Image;


    /// <summary>
    /// Shows a list of all images in the images folder of an importing application's directory that can be selected to display on the map page.
    /// </summary>
    public class ImageFileBrowser : CompositeControl, INamingContainer
    {
        /// <summary>
        /// Physical folder holding the images subfolder; the parts are joined with backslashes, so
        /// C:\site and images give C:\site\images.
        /// </summary>
        private string _directoryPath;
        /// <summary>
        /// Defaults to images and is placed as-is between DirectoryPath and the file name.
        /// </summary>
        private string _imagesSubFolder = "images";
        /// <summary>
        /// Bare file name with no folder; a non-empty value makes the first build show its preview,
        /// and the list row with exactly this name gets the selectedItem class.
        /// </summary>
        private string _selectedFileName;
        
        /// <summary>
        /// These references are set in CreateChildControls and read by LoadImageBrowser,
        /// GetExtenderScript and RefreshListOfFiles, so the child controls must exist before any of
        /// those run.
        /// </summary>
        private Panel panel = null;
        private Panel ImagesPanel = null;
        private Repeater directoryImagesRepeater = null;
        private HtmlGenericControl uploadStatus = null;
        private Image previewImage = null;
        private Button btnOk = null;
        private HtmlInputButton btnCancel = null;
        private HtmlGenericControl iframe = null;

        /// <summary>
        /// Lays out a three-row table: a header spanning three columns; a middle row with the
        /// scrolling file list, an empty spacer cell and a column holding the upload box above the
        /// preview box; and a footer with OK and Cancel aligned right.
        /// </summary>
        protected override void CreateChildControls()
        {
            // Clearing first makes a rebuild start from an empty tree instead of adding a second
            // copy of every child.
            Controls.Clear();

            panel = new Panel();
            // Fixed IDs here and below give predictable client IDs, each prefixed with this
            // control's ID because it is a naming container.
            panel.ID = "imageFileBrowserPanel";
            Controls.Add(panel);

            Table container = new Table();
            container.ID = "imgBrowserLayout";
            panel.Controls.Add(container);
            container.CellPadding = 8;

            TableRow row = new TableRow();
            container.Rows.Add(row);
            row.CssClass = "modalDialogHeaderRow";

            TableCell cell = new TableCell();
            row.Cells.Add(cell);
            cell.ColumnSpan = 3;

            Label lbl = new Label();
            lbl.Text = Resources.ManagerResources.PickImageHeader;

            cell.Controls.Add(lbl);

            row = new TableRow();
            container.Rows.Add(row);

            cell = new TableCell();
            row.Cells.Add(cell);
            cell.VerticalAlign = VerticalAlign.Top;

            Table childContainer = new Table();
            childContainer.ID = "imgBrowserControls";
            cell.Controls.Add(childContainer);
            
            TableRow childRow = new TableRow();
            childContainer.Rows.Add(childRow);

            TableCell childCell = new TableCell();
            childRow.Cells.Add(childCell);

            lbl = new Label();
            lbl.Text = Resources.ManagerResources.AvailableImages;

            childCell.Controls.Add(lbl);

            childRow = new TableRow();
            childContainer.Rows.Add(childRow);

            childCell = new TableCell();
            childRow.Cells.Add(childCell);

            // This panel's client ID is the target whose inner content RefreshListOfFiles
            // replaces, so the list inside it must be reproducible as an HTML string.
            ImagesPanel = new Panel();
            ImagesPanel.ID = "ImagesPanel";
            childCell.Controls.Add(ImagesPanel);

            // The fixed 250 by 260 box scrolls when the list is longer than it.
            ImagesPanel.BorderColor = Color.Silver;
            ImagesPanel.BorderWidth = new Unit(1);
            ImagesPanel.ScrollBars = ScrollBars.Auto;
            ImagesPanel.Height = new Unit(260);
            ImagesPanel.Width = new Unit(250);

            // The template emits bare table rows, so the repeater sits between opening and closing
            // table markup written as literals; RefreshListOfFiles wraps its rendered rows in
            // matching markup.
            LiteralControl literal = new LiteralControl();
            literal.Text = "<table id=\"imgRepeater\" cellpadding=\"0\" cellspacing=\"0\"><tbody>";

            ImagesPanel.Controls.Add(literal);

            directoryImagesRepeater = new Repeater();
            ImagesPanel.Controls.Add(directoryImagesRepeater);

            ImagesPanel.Controls.Add(new LiteralControl("</tbody></table>"));

            cell = new TableCell();
            row.Cells.Add(cell);
            // An HtmlGenericControl built without a tag name renders as a span, leaving the middle
            // cell as a spacer.
            cell.Controls.Add(new HtmlGenericControl());

            cell = new TableCell();
            row.Cells.Add(cell);

            childContainer = new Table();
            cell.Controls.Add(childContainer);
            childContainer.CellPadding = 2;

            childRow = new TableRow();
            childContainer.Rows.Add(childRow);

            childCell = new TableCell();
            childRow.Cells.Add(childCell);

            HtmlGenericControl childDiv = new HtmlGenericControl("div");
            childCell.Controls.Add(childDiv);

            childDiv.ID = "imgUpload";
            childDiv.Style[HtmlTextWriterStyle.BorderColor] = "silver";
            childDiv.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
            childDiv.Style[HtmlTextWriterStyle.Height] = "125px";

            Table container2 = new Table();
            container2.ID = "imgUploadControls";
            childDiv.Controls.Add(container2);

            TableRow row2 = new TableRow();
            container2.Rows.Add(row2);
            TableCell cell2 = new TableCell();
            row2.Cells.Add(cell2);
            cell2.Style[HtmlTextWriterStyle.Width] = "225px";

            lbl = new Label();
            cell2.Controls.Add(lbl);

            lbl.Text = Resources.ManagerResources.ImageUploadDirections;
            
            row2 = new TableRow();
            container2.Rows.Add(row2);
            cell2 = new TableCell();
            row2.Cells.Add(cell2);

            // The upload form is a separate page shown in this frame; the frame's client ID goes
            // to the client component in GetExtenderScript.
            iframe = new HtmlGenericControl("iframe");
            iframe.ID = "ImageUploadControl";
            cell2.Controls.Add(iframe);
            iframe.Attributes["width"] = "245px";
            iframe.Attributes["height"] = "50px";
            iframe.Attributes["src"] = "ImageUpload.aspx";
            iframe.Attributes["frameborder"] = "no";

            row2 = new TableRow();
            container2.Rows.Add(row2);
            cell2 = new TableCell();
            row2.Cells.Add(cell2);

            // Bold red status area whose client ID is passed to the client component; the
            // non-breaking space gives it content before any message, and the _clearErrorMessage
            // script sent after previews and refreshes targets the client component.
            uploadStatus = new HtmlGenericControl("div");
            uploadStatus.Style[HtmlTextWriterStyle.Width] = "220px";
            uploadStatus.Style[HtmlTextWriterStyle.FontWeight] = "bold";
            uploadStatus.Style[HtmlTextWriterStyle.Color] = "red";
            uploadStatus.Controls.Add(new LiteralControl("&nbsp;"));

            cell2.Controls.Add(uploadStatus);

            childRow = new TableRow();
            childContainer.Rows.Add(childRow);

            childCell = new TableCell();
            childRow.Cells.Add(childCell);

            childDiv = new HtmlGenericControl("div");
            childCell.Controls.Add(childDiv);

            childDiv.ID = "previewPanel";
            childDiv.Style[HtmlTextWriterStyle.BorderColor] = "silver";
            childDiv.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
            childDiv.Style[HtmlTextWriterStyle.Height] = "145px";

            Table container3 = new Table();
            childDiv.Controls.Add(container3);

            TableRow row3 = new TableRow();
            container3.Rows.Add(row3);
            TableCell cell3 = new TableCell();
            row3.Cells.Add(cell3);

            lbl = new Label();
            cell3.Controls.Add(lbl);

            lbl.Text = Resources.ManagerResources.PreviewOfImageFile;
            
            row3 = new TableRow();
            container3.Rows.Add(row3);
            cell3 = new TableCell();
            row3.Cells.Add(cell3);

            HtmlGenericControl imagePreviewPanel = new HtmlGenericControl("div");
            cell3.Controls.Add(imagePreviewPanel);
            imagePreviewPanel.Style[HtmlTextWriterStyle.Width] = "120px";
            imagePreviewPanel.Style[HtmlTextWriterStyle.Height] = "120px";
            imagePreviewPanel.Style[HtmlTextWriterStyle.BorderColor] = "silver";
            imagePreviewPanel.Style[HtmlTextWriterStyle.BorderStyle] = "solid";
            imagePreviewPanel.Style[HtmlTextWriterStyle.BorderWidth] = "1px";
            imagePreviewPanel.Style[HtmlTextWriterStyle.Overflow] = "auto";
            imagePreviewPanel.Style[HtmlTextWriterStyle.PaddingTop] = "5px";

            Table containerTable = new Table();
            containerTable.Height = new Unit(118);
            containerTable.Width = new Unit(118);
            imagePreviewPanel.Controls.Add(containerTable);

            TableRow tableRow = new TableRow();
            containerTable.Rows.Add(tableRow);
            tableRow.HorizontalAlign = HorizontalAlign.Center;
            tableRow.VerticalAlign = VerticalAlign.Middle;

            TableCell tableCell = new TableCell();
            tableRow.Cells.Add(tableCell);

            this.previewImage = new Image();
            tableCell.Controls.Add(previewImage);
            tableCell.VerticalAlign = VerticalAlign.Middle;

            // With no selection a blank placeholder is shown; otherwise the file is stored in
            // session and served by URL. If the named file no longer exists,
            // GetMimeUrlForImageFile returns an empty string and the image gets no source.
            if (String.IsNullOrEmpty(this.SelectedFileName))
            {
                previewImage.ImageUrl = "~/Modules/Applications/images/blank.gif";
            }
            else
            {
                previewImage.ImageUrl = GetMimeUrlForImageFile(this.DirectoryPath, this.ImagesSubFolder, this.SelectedFileName);
            }

            row = new TableRow();
            container.Rows.Add(row);

            cell = new TableCell();
            row.Cells.Add(cell);
            cell.ColumnSpan = 3;
            cell.HorizontalAlign = HorizontalAlign.Right;

            btnOk = new Button();
            cell.Controls.Add(btnOk);
            // With submit behaviour off, the OK button renders as a plain button that posts back
            // through script instead of submitting the form by itself.
            btnOk.UseSubmitBehavior = false;
            btnOk.Text = Resources.ManagerResources.OK;
            btnOk.ID = "okButton";

            cell.Controls.Add(new LiteralControl("&nbsp;"));

            // Cancel has no server-side click handler; its client ID is handed to the client
            // component.
            btnCancel = new HtmlInputButton();
            btnCancel.Attributes["class"] = "button";
            btnCancel.ID = "cancelButton";

            cell.Controls.Add(btnCancel);
            btnCancel.Value = Resources.ManagerResources.Cancel;
        }

        /// <summary>
        /// Decorates the outer div with a fixed id, not the ClientID, and hides it with display
        /// none until client script shows it.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);

            //wrap the entire control in a div. Used for making the div into a modal window.
            writer.AddAttribute(HtmlTextWriterAttribute.Id, "imgBrowserPanel");
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
            writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "white");
        }

        /// <summary>
        /// Makes the outer element a div, which AddAttributesToRender decorates.
        /// </summary>
        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);

            // The page must host a ScriptManager, since GetCurrent's result is used directly;
            // during an asynchronous postback, nothing is rebound or re-registered.
            if (!ScriptManager.GetCurrent(Page).IsInAsyncPostBack)
            {
                // Binding happens before rendering so the repeater has rows; the two script calls
                // that follow read the child controls' client IDs.
                LoadImageBrowser();

                RegisterScriptForImageFileUploader();

                //register the client control.
                RegisterScriptControl();
            }
        }
        public override string GetCallbackResult()
        {
            // The callback argument is parsed into name/value pairs, and EventArg picks the
            // action; an unrecognised value adds nothing and the collection is returned as it
            // stands.
            NameValueCollection nvc = CallbackUtility.ParseStringIntoNameValueCollection(CallbackEventArgument);

            string eventArg = nvc["EventArg"];
            // Path.GetFileName keeps only the last segment, so a value such as sub\logo.png
            // becomes logo.png before it is joined to the images folder.
            string fileName = Path.GetFileName(nvc["fileName"]);
            string directoryPath = this.DirectoryPath;
            string imagesSubFolder = this.ImagesSubFolder;
            // The element whose source the preview sets is named by the client in the callback,
            // not taken from previewImage.
            string imgClientID = nvc["imgClientID"];

            CallbackResult cr;
            switch (eventArg)
            {
                case "getPreviewOfImage":
            
                    cr = GeneratePreviewForImage(directoryPath, imagesSubFolder, fileName, imgClientID);
                    // A null result means the file was not found, so no image change is sent; the
                    // clear-error script is added either way.
                    if(cr != null)
                        CallbackResults.Add(cr);

                    CallbackResults.Add(CallbackResult.CreateJavaScript(String.Format("$find('{0}')._clearErrorMessage();", this.ClientID)));
                    break;
                        
                case "imageUploadSuccess":

                    // Merges in the rebuilt list, the preview of the uploaded file and the
                    // clear-error script.
                    CallbackResults.CopyFrom( RefreshListOfFiles(directoryPath, imagesSubFolder, fileName, imgClientID) );
                    break;


            }

            return CallbackResults.ToString();
        }

        /// <summary>
        /// Register the client script block that registers a function in the iframe that is called when the image upload process goes well.
        /// </summary>
        private void RegisterScriptForImageFileUploader()
        {
            // Defines two global functions that forward to the client component found by this
            // control's ClientID; braces are doubled because the text goes through String.Format.
            string clientScript = String.Format(@"function UploadSuccess(fileName) {{ $find('{0}')._onUploadSuccess(fileName); }} function UploadFailure(msg) {{ $find('{0}')._onUploadFailure(msg); }} ", this.ClientID);

            // Keyed by this type and "upload", so a page emits this block once.
            ScriptManager.RegisterClientScriptBlock(this, this.GetType(), "upload", clientScript, true);
        }

        /// <summary>
        /// Register the extender control startup script
        /// </summary>
        private void RegisterScriptControl()
        {
            StringBuilder sb = new StringBuilder();
                
            // Wrapping the creation in add_init runs it as a handler of the client application's
            // init event rather than inline as the script is read.
            sb.AppendLine("Sys.Application.add_init(function() {");
                sb.AppendLine(GetExtenderScript());
            sb.AppendLine("});");

            // The key includes this control's ID, so each instance registers its own startup
            // script.
            ScriptManager.RegisterStartupScript(this, this.GetType(), this.ID + "_startup", sb.ToString(), true);
        }

        /// <summary>
        /// Get the extender script called when the client application starts.
        /// </summary>
        private string GetExtenderScript()
        {
            StringBuilder sb = new StringBuilder();

            // Builds a $create call for the client type with a property bag, attaching it to the
            // element $get finds by this control's ClientID ({0}). Backslashes in the two paths
            // are doubled so they survive inside the quoted script string; C:\site becomes
            // C:\\site.
            sb.AppendFormat(@"$create(ESRI.ADF.UI.ImageFileBrowser,{{""callbackFunctionString"":""{1}"",""btnOkID"":""{2}"",""btnCancelID"":""{3}"",""imagesPanelID"":""{4}"",""uploadStatusID"":""{5}"",""previewImageID"":""{6}"",""iframeID"":""{7}"",""directoryPath"":""{8}"",""imagesSubFolder"":""{9}""}}, null, null, $get('{0}'));",
                                  this.ClientID,
                                  this.CallbackFunctionString,
                                  this.btnOk.ClientID,
                                  this.btnCancel.ClientID,
                                  this.ImagesPanel.ClientID,
                                  this.uploadStatus.ClientID,
                                  this.previewImage.ClientID,
                                  this.iframe.ClientID,
                                  this.DirectoryPath.Replace("\\", "\\\\"),
                                  this.ImagesSubFolder.Replace("\\", "\\\\"));
            return sb.ToString();
        }

        /// <summary>
        /// If the filename is valid, generate a preview
        /// </summary>
        /// <param name="imgClientID">The client id of the preview image.</param>
        private CallbackResult GeneratePreviewForImage(string directoryPath, string imagesFolder, string fileName, string imgClientID)
        {
            // Stays null when the file is missing, because GetMimeUrlForImageFile returns an empty
            // string then.
            CallbackResult cr = null;

            string mimeUrl = GetMimeUrlForImageFile(directoryPath, imagesFolder, fileName);

            if(!String.IsNullOrEmpty(mimeUrl))
                cr = CallbackResult.CreateSetImageSource(imgClientID, mimeUrl);
            
            return cr;
        }

        /// <summary>
        /// The reload the image browser contents.
        /// </summary>
        /// <param name="directoryPath">The physical path of the contnet directory</param>
        /// <param name="imagesFolder">The name of the image subfolder object</param>
        /// <param name="fileName">The full name of the image file</param>
        /// <param name="imgClientID">The preview image client id</param>
        private CallbackResultCollection RefreshListOfFiles(string directoryPath, string imagesFolder, string fileName, string imgClientID)
        {
            CallbackResultCollection crc = new CallbackResultCollection();

            //we cannot use the DirectoryImagesTemplate.InstantiateIn here because we need the actual output of the control. 
            //since the template doesnt return any literalControl that writes out html, we have to generate the output manually.
            Repeater rpt = new Repeater();

            // A throwaway repeater gets a fresh template, because the template counts its calls
            // and serves only one binding pass.
            List<string> images = GetImageFilesInDirectory(directoryPath, imagesFolder);

            // Passing the uploaded file name as the selection gives its row the selectedItem
            // class.
            rpt.ItemTemplate = new DirectoryImagesTemplate(images, fileName, this.ClientID);
            rpt.DataSource = images;
            rpt.DataBind();

            StringWriter stringWriter = new StringWriter();
            HtmlTextWriter htmlWriter = new HtmlTextWriter(stringWriter);
            // Rendering to a string writer yields the row markup, which is sent to the client as
            // text.
            rpt.RenderControl(htmlWriter);

            // The wrapper matches the literals around the page's repeater, so the refreshed list
            // has the same table structure.
            string rptContent = String.Format("<table cellpadding=\"0\" cellspacing=\"0\"><tbody>{0}</tbody></table>", stringWriter.ToString());

            stringWriter.Close();
            
            //ensure child controls are valid even when this is called from GetCallbackResult so that the ImagesPanel.ClientID value is valid.
            this.EnsureChildControls();

            // Replaces the list panel's inner HTML on the client with the new table.
            crc.Add(CallbackResult.CreateSetInnerContent(this.ImagesPanel.ClientID, rptContent));

            // Previews the uploaded file so the preview box shows it at once.
            crc.Add(GeneratePreviewForImage(directoryPath, imagesFolder, fileName, imgClientID));

            //clear the error message div content by calling the client control.
            crc.Add(CallbackResult.CreateJavaScript(String.Format("$find('{0}')._clearErrorMessage();", this.ClientID)));

            return crc;
        }

        /// <summary>
        /// Store a StreamBuffer to the session then get the string url to said stream buffer.
        /// </summary>
        public static string GetMimeUrlForImageFile(string directoryPath, string imagesSubFolder, string fileName)
        {
            // Joins the parts with backslashes, so C:\site, images and logo.png give
            // C:\site\images\logo.png. A missing file yields String.Empty.
            string imageFile = String.Format(@"{0}\{1}\{2}", directoryPath, imagesSubFolder, fileName);

            string url = String.Empty;

            if (File.Exists(imageFile))
            {
                // When the file exists, it is loaded into a MimeData that is stored in session and
                // served through the returned URL.
                MimeData md = new MimeData(imageFile);

                // A new GUID per call gives each stored image its own session key, so every call
                // adds another entry instead of overwriting an earlier one.
                string requestId = System.Guid.NewGuid().ToString();
                md.StoreMimeInSession(requestId);
                url = MimeData.GetMimeUrl(requestId, 1, false, true);
            }

            return url;
        }

        /// <summary>
        /// Gets a list of all image files in the physical path configured in this control's DirectoryPath property. Images file extensions searched are .jpg,.jpeg,.png,.gif,.bmp, and .tiff.
        /// </summary>
        private void LoadImageBrowser()
        {
            // The template gets the same list as the DataSource, because it reads files by
            // position rather than from each data item.
            List<string> imgList = GetImageFilesInDirectory();

            this.directoryImagesRepeater.ItemTemplate = new DirectoryImagesTemplate(imgList, this.SelectedFileName, this.ClientID);
            directoryImagesRepeater.DataSource = imgList;
            directoryImagesRepeater.DataBind();
        }

        /// <summary>
        /// Get a list of images in a directory
        /// </summary>
        private List<string> GetImageFilesInDirectory(string directoryPath, string imagesSubFolder)
        {
            // Returns full paths of files directly inside DirectoryPath\ImagesSubFolder; a missing
            // folder gives an empty list rather than an error.
            List<string> imgList = new List<string>();

            string imgSearchPath = String.Format(@"{0}\{1}", directoryPath, imagesSubFolder);

            if (Directory.Exists(imgSearchPath))
            {
                // Patterns are searched one at a time, so results are grouped in this order, .jpg
                // files first and .tiff last.
                string imgExtensions = "*.jpg;*.jpeg;*.png;*.gif;*.bmp;*.tiff";

                string[] extensions = imgExtensions.Split(';');
                foreach (string extension in extensions)
                {
                    // Subfolders are not searched.
                    string[] fileList = Directory.GetFiles(imgSearchPath, extension, SearchOption.TopDirectoryOnly);
                    foreach (string fileName in fileList)
                    {
                        imgList.Add(fileName);
                    }
                }
            }

            return imgList;
        }

        /// <summary>
        /// Overload that uses the control's own DirectoryPath and ImagesSubFolder.
        /// </summary>
        private List<string> GetImageFilesInDirectory()
        {
            return GetImageFilesInDirectory(DirectoryPath, ImagesSubFolder);
        }

        #region properties
        /// <summary>
        /// The physical directory path that contains the images subfolder. This is configured by the loading application.
        /// </summary>
        public string DirectoryPath
        {
            get { return _directoryPath; }
            set { _directoryPath = value; }
        }

        /// <summary>
        /// The subfolder in the DirectoryPath directory that holds the images.
        /// </summary>
        public string ImagesSubFolder
        {
            get { return _imagesSubFolder; }
            set { _imagesSubFolder = value; }
        }

        public string SelectedFileName
        {
            get { return _selectedFileName; }
            set { _selectedFileName = value; }
        }
        #endregion

        #region events

        public delegate void ImageFileBrowser_OnImagePicked(WebControl sender, string fileName);

        public delegate void ImageFileBrowser_OnUploadSuccess(WebControl sender, string imagePhysicalPath);

        /// <summary>
        /// Explicit accessors add and remove handlers on the private delegate field declared below.
        /// </summary>
        public event ImageFileBrowser_OnImagePicked ImageFilePicked
        {
            add { onImageFilePicked += value; }
            remove { onImageFilePicked -= value; }
        }

        private ImageFileBrowser_OnImagePicked onImageFilePicked;
        
        /// <summary>
        /// Same pattern as ImageFilePicked, backed by onImageUploadSuccess.
        /// </summary>
        public event ImageFileBrowser_OnUploadSuccess ImageUploadSuccess
        {
            add { onImageUploadSuccess += value; }
            remove { onImageUploadSuccess -= value; }
        }

        private ImageFileBrowser_OnUploadSuccess onImageUploadSuccess;

        #endregion
        
    }

    /// <summary>
    /// A custom template class to use in the ImageFileBrowser control.
    /// </summary>
    public class DirectoryImagesTemplate : ITemplate
    {
        /// <summary>
        /// Must be the same list, in the same order, as the repeater's DataSource, since rows are
        /// read by position.
        /// </summary>
        private List<string> _imageFiles = null;
        private string _selectedImageFileName = String.Empty;
        private string _parentClientID = String.Empty;

        /// <summary>
        /// Index of the next file to render; it only grows, so one instance serves a single binding
        /// pass.
        /// </summary>
        private int _ctr = 0;
        
        public DirectoryImagesTemplate(List<string> imageFiles, string selectedImageFileName, string parentClientID)
        {
            this._imageFiles = imageFiles;
            this._ctr = 0;
            this._selectedImageFileName = selectedImageFileName;
            this._parentClientID = parentClientID;
        }

        /// <summary>
        /// Override the InstantiateIn method to layout controls rather than source the layout from a static file using the standard Template technologies.
        /// </summary>
        public void InstantiateIn(Control container)
        {
            // The repeater calls InstantiateIn once per data item in order, so the call count
            // picks the file; a call past the end of the list throws.
            string fileName = this._imageFiles[this._ctr];
            string onlyName = Path.GetFileName(fileName);

            TableRow row = new TableRow();
            TableCell cell = new TableCell();

            Image img = new Image();
            img.ImageUrl = GetIconUrlForImageFile(fileName);
            cell.Controls.Add(img);

            // Exact, case-sensitive comparison of bare names: a selection of logo.png matches
            // C:\site\images\logo.png but not Logo.PNG, and a null selection matches no row.
            if (String.Compare(this._selectedImageFileName, onlyName) == 0)
            {
                row.CssClass = "selectedItem";
            }

            // Clicking the row passes the row element and the bare file name to the parent
            // browser's client component.
            row.Attributes["onclick"] = String.Format("$find('{0}')._imageFileClicked(this, '{1}');", _parentClientID, onlyName);

            row.Style[HtmlTextWriterStyle.Cursor] = "pointer";
            
            //add the text after the image, so that the image does not shift all over the place if the selected file has additional text 
            //appended which would of course shift the image. Appending the image after prevents the image from shifting from its default position.
            Label label = new Label();
            label.Font.Name = "Verdana";
            label.Text = onlyName;
            cell.Controls.Add(label);

            // The tooltip repeats the name so long names that are cut off can still be read.
            cell.ToolTip = onlyName;
            row.Cells.Add(cell);

            container.Controls.Add(row);

            // Moves to the next file for the following call.
            this._ctr++;
        }
        
        /// <summary>
        /// Get the relative path of an icon for this file based on its file extension from the images\imagetypes\ icon library.
        /// </summary>
        private static string GetIconUrlForImageFile(string imageFileFullName)
        {
            // Uses the extension without its dot, so photo.jpeg gives jpeg and the path
            // imagetypes/jpeg.gif. If that icon is not on disk, gif.gif is used. MapPath goes
            // through HttpContext.Current, so this runs only during a request.
            string extension = Path.GetExtension(imageFileFullName).TrimStart('.');
            string icoFileName = String.Format(@"~/Modules/Applications/images/imagetypes/{0}.gif", extension);

            if (File.Exists(HttpContext.Current.Server.MapPath(icoFileName)))
            {
                return icoFileName;
            }
            else
            {
                return @"~/Modules/Applications/images/imagetypes/gif.gif";
            }
        }
    }
