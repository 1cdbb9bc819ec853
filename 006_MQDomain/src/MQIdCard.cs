using System;

namespace MQDomain
{
    /// <summary>
    /// ID card data read by the terminal; IdCardHeadImg holds the card photo as base64.
    /// </summary>
    public class MQIdCard
    {
        public String IdCard { get; set; }
        public String Name { get; set; }
        public String Gender { get; set; }
        public String Nation { get; set; }
        public String Born { get; set; }
        public String Address { get; set; }
        public String Dept { get; set; }
        public String BeginDate { get; set; }
        public String EndDate { get; set; }
        public String IdCardHeadImg { get; set; }
    }
}
