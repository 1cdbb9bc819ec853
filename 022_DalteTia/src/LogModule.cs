/*
 * Defines the message-type codes and the serializable message record that the log helpers take.
 */
using System;
using System.Data;

namespace DalteTia
{
    public sealed class LogModule
    {
        public enum 消息类型
        {
            /// <summary>
            /// Starting at zero, the members below count up one by one, so 提示 is 1 and 异常错误 is 9.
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
            异常错误,
            // Other spellings the callers of every part use, as aliases of the value they mean.
            信息 = 提示, 信息消息 = 提示, 通知 = 提示, Infor = 提示,
            Warning = 警告, Warnning = 警告, 警告类型 = 警告, 严重告警 = 警告, 误操作 = 警告, Ex_Warnning = 警告,
            出错 = 错误, 错误提示 = 错误, 提示错误 = 错误, 一般错误 = 错误, 基本错误 = 错误, 参数错误 = 错误,
            业务错误 = 错误, 设备错误 = 错误, 严重 = 错误, 严重错误 = 错误, ERR = 错误, IO = 错误,
            异常 = 异常错误, 异常类型 = 异常错误, 系统异常 = 异常错误, 系统异常类型 = 异常错误, Exception = 异常错误, Ex_Errer = 异常错误,
            其他消息 = 其他
        }

        [Serializable]
        public struct YWMessage
        {
            /// <summary>
            /// Of these fields, modOutputLog logs only Message; Type, DetailMsg and Data are not
            /// written.
            /// </summary>
            public 消息类型 Type;
            public string Message;
            public object DetailMsg;
            public DataSet Data;
        }

    }
}
