// Stand-in for the ESRI ADF libraries (not served by any registry): namespaces the project imports
// without using a type from them. A namespace exists in an assembly only through a type, so each
// holds one internal marker.

namespace ESRI.ArcGIS.ADF.ComponentModel { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Connection { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Connection.AGS { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Connection.Local { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.SiteBuilder.Resources { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Common { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Configuration { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Resources { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Services { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Display { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.Display.Drawing { internal static class NamespaceMarker { } }
