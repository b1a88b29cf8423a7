using System;

namespace ValreRa.NetzFrame.Exceptions
{
    /// <summary>
    /// Thrown by a base member that each derived class must override.
    /// </summary>
    [Serializable]
    public class MustOverrideException : AppException
    {
        public MustOverrideException(string member) : base(member + " must be overridden.")
        {
        }
    }
}
