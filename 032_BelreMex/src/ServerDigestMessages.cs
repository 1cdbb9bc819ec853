/*
 * Wraps a list of ServerDigestMessage items; the list starts empty, and setDigestMessages swaps in
 * the caller's list reference, which may be null.
 */
using System.Collections.Generic;

namespace BelreMex
{
    public class ServerDigestMessages
    {
        public List<ServerDigestMessage> digestMessages = new List<ServerDigestMessage>();

        public const long serialVersionUID = -187768061475849698L;

        public List<ServerDigestMessage> getDigestMessages()
        {
            return digestMessages;
        }

        public void setDigestMessages(List<ServerDigestMessage> digestMessages)
        {
            this.digestMessages = digestMessages;
        }

    }
}
