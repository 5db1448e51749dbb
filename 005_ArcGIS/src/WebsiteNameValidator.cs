using System;
using System.IO;

/// <summary>
/// Summary description for WebsiteNameValidator
/// </summary>
public abstract class WebsiteNameValidator
{
	//partially taken from .NET Client Gallery code
	//thats were getInvalidSiteNameChars and getInvalidSiteNameStrings are taken from...

	/// <summary>
	/// Returns false if the site name is invalid
	/// </summary>
	/// <param name="siteName"></param>
	/// <returns></returns>
	public static bool IsValidSiteName(string siteName)
	{
		string[] invalidSiteNameStrings = getInvalidSiteNameStrings();

		//invalid strings
		string lower_SiteName = siteName.ToLower();

		foreach (string invalidSiteNameString in invalidSiteNameStrings)
		{
			if (lower_SiteName.Equals(invalidSiteNameString))
				return false;
		}

		//invalid chars
		char[] invalidFileNameChars = "\\/:*?\"<>|\0".ToCharArray();			// includes the existing invalid file name characters ( '\', '/', ':', '*', '?', '"', '<', '>', '|' , 0x0 )
		Array.Sort(invalidFileNameChars);
		char[] additionalInvalidSiteNameChars = getAdditionalInvalidSiteNameChars();
		Array.Sort(additionalInvalidSiteNameChars);
		char[] siteNameChars = siteName.ToCharArray();

		foreach (char _char in siteNameChars)
		{
			//check regular characters
			//check for invalid characters first			
			if (char.IsControl(_char) || char.IsSurrogate(_char))
				return false;
			
			if (Array.BinarySearch(invalidFileNameChars, _char) > -1)
			{				
				//forward slash is allowed (PATH)
				if (_char != '/')
				return false;
			}

			//check additional characters
			if (Array.BinarySearch(additionalInvalidSiteNameChars, _char) > -1)
				return false;
		}

		return true;
	}

	/// <summary>
	/// Taken from .NET Clients code to comply with the Windows/SQL Site naming requirments
	/// </summary>
	/// <returns></returns>
	private static string[] getInvalidSiteNameStrings()
	{
		string[] invalidSiteNames = new string[6];
		invalidSiteNames[0] = "con";
		invalidSiteNames[1] = "aux";
		invalidSiteNames[2] = "prn";
		invalidSiteNames[3] = "com1";
		invalidSiteNames[4] = "lpt2";
		invalidSiteNames[5] = "..";

		return invalidSiteNames;
	}

	private static char[] getAdditionalInvalidSiteNameChars()
	{
		char[] invalidSiteNameChars = new char[4]{'&', '.', '%', '#'};		

		return invalidSiteNameChars;
	}	
}
