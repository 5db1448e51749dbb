using System;

/// <summary>
/// An item (data source, folder or service) listed in the contents of the ServicesBrowser.
/// </summary>
public class ServicesBrowserItem
{
    private ServicesBrowserItemType _browserItemType;
    private string _displayName;
    private string _itemValue;
    private bool _isItemSelectable;
    private string _displayType;
    private string _toolTip;
    private string _onClickJavascript;
    private string _onDblClickJavascript;
    private string _displayImageUrl;

    /// <summary>
    /// Creates an item.
    /// </summary>
    /// <param name="browserItemType">The kind of item.</param>
    /// <param name="displayName">The name shown for the item.</param>
    /// <param name="itemValue">The value that locates the item (e.g. 0/3/1 for data source 0, folder 3, item 1).</param>
    /// <param name="isItemSelectable">Whether the item can be picked (services) rather than opened (data sources, folders).</param>
    /// <param name="displayType">The type shown for the item.</param>
    public ServicesBrowserItem(ServicesBrowserItemType browserItemType, string displayName, string itemValue, bool isItemSelectable, string displayType)
    {
        _browserItemType = browserItemType;
        _displayName = displayName;
        _itemValue = itemValue;
        _isItemSelectable = isItemSelectable;
        _displayType = displayType;
    }

    public ServicesBrowserItemType BrowserItemType
    {
        get { return _browserItemType; }
        set { _browserItemType = value; }
    }

    public string DisplayName
    {
        get { return _displayName; }
        set { _displayName = value; }
    }

    public string ItemValue
    {
        get { return _itemValue; }
        set { _itemValue = value; }
    }

    public bool IsItemSelectable
    {
        get { return _isItemSelectable; }
        set { _isItemSelectable = value; }
    }

    public string DisplayType
    {
        get { return _displayType; }
        set { _displayType = value; }
    }

    public string ToolTip
    {
        get { return _toolTip; }
        set { _toolTip = value; }
    }

    public string OnClickJavascript
    {
        get { return _onClickJavascript; }
        set { _onClickJavascript = value; }
    }

    public string OnDblClickJavascript
    {
        get { return _onDblClickJavascript; }
        set { _onDblClickJavascript = value; }
    }

    public string DisplayImageUrl
    {
        get { return _displayImageUrl; }
        set { _displayImageUrl = value; }
    }
}
