// The identify tool.
public class MapIdentify
{
}
