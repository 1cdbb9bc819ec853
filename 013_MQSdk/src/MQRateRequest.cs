/*
 * Rating request with an optional employee and an optional list of rating levels.
 */
using MQDomain;
using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQRateRequest : MQRequest
    {
        public MQRateRequest():base()
        {
            this.Rates=new List<MQRate>();
        }

        
        /// <summary>
        /// 登录窗口员工信息
        /// </summary>
        public MQEmployee Employee { get; set; }

        /// <summary>
        /// 评价信息
        /// </summary>
        public List<MQRate> Rates { get; set; }

        /// <summary>
        /// Employee may be null, but when present its Name and Deparment are required. Rates may be
        /// empty; a non-empty list must hold exactly five entries, so 0 or 5 entries pass and 3
        /// throws.
        /// </summary>
        public override void Validate()
        {
            base.Validate();
            if (this.Employee != null)
            {
                if (string.IsNullOrEmpty(this.Employee.Name))
                {
                    throw new Exception("登录员工姓名不能为空");
                }
                if (string.IsNullOrEmpty(this.Employee.Deparment))
                {
                    throw new Exception("登录员工部门不能为空");
                }
            }
            if (this.Rates.Count > 0)
            {
                if (this.Rates.Count != 5)
                {
                    throw new Exception("评价等级必须为五个级别");
                }
            }
        }


    }
}
