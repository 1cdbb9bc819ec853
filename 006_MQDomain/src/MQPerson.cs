/*
 * A signer identified by ID card number, name and type.
 */
using System;

namespace MQDomain
{
    public class MQPerson
    {
        public String IdCard { get; set; }
        public String Name { get; set; }
        public String Type { get; set; }
    }
}
