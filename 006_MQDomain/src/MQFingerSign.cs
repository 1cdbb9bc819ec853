/*
 * Result of one person's fingerprint signing: fingerprint, pen signature, merged and scene images
 * plus video, each as base64.
 */
using System;

namespace MQDomain
{
    public class MQFingerSign
    {
        public MQPerson Person { get; set; }
        public String FingerPrintImageBase64 { get; set; }
        public String PenSignImageBase64 { get; set; }
        public String MergeImageBase64 { get; set; }
        public String EnvImageBase64 { get; set; }
        public String Videobase64 { get; set; }
    }
}
