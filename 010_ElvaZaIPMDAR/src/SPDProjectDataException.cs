/*
 * Exception for project-level data failures, carrying no extra details.
 */
using System;

namespace ElvaZa.IPMDAR
{
    public class SPDProjectDataException : Exception
    {
        public SPDProjectDataException() { }
    }
}
