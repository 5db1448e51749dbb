using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.Serialization;

[Serializable]
public class ActionCollection : IXmlSerializable, ISerializable
{
    private Dictionary<ActionCategory, ActionList> _actions;

    #region Constructors

    public ActionCollection() 
    {
        _actions = new Dictionary<ActionCategory, ActionList>();
    }
    
    public ActionCollection(SerializationInfo info, StreamingContext context)
    {
        _actions = new Dictionary<ActionCategory, ActionList>();
        int actionCategoryCount = info.GetInt32("ActionCategoryCount");
        for (int i = 0; i < actionCategoryCount; i++)
        {
            ActionCategory actionCategory = (ActionCategory)info.GetValue(string.Format("ActionCategory{0}", i), typeof(ActionCategory));
            ActionList actionList = (ActionList)info.GetValue(string.Format("ActionList{0}", i), typeof(ActionList));
            if (actionList != null)
            {
                if (!_actions.ContainsKey(actionCategory))
                    _actions.Add(actionCategory, actionList);
                else
                    _actions[actionCategory] = actionList;
            }
        }
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// Executes all the actions assigned to the specified category IF THE ACTION EXECUTES SUCCESSFULLY WILL IT BE REMOVED FROM THE ACTIONS COLLECTION
    /// </summary>
    /// <param name="category">The action category to execute.</param>
    /// /// <param name="websitePath">The physical file path to the web application (e.g. c:\inetpub\wwwroot\)</param>
    /// <param name="message">Outputs an error message.</param>
    /// /// <returns>True if the actions executed successfully.  False if an error occurred.</returns>
    public bool ExecuteByCategory(ActionCategory category, string websitePath, out string message)
    {
        return ExecuteByCategory(category, websitePath, true , out message);
    }

    /// <summary>
    /// Executes all the actions assigned to the specified category IF THE ACTION EXECUTES SUCCESSFULLY WILL IT BE REMOVED FROM THE ACTIONS COLLECTION (IF CLEAR ACTIONS ON SUCCESSFUL COMPLETION IS TRUE)
    /// </summary>
    /// <param name="category">The action category to execute.</param>
    /// /// <param name="websitePath">The physical file path to the web application (e.g. c:\inetpub\wwwroot\)</param>
    /// <param name="clearActionsOnSuccessfulCompletion">If the action executes successfully remove it from the collection</param>
    /// <param name="message">Outputs an error message.</param>
    /// /// <returns>True if the actions executed successfully.  False if an error occurred.</returns>
    public bool ExecuteByCategory(ActionCategory category, string websitePath, bool clearActionsOnSuccessfulCompletion, out string message)
    {
        message = string.Empty;
        if (_actions.ContainsKey(category))
        {
            ActionList actionsToDelete = null;
            try
            {
                foreach (ActionBase action in _actions[category])
                {
                    if (!action.Execute(websitePath, out message))
                    {
                        return false;
                    }
                    else if (clearActionsOnSuccessfulCompletion)
                    {
                        if (actionsToDelete == null)
                            actionsToDelete = new ActionList();
                        actionsToDelete.Add(action);
                    }
                }
            }
            catch (Exception ex)
            {
                message = string.IsNullOrEmpty(message) ? ex.Message : ex.Message + " " + message;
                return false;
            }
            finally
            {
                // Remove executed actions....
                if (actionsToDelete != null && actionsToDelete.Count > 0)
                {
                    foreach (ActionBase action in actionsToDelete)
                    {
                        if (_actions[category].Contains(action))
                            _actions[category].Remove(action);
                    }
                }
            }
        }
        return true;
    }

    /// <summary>
    /// Adds the specified action.
    /// </summary>
    /// <param name="action">Any action that derives from the ActionBase abstract class.</param>
    public void Add(ActionBase action)
    {
        Add(action, ActionCategory.DEFAULT);
    }

    /// <summary>
    /// Adds the specified action with the specified category.
    /// </summary>
    /// <param name="action">Any action that derives from the ActionBase abstract class.</param>
    /// <param name="category">The same as the constructor's action parameter.</param>
    public void Add(ActionBase action, ActionCategory category)
    {
        ActionList list;
        if (_actions.TryGetValue(category, out list))
        {
            // Make sure action does not already exist in the list, if so replace it with the new one
            if (list.Contains(action))
            {
                int index = list.FindIndex(new Predicate<ActionBase>(action.Equals));
                if (index > -1)
                {
                    list[index] = action;
                }
            }
            else
            {
                list.Add(action);
            }
        }
        else
        {
            list = new ActionList();
            list.Add(action);
            _actions[category] = list;
        }
    }


    #endregion

    #region IXmlSerializable Members

    public XmlSchema GetSchema()
    {
        return null;
    }

    public void ReadXml(XmlReader reader) 
    {
        XmlSerializer enumSerializer = new XmlSerializer(typeof(ActionCategory));
        bool empty = reader.IsEmptyElement;
        reader.Read();
        if (empty)
            return;
        _actions = new Dictionary<ActionCategory, ActionList>();
        while (reader.NodeType != XmlNodeType.EndElement)
        {
            reader.ReadStartElement("Category");
            ActionCategory category = (ActionCategory)enumSerializer.Deserialize(reader);
            ActionList actionList = new ActionList();
            actionList.ReadXml(reader);
            if (actionList != null)
                _actions[category] = actionList;
            reader.ReadEndElement();
        }
        reader.Read();
    }

    public void WriteXml(XmlWriter writer)
    {
        if (_actions == null)
            return;

        XmlSerializer enumSerializer = new XmlSerializer(typeof(ActionCategory));
        foreach (ActionCategory category in _actions.Keys)
        {
            writer.WriteStartElement("Category");
            enumSerializer.Serialize(writer, category);
            _actions[category].WriteXml(writer);
            writer.WriteEndElement();
        }
    }

    #endregion

    #region ISerializable Members

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        if (this._actions != null)
        {
            int i = 0;
            foreach (ActionCategory category in _actions.Keys)
            {
                if (_actions[category] != null && _actions[category].Count > 0)
                {
                    info.AddValue(string.Format("ActionCategory{0}", i), category);
                    info.AddValue(string.Format("ActionList{0}", i), _actions[category]);
                    i++;
                }
            }
            info.AddValue("ActionCategoryCount", i);
        }
    }
    #endregion
}
