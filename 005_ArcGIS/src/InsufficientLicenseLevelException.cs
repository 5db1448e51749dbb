using System;
/// <summary>
/// Summary description for InsufficientLicenseLevelException
/// </summary>
public class InsufficientLicenseLevelException : ApplicationException
{
	public InsufficientLicenseLevelException() : base()
	{

	}
	public InsufficientLicenseLevelException(string message) : base(message)
	{

	}
}
