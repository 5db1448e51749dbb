/*
 * Builds the body of one accordion pane for the module given to the constructor. InstantiateIn
 * writes an opening div, then a table with one clickable row per menu item of that module, then
 * the closing div. The div and the table both get the id text MenuTable_ followed by the module
 * ID. Each cell's click calls a client script function with the module and item IDs.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Manager;

public class AccordionPaneContentTemplate : ITemplate
{
    private IManagerModule module;

	public AccordionPaneContentTemplate(IManagerModule _module)
	{
        module = _module;  
	}

    public void InstantiateIn(Control objContainer)
    {
        objContainer.Controls.Add(new LiteralControl("<div class='accordionContent' id='MenuTable_" + module.ID + "'>"));
        Table contentTable = new Table();
        contentTable.ID = "MenuTable_" + module.ID;
        contentTable.CssClass = "left-nav-menutable";

        TableRow row;
        TableCell cell;
        string styleAttrib;
        foreach (IManagerMenuItem menuItem in module.MenuItems)
        {
            row = new TableRow();
            cell = new TableCell();

            row.CssClass = "left-nav";
            // Hover styling happens in the browser, which swaps the row class between left-nav and
            // left-nav-over.
            row.Attributes["onmouseover"] = "this.className = 'left-nav-over';";
            row.Attributes["onmouseout"] = "this.className = 'left-nav';";

            styleAttrib = "cursor: pointer;";
            // A hidden item is still rendered and keeps its cell id; only the inline display:none
            // hides it.
            if (menuItem.Display == false)
            {
                styleAttrib += "display: none;";
            }
            row.Attributes["style"] = styleAttrib;

            cell.Attributes["id"] = "MenuItem_" + module.ID + "_" + menuItem.ID;
            // The label comes from the module's global resource file. When the lookup gives null
            // or empty text, the resource ID itself is shown: a missing key AddLayer shows as
            // AddLayer.
            cell.Text = HttpContext.GetGlobalResourceObject(module.ResourceFileName, menuItem.ResourceID) as string;
            cell.Text = string.IsNullOrEmpty(cell.Text) ? menuItem.ResourceID : cell.Text;
            cell.Attributes["onclick"] = string.Format("ManagerApplication.LoadPageForMenuItem('{0}','{1}');", module.ID, menuItem.ID);

            row.Cells.Add(cell);
            contentTable.Rows.Add(row);
        }
        objContainer.Controls.Add(contentTable);
        objContainer.Controls.Add(new LiteralControl("</div>"));
    }
}
