/*
 * Builds the clickable header for one manager module's accordion pane. The header is a div whose
 * click calls ManagerApplication.AccordionPane_OnClick with the module's ID. Inside the div is a
 * one-cell, full-width table that shows the module's localized header text.
 */
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web;

public class AccordionPaneHeaderTemplate : ITemplate
{
    private IManagerModule module;

    public AccordionPaneHeaderTemplate(IManagerModule _module)
	{
        module = _module;
    }

    public void InstantiateIn(Control objContainer)
    {
        Table table = new Table();
        table.Attributes["id"] = module.ID + "_Header_Layout";
        table.Attributes["style"] = "width:100%";

        TableRow tr = new TableRow();

        TableCell tc = new TableCell();
        string onClickAction = "javascript:ManagerApplication.AccordionPane_OnClick('" + module.ID + "');return false;";
        // The text comes from the module's global resource file. If that lookup gives no string,
        // the resource ID itself is displayed.
        string text = HttpContext.GetGlobalResourceObject(module.ResourceFileName, module.HeaderResourceID) as string;
        text = text ?? module.HeaderResourceID;
        tc.Controls.Add(new LiteralControl(text));
        tr.Cells.Add(tc);
        tc.Attributes["name"] = string.Format("AccordionHeaderText_{0}", module.ID);

        table.Rows.Add(tr);

        // The div is written as raw literal markup, so its opening tag, the table and the closing
        // tag must be added in exactly this order.
        string divStart = string.Format("<div class=\"accordionHeader\" onclick=\"{0}\" id=\"AccordionHeader_{1}\">", onClickAction, module.ID);
        objContainer.Controls.Add(new LiteralControl(divStart));
        objContainer.Controls.Add(table);
        objContainer.Controls.Add(new LiteralControl("</div>"));
    }
}
