using System;

namespace MK.Exceptions
{
    /// <summary>
    /// Thrown when the User attempts to use a save file that is invalid
    /// </summary>
    public class SaveLoadException : Exception
    {
        public SaveLoadException()
            : base()
        {
        }

        public SaveLoadException(string message)
            : base(message)
        {
        }

        public SaveLoadException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
