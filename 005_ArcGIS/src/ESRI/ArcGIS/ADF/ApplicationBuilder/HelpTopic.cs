using System;
using System.Xml;
using System.Xml.Serialization;
using ESRI.ArcGIS.ADF.ApplicationBuilder;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
    {
    /// <summary>
    /// A help topic
    /// </summary>
    [Serializable()]
    public class HelpTopic : IHelpTopic
        {
        private string _TopicID = null;
        private string _DisplayText = null;
        private string _HelpLinkUrl = null;
        private bool _Visible = true;

        /// <summary>
        /// Initializes a new instance of the <see cref="HelpTopic"/> class.
        /// </summary>
        public HelpTopic()
            {
            }

        /// <summary>
        /// Gets or sets the topic id.
        /// </summary>
        /// <value>The topic id.</value>
        [XmlAttribute("id")]
        public string TopicID
            {
            get
                {
                return _TopicID;
                }
            set
                {
                _TopicID = value;
                }
            }

        /// <summary>
        /// DisplayText that will be displayed.
        /// </summary>
        /// <value>The display text.</value>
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

        /// <summary>
        /// Gets or sets the help link url.
        /// </summary>
        /// <value>The help link url.</value>
        [XmlAttribute("url")]
        public string HelpLinkUrl
            {
            get
                {
                return _HelpLinkUrl;
                }
            set
                {
                _HelpLinkUrl = value;
                }
            }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="HelpTopic"/> is visible.
        /// </summary>
        /// <value><c>true</c> if visible; otherwise, <c>false</c>.</value>
        [XmlAttribute("visible")]
        public bool Visible
            {
            get
                {
                return _Visible;
                }
            set
                {
                _Visible = value;
                }
            }
        }
    }
