/*
 * A satisfaction rating with a title and items; Contents is created here, and only subclasses can
 * replace it.
 */
using System;
using System.Collections.Generic;

namespace MQDomain
{
    public class MQRate
    {
        public MQRate()
        {
            Contents = new List<MQRateContent>();
        }

        public String Rate { get; set; }
        public String Title { get; set; }

        public List<MQRateContent> Contents { get; protected set; }
    }
}
