/*
 * Immutable holder for a provider's name, description and type string, all set once in the
 * constructor; ToString returns the name so list controls display it.
 */
using System;
using System.Xml.Serialization;

[Serializable()]
public class ProviderListItem
{
    private string m_providerName;
    private string m_description;
    private string m_type;

    public ProviderListItem(string providerName, string description, string type)
    {
        m_providerName = providerName;
        m_description = description;
        m_type = type;
    }

    public string ProviderName
    {
        get { return m_providerName; }
    }

    public string Description
    {
        get { return m_description; }
    }

    public string Type
    {
        get { return m_type; }
    }

    public override string ToString()
    {
        return ProviderName;
    }


}
