namespace ESRI.ArcGIS.ADF.ApplicationBuilder
    {
    /// <summary>
    /// Interface that specifies a Help Topic
    /// </summary>
    public interface IHelpTopic
        {
        /// <summary>
        /// Gets or sets the topic id.
        /// </summary>
        /// <value>The topic id.</value>
        string TopicID { get; set; }

        /// <summary>
        /// DisplayText that will be displayed.
        /// </summary>
        /// <value>The display text.</value>
        string DisplayText { get; set; }

        /// <summary>
        /// Gets or sets the help link url.
        /// </summary>
        /// <value>The help link url.</value>
        string HelpLinkUrl { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="IHelpTopic"/> is visible.
        /// </summary>
        /// <value><c>true</c> if visible; otherwise, <c>false</c>.</value>
        bool Visible { get; set; }
        }
    }
