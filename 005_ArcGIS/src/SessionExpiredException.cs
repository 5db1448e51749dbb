/*
 * Application exception type carrying an optional message and no other state.
 */
using System;

public class SessionExpiredException : ApplicationException
{
    public SessionExpiredException()
    {
    }

    public SessionExpiredException(string message)
        : base(message)
    {
    }
}
