// Stand-in for the ESRI ADF web core library's configuration parameters (not served by any registry): members called by the project only.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace ESRI.ArcGIS.ADF.Web
{
    /// <summary>
    /// A setting a data source asks the user for: a label, help, a value, and either a list of
    /// choices (each a string written by Choice.ToString) or sub parameters.
    /// </summary>
    [Serializable]
    public class UIParameter
    {
        private bool _required;
        private string _label;
        private string _help;
        private string _defaultValue;
        private string _width = string.Empty;
        private string[] _choices;
        private int _choiceSelectedIndex = -1;
        private UIParameter[] _subParameters;

        public UIParameter(bool required, string label, string help, string defaultValue)
        {
            _required = required;
            _label = label;
            _help = help;
            _defaultValue = defaultValue;
        }

        public bool Required
        {
            get { return _required; }
        }

        public string Label
        {
            get { return _label; }
        }

        public string Help
        {
            get { return _help; }
        }

        public string DefaultValue
        {
            get { return _defaultValue; }
            set { _defaultValue = value; }
        }

        public string Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public string[] Choices
        {
            get { return _choices; }
            set { _choices = value; }
        }

        public int ChoiceSelectedIndex
        {
            get { return _choiceSelectedIndex; }
            set { _choiceSelectedIndex = value; }
        }

        public UIParameter[] SubParameters
        {
            get { return _subParameters; }
            set { _subParameters = value; }
        }

        internal void WriteTo(XmlWriter writer)
        {
            writer.WriteStartElement("UIParameter");
            writer.WriteAttributeString("Required", XmlConvert.ToString(_required));
            writer.WriteAttributeString("Label", _label ?? string.Empty);
            writer.WriteAttributeString("Help", _help ?? string.Empty);
            writer.WriteAttributeString("DefaultValue", _defaultValue ?? string.Empty);
            writer.WriteAttributeString("Width", _width ?? string.Empty);
            writer.WriteAttributeString("ChoiceSelectedIndex", XmlConvert.ToString(_choiceSelectedIndex));
            if (_choices != null)
                foreach (string choice in _choices)
                    writer.WriteElementString("Choice", choice);
            if (_subParameters != null)
                foreach (UIParameter parameter in _subParameters)
                    parameter.WriteTo(writer);
            writer.WriteEndElement();
        }

        internal static UIParameter ReadFrom(XmlElement element)
        {
            UIParameter parameter = new UIParameter(XmlConvert.ToBoolean(element.GetAttribute("Required")),
                element.GetAttribute("Label"), element.GetAttribute("Help"), element.GetAttribute("DefaultValue"));
            parameter.Width = element.GetAttribute("Width");
            parameter.ChoiceSelectedIndex = XmlConvert.ToInt32(element.GetAttribute("ChoiceSelectedIndex"));
            List<string> choices = new List<string>();
            foreach (XmlElement choice in element.SelectNodes("Choice"))
                choices.Add(choice.InnerText);
            if (choices.Count > 0)
                parameter.Choices = choices.ToArray();
            List<UIParameter> subParameters = new List<UIParameter>();
            foreach (XmlElement sub in element.SelectNodes("UIParameter"))
                subParameters.Add(ReadFrom(sub));
            if (subParameters.Count > 0)
                parameter.SubParameters = subParameters.ToArray();
            return parameter;
        }
    }

    /// <summary>
    /// One choice of a UIParameter. ToString writes it as the string kept in UIParameter.Choices;
    /// Parse reads it back.
    /// </summary>
    [Serializable]
    public abstract class Choice
    {
        /// <summary>
        /// A UIParameterChoice for a string written by UIParameterChoice.ToString, else a StringChoice.
        /// </summary>
        public static Choice Parse(string choice)
        {
            if (choice != null && choice.StartsWith("<" + UIParameterChoice.ElementName))
            {
                XmlDocument document = new XmlDocument();
                document.LoadXml(choice);
                UIParameterChoice parameterChoice = new UIParameterChoice();
                XmlElement parameter = document.DocumentElement.SelectSingleNode("UIParameter") as XmlElement;
                if (parameter != null)
                    parameterChoice.ChoiceParameter = UIParameter.ReadFrom(parameter);
                return parameterChoice;
            }
            return new StringChoice(choice);
        }
    }

    /// <summary>
    /// A choice that is plain text.
    /// </summary>
    [Serializable]
    public class StringChoice : Choice
    {
        private string _text;

        public StringChoice(string text)
        {
            _text = text;
        }

        public string Text
        {
            get { return _text; }
        }

        public override string ToString()
        {
            return _text;
        }
    }

    /// <summary>
    /// A choice that brings its own parameter.
    /// </summary>
    [Serializable]
    public class UIParameterChoice : Choice
    {
        internal const string ElementName = "UIParameterChoice";
        private UIParameter _choiceParameter;

        public UIParameter ChoiceParameter
        {
            get { return _choiceParameter; }
            set { _choiceParameter = value; }
        }

        public override string ToString()
        {
            StringWriter text = new StringWriter();
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement(ElementName);
                if (_choiceParameter != null)
                    _choiceParameter.WriteTo(writer);
                writer.WriteEndElement();
            }
            return text.ToString();
        }
    }
}
