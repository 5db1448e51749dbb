// Stand-in of the GIS server's services (no package registry serves the real server): a plain HTTP
// server on 127.0.0.1 at GIS_SERVER_HTTP_PORT (default 8096) that offers the map, geocode and
// geoprocessing services of a catalogue file (GIS_SERVER_CATALOG, default Catalog.xml beside the
// program; read on each request). Every path is read from its "services" segment on, so a data
// source may be any url ending in /services (e.g. http://127.0.0.1:8096/services):
//   .../services                          <Services><Service Name="Folder/Name" Type="MapServer" /> ...</Services>
//   .../services/<name>/<type>            the service: <MapServer Name=.. Wkid=.. Extent=..> with its
//                                         <Layer Name=.. Fields=..> elements (nested for group layers),
//                                         <GeocodeServer Name=.. Fields=..>, <GPServer Name=.. Tasks=..>
//   .../services/<name>/MapServer/export?bbox=xmin,ymin,xmax,ymax&size=width,height&format=png|jpg|gif&transparent=true|false
//                                         a plain drawing of the map: its colour, one frame per layer
//                                         (each smaller than the last) and a grid, over the asked extent
// Anything else answers 404.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;

/// <summary>
/// Serve answers one request at a time: an exception from Answer is logged and turned into status
/// 500, an exception after that aborts the response, and the loop goes on. Answer reloads the
/// catalogue and reads the path after the first "services" segment. An empty rest lists every
/// service; otherwise the last segment is the type and the rest is the name, which Find matches
/// against FullName, the service's Name behind the Names of its enclosing Folder elements
/// (Name="Streets" inside Folder "City" gives City/Streets). A service is answered as a copy of its
/// element renamed to its type, and export sends a MapService to Draw.
/// </summary>
public static class Services
{
    private static readonly Dictionary<string, string> TypeOfElement = new Dictionary<string, string>
    {
        { "MapService", "MapServer" }, { "GeocodeService", "GeocodeServer" }, { "GeoprocessingService", "GPServer" }
    };

    public static void Serve(string port, string catalogPath, Action<string> log)
    {
        HttpListener listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        listener.Start();
        log("services on http://127.0.0.1:" + port + "/ from " + catalogPath);
        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            try
            {
                try
                {
                    Answer(context, catalogPath);
                }
                catch (Exception ex)
                {
                    log(context.Request.Url + ": " + ex.Message);
                    context.Response.StatusCode = 500;
                }
                context.Response.Close();
            }
            catch (Exception ex)
            {
                // the client went away while the answer was written: the server goes on with the next request
                log(context.Request.Url + ": " + ex.Message);
                context.Response.Abort();
            }
        }
    }

    private static void Answer(HttpListenerContext context, string catalogPath)
    {
        string[] segments = context.Request.Url.AbsolutePath.Trim('/').Split('/');
        int start = Array.IndexOf(segments, "services");
        if (start < 0)
        {
            context.Response.StatusCode = 404;
            return;
        }
        List<string> path = new List<string>(segments).GetRange(start + 1, segments.Length - start - 1);
        XmlDocument catalog = new XmlDocument();
        catalog.Load(catalogPath);

        if (path.Count == 0)
        {
            XmlDocument list = new XmlDocument();
            list.AppendChild(list.CreateElement("Services"));
            foreach (XmlElement service in catalog.SelectNodes("//MapService|//GeocodeService|//GeoprocessingService"))
            {
                XmlElement entry = list.CreateElement("Service");
                entry.SetAttribute("Name", FullName(service));
                entry.SetAttribute("Type", TypeOfElement[service.Name]);
                list.DocumentElement.AppendChild(entry);
            }
            WriteXml(context.Response, list);
            return;
        }

        bool export = path[path.Count - 1] == "export";
        if (export)
            path.RemoveAt(path.Count - 1);
        XmlElement found = path.Count < 2 ? null : Find(catalog, string.Join("/", path.GetRange(0, path.Count - 1).ToArray()), path[path.Count - 1]);
        if (found == null || (export && found.Name != "MapService"))
        {
            context.Response.StatusCode = 404;
            return;
        }
        if (export)
        {
            Draw(context, found);
            return;
        }
        XmlDocument details = new XmlDocument();
        XmlElement copy = (XmlElement)details.ImportNode(found, true);
        XmlElement renamed = details.CreateElement(TypeOfElement[found.Name]);
        foreach (XmlAttribute attribute in copy.Attributes)
            renamed.SetAttribute(attribute.Name, attribute.Value);
        renamed.SetAttribute("Name", FullName(found));
        while (copy.FirstChild != null)
            renamed.AppendChild(copy.FirstChild);
        details.AppendChild(renamed);
        WriteXml(context.Response, details);
    }

    private static string FullName(XmlElement service)
    {
        string name = service.GetAttribute("Name");
        for (XmlElement folder = service.ParentNode as XmlElement; folder != null && folder.Name == "Folder"; folder = folder.ParentNode as XmlElement)
            name = folder.GetAttribute("Name") + "/" + name;
        return name;
    }

    private static XmlElement Find(XmlDocument catalog, string name, string type)
    {
        foreach (XmlElement service in catalog.SelectNodes("//MapService|//GeocodeService|//GeoprocessingService"))
            if (FullName(service) == name && TypeOfElement[service.Name] == type)
                return service;
        return null;
    }

    private static void WriteXml(HttpListenerResponse response, XmlDocument document)
    {
        byte[] bytes = Encoding.UTF8.GetBytes(document.OuterXml);
        response.ContentType = "text/xml; charset=utf-8";
        response.OutputStream.Write(bytes, 0, bytes.Length);
    }

    private static double[] Numbers(string text)
    {
        string[] parts = text.Split(',');
        double[] numbers = new double[parts.Length];
        for (int i = 0; i < parts.Length; i++)
            numbers[i] = double.Parse(parts[i], CultureInfo.InvariantCulture);
        return numbers;
    }

    private static Color Darker(Color color, double factor)
    {
        return Color.FromArgb((int)(color.R * factor), (int)(color.G * factor), (int)(color.B * factor));
    }

    private static void Draw(HttpListenerContext context, XmlElement service)
    {
        string query = context.Request.QueryString["bbox"];
        double[] box = Numbers(string.IsNullOrEmpty(query) ? service.GetAttribute("Extent") : query);
        double[] size = Numbers(context.Request.QueryString["size"] ?? "400,400");
        int width = (int)size[0], height = (int)size[1];
        double[] full = Numbers(service.GetAttribute("Extent"));
        bool transparent = context.Request.QueryString["transparent"] == "true";
        Color color = ColorTranslator.FromHtml(service.GetAttribute("Color") == string.Empty ? "#cccccc" : service.GetAttribute("Color"));
        Func<double, float> toX = x => (float)((x - box[0]) / (box[2] - box[0]) * width);
        Func<double, float> toY = y => (float)((box[3] - y) / (box[3] - box[1]) * height);

        using (Bitmap bitmap = new Bitmap(width, height))
        using (Graphics graphics = Graphics.FromImage(bitmap))
        {
            graphics.Clear(transparent ? Color.Transparent : Color.White);
            XmlNodeList layers = service.SelectNodes(".//Layer[not(Layer)]");
            double w = full[2] - full[0], h = full[3] - full[1];
            for (int i = -1; i < layers.Count; i++)
            {
                // the map's own extent filled, then one frame per layer, each inset further
                double inset = (i + 1) / (2.0 * (layers.Count + 1));
                RectangleF frame = RectangleF.FromLTRB(toX(full[0] + w * inset), toY(full[3] - h * inset), toX(full[2] - w * inset), toY(full[1] + h * inset));
                if (i < 0)
                    using (Brush fill = new SolidBrush(color))
                        graphics.FillRectangle(fill, frame);
                else
                    using (Pen pen = new Pen(Darker(color, 1 - 0.8 * (i + 1) / layers.Count), 2))
                        graphics.DrawRectangle(pen, frame.X, frame.Y, frame.Width, frame.Height);
            }
            using (Pen grid = new Pen(Color.FromArgb(80, Color.Gray)))
                for (int i = 1; i < 10; i++)
                {
                    graphics.DrawLine(grid, toX(full[0] + w * i / 10), toY(full[1]), toX(full[0] + w * i / 10), toY(full[3]));
                    graphics.DrawLine(grid, toX(full[0]), toY(full[1] + h * i / 10), toX(full[2]), toY(full[1] + h * i / 10));
                }
            string format = context.Request.QueryString["format"] ?? "png";
            ImageFormat imageFormat = format == "jpg" ? ImageFormat.Jpeg : format == "gif" ? ImageFormat.Gif : ImageFormat.Png;
            context.Response.ContentType = format == "jpg" ? "image/jpeg" : "image/" + (format == "gif" ? "gif" : "png");
            using (MemoryStream image = new MemoryStream())
            {
                bitmap.Save(image, imageFormat);
                image.WriteTo(context.Response.OutputStream);
            }
        }
    }
}
