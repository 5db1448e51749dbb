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
        <asp:Menu ID="TitleMenu" runat="server" Orientation="Horizontal" />
        <esri:MapResourceManager ID="MapResourceManager1" runat="server" />
        <esri:GeocodeResourceManager ID="GeocodeResourceManager1" runat="server" />
        <esri:GeoprocessingResourceManager ID="GeoprocessingResourceManager1" runat="server" />
        <esri:Map ID="Map1" runat="server" MapResourceManager="MapResourceManager1" Width="800px" Height="600px" />
        <%--MAP_ELEMENT_COMMENT<esri:Toolbar ID="Toolbar1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:Toc ID="Toc1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:OverviewMap ID="OverviewMap1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:Navigation ID="Navigation1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:ScaleBar ID="ScaleBar1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:ZoomLevel ID="ZoomLevel1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:MapCopyrightText ID="MapCopyrightText1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:Magnifier ID="Magnifier1" runat="server" />--%>
        <%--MAP_ELEMENT_COMMENT<esri:MapTips ID="MapTips1" runat="server" />--%>
        <esri:TaskResults ID="TaskResults1" runat="server" />
        <esri:TaskManager ID="TaskManager1" runat="server" />
    </form>
</body>
</html>
