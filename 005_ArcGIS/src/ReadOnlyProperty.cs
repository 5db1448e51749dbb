/*
 * Subclass of Property that adds only constructors, each forwarding its arguments to the Property
 * base constructor.
 */
using System.Web.UI;

    public class ReadOnlyProperty : Property
    {
        public ReadOnlyProperty()
        {

        }
        public ReadOnlyProperty(string propertyID, string labelText, string helpText, string readOnlyStringValue)
            : base(propertyID, labelText, readOnlyStringValue, helpText)
        {
        }

    }
