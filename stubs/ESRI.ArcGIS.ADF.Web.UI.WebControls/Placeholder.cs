namespace ESRI.ArcGIS.ADF.Web.UI.WebControls { }
