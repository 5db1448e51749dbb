/*
 * Menu entry contract: SubMenuItems nests items of the same type into a tree, and each entry
 * carries display, SOMDependent, server level and edition values alongside its page and help
 * topic.
 */
using System.Collections.Generic;
/// <summary>
/// Summary description for IManagerMenuItem
/// </summary>
public interface IManagerMenuItem
{
    string ID { get; }
    string ResourceID { get; }
    string PageTitle { get; }
    string PageToLoad { get; }
    bool Display { get; }
    bool SOMDependent { get; }
    IHelpTopic HelpTopic { get; }
    List<IManagerMenuItem> SubMenuItems { get; }
	ServerLevel ServerLevel { get; }
	ServerEdition ServerEdition { get; }
}
