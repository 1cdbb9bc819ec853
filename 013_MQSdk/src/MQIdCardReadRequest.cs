/*
 * ID card read request whose wait time defaults to 60 seconds instead of 120.
 */
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQIdCardReadRequest : MQRequest
    {
        public MQIdCardReadRequest()
        {
            this.Duration = 60;
        }
    }
   
}
