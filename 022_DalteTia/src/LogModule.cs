using System;
using System.Data;

namespace DalteTia
{
    public sealed class LogModule
    {
        public enum 消息类型
        {
            /// <summary>
            /// 空 is the default Type of a new YWMessage. These numbers differ from
            /// FCException.消息类型, so casting between the two changes the meaning.
            /// </summary>
            空 = 0,
            提示,
            警告,
            错误,
            选择,
            其他,
            提示保存,
            重试取消,
            删除选择,
            异常错误
        }

        /// <summary>
        /// Binary serialization also needs whatever object is stored in DetailMsg to be
        /// serializable.
        /// </summary>
        [Serializable]
        public struct YWMessage
        {
            public 消息类型 Type;
            public string Message;
            public object DetailMsg;
            public DataSet Data;
        }

    }
}
