/*
 * Holds the settings for one manager menu entry as plain get/set properties over fields, with no
 * validation or other logic. Sub-items are further IManagerMenuItem instances, so entries can nest
 * into a tree.
 */
using System.Collections.Generic;
using System.Web.UI;

public class ManagerMenuItem : IManagerMenuItem 
{


    #region Private Member Variables
    private string _ID;
    private string _ResourceID;
    private string _PageTitle;
    public string _PageToLoad;
    private bool _Display;
    private IHelpTopic _HelpTopic;

    private bool _SOMDependent = false;
    /// <summary>
    /// Starts as an empty list rather than null, so sub-items can be added without creating it
    /// first; the setter can still replace it with null.
    /// </summary>
    private List<IManagerMenuItem> _SubMenuItems = new List<IManagerMenuItem>();
    /// <summary>
    /// Unless set otherwise, an item is marked for the enterprise server level and advanced
    /// edition.
    /// </summary>
    private ServerLevel _serverLevel = ServerLevel.enterprise;
    private ServerEdition _serverEdition = ServerEdition.advanced;
    #endregion

  
    /// <summary>
    /// Sets nothing, so ID, titles and page stay null and Display stays false until assigned.
    /// </summary>
    public ManagerMenuItem()
    {
    }

    #region Public Accessors
    public string ID
    {
        get { return _ID; }
        set { _ID = value; }
    }

    public string ResourceID
    {
        get { return _ResourceID; }
        set { _ResourceID = value; }
    }

    public string PageTitle
    {
        get { return _PageTitle; }
        set { _PageTitle = value; }
    }

    public string PageToLoad
    {
        get { return _PageToLoad; }
        set { _PageToLoad = value; }
    }

    public bool Display
    {
        get { return _Display; }
        set { _Display = value; }
    }

    public bool SOMDependent
    {
        get { return _SOMDependent; }
        set { _SOMDependent = value; }
    }

    public IHelpTopic HelpTopic
    {
        get { return _HelpTopic; }
        set { _HelpTopic = value; }
    }


    /// <summary>
    /// Returns the list itself, so adding to it changes this item's children directly.
    /// </summary>
    public List<IManagerMenuItem> SubMenuItems
    {
        get { return _SubMenuItems; }
        set { _SubMenuItems = value; }
    }

    public ServerLevel ServerLevel
    {
        get { return _serverLevel; }
        set { _serverLevel = value; }
    }

    public ServerEdition ServerEdition
    {
        get { return _serverEdition; }
        set { _serverEdition = value; }
    }
    #endregion
}
