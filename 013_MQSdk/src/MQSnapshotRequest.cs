/*
 * Snapshot request in which Snapshot is required besides DocNo.
 */
using System;
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQSnapshotRequest : MQRequest
    {
        public MQSnapshotRequest()
            : base()
        {
            // DurationTime defaults to 30 and is separate from the inherited Duration that limits
            // StartAsync's wait.
            this.DurationTime = 30;
        }
        public override void Validate()
        {
            base.Validate();
            if (string.IsNullOrEmpty(this.Snapshot))
            {
                throw new Exception("要显示的内容不能为空");
            }
        }
        public string Snapshot { get; set; }
        public string Message { get; set; }

        /// <summary>
        /// 是否进行朗读模式
        /// </summary>
        public bool IsReadalout { get; set; }
        /// <summary>
        /// 持续时间（从开始放送到扫码流程完成持续的时长，6080120300秒）
        /// </summary>
        public int DurationTime { get; set; }
    }
}
