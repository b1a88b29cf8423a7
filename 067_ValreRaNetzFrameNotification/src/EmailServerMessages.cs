/*
 * Specializes MultiMap to string keys and EmailMessage values, adding only a parameterless
 * constructor.
 */
using System;
using ValreRa.NetzFrame.Containers;

namespace ValreRa.NetzFrame.Notification
{
    [CLSCompliant(false)]
    public class EmailServerMessages : MultiMap<string, EmailMessage>
    {
        public EmailServerMessages()
            : base()
        {

        }
    }
}
