/*
 * One rating item, pairing a code with its text.
 */
using System;

namespace MQDomain
{
    public class MQRateContent
    {
        public String Code { get; set; }
        public String Content { get; set; }
    }
}
