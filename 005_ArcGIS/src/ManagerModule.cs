/*
 * Holds the settings of one manager module as plain get/set properties with no logic or
 * validation. These are its identifiers, resource names, paths, the SOMDependent flag, server
 * level and edition, and the lists of menu items, help topics and home page links it contributes.
 */
using System.Collections.Generic;

public class ManagerModule:IManagerModule
{
    public ManagerModule()
    {
    }
    private string _ID;
    private string _ResourceFileName;
    private string _HeaderResourceID;
    private string _PathFromRoot;
    private string _InitialPagePath;
    private bool _SOMDependent;
    /// <summary>
    /// The three lists start empty, so callers can add entries to a new instance without creating
    /// the lists first. The setters can replace them with any list, null included.
    /// </summary>
    private List<IManagerMenuItem> _MenuItems = new List<IManagerMenuItem>();
    private List<IHelpTopic> _HelpTopics = new List<IHelpTopic>();
    private List<IHomePageLink> _HomePageLinks = new List<IHomePageLink>();
    /// <summary>
    /// A new module defaults to ServerLevel.enterprise and ServerEdition.advanced until these are
    /// set.
    /// </summary>
    private ServerLevel _serverLevel = ServerLevel.enterprise;
    private ServerEdition _serverEdition = ServerEdition.advanced;

    public string ID
    {
        get
        {
            return _ID;
        }
        set
        {
            _ID = value;
        }
    }

    public string ResourceFileName
    {
        get
        {
            return _ResourceFileName;
        }
        set
        {
            _ResourceFileName = value;
        }
    }

    public string HeaderResourceID
    {
        get
        {
            return _HeaderResourceID;
        }
        set
        {
            _HeaderResourceID = value;
        }
    }

    /// <summary>
    /// Returns the stored list itself, so changes made through the getter alter this module's own
    /// menu items.
    /// </summary>
    public List<IManagerMenuItem> MenuItems
    {
        get
        {
            return _MenuItems;
        }
        set
        {
            _MenuItems = value;
        }
    }

    public List<IHelpTopic> HelpTopics
    {
        get
        {
            return _HelpTopics;
        }
        set
        {
            _HelpTopics = value;
        }
    }

    public List<IHomePageLink> HomePageLinks
    {
        get
        {
            return _HomePageLinks;
        }
        set
        {
            _HomePageLinks = value;
        }
    }

    public string PathFromRoot
    {
        get
        {
            return _PathFromRoot;
        }
        set
        {
            _PathFromRoot = value;
        }
    }

    public string InitialPagePath
    {
        get
        {
            return _InitialPagePath;
        }
        set
        {
            _InitialPagePath = value;
        }
    }

    public bool SOMDependent
    {
        get
        {
            return _SOMDependent;
        }
        set
        {
            _SOMDependent = value;
        }
    }

    public ServerLevel ServerLevel
    {
        get
        {
            return _serverLevel;
        }
        set
        {
            _serverLevel = value;
        }
    }

    public ServerEdition ServerEdition
    {
        get
        {
            return _serverEdition;
        }
        set
        {
            _serverEdition = value;
        }
    }
}
