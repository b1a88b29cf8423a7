using System;

namespace ValreRa.NetzFrame.Exceptions
{
    /// <summary>
    /// The framework's own error: thrown where a value or a case that the code expects is missing.
    /// </summary>
    [Serializable]
    public class AppException : Exception
    {
        public AppException(string message) : base(message)
        {
        }
    }
}
