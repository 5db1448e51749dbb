/*
 * Module contract bundling its menu-item trees, help topics and home page links with resource and
 * path details, plus the same SOMDependent, server level and edition fields its menu items carry.
 */
using System.Collections.Generic;
using System.Web;


/// <summary>
/// Summary description for IManagerModule
/// </summary>
public interface IManagerModule
{
    string ID {get;}
    string ResourceFileName {get;}
    string HeaderResourceID {get;}
    List<IManagerMenuItem> MenuItems {get;}
    List<IHelpTopic> HelpTopics { get; }
    List<IHomePageLink> HomePageLinks { get; }
    string PathFromRoot { get; }
    string InitialPagePath { get; }
    bool SOMDependent { get; }
	ServerLevel ServerLevel { get; }
	ServerEdition ServerEdition { get; }
}
