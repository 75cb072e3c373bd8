/*
 * Library exception built from a message and the exception it wraps.
 */
using System;

namespace CyraVik.WPF.Extended.Exceptions
{
    public class CyraVikException : Exception
    {
        public CyraVikException(string message, Exception innerException) : base(message, innerException) { }
    }
}
