// The identify tool's control.
public class MapIdentifyControl : System.Web.UI.Control
{
}
