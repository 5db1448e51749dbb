using System;
using System.Collections.Generic;

/// <summary>
/// Records which properties of which web control instances have been set (read from the page or changed by the
/// user), so that only those properties are written back to the page.
/// </summary>
[Serializable]
public class ControlPropertiesCollection
{
    private HashSet<string> _setProperties = new HashSet<string>();

    /// <summary>
    /// Records that a property of a control instance has been set.
    /// </summary>
    /// <param name="controlType">The type of the control.</param>
    /// <param name="controlInstance">The zero based number of the control among the controls of its type on the page.</param>
    /// <param name="propertyName">The name of the property.</param>
    public void AddADFWebControlProperty(Type controlType, int controlInstance, string propertyName)
    {
        _setProperties.Add(GetKey(controlType, controlInstance, propertyName));
    }

    /// <summary>
    /// Gets whether a property of a control instance has been set.
    /// </summary>
    public bool HasADFWebControlPropertyBeenSet(Type controlType, int controlInstance, string propertyName)
    {
        return _setProperties.Contains(GetKey(controlType, controlInstance, propertyName));
    }

    private static string GetKey(Type controlType, int controlInstance, string propertyName)
    {
        return string.Format("{0}|{1}|{2}", controlType.FullName, controlInstance, propertyName);
    }
}
