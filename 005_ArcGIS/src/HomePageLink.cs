/*
 * Holds the settings of one home-page link as plain properties with no validation, and orders
 * links by Priority. Priority is kept as text and converted with Convert.ToInt32 only when two
 * links are compared. Sorting therefore throws if any priority is not numeric, while a null
 * priority counts as 0.
 */
using System;
using System.Web;

public class HomePageLink : IHomePageLink , IComparable 
{
    private string _ModuleId;
    private string _DisplayText;
    private string _IconPath;
    private string _OnClickMenuItem_id;
    private string _Priority;
    private string _DisplayText_resourceid;
    private bool _SOMDependent;

    public HomePageLink()
    {
    }

    #region IHomePageLink Members

    public string ModuleId
    {
        get
        {
            return _ModuleId;
        }
        set
        {
            _ModuleId = value;
        }
    }

    public string DisplayText
    {
        get
        {
            return _DisplayText;
        }
        set
        {
            _DisplayText = value;
        }
    }

    public string IconPath
    {
        get
        {
            return _IconPath;
        }
        set
        {
            _IconPath = value;
        }
    }

    public string OnClickMenuItem_id
    {
        get
        {
            return _OnClickMenuItem_id;
        }
        set
        {
            _OnClickMenuItem_id = value;
        }
    }

    public string Priority
    {
        get
        {
            return _Priority;
        }
        set
        {
            _Priority = value;
        }
    }

    public string DisplayText_resourceid
    {
        get
        {
            return _DisplayText_resourceid;
        }
        set
        {
            _DisplayText_resourceid = value;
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
    #endregion

    #region IComparable Members

    /// <summary>
    /// Orders links by ascending numeric priority: "10" against "9" compares 10 with 9 and returns
    /// a positive value, whereas comparing the strings would put "10" first. An argument that does
    /// not implement IHomePageLink, including null, throws ArgumentException.
    /// </summary>
    public int CompareTo(object obj)
    {
        IHomePageLink otherObj = obj as IHomePageLink;
        if (otherObj == null) throw new ArgumentException();

        int thisPriority = Convert.ToInt32(this.Priority);
        int otherPriority = Convert.ToInt32(otherObj.Priority);

        return thisPriority.CompareTo(otherPriority);
    }

    #endregion
}
