// Stand-in for the ESRI ADF web core library (not served by any registry): members called by the project only.
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Web;
using System.Web.SessionState;
using ESRI.ArcGIS.ADF.Web.Geometry;

namespace ESRI.ArcGIS.ADF.Web
{
    /// <summary>
    /// Image formats a map service can draw. The names other than Png are those of the web
    /// controls' image formats (callers parse one from the other); PNG24, the usual default,
    /// is 8 (callers use CType(8, ImageFormat)).
    /// </summary>
    public enum ImageFormat
    {
        Png = 0,
        PNG8 = 1,
        GIF = 2,
        JPG = 3,
        MAP = 4,
        PNG24 = 8
    }

    /// <summary>
    /// Size and format of a map image.
    /// </summary>
    [Serializable]
    public class ImageDescriptor
    {
        private ImageFormat _imageFormat;
        private int _width;
        private int _height;
        private int _dpi = 96;
        private bool _transparentBackground;
        private Color _transparentColor = Color.White;

        public ImageDescriptor(ImageFormat imageFormat, int width, int height)
        {
            _imageFormat = imageFormat;
            _width = width;
            _height = height;
        }

        public ImageFormat ImageFormat
        {
            get { return _imageFormat; }
            set { _imageFormat = value; }
        }

        public int Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public int Height
        {
            get { return _height; }
            set { _height = value; }
        }

        public int Dpi
        {
            get { return _dpi; }
            set { _dpi = value; }
        }

        public bool TransparentBackground
        {
            get { return _transparentBackground; }
            set { _transparentBackground = value; }
        }

        public Color TransparentColor
        {
            get { return _transparentColor; }
            set { _transparentColor = value; }
        }
    }

    /// <summary>
    /// How a map resource is drawn.
    /// </summary>
    [Serializable]
    public class DisplaySettings
    {
        private bool _visible = true;
        private float _transparency;
        private bool? _enableDynamicTiling;
        private ImageDescriptor _imageDescriptor = new ImageDescriptor(ImageFormat.Png, 400, 400);

        public bool Visible
        {
            get { return _visible; }
            set { _visible = value; }
        }

        /// <summary>Transparency in percent (0 opaque .. 100 invisible).</summary>
        public float Transparency
        {
            get { return _transparency; }
            set { _transparency = value; }
        }

        public bool? EnableDynamicTiling
        {
            get { return _enableDynamicTiling; }
            set { _enableDynamicTiling = value; }
        }

        public ImageDescriptor ImageDescriptor
        {
            get { return _imageDescriptor; }
            set { _imageDescriptor = value; }
        }

        /// <summary>
        /// Reads what ToString writes (how a page's markup keeps the settings).
        /// </summary>
        public static DisplaySettings Parse(string text)
        {
            System.Collections.Specialized.NameValueCollection values = HttpUtility.ParseQueryString(text ?? string.Empty);
            DisplaySettings settings = new DisplaySettings();
            System.Globalization.CultureInfo invariant = System.Globalization.CultureInfo.InvariantCulture;
            if (values["Visible"] != null)
                settings.Visible = bool.Parse(values["Visible"]);
            if (values["Transparency"] != null)
                settings.Transparency = float.Parse(values["Transparency"], invariant);
            if (!string.IsNullOrEmpty(values["EnableDynamicTiling"]))
                settings.EnableDynamicTiling = bool.Parse(values["EnableDynamicTiling"]);
            if (values["ImageFormat"] != null)
            {
                settings.ImageDescriptor = new ImageDescriptor((ImageFormat)Enum.Parse(typeof(ImageFormat), values["ImageFormat"]),
                    int.Parse(values["Width"], invariant), int.Parse(values["Height"], invariant));
                settings.ImageDescriptor.TransparentBackground = bool.Parse(values["TransparentBackground"]);
                settings.ImageDescriptor.TransparentColor = ColorTranslator.FromHtml(values["TransparentColor"]);
            }
            return settings;
        }

        /// <summary>
        /// "Visible=..&amp;Transparency=..&amp;EnableDynamicTiling=..&amp;ImageFormat=..&amp;Width=..&amp;Height=..&amp;TransparentBackground=..&amp;TransparentColor=.."
        /// (values URL-encoded).
        /// </summary>
        public override string ToString()
        {
            string text = string.Format(System.Globalization.CultureInfo.InvariantCulture, "Visible={0}&Transparency={1}&EnableDynamicTiling={2}",
                _visible, _transparency, _enableDynamicTiling);
            if (_imageDescriptor != null)
                text += string.Format(System.Globalization.CultureInfo.InvariantCulture, "&ImageFormat={0}&Width={1}&Height={2}&TransparentBackground={3}&TransparentColor={4}",
                    _imageDescriptor.ImageFormat, _imageDescriptor.Width, _imageDescriptor.Height, _imageDescriptor.TransparentBackground,
                    HttpUtility.UrlEncode(ColorTranslator.ToHtml(_imageDescriptor.TransparentColor)));
            return text;
        }
    }

    /// <summary>
    /// Binary content with its MIME type, served to the browser through MimeDataHandler
    /// (map "MimeData.ashx" to ESRI.ArcGIS.ADF.Web.MimeDataHandler in web.config).
    /// </summary>
    [Serializable]
    public class MimeData
    {
        private const string SessionKeyPrefix = "ESRI.ArcGIS.ADF.Web.MimeData.";
        private byte[] _bytes;
        private string _contentType;

        /// <summary>The content of a file; the MIME type follows its extension.</summary>
        public MimeData(string filePath)
        {
            _bytes = File.ReadAllBytes(filePath);
            _contentType = ContentTypeOfExtension(Path.GetExtension(filePath));
        }

        public MimeData(byte[] bytes, System.Drawing.Imaging.ImageFormat format)
        {
            _bytes = bytes;
            _contentType = ContentTypeOfExtension("." + format.ToString());
        }

        public byte[] Bytes
        {
            get { return _bytes; }
        }

        public string ContentType
        {
            get { return _contentType; }
        }

        /// <summary>Keeps the data in the session under key, for GetMimeUrl.</summary>
        public void StoreMimeInSession(string key)
        {
            HttpContext.Current.Session[SessionKeyPrefix + key] = this;
        }

        /// <summary>
        /// The url that serves the data stored under key. sequence makes the url unique (no
        /// stale browser cache); removeAfterRead drops the data once served; applicationRelative
        /// roots the url at the application, else it is relative to the page.
        /// </summary>
        public static string GetMimeUrl(string key, int sequence, bool removeAfterRead, bool applicationRelative)
        {
            string handler = applicationRelative ? VirtualPathUtility.ToAbsolute("~/" + MimeDataHandler.HandlerName) : MimeDataHandler.HandlerName;
            return string.Format("{0}?key={1}&seq={2}{3}", handler, HttpUtility.UrlEncode(key), sequence, removeAfterRead ? "&remove=true" : string.Empty);
        }

        internal static MimeData FromSession(HttpSessionState session, string key, bool remove)
        {
            MimeData data = session[SessionKeyPrefix + key] as MimeData;
            if (remove)
                session.Remove(SessionKeyPrefix + key);
            return data;
        }

        private static string ContentTypeOfExtension(string extension)
        {
            switch (extension.ToLowerInvariant())
            {
                case ".png": return "image/png";
                case ".gif": return "image/gif";
                case ".jpg":
                case ".jpeg": return "image/jpeg";
                case ".bmp": return "image/bmp";
                case ".tif":
                case ".tiff": return "image/tiff";
                default: return "application/octet-stream";
            }
        }
    }

    /// <summary>
    /// Serves MimeData stored in the session (urls from MimeData.GetMimeUrl).
    /// </summary>
    public class MimeDataHandler : IHttpHandler, IRequiresSessionState
    {
        internal const string HandlerName = "MimeData.ashx";

        public bool IsReusable
        {
            get { return true; }
        }

        public void ProcessRequest(HttpContext context)
        {
            MimeData data = MimeData.FromSession(context.Session, context.Request.QueryString["key"], context.Request.QueryString["remove"] == "true");
            if (data == null)
            {
                context.Response.StatusCode = 404;
                return;
            }
            context.Response.ContentType = data.ContentType;
            context.Response.BinaryWrite(data.Bytes);
        }
    }

    /// <summary>
    /// A drawn map: its image either as MimeData or at a url.
    /// </summary>
    public class MapImage
    {
        private MimeData _mimeData;
        private string _url;
        private Envelope _imageExtent;
        private double _imageScale;

        public MapImage(MimeData mimeData)
        {
            _mimeData = mimeData;
        }

        public MapImage(string url)
        {
            _url = url;
        }

        public MimeData MimeData
        {
            get { return _mimeData; }
        }

        public string Url
        {
            get { return _url; }
        }

        public Envelope ImageExtent
        {
            get { return _imageExtent; }
            set { _imageExtent = value; }
        }

        public double ImageScale
        {
            get { return _imageScale; }
            set { _imageScale = value; }
        }

        /// <summary>The image, read from the MimeData or downloaded from the url.</summary>
        public Image GetImage()
        {
            byte[] bytes = _mimeData != null ? _mimeData.Bytes : new WebClient().DownloadData(_url);
            // the stream must stay open for the life of the image
            return Image.FromStream(new MemoryStream(bytes));
        }
    }

    /// <summary>
    /// Conversions between web and .NET types.
    /// </summary>
    public static class Converter
    {
        public static System.Drawing.Imaging.ImageFormat ToMicrosoftImageFormat(ImageFormat format)
        {
            switch (format)
            {
                case ImageFormat.GIF: return System.Drawing.Imaging.ImageFormat.Gif;
                case ImageFormat.JPG: return System.Drawing.Imaging.ImageFormat.Jpeg;
                default: return System.Drawing.Imaging.ImageFormat.Png;
            }
        }
    }
}
