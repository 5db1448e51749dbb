/*
 * Exception derived from ApplicationException that has only default and message constructors.
 */
using System;
public class IncompatibleADFVersionException : ApplicationException
{

    public IncompatibleADFVersionException()
    {
    }
    public IncompatibleADFVersionException(string message)
        : base(message)
    {
    }
}
