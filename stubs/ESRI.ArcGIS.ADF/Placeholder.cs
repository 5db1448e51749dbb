namespace ESRI.ArcGIS.ADF { }
