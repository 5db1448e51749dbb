/// <summary>
/// Three editions, basic, standard and advanced, in that numeric order.
/// </summary>
public enum ServerEdition
{
	basic,
	standard,
	advanced,
}
