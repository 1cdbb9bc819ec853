/*
 * Wraps a list of MessageBodyReference objects behind a getter and a setter.
 */
using System.Collections.Generic;

namespace BelreMex
{
    public class MessageBodyReferences
    {   
        private const long serialVersionUID = -7229858760825396622L;
        /// <summary>
        /// Starts as an empty list, so the getter returns non-null until the setter replaces it.
        /// </summary>
        public List<MessageBodyReference> messageBodyReferences = new List<MessageBodyReference>();

        public List<MessageBodyReference> getMessageBodyReferences()
        {
            return this.messageBodyReferences;
        }

        public void setMessageBodyReferences(List<MessageBodyReference> messageBodyReferences)
        {
            this.messageBodyReferences = messageBodyReferences;
        }
    }
}
