/*
 * Holds one binary reply as decoded by the socket code: four header integers (total length,
 * version, business id, state id), then the parameter count and length, then the raw parameter
 * bytes. Each member is a plain getter or setter.
 */
using System;

namespace BelreMex
{
    /// <summary>
    /// Reply holder filled by SocketClient.dradatiaSendMessages. paramBody stays null when stateId is
    /// nonzero or paramLen is zero or less.
    /// </summary>
    public class DRADATIARecieveMessage
    {
        private int businessId;
        private byte[] paramBody;
        /// <summary>
        /// paramLen and paramBody are set separately, and nothing here ties paramBody.Length to
        /// paramLen.
        /// </summary>
        private int paramLen;
        private int paramNum;
        private int stateId;
        private int totalLength;
        private int version;
        /// <summary>
        /// Starts as "", so getStatusInfo returns an empty string rather than null unless
        /// setStatusCode is given null.
        /// </summary>
        private String statusCode = "";

        public int getBusinessId()
        {
            return this.businessId;
        }

        public byte[] getParamBody()
        {
            return this.paramBody;
        }

        public int getParamLen()
        {
            return this.paramLen;
        }

        public int getParamNum()
        {
            return this.paramNum;
        }

        public int getStateId()
        {
            return this.stateId;
        }

        /// <summary>
        /// Reads the statusCode field, which is the same field setStatusCode writes, despite the
        /// different name.
        /// </summary>
        public string getStatusInfo()
        {
            return this.statusCode;
        }

        public int getTotalLength()
        {
            return this.totalLength;
        }

        public int getVersion()
        {
            return this.version;
        }

        public void setBusinessId(int businessId)
        {
            this.businessId = businessId;
        }

        public void setParamBody(byte[] paramBody)
        {
            this.paramBody = paramBody;
        }

        public void setParamLen(int paramLen)
        {
            this.paramLen = paramLen;
        }

        public void setParamNum(int paramNum)
        {
            this.paramNum = paramNum;
        }

        public void setStateId(int stateId)
        {
            this.stateId = stateId;
        }

        public void setStatusCode(string statusCode)
        {
            this.statusCode = statusCode;
        }

        public void setTotalLength(int totalLength)
        {
            this.totalLength = totalLength;
        }

        public void setVersion(int version)
        {
            this.version = version;
        }
    }
}
