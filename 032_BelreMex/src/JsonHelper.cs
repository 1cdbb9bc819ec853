using Newtonsoft.Json;

namespace BelreMex
{
    /// <summary>The request head serializer that tcpTransport tries first.</summary>
    public class JsonHelper
    {
        public static string SerializeObject(object value)
        {
            return JsonConvert.SerializeObject(value);
        }
    }
}
