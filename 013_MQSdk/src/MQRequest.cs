/*
 * Base for all requests. DocNo is the shared required field, and Duration, 120 seconds by default,
 * limits how long StartAsync waits for the device.
 */
using System;
using Newtonsoft.Json;
using MQDomain;

namespace MQSdk
{
    public abstract class MQRequest
    {
        public MQRequest()
        {
            this.Duration = 120;
        }
        /// <summary>
        /// 案件编号
        /// </summary>
        public string DocNo { get; set; }

        /// <summary>
        /// 等待超时时间 单位：秒 见 适用于等待模式的请求
        /// </summary>
        public int Duration { get; set; }
        /// <summary>
        /// 验证
        /// </summary>
        public virtual void Validate()
        {
            // Overrides call this first so the DocNo check runs before their own checks.
            if (string.IsNullOrEmpty(this.DocNo))
            {
                throw new Exception("案件编号不能为空");
            }
        }
    }
}
