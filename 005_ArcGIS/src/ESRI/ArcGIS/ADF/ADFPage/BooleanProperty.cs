namespace ESRI.ArcGIS.ADF.ADFPage
    {
    /// <summary>
    /// Boolean Property
    /// </summary>
    public class BooleanProperty : Property
        {
        /// <summary>
        /// Initializes a new instance of the <see cref="BooleanProperty"/> class.
        /// </summary>
        public BooleanProperty()
            : base()
            {
            }
        /// <summary>
        /// Initializes a new instance of the <see cref="BooleanProperty"/> class.
        /// </summary>
        /// <param name="propertyID">The property id.</param>
        /// <param name="labelText">The label text.</param>
        /// <param name="helpText">The help text.</param>
        /// <param name="value">if set to <c>true</c> [value].</param>
         public BooleanProperty(string propertyID, string labelText, string helpText, bool value)
            : base(propertyID, labelText, System.Convert.ToString(value).ToLower(), helpText)
            {
            }

        }
    }
