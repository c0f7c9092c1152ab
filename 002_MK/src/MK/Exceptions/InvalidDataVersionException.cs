using System;

namespace MK.Exceptions
{
    /// <summary>
    /// Thrown when the User attempts to use a save file that is invalid
    /// </summary>
    public class InvalidDataVersionException : Exception
    {
        public InvalidDataVersionException()
            : base()
        {
        }

        public InvalidDataVersionException(string message)
            : base(message)
        {
        }

        public InvalidDataVersionException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
