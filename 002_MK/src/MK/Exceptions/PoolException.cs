/*
 * Defines an exception type whose three constructors pass their message and inner exception
 * straight to Exception.
 */
using System;

namespace MK.Exceptions
{
    public class PoolException : Exception
    {
        public PoolException() : base() { }

        public PoolException(string message) : base(message) { }

        public PoolException(string message, Exception innerException) : base(message, innerException) { }
    }
}
