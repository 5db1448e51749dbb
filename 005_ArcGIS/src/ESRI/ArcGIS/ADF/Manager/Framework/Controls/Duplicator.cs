/*
 * Renders another control's output again at this control's position, such as showing the same
 * pager twice. The target is either set directly or looked up by ID.
 */
using System;
using System.Web;
using System.Web.UI.HtmlControls;
using System.ComponentModel;
using System.Web.UI;

namespace ESRI.ArcGIS.ADF.Manager.Framework.Controls
{
    public class Duplicator : Control
    {
        private string _controlIdToDuplicate;
        private Control _controlToDuplicate;

        [Description("Id of the Pager Control to duplicate.")]
        public string ControlIdToDuplicate
        {
            set { _controlIdToDuplicate = value; }
            get { return _controlIdToDuplicate; }
        }

        [Browsable(false)]
        public Control ControlToDuplicate
        {
            set { _controlToDuplicate = value; }
            get { return _controlToDuplicate; }
        }

        protected override void Render(HtmlTextWriter writer)
        {
            // A directly set control takes precedence. Otherwise the ID is resolved with
            // Page.FindControl at render time and cached. If neither yields a control, nothing is
            // rendered.
            if (_controlToDuplicate == null)
            {
                if (!String.IsNullOrEmpty(_controlIdToDuplicate))
                {
                    _controlToDuplicate = Page.FindControl(_controlIdToDuplicate);
                }
            }

            if (_controlToDuplicate != null)
            {
                _controlToDuplicate.RenderControl(writer);
            }
        }
    }
}
