/*
 * A named document whose content travels as a single base64 string.
 */
using System;

namespace MQDomain
{
    public class MQDocument
    {
        public String Name { get; set; }
        public String Base64 { get; set; }
    }
}
