/*
 * Exception that carries a 消息类型 value beside its message text; the value comes from the
 * constructor's argument and can be changed later through MessageType.
 */
using System;

namespace DalteTia {
    public class FCException : Exception {
        public enum 消息类型 {
            一般,
            提示,
            警告,
            选择,
            错误
        }

        private 消息类型 m_iMsgType;

        public 消息类型 MessageType {
            get { return this.m_iMsgType; }
            set { this.m_iMsgType = value; }
        }

        public FCException(消息类型 iMsgType, string strMsg)
            : base(strMsg) {
            this.m_iMsgType = 消息类型.一般;
            this.m_iMsgType = iMsgType;
        }
    }
}
