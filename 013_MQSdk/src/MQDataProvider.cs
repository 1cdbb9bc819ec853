/*
 * Object that MQClient creates once and exposes through DataProvider.
 */
using MQDomain;

namespace MQSdk
{
    public class MQDataProvider
    {
        public string GetTestResult()
        { 
            return string.Empty;
        }
    }
}
