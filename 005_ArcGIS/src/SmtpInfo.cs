/*
 * Holds SMTP mail settings and moves them between the configuration file, JSON text, a
 * deserialized dictionary and the browser. LoadFromConfig reads the system.net mailSettings smtp
 * section, and the constructors fill the properties from JSON or a dictionary. ToJSON serializes
 * the public properties, and TestConnection sends a test message using the current values. The
 * defaults are server localhost, port 25, empty address and credentials, and disabled.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Net;
using System.Net.Configuration;
using System.Net.Mail;
using System.Resources;
using System.Web.Script.Serialization;

[Serializable]
public class SmtpInfo : IConfigInitializable
{
    private string _server = "localhost";
    private string _port = "25";
    private string _fromAddress = "";
    private string _username = "";
    private string _password = "";
    private bool _enabled = false;

    public SmtpInfo()
    {

    }

    /// <summary>
    /// Build an SmtpInfo class from a JavaScript representation
    /// </summary>
    /// <param name="json"></param>
    public SmtpInfo(string json)
    {
        // Every key must be present, because the dictionary indexer throws for a missing one.
        // Enabled must deserialize as a JSON boolean for the cast to succeed. String properties
        // whose values are not strings become null through as.
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        Dictionary<string, object> dict = serializer.DeserializeObject(json) as Dictionary<string, object>;
        this.Server = dict["Server"] as string;
        this.Port = dict["Port"] as string;
        this.FromAddress = dict["FromAddress"] as string;
        this.Username = dict["Username"] as string;
        this.Password = dict["Password"] as string;
        this.Enabled = (bool)dict["Enabled"];
    }

    public SmtpInfo(System.Configuration.Configuration config)
    {
        LoadFromConfig(config);
    }

    public void LoadFromConfig(System.Configuration.Configuration config)
    {
        if (config == null) return;
        ConfigurationSection configSection = config.GetSection("system.net/mailSettings/smtp");
        SmtpSection mailSection = configSection as SmtpSection;
        // Enabled becomes true only when the section is an SmtpSection that is actually present in
        // the file.
        if (mailSection == null || configSection.ElementInformation.IsPresent == false)
            this.Enabled = false;
        else
        {
            this.Enabled = true;
        }
        // Without an SmtpSection the current values stay. Otherwise each non-empty configured
        // value replaces the current one.
        if (mailSection == null) return;
        this.Server = string.IsNullOrEmpty(mailSection.Network.Host) ? this.Server : mailSection.Network.Host;
        this.Username = string.IsNullOrEmpty(mailSection.Network.UserName) ? this.Username : mailSection.Network.UserName;
        this.Password = string.IsNullOrEmpty(mailSection.Network.Password) ? this.Password : mailSection.Network.Password;
        // Port is an int, so its string is never empty and the configured port always replaces the
        // current one.
        this.Port = string.IsNullOrEmpty(mailSection.Network.Port.ToString()) ? this.Port : mailSection.Network.Port.ToString();
        this.FromAddress = string.IsNullOrEmpty(mailSection.From) ? this.FromAddress : mailSection.From;
    }

    public SmtpInfo(Dictionary<string, object> dict)
    {
        GetFromDictionary(dict);
    }

    /// <summary>
    /// Fill the properties from a dictionary
    /// </summary>
    /// <param name="dict"></param>
    private void GetFromDictionary(Dictionary<string, object> dict)
    {
        // Unlike the cast in the JSON constructor, Convert.ToBoolean accepts either a boolean or a
        // string such as "true". All keys are required here too.
        this.Enabled = Convert.ToBoolean(dict["Enabled"]);
        this.Server = dict["Server"] as string;
        this.Username = dict["Username"] as string;
        this.Password = dict["Password"] as string;
        this.Port = dict["Port"] as string;
        this.FromAddress = dict["FromAddress"] as string;
    }

    /// <summary>
    /// Returns a json serialized string representing the SmtpInfo
    /// </summary>
    /// <returns></returns>
    public string ToJSON()
    {
        JavaScriptSerializer serializer = new JavaScriptSerializer();
        // The serializer writes each public readable property, Password included, under its
        // property name. These are the same keys the JSON and dictionary constructors read.
        string json = serializer.Serialize(this);
        return json;
    }

    /// <summary>
    /// Try to send an email with the current configuration settings
    /// </summary>
    /// <returns>status message</returns>
    public string TestConnection()
    {
        // Starts as the success message and is replaced by the failure message if any step throws,
        // including a port that is not a number or an invalid address.
        string status = string.Format(Resources.ManagerResources.MailSentSuccessful, this.FromAddress);
        try
        {
            SmtpClient client = new SmtpClient(this.Server, Convert.ToInt32(this.Port));
            // Credentials are set only when both user name and password are given; otherwise the
            // client sends without them.
            if (!string.IsNullOrEmpty(this.Username) && !string.IsNullOrEmpty(this.Password))
                client.Credentials = new NetworkCredential(this.Username, this.Password);
            MailAddress sender = new MailAddress(this.FromAddress);
            // The test message is sent from and to FromAddress.
            MailAddress recipient = new MailAddress(this.FromAddress);
            MailMessage message = new MailMessage(sender, recipient);
            message.Body = Resources.ManagerResources.TestEmail;
            message.Subject = Resources.ManagerResources.TestEmail;
            client.Send(message);
        }
        catch (Exception ex)
        {
            status = string.Format(Resources.ManagerResources.MailSentFailed, ex.Message);
        }
        // The returned status, success or failure, passes through
        // Utility.MakeStringJavascriptSafe.
        return Utility.MakeStringJavascriptSafe(status);
    }



    public string Server
    {
        get { return _server; }
        set { _server = value; }
    }
    public string Port
    {
        get { return _port; }
        set { _port = value; }
    }
    public string FromAddress
    {
        get { return _fromAddress; }
        set { _fromAddress = value; }
    }
    public string Username
    {
        get { return _username; }
        set { _username = value; }
    }
    public string Password
    {
        get { return _password; }
        set { _password = value; }
    }
    public bool Enabled
    {
        get { return _enabled; }
        set { _enabled = value; }
    }
}
