// Stand-in for the ESRI ADF web controls library (not served by any registry): namespaces the project
// imports without using a type from them. A namespace exists in an assembly only through a type, so
// each holds one internal marker.

namespace ESRI.ArcGIS.ADF.Web.UI.WebControls.Migration { internal static class NamespaceMarker { } }
namespace ESRI.ArcGIS.ADF.Web.UI.WebControls.Utilities { internal static class NamespaceMarker { } }
