/*
 * Chinese display names for the three business flows: ID verification, fingerprint signing and
 * inquiry.
 */
using System;

namespace MQDomain
{
    public abstract class MQConst
    {
        public const String MQ_VERIFY = "人证比对";
        public const String MQ_FINGERSIGN = "指纹签名";
        public const String MQ_INQUIRY = "智能询问";
    }
}
