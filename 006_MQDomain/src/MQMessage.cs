/*
 * A message made of a flag string and its content payload.
 */
using System;

namespace MQDomain
{
    public class MQMessage
    {
        public String Flag { get; set; }
        public String Content { get; set; }
    }
}
