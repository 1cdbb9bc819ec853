/*
 * Login request that requires DocNo, an Employee, and the employee's Name and Deparment, in that
 * order. The null check on Employee comes first so the field checks never dereference null.
 */
using MQDomain;
using System;
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQLoginRequest : MQRequest
    {
        public override void Validate()
        {
            base.Validate();
            if (this.Employee == null)
            {
                throw new Exception("登录员工不能为空");
            }
            if(string.IsNullOrEmpty(this.Employee.Name))
            {
                throw new Exception("登录员工姓名不能为空");
            }
            if(string.IsNullOrEmpty(this.Employee.Deparment))
            {
                throw new Exception("登录员工部门不能为空");
            }
        }
        /// <summary>
        /// 登录员工
        /// </summary>
        public MQEmployee Employee { get; set; }
    }
}
