// The measure tool.
public partial class Measure : System.Web.UI.UserControl
{
}
