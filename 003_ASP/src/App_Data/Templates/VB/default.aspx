<%@ Page Language="VB" AutoEventWireup="true" %>
<%@ Register Assembly="ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.3.0.0, Culture=neutral" Namespace="ESRI.ArcGIS.ADF.Web.UI.WebControls" TagPrefix="esri" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>MapViewer</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="PageTitle" runat="server" Text="MapViewer" />
        <esri:MapResourceManager ID="MapResourceManager1" runat="server" />
        <esri:Map ID="Map1" runat="server" MapResourceManager="MapResourceManager1" Width="800px" Height="600px" />
    </form>
</body>
</html>
