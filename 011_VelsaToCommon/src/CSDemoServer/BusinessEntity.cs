/*
 * Plain data structs for one response: SReponseInfo pairs a header (version, service type, status,
 * message code and text) with a body that carries attribute and authentication-result lists.
 */
using System;
using System.Collections.Generic;

namespace CSDemoServer
{
    public struct SHeadInfo
    {
        public string Version;
        public string ServiceType;
        public string MessageStatue;
        public string MessageCode;
        public string MessageDesc;
    }

    public struct SAttributeItem
    {
        public string AttributeParentName;
        public string AttributeName;
        public string AttributeNameSpace;
        public string AttributeValue;
    }

    public struct SAuthResult
    {
        public string AuthMode;
        public string AuthStatue;
        public string AuthMsgCode;
        public string AuthMsgDesc;
    }

    public struct SBody
    {
        public string AttributesType;
        /// <summary>
        /// In a default-initialized SBody this list is null until assigned, and copying the struct
        /// copies only the list reference, so the copies share one list.
        /// </summary>
        public List<SAuthResult> AuthResults;
        public string AccessControl;
        public List<SAttributeItem> Attributes;
        public string Original;
    }

    public struct SReponseInfo
    {
        public SHeadInfo HeadInfo;
        public SBody Body;
    }
}
