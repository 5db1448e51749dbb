/// <summary>
/// Summary description for IHelpTopic
/// </summary>
public interface IHelpTopic
{
	string TopicID { get; }
	string DisplayText { get; }
    string HelpLinkUrl { get; }
	bool Visible { get; }
}
