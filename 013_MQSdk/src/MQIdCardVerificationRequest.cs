/*
 * Verification request that requires DocNo, IdCard and Name, checked in that order; the first
 * empty one throws. IdCard is also used as a parameter of the result lookup.
 */
using MQDomain;
using System;
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQIdCardVerificationRequest : MQRequest
    {
        public override void Validate()
        {
            base.Validate();
            if(string.IsNullOrEmpty(this.IdCard))
            {
                throw new Exception("身份证号不能为空");
            }
            if (string.IsNullOrEmpty(this.Name))
            {
                throw new Exception("姓名不能为空");
            }
            
        }
        /// <summary>
        /// 要核验的身份证号
        /// </summary>
        public string IdCard {get; set; }

        /// <summary>
        /// 要核验的姓名
        /// </summary>
        public string Name { get; set; }
    }
}
