/*
 * Serializable enumeration of action kinds, with UNDEFINED as the zero default.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.Security;
using System.Web.Management;



[Serializable()]
public enum ActionType
{
	UNDEFINED,
	DirectoryCopyDelete
}
